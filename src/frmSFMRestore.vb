' Gives the user repair actions for an installed program: recreating its desktop shortcut,
' launching its executable, deleting its data folders and reinstalling through Updater. Every path
' comes from Project's shared properties, so those must be set before any action runs. When
' Project.Durum is already True at load, the form repairs the shortcut, starts the program and
' exits without waiting for input. Launch and repair fall back to InstallQuestion when the
' executable is missing. Accepting that prompt runs the same reinstall path as the button:
' RemoveAll, then Updater.Check, then a check of Project.Durum.
Imports LorreZa.Fendanor.Diagnostics.Update
Imports System.IO
Imports Microsoft.Win32
Public Class frmSFMRestore
    Private Sub frmSFMRestore_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The shortcut repair shows its confirmation box before the launch. Application.Exit then
        ' closes this tool even if the executable was missing and the install prompt was declined.
        If Project.Durum Then
            RepairShortcuts(sender, e)
            ApplicationStart(sender, e)
            Application.Exit()
        End If
    End Sub
    ''' <summary>
    ''' The message also becomes the window title; caption only titles the box.
    ''' </summary>
    Private Sub setMessage(ByVal caption As String, ByVal message As String)
        Me.Text = message
        MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' FileName is the full path that the Exists check tests; WorkingDirectory is its folder.
    ''' </summary>
    Private Sub ApplicationStart(sender As Object, e As EventArgs)
        ' With ApplicationPath "C:\Apps\X" and ExecutableFileName "Prog" this yields
        ' "C:\Apps\X\Prog.exe".
        Dim uygulamayolu As String = Project.ApplicationPath + "\" + Project.ExecutableFileName + ".exe"
        If System.IO.File.Exists(uygulamayolu) Then

            Dim proc As New ProcessStartInfo()

            proc.WorkingDirectory = Project.ApplicationPath
            proc.FileName = uygulamayolu
            Process.Start(proc)
            ' This tool closes once the program has been started.
            Application.Exit()
        Else
            InstallQuestion(sender, e)

        End If
    End Sub

    Private Sub InstallQuestion(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A Yes answer runs the full reinstall, which first deletes all data folders.
        If MsgBox("Yüklü uygulama bulunmamaktadır. Yükleme yapılsın mı? ",
            MsgBoxStyle.YesNo, "Uyarı") = MsgBoxResult.Yes Then
            btnReInstall_Click(sender, e)
        End If

    End Sub

    Private Sub RemoveShortcuts()
        ' Errors are shown here rather than thrown, so RemoveAll carries on even when the old
        ' shortcut could not be deleted.
        Try
            Dim desktopPath As String = My.Computer.FileSystem.SpecialDirectories.Desktop
            If System.IO.File.Exists(desktopPath + "\" + Project.LinkName + ".lnk") Then
                System.IO.File.Delete(desktopPath + "\" + Project.LinkName + ".lnk")
            End If
            Me.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RepairShortcuts(sender As Object, e As EventArgs)
        Dim uygulamayolu As String
        Try
            ' The old shortcut is removed before the executable is checked, so a missing
            ' executable leaves no shortcut behind.
            RemoveShortcuts()
            uygulamayolu = Project.ApplicationPath + "\" + Project.ExecutableFileName + ".exe"
            If File.Exists(uygulamayolu) Then
                ' A late-bound WScript.Shell COM object writes the .lnk file. WindowStyle 1 opens
                ' the target in a normal window, and the icon is taken from the executable itself.
                Dim shell As Object = CreateObject("WScript.Shell")
                Dim desktopPath = shell.SpecialFolders("Desktop")
                Dim shortcutmasa = shell.CreateShortcut(desktopPath & "\" & Project.LinkName & ".lnk")
                With shortcutmasa
                    .TargetPath = shell.ExpandEnvironmentStrings(uygulamayolu)
                    .WorkingDirectory = shell.ExpandEnvironmentStrings(Project.ApplicationPath)
                    .WindowStyle = 1
                    .IconLocation = uygulamayolu
                    .Save()
                    setMessage("Kısayol onarıldı.", "Kısayol onarıldı.")
                    Me.BringToFront()
                End With
            Else
                InstallQuestion(sender, e)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Function RemoveAll() As Boolean
        Try
            RemoveShortcuts()
            ' Deletes the LORLAREN and SFM folders under the local, roaming and common
            ' application-data folders, then ApplicationPath, each recursively and only if
            ' present. The first exception stops the sequence, leaves earlier deletions in place
            ' and makes the function return False.
            Dim appPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\LORLAREN"
            If System.IO.Directory.Exists(appPath) Then
                System.IO.Directory.Delete(appPath, True)
            End If

            appPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\SFM"

            If System.IO.Directory.Exists(appPath) Then
                System.IO.Directory.Delete(appPath, True)
            End If

            appPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\LORLAREN"
            If System.IO.Directory.Exists(appPath) Then
                System.IO.Directory.Delete(appPath, True)
            End If

            appPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\SFM"
            If System.IO.Directory.Exists(appPath) Then
                System.IO.Directory.Delete(appPath, True)
            End If

            appPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\LORLAREN"
            If System.IO.Directory.Exists(appPath) Then
                System.IO.Directory.Delete(appPath, True)
            End If

            appPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\SFM"
            If System.IO.Directory.Exists(appPath) Then
                System.IO.Directory.Delete(appPath, True)
            End If

            If System.IO.Directory.Exists(Project.ApplicationPath) Then
                System.IO.Directory.Delete(Project.ApplicationPath, True)
            End If
            ' Version is reset only after every deletion succeeded.
            Project.Version = 0
            Me.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function


    Private Sub tmRestore_Tick(sender As Object, e As EventArgs) Handles tmRestore.Tick
        ' Any tick of tmRestore ends the program.
        Application.Exit()
    End Sub


    Private Sub btnReInstall_Click(sender As Object, e As EventArgs) Handles btnReInstall.Click
        Dim updater As Updater
        ' Updater is not run unless the wipe completed.
        If RemoveAll() = False Then
            Exit Sub
        End If
        updater = New Updater
        Try
            ' The form stays hidden while Updater.Check runs and is shown again if it throws.
            Me.Hide()
            updater.Check(Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Show()
        End Try
        ' The outcome is read from Project.Durum, not from Check. False shows the failure message
        ' and brings the form back.
        If Project.Durum Then
            Application.Exit()

        Else
            MessageBox.Show("Yeniden yükleme başarısız.", "Hata", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Show()
        End If

    End Sub

    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        If RemoveAll() Then
            setMessage("Tüm dosyalar silindi.", "Tüm dosyalar silindi.")
        End If
    End Sub

    Private Sub btnRepairShortCuts_Click(sender As Object, e As EventArgs) Handles btnRepairShortCuts.Click
        RepairShortcuts(sender, e)
    End Sub


    Private Sub btnApplicationStart_Click(sender As Object, e As EventArgs) Handles btnApplicationStart.Click
        ApplicationStart(sender, e)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Application.Exit()
    End Sub
End Class
