Imports System.Runtime.InteropServices
Imports System.Net
Imports log4net
Imports CytaFen.Helpers
Imports System.Web.Services.Protocols

''' <summary>
''' Exposes this class to COM under the three GUID constants below; COM clients create it through
''' the public parameterless constructor.
''' </summary>
<ComClass(Proxy.ClassId, Proxy.InterfaceId, Proxy.EventsId)> _
Public Class Proxy

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(GetType(Proxy))
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs the proxy check on a fresh Helpers instance with a timeout of 10000. Any failure
    ''' becomes one generic connection message, and the original exception is not kept as the inner
    ''' exception.
    ''' </summary>
    Public Function testProxySettings(ByVal proxy As IWebProxy) As Boolean

        Dim helper As Helpers.Helpers = New Helpers.Helpers()
        Try
            helper.Proxy = proxy
            helper.Timeout = 10000
            Return helper.testProxySettings()
        Catch ex As Exception
            Throw New Exception("There was an error connecting to the server.  Please check your Internet connection and try again.")
        End Try
    End Function

#Region "ComVisible GUIDs"
    ''' <summary>
    ''' Keep these values unchanged, because COM clients identify the class, interface and events by
    ''' them.
    ''' </summary>
    Public Const ClassId As String = "3C4F51C5-066A-41E9-BCA2-8955F710F5BB"
    Public Const InterfaceId As String = "C50A6F61-97F6-4BD4-BDC0-7045467E4CE3"
    Public Const EventsId As String = "945ECA86-CB44-4368-9E78-DFC16E8B366E"
#End Region


End Class
