' Wraps SharpZipLib to write one file into a zip with an optional password, and to extract every
' entry of an archive into a folder. Extraction streams each entry through ExtractFile.
' ExtractFile strips rooted paths and skips entries that resolve outside the target folder before
' CopyStreams copies the bytes.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Public Class Zip

#Region "Descomprimir"


    ''' <summary>
    ''' A non-empty password is applied before reading, and each entry stream is disposed after
    ''' extraction. If extraction throws, the Finally disposes the last stream and closes the
    ''' archive.
    ''' </summary>
    Public Shared Sub DeCompress(ByVal zipFilePath As String, ByVal targetPath As String, ByVal password As String)
        '传入文件路径，解压路径  
        Dim zipFile As New ZipFile(zipFilePath)
        Dim zipInputStream As Stream = Nothing
        If ((Not String.IsNullOrEmpty(password))) Then
            zipFile.Password = password
        End If
        Try
            For Each zipEntry As ZipEntry In zipFile
                zipInputStream = zipFile.GetInputStream(zipEntry)
                ExtractFile(zipInputStream, zipEntry, targetPath)
                zipInputStream.Dispose()
            Next
        Finally
            If (zipInputStream IsNot Nothing) Then
                zipInputStream.Dispose()
            End If
            zipFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' An empty target makes entries resolve against the current directory, since Path.Combine with
    ''' "" leaves the entry name unchanged.
    ''' </summary>
    Public Shared Sub DeCompress(ByVal zipFilePath As String, ByVal targetPath As String)
        DeCompress(zipFilePath, targetPath, "")
    End Sub

    Public Shared Sub DeCompress(ByVal zipFilePath As String)
        DeCompress(zipFilePath, "", "")
    End Sub

    Private Shared Sub ExtractFile(ByVal inputStream As Stream, ByVal theEntry As ZipEntry, ByVal targetDir As String)
        Dim writeFilePath As String
        Dim writeFileName As String
        Dim writeDir As String
        ' Rooted names lose their root, e.g. "C:\dados\a.xml" becomes "dados\a.xml", so they land
        ' inside the target folder.
        If Path.IsPathRooted(theEntry.Name) Then
            Dim pathRoot As String = Path.GetPathRoot(theEntry.Name)
            pathRoot = theEntry.Name.Substring(pathRoot.Length)
            writeFileName = Path.Combine(Path.GetDirectoryName(pathRoot), Path.GetFileName(theEntry.Name))
        Else
            writeFileName = theEntry.Name
        End If
        writeFilePath = Path.Combine(targetDir, writeFileName)
        Dim fullWritePath As String = Path.GetFullPath(writeFilePath)
        ' Entries such as "..\x.txt" resolve outside the target and are skipped without any error.
        If Not IsInsideFolder(fullWritePath, targetDir) Then
            Return
        End If
        writeDir = Path.GetDirectoryName(fullWritePath)
        If (Not Directory.Exists(writeDir)) Then
            Directory.CreateDirectory(writeDir)
        End If
        ' Directory entries have an empty file-name part, so for them only the folder above is
        ' created.
        If ((Not String.IsNullOrEmpty(writeFileName)) And Not Path.GetFileName(writeFileName) = "") Then
            Using outputStream As New FileStream(writeFilePath, FileMode.Create, FileAccess.Write)
                CopyStreams(inputStream, outputStream)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Appending the separator keeps "C:\out" from matching "C:\output\file"; the comparison
    ''' ignores case.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal fullPath As String, ByVal folder As String) As Boolean
        Dim baseDir As String = Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder))
        If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            baseDir &= Path.DirectorySeparatorChar
        End If
        Return fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Sub CopyStreams(ByVal source As Stream, ByVal destination As Stream)
        ' VB array bounds are inclusive, so this buffer holds 8193 bytes; Read returns 0 only at
        ' the end of the stream.
        Dim buffer As Byte() = New Byte(8192) {}
        While True
            Dim size As Integer = source.Read(buffer, 0, buffer.Length)
            If (size > 0) Then
                destination.Write(buffer, 0, size)
            Else
                destination.Flush()
                Exit While
            End If
        End While
    End Sub

#End Region

#Region "Comprimir"


    ''' <summary>
    ''' Creates Caminho\NomeZip holding one entry named after the file, at the highest compression
    ''' level 9, with Password applied. The file is read whole into memory. The function returns
    ''' True when it completes. An exception while opening or writing reaches the caller after both
    ''' streams are closed.
    ''' </summary>
    Public Shared Function Compress(ByVal Caminho As String, ByVal NomeFicheiro As String, ByVal NomeZip As String, ByVal Password As String) As Boolean
        Dim CaminhoZip As String = Caminho & "\" & NomeZip

        Dim strmZipOutputStream As ZipOutputStream = New ZipOutputStream(File.Create(CaminhoZip))
        Dim strmvFile As FileStream = Nothing

        Try
            strmZipOutputStream.SetLevel(9)
            strmZipOutputStream.Password = Password

            Dim CaminhoFicheiro As String = Caminho & "\" & NomeFicheiro

            'Compress the file by adding it to the stream
            strmvFile = File.OpenRead(CaminhoFicheiro)

            Dim abyBuffer(strmvFile.Length - 1) As Byte
            strmvFile.Read(abyBuffer, 0, abyBuffer.Length)

            Dim objZipEntry As ZipEntry = New ZipEntry(Path.GetFileName(CaminhoFicheiro))

            objZipEntry.DateTime = DateTime.Now
            objZipEntry.Size = strmvFile.Length
            strmvFile.Close()

            strmZipOutputStream.PutNextEntry(objZipEntry)
            strmZipOutputStream.Write(abyBuffer, 0, abyBuffer.Length)

            ' Finish writes the zip's central directory, without which the archive cannot be
            ' opened.
            strmZipOutputStream.Finish()
        Finally
            If (strmvFile IsNot Nothing) Then
                strmvFile.Close()
            End If
            strmZipOutputStream.Close()
        End Try

        Return True
    End Function

#End Region

End Class
