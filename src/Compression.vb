Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Shared zip and gzip helpers. The zip methods show errors in a message box and return False
''' instead of throwing.
''' </summary>
Public Class Compression
    ' Save/Open File Dialogs, created at first use: made with the class, they would be built while
    ' the updater unzips, beside the progress window's thread, and Mono crashes on the two.
    Private Shared sfd As SaveFileDialog
    Private Shared ofd As OpenFileDialog
    ''' <summary>
    ''' Compress a file/folder
    ''' </summary>
    ''' <param name="PathToCompress">File / Folder address to compress</param>
    ''' <param name="TargetFilePath">Optional target file address. Default is current address + ".zip"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Compress(ByVal PathToCompress As String, Optional ByVal TargetFilePath As String = "") As Boolean
        Try
            ' paths(1) has two slots. The second stays Nothing, and the Exists checks skip it.
            Dim paths(1) As String
            paths(0) = PathToCompress
            Return Compress(paths, TargetFilePath)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Compress Selected files and folders
    ''' </summary>
    ''' <param name="PathsToCompress">File / Folder addresses to compress</param>
    ''' <param name="TargetFilePath">Optional target file address. Default is current folder + ".zip"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Compress(ByVal PathsToCompress() As String, Optional ByVal TargetFilePath As String = "") As Boolean
        ' Items are staged in a folder under the Templates special folder, zipped, and then the
        ' staging folder is deleted.
        Dim Compressed As Boolean = True
        Try
            Dim SelectedFolder As String = ""

            ' For Folders: Firstly Copy folders to an empty folder to omit problems of name duplication
            If PathsToCompress.Length > 0 Then
                For i As Integer = 0 To PathsToCompress.Length - 1
                    If Directory.Exists(PathsToCompress(i)) Then ' Folder -> Copy folder to Templates Address
                        Dim d As DirectoryInfo = New DirectoryInfo(PathsToCompress(i))
                        ' The default target is the first folder path plus ".zip", e.g.
                        ' C:\data\logs gives C:\data\logs.zip.
                        If TargetFilePath = "" Then TargetFilePath = PathsToCompress(i) & ".zip"
                        ' Only the first folder names and creates the staging folder. An existing
                        ' folder with that name is deleted first.
                        If SelectedFolder = "" Then
                            SelectedFolder = Environment.GetFolderPath(Environment.SpecialFolder.Templates) & "\" & d.Name
                            If Directory.Exists(SelectedFolder) Then Directory.Delete(SelectedFolder, True)
                            Directory.CreateDirectory(SelectedFolder)

                        End If
                        ' Each folder goes into a subfolder named after itself, so the zip keeps
                        ' the folder name as its top level.
                        If Not FolderCopy(PathsToCompress(i), SelectedFolder & "\" & d.Name) Then Compressed = False
                    End If
                Next
                For i As Integer = 0 To PathsToCompress.Length - 1 ' For Files
                    If File.Exists(PathsToCompress(i)) Then
                        Dim f As FileInfo = New FileInfo(PathsToCompress(i))
                        ' Example: C:\in\report.txt gives C:\in\report.zip, and C:\in\README C:\in\README.zip.
                        If TargetFilePath = "" Then TargetFilePath = Path.ChangeExtension(f.FullName, ".zip")
                        If SelectedFolder = "" Then
                            SelectedFolder = Environment.GetFolderPath(Environment.SpecialFolder.Templates) & "\" & Path.GetFileNameWithoutExtension(f.Name)
                            If Directory.Exists(SelectedFolder) Then Directory.Delete(SelectedFolder, True)
                            Directory.CreateDirectory(SelectedFolder)
                        End If
                        ' File.Copy does not overwrite, so two files with the same name throw, and
                        ' the method returns False.
                        File.Copy(f.FullName, SelectedFolder & "\" & f.Name)
                    End If
                Next
                ' A failed copy leaves no zip and returns False. If the user declines to overwrite,
                ' the old zip stays, but the staging folder is still deleted and True is returned.
                Compressed = Compressed AndAlso CompressDirectory(SelectedFolder, TargetFilePath)
                Directory.Delete(SelectedFolder, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Return False
        End Try
        Return Compressed
    End Function
    ''' <summary>
    ''' Copies Folder into another folder even if the folders dont exist.
    ''' </summary>
    ''' <param name="SourceFolderPath">Source Folder path</param>
    ''' <param name="TargetFolderPath">Target Folder path. Created if not exists</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FolderCopy(ByVal SourceFolderPath As String, ByVal TargetFolderPath As String) As Boolean
        ' Recursive copy. File.Copy does not overwrite, so an existing target file stops the copy
        ' with a message.
        Try
            If Not Directory.Exists(TargetFolderPath) Then
                Directory.CreateDirectory(TargetFolderPath)
            End If

            For Each sourceFile As String In Directory.GetFiles(SourceFolderPath)
                Dim fileName As String = Path.GetFileName(sourceFile)
                Dim destFile As String = Path.Combine(TargetFolderPath, fileName)
                File.Copy(sourceFile, destFile)
            Next

            ' If copying subdirectories, copy them and their contents to TargetFolderPath
            For Each subdir As String In Directory.GetDirectories(SourceFolderPath)
                Dim folderName As String = Path.GetFileName(subdir)
                Dim FtargetPath As String = Path.Combine(TargetFolderPath, folderName)
                FolderCopy(subdir, FtargetPath)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Compress a folder
    ''' </summary>
    ''' <param name="DirectoryToCompress">Folder address to compress</param>
    ''' <param name="TargetFilePath">Optional target folder address. Default is current location + ".zip"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CompressDirectory(ByVal DirectoryToCompress As String, Optional ByVal TargetFilePath As String = "") As Boolean
        Try
            ' A missing directory returns True without creating anything.
            If Directory.Exists(DirectoryToCompress) Then
                If TargetFilePath = "" Then
                    ' Example: C:\data\logs gives C:\data\logs.zip.
                    TargetFilePath = Directory.GetParent(DirectoryToCompress).FullName & DirectoryToCompress.Replace(Directory.GetParent(DirectoryToCompress).FullName, "") & ".zip"
                End If
                If File.Exists(TargetFilePath) Then
                    ' The existing target is replaced only on Yes. No returns True and keeps the
                    ' old file.
                    If MessageBox.Show("Dosya Mevcut. Üzerine Yazılsın mı? ", "Hata :", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        File.Delete(TargetFilePath)
                        System.IO.Compression.ZipFile.CreateFromDirectory(DirectoryToCompress, TargetFilePath)
                    End If
                Else
                    System.IO.Compression.ZipFile.CreateFromDirectory(DirectoryToCompress, TargetFilePath)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Decompresses a Zip file.
    ''' </summary>
    ''' <param name="ZipFile">Zip file whole path</param>
    ''' <param name="TargetPath">Optional path to extract files.Default is current location + file name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Decompress(ByVal ZipFile As String, Optional ByVal TargetPath As String = "") As Boolean
        Try
            ' A missing zip returns True, and nothing is extracted.
            If File.Exists(ZipFile) Then
                Dim f As FileInfo = New FileInfo(ZipFile)
                Return Decompress(f, TargetPath)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Decompresses a Zip file.
    ''' </summary>
    ''' <param name="ZipFileInfo">Zip file info</param>
    ''' <param name="TargetPath">Optional path to extract files.Default is current location + file name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Decompress(ByVal ZipFileInfo As FileInfo, Optional ByVal TargetPath As String = "") As Boolean
        Try
            If File.Exists(ZipFileInfo.FullName) Then
                If TargetPath = "" Then
                    ' Example: C:\in\data.zip gives C:\in\data. The replace is case-sensitive, so
                    ' ".ZIP" is not removed.
                    TargetPath = ZipFileInfo.DirectoryName & "\" & ZipFileInfo.Name.Replace(".zip", "")
                End If
                ' ExtractToDirectory throws if an extracted file already exists in the target. The
                ' catch reports it.
                System.IO.Compression.ZipFile.ExtractToDirectory(ZipFileInfo.FullName, TargetPath)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hata :")
            Return False
        End Try
        Return True
    End Function
#Region "GZipStream Class"
    ''' <summary>
    ''' GZip Compress file
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub CompressFile()
        If ofd Is Nothing Then ofd = New OpenFileDialog
        ' Get address of file to compress
        ofd.ShowDialog()
        ' Compress File
        CompressFile(ofd.FileName)
    End Sub
    ''' <summary>
    ''' GZip Compress file
    ''' </summary>
    ''' <param name="FileName">File to compress</param>
    ''' <remarks></remarks>
    Public Shared Sub CompressFile(ByVal FileName As String)
        If sfd Is Nothing Then sfd = New SaveFileDialog
        ' Get compressed file info to create
        sfd.ShowDialog()
        Dim zipFile As FileStream = New FileStream(sfd.FileName, FileMode.Create)
        ' leaveOpen is True, so zipFile must be closed separately. Closing zip first flushes the
        ' gzip trailer.
        Dim zip As GZipStream = New GZipStream(zipFile, System.IO.Compression.CompressionMode.Compress, True)
        Dim readStream As FileStream = New System.IO.FileStream(FileName, System.IO.FileMode.Open)
        ' A VB array bound is the last index, so a 10-byte file gets 11 slots. dataLength limits
        ' the write to the bytes read. CInt limits input to under 2 GB.
        Dim dataArray(CInt(readStream.Length)) As Byte
        Dim dataLength As Integer = readStream.Read(dataArray, 0, dataArray.Length)
        readStream.Close()
        zip.Write(dataArray, 0, dataLength)
        zip.Close()
        zipFile.Close()
    End Sub
    ''' <summary>
    ''' Gzip Decompress file
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub DeCompressFile()
        If ofd Is Nothing Then ofd = New OpenFileDialog
        ' Get address of file to de compress
        ofd.ShowDialog()
        ' Decompress File
        DeCompressFile(ofd.FileName)
    End Sub
    ''' <summary>
    ''' Gzip Decompress file
    ''' </summary>
    ''' <param name="zipPath">File to decompress</param>
    ''' <remarks></remarks>
    Public Shared Sub DeCompressFile(ByVal zipPath As String)
        If sfd Is Nothing Then sfd = New SaveFileDialog
        ' Get  Decompressed file info to create
        sfd.ShowDialog()
        DeCompressFile(zipPath, sfd.FileName)
    End Sub
    ''' <summary>
    ''' Gzip Decompress file
    ''' </summary>
    ''' <param name="zipPath">File to decompress</param>
    ''' <param name="extractFileName">Extracted file name</param>
    ''' <remarks></remarks>
    Public Shared Sub DeCompressFile(ByVal zipPath As String, ByVal extractFileName As String)
        ' Get the stream of the source file. 
        Dim inFile As FileStream = New FileStream(zipPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        ' The first pass only counts decompressed bytes, because gzip does not store the size up
        ' front. The file is then decompressed again.
        Dim zip As GZipStream = New GZipStream(inFile, CompressionMode.Decompress)
        Dim totalBytes As Integer = 0
        Dim buffer As Byte() = New Byte(100) {}
        Dim OK As Boolean = True
        While (OK)
            ' The buffer has 101 slots, but each read asks for at most 100 bytes.
            Dim readCount As Integer = zip.Read(buffer, 0, 100)
            If (readCount = 0) Then
                OK = False
            Else
                totalBytes += readCount
            End If
        End While
        ' Closing zip also closes inFile, so the file is reopened for the second pass.
        zip.Close()
        inFile = New IO.FileStream(zipPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        zip = New IO.Compression.GZipStream(inFile, IO.Compression.CompressionMode.Decompress)

        ' Create the decompressed file. 
        Dim decompressedData(totalBytes) As Byte
        ' The array has totalBytes + 1 slots, and exactly totalBytes bytes are written out. A Read
        ' may return fewer bytes than asked, so it is repeated until it returns none.
        Dim readTotal As Integer = 0, lastRead As Integer = 0
        Do
            lastRead = zip.Read(decompressedData, readTotal, totalBytes - readTotal)
            readTotal += lastRead
        Loop While lastRead > 0
        Dim outFile As FileStream = New FileStream(extractFileName, System.IO.FileMode.Create)
        outFile.Write(decompressedData, 0, totalBytes)
        outFile.Close()
        zip.Close()
        inFile.Close()

    End Sub
#End Region
End Class
