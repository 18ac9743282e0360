Imports System.Net
Imports LorreZa.Fendanor.Diagnostics.Net
Imports LorreZa.Fendanor.Diagnostics.Update

''' <summary>
''' Each element maps to the property of the same name, and Version and CheckInterval are read as
''' integers.
''' </summary>
Public Class ManifestTests
    <Fact>
    Public Sub ReadsEachMember()
        Dim manifest As New Manifest("<Manifest><Version>7</Version><SecurityToken>abc</SecurityToken>" &
            "<CheckInterval>900</CheckInterval><BaseUri>http://127.0.0.1:8765/</BaseUri><Payloads>SFMVersiyon.zip</Payloads></Manifest>")
        Assert.Equal(7, manifest.Version)
        Assert.Equal("abc", manifest.SecurityToken)
        Assert.Equal(900, manifest.CheckInterval)
        Assert.Equal("http://127.0.0.1:8765/", manifest.BaseUri)
        Assert.Equal("SFMVersiyon.zip", manifest.Payloads)
    End Sub
End Class

Public Class FetchTests
    <Fact>
    Public Sub LoadRetriesThenFailsWhereNothingListens()
        ' Retries 1 means two tries with one 500 ms sleep between them. Nothing listens on a port
        ' that was just freed, so the range checks that the sleep happened and that no try waited
        ' out its 5000 ms timeout.
        Dim fetcher As New Fetch With {.Retries = 1, .RetrySleep = 500, .Timeout = 5000}
        Dim watch = Stopwatch.StartNew()
        fetcher.Load("http://127.0.0.1:" & FreePort() & "/SFMVersiyon.xml")
        Assert.False(fetcher.Success)
        Assert.InRange(watch.ElapsedMilliseconds, 500, 4000)
    End Sub
End Class

''' <summary>
''' The update job as the program runs it: SFMMain.Main in a process of its own, pointed at the
''' stand-in server by SFM_REMOTE_CONFIG_URI.
''' </summary>
Public Class ProgramTests
    <Fact>
    Public Sub InstallsANewerVersionStartsItAndEnds()
        Dim manifestUri As String = Nothing
        Using server = StartServer(NewHome(), 2, manifestUri)
            Dim start As New ProcessStartInfo(Path.Combine(OutputFolder, "LorreZa.exe")) With {.UseShellExecute = False}
            start.EnvironmentVariables("SFM_REMOTE_CONFIG_URI") = manifestUri
            Using program = Process.Start(start)
                ' A program still running after a minute is killed, so the test does not hang on
                ' it.
                Dim ended = program.WaitForExit(60000)
                If Not ended Then program.Kill()
                Assert.True(ended, "the program did not end")
            End Using
        End Using
        ' Version 2 must be installed, the downloaded zip removed and the desktop shortcut aimed
        ' at the installed program. That program must also have been started, which shows in its
        ' log file.
        Assert.Contains("<Version>2</Version>", File.ReadAllText(Path.Combine(InstallFolder, "update.xml")))
        Assert.False(File.Exists(Path.Combine(InstallFolder, "SFMVersiyon.zip")))
        Assert.Contains("TargetPath=" & InstallFolder & "\lorlaren.exe", File.ReadAllLines(ShortcutFile))
        Assert.True(WaitForFile(Path.Combine(InstallFolder, "lorlaren.log")), "lorlaren was not started")
    End Sub
End Class

''' <summary>
''' Updater.Check against the stand-in server publishing version 2. As SFMMain does, the start of
''' an update opens the progress window; with _cancel its İptal button is pressed.
''' </summary>
Public Class UpdaterTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own profile, its own
    ''' server port and freshly reset Project settings.
    ''' </summary>
    ReadOnly _home As String = NewHome()
    ReadOnly _server As HttpListener
    Dim _cancel As Boolean

    Public Sub New()
        Dim manifestUri As String = Nothing
        _server = StartServer(_home, 2, manifestUri)
        SetProjectAsMain(manifestUri)
        ' The event is shared, so Dispose removes the handler; otherwise handlers left by earlier
        ' tests would open windows too.
        AddHandler AutoUpdateManager.OnUpdateProcessStarted, AddressOf ShowProgress
    End Sub

    Private Sub ShowProgress(sender As Object, e As EventArgs)
        Dim window As New frmSFMGuncelleniyor
        window.Show()
        ' Fetch.Get checks frmSFMGuncelleniyor.Cancelled between reads and returns Nothing once
        ' İptal has been pressed.
        If _cancel Then window.btnCancel.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler AutoUpdateManager.OnUpdateProcessStarted, AddressOf ShowProgress
        _server.Close()
    End Sub

    <Theory>
    <InlineData(2)>
    <InlineData(3)>
    Public Sub NothingIsInstalledOverTheSameOrANewerVersion(installed As Integer)
        Directory.CreateDirectory(InstallFolder)
        ' An installed version of 2 equals the server's version and 3 exceeds it, so nothing may
        ' be downloaded; the manifest elements left out read as 0 or Nothing.
        File.WriteAllText(Path.Combine(InstallFolder, "update.xml"), "<Manifest><Version>" & installed & "</Version><SecurityToken>" & Token & "</SecurityToken></Manifest>")
        RunWindows(Sub() Call New Updater().Check(Nothing))
        Assert.False(File.Exists(Path.Combine(InstallFolder, "lorlaren.exe")))
        Assert.False(Project.Durum)
    End Sub

    <Fact>
    Public Sub NothingIsInstalledUnderAnotherSecurityToken()
        ' The server publishes Token, so another token must stop the update before an install
        ' folder is made.
        Project.SecurityToken = "ANOTHER-TOKEN"
        RunWindows(Sub() Call New Updater().Check(Nothing))
        Assert.False(Directory.Exists(InstallFolder))
        Assert.False(Project.Durum)
    End Sub

    <Fact>
    Public Sub ACancelledDownloadInstallsNothingAndTheNextUpdateInstalls()
        _cancel = True
        Assert.Equal({"Hata :"}, RunWindows(Sub() Call New Updater().Check(Nothing)))
        Assert.False(File.Exists(Path.Combine(InstallFolder, "lorlaren.exe")))

        ' The second check must download in full, end at 100 percent and set Durum.
        _cancel = False
        Assert.Empty(RunWindows(Sub() Call New Updater().Check(Nothing)))
        Assert.True(File.Exists(Path.Combine(InstallFolder, "lorlaren.exe")))
        Assert.Equal(100, Fetch.FileDownloadCompletedPercent)
        Assert.True(Project.Durum)
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData("not a zip")>
    Public Sub AFailedInstallLeavesTheStatusOffForTheMaintenanceWindow(payload As String)
        ' Without the zip the server answers 404, and with text in its place the payload is not a
        ' zip; either way one error box must be shown.
        Dim zip = Path.Combine(_home, "server", "SFMVersiyon.zip")
        File.Delete(zip)
        If payload IsNot Nothing Then File.WriteAllText(zip, payload)
        Assert.Equal({"Hata :"}, RunWindows(Sub() Call New Updater().Check(Nothing)))
        Assert.False(Project.Durum)
    End Sub
End Class
