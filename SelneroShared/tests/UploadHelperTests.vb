Imports System.Net
Imports ServiceStandIn

Public Class UploadHelperTests
    <Fact>
    Public Sub UploadStatementsThroughTheLoggingService()
        Dim saved As IWebProxy = WebRequest.DefaultWebProxy
        Dim port As Integer = StandInServer.FreePort()
        Dim offPort As Integer = StandInServer.FreePort()
        Using server As New StandInServer(port, True), offServer As New StandInServer(offPort, False)
            Try
                ' A fresh key keeps lines from earlier runs out of the file read back below.
                Dim key As String = "course-" & Guid.NewGuid().ToString("N")
                WebRequest.DefaultWebProxy = New WebProxy("http://localhost:" & port)
                Dim statements As New List(Of String) From {"{""verb"":""started""}", "{""verb"":""passed""}"}
                ' Return codes as asserted: 1 when the upload is accepted and written in order, -1
                ' for an empty user name, -2 when the service reports LRS inactive.
                Assert.Equal(1, New Caching.UploadHelper("learner", "pw", key).UploadStatements(statements))
                Assert.Equal(statements, File.ReadAllLines(Path.Combine(server.StatementsFolder, key & ".txt")))
                Assert.Equal(-1, New Caching.UploadHelper("", "pw", key).UploadStatements(statements))

                WebRequest.DefaultWebProxy = New WebProxy("http://localhost:" & offPort)
                Assert.Equal(-2, New Caching.UploadHelper("learner", "pw", key).UploadStatements(statements))
            Finally
                WebRequest.DefaultWebProxy = saved
            End Try
        End Using
    End Sub
End Class
