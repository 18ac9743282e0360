' Stand-in for the installed product LORLAREN (lorlaren.exe): each start appends a line to
' lorlaren.log beside the program, so that a start by the updater can be seen.
Imports System.IO
Imports System.Reflection

Module Lorlaren
    Sub Main()
        ' Started by a path joined with "\", Mono keeps the backslashes in the program's location.
        Dim folder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location.Replace("\"c, Path.DirectorySeparatorChar))
        File.AppendAllText(Path.Combine(folder, "lorlaren.log"), "lorlaren started " & DateTime.Now.ToString("s") & Environment.NewLine)
    End Sub
End Module
