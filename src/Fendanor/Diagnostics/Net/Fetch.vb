Imports System.IO
Imports System.Net
Imports System.Threading

Namespace Fendanor.Diagnostics.Net
''' <summary>
''' HTTP downloads for the updater: Load for the manifest, with retries, and the Shared Get for
''' the payload, which the progress window follows through FileDownloadCompletedPercent.
''' </summary>
Public Class Fetch
    Public Shared FileDownloadCompletedPercent As Integer = 0
    Public Property Retries As Integer
    ''' <summary>Milliseconds to wait before the next try.</summary>
    Public Property RetrySleep As Integer
    ''' <summary>Milliseconds a try may take.</summary>
    Public Property Timeout As Integer = 100000
    Public Property Success As Boolean
    Public Property ResponseData As Byte()

    Public Sub Load(url As String)
        Success = False
        For attempt As Integer = 0 To Retries
            If attempt > 0 Then Thread.Sleep(RetrySleep)
            Try
                Dim request As WebRequest = WebRequest.Create(url)
                request.Timeout = Timeout
                Using response As WebResponse = request.GetResponse(), body As New MemoryStream
                    response.GetResponseStream().CopyTo(body)
                    ResponseData = body.ToArray()
                End Using
                Success = True
                Return
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when the download fails or the progress window's İptal is pressed.
    ''' </summary>
    Public Shared Function [Get](url As String) As Byte()
        FileDownloadCompletedPercent = 0
        Try
            Using response As WebResponse = WebRequest.Create(url).GetResponse(),
                  stream As Stream = response.GetResponseStream(), body As New MemoryStream
                Dim buffer(8191) As Byte
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                While count > 0
                    If frmSFMGuncelleniyor.Cancelled Then Return Nothing
                    body.Write(buffer, 0, count)
                    If response.ContentLength > 0 Then FileDownloadCompletedPercent = CInt(body.Length * 100 \ response.ContentLength)
                    count = stream.Read(buffer, 0, buffer.Length)
                End While
                FileDownloadCompletedPercent = 100
                Return body.ToArray()
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
End Namespace
