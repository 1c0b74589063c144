Imports ICSharpCode.SharpZipLib.Zip

Public Class UtilTests
    ''' <summary>
    ''' Unlike the compression tests' helper, no trailing separator is added, so paths here are
    ''' built with Path.Combine.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' One release holding one feature and one bug fix, each pointing back to it through
    ''' ParentWhatsNewItemId 1.
    ''' </summary>
    Private Shared Function SampleTree() As WhatsNewItem
        Dim release As New WhatsNewItem With {.Version = "2.0", .Message = "Release", .WhatsNewItemId = 1}
        release.Features.Add(New WhatsNewFeatureItem With {.Message = "New skin", .ParentWhatsNewItemId = 1})
        release.BugFixes.Add(New WhatsNewBugFixItem With {.Message = "Crash fixed", .ParentWhatsNewItemId = 1})
        Return release
    End Function

    Private Shared Sub AssertSampleTree(ByVal item As WhatsNewItem)
        Assert.Equal("2.0", item.Version)
        ' IsType requires the exact type, so a copy or deserialisation that loses an element's
        ' concrete class fails here.
        Dim feature As WhatsNewFeatureItem = Assert.IsType(Of WhatsNewFeatureItem)(item.Features(0))
        Assert.Equal("New skin", feature.Message)
        ' Compared as 1L because ParentWhatsNewItemId is checked as a Long.
        Assert.Equal(1L, feature.ParentWhatsNewItemId)
        Assert.Equal("Crash fixed", Assert.IsType(Of WhatsNewBugFixItem)(item.BugFixes(0)).Message)
    End Sub

    <Fact>
    Public Sub PackageLogsZipsFolderContentsAndSkipsMissingFolders()
        Dim logs As String = NewFolder()
        File.WriteAllText(Path.Combine(logs, "app.log"), "log line")
        ' The first entry names a folder that does not exist and must be skipped without an
        ' exception; the zip then holds only app.log, with no folder part in its name.
        Dim zipPath As String = Util.PackageLogsForSupport(New PathForZip() {
            New PathForZip(Path.Combine(logs, "gone"), logs),
            New PathForZip(logs, logs)})

        Assert.Equal("SelneroLogs.zip", Path.GetFileName(zipPath))
        Using read As New ZipFile(zipPath)
            Assert.Equal(1L, read.Count)
            Assert.Equal("app.log", read(0).Name)
        End Using
    End Sub

    <Fact>
    Public Sub OpenPathInExplorerHandsTheFileToExplorer()
        Dim stubs As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(stubs, "stubs"))
            stubs = Path.GetDirectoryName(stubs.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Environment.SetEnvironmentVariable("PATH", Path.Combine(stubs, "stubs", "explorer") & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Dim folder As String = NewFolder()
        Dim logPath As String = Path.Combine(folder, "explorer.log")
        Environment.SetEnvironmentVariable("EXPLORER_STANDIN_LOG", logPath)
        Dim target As String = Path.Combine(folder, "report.txt")
        File.WriteAllText(target, "x")

        ' A folder gives False and a file gives True.
        Assert.False(Util.OpenPathInExplorer(folder))
        Assert.True(Util.OpenPathInExplorer(target))
        ' The launched process runs on its own, so the log is polled up to 101 times at 100 ms
        ' (about 10 seconds), then given another 100 ms to finish writing.
        Dim waited As Integer = 0
        Do Until File.Exists(logPath) OrElse waited > 100
            Threading.Thread.Sleep(100)
            waited += 1
        Loop
        Threading.Thread.Sleep(100)
        ' The expected argument is /select, followed at once by the full file path.
        Assert.Equal("/select," & target, File.ReadAllText(logPath).Trim())
    End Sub

    <Fact>
    Public Sub CloneMakesADeepCopy()
        Dim original As WhatsNewItem = SampleTree()
        ' NotSame on a nested feature shows the copy is deep, not just a new top-level object.
        Dim copy As WhatsNewItem = Util.Clone(original)
        Assert.NotSame(original.Features(0), copy.Features(0))
        AssertSampleTree(copy)
    End Sub

    <Fact>
    Public Sub XmlPersistenceKeepsTheTree()
        Dim filePath As String = Path.Combine(NewFolder(), "whatsnew.xml")
        ' The same tree is round-tripped three ways: through a file, a MemoryStream and a byte
        ' array.
        Assert.True(Util.XmlSerializeToDisk(SampleTree(), filePath))
        AssertSampleTree(Util.XmlDeSerializeFromDisk(Of WhatsNewItem)(filePath))

        Using ms As MemoryStream = Util.XmlSerializeToMem(SampleTree())
            AssertSampleTree(Util.XmlDeserializeFromMem(Of WhatsNewItem)(ms))
        End Using
        AssertSampleTree(Util.ConvertFromByteArray(Of WhatsNewItem)(Util.ConvertToByteArray(SampleTree())))
    End Sub

    <Fact>
    Public Sub XmlPersistenceDefaultsOnMissingInput()
        ' A missing file, an empty byte array and a Nothing object each give Nothing rather than
        ' an exception.
        Assert.Null(Util.XmlDeSerializeFromDisk(Of WhatsNewItem)(Path.Combine(NewFolder(), "none.xml")))
        Assert.Null(Util.ConvertFromByteArray(Of WhatsNewItem)(New Byte() {}))
        Assert.Null(Util.ConvertToByteArray(Of WhatsNewItem)(Nothing))
    End Sub
End Class
