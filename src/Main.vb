Imports System.Globalization
Imports System.IO

Public Class Main

#Region " 変数 "

    ''' <summary>
    ''' Every data-access call in this form goes through this one instance: CSV reading, member and
    ''' measurement queries, inserts and deletes.
    ''' </summary>
    Public ClsCommon As New Common  '共通クラス
    ''' <summary>
    ''' Holds the member IDs that were given new measurement rows during the current import run. It
    ''' is parallel by index with AryModifyIdCount, and both are cleared at the start of
    ''' ExecProcFile and ExecProcFolder. In folder mode they are cleared only once, so entries from
    ''' earlier files stay visible to later ones.
    ''' </summary>
    Public AryModifyId As New ArrayList
    ''' <summary>
    ''' Holds one count per entry of AryModifyId. A count starts at 1 when the ID is added and is
    ''' incremented through LngAddPos. DeleteOverMeasureData compares each count with MAXMEASURENUM
    ''' to decide how many old rows to remove.
    ''' </summary>
    Public AryModifyIdCount As New ArrayList
    ''' <summary>
    ''' Index into AryModifyId/AryModifyIdCount of the last match found by IsExistModifyTableId.
    ''' ExecProcSDData reads it right after that call; it is only meaningful when that call returned
    ''' True.
    ''' </summary>
    Public LngAddPos As Long = 0    '追加カウント位置
    ''' <summary>
    ''' Filled by ExecProcSDData just before it returns False, then shown by the caller in the error
    ''' box.
    ''' </summary>
    Public StrErrMessage As String = String.Empty

    ''ディレクティブSt
    Public StrProcFileName As String = String.Empty
    ''' <summary>
    ''' Total CSV rows seen. ExecProcFile assigns it for its one file; ExecProcFolder adds each
    ''' file's row count, giving a running total for the folder.
    ''' </summary>
    Public LngProcAllNum As Long = 0
    ''' <summary>
    ''' Rows that had a body-fat value and a non-guest ID. Only these rows reach the member and
    ''' measurement checks in ExecProcSDData.
    ''' </summary>
    Public LngProcTargetNum As Long = 0
    ''' <summary>
    ''' Rows whose measurement insert succeeded. Duplicate date/time rows and failed inserts are not
    ''' counted.
    ''' </summary>
    Public LngProcSuccessNum As Long = 0
    ''ディレクティブEd

#End Region

