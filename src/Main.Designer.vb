<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

#Region " コントロール初期化スペース "

    ''' <summary>
    ''' Dispose
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnImportFolder = New System.Windows.Forms.Button()
        Me.btnImportFile = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.grpProc = New System.Windows.Forms.GroupBox()
        Me.lblBodyProc = New System.Windows.Forms.Label()
        Me.lblHeadProc = New System.Windows.Forms.Label()
        Me.lblBodyTarget = New System.Windows.Forms.Label()
        Me.lblHeadTarget = New System.Windows.Forms.Label()
        Me.lblBodyAll = New System.Windows.Forms.Label()
        Me.lblHeadAll = New System.Windows.Forms.Label()
        Me.lblBodyFile = New System.Windows.Forms.Label()
        Me.lblHeadFile = New System.Windows.Forms.Label()
        Me.grpProc.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnImportFolder
        '
        Me.btnImportFolder.BackColor = System.Drawing.Color.MintCream
        Me.btnImportFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportFolder.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnImportFolder.ForeColor = System.Drawing.Color.DarkGreen
        Me.btnImportFolder.Location = New System.Drawing.Point(50, 50)
        Me.btnImportFolder.Name = "btnImportFolder"
        Me.btnImportFolder.Size = New System.Drawing.Size(150, 80)
        Me.btnImportFolder.TabIndex = 0
        Me.btnImportFolder.Text = "データ取込" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(フォルダ)"
        Me.btnImportFolder.UseVisualStyleBackColor = False
        '
        'btnImportFile
        '
        Me.btnImportFile.BackColor = System.Drawing.Color.MintCream
        Me.btnImportFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportFile.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnImportFile.ForeColor = System.Drawing.Color.DarkViolet
        Me.btnImportFile.Location = New System.Drawing.Point(250, 50)
        Me.btnImportFile.Name = "btnImportFile"
        Me.btnImportFile.Size = New System.Drawing.Size(150, 80)
        Me.btnImportFile.TabIndex = 0
        Me.btnImportFile.Text = "データ取込" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ファイル)"
        Me.btnImportFile.UseVisualStyleBackColor = False
        '
        'btnEnd
        '
        Me.btnEnd.BackColor = System.Drawing.Color.MintCream
        Me.btnEnd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnd.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.ForeColor = System.Drawing.Color.Red
        Me.btnEnd.Location = New System.Drawing.Point(250, 150)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(150, 80)
        Me.btnEnd.TabIndex = 0
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = False
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(20, 275)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(100, 20)
        Me.lblVersion.TabIndex = 0
        '
        'grpProc
        '
        Me.grpProc.Controls.Add(Me.lblBodyProc)
        Me.grpProc.Controls.Add(Me.lblHeadProc)
        Me.grpProc.Controls.Add(Me.lblBodyTarget)
        Me.grpProc.Controls.Add(Me.lblHeadTarget)
        Me.grpProc.Controls.Add(Me.lblBodyAll)
        Me.grpProc.Controls.Add(Me.lblHeadAll)
        Me.grpProc.Controls.Add(Me.lblBodyFile)
        Me.grpProc.Controls.Add(Me.lblHeadFile)
        Me.grpProc.Location = New System.Drawing.Point(50, 50)
        Me.grpProc.Name = "grpProc"
        Me.grpProc.Size = New System.Drawing.Size(350, 180)
        Me.grpProc.TabIndex = 0
        Me.grpProc.TabStop = False
        '
        'lblBodyProc
        '
        Me.lblBodyProc.Location = New System.Drawing.Point(140, 140)
        Me.lblBodyProc.Name = "lblBodyProc"
        Me.lblBodyProc.Size = New System.Drawing.Size(200, 20)
        Me.lblBodyProc.TabIndex = 0
        '
        'lblHeadProc
        '
        Me.lblHeadProc.Location = New System.Drawing.Point(20, 140)
        Me.lblHeadProc.Name = "lblHeadProc"
        Me.lblHeadProc.Size = New System.Drawing.Size(120, 20)
        Me.lblHeadProc.TabIndex = 0
        Me.lblHeadProc.Text = "取込データ数"
        '
        'lblBodyTarget
        '
        Me.lblBodyTarget.Location = New System.Drawing.Point(140, 100)
        Me.lblBodyTarget.Name = "lblBodyTarget"
        Me.lblBodyTarget.Size = New System.Drawing.Size(200, 20)
        Me.lblBodyTarget.TabIndex = 0
        '
        'lblHeadTarget
        '
        Me.lblHeadTarget.Location = New System.Drawing.Point(20, 100)
        Me.lblHeadTarget.Name = "lblHeadTarget"
        Me.lblHeadTarget.Size = New System.Drawing.Size(120, 20)
        Me.lblHeadTarget.TabIndex = 0
        Me.lblHeadTarget.Text = "対象データ数"
        '
        'lblBodyAll
        '
        Me.lblBodyAll.Location = New System.Drawing.Point(140, 60)
        Me.lblBodyAll.Name = "lblBodyAll"
        Me.lblBodyAll.Size = New System.Drawing.Size(200, 20)
        Me.lblBodyAll.TabIndex = 0
        '
        'lblHeadAll
        '
        Me.lblHeadAll.Location = New System.Drawing.Point(20, 60)
        Me.lblHeadAll.Name = "lblHeadAll"
        Me.lblHeadAll.Size = New System.Drawing.Size(120, 20)
        Me.lblHeadAll.TabIndex = 0
        Me.lblHeadAll.Text = "総データ数"
        '
        'lblBodyFile
        '
        Me.lblBodyFile.Location = New System.Drawing.Point(140, 20)
        Me.lblBodyFile.Name = "lblBodyFile"
        Me.lblBodyFile.Size = New System.Drawing.Size(200, 20)
        Me.lblBodyFile.TabIndex = 0
        '
        'lblHeadFile
        '
        Me.lblHeadFile.Location = New System.Drawing.Point(20, 20)
        Me.lblHeadFile.Name = "lblHeadFile"
        Me.lblHeadFile.Size = New System.Drawing.Size(120, 20)
        Me.lblHeadFile.TabIndex = 0
        Me.lblHeadFile.Text = "ファイル名"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(492, 300)
        Me.Controls.Add(Me.grpProc)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnImportFile)
        Me.Controls.Add(Me.btnImportFolder)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Main"
        Me.Text = "MC780SDデータ取込"
        Me.grpProc.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnImportFolder As System.Windows.Forms.Button
    Friend WithEvents btnImportFile As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents grpProc As System.Windows.Forms.GroupBox
    Friend WithEvents lblBodyFile As System.Windows.Forms.Label
    Friend WithEvents lblHeadFile As System.Windows.Forms.Label
    Friend WithEvents lblHeadAll As System.Windows.Forms.Label
    Friend WithEvents lblBodyAll As System.Windows.Forms.Label
    Friend WithEvents lblHeadTarget As System.Windows.Forms.Label
    Friend WithEvents lblBodyTarget As System.Windows.Forms.Label
    Friend WithEvents lblBodyProc As System.Windows.Forms.Label
    Friend WithEvents lblHeadProc As System.Windows.Forms.Label

#End Region

End Class
