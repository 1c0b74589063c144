' Calls a remote SOAP service over HTTP and turns its replies into typed .NET values. The Helpers
' class wraps each remote operation three ways: a blocking call, a Begin call that starts the
' request and returns an IAsyncResult, and an End call that takes that IAsyncResult and returns
' the converted result. Every wrapper passes an operation name and an ordered argument array to
' the base protocol class. That class serializes them as a wrapped, literal document message and
' returns an object array whose first slot is the reply. WhatsNewItem, its two subclasses and
' FileAccessErrorCodes describe the XML shapes that replies are deserialized into.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Helpers
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these wrappers. The binding name ties the
    ''' class to the service's SOAP binding. The base class supplies Url, Invoke, BeginInvoke and
    ''' EndInvoke, which every member below relies on.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="HelpersSoap", [Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Helpers")>  _
    Public Class Helpers
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Picks the endpoint once, at construction: an app setting keyed by the full type name
        ''' wins, otherwise a fixed default address is used. Callers can still assign Url
        ''' afterwards, before issuing any call.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' AppSettings returns Nothing when the key is absent, which is the case the test below
            ' separates out; a key that is present is used as-is, whatever its value.
            Dim urlSetting As String = System.Configuration.ConfigurationSettings.AppSettings("CytaFen.Helpers.Helpers")
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = (urlSetting & "")
            Else
                ' Fallback used only when the configuration has no entry for the key above.
                Me.Url = "http://services.helpers.example/helpers.asmx"
            End If
        End Sub
        
        ''' <summary>
        ''' The action string becomes the SOAPAction header. Literal use with the Wrapped style
        ''' means the arguments travel as child elements of one element named after the operation,
        ''' in the request namespace, and the reply is read from the matching response wrapper. The
        ''' Begin and End variants carry no such attribute; the base class finds this method by its
        ''' name string and applies these settings to the asynchronous path as well.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getShoppingCartLinkForOl"& _
            "dProductID", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getShoppingCartLinkForOldProductID(ByVal oldProductId As String) As String
            ' Invoke looks up the client method by this string, so it must match the function name
            ' exactly; renaming the function without changing the string breaks this call and its
            ' Begin twin. The array order must match the parameter order. A SOAP fault or
            ' transport failure surfaces here as an exception, not as a return value.
            Dim results() As Object = Me.Invoke("getShoppingCartLinkForOldProductID", New Object() {oldProductId})
            ' Slot zero of the result array holds the operation's return value; further slots
            ' would hold ByRef parameters, and this operation has none.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking and returns at once. The callback runs when the
        ''' reply arrives, and asyncState is handed back unchanged through the IAsyncResult.
        ''' </summary>
        Public Function BegingetShoppingCartLinkForOldProductID(ByVal oldProductId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getShoppingCartLinkForOldProductID", New Object() {oldProductId}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Needs the IAsyncResult from the matching Begin call on this same instance. It blocks
        ''' until the reply is in and rethrows any fault or transport error raised during the
        ''' request.
        ''' </summary>
        Public Function EndgetShoppingCartLinkForOldProductID(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The base64Binary data type sends the key bytes as Base64 text inside their element. The
        ''' Begin variant lacks this attribute but is serialized with these settings, because it
        ''' names this operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getUpdateTestSOAPMessa"& _
            "geSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getUpdateTestSOAPMessageSize(ByVal userName As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal keyToEncryptWith() As Byte, ByVal SKU As String, ByVal lastUpdate As String) As Long
            ' Five arguments are sent in this order as the userName, password, keyToEncryptWith,
            ' SKU and lastUpdate elements. Swapping two of the String arguments here would still
            ' compile but would send the wrong values.
            Dim results() As Object = Me.Invoke("getUpdateTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU, lastUpdate})
            ' Returns the Long figure the service reports as is; nothing here computes or checks
            ' it.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Asynchronous twin of the call above. The argument array has to keep the same order as in
        ''' the blocking version.
        ''' </summary>
        Public Function BegingetUpdateTestSOAPMessageSize(ByVal userName As String, ByVal password As String, ByVal keyToEncryptWith() As Byte, ByVal SKU As String, ByVal lastUpdate As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getUpdateTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU, lastUpdate}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Unpacks the Long from slot zero once the request has finished.
        ''' </summary>
        Public Function EndgetUpdateTestSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Takes the same five arguments as the uncompressed size call and differs from it only in
        ''' the operation it names, so the two can be called side by side with one set of inputs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getUpdateCompressedT"& _
            "estSOAPMessageSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getUpdateCompressedTestSOAPMessageSize(ByVal userName As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal keyToEncryptWith() As Byte, ByVal SKU As String, ByVal lastUpdate As String) As Long
            ' Same argument order as getUpdateTestSOAPMessageSize; only the operation name string
            ' changes.
            Dim results() As Object = Me.Invoke("getUpdateCompressedTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU, lastUpdate})
            ' The result is a Long reported by the service, not a length measured on this side.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Starts the compressed-size request without blocking; pair it with the End call below on
        ''' the same instance.
        ''' </summary>
        Public Function BegingetUpdateCompressedTestSOAPMessageSize(ByVal userName As String, ByVal password As String, ByVal keyToEncryptWith() As Byte, ByVal SKU As String, ByVal lastUpdate As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getUpdateCompressedTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU, lastUpdate}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the request above and rethrows any error it raised.
        ''' </summary>
        Public Function EndgetUpdateCompressedTestSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Sends a file name and a caller-supplied hash and returns the service's yes-or-no answer.
        ''' How the hash is computed is left to the caller and the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/isPlatformUpdateNeeded"& _
            "", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function isPlatformUpdateNeeded(ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal usersHash() As Byte) As Boolean
            ' The hash bytes go out Base64-encoded under the usersHash element, after fileName.
            Dim results() As Object = Me.Invoke("isPlatformUpdateNeeded", New Object() {fileName, usersHash})
            ' Any transport or SOAP failure has already thrown from Invoke, so reaching this line
            ' means the service answered with a Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; the same two arguments in the same order.
        ''' </summary>
        Public Function BeginisPlatformUpdateNeeded(ByVal fileName As String, ByVal usersHash() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("isPlatformUpdateNeeded", New Object() {fileName, usersHash}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads the Boolean answer back out of slot zero.
        ''' </summary>
        Public Function EndisPlatformUpdateNeeded(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Like the update size call but without lastUpdate, so only four arguments are sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getRetrieveTestSOAPMes"& _
            "sageSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getRetrieveTestSOAPMessageSize(ByVal userName As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal keyToEncryptWith() As Byte, ByVal SKU As String) As Long
            ' Array order is userName, password, keyToEncryptWith, SKU, matching the parameter
            ' list.
            Dim results() As Object = Me.Invoke("getRetrieveTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU})
            ' Returns the service's Long figure unchanged.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the four-argument retrieve size call.
        ''' </summary>
        Public Function BegingetRetrieveTestSOAPMessageSize(ByVal userName As String, ByVal password As String, ByVal keyToEncryptWith() As Byte, ByVal SKU As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getRetrieveTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the retrieve size request and returns its Long.
        ''' </summary>
        Public Function EndgetRetrieveTestSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Compressed counterpart of the retrieve size call, with the same four arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getRetrieveCompressed"& _
            "TestSOAPMessageSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getRetrieveCompressedTestSOAPMessageSize(ByVal userName As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal keyToEncryptWith() As Byte, ByVal SKU As String) As Long
            ' Only the operation name differs from getRetrieveTestSOAPMessageSize.
            Dim results() As Object = Me.Invoke("getRetrieveCompressedTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU})
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Starts the compressed retrieve size request without blocking.
        ''' </summary>
        Public Function BegingetRetrieveCompressedTestSOAPMessageSize(ByVal userName As String, ByVal password As String, ByVal keyToEncryptWith() As Byte, ByVal SKU As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getRetrieveCompressedTestSOAPMessageSize", New Object() {userName, password, keyToEncryptWith, SKU}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes the request started above.
        ''' </summary>
        Public Function EndgetRetrieveCompressedTestSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Sends manifest bytes and a Boolean flag; unlike most size calls here, it sends no user
        ''' name or password.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getApplicationPackageS"& _
            "OAPMessageSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getApplicationPackageSOAPMessageSize(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal updateManifest() As Byte, ByVal fromBeta As Boolean) As Long
            ' The Boolean is written as xs:boolean text, true or false, inside its element after
            ' the Base64 manifest.
            Dim results() As Object = Me.Invoke("getApplicationPackageSOAPMessageSize", New Object() {updateManifest, fromBeta})
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Asynchronous form; both arguments keep the same order.
        ''' </summary>
        Public Function BegingetApplicationPackageSOAPMessageSize(ByVal updateManifest() As Byte, ByVal fromBeta As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getApplicationPackageSOAPMessageSize", New Object() {updateManifest, fromBeta}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the reported size once the request completes.
        ''' </summary>
        Public Function EndgetApplicationPackageSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' An operation with no arguments that returns a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/testProxySettings", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function testProxySettings() As Boolean
            ' New Object(-1) {} is a zero-length array, so the request wrapper element is sent
            ' with no children. A failed connection surfaces as an exception here, not as a False
            ' result.
            Dim results() As Object = Me.Invoke("testProxySettings", New Object(-1) {})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Non-blocking form, also with an empty argument array.
        ''' </summary>
        Public Function BegintestProxySettings(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("testProxySettings", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean reply, or rethrows the error raised while sending.
        ''' </summary>
        Public Function EndtestProxySettings(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same three arguments as getApplicationUpdateSOAPMessageSize, but the reply is read as a
        ''' FileAccessErrorCodes member.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getApplicationUpdateEr"& _
            "rorCode", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getApplicationUpdateErrorCode(ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal usersHash() As Byte, ByVal fromBeta As Boolean) As FileAccessErrorCodes
            ' The order is fileName, usersHash, fromBeta, matching the parameters.
            Dim results() As Object = Me.Invoke("getApplicationUpdateErrorCode", New Object() {fileName, usersHash, fromBeta})
            ' The reply element holds a member name, which the serializer maps back to an enum
            ' value. A name the enum does not declare makes deserialization throw before this line
            ' is reached.
            Return CType(results(0),FileAccessErrorCodes)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the error-code call.
        ''' </summary>
        Public Function BegingetApplicationUpdateErrorCode(ByVal fileName As String, ByVal usersHash() As Byte, ByVal fromBeta As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getApplicationUpdateErrorCode", New Object() {fileName, usersHash, fromBeta}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the enum value once the request completes.
        ''' </summary>
        Public Function EndgetApplicationUpdateErrorCode(ByVal asyncResult As System.IAsyncResult) As FileAccessErrorCodes
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileAccessErrorCodes)
        End Function
        
        ''' <summary>
        ''' Same inputs as the call above, but the reply is read as a plain Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getApplicationUpdateEr"& _
            "rorCodeAsInteger", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getApplicationUpdateErrorCodeAsInteger(ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal usersHash() As Byte, ByVal fromBeta As Boolean) As Integer
            ' Reuses the same argument order as the enum-returning call.
            Dim results() As Object = Me.Invoke("getApplicationUpdateErrorCodeAsInteger", New Object() {fileName, usersHash, fromBeta})
            ' An Integer reply is accepted whatever its value, so a code the enum does not list
            ' still comes through; relating it to FileAccessErrorCodes is left to the caller.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Non-blocking form of the Integer variant.
        ''' </summary>
        Public Function BegingetApplicationUpdateErrorCodeAsInteger(ByVal fileName As String, ByVal usersHash() As Byte, ByVal fromBeta As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getApplicationUpdateErrorCodeAsInteger", New Object() {fileName, usersHash, fromBeta}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Integer once the request finishes.
        ''' </summary>
        Public Function EndgetApplicationUpdateErrorCodeAsInteger(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns an array of items.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getWhatsNewAll", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWhatsNewAll() As WhatsNewItem()
            ' The zero-length argument array sends an empty request wrapper.
            Dim results() As Object = Me.Invoke("getWhatsNewAll", New Object(-1) {})
            ' Each element can be a WhatsNewItem or one of its two subclasses, depending on the
            ' xsi:type in the reply, so test with TypeOf before reading a subclass field.
            Return CType(results(0),WhatsNewItem())
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the fetch above.
        ''' </summary>
        Public Function BegingetWhatsNewAll(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getWhatsNewAll", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the array once the reply has been deserialized.
        ''' </summary>
        Public Function EndgetWhatsNewAll(ByVal asyncResult As System.IAsyncResult) As WhatsNewItem()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),WhatsNewItem())
        End Function
        
        ''' <summary>
        ''' Same reply shape as getWhatsNewAll, but it names a different operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getWhatsNew", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWhatsNew() As WhatsNewItem()
            ' Sends an empty request wrapper under the getWhatsNew name.
            Dim results() As Object = Me.Invoke("getWhatsNew", New Object(-1) {})
            Return CType(results(0),WhatsNewItem())
        End Function
        
        ''' <summary>
        ''' Non-blocking form of getWhatsNew.
        ''' </summary>
        Public Function BegingetWhatsNew(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getWhatsNew", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the request and returns the item array.
        ''' </summary>
        Public Function EndgetWhatsNew(ByVal asyncResult As System.IAsyncResult) As WhatsNewItem()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),WhatsNewItem())
        End Function
        
        ''' <summary>
        ''' Same three inputs as the error-code calls, returning a Long size figure.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getApplicationUpdateSO"& _
            "APMessageSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getApplicationUpdateSOAPMessageSize(ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal usersHash() As Byte, ByVal fromBeta As Boolean) As Long
            ' The order is fileName, usersHash, fromBeta.
            Dim results() As Object = Me.Invoke("getApplicationUpdateSOAPMessageSize", New Object() {fileName, usersHash, fromBeta})
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the size call above.
        ''' </summary>
        Public Function BegingetApplicationUpdateSOAPMessageSize(ByVal fileName As String, ByVal usersHash() As Byte, ByVal fromBeta As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getApplicationUpdateSOAPMessageSize", New Object() {fileName, usersHash, fromBeta}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Long once the request completes.
        ''' </summary>
        Public Function EndgetApplicationUpdateSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Sends credentials, manifest bytes and a SKU; the bytes are Base64-encoded like the keys
        ''' elsewhere.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getSupportFilesSOAPMes"& _
            "sageSize", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSupportFilesSOAPMessageSize(ByVal userName As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal updateManifest() As Byte, ByVal SKU As String) As Long
            ' The manifest takes the third slot, where the retrieve calls put the key bytes.
            Dim results() As Object = Me.Invoke("getSupportFilesSOAPMessageSize", New Object() {userName, password, updateManifest, SKU})
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; same four arguments in the same order.
        ''' </summary>
        Public Function BegingetSupportFilesSOAPMessageSize(ByVal userName As String, ByVal password As String, ByVal updateManifest() As Byte, ByVal SKU As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getSupportFilesSOAPMessageSize", New Object() {userName, password, updateManifest, SKU}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Long from slot zero.
        ''' </summary>
        Public Function EndgetSupportFilesSOAPMessageSize(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Sends one string and receives one string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Helpers/getForumURLByVendor", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getForumURLByVendor(ByVal Vendor As String) As String
            ' The element is named Vendor, with a capital letter as in the parameter, because
            ' literal serialization uses the parameter name as written.
            Dim results() As Object = Me.Invoke("getForumURLByVendor", New Object() {Vendor})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the vendor lookup.
        ''' </summary>
        Public Function BegingetForumURLByVendor(ByVal Vendor As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getForumURLByVendor", New Object() {Vendor}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the reply string after the request finishes.
        ''' </summary>
        Public Function EndgetForumURLByVendor(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
    ''' <summary>
    ''' XmlInclude registers both subclasses with the serializer, so an element whose xsi:type names
    ''' one of them is built as that subclass. Without these attributes, replies carrying subclass
    ''' types fail to deserialize, and any new subclass needs its own XmlInclude here.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Helpers"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WhatsNewFeatureItem)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WhatsNewBugFixItem))>  _
    Public Class WhatsNewItem
        
        ''' <summary>
        ''' Public fields are serialized as elements with the same names, in declaration order;
        ''' renaming a field changes the XML it expects.
        ''' </summary>
        Public Version As String
        
        ''' <summary>
        ''' A Long stays at 0 when its element is missing from the reply.
        ''' </summary>
        Public WhatsNewItemId As Long
        
        ''' <summary>
        ''' Carried as xs:dateTime text and parsed into a Date.
        ''' </summary>
        Public TheDate As Date
        
        Public Message As String
        
        ''' <summary>
        ''' Arrays of the base type, so each entry can carry its own BugFixes and Features in turn,
        ''' and entries may be subclass instances thanks to the includes above.
        ''' </summary>
        Public BugFixes() As WhatsNewItem
        
        Public Features() As WhatsNewItem
    End Class
    
    ''' <summary>
    ''' Adds one field to the base shape; it is chosen during deserialization through the XmlInclude
    ''' on WhatsNewItem.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Helpers")>  _
    Public Class WhatsNewBugFixItem
        Inherits WhatsNewItem
        
        ''' <summary>
        ''' Serialized after the inherited fields. Code holding a WhatsNewItem reference must cast
        ''' to this type to read it.
        ''' </summary>
        Public ParentWhatsNewItemId As Long
    End Class
    
    ''' <summary>
    ''' Same shape as WhatsNewBugFixItem but a separate type, so TypeOf tells the two apart.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Helpers")>  _
    Public Class WhatsNewFeatureItem
        Inherits WhatsNewItem
        
        ''' <summary>
        ''' Declared separately from the identically named field in the sibling class; the two share
        ''' no storage or base member.
        ''' </summary>
        Public ParentWhatsNewItemId As Long
    End Class
    
    ''' <summary>
    ''' Serialized by member name rather than by number. Renaming a member changes the text accepted
    ''' from the service, while reordering only changes the numeric values seen in this process.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Helpers")>  _
    Public Enum FileAccessErrorCodes
        
        ''' <summary>
        ''' Implicit value 0, and each later member counts up by one, so a variable of this type
        ''' that was never assigned reads as this member.
        ''' </summary>
        INVALID_USERNAME_PASSWORD
        
        NO_LICENSE_FOR_PRODUCT
        
        MACHINE_NOT_AUTHORIZED_FOR_PRODUCT
        
        ''' <summary>
        ''' Implicit value 3.
        ''' </summary>
        PROGRAM_UPDATE_NEEDED
        
        FILE_NOT_FOUND
        
        ''' <summary>
        ''' Implicit value 5.
        ''' </summary>
        NO_UPDATE_NEEDED
        
        ''' <summary>
        ''' Implicit value 6, the highest member.
        ''' </summary>
        UNSPECIFIED_ERROR
    End Enum
End Namespace
