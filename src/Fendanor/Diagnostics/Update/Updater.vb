Imports System.IO
Imports System.Diagnostics
Imports System.Threading
Imports LorreZa.Fendanor.Diagnostics.Net
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.Remoting

Namespace Fendanor.Diagnostics.Update
Public Class Updater
    ''' <summary>
    ''' Seconds between checks, matching the scale of Project.CheckInterval, which StartMonitoring
    ''' multiplies by 1000.
    ''' </summary>
    Public Const DefaultCheckInterval As Integer = 900
    Public Const FirstCheckDelay As Integer = 15
    Dim _timer As System.Threading.Timer
    ''' <summary>
    ''' Set while a check is past its early exits and cleared on every exit path of Check, so a
    ''' timer tick that arrives during a download returns at once.
    ''' </summary>
    Dim _updating As Boolean
    ReadOnly _localConfig As Manifest
    ''' <summary>
    ''' Manifest fetched by the latest Check; Update reads BaseUri and Payloads from it, so it must
    ''' be filled before Update runs.
    ''' </summary>
    Dim _remoteConfig As Manifest
    ReadOnly _localConfigFile As FileInfo
    Private Shared _domain As AppDomain
    ''' <summary>
    ''' Looks for the config at LocalApplicationData\DosyaAdi\DefaultConfigFile and, only when both
    ''' folder and file exist, copies its version, token and interval into Project; otherwise
    ''' Project keeps its earlier values.
    ''' </summary>
    Public Sub New()
        Project.DosyaYolu = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Project.ApplicationPath = Project.DosyaYolu + "\" + Project.DosyaAdi
        Dim DosyaYeriTamami As String = Project.ApplicationPath + "\" + Project.DefaultConfigFile
        If Directory.Exists(Project.ApplicationPath) AndAlso File.Exists(DosyaYeriTamami) Then
            Dim info As New FileInfo(DosyaYeriTamami)
            _localConfigFile = info
            If (Not info.Exists) Then
                Return
            End If
            _localConfig = New Manifest(File.ReadAllText(info.FullName))
            Project.Version = _localConfig.Version
            Project.SecurityToken = _localConfig.SecurityToken
            Project.CheckInterval = _localConfig.CheckInterval
        End If
    End Sub
    ''' <summary>
    ''' Loads the given manifest without copying anything into Project, so Check still compares
    ''' against whatever Project already holds.
    ''' </summary>
    Public Sub New(configFile As FileInfo)
        _localConfigFile = configFile
        If (Not configFile.Exists) Then
            Return
        End If
        _localConfig = New Manifest(File.ReadAllText(configFile.FullName))
    End Sub
    Public Sub StartMonitoring()
        ' The first check runs after 60000 ms, then repeats every CheckInterval seconds; for
        ' example 900 gives a period of 900000 ms.
        _timer = New System.Threading.Timer(AddressOf Check, Nothing, 60000, Project.CheckInterval * 1000)
    End Sub
    Public Sub StopMonitoring()
        If _timer Is Nothing Then
            Return
        End If
        _timer.Dispose()
    End Sub
    ''' <summary>
    ''' Runs on a timer thread. It skips the tick while any form is modal or an MDI container is
    ''' minimized, then fetches the remote manifest and updates only when the tokens match and the
    ''' remote version is strictly greater.
    ''' </summary>
    Public Sub Check(state As Object)
        Dim forms = Application.OpenForms.Cast(Of Form)().ToList()
        Dim windowsModal = False
        For Each form As Form In forms
            If form.Modal OrElse (form.IsMdiContainer AndAlso form.WindowState = FormWindowState.Minimized) Then
                windowsModal = True
                Exit For
            End If
        Next

        If _updating OrElse windowsModal Then
            Return
        End If
        If Project.AutoUpdate = True Then
            _updating = True

            Dim resolver As New Uri(Project.RemoteConfigUri)
            ' One retry after a 30 s pause, each attempt limited to 30 s.
            Dim fetcher = New Fetch With {
                .Retries = 1,
                .RetrySleep = 30000,
                .Timeout = 30000
            }
            fetcher.Load(resolver.AbsoluteUri)
            If (Not fetcher.Success) Then
                _remoteConfig = Nothing
                _updating = False
                AutoUpdateManager.UpdatingNow = False
                Return
            End If

            Dim remoteConfigString = System.Text.Encoding.UTF8.GetString(fetcher.ResponseData)
            _remoteConfig = New Manifest(remoteConfigString)
            If (_remoteConfig Is Nothing) Then
                _updating = False
                Return
            End If

            ' A manifest with a different token is ignored even if its version is newer.
            If (Project.SecurityToken <> _remoteConfig.SecurityToken) Then
                _updating = False
                AutoUpdateManager.UpdatingNow = False
                Return
            End If

            If (_remoteConfig.Version = Project.Version) Then
                _updating = False
                AutoUpdateManager.UpdatingNow = False
                Return
            End If
            ' With the equality test above, only a strictly newer remote version goes on to
            ' Update.
            If _remoteConfig.Version < Project.Version Then
                _updating = False
                AutoUpdateManager.UpdatingNow = False
                Return
            End If
            AutoUpdateManager.UpdatingNow = True
            Try
                Project.Durum = True
                Update(Project.DefaultPath)
                AutoUpdateManager.UpdatingNow = False
            Catch e As Exception
                _updating = False
                Thread.Sleep(2000)
                AutoUpdateManager.UpdatingNow = False
                Project.Durum = False
            Finally
                _updating = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Downloads the payload into a fresh DosyaAdi folder, unpacks it if it is a zip, rebuilds the
    ''' desktop shortcut and starts the new executable. Errors are shown in a message box and set
    ''' Project.Durum to False rather than reaching Check.
    ''' </summary>
    Private Sub Update(DefaultPath As Boolean)

        Try
            Dim runningPath As FileInfo
            If DefaultPath = True Then
                runningPath = New FileInfo(Process.GetCurrentProcess().MainModule.FileName)
            Else
                runningPath = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
                Project.DosyaYolu = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Directory.SetCurrentDirectory(Project.DosyaYolu)
            End If

            ' DosyaAdi is relative, so this deletes the folder under the current directory,
            ' recursively with all earlier contents.
            If Directory.Exists(Project.DosyaAdi) Then
                Try
                    Directory.Delete(Project.DosyaAdi, True)
                Catch ex As IOException
                    Throw New IOException("Cannot delete open directory ")
                End Try
            End If
            Directory.CreateDirectory(Project.DosyaAdi)
            ' Plain string concatenation, so BaseUri has to end with the separator the URI needs
            ' before Payloads.
            Dim remoteFileUri = _remoteConfig.BaseUri & _remoteConfig.Payloads
            Dim data = Fetch.[Get](remoteFileUri)
            If data Is Nothing Then
                Throw New Exception("Fetch failed.")
            End If

            Dim info = New FileInfo(Path.Combine(Project.DosyaAdi, _remoteConfig.Payloads))
            ' Payloads may name a subfolder, which has to exist before the write.
            Directory.CreateDirectory(info.DirectoryName)
            File.WriteAllBytes(Path.Combine(Project.DosyaAdi, _remoteConfig.Payloads), data)

            ' Matches ".zip" anywhere in the name and case-sensitively, so "a.zip.bak" also counts
            ' and "A.ZIP" does not.
            If System.Text.RegularExpressions.Regex.IsMatch(_remoteConfig.Payloads, "\.zip") Then
                Try
                    Dim ZipPayload As String = Path.Combine(Project.DosyaAdi, _remoteConfig.Payloads)
                    If Not Compression.Decompress(ZipPayload, info.DirectoryName) Then
                        Project.Durum = False
                        Exit Sub
                    End If
                    ' The archive is removed only after a successful extract; on failure it stays
                    ' and the method ends before the shortcut step.
                    File.Delete(ZipPayload)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Hata :")
                    Project.Durum = False
                    Exit Sub
                End Try
            End If
            ' Built from Project.DosyaYolu, while the download went to a path relative to the
            ' current directory; the two point to the same place when the current directory is
            ' DosyaYolu.
            Dim DosyaYeri As New FileInfo(Path.Combine(Project.DosyaYolu, Project.DosyaAdi, Project.ExecutableFileName + ".exe"))
            Dim DesktopFolder As String = My.Computer.FileSystem.SpecialDirectories.Desktop
            Dim FileDesktopPath As String = DesktopFolder + "\" + Project.LinkName + ".lnk"
            ' Any existing shortcut of the same name is removed first, so the new one does not
            ' merge with old settings.
            If File.Exists(FileDesktopPath) Then
                File.Delete(FileDesktopPath)
            End If
            Dim ExeDosyaYeri = DosyaYeri.DirectoryName
            Dim WshShell, oShellLink As Object
            WshShell = CreateObject("WScript.Shell")

            Dim DesktopPath = WshShell.SpecialFolders("Desktop")
            oShellLink = WshShell.CreateShortcut(DesktopPath & "\" & Project.LinkName & ".lnk")
            '"TargetPath" is Shortcut Path and FileName
            oShellLink.TargetPath = WshShell.ExpandEnvironmentStrings(ExeDosyaYeri + "\" + Project.ExecutableFileName + ".exe")
            oShellLink.WorkingDirectory = WshShell.ExpandEnvironmentStrings(ExeDosyaYeri)
            ' 1 is the normal, non-maximized window style for a shell shortcut.
            oShellLink.WindowStyle = 1
            oShellLink.IconLocation = ExeDosyaYeri + "\" + Project.ExecutableFileName + ".exe"
            oShellLink.Save()
            If File.Exists(DosyaYeri.FullName) Then
                Process.Start(DosyaYeri.FullName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Project.Durum = False
        End Try
    End Sub
    ''' <summary>
    ''' Retries every 500 ms, with no limit, until the file can be opened with exclusive read/write
    ''' access, then passes the path to action; an exception from action is also caught and retried.
    ''' </summary>
    Private Sub WaitForDeleteFile(fullPath As String, action As Action(Of String))
        Do
            Try
                Dim available As Boolean = False
                Using f As New FileStream(fullPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None, 100)
                    available = True
                End Using
                If (available) Then
                    action.Invoke(fullPath)
                    Exit Do
                End If
            Catch ex As Exception
                Thread.Sleep(500)
            End Try
        Loop
    End Sub
End Class
End Namespace
