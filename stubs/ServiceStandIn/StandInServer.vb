' STAND-IN for the vendor's Helpers and logging SOAP services, which can't be had here. It listens on
' http://*:PORT/, so it answers whatever host a request names (through a proxy or a URL setting),
' picks the operation from the SOAPAction header and computes each answer from its arguments and
' the data folder beside it. Only the operations that the clients in this repository call.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Xml.Linq
Imports Selnero.Shared

Public Class StandInServer
    Implements IDisposable

    Private Shared ReadOnly soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly listener As New HttpListener()
    Private ReadOnly port As Integer
    Private ReadOnly lrsActive As Boolean
    Private ReadOnly dataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Public ReadOnly StatementsFolder As String

    Public Sub New(ByVal port As Integer, ByVal lrsActive As Boolean)
        Me.port = port
        Me.lrsActive = lrsActive
        StatementsFolder = Path.Combine(Path.GetTempPath(), "ServiceStandIn-statements-" & port)
        Directory.CreateDirectory(StatementsFolder)
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub Serve()
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Return
            Catch ex As ObjectDisposedException
                Return
            End Try
            Dim action As String = context.Request.Headers("SOAPAction").Trim(""""c)
            Dim ns As XNamespace = action.Substring(0, action.LastIndexOf("/"c))
            Dim operation As String = action.Substring(action.LastIndexOf("/"c) + 1)
            Dim body As XElement = XDocument.Load(context.Request.InputStream).Root.Element(soap + "Body").Elements().First()
            Dim answer As XElement
            Try
                answer = New XElement(ns + (operation & "Response"), New XElement(ns + (operation & "Result"), Compute(operation, ns, body)))
                context.Response.StatusCode = 200
            Catch ex As Exception
                answer = New XElement(soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
                context.Response.StatusCode = 500
            End Try
            Dim envelope As New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", soap.NamespaceName),
                                         New XAttribute(XNamespace.Xmlns + "xsi", "http://www.w3.org/2001/XMLSchema-instance"),
                                         New XElement(soap + "Body", answer))
            context.Response.ContentType = "text/xml; charset=utf-8"
            Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Compute(ByVal operation As String, ByVal ns As XNamespace, ByVal body As XElement) As Object
        Dim arg As Func(Of String, String) = Function(name) If(body.Element(ns + name) Is Nothing, Nothing, body.Element(ns + name).Value)
        Select Case operation
            Case "testProxySettings"
                Return True
            Case "getWhatsNewAll", "getWhatsNew"
                Dim items As IEnumerable(Of XElement) = XDocument.Load(Path.Combine(dataFolder, "whatsnew.xml")).Root.Elements()
                If operation = "getWhatsNew" Then items = items.OrderByDescending(Function(e) CDate(e.Element(ns + "TheDate"))).Take(1)
                Return items
            Case "isPlatformUpdateNeeded"
                Return UpdateCode(arg("fileName"), arg("usersHash")) = Enums.FileAccessErrorCodes.PROGRAM_UPDATE_NEEDED
            Case "getApplicationUpdateErrorCode"
                Return UpdateCode(arg("fileName"), arg("usersHash")).ToString()
            Case "getApplicationUpdateErrorCodeAsInteger"
                Return CInt(UpdateCode(arg("fileName"), arg("usersHash")))
            Case "getShoppingCartLinkForOldProductID"
                Return "http://localhost:" & port & "/shop/" & Uri.EscapeDataString(arg("oldProductId"))
            Case "getForumURLByVendor"
                Return "http://localhost:" & port & "/forum/" & Uri.EscapeDataString(arg("Vendor"))
            Case "IsLrsActive"
                Return lrsActive
            Case "ProcessLRS"
                Return ProcessStatements(body.Element(ns + "credentials").Element(ns + "UserName")?.Value, arg("destinationKey"), arg("statements"))
        End Select
        If operation.EndsWith("SOAPMessageSize") Then
            Dim name As String = If(arg("fileName"), arg("SKU"))
            Dim files() As String = If(name Is Nothing, Directory.GetFiles(Path.Combine(dataFolder, "files")), {Path.Combine(dataFolder, "files", name)})
            Return files.Where(AddressOf File.Exists).Sum(Function(f) If(operation.Contains("Compressed"), If(Compression.CompressToGZipBytes(File.ReadAllBytes(f)), New Byte() {}).LongLength, New FileInfo(f).Length))
        End If
        Throw New NotSupportedException("Unknown operation " & operation)
    End Function

    Private Function UpdateCode(ByVal fileName As String, ByVal usersHash As String) As Enums.FileAccessErrorCodes
        Dim filePath As String = Path.Combine(dataFolder, "files", fileName)
        If Not File.Exists(filePath) Then Return Enums.FileAccessErrorCodes.FILE_NOT_FOUND
        Using sha1 As SHA1 = SHA1.Create()
            If Convert.ToBase64String(sha1.ComputeHash(File.ReadAllBytes(filePath))) = usersHash Then Return Enums.FileAccessErrorCodes.NO_UPDATE_NEEDED
        End Using
        Return Enums.FileAccessErrorCodes.PROGRAM_UPDATE_NEEDED
    End Function

    Private Function ProcessStatements(ByVal userName As String, ByVal destinationKey As String, ByVal statements As String) As Boolean
        If String.IsNullOrEmpty(userName) Then Return False
        Dim list As XElement
        Try
            list = XDocument.Load(New MemoryStream(Compression.DecompressFromGZipBytes(Convert.FromBase64String(statements)))).Root
        Catch ex As Exception
            Return False
        End Try
        If list.Name.LocalName <> "ArrayOfString" Then Return False
        File.AppendAllLines(Path.Combine(StatementsFolder, destinationKey & ".txt"), list.Elements().Select(Function(e) e.Value))
        Return True
    End Function

    ''' <summary>
    ''' A port that nothing on this machine listens on now, for a stand-in of a test's own.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