#Region " イベント処理 "
    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
        ' Any exception while setting up the form shows an error box and closes the form, so the
        ' window never opens half-initialised.
        Try
            'フォームロード_共通セット
            CommonFormSet()

        Catch ex As Exception
            MessageBox.Show(ex.Message, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' フォームクローズ時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormClose(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed


    End Sub


    ''' <summary>
    ''' One handler serves all three buttons. It dispatches on the control's Name through late
    ''' binding on sender, so a renamed button must still match the DEFBTN constants in Common.
    ''' </summary>
    Private Sub btnClick(sender As Object, e As EventArgs) Handles btnEnd.Click, btnImportFolder.Click, btnImportFile.Click
        Try
            'ボタンクリック_共通処理
            CommonButtonClick(sender.Name)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' ExecProcFile and ExecProcFolder catch errors inside their own Try blocks. Only
            ' exceptions outside those blocks reach here, and they close the form.
            Me.Close()
        End Try
    End Sub

#End Region

#Region " 関数 "

    ''' <summary>
    ''' 共通実行_フォームロード時
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CommonFormSet()
        'グループ処理初期化
        InitGroupProc()

        ' Runs after InitGroupProc, so the progress group is already hidden and blank when the
        ' version label is set.
        lblVersion.Text = Common.DEFVERSION

    End Sub

    ''' <summary>
    ''' 共通実行_ボタンクリック時
    ''' </summary>
    ''' <param name="strName">処理ボタン名</param>
    ''' <remarks></remarks>
    Private Sub CommonButtonClick(strName As String)

        ' The name is compared with the Common button-name constants. A name matching none of them
        ' does nothing.
        Select Case strName
            Case Common.DEFBTNIMPFILE
                '定義情報取込処理実行
                ExecProcFile()

            Case Common.DEFBTNIMPFOLDER
                '定義情報取込処理(Folder一括)実行
                ExecProcFolder()

            Case Common.DEFBTNEND
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' 共通実行_初期化_実行特有
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitGroupProc()
        ''ディレクティブSt
        StrProcFileName = String.Empty
        ' Resets the counters to zero, blanks the labels and hides the group. It runs at load and
        ' in the Finally of every import, so each run starts with fresh counts.
        LngProcAllNum = 0
        LngProcTargetNum = 0
        LngProcSuccessNum = 0
        lblBodyFile.Text = String.Empty
        lblBodyAll.Text = String.Empty
        lblBodyTarget.Text = String.Empty
        lblBodyProc.Text = String.Empty
        grpProc.Visible = False
        ''ディレクティブEd
    End Sub

    ''' <summary>
    ''' 共通実行_処理中状態描画
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ModifyGroupProc()
        ''ディレクティブSt
        lblBodyFile.Text = StrProcFileName
        ' Copies the file name and the three counters to the labels.
        lblBodyAll.Text = LngProcAllNum.ToString
        lblBodyTarget.Text = LngProcTargetNum.ToString
        lblBodyProc.Text = LngProcSuccessNum.ToString
        ' Lets the labels repaint while the synchronous import loop holds the UI thread. It also
        ' processes any other pending window messages, such as clicks, at this point.
        Application.DoEvents()
        ''ディレクティブEd
    End Sub

    ''' <summary>
    ''' フォルダ一括処理の呼び出し
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExecProcFolder()
        ' Imports every .csv file in one chosen folder, one after another, using the same shared
        ' tracking lists for the whole folder.
        Dim fbd As New FolderBrowserDialog
        Dim fiTarget As IO.FileInfo
        Dim lngHeader As Long
        Dim dtbCsv As DataTable

        ' Receives the CSV header column count from ReadCsvFile. Each file's count is checked
        ' against SDClmCount before any row is used.
        lngHeader = 0


        ' The shared tracking state is reset once here, before the dialog. It is not reset per
        ' file, so IDs tracked while importing one file are found again by IsExistModifyTableId
        ' when later files are imported.
        dtbCsv = New DataTable
        Me.AryModifyId.Clear()
        Me.AryModifyIdCount.Clear()
        Me.StrErrMessage = String.Empty
        Me.LngAddPos = 0

        ' If the dialog is cancelled nothing is imported; the tracking state has already been
        ' cleared.
        If fbd.ShowDialog = DialogResult.OK Then

            Try

                'Get In Shapeデータが存在するか確認する
                If ClsCommon.isExistGisFile() = False Then
                    ' Without the GIS data that isExistGisFile checks for, no file in the folder
                    ' is read and the success message is not shown.
                    MessageBox.Show(Common.DEFERRMSG01, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    Dim diWk As DirectoryInfo
                    diWk = New DirectoryInfo(fbd.SelectedPath)
                    ' Only the top folder is searched, not subfolders. The files are processed in
                    ' the order the file system returns them.
                    For Each fiTarget In diWk.GetFiles("*.csv")
                        '選択フォルダ内のcsvファイルを追加
                        dtbCsv = ClsCommon.ReadCsvFile(System.IO.Path.Combine(fbd.SelectedPath, fiTarget.Name), lngHeader)

                        ' A file with the wrong column count is skipped with a message, and the
                        ' loop goes on to the next file.
                        If lngHeader <> Common.SDClmCount Then
                            MessageBox.Show(Common.DEFERRMSG02, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            ''SD→gis変換
                            If dtbCsv.Rows.Count < 1 Then
                                ' A file with a valid header but no data rows is skipped the same
                                ' way.
                                MessageBox.Show(Common.DEFERRMSG03, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                '''ディレクティブSt
                                grpProc.Visible = True
                                ' Only the current file's name is displayed, but the counters keep
                                ' accumulating across files.
                                StrProcFileName = fiTarget.Name
                                ' Uses += so the All label shows the total for the folder.
                                ' ExecProcFile uses = instead.
                                LngProcAllNum += dtbCsv.Rows.Count
                                ModifyGroupProc()
                                '''ディレクティブEd
                                If ExecProcSDData(dtbCsv) = False Then
                                    ' A failing file only shows its message. Because AryModifyId
                                    ' is not cleared between files, the "nothing added" message
                                    ' (DEFERRMSG04) stops appearing once any earlier file has
                                    ' added an ID.
                                    MessageBox.Show(StrErrMessage, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If
                        End If
                    Next

                    ' Shown after the loop whenever the GIS data exists, even if some or all files
                    ' reported errors.
                    MessageBox.Show(Common.DEFSUCMSG01, Common.DEFDSPSUCCESS, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Catch ex As Exception
                ' An exception stops the remaining files. Rows already inserted from earlier files
                ' stay in place.
                MessageBox.Show(ex.Message, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Runs on success, error and exception alike, so the progress group is hidden and
                ' the counters are zeroed for the next run.
                InitGroupProc()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' ファイル単体処理の呼び出し
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExecProcFile()
        ' Imports one user-chosen file through the same steps as one iteration of ExecProcFolder.
        Dim ofd As New OpenFileDialog
        Dim lngHeader As Long = 0
        Dim dtbCsv As DataTable

        ' Same reset as ExecProcFolder. Each single-file run starts with empty tracking lists.
        dtbCsv = New DataTable
        Me.AryModifyId.Clear()
        Me.AryModifyIdCount.Clear()
        Me.StrErrMessage = String.Empty
        Me.LngAddPos = 0

        '標準フォルダをカレントに設定
        ofd.InitialDirectory = Application.StartupPath
        '複数選択不可設定
        ofd.Multiselect = False

        ' The dialog opens in the application's startup folder, and only one file can be chosen.
        ofd.Title = "データ取込"

        '取込ファイル選択ダイアログ表示
        If ofd.ShowDialog = DialogResult.OK Then
            Try

                '取込ファイルが存在するか確認する
                If ClsCommon.isExistGisFile() = False Then
                    MessageBox.Show(Common.DEFERRMSG01, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else

                    'csvファイル読込処理
                    dtbCsv = ClsCommon.ReadCsvFile(ofd.FileName, lngHeader)

                    ' lngHeader is filled by ReadCsvFile and must equal SDClmCount before any row
                    ' is converted.
                    If lngHeader <> Common.SDClmCount Then
                        MessageBox.Show(Common.DEFERRMSG02, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ''SD→gis変換
                        If dtbCsv.Rows.Count < 1 Then
                            ' An empty file is rejected before the progress group is shown.
                            MessageBox.Show(Common.DEFERRMSG03, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            '''ディレクティブSt
                            grpProc.Visible = True
                            ' SafeFileName gives the name without its folder, for display only.
                            StrProcFileName = ofd.SafeFileName
                            ' Assigned rather than accumulated, because only one file is
                            ' processed.
                            LngProcAllNum = dtbCsv.Rows.Count
                            ModifyGroupProc()
                            '''ディレクティブEd
                            If ExecProcSDData(dtbCsv) = False Then
                                ' The success box appears only when ExecProcSDData returns True.
                                ' That requires the trimming step to succeed and at least one ID
                                ' to have been tracked.
                                MessageBox.Show(StrErrMessage, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                ' Shown only on full success, unlike folder mode, which always
                                ' shows it at the end.
                                MessageBox.Show(Common.DEFSUCMSG01, Common.DEFDSPSUCCESS, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, Common.DEFDSPERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Resets the progress display whether the import succeeded, failed or threw.
                InitGroupProc()                                                     'グループボックス初期化処理
            End Try
        End If

    End Sub

    ''' <summary>
    ''' SDデータ単位の変換処理
    ''' </summary>
    ''' <param name="dtbCsv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExecProcSDData(dtbCsv As DataTable) As Boolean

        ' Converts every CSV row into member and measurement inserts and keeps the shared counters
        ' and tracking lists up to date. The result is False when the trimming step fails or no ID
        ' was tracked; StrErrMessage is set in both cases.
        Dim blnResult As Boolean
        Dim blnExistMember As Boolean
        Dim lngCursor As Long
        Dim strSdId As String
        Dim strMeasuredDate As String
        Dim strMeasuredTime As String
        Dim strGisId As String
        ' Exceptions from DateTime.Parse or from Common calls inside the row loop are not caught
        ' here. They end the file's import in the caller's Catch.
        Dim dtbExistMember As DataTable
        Dim dtbExistMeasure As DataTable
        Dim drwMember As DataRow
        Dim drwMeasure As DataRow
        Dim strKey As String

        '初期化
        blnResult = False
        blnExistMember = False
        lngCursor = 0
        strSdId = String.Empty
        strMeasuredDate = String.Empty
        strMeasuredTime = String.Empty
        strGisId = String.Empty
        ' The member table is read once per call, so members inserted during this call are not in
        ' it. For that reason the AryModifyId check below runs first; it stops a member from being
        ' inserted twice.
        dtbExistMember = ClsCommon.GetMemberData(String.Empty, "")
        dtbExistMeasure = New DataTable

        '会員マスタデータの行を作成
        drwMember = dtbExistMember.Clone.NewRow

        '測定データテーブルの行を作成
        drwMeasure = ClsCommon.GetMeasureData(String.Empty, "").Clone.NewRow

        'キーを指定
        strKey = ClsCommon.GIMDate.Name & " DESC, " & ClsCommon.GIMTime.Name & " DESC "

        '変換情報を設定

        Dim columnPairs As IEnumerable(Of Tuple(Of Common.Column, Common.Column)) = PairList()

        ' Keyed by SD column name, so each SD name must appear only once in PairList, otherwise
        ' ToDictionary throws. A GI column may appear as the value of several keys.
        Dim dictColumns As IDictionary(Of String, Common.Column) = columnPairs.ToDictionary(Function(p) p.Item2.Name, Function(p) p.Item1)

        ' Lists (GI column number, CSV column ordinal) for every CSV column whose header is a
        ' known SD name. Unknown headers are ignored. SD columns missing from the CSV add no pair.
        ' When two SD columns feed the same GI column and both are present, both pairs are kept in
        ' CSV column order, so the later CSV column's value is the one finally written.
        Dim indexPairs As IList(Of Tuple(Of Short, Short)) =
                    dtbCsv.Columns.OfType(Of DataColumn).Select(Function(dc, i) New With {.Column = dc, .Index = i}) _
                    .Where(Function(p) dictColumns.ContainsKey(p.Column.ColumnName)) _
                    .Select(Function(p) New Tuple(Of Short, Short)(dictColumns.Item(p.Column.ColumnName).No, CShort(p.Index))) _
                    .ToList()

        '測定データを編集
        For lngCursor = 0 To dtbCsv.Rows.Count - 1
            'SD行データ取得
            Dim lngWk As Long
            ' Rows are handled in CSV order. That order decides which row of a repeated ID is
            ' treated as the first.
            Dim drwSdRow As DataRow = dtbCsv.Rows(lngCursor)

            strSdId = drwSdRow.Item(ClsCommon.SDId.Name)
            ' Length of the raw SD ID, used to bring the ID to exactly MAXIDLENGTH characters.
            lngWk = strSdId.Length

            'gis会員IDは16桁の為後ろから16桁以内の数値を抜き出す
            If lngWk > Common.MAXIDLENGTH Then
                ' Keeps the last MAXIDLENGTH characters. With a length of 16, a 20-character ID
                ' loses its first 4 characters.
                strSdId = strSdId.Substring(lngWk - Common.MAXIDLENGTH)
            ElseIf lngWk < Common.MAXIDLENGTH Then
                ' Pads short IDs with leading zeros. With a length of 16, "12345" becomes eleven
                ' zeros followed by 12345.
                strSdId = strSdId.PadLeft(Common.MAXIDLENGTH, "0"c)
            End If

            '体脂肪のデータがない場合は取込対象外とする
            If String.IsNullOrEmpty(drwSdRow.Item(ClsCommon.SDFatPer.Name)) = True Then
            Else
                'Guest_IDの場合は取込対象外とする
                If IsGuestId(strSdId) = False Then
                    'gimテーブルの存在チェックを分岐
                    Dim conditionMember As String = String.Empty
                    ' Rows with an empty body-fat value, and guest IDs, never reach this point and
                    ' are not counted. IDs that start with TOP190ID also match measurement rows
                    ' stored under the same ID with that prefix removed. Single quotes are doubled
                    ' so the ID stays one literal inside the filter text.
                    If strSdId.Substring(0, Common.TOP190IDNUM).Equals(Common.TOP190ID) Then
                        ' Matches either the full normalised ID or the ID without its
                        ' TOP190IDNUM-character prefix.
                        conditionMember = ClsCommon.GMId.Name & " = '" & strSdId.Replace("'", "''") & "' OR " & ClsCommon.GMId.Name & " = '" & strSdId.Substring(Common.TOP190IDNUM).Replace("'", "''") & "'"
                    Else
                        ' Other IDs are matched only in their full normalised form.
                        conditionMember = ClsCommon.GMId.Name & " = '" & strSdId.Replace("'", "''") & "'"
                    End If
                    ' Reloaded for each row, newest first, so the duplicate check looks at this
                    ' ID's current measurement rows.
                    dtbExistMeasure = ClsCommon.GetMeasureData(conditionMember, strKey)
                    ' The raw SD date and time strings. IsExistGisMeasureDate and
                    ' AddGisMeasureFromSDData parse them again in their own ways.
                    strMeasuredDate = drwSdRow.Item(ClsCommon.SDMDate.Name)
                    strMeasuredTime = drwSdRow.Item(ClsCommon.SDMTime.Name)

                    'SDカードデータID格納数をカウントアップ
                    LngProcTargetNum += 1

                    ' Refreshes the display once per target row, before the slower checks and
                    ' inserts.
                    ModifyGroupProc()

                    '会員マスタから該当するデータがあるか調査
                    blnExistMember = IsExistGisMemberId(strSdId, dtbExistMember, strGisId)

                    '仮テーブルに該当IDがあるか確認する
                    If IsExistModifyTableId(strSdId) Then
                        ' The ID was already tracked in this run, so the member exists and only
                        ' the measurement is considered. A row whose date and minute already exist
                        ' is skipped silently.
                        If IsExistGisMeasureDate(strMeasuredDate, strMeasuredTime, dtbExistMeasure) Then
                            ' Only a local flag for this row. Nothing is counted or reported.
                            blnResult = False
                        ElseIf AddGisMeasureFromSDData(strSdId, drwMeasure, drwSdRow, indexPairs) Then
                            '測定テーブルに該当データがなかった時、測定データテーブルに新規追加
                            '仮テーブル該当データの追加数をカウントアップ
                            AryModifyIdCount(LngAddPos) += 1
                            'SDカードデータID格納数をカウントアップ
                            LngProcSuccessNum += 1

                            ' The measurement was inserted, so both this ID's run count (through
                            ' LngAddPos) and the success counter have already been raised.
                            ModifyGroupProc()

                        End If
                    Else
                        'GIS会員マスタに該当データがあるか
                        If blnExistMember = True Then
                            ' The member already exists, so no member insert is needed.
                            blnResult = True
                        Else
                            ' New member: the member row is inserted first. If that fails,
                            ' blnResult stays False and neither the measurement nor the count is
                            ' recorded.
                            blnResult = AddGisMemberFromSDData(strSdId, drwMember, drwSdRow)
                        End If

                        ' Reached for an existing member, or for a new member whose insert
                        ' succeeded.
                        If blnResult Then

                            ' A duplicate date/minute skips the row. In that case the ID is not
                            ' tracked, so a later row for it takes this branch again.
                            If IsExistGisMeasureDate(strMeasuredDate, strMeasuredTime, dtbExistMeasure) Then
                                ' The row is skipped and not counted as a success.
                                blnResult = False
                            Else
                                '会員テーブルへのデータ追加に成功した場合
                                '仮テーブルに追加
                                AryModifyId.Add(strGisId)
                                ' The ID is tracked with a count of 1 before the measurement
                                ' insert is tried. strGisId is the member table's stored form when
                                ' the member was found, otherwise the padded SD ID. If the insert
                                ' then fails, the ID stays tracked with count 1.
                                AryModifyIdCount.Add(1)

                                '測定データテーブルに新規追加
                                blnResult = AddGisMeasureFromSDData(strSdId, drwMeasure, drwSdRow, indexPairs)
                            End If
                        End If

                        ' Counts a success only when the measurement insert in this branch
                        ' returned True.
                        If blnResult = True Then
                            'SDカードデータID格納数をカウントアップ
                            LngProcSuccessNum += 1

                            ' Updates the display after each successful insert in the new-ID
                            ' branch.
                            ModifyGroupProc()

                        End If

                    End If
                End If
            End If
        Next

        '測定データテーブルを整理
        blnResult = DeleteOverMeasureData()

        ' A trimming failure takes precedence. Only after trimming succeeds is an empty tracking
        ' list reported as "nothing added".
        If blnResult = False Then
            StrErrMessage = Common.DEFERRMSG05
        ElseIf AryModifyId.Count = 0 Then
            blnResult = False
            ' In folder mode AryModifyId also holds IDs from earlier files, so this message only
            ' appears while nothing has been tracked in the whole run.
            StrErrMessage = Common.DEFERRMSG04
        Else
            blnResult = True
        End If

        ' True only when trimming succeeded and at least one ID is tracked.
        Return blnResult

    End Function

    ''' <summary>
    ''' IDがゲストIDであるか確認する
    ''' </summary>
    ''' <param name="strId">測定データの会員ID</param>
    ''' <returns>True:ゲストIDである／False:ゲストIDでない</returns>
    ''' <remarks></remarks>
    Private Function IsGuestId(strId As String) As Boolean
        ' Returns True only when the ID parses as a Long equal to zero, for example an ID of all
        ' zeros after padding. Text that does not parse, and any non-zero number, returns False.
        Dim blnResult As Boolean = False
        Dim lngResult As Long = 0


        '空文字列の時数値変換する前に判定をかまさないとエラーになる
        If Not strId.Equals(String.Empty) AndAlso Long.TryParse(strId, NumberStyles.Number, Nothing, lngResult) Then
            '数値変換OKだったら、int64からゲストカードかを判断する
            If lngResult = 0 Then
                blnResult = True
            Else
                blnResult = False
            End If
        Else
            blnResult = False
        End If

        ' Non-numeric IDs are never treated as guests, so they go through the normal import.
        Return blnResult
    End Function

    ''' <summary>
    ''' gis_tblへの登録状況を格納する配列の要素を参照し、該当IDが登録されていた場合trueを返す
    ''' </summary>
    ''' <param name="strId">SDカードの会員ID</param>
    ''' <returns>登録状況（true：登録あり／false：登録なし）</returns>
    ''' <remarks></remarks>
    Private Function IsExistModifyTableId(strId As String) As Boolean

        ' Searches this run's tracked IDs for strId. On a match it sets LngAddPos as a side
        ' effect; ExecProcSDData uses it straight after to update the right count. With an empty
        ' list, LngAddPos is left unchanged.
        Dim blnResult As Boolean = False
        Dim blnIsTop190Id As Boolean = False
        Dim lngCursor As Long = 0

        'すでに仮テーブルに使用されているか調査
        If AryModifyId.Count > 0 Then

            ' strId is already MAXIDLENGTH long, so taking the first TOP190IDNUM characters is
            ' within range as long as that count is not larger.
            If strId.Substring(0, Common.TOP190IDNUM).Equals(Common.TOP190ID) Then
                blnIsTop190Id = True
            Else
                blnIsTop190Id = False
            End If

            ' Linear scan. The first matching entry wins.
            For lngCursor = 0 To AryModifyId.Count - 1
                '先頭0パディング16桁にしている為、"000000**********"パターンの場合を考慮
                If AryModifyId(lngCursor).ToString.Length = Common.MAX190IDLENGTH Then
                    If blnIsTop190Id Then
                        If AryModifyId(lngCursor).Equals(strId.Substring(Common.TOP190IDNUM)) Then
                            LngAddPos = lngCursor
                            blnResult = True
                            Exit For
                        End If
                    End If
                Else
                    ' All other entries must equal the full normalised ID.
                    If AryModifyId(lngCursor).Equals(strId) Then
                        LngAddPos = lngCursor
                        blnResult = True
                        Exit For
                    End If
                End If
            Next

        End If

        ' True means the ID was already handled in this run and LngAddPos points at its entry.
        Return blnResult

    End Function

    ''' <summary>
    ''' 会員マスタに該当会員IDのデータがあるか確認
    ''' </summary>
    ''' <param name="strId">SDカードの会員ID</param>
    ''' <param name="dtbGisMember">会員マスタのデータ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsExistGisMemberId(strId As String, dtbGisMember As DataTable, ByRef strGisId As String) As Boolean
        ' Looks for strId among the member rows that ExecProcSDData loaded once. Through strGisId
        ' it also returns the ID exactly as stored when found, or strId itself when not found.
        Dim blnResult As Boolean
        Dim lngCursor As Long

        blnResult = False
        lngCursor = 0
        ' The default is used when no member matches. ExecProcSDData then tracks the padded SD ID.
        strGisId = strId

        ' Linear scan over every member row, done for each target CSV row.
        For lngCursor = 0 To (dtbGisMember.Rows.Count - 1)
            '会員マスタに該当IDがあるか
            If CStr(dtbGisMember.Rows(lngCursor).Item(ClsCommon.GMId.Name).PadLeft(Common.MAXIDLENGTH, "0")).Equals(strId) Then
                blnResult = True
                ' Returns the stored, unpadded ID. That is the form AryModifyId records, and what
                ' IsExistModifyTableId later compares against.
                strGisId = dtbGisMember.Rows(lngCursor).Item(ClsCommon.GMId.Name)
                Exit For
            End If
        Next

        ' True only for an exact match after padding.
        Return blnResult

    End Function

    ''' <summary>
    ''' 測定データに該当日時のデータがあるかを調査する
    ''' </summary>
    ''' <param name="strDate"></param>
    ''' <param name="strTime"></param>
    ''' <param name="dtbGisMeasure"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsExistGisMeasureDate(strDate As String, strTime As String, dtbGisMeasure As DataTable) As Boolean

        ' Checks whether any measurement row in dtbGisMeasure has the same date and the same hour
        ' and minute as the SD row. The SD values are reformatted to the stored text formats and
        ' compared as strings.
        Dim blnResult As Boolean
        Dim lngCursor As Long

        blnResult = False
        lngCursor = 0
        Dim dtExistsMeasuredDate As DateTime
        Dim dtExistsMeasuredTime As DateTime
        Dim strExistsMeasuredDate As String
        Dim strExistsMeasuredTime As String

        ' DateTime.Parse uses the current culture and throws on text it cannot read. Nothing here
        ' catches that, so the exception reaches the importing method's Catch.
        dtExistsMeasuredDate = DateTime.Parse(strDate)
        ' The "/" in a custom format is the culture's date separator, so the text matches the
        ' stored dates only when that separator is "/".
        strExistsMeasuredDate = dtExistsMeasuredDate.ToString("yyyy/MM/dd")

        dtExistsMeasuredTime = DateTime.Parse(strTime)
        ' Seconds are dropped, so two measurements in the same minute count as duplicates.
        strExistsMeasuredTime = dtExistsMeasuredTime.ToString("HH:mm")



        ' An empty table, meaning no earlier measurement for this ID, always returns False.
        For lngCursor = 0 To (dtbGisMeasure.Rows.Count - 1)
            '測定データに該当日時があるか
            If dtbGisMeasure.Rows(lngCursor).Item(ClsCommon.GIMDate.Name).Equals(strExistsMeasuredDate) AndAlso dtbGisMeasure.Rows(lngCursor).Item(ClsCommon.GIMTime.Name).Equals(strExistsMeasuredTime) Then
                blnResult = True
                Exit For
            End If
        Next

        Return blnResult

    End Function

    ''' <summary>
    ''' SDデータから会員マスタテーブルへのデータ追加処理
    ''' </summary>
    ''' <param name="strId">会員ID</param>
    ''' <param name="drwGisMember">会員マスタテーブルの行</param>
    ''' <param name="drwSDData">登録元となるsdデータの行</param>
    ''' <returns>True:登録成功／False:登録失敗</returns>
    ''' <remarks></remarks>
    Private Function AddGisMemberFromSDData(strId As String, drwGisMember As DataRow, drwSDData As DataRow) As Boolean
        ' Fills the shared member row from one SD row and inserts it. It returns True only if
        ' InsertMember returns True; any exception, including a non-numeric age, is swallowed and
        ' gives False.
        Dim blnResult As Boolean
        Dim intCursor As Short
        Dim lngBirthYear As Long
        Dim strBirthDay As String

        blnResult = False
        lngBirthYear = 0
        strBirthDay = String.Empty
        intCursor = 0

        Try

            ' The row is reused between calls, so every column is blanked first. Otherwise values
            ' from the previous member would leak in.
            For intCursor = 0 To Common.GMClmCount - 1

                drwGisMember(intCursor) = String.Empty

            Next

            '誕生日計算　登録日付の年－年齢－1/1と仮定する
            lngBirthYear = DateTime.Now.Year - Int32.Parse(drwSDData(ClsCommon.SDAge.Name))
            strBirthDay = lngBirthYear.ToString & Common.DEFGISBIRTHMD

            ' The normalised ID is the key, while the name field gets the raw, unnormalised SD ID.
            drwGisMember(ClsCommon.GMId.No) = strId
            drwGisMember(ClsCommon.GMName.No) = drwSDData(ClsCommon.SDId.Name)
            drwGisMember(ClsCommon.GMKana.No) = String.Empty
            drwGisMember(ClsCommon.GMPass.No) = Common.DEFGISMEMBERPASS
            drwGisMember(ClsCommon.GMBirthday.No) = strBirthDay
            drwGisMember(ClsCommon.GMGender.No) = drwSDData(ClsCommon.SDGender.Name)
            drwGisMember(ClsCommon.GMBodyType.No) = drwSDData(ClsCommon.SDBodyType.Name)
            drwGisMember(ClsCommon.GMHeight.No) = drwSDData(ClsCommon.SDHeight.Name)
            drwGisMember(ClsCommon.GMChildBirth.No) = String.Empty
            drwGisMember(ClsCommon.GMPregWeight.No) = String.Empty
            ' Registration and update stamps both use the same local time format.
            drwGisMember(ClsCommon.GMAddDate.No) = DateTime.Now.ToString("yyyy/MM/dd")
            drwGisMember(ClsCommon.GMAddTime.No) = DateTime.Now.ToString("HH:mm:ss")
            drwGisMember(ClsCommon.GMUpDate.No) = DateTime.Now.ToString("yyyy/MM/dd")
            drwGisMember(ClsCommon.GMUpTime.No) = DateTime.Now.ToString("HH:mm:ss")

            ' A False return from InsertMember leaves blnResult False without an exception.
            If ClsCommon.InsertMember(drwGisMember) = True Then
                blnResult = True
            End If

        Catch ex As Exception
        End Try

        Return blnResult
    End Function

    ''' <summary>
    ''' Item1 holds the first argument and Item2 the second. PairList always passes the GI column
    ''' first and the SD column second, and ExecProcSDData depends on that order: Item2 names the
    ''' CSV column and Item1 gives the target number.
    ''' </summary>
    Private Function CreatePair(fromColumn As Common.Column, toColumn As Common.Column) As Tuple(Of Common.Column, Common.Column)
        Return New Tuple(Of Common.Column, Common.Column)(fromColumn, toColumn)
    End Function

    ''' <summary>
    ''' SDデータから測定データテーブルへのデータ追加処理
    ''' </summary>
    ''' <param name="drwGisMeasure">測定データテーブルの行</param>
    ''' <param name="drwSDData">登録元となるsdデータの行</param>
    ''' <returns>True:登録成功／False:登録失敗</returns>
    ''' <remarks></remarks>
    Private Function AddGisMeasureFromSDData(strId As String, drwGisMeasure As DataRow, drwSDData As DataRow, indexPairs As IEnumerable(Of Tuple(Of Short, Short))) As Boolean
        ' Fills the shared measurement row from one SD row and inserts it. It returns
        ' InsertMeasure's result, or False if anything throws, because exceptions are swallowed.
        Dim blnResult As Boolean
        Dim intCursor As Short
        Dim dtMeasuredDate As DateTime
        Dim dtMeasuredTime As DateTime

        ' These four columns are set explicitly below. Skipping them in the copy loop keeps the
        ' normalised ID and the reformatted date/time from being overwritten by raw CSV values.
        Dim ignoreColumnList As IList(Of Short) = New Short() {ClsCommon.GIId.No, ClsCommon.GIMDate.No, ClsCommon.GIMTime.No, ClsCommon.GISokuteiLongDate.No}

        blnResult = False
        intCursor = 0

        Try

            ' Blanks every column first, because the row is reused. GI columns with no matching
            ' CSV column end up empty.
            For intCursor = 0 To Common.GIClmCount - 1

                drwGisMeasure(intCursor) = String.Empty

            Next

            '同じ値を使う項目を予め設定
            dtMeasuredDate = DateTime.Parse(drwSDData(ClsCommon.SDMDate.Name))
            ' Parsed with the current culture. Unreadable text throws and is caught below, which
            ' gives False.
            dtMeasuredTime = DateTime.Parse(drwSDData(ClsCommon.SDMTime.Name))

            drwGisMeasure(ClsCommon.GIId.No) = strId
            ' Uses the same text formats as IsExistGisMeasureDate, so later duplicate checks can
            ' find this row.
            drwGisMeasure(ClsCommon.GIMDate.No) = dtMeasuredDate.ToString("yyyy/MM/dd")
            drwGisMeasure(ClsCommon.GIMTime.No) = dtMeasuredTime.ToString("HH:mm")
            ' The long-date column receives the same formatted date as GIMDate.
            drwGisMeasure(ClsCommon.GISokuteiLongDate.No) = dtMeasuredDate.ToString("yyyy/MM/dd")

            ' Copies values in indexPairs order. When two CSV columns feed one GI column, the
            ' later one wins.
            For Each item In indexPairs
                If Not ignoreColumnList.Contains(item.Item1) Then
                    drwGisMeasure(item.Item1) = drwSDData(item.Item2)
                End If
            Next

            blnResult = ClsCommon.InsertMeasure(drwGisMeasure)
        Catch ex As Exception
        End Try

        ' False covers both a failed insert and any exception.
        Return blnResult

    End Function

    ''' <summary>
    ''' 測定データテーブルの整理を行う
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeleteOverMeasureData() As Boolean

        ' For each ID whose count in this run exceeds MAXMEASURENUM, removes up to that excess
        ' number of rows, starting just past position lngLimit in the newest-first list. It
        ' returns False only if an exception occurs; DeleteMeasure's own result is ignored.
        Dim blnResult As Boolean
        Dim lngCursorModify As Long
        Dim lngCursorMeasured As Long
        ' Deleted rows are taken from zero-based positions lngLimit+1 onward in the newest-first
        ' table.
        Dim lngLimit As Long = 998  '測定データテーブルに残すべきデータの最後の位置（lngcursorからの位置）

        Dim strIdModify As String = String.Empty
        Dim strDateModify As String = String.Empty
        Dim strTimeModify As String = String.Empty
        Dim strCndGisId As String = String.Empty
        Dim strKey As String

        blnResult = True
        lngCursorModify = 0
        lngCursorMeasured = 0

        ''ディレクティブSt
        strKey = ClsCommon.GIMDate.Name & " DESC, " & ClsCommon.GIMTime.Name & " DESC "
        Dim dtbMeasure As New DataTable
        ''ディレクティブEd

        Try

            ' Only this run's added count is compared, not the total number of rows stored for the
            ' ID.
            For lngCursorModify = 0 To Me.AryModifyIdCount.Count - 1
                If Me.AryModifyIdCount(lngCursorModify) > Common.MAXMEASURENUM Then
                    'idカラムの文字列をcount分行う
                    strIdModify = Me.AryModifyId(lngCursorModify)
                    Dim lngOverNum As Long

                    ' Excess for this run. A count of MAXMEASURENUM+3 gives 3.
                    lngOverNum = Me.AryModifyIdCount(lngCursorModify) - Common.MAXMEASURENUM

                    'ディレクティブSt
                    strCndGisId = ClsCommon.GMId.Name & " = '" & strIdModify.Replace("'", "''") & "'"
                    'データテーブルにデータ取得
                    dtbMeasure = ClsCommon.GetMeasureData(strCndGisId, strKey)
                    'ディレクティブEd

                    For lngCursorMeasured = 1 To lngOverNum
                        'データ行数を超えないか
                        If (lngLimit + lngCursorMeasured) < dtbMeasure.Rows.Count Then
                            ' Date and time are read by column ordinal, so they must lie at the
                            ' GIMDate.No and GIMTime.No positions of this table.
                            strDateModify = dtbMeasure.Rows(lngLimit + lngCursorMeasured).Item(ClsCommon.GIMDate.No)
                            strTimeModify = dtbMeasure.Rows(lngLimit + lngCursorMeasured).Item(ClsCommon.GIMTime.No)

                            ' Deletes by ID, date and time.
                            ClsCommon.DeleteMeasure(strIdModify, strDateModify, strTimeModify)
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            ' Any exception stops the trimming. Rows deleted before it stay deleted, and
            ' ExecProcSDData then reports DEFERRMSG05.
            blnResult = False
        End Try

        Return blnResult

    End Function

    ''' <summary>
    ''' GIS項目とSDデータ列の対応一覧
    ''' </summary>
    ''' <returns>（GIS項目, SDデータ列）の組</returns>
    ''' <remarks></remarks>
    Private Iterator Function PairList() As IEnumerable(Of Tuple(Of Common.Column, Common.Column))
        ' Yields (GI column, SD column) pairs in this order. The SD names are the keys of
        ' ExecProcSDData's dictionary, so each SD column may appear only once, while a GI column
        ' may be fed by two SD columns.
        Yield CreatePair(ClsCommon.GIModel, ClsCommon.SDModel)
        ' ID, date and time are listed here but are protected in AddGisMeasureFromSDData, so their
        ' CSV values are never copied directly.
        Yield CreatePair(ClsCommon.GIId, ClsCommon.SDId)
        Yield CreatePair(ClsCommon.GIStatus, ClsCommon.SDStatus)
        Yield CreatePair(ClsCommon.GIContactCondition, ClsCommon.SDContactCondition)
        Yield CreatePair(ClsCommon.GIMDate, ClsCommon.SDMDate)
        Yield CreatePair(ClsCommon.GIMTime, ClsCommon.SDMTime)
        Yield CreatePair(ClsCommon.GIBodyType, ClsCommon.SDBodyType)
        Yield CreatePair(ClsCommon.GIGender, ClsCommon.SDGender)
        Yield CreatePair(ClsCommon.GIAge, ClsCommon.SDAge)
        Yield CreatePair(ClsCommon.GIHeight, ClsCommon.SDHeight)
        Yield CreatePair(ClsCommon.GITare, ClsCommon.SDTare)
        Yield CreatePair(ClsCommon.GIWeight, ClsCommon.SDWeight)
        Yield CreatePair(ClsCommon.GIFatPer, ClsCommon.SDFatPer)
        Yield CreatePair(ClsCommon.GIFatMass, ClsCommon.SDFatMass)
        Yield CreatePair(ClsCommon.GIFfm, ClsCommon.SDFfm)
        Yield CreatePair(ClsCommon.GIMuscleMass, ClsCommon.SDMuscleMass)
        Yield CreatePair(ClsCommon.GIMuscleScore, ClsCommon.SDMuscleScore)
        Yield CreatePair(ClsCommon.GIBoneMass, ClsCommon.SDBoneMass)
        Yield CreatePair(ClsCommon.GITbwMass, ClsCommon.SDTbwMass)
        Yield CreatePair(ClsCommon.GITbwPer, ClsCommon.SDTbwPer)
        Yield CreatePair(ClsCommon.GIIcw, ClsCommon.SDIcw)
        Yield CreatePair(ClsCommon.GIEcw, ClsCommon.SDEcw)
        Yield CreatePair(ClsCommon.GIBmi, ClsCommon.SDBmi)
        Yield CreatePair(ClsCommon.GIStdWeight, ClsCommon.SDStdWeight)
        Yield CreatePair(ClsCommon.GIObesity, ClsCommon.SDObesity)
        Yield CreatePair(ClsCommon.GIStdFatPer, ClsCommon.SDStdFatPer)
        Yield CreatePair(ClsCommon.GIStdMuscleMass, ClsCommon.SDStdMuscleMass)
        Yield CreatePair(ClsCommon.GIVfr, ClsCommon.SDVfr)
        Yield CreatePair(ClsCommon.GILegPoint, ClsCommon.SDLegPoint)
        Yield CreatePair(ClsCommon.GIBmrKcal, ClsCommon.SDBmrKc)
        Yield CreatePair(ClsCommon.GIBmrLevel, ClsCommon.SDBmrLevel)
        Yield CreatePair(ClsCommon.GIBalArm, ClsCommon.SDBalArm)
        Yield CreatePair(ClsCommon.GIBalLeg, ClsCommon.SDBalLeg)
        Yield CreatePair(ClsCommon.GIAthPoint, ClsCommon.SDAthPoint)
        Yield CreatePair(ClsCommon.GIGoalFatPer, ClsCommon.SDGoalFatPer)
        Yield CreatePair(ClsCommon.GIGoalWeight, ClsCommon.SDGoalWeight)
        Yield CreatePair(ClsCommon.GIGoalFatMass, ClsCommon.SDGoalFatMass)
        ' GIGoalFatMass has two possible SD sources. Whichever is present in the CSV feeds it; if
        ' both are present, the later CSV column overwrites the earlier.
        Yield CreatePair(ClsCommon.GIGoalFatMass, ClsCommon.SDGoalFatMassMC780AN)
        Yield CreatePair(ClsCommon.GIGoalDifFatMass, ClsCommon.SDGoalDifFatMass)
        Yield CreatePair(ClsCommon.GIRlgFatPer, ClsCommon.SDRlgFatPer)
        Yield CreatePair(ClsCommon.GIRlgFatMass, ClsCommon.SDRlgFatMass)
        Yield CreatePair(ClsCommon.GIRlgFfm, ClsCommon.SDRlgFfm)
        Yield CreatePair(ClsCommon.GIRlgMuscleMass, ClsCommon.SDRlgMuscleMass)
        Yield CreatePair(ClsCommon.GIRlgFatScore, ClsCommon.SDRlgFatScore)
        Yield CreatePair(ClsCommon.GIRlgMusScore, ClsCommon.SDRlgMusScore)
        Yield CreatePair(ClsCommon.GILlgFatPer, ClsCommon.SDLlgFatPer)
        Yield CreatePair(ClsCommon.GILlgFatMass, ClsCommon.SDLlgFatMass)
        Yield CreatePair(ClsCommon.GILlgFfm, ClsCommon.SDLlgFfm)
        Yield CreatePair(ClsCommon.GILlgMuscleMass, ClsCommon.SDLlgMuscleMass)
        Yield CreatePair(ClsCommon.GILlgFatScore, ClsCommon.SDLlgFatScore)
        Yield CreatePair(ClsCommon.GILlgMusScore, ClsCommon.SDLlgMusScore)
        Yield CreatePair(ClsCommon.GIRamFatPer, ClsCommon.SDRamFatPer)
        Yield CreatePair(ClsCommon.GIRamFatMass, ClsCommon.SDRamFatMass)
        Yield CreatePair(ClsCommon.GIRamFfm, ClsCommon.SDRamFfm)
        Yield CreatePair(ClsCommon.GIRamMuscleMass, ClsCommon.SDRamMuscleMass)
        Yield CreatePair(ClsCommon.GIRamFatScore, ClsCommon.SDRamFatScore)
        Yield CreatePair(ClsCommon.GIRamMusScore, ClsCommon.SDRamMusScore)
        Yield CreatePair(ClsCommon.GILamFatPer, ClsCommon.SDLamFatPer)
        Yield CreatePair(ClsCommon.GILamFatMass, ClsCommon.SDLamFatMass)
        Yield CreatePair(ClsCommon.GILamFfm, ClsCommon.SDLamFfm)
        Yield CreatePair(ClsCommon.GILamMuscleMass, ClsCommon.SDLamMuscleMass)
        Yield CreatePair(ClsCommon.GILamFatScore, ClsCommon.SDLamFatScore)
        Yield CreatePair(ClsCommon.GILamMusScore, ClsCommon.SDLamMusScore)
        Yield CreatePair(ClsCommon.GITruFatPer, ClsCommon.SDTruFatPer)
        Yield CreatePair(ClsCommon.GITruFatMass, ClsCommon.SDTruFatMass)
        Yield CreatePair(ClsCommon.GITruFfm, ClsCommon.SDTruFfm)
        Yield CreatePair(ClsCommon.GITruMuscleMass, ClsCommon.SDTruMuscleMass)
        Yield CreatePair(ClsCommon.GITruFatScore, ClsCommon.SDTruFatScore)
        Yield CreatePair(ClsCommon.GITruMusScore, ClsCommon.SDTruMusScore)
        ' From here each impedance GI column takes its value from either of two SD columns, using
        ' the same last-column-wins rule.
        Yield CreatePair(ClsCommon.GILbdR1, ClsCommon.SDLbdR1MC780AN)
        Yield CreatePair(ClsCommon.GILbdR1, ClsCommon.SDLbdR1)
        Yield CreatePair(ClsCommon.GILbdX1, ClsCommon.SDLbdX1MC780AN)
        Yield CreatePair(ClsCommon.GILbdX1, ClsCommon.SDLbdX1)
        Yield CreatePair(ClsCommon.GILbdR5, ClsCommon.SDLbdR5MC780AN)
        Yield CreatePair(ClsCommon.GILbdR5, ClsCommon.SDLbdR5)
        Yield CreatePair(ClsCommon.GILbdX5, ClsCommon.SDLbdX5MC780AN)
        Yield CreatePair(ClsCommon.GILbdX5, ClsCommon.SDLbdX5)
        Yield CreatePair(ClsCommon.GILbdR50, ClsCommon.SDLbdR50MC780AN)
        Yield CreatePair(ClsCommon.GILbdR50, ClsCommon.SDLbdR50)
        Yield CreatePair(ClsCommon.GILbdX50, ClsCommon.SDLbdX50MC780AN)
        Yield CreatePair(ClsCommon.GILbdX50, ClsCommon.SDLbdX50)
        Yield CreatePair(ClsCommon.GILbdR250, ClsCommon.SDLbdR250MC780AN)
        Yield CreatePair(ClsCommon.GILbdR250, ClsCommon.SDLbdR250)
        Yield CreatePair(ClsCommon.GILbdX250, ClsCommon.SDLbdX250MC780AN)
        Yield CreatePair(ClsCommon.GILbdX250, ClsCommon.SDLbdX250)
        Yield CreatePair(ClsCommon.GILbdR500, ClsCommon.SDLbdR500MC780AN)
        Yield CreatePair(ClsCommon.GILbdR500, ClsCommon.SDLbdR500)
        Yield CreatePair(ClsCommon.GILbdX500, ClsCommon.SDLbdX500MC780AN)
        Yield CreatePair(ClsCommon.GILbdX500, ClsCommon.SDLbdX500)
        Yield CreatePair(ClsCommon.GILbdR1000, ClsCommon.SDLbdR1000MC780AN)
        Yield CreatePair(ClsCommon.GILbdR1000, ClsCommon.SDLbdR1000)
        Yield CreatePair(ClsCommon.GILbdX1000, ClsCommon.SDLbdX1000MC780AN)
        Yield CreatePair(ClsCommon.GILbdX1000, ClsCommon.SDLbdX1000)
        Yield CreatePair(ClsCommon.GIRlgR1, ClsCommon.SDRlgR1MC780AN)
        Yield CreatePair(ClsCommon.GIRlgR1, ClsCommon.SDRlgR1)
        Yield CreatePair(ClsCommon.GIRlgX1, ClsCommon.SDRlgX1MC780AN)
        Yield CreatePair(ClsCommon.GIRlgX1, ClsCommon.SDRlgX1)
        Yield CreatePair(ClsCommon.GIRlgR5, ClsCommon.SDRlgR5MC780AN)
        Yield CreatePair(ClsCommon.GIRlgR5, ClsCommon.SDRlgR5)
        Yield CreatePair(ClsCommon.GIRlgX5, ClsCommon.SDRlgX5MC780AN)
        Yield CreatePair(ClsCommon.GIRlgX5, ClsCommon.SDRlgX5)
        Yield CreatePair(ClsCommon.GIRlgR50, ClsCommon.SDRlgR50MC780AN)
        Yield CreatePair(ClsCommon.GIRlgR50, ClsCommon.SDRlgR50)
        Yield CreatePair(ClsCommon.GIRlgX50, ClsCommon.SDRlgX50MC780AN)
        Yield CreatePair(ClsCommon.GIRlgX50, ClsCommon.SDRlgX50)
        Yield CreatePair(ClsCommon.GIRlgR250, ClsCommon.SDRlgR250MC780AN)
        Yield CreatePair(ClsCommon.GIRlgR250, ClsCommon.SDRlgR250)
        Yield CreatePair(ClsCommon.GIRlgX250, ClsCommon.SDRlgX250MC780AN)
        Yield CreatePair(ClsCommon.GIRlgX250, ClsCommon.SDRlgX250)
        Yield CreatePair(ClsCommon.GIRlgR500, ClsCommon.SDRlgR500MC780AN)
        Yield CreatePair(ClsCommon.GIRlgR500, ClsCommon.SDRlgR500)
        Yield CreatePair(ClsCommon.GIRlgX500, ClsCommon.SDRlgX500MC780AN)
        Yield CreatePair(ClsCommon.GIRlgX500, ClsCommon.SDRlgX500)
        Yield CreatePair(ClsCommon.GIRlgR1000, ClsCommon.SDRlgR1000MC780AN)
        Yield CreatePair(ClsCommon.GIRlgR1000, ClsCommon.SDRlgR1000)
        Yield CreatePair(ClsCommon.GIRlgX1000, ClsCommon.SDRlgX1000MC780AN)
        Yield CreatePair(ClsCommon.GIRlgX1000, ClsCommon.SDRlgX1000)
        Yield CreatePair(ClsCommon.GILlgR1, ClsCommon.SDLlgR1MC780AN)
        Yield CreatePair(ClsCommon.GILlgR1, ClsCommon.SDLlgR1)
        Yield CreatePair(ClsCommon.GILlgX1, ClsCommon.SDLlgX1MC780AN)
        Yield CreatePair(ClsCommon.GILlgX1, ClsCommon.SDLlgX1)
        Yield CreatePair(ClsCommon.GILlgR5, ClsCommon.SDLlgR5MC780AN)
        Yield CreatePair(ClsCommon.GILlgR5, ClsCommon.SDLlgR5)
        Yield CreatePair(ClsCommon.GILlgX5, ClsCommon.SDLlgX5MC780AN)
        Yield CreatePair(ClsCommon.GILlgX5, ClsCommon.SDLlgX5)
        Yield CreatePair(ClsCommon.GILlgR50, ClsCommon.SDLlgR50MC780AN)
        Yield CreatePair(ClsCommon.GILlgR50, ClsCommon.SDLlgR50)
        Yield CreatePair(ClsCommon.GILlgX50, ClsCommon.SDLlgX50MC780AN)
        Yield CreatePair(ClsCommon.GILlgX50, ClsCommon.SDLlgX50)
        Yield CreatePair(ClsCommon.GILlgR250, ClsCommon.SDLlgR250MC780AN)
        Yield CreatePair(ClsCommon.GILlgR250, ClsCommon.SDLlgR250)
        Yield CreatePair(ClsCommon.GILlgX250, ClsCommon.SDLlgX250MC780AN)
        Yield CreatePair(ClsCommon.GILlgX250, ClsCommon.SDLlgX250)
        Yield CreatePair(ClsCommon.GILlgR500, ClsCommon.SDLlgR500MC780AN)
        Yield CreatePair(ClsCommon.GILlgR500, ClsCommon.SDLlgR500)
        Yield CreatePair(ClsCommon.GILlgX500, ClsCommon.SDLlgX500MC780AN)
        Yield CreatePair(ClsCommon.GILlgX500, ClsCommon.SDLlgX500)
        Yield CreatePair(ClsCommon.GILlgR1000, ClsCommon.SDLlgR1000MC780AN)
        Yield CreatePair(ClsCommon.GILlgR1000, ClsCommon.SDLlgR1000)
        Yield CreatePair(ClsCommon.GILlgX1000, ClsCommon.SDLlgX1000MC780AN)
        Yield CreatePair(ClsCommon.GILlgX1000, ClsCommon.SDLlgX1000)
        Yield CreatePair(ClsCommon.GIRamR1, ClsCommon.SDRamR1MC780AN)
        Yield CreatePair(ClsCommon.GIRamR1, ClsCommon.SDRamR1)
        Yield CreatePair(ClsCommon.GIRamX1, ClsCommon.SDRamX1MC780AN)
        Yield CreatePair(ClsCommon.GIRamX1, ClsCommon.SDRamX1)
        Yield CreatePair(ClsCommon.GIRamR5, ClsCommon.SDRamR5MC780AN)
        Yield CreatePair(ClsCommon.GIRamR5, ClsCommon.SDRamR5)
        Yield CreatePair(ClsCommon.GIRamX5, ClsCommon.SDRamX5MC780AN)
        Yield CreatePair(ClsCommon.GIRamX5, ClsCommon.SDRamX5)
        Yield CreatePair(ClsCommon.GIRamR50, ClsCommon.SDRamR50MC780AN)
        Yield CreatePair(ClsCommon.GIRamR50, ClsCommon.SDRamR50)
        Yield CreatePair(ClsCommon.GIRamX50, ClsCommon.SDRamX50MC780AN)
        Yield CreatePair(ClsCommon.GIRamX50, ClsCommon.SDRamX50)
        Yield CreatePair(ClsCommon.GIRamR250, ClsCommon.SDRamR250MC780AN)
        Yield CreatePair(ClsCommon.GIRamR250, ClsCommon.SDRamR250)
        Yield CreatePair(ClsCommon.GIRamX250, ClsCommon.SDRamX250MC780AN)
        Yield CreatePair(ClsCommon.GIRamX250, ClsCommon.SDRamX250)
        Yield CreatePair(ClsCommon.GIRamR500, ClsCommon.SDRamR500MC780AN)
        Yield CreatePair(ClsCommon.GIRamR500, ClsCommon.SDRamR500)
        Yield CreatePair(ClsCommon.GIRamX500, ClsCommon.SDRamX500MC780AN)
        Yield CreatePair(ClsCommon.GIRamX500, ClsCommon.SDRamX500)
        Yield CreatePair(ClsCommon.GIRamR1000, ClsCommon.SDRamR1000MC780AN)
        Yield CreatePair(ClsCommon.GIRamR1000, ClsCommon.SDRamR1000)
        Yield CreatePair(ClsCommon.GIRamX1000, ClsCommon.SDRamX1000MC780AN)
        Yield CreatePair(ClsCommon.GIRamX1000, ClsCommon.SDRamX1000)
        Yield CreatePair(ClsCommon.GILamR1, ClsCommon.SDLamR1MC780AN)
        Yield CreatePair(ClsCommon.GILamR1, ClsCommon.SDLamR1)
        Yield CreatePair(ClsCommon.GILamX1, ClsCommon.SDLamX1MC780AN)
        Yield CreatePair(ClsCommon.GILamX1, ClsCommon.SDLamX1)
        Yield CreatePair(ClsCommon.GILamR5, ClsCommon.SDLamR5MC780AN)
        Yield CreatePair(ClsCommon.GILamR5, ClsCommon.SDLamR5)
        Yield CreatePair(ClsCommon.GILamX5, ClsCommon.SDLamX5MC780AN)
        Yield CreatePair(ClsCommon.GILamX5, ClsCommon.SDLamX5)
        Yield CreatePair(ClsCommon.GILamR50, ClsCommon.SDLamR50MC780AN)
        Yield CreatePair(ClsCommon.GILamR50, ClsCommon.SDLamR50)
        Yield CreatePair(ClsCommon.GILamX50, ClsCommon.SDLamX50MC780AN)
        Yield CreatePair(ClsCommon.GILamX50, ClsCommon.SDLamX50)
        Yield CreatePair(ClsCommon.GILamR250, ClsCommon.SDLamR250MC780AN)
        Yield CreatePair(ClsCommon.GILamR250, ClsCommon.SDLamR250)
        Yield CreatePair(ClsCommon.GILamX250, ClsCommon.SDLamX250MC780AN)
        Yield CreatePair(ClsCommon.GILamX250, ClsCommon.SDLamX250)
        Yield CreatePair(ClsCommon.GILamR500, ClsCommon.SDLamR500MC780AN)
        Yield CreatePair(ClsCommon.GILamR500, ClsCommon.SDLamR500)
        Yield CreatePair(ClsCommon.GILamX500, ClsCommon.SDLamX500MC780AN)
        Yield CreatePair(ClsCommon.GILamX500, ClsCommon.SDLamX500)
        Yield CreatePair(ClsCommon.GILamR1000, ClsCommon.SDLamR1000MC780AN)
        Yield CreatePair(ClsCommon.GILamR1000, ClsCommon.SDLamR1000)
        Yield CreatePair(ClsCommon.GILamX1000, ClsCommon.SDLamX1000MC780AN)
        Yield CreatePair(ClsCommon.GILamX1000, ClsCommon.SDLamX1000)
        Yield CreatePair(ClsCommon.GIBlgR1, ClsCommon.SDBlgR1MC780AN)
        Yield CreatePair(ClsCommon.GIBlgR1, ClsCommon.SDBlgR1)
        Yield CreatePair(ClsCommon.GIBlgX1, ClsCommon.SDBlgX1MC780AN)
        Yield CreatePair(ClsCommon.GIBlgX1, ClsCommon.SDBlgX1)
        Yield CreatePair(ClsCommon.GIBlgR5, ClsCommon.SDBlgR5MC780AN)
        Yield CreatePair(ClsCommon.GIBlgR5, ClsCommon.SDBlgR5)
        Yield CreatePair(ClsCommon.GIBlgX5, ClsCommon.SDBlgX5MC780AN)
        Yield CreatePair(ClsCommon.GIBlgX5, ClsCommon.SDBlgX5)
        Yield CreatePair(ClsCommon.GIBlgR50, ClsCommon.SDBlgR50MC780AN)
        Yield CreatePair(ClsCommon.GIBlgR50, ClsCommon.SDBlgR50)
        Yield CreatePair(ClsCommon.GIBlgX50, ClsCommon.SDBlgX50MC780AN)
        Yield CreatePair(ClsCommon.GIBlgX50, ClsCommon.SDBlgX50)
        Yield CreatePair(ClsCommon.GIBlgR250, ClsCommon.SDBlgR250MC780AN)
        Yield CreatePair(ClsCommon.GIBlgR250, ClsCommon.SDBlgR250)
        Yield CreatePair(ClsCommon.GIBlgX250, ClsCommon.SDBlgX250MC780AN)
        Yield CreatePair(ClsCommon.GIBlgX250, ClsCommon.SDBlgX250)
        Yield CreatePair(ClsCommon.GIBlgR500, ClsCommon.SDBlgR500MC780AN)
        Yield CreatePair(ClsCommon.GIBlgR500, ClsCommon.SDBlgR500)
        Yield CreatePair(ClsCommon.GIBlgX500, ClsCommon.SDBlgX500MC780AN)
        Yield CreatePair(ClsCommon.GIBlgX500, ClsCommon.SDBlgX500)
        Yield CreatePair(ClsCommon.GIBlgR1000, ClsCommon.SDBlgR1000MC780AN)
        Yield CreatePair(ClsCommon.GIBlgR1000, ClsCommon.SDBlgR1000)
        Yield CreatePair(ClsCommon.GIBlgX1000, ClsCommon.SDBlgX1000MC780AN)
        Yield CreatePair(ClsCommon.GIBlgX1000, ClsCommon.SDBlgX1000)
        ' These GI columns each have a single SD source.
        Yield CreatePair(ClsCommon.GIRbdR1, ClsCommon.SDRbdR1)
        Yield CreatePair(ClsCommon.GIRbdX1, ClsCommon.SDRbdX1)
        Yield CreatePair(ClsCommon.GIRbdR5, ClsCommon.SDRbdR5)
        Yield CreatePair(ClsCommon.GIRbdX5, ClsCommon.SDRbdX5)
        Yield CreatePair(ClsCommon.GIRbdR50, ClsCommon.SDRbdR50)
        Yield CreatePair(ClsCommon.GIRbdX50, ClsCommon.SDRbdX50)
        Yield CreatePair(ClsCommon.GIRbdR250, ClsCommon.SDRbdR250)
        Yield CreatePair(ClsCommon.GIRbdX250, ClsCommon.SDRbdX250)
        Yield CreatePair(ClsCommon.GIRbdR500, ClsCommon.SDRbdR500)
        Yield CreatePair(ClsCommon.GIRbdX500, ClsCommon.SDRbdX500)
        Yield CreatePair(ClsCommon.GIRbdR1000, ClsCommon.SDRbdR1000)
        Yield CreatePair(ClsCommon.GIRbdX1000, ClsCommon.SDRbdX1000)
        ' The phase columns pair each GI column with two SD sources again, except the last one.
        Yield CreatePair(ClsCommon.GILbdPhase, ClsCommon.SDLbdPhaseMC780AN)
        Yield CreatePair(ClsCommon.GILbdPhase, ClsCommon.SDLbdPhase)
        Yield CreatePair(ClsCommon.GIRlgPhase, ClsCommon.SDRlgPhaseMC780AN)
        Yield CreatePair(ClsCommon.GIRlgPhase, ClsCommon.SDRlgPhase)
        Yield CreatePair(ClsCommon.GILlgPhase, ClsCommon.SDLlgPhaseMC780AN)
        Yield CreatePair(ClsCommon.GILlgPhase, ClsCommon.SDLlgPhase)
        Yield CreatePair(ClsCommon.GIRamPhase, ClsCommon.SDRamPhaseMC780AN)
        Yield CreatePair(ClsCommon.GIRamPhase, ClsCommon.SDRamPhase)
        Yield CreatePair(ClsCommon.GILamPhase, ClsCommon.SDLamPhaseMC780AN)
        Yield CreatePair(ClsCommon.GILamPhase, ClsCommon.SDLamPhase)
        Yield CreatePair(ClsCommon.GIBlgPhase, ClsCommon.SDBlgPhaseMC780AN)
        Yield CreatePair(ClsCommon.GIBlgPhase, ClsCommon.SDBlgPhase)
        Yield CreatePair(ClsCommon.GIRbdPhase, ClsCommon.SDRbdPhase)
        ' The remaining pairs are one-to-one.
        Yield CreatePair(ClsCommon.GISarcopeniaObesityZenshinKinnikuRyoDivSquareH, ClsCommon.SDSarcopeniaObesityZenshinKinnikuRyoDivSquareH)
        Yield CreatePair(ClsCommon.GISarcopeniaObesityZenshinKinnikuRyoDivTaijyu, ClsCommon.SDSarcopeniaObesityZenshinKinnikuRyoDivTaijyu)
        Yield CreatePair(ClsCommon.GISarcopeniaObesityShishiKinnikuRyoDivSquareH, ClsCommon.SDSarcopeniaObesityShishiKinnikuRyoDivSquareH)
        Yield CreatePair(ClsCommon.GISarcopeniaObesityShishiKinnikuRyoDivTaijyu, ClsCommon.SDSarcopeniaObesityShishiKinnikuRyoDivTaijyu)
        Yield CreatePair(ClsCommon.GIAdroitnessScore, ClsCommon.SDAdroitnessScore)
        ' The checksum value is copied like any other field; nothing in this form checks it.
        Yield CreatePair(ClsCommon.GIChecksum, ClsCommon.SDCheckSum)
        Yield CreatePair(ClsCommon.GIEcwPer, ClsCommon.SDEcwPer)
        Yield CreatePair(ClsCommon.GIProtein, ClsCommon.SDProtein)
        ' Last pair. A new GI field needs a pair here and a matching CSV header to be imported.
        Yield CreatePair(ClsCommon.GIBodyType2, ClsCommon.SDBodyType2)
    End Function

#End Region

End Class
