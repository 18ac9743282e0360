Imports System.IO.Compression
Imports LorreZa.Utils

''' <summary>
''' Each test works in a new temporary profile and runs its calls through RunWindows, whose list
''' holds every message box caption: an empty list means no error was shown, and {"Hata :"} means
''' one error box.
''' </summary>
Public Class CompressionTests
    ReadOnly _folder As String = NewHome()

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub CompressKeepsTheFolderAsTopLevelAndDecompressGivesItBack(fileFirst As Boolean)
        ' CreateDirectory returns the logs folder, so Parent is the data folder that Compress is
        ' given.
        Dim data = Directory.CreateDirectory(Path.Combine(_folder, "data", "logs")).Parent.FullName
        File.WriteAllText(Path.Combine(data, "logs", "a.txt"), "a")
        Dim report = Path.Combine(_folder, "report.txt")
        File.WriteAllText(report, "r")
        Assert.Empty(RunWindows(
            Sub()
                ' Whichever order the file and the folder come in, the zip is found under the
                ' folder's name.
                Assert.True(Compression.Compress(If(fileFirst, {report, data}, {data, report})))
                ' With the source folder gone, the files read afterwards can only come from the
                ' zip.
                Directory.Delete(data, True)
                Assert.True(Compression.Decompress(data & ".zip"))
            End Sub))
        ' The data folder is kept as a top-level entry beside the report, and both are extracted
        ' into a folder named after the zip.
        Assert.Equal("a", File.ReadAllText(Path.Combine(data, "data", "logs", "a.txt")))
        Assert.Equal("r", File.ReadAllText(Path.Combine(data, "report.txt")))
    End Sub

    <Fact>
    Public Sub TheZipIsNamedAfterTheFolderOrTheFileWithoutItsExtension()
        Dim logs = Directory.CreateDirectory(Path.Combine(_folder, "logs")).FullName
        Dim readme = Path.Combine(logs, "README")
        File.WriteAllText(readme, "r")
        Assert.Empty(RunWindows(
            Sub()
                ' Unlike several paths, a single folder or a single file gives a zip whose only
                ' entry is README, without the folder's own name on top.
                Assert.True(Compression.CompressDirectory(logs))
                Assert.True(Compression.Compress(readme))
            End Sub))
        For Each zipFile In {logs & ".zip", readme & ".zip"}
            Using zip = IO.Compression.ZipFile.OpenRead(zipFile)
                Assert.Equal({"README"}, zip.Entries.Select(Function(entry) entry.FullName))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub CompressReportsAFolderItCannotStageAndAZipItCannotWrite()
        Dim first = Directory.CreateDirectory(Path.Combine(_folder, "1", "logs")).FullName
        Dim second = Directory.CreateDirectory(Path.Combine(_folder, "2", "logs")).FullName
        File.WriteAllText(Path.Combine(first, "a.txt"), "1")
        File.WriteAllText(Path.Combine(second, "a.txt"), "2")
        ' Two folders that are both named logs and each hold a.txt cannot sit side by side, so
        ' Compress shows one error box, returns False and writes no zip.
        Assert.Equal({"Hata :"}, RunWindows(Sub() Assert.False(Compression.Compress({first, second}))))
        Assert.False(File.Exists(first & ".zip"))

        ' The target's folder does not exist, so writing the zip fails in the same way.
        Dim target = Path.Combine(_folder, "missing", "logs.zip")
        Assert.Equal({"Hata :"}, RunWindows(Sub() Assert.False(Compression.Compress(first, target))))
    End Sub

    <Fact>
    Public Sub DecompressReportsFilesThatAlreadyExist()
        Dim logs = Directory.CreateDirectory(Path.Combine(_folder, "logs")).FullName
        File.WriteAllText(Path.Combine(logs, "a.txt"), "a")
        ZipFile.CreateFromDirectory(logs, logs & ".zip")
        ' Extracting would overwrite logs\a.txt, and Decompress reports that instead.
        Assert.Equal({"Hata :"}, RunWindows(Sub() Assert.False(Compression.Decompress(logs & ".zip", logs))))
    End Sub

    <Fact>
    Public Sub AMissingZipIsNoError()
        Assert.Empty(RunWindows(Sub() Assert.True(Compression.Decompress(Path.Combine(_folder, "missing.zip")))))
        Assert.False(Directory.Exists(Path.Combine(_folder, "missing")))
    End Sub

    <Fact>
    Public Sub DeCompressFileGivesBackTheBytesOfAGzipFile()
        ' A 300000-byte pattern cycling through 251 values (i = 40 gives 280 Mod 251 = 29) must
        ' come back byte for byte.
        Dim bytes = Enumerable.Range(0, 300000).Select(Function(i) CByte(i * 7 Mod 251)).ToArray()
        Dim gzip = Path.Combine(_folder, "data.gz")
        Using stream As New GZipStream(File.Create(gzip), CompressionMode.Compress)
            stream.Write(bytes, 0, bytes.Length)
        End Using
        Compression.DeCompressFile(gzip, Path.Combine(_folder, "data.bin"))
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(_folder, "data.bin")))
    End Sub
End Class

Public Class DateTimeHelperTests
    ReadOnly _helper As New DateTimeHelper
    ReadOnly _moment As New DateTime(2020, 5, 10, 14, 30, 45, 500)

    <Fact>
    Public Sub SetTimePartKeepsTheDateAndSetsTheTime()
        ' The time is replaced, but the moment's 500 ms are kept.
        Assert.Equal(New DateTime(2020, 5, 10, 9, 5, 0, 500), _helper.SetTimePart(_moment, 9, 5, 0))
    End Sub

    <Fact>
    Public Sub ResetDatePartAndGetTimePartKeepTheTimeOnTheFirstDay()
        ' Both move the time to the first day that DateTime has and drop the milliseconds.
        Assert.Equal(New DateTime(1, 1, 1, 14, 30, 45), _helper.ResetDatePart(_moment))
        Assert.Equal(New DateTime(1, 1, 1, 14, 30, 45), _helper.GetTimePart(_moment))
    End Sub

    <Fact>
    Public Sub ResetTimePartKeepsTheDate()
        Assert.Equal(New DateTime(2020, 5, 10), _helper.ResetTimePart(_moment))
    End Sub
End Class

Public Class DateTimePickerHelperTests
    ReadOnly _helper As New DateTimePickerHelper
    ReadOnly _picker As New DateTimePicker With {.ShowCheckBox = True, .Value = New DateTime(2020, 5, 10, 14, 30, 45)}

    <Fact>
    Public Sub SetTimePartWithADateChecksThePickerAndCopiesTheTime()
        _picker.Checked = False
        ' Only the time is copied; the picker keeps its own date and becomes checked.
        _helper.SetTimePart(_picker, New DateTime(2021, 1, 2, 8, 15, 0))
        Assert.True(_picker.Checked)
        Assert.Equal(New DateTime(2020, 5, 10, 8, 15, 0), _picker.Value)
    End Sub

    <Fact>
    Public Sub SetTimePartWithNullValueUnchecksThePicker()
        _picker.Checked = True
        ' NullValue only unchecks the picker, and its value stays as it was.
        _helper.SetTimePart(_picker, DateTimeHelper.NullValue)
        Assert.False(_picker.Checked)
        Assert.Equal(New DateTime(2020, 5, 10, 14, 30, 45), _picker.Value)
    End Sub

    <Fact>
    Public Sub TheTimePartOfACheckedPickerAndNoneOfAnUncheckedOne()
        _picker.Checked = True
        Assert.Equal(New DateTime(1, 1, 1, 14, 30, 45), _helper.GetTimePart(_picker))
        ' A checked picker gives its time on DateTime's first day, or for SQL on a day one year
        ' after the day ResetDatePart gives; an unchecked picker gives MinValue from both.
        Assert.Equal(New DateTime(1901, 1, 1, 14, 30, 45), _helper.GetTimePartForSql(_picker))
        _picker.Checked = False
        Assert.Equal(DateTime.MinValue, _helper.GetTimePart(_picker))
        Assert.Equal(DateTime.MinValue, _helper.GetTimePartForSql(_picker))
    End Sub

    <Fact>
    Public Sub ResetDatePartMovesThePickerToNullValuesDay()
        _helper.ResetDatePart(_picker)
        Assert.Equal(New DateTime(1900, 1, 1, 14, 30, 45), _picker.Value)
    End Sub
End Class
