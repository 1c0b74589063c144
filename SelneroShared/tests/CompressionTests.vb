Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' The endpoint is read from the AppSettings entry keyed by this client's full name, so a config
''' file can point it elsewhere; without that entry the fixed default address is used.
''' </summary>
Public Class CompressionTests
    ''' <summary>
    ''' The returned path ends with a separator, so the tests can join names with &amp; (root &amp;
    ''' "sub") and root.Length reaches exactly to the first character of a relative name.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub GZipBytesRoundTrip()
        Dim data() As Byte = Text.Encoding.UTF8.GetBytes("hello hello hello")
        Dim packed() As Byte = Compression.CompressToGZipBytes(data)
        Assert.True(Compression.IsGZipCompressed(packed))
        ' Both directions are asserted: the gzip output is recognised and the plain UTF-8 text is
        ' not.
        Assert.False(Compression.IsGZipCompressed(data))
        Assert.Equal(data, Compression.DecompressFromGZipBytes(packed))
    End Sub

    <Fact>
    Public Sub NothingOrEmptyGZipInputGivesNothing()
        ' Nothing and an empty array both give Nothing, not an empty or header-only result.
        Assert.Null(Compression.CompressToGZipBytes(Nothing))
        Assert.Null(Compression.CompressToGZipBytes(New Byte() {}))
    End Sub

    <Fact>
    Public Sub FolderTreeZipsAndUnzips()
        Dim root As String = NewFolder()
        Directory.CreateDirectory(root & "sub")
        File.WriteAllText(root & "top.txt", "top")
        File.WriteAllText(Path.Combine(root, "sub", "nested.txt"), "nested")
        Dim zipPath As String = NewFolder() & "tree.zip"
        Using zip As New ZipOutputStream(File.Create(zipPath))
            ' Passing root.Length strips the root from each path, so entries are stored relative
            ' to it, as the entry name sub/wanted.txt in the next test shows.
            Compression.CompressFolderToZipStream(root, zip, root.Length)
        End Using

        Dim target As String = NewFolder()
        Compression.DecompressFastZip(zipPath, target)
        Assert.Equal("top", File.ReadAllText(target & "top.txt"))
        Assert.Equal("nested", File.ReadAllText(Path.Combine(target, "sub", "nested.txt")))
    End Sub

    <Fact>
    Public Sub ListedFilesZipAndMissingOnesAreSkipped()
        Dim root As String = NewFolder()
        Directory.CreateDirectory(root & "sub")
        File.WriteAllText(Path.Combine(root, "sub", "wanted.txt"), "wanted")
        File.WriteAllText(root & "unlisted.txt", "unlisted")
        ' Only listed files are packed: unlisted.txt exists but is left out, and missing.txt is
        ' listed but absent and is skipped without an exception.
        Dim files As New List(Of SelneroFileInfo) From {
            New SelneroFileInfo With {.FileName = Path.Combine("sub", "wanted.txt")},
            New SelneroFileInfo With {.FileName = "missing.txt"}}
        Dim ms As New MemoryStream()
        Using zip As New ZipOutputStream(ms)
            ' Keeps ms open when the Using block disposes the zip stream, which finishes the
            ' archive, so it can then be rewound and read.
            zip.IsStreamOwner = False
            Compression.CompressFolderToZipStream(root, zip, root.Length, files)
        End Using

        ms.Position = 0
        Using read As New ZipFile(ms)
            Assert.Equal(1L, read.Count)
            Assert.Equal("sub/wanted.txt", read(0).Name)
        End Using
    End Sub
End Class
