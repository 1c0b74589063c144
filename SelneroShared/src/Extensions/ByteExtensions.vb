Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Extensions
Public Module ByteExtensions
    ''' <summary>
    ''' The bytes as hexadecimal text, two digits a byte.
    ''' </summary>
    <Extension()> _
    Public Function BytesToString(ByVal bytes() As Byte) As String
        Dim sb As New StringBuilder(bytes.Length * 2)
        For Each b As Byte In bytes
            sb.Append(b.ToString("x2"))
        Next
        Return sb.ToString()
    End Function
End Module
End Namespace
