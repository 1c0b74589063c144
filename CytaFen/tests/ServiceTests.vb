Imports System.Net
Imports System.Security.Cryptography
Imports ServiceStandIn

Public Class ServiceTests
    <Fact>
    Public Sub ProxyCheckPassesThroughTheStandInAndFailsOnAClosedPort()
        ' A free port is taken and a StandInServer is started on it, so the proxy points at
        ' something that is listening.
        Dim port As Integer = StandInServer.FreePort()
        Using New StandInServer(port, True)
            ' testProxySettings returns True once a request through this proxy reaches the server.
            Assert.True(New Proxy().testProxySettings(New WebProxy("http://localhost:" & port)))
        End Using
        ' A second FreePort call gives a port with nothing listening, and there testProxySettings
        ' throws instead of returning False.
        Dim ex As Exception = Assert.Throws(Of Exception)(Function() New Proxy().testProxySettings(New WebProxy("http://localhost:" & StandInServer.FreePort())))
        Assert.StartsWith("There was an error connecting to the server.", ex.Message)
    End Sub

    <Fact>
    Public Sub HelpersOperationsAnswerFromTheService()
        Dim port As Integer = StandInServer.FreePort()
        Using New StandInServer(port, True)
            ' The Proxy is pointed at the local server, so every Helpers call below is answered by
            ' it.
            Dim helper As New Helpers.Helpers() With {.Proxy = New WebProxy("http://localhost:" & port)}

            Dim newest As Helpers.WhatsNewItem = Assert.Single(helper.getWhatsNew())
            Assert.Equal("1.1", newest.Version)
            Assert.IsType(Of Helpers.WhatsNewFeatureItem)(Assert.Single(newest.Features))
            ' The single bug fix belongs to item 2 through ParentWhatsNewItemId.
            Assert.Equal(2L, Assert.IsType(Of Helpers.WhatsNewBugFixItem)(Assert.Single(newest.BugFixes)).ParentWhatsNewItemId)
            Assert.Equal(2, helper.getWhatsNewAll().Length)

            Dim platform() As Byte = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "files", "Platform.dll.txt"))
            ' This is the SHA1 digest of the same data file, so the update check sees a match.
            Dim hash() As Byte = SHA1.Create().ComputeHash(platform)
            Assert.Equal(Helpers.FileAccessErrorCodes.NO_UPDATE_NEEDED, helper.getApplicationUpdateErrorCode("Platform.dll.txt", hash, False))
            ' New Byte(19) {} has 20 elements, the length of a SHA1 digest, but differs from the
            ' file's hash, so a program update is reported.
            Assert.Equal(Helpers.FileAccessErrorCodes.PROGRAM_UPDATE_NEEDED, helper.getApplicationUpdateErrorCode("Platform.dll.txt", New Byte(19) {}, False))
            Assert.Equal(Helpers.FileAccessErrorCodes.FILE_NOT_FOUND, helper.getApplicationUpdateErrorCode("none.dll", hash, False))
            ' The integer form of the missing-file result above is 5.
            Assert.Equal(5, helper.getApplicationUpdateErrorCodeAsInteger("none.dll", hash, False))
            Assert.True(helper.isPlatformUpdateNeeded("Platform.dll.txt", New Byte(19) {}))

            ' For a matching hash, the reported message size equals the length of the file in
            ' bytes.
            Assert.Equal(CLng(platform.Length), helper.getApplicationUpdateSOAPMessageSize("Platform.dll.txt", hash, False))
            Assert.Equal(0L, helper.getRetrieveTestSOAPMessageSize("learner", "pw", New Byte() {1}, "SKU999"))
            ' The vendor name is escaped in the URL, with its space written as %20.
            Assert.Equal("http://localhost:" & port & "/forum/Vendor%20One", helper.getForumURLByVendor("Vendor One"))
        End Using
    End Sub
End Class
