Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebRefs.LoggingServices

    ''' <summary>
    ''' Client of the logging web service, with the operations that Caching.UploadHelper calls.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LoggingSoap", [Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Logging")>  _
    Public Class Logging
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New
            Dim urlSetting As String = System.Configuration.ConfigurationSettings.AppSettings("Selnero.Shared.WebRefs.LoggingServices.Logging")
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = (urlSetting & "")
            Else
                Me.Url = "http://services.logging.example/logging.asmx"
            End If
        End Sub

        ''' <summary>
        ''' With document style, literal use and wrapped parameters, the request body is one element
        ''' named after the operation in the service namespace, and the SOAPAction header is the
        ''' attribute's first argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Logging/IsLrsActive", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Logging", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Logging", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsLrsActive() As Boolean
            ' No arguments are sent; the unwrapped response gives a one-element array whose first
            ' entry is the Boolean result.
            Dim results() As Object = Me.Invoke("IsLrsActive", New Object(-1) {})
            Return CType(results(0),Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.tests.us/StandAloneTestEngineServices/Logging/ProcessLRS", RequestNamespace:="http://services.tests.us/StandAloneTestEngineServices/Logging", ResponseNamespace:="http://services.tests.us/StandAloneTestEngineServices/Logging", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProcessLRS(ByVal credentials As SelneroCredentials, ByVal destinationKey As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal statements() As Byte) As Boolean
            ' Arguments go in parameter order, and the byte array travels as base64 text because
            ' of the XmlElement data type on that parameter.
            Dim results() As Object = Me.Invoke("ProcessLRS", New Object() {credentials, destinationKey, statements})
            Return CType(results(0),Boolean)
        End Function
    End Class

    ''' <summary>
    ''' Serialised as the credentials argument of ProcessLRS, with UserName and Password as child
    ''' elements in the service namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.tests.us/StandAloneTestEngineServices/Logging")>  _
    Public Class SelneroCredentials

        Public UserName As String

        Public Password As String
    End Class
End Namespace
