' Stand-in for the update server: an HTTP server on 127.0.0.1 that publishes one version of the
' product into a folder and serves that folder's files. Usage:
'   UpdateServer PORT VERSION SECURITY-TOKEN FOLDER
' The manifest SFMVersiyon.xml and the payload SFMVersiyon.zip (the stand-in lorlaren.exe and
' update.xml, the manifest of that version) are written at each start.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection
Imports System.Threading

Public Module UpdateServer
    Sub Main(args As String())
        Dim port = CInt(args(0))
        Publish(args(3), CInt(args(1)), args(2), "http://127.0.0.1:" & port & "/")
        Serve(port, args(3))
        Console.WriteLine("Serving " & args(3) & " on http://127.0.0.1:" & port & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Publish(folder As String, version As Integer, securityToken As String, baseUri As String)
        Dim manifest = <Manifest>
                           <Version><%= version %></Version>
                           <SecurityToken><%= securityToken %></SecurityToken>
                           <CheckInterval>900</CheckInterval>
                           <BaseUri><%= baseUri %></BaseUri>
                           <Payloads>SFMVersiyon.zip</Payloads>
                       </Manifest>
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "SFMVersiyon.xml"), manifest.ToString())
        Dim payload = Path.Combine(folder, "SFMVersiyon.zip")
        File.Delete(payload)
        Using zip = ZipFile.Open(payload, ZipArchiveMode.Create)
            zip.CreateEntryFromFile(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "lorlaren.exe"), "lorlaren.exe")
            Using entry As New StreamWriter(zip.CreateEntry("update.xml").Open())
                entry.Write(manifest.ToString())
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Answers GET /NAME with the file NAME of the folder, or 404, on a background thread until the
    ''' returned listener is stopped.
    ''' </summary>
    Public Function Serve(port As Integer, folder As String) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim worker As New Thread(
            Sub()
                While listener.IsListening
                    Try
                        Dim context = listener.GetContext()
                        Dim file = Path.Combine(folder, Path.GetFileName(context.Request.Url.AbsolutePath))
                        If IO.File.Exists(file) Then
                            Dim data = IO.File.ReadAllBytes(file)
                            context.Response.ContentLength64 = data.Length
                            context.Response.OutputStream.Write(data, 0, data.Length)
                        Else
                            context.Response.StatusCode = 404
                        End If
                        context.Response.Close()
                    Catch ex As Exception
                    End Try
                End While
            End Sub) With {.IsBackground = True}
        worker.Start()
        Return listener
    End Function
End Module
