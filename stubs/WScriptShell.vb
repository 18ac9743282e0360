' Stand-in for Windows Script Host's COM object WScript.Shell, which Mono does not have. It is
' compiled into the program off Windows, and CreateObject("WScript.Shell") finds it by its ProgId.
' It holds only what the program calls; a shortcut is saved as plain text, not in the .lnk format.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class WshShell
    Public Function SpecialFolders(name As String) As String
        Dim folder = CType([Enum].Parse(GetType(Environment.SpecialFolder), name), Environment.SpecialFolder)
        Return Environment.GetFolderPath(folder)
    End Function

    Public Function ExpandEnvironmentStrings(text As String) As String
        Return Environment.ExpandEnvironmentVariables(text)
    End Function

    Public Function CreateShortcut(pathLink As String) As WshShortcut
        Return New WshShortcut With {.FullName = pathLink}
    End Function
End Class

Public Class WshShortcut
    Public Property FullName As String
    Public Property TargetPath As String
    Public Property WorkingDirectory As String
    Public Property WindowStyle As Integer
    Public Property IconLocation As String

    ''' <summary>
    ''' Writes the shortcut at FullName, one Name=Value line a member.
    ''' </summary>
    Public Sub Save()
        File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory,
                                      "WindowStyle=" & WindowStyle, "IconLocation=" & IconLocation})
    End Sub
End Class
