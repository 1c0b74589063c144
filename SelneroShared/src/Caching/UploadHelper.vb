Imports Selnero.Shared.WebRefs.LoggingServices

Namespace Caching
Public Class UploadHelper
    Private _creds As SelneroCredentials = Nothing
    Private _dest As String = String.Empty

    ''' <summary>
    ''' The credentials and destination key are stored once here and reused on every upload.
    ''' </summary>
    Public Sub New(ByVal userName As String, ByVal pWord As String, ByVal lrsDestinationKey As String)
        _creds = New SelneroCredentials()
        _creds.UserName = userName
        _creds.Password = pWord
        _dest = lrsDestinationKey
    End Sub

    ''' <summary>
    ''' Returns 1 when ProcessLRS reports success, -1 when it reports failure, and -2 when the LRS
    ''' is inactive, in which case nothing is converted or sent.
    ''' </summary>
    Public Function UploadStatements(ByVal statementsAsJSON As IEnumerable(Of String)) As Integer

        Using log As New Logging
            If log.IsLrsActive Then
                Dim bytes() As Byte = Util.ConvertToByteArray(statementsAsJSON)
                ' CompressToGZipBytes returns Nothing for empty input, so an empty conversion
                ' passes Nothing to ProcessLRS.
                Dim compressedBytes() As Byte = Compression.CompressToGZipBytes(bytes)
                Dim result As Boolean = log.ProcessLRS(_creds, _dest, compressedBytes)
                If result Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                Return -2
            End If
        End Using
    End Function

End Class
End Namespace
