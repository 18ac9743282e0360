Namespace Fendanor.Diagnostics.Update
''' <summary>
''' An update manifest: the remote SFMVersiyon.xml and the installed update.xml share this form.
''' A missing element reads as 0 or Nothing.
''' </summary>
Public Class Manifest
    Public ReadOnly Property Version As Integer
    Public ReadOnly Property SecurityToken As String
    Public ReadOnly Property CheckInterval As Integer
    Public ReadOnly Property BaseUri As String
    Public ReadOnly Property Payloads As String

    Public Sub New(data As String)
        Dim xml As XElement = XElement.Parse(data)
        Version = CInt(xml.<Version>.Value)
        SecurityToken = xml.<SecurityToken>.Value
        CheckInterval = CInt(xml.<CheckInterval>.Value)
        BaseUri = xml.<BaseUri>.Value
        Payloads = xml.<Payloads>.Value
    End Sub
End Class
End Namespace
