Imports System.IO
Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' This class will handle all of the compression needs. GZip will be used primarily.
''' </summary>
''' <remarks>Use the SharpZipLib library.</remarks>
Public Class Compression

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Checks only the first three header bytes: the GZip signature 1F 8B and compression method 8
    ''' (deflate). Nothing, or fewer than three bytes, gives False, and the rest of the data is not
    ''' validated.
    ''' </summary>
    Public Shared Function IsGZipCompressed(ByVal bytes() As Byte) As Boolean
        If bytes Is Nothing OrElse bytes.Length < 3 Then Return False
        If bytes(0) <> &H1F Then Return False
        If bytes(1) <> &H8B Then Return False
        If bytes(2) <> 8 Then Return False
        Return True
    End Function

    Public Shared Function CompressToGZipBytes(ByVal bytesToCompress() As Byte) As Byte()
        ' Nothing or empty input returns Nothing rather than an empty array, so callers must test
        ' for Nothing.
        If bytesToCompress Is Nothing OrElse bytesToCompress.Length <= 0 Then Return Nothing
        Using strm As New MemoryStream
            Using gz As New GZipOutputStream(strm)
                gz.SetLevel(6)
                ' The GZip stream must not close the MemoryStream. Disposing it at End Using
                ' writes the GZip trailer into strm, and this has to happen before ToArray reads
                ' the result.
                gz.IsStreamOwner = False
                gz.Write(bytesToCompress, 0, bytesToCompress.Length)
            End Using
            strm.Seek(0, SeekOrigin.Begin)
            Return strm.ToArray
        End Using
    End Function

    ''' <summary>
    ''' Unlike compression, there is no guard here. Nothing, or data that is not a complete GZip
    ''' stream, throws instead of returning Nothing.
    ''' </summary>
    Public Shared Function DecompressFromGZipBytes(ByVal bytesToDecompress() As Byte) As Byte()
        Using strm As New MemoryStream
            Using ms As New MemoryStream()
                ms.Write(bytesToDecompress, 0, bytesToDecompress.Length)
                ms.Seek(0, SeekOrigin.Begin)
                Dim buffer(4095) As Byte
                Using gz As New GZipInputStream(ms)
                    ' gz and ms are disposed before strm is read. strm is the outer stream, so the
                    ' decompressed bytes survive.
                    StreamUtils.Copy(gz, strm, buffer)
                End Using
            End Using
            strm.Seek(0, SeekOrigin.Begin)
            Return strm.ToArray
        End Using
    End Function

    ''' <summary>
    ''' This will decompress the files to a folder.
    ''' </summary>
    ''' <param name="zipFile"></param>
    ''' <param name="targetDir"></param>
    ''' <remarks></remarks>
    Public Shared Sub DecompressFastZip(ByVal zipFile As String, _
                                        ByVal targetDir As String)
        Dim fz As New FastZip
        fz.CreateEmptyDirectories = True
        fz.RestoreDateTimeOnExtract = True
        ' A Nothing filter extracts every entry. Empty folders are recreated and file times
        ' restored from the zip.
        fz.ExtractZip(zipFile, targetDir, Nothing)
    End Sub

    ''' <summary>
    ''' Copies the required files found under rootPath into the zip stream.
    ''' </summary>
    ''' <param name="rootPath">Path to look for files to add to zip.</param>
    ''' <param name="zipStream">ZipOutputStream.</param>
    ''' <param name="folderOffset">Length of the folder offset.</param>
    ''' <param name="filesRequired">Collection of files from the package_file table needed by the user.</param>
    ''' <remarks>Only copies files required from the 
    ''' client.</remarks>
    Public Overloads Shared Sub CompressFolderToZipStream(ByVal rootPath As String, _
                                                          ByVal zipStream As ZipOutputStream, _
                                                          ByVal folderOffset As Integer, _
                                                          ByVal filesRequired As List(Of SelneroFileInfo))
        ' Each name is appended directly to rootPath, so rootPath must end with a separator unless
        ' the names start with one. Listed files that are not on disk are skipped without error.
        For Each fileInfo As SelneroFileInfo In filesRequired
            Dim fileName As String = rootPath & fileInfo.FileName
            If File.Exists(fileName) Then

                Dim fi As New FileInfo(fileName)
                ' folderOffset is the number of leading characters to drop. With rootPath
                ' "C:\pkg\" and an offset of 7, "C:\pkg\a\b.txt" becomes "a\b.txt" and then
                ' "a/b.txt". An offset longer than the path throws.
                Dim entryName As String = fileName.Substring(folderOffset) ' Makes the name in zip based on the folder
                entryName = ZipEntry.CleanName(entryName) ' Removes drive from name and fixes slash direction
                Dim entry As New ZipEntry(entryName)
                entry.DateTime = fi.LastWriteTime ' Note the zip format stores 2 second granularity
                ' Set Size to avoid payload up to 2GB
                entry.Size = fi.Length

                ' Each file needs its own PutNextEntry/CloseEntry pair, in this order, before the
                ' next file starts. The caller owns zipStream and must finish it.
                zipStream.PutNextEntry(entry)
                Dim buffer(4095) As Byte ' 4K is optimum
                Using streamReader As FileStream = File.OpenRead(fileName)
                    StreamUtils.Copy(streamReader, zipStream, buffer)
                End Using
                zipStream.CloseEntry()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recurses through all of the folders and adds them to the zip.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="zipStream"></param>
    ''' <param name="folderOffset"></param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub CompressFolderToZipStream(ByVal path As String, ByVal zipStream As ZipOutputStream, _
                                                          ByVal folderOffset As Integer)

        ' folderOffset stays the same at every depth, so entry names keep their subfolder path
        ' relative to the top folder. Empty folders produce no entries.
        For Each fileName As String In Directory.GetFiles(path)
            Dim fi As New FileInfo(fileName)
            Dim entryName As String = fileName.Substring(folderOffset) ' Makes the name in zip based on the folder
            entryName = ZipEntry.CleanName(entryName) ' Removes drive from name and fixes slash direction
            Dim entry As New ZipEntry(entryName)
            entry.DateTime = fi.LastWriteTime ' Note the zip format stores 2 second granularity
            ' Set Size to avoid payload up to 2GB
            entry.Size = fi.Length

            zipStream.PutNextEntry(entry)
            Dim buffer(4095) As Byte ' 4K is optimum
            Using streamReader As FileStream = File.OpenRead(fileName)
                StreamUtils.Copy(streamReader, zipStream, buffer)
            End Using
            zipStream.CloseEntry()

        Next

        ' Files of a folder are written before its subfolders, and recursion depth follows folder
        ' depth.
        For Each folder As String In Directory.GetDirectories(path)
            CompressFolderToZipStream(folder, zipStream, folderOffset)
        Next

    End Sub

End Class
