''' <summary>
''' Builds the three windows on a RunWindows thread to check that their images load, and presses the
''' maintenance window's buttons in a fresh profile. Press creates and shows frmSFMRestore, clicks
''' the button picked by its argument, and returns the captions of the message boxes shown, each
''' answered with the given result. The tests then check those captions and what is left in the
''' install folder, the settings folder and the desktop shortcut. The constructor resets Project
''' before each test, and the reinstall test also points RemoteConfigUri at a server of its own.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub TheThreeWindowsLoadTheirResources()
        RunWindows(
            Sub()
                Using restore As New frmSFMRestore, progress As New frmSFMGuncelleniyor, loading As New frmLoading
                    Assert.NotNull(restore.pbRestore.Image)
                    Assert.NotNull(progress.ClosePictureBox1.Image)
                    Assert.NotNull(loading.pbLogo.Image)
                End Using
            End Sub)
    End Sub
End Class

''' <summary>
''' The maintenance window's four buttons, pressed in a temporary profile with the settings that
''' SFMMain.Main gives the program.
''' </summary>
Public Class RestoreWindowTests
    ReadOnly _home As String = NewHome()

    Public Sub New()
        ' No manifest address is needed here; only the reinstall test sets its own.
        SetProjectAsMain(Nothing)
    End Sub

    Private Function Press(button As Func(Of frmSFMRestore, Button), Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Return RunWindows(
            Sub()
                Dim window As New frmSFMRestore
                window.Show()
                button(window).PerformClick()
            End Sub, answer)
    End Function

    <Fact>
    Public Sub StartRunsTheInstalledProgram()
        InstallProduct()
        Assert.Empty(Press(Function(window) window.btnApplicationStart))
        Assert.True(WaitForFile(Path.Combine(InstallFolder, "lorlaren.log")), "lorlaren was not started")
    End Sub

    <Fact>
    Public Sub StartWithNothingInstalledOffersTheInstall()
        ' Answering No to the warning declines the install.
        Assert.Equal({"Uyarı"}, Press(Function(window) window.btnApplicationStart, DialogResult.No))
        Assert.False(Directory.Exists(InstallFolder))
    End Sub

    <Fact>
    Public Sub RepairWritesTheShortcutToTheProgram()
        InstallProduct()
        Assert.Equal({"Kısayol onarıldı."}, Press(Function(window) window.btnRepairShortCuts))
        Assert.Contains("TargetPath=" & Project.ApplicationPath & "\lorlaren.exe", File.ReadAllLines(ShortcutFile))
    End Sub

    <Fact>
    Public Sub RemoveAllDeletesTheFoldersAndTheShortcut()
        InstallProduct()
        Dim settings = Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SFM")).FullName
        ' An empty file is enough to stand as the shortcut, and setting Version to 2 shows that
        ' RemoveAll resets it to 0.
        File.WriteAllText(ShortcutFile, "")
        Project.Version = 2
        Assert.Equal({"Tüm dosyalar silindi."}, Press(Function(window) window.btnRemoveAll))
        Assert.False(Directory.Exists(InstallFolder))
        Assert.False(Directory.Exists(settings))
        Assert.False(File.Exists(ShortcutFile))
        Assert.Equal(0, Project.Version)
    End Sub

    <Fact>
    Public Sub ReinstallRemovesTheInstallAndInstallsFromTheServer()
        Dim manifestUri As String = Nothing
        Using server = StartServer(_home, 2, manifestUri)
            Project.RemoteConfigUri = manifestUri
            ' old.txt must be gone afterwards, which shows the folder was removed rather than
            ' written over.
            File.WriteAllText(Path.Combine(Directory.GetParent(InstallProduct()).FullName, "old.txt"), "")
            Project.Version = 2
            Assert.Empty(Press(Function(window) window.btnReInstall))
        End Using
        Assert.False(File.Exists(Path.Combine(InstallFolder, "old.txt")))
        Assert.True(File.Exists(Path.Combine(InstallFolder, "update.xml")))
        ' Durum being True marks the install from the server as done.
        Assert.True(Project.Durum)
    End Sub
End Class
