Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The program's jobs, run through Main and Common on temp copies of the stand-in data files
''' </summary>
Public Class MainTests
    Implements IDisposable

    ''' <summary>
    ''' Each test reads its input files from a data folder beside the test binaries and never writes
    ''' to it; the constructor copies what it needs into the temp folder.
    ''' </summary>
    Private Shared ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    ''' <summary>
    ''' Code page 932 is Shift-JIS, which is used both to read the header here and to write every
    ''' test CSV in WriteCsv.
    ''' </summary>
    Private Shared ReadOnly ShiftJis As Encoding = Encoding.GetEncoding(932)
    ''' <summary>
    ''' TrimEnd drops the trailing line break so that Split(",") in Row and in the kHz test yields
    ''' exact column names; the header is read once for the whole class.
    ''' </summary>
    Private Shared ReadOnly Header As String = File.ReadAllText(Path.Combine(DataFolder, "header.csv"), ShiftJis).TrimEnd()

    ''' <summary>
    ''' xUnit creates a new class instance for each test, so every test gets its own random temp
    ''' folder, form and data-file copies, and tests cannot see each other's writes.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Form As New Main
    ''' <summary>
    ''' The tests work on the form's own Common instance, so the file paths set in the constructor
    ''' are the ones the form's private methods use.
    ''' </summary>
    Private ReadOnly Common As Common = Form.ClsCommon

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' Common is pointed at fresh copies before any test runs, so inserts and rewrites only
        ' change files inside Folder.
        Common.GIMemberFile = CopyData("KAIIN.dat")
        Common.GIMeasureFile = CopyData("SOKUTEI.dat")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is disposed before the folder is deleted; the recursive delete then removes the
        ' copies and every CSV the test wrote.
        Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    Private Function CopyData(name As String) As String
        Dim strFile As String = Path.Combine(Folder, name)
        File.Copy(Path.Combine(DataFolder, name), strFile)
        Return strFile
    End Function

    ''' <summary>
    ''' One SD row: each field holds its column number, but the ID, the measured date and time and 体脂肪率
    ''' </summary>
    Private Function Row(id As String, time As String, Optional fatPer As String = "20.5", Optional layout As String = Nothing) As String
        Dim names() As String = If(layout, Header).Split(","c)
        ' Each field holds its own column index, so a stored value shows which source column it
        ' came from; a column at index 12 arrives as "12".
        Dim fields() As String = names.Select(Function(name, i) i.ToString).ToArray
        ' Array.IndexOf returns -1 for a missing name, which makes this assignment throw, so any
        ' layout passed in must keep the ID, date, time and 体脂肪率 columns.
        fields(Array.IndexOf(names, Common.SDId.Name)) = id
        fields(Array.IndexOf(names, Common.SDMDate.Name)) = "2025/01/01"
        fields(Array.IndexOf(names, Common.SDMTime.Name)) = time
        fields(Array.IndexOf(names, Common.SDFatPer.Name)) = fatPer
        Return String.Join(",", fields)
    End Function

    Private Function WriteCsv(name As String, header As String, ParamArray rows() As String) As String
        Dim strFile As String = Path.Combine(Folder, name)
        File.WriteAllLines(strFile, {header}.Concat(rows), ShiftJis)
        Return strFile
    End Function

    Private Function CallPrivate(name As String, ParamArray args() As Object) As Object
        ' The private form method is called by reflection; an exception it throws arrives wrapped
        ' in TargetInvocationException.
        Return GetType(Main).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    ''' <summary>
    ''' What ExecProcFile and ExecProcFolder do with each file once the dialog has named it
    ''' </summary>
    Private Function Import(strFile As String) As Boolean
        Dim lngHeader As Long
        ' ReadCsvFile returns the header's column count through the ByRef argument.
        Dim dtbCsv As DataTable = Common.ReadCsvFile(strFile, lngHeader)
        Assert.Equal(177L, lngHeader)
        ' The Object returned by the reflected call is converted to Boolean on return.
        Return CallPrivate("ExecProcSDData", dtbCsv)
    End Function

    <Fact>
    Public Sub StartShowsVersionWithProgressHidden()
        Form.Show()

        Assert.Equal("ver 1.2.2", Form.Controls("lblVersion").Text)
        ' The progress group is expected to be hidden until processing starts.
        Assert.False(Form.Controls("grpProc").Visible)
    End Sub

    <Fact>
    Public Sub ImportFileStoresMembersAndMeasurements()
        ' There are five rows: two for 1001, one for 2002, a guest row "0", and 3003 with an empty
        ' 体脂肪率. Only the first three are expected to be stored.
        Dim strFile As String = WriteCsv("sd.csv", Header,
            Row("1001", "06:00"), Row("1001", "07:00"), Row("2002", "06:00"), Row("0", "08:00"), Row("3003", "09:00", ""))

        Assert.True(Import(strFile))

        Assert.Equal(3L, Form.LngProcSuccessNum)
        Dim members As DataTable = Common.GetMemberData("", Common.GMId.Name)
        ' IDs are stored padded to sixteen digits, and no member is created for either the guest
        ' row or the row without a fat value.
        Assert.Equal({"0000000000001001", "0000000000002002"}, members.Rows.Cast(Of DataRow).Select(Function(r) r(Common.GMId.Name)))
        ' The member's height equals the number of its source column, which shows it was copied
        ' from the SD height field.
        Assert.Equal(Common.SDHeight.No.ToString, members.Rows(0)(Common.GMHeight.Name))
        Dim measures As DataTable = Common.GetMeasureData("", Common.GIId.Name & ", " & Common.GIMTime.Name)
        Assert.Equal({"06:00", "07:00", "06:00"}, measures.Rows.Cast(Of DataRow).Select(Function(r) r(Common.GIMTime.Name)))
        ' When sorted by ID and then by time, row 1 is the 07:00 measurement for 1001.
        Dim measure As DataRow = measures.Rows(1)
        Assert.Equal("0000000000001001", measure(Common.GIId.Name))
        Assert.Equal("2025/01/01", measure(Common.GIMDate.Name))
        Assert.Equal("20.5", measure(Common.GIFatPer.Name))
        Assert.Equal(Common.SDWeight.No.ToString, measure(Common.GIWeight.Name))
        Assert.Equal(Common.SDBodyType2.No.ToString, measure(Common.GIBodyType2.Name))
    End Sub

    ''' <summary>
    ''' The layout without CC, body type 2, protein, the right half body and the sarcopenia columns names its
    ''' impedances R(1kHz) and its phases 位相差(左半身), not R1 and 位相差-左半身
    ''' </summary>
    <Fact>
    Public Sub ImportFileMapsTheLayoutWithKHzNames()
        Dim dropped As New HashSet(Of String) From {"CC", "体型2", "タンパク質量", "位相差-右半身", "MM-H2", "MM-BW", "ASM-H2", "ASM-BW", "ALM"}
        Dim names As New List(Of String)
        For Each name As String In Header.Split(","c).Where(Function(n) Not dropped.Contains(n) AndAlso Not n.StartsWith("右半身"))
            ' A name that ends in R or X followed by digits becomes R(nkHz) or X(nkHz), for
            ' example something R5 becomes something R(5kHz). 位相差-左半身 becomes 位相差(左半身).
            name = Regex.Replace(Regex.Replace(name, "^(.+[RX])(\d+)$", "$1($2kHz)"), "^位相差-(.+)$", "位相差($1)")
            ' The header carries the SDBmrKc name twice; its second occurrence is renamed to the
            ' SDBmrKj name.
            names.Add(If(name = Common.SDBmrKc.Name AndAlso names.Contains(name), Common.SDBmrKj.Name, name))
        Next
        Dim layout As String = String.Join(",", names)

        Assert.True(Import(WriteCsv("khz.csv", layout, Row("1001", "06:00", layout:=layout))))

        Dim measure As DataRow = Common.GetMeasureData("").Rows(0)
        ' The stored value is the index of the renamed column in this layout, so the import must
        ' map columns by name and not by position.
        Assert.Equal(names.IndexOf(Common.SDLbdR1.Name).ToString, measure(Common.GILbdR1.Name))
        Assert.Equal(names.IndexOf(Common.SDBlgPhase.Name).ToString, measure(Common.GIBlgPhase.Name))
    End Sub

    <Fact>
    Public Sub ImportFolderStoresADateTimeOnce()
        Dim strFirst As String = WriteCsv("a.csv", Header, Row("1001", "06:00"))
        ' Both files contain 1001 at 06:00, so the second import should add only the 07:00 row.
        Dim strSecond As String = WriteCsv("b.csv", Header, Row("1001", "06:00"), Row("1001", "07:00"))

        Assert.True(Import(strFirst))
        Assert.True(Import(strSecond))

        Assert.Equal(2L, Form.LngProcSuccessNum)
        Dim measures As DataTable = Common.GetMeasureData("", Common.GIMTime.Name)
        Assert.Equal({"06:00", "07:00"}, measures.Rows.Cast(Of DataRow).Select(Function(r) r(Common.GIMTime.Name)))
    End Sub

    <Fact>
    Public Sub EndClosesTheWindow()
        Form.Show()

        ' Clicking btnEnd should close the shown form, which disposes it.
        CType(Form.Controls("btnEnd"), Windows.Forms.Button).PerformClick()

        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub HeaderOfNoSDLayoutIsNot177Columns()
        Dim lngHeader As Long
        Common.ReadCsvFile(WriteCsv("other.csv", "ID,測定日,測定時刻", "1001,2025/01/01,06:00"), lngHeader)

        Assert.Equal(3L, lngHeader)
    End Sub

    <Fact>
    Public Sub GuestRowsOnlyAreNotImportable()
        ' Both "0" and sixteen zeros count as guest IDs, so no row in this file is importable.
        Dim strFile As String = WriteCsv("guest.csv", Header, Row("0", "06:00"), Row("0000000000000000", "07:00"))

        Assert.False(Import(strFile))

        Assert.Equal("登録可能な体組成測定データが存在しません。", Form.StrErrMessage)
        Assert.Equal(0, Common.GetMeasureData("").Rows.Count)
    End Sub

    <Fact>
    Public Sub DataFilesMustBothExist()
        ' The check is true only while both the member file and the measure file exist.
        Assert.True(Common.isExistGisFile())

        File.Delete(Common.GIMemberFile)

        Assert.False(Common.isExistGisFile())
    End Sub

    <Fact>
    Public Sub OverMeasureDataKeepsThe999Newest()
        Dim strId As String = "0000000000007777"
        ' One row object is reused, and each InsertMeasure writes its current values. The loop
        ' runs from 0 to 1000, giving 1001 rows one hour apart starting at 06:00.
        Dim measure As DataRow = Common.CreateMeasureTable().NewRow
        Dim start As New DateTime(2025, 1, 1, 6, 0, 0)
        For i As Integer = 0 To 1000
            measure(Common.GIId.No) = strId
            measure(Common.GIMDate.No) = start.AddHours(i).ToString("yyyy/MM/dd")
            measure(Common.GIMTime.No) = start.AddHours(i).ToString("HH:mm")
            Common.InsertMeasure(measure)
        Next
        ' DeleteOverMeasureData reads these two lists to find which IDs to trim and how many rows
        ' each ID has.
        Form.AryModifyId.Add(strId)
        Form.AryModifyIdCount.Add(1001)

        Assert.True(CallPrivate("DeleteOverMeasureData"))

        Dim measures As DataTable = Common.GetMeasureData("", Common.GIMDate.Name & ", " & Common.GIMTime.Name)
        Assert.Equal(999, measures.Rows.Count)
        ' Keeping the 999 newest of 1001 rows drops hours 0 and 1, so the oldest remaining row is
        ' hour 2, at 08:00.
        Assert.Equal("08:00", measures.Rows(0)(Common.GIMTime.Name))
        Assert.Equal(start.AddHours(1000).ToString("yyyy/MM/dd HH:mm"), measures.Rows(998)(Common.GIMDate.Name) & " " & measures.Rows(998)(Common.GIMTime.Name))
    End Sub

    <Fact>
    Public Sub FailedRewriteLeavesTheMeasureFileAsItWas()
        Dim measure As DataRow = Common.CreateMeasureTable().NewRow
        measure(Common.GIId.No) = "0000000000007777"
        Common.InsertMeasure(measure)
        Dim before() As Byte = File.ReadAllBytes(Common.GIMeasureFile)
        Dim dtbMeasure As DataTable = Common.GetMeasureData("")
        ' AcceptChanges makes the row Unchanged, so Delete marks it Deleted instead of removing
        ' it. Reading its fields then throws during the rewrite.
        dtbMeasure.AcceptChanges()
        dtbMeasure.Rows(0).Delete()

        Assert.Throws(Of DeletedRowInaccessibleException)(Function() Common.WriteOverCryptFile(dtbMeasure, Common.GIMeasureFile))

        ' The file must match byte for byte after the failed write, so a failure partway through
        ' must not alter the existing file.
        Assert.Equal(before, File.ReadAllBytes(Common.GIMeasureFile))
    End Sub

End Class
