' Starts the application. Main fills the shared Project settings, clears file attributes under the
' application folder and deletes its work subfolder, then runs the updater check. While that check
' runs, any Started or Stopped event from AutoUpdateManager opens or closes a modal dialog on its
' own thread. The thread is kept in a module field that the dialog's Finally clears. Afterwards
' Main either exits, when Project.Durum is set, or runs frmSFMRestore as the main form.
Imports System
Imports System.Threading
Imports System.Windows.Forms
Imports System.IO

Module SFMMain

    Delegate Function SetEnvironmentForXtraReportDelegate() As Boolean

    Public Function SetEnvironmentForXtraReportDel() As Boolean

    End Function

    Private fLoadingThread As Thread
    Private fUpdatingThread As Thread

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the thread that runs the message loop and
    ''' dialogs.
    ''' </summary>
    <STAThread()>
    Public Sub Main()

        Project.Version = 0
        Project.CheckInterval = 1
        Project.SecurityToken = "YOUR-SECURITY-TOKEN"
        Project.AutoUpdate = True
        Project.DefaultConfigFile = "update.xml"
        Project.Payload = "SFMVersiyon.zip"
        Project.DefaultPath = False
        Project.ExecutableFileName = "lorlaren"

        Project.DosyaAdi = "LORLAREN"
        Project.LinkName = "LORLAREN"

        Project.RemoteConfigUri = "https://updates.example/V15/KurulumDosyalari/SFMVersiyon.xml"
        ' SFM_REMOTE_CONFIG_URI, when set, points the manifest's address elsewhere.
        If Environment.GetEnvironmentVariable("SFM_REMOTE_CONFIG_URI") <> "" Then Project.RemoteConfigUri = Environment.GetEnvironmentVariable("SFM_REMOTE_CONFIG_URI")
        Project.BaseUri = "https://updates.example/V15/KurulumDosyalari/"

        Project.DosyaYolu = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Project.ApplicationPath = Project.DosyaYolu & "\" & Project.DosyaAdi

        ' Enable Application visual styles
        Application.EnableVisualStyles()

        Application.DoEvents()

        ' Any failure in the cleanup, such as a locked file, is swallowed so startup still reaches
        ' the update check.
        Try
            SaltOkunurTemizleme()
        Catch ex As Exception
        End Try

        ' RemoveHandler does nothing when no handler is attached. Removing before adding keeps
        ' exactly one subscription per event, even if Main runs again.
        RemoveHandler AutoUpdateManager.OnUpdateProcessStarted, AddressOf AutoUpdateManager_OnUpdateProcessStarted
        RemoveHandler AutoUpdateManager.OnUpdateProcessStopped, AddressOf AutoUpdateManager_OnUpdateProcessStopped

        AddHandler AutoUpdateManager.OnUpdateProcessStarted, AddressOf AutoUpdateManager_OnUpdateProcessStarted
        AddHandler AutoUpdateManager.OnUpdateProcessStopped, AddressOf AutoUpdateManager_OnUpdateProcessStopped

        Dim updater As New Fendanor.Diagnostics.Update.Updater

        ' Exceptions from Check are ignored. Project.Durum is read right after it either way.
        Try
            updater.Check(Nothing)
        Catch ex As Exception

        End Try

        ' When Project.Durum is True, no form is run and Main returns. Otherwise frmSFMRestore
        ' holds the message loop until it closes.
        If Project.Durum Then
            Application.Exit()
        Else
            Dim SFMRestore = New frmSFMRestore
            Application.Run(SFMRestore)
        End If

    End Sub
    Private Sub AutoUpdateManager_OnUpdateProcessStarted(ByVal sender As Object, ByVal e As EventArgs)
        ShowUpdatingThread()
    End Sub
    Private Sub AutoUpdateManager_OnUpdateProcessStopped(ByVal sender As Object, ByVal e As EventArgs)
        CloseUpdatingAlert()
    End Sub


    Private Sub ShowLoadingAlert()
        fLoadingThread = New Thread(New ThreadStart(AddressOf LoadingAlert))
        fLoadingThread.Start()
    End Sub
    ''' <summary>
    ''' Each call starts a new dialog thread and overwrites fUpdatingThread. The dialog's own
    ''' ShowDialog loop keeps it responsive whatever the raising thread is doing.
    ''' </summary>
    Private Sub ShowUpdatingThread()
        fUpdatingThread = New Thread(New ThreadStart(AddressOf UpdatingAlert))
        fUpdatingThread.Start()
    End Sub
    Private Sub UpdatingAlert()
        Dim frm As frmSFMGuncelleniyor = Nothing

        Try
            frm = New frmSFMGuncelleniyor
            frm.ShowDialog()

        Catch ex As Exception

        Finally
            If Not IsNothing(frm) Then
                frm.Dispose()
                frm = Nothing
            End If
            ' Clearing the shared reference when the dialog ends leaves CloseUpdatingAlert
            ' nothing to stop.
            If Not IsNothing(fUpdatingThread) Then fUpdatingThread = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Aborting the dialog thread ends its ShowDialog, and its Finally then disposes the form. Join
    ''' waits for that. The thread is read once, so the Finally clearing the field meanwhile leaves
    ''' Abort and Join a thread to act on.
    ''' </summary>
    Private Sub CloseUpdatingAlert()
        Dim updatingThread As Thread = fUpdatingThread
        If Not IsNothing(updatingThread) Then
            updatingThread.Abort()
            updatingThread.Join()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same pattern as UpdatingAlert, but with frmLoading and fLoadingThread.
    ''' </summary>
    Private Sub LoadingAlert()
        Dim frm As frmLoading = Nothing

        Try
            frm = New frmLoading
            frm.ShowDialog()

        Catch ex As Exception

        Finally
            If Not IsNothing(frm) Then
                frm.Dispose()
                frm = Nothing
            End If
            If Not IsNothing(fLoadingThread) Then fLoadingThread = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Works like CloseUpdatingAlert: a local copy of the field keeps Abort and Join on the same
    ''' thread.
    ''' </summary>
    Private Sub CloseLoadingAlert()
        Dim loadingThread As Thread = fLoadingThread
        If Not IsNothing(loadingThread) Then
            loadingThread.Abort()
            loadingThread.Join()
        End If
    End Sub

    Private Function ValidateDatabase(ByVal showAlerts As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Sets every file to Normal, which clears ReadOnly, recursing into subfolders. A file that
    ''' cannot be changed is skipped, so one failure does not stop the walk.
    ''' </summary>
    Private Sub SetDirectoryFilesAttributes(ByVal DirectoryPath As String)
        If Directory.Exists(DirectoryPath) Then

            For Each item As String In Directory.GetFiles(DirectoryPath)
                Try
                    File.SetAttributes(item, FileAttributes.Normal)
                Catch
                End Try
            Next
            For Each item As String In Directory.GetDirectories(DirectoryPath)
                SetDirectoryFilesAttributes(item)
            Next
        End If
    End Sub

    Private Sub DeleteDirectory(ByVal DirectoryPath As String)
        ' A missing folder is a no-op. DeleteAllContents removes nested files and folders too.
        If Directory.Exists(DirectoryPath) Then My.Computer.FileSystem.DeleteDirectory(DirectoryPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
    End Sub

    ''' <summary>
    ''' Attributes are cleared over the whole ApplicationPath first, so read-only files inside work
    ''' do not block its deletion.
    ''' </summary>
    Private Sub SaltOkunurTemizleme()
        SetDirectoryFilesAttributes(Project.ApplicationPath)
        DeleteDirectory(Project.ApplicationPath & "\work")
    End Sub
End Module
