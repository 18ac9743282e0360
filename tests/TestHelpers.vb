Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a temporary user profile, the stand-in update server, the settings that
''' SFMMain.Main gives the program, and a thread of its own whose message boxes are answered.
''' </summary>
Friend Module TestHelpers
    Public Const Token As String = "YOUR-SECURITY-TOKEN"

    ''' <summary>
    ''' A new temporary user profile with the folders that Windows always has; Mono's
    ''' LocalApplicationData, ApplicationData, Desktop and Templates point into it.
    ''' </summary>
    Function NewHome() As String
        Dim home = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        For Each variable In {"XDG_DATA_HOME", "XDG_CONFIG_HOME", "XDG_DESKTOP_DIR", "XDG_TEMPLATES_DIR"}
            Environment.SetEnvironmentVariable(variable, Directory.CreateDirectory(Path.Combine(home, variable)).FullName)
        Next
        Return home
    End Function

    ReadOnly Property InstallFolder As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LORLAREN")
        End Get
    End Property

    ReadOnly Property ShortcutFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "LORLAREN.lnk")
        End Get
    End Property

    ''' <summary>
    ''' The folder of the built tests, beside the program and the stand-ins.
    ''' </summary>
    ReadOnly Property OutputFolder As String
        Get
            Return Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        End Get
    End Property

    Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>
    ''' Publishes the version on the stand-in update server, started on a free port of 127.0.0.1;
    ''' manifestUri is set to the manifest's address.
    ''' </summary>
    Function StartServer(home As String, version As Integer, ByRef manifestUri As String) As HttpListener
        Dim port = FreePort()
        Dim folder = Path.Combine(home, "server")
        UpdateServer.Publish(folder, version, Token, "http://127.0.0.1:" & port & "/")
        manifestUri = "http://127.0.0.1:" & port & "/SFMVersiyon.xml"
        Return UpdateServer.Serve(port, folder)
    End Function

    ''' <summary>
    ''' The settings that SFMMain.Main gives the program, with the manifest at manifestUri.
    ''' </summary>
    Sub SetProjectAsMain(manifestUri As String)
        Project.Version = 0
        Project.SecurityToken = Token
        Project.AutoUpdate = True
        Project.DefaultConfigFile = "update.xml"
        Project.DefaultPath = False
        Project.ExecutableFileName = "lorlaren"
        Project.DosyaAdi = "LORLAREN"
        Project.LinkName = "LORLAREN"
        Project.RemoteConfigUri = manifestUri
        Project.DosyaYolu = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Project.ApplicationPath = Project.DosyaYolu & "\" & Project.DosyaAdi
        Project.Durum = False
        frmSFMGuncelleniyor.Cancelled = False
    End Sub

    ''' <summary>
    ''' Puts the stand-in product where an install puts it; returns its path.
    ''' </summary>
    Function InstallProduct() As String
        InstallProduct = Path.Combine(Directory.CreateDirectory(InstallFolder).FullName, "lorlaren.exe")
        File.Copy(Path.Combine(OutputFolder, "lorlaren.exe"), InstallProduct)
    End Function

    ''' <summary>
    ''' Runs steps on a thread of their own, so that an Application.Exit on their path ends no later
    ''' test's message loop. Each message box shown meanwhile gets the answer, and its caption is
    ''' returned. The windows of the thread are closed at the end.
    ''' </summary>
    Function RunWindows(steps As Action, Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim captions As New List(Of String)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim worker As New Thread(
            Sub()
                Using answering As New Windows.Forms.Timer With {.Interval = 100}
                    AddHandler answering.Tick,
                        Sub()
                            For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                captions.Add(box.Text)
                                box.DialogResult = answer
                            Next
                        End Sub
                    answering.Start()
                    Try
                        steps()
                    Catch ex As Exception
                        failure = ExceptionDispatchInfo.Capture(ex)
                    End Try
                End Using
                For Each window In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not f.InvokeRequired).ToList()
                    window.Dispose()
                Next
            End Sub)
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
        worker.Join()
        failure?.Throw()
        Return captions
    End Function

    ''' <summary>
    ''' Waits up to ten seconds for a file that a started program writes.
    ''' </summary>
    Function WaitForFile(file As String) As Boolean
        For i = 1 To 100
            If IO.File.Exists(file) Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function
End Module
