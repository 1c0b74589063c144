' STAND-IN: the drive serial reader that CytaFen's Encryption needs. These machines have no
' Windows drives, so the serial is made from this machine's id and the drive letter: stable on one
' machine, different on another.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class GetVol
    ''' <summary>
    ''' The drive's serial number as 8 hex digits.
    ''' </summary>
    Public Function GetVolumeSerial(ByVal drive As String) As String
        Dim machineId As String = Environment.MachineName
        If File.Exists("/etc/machine-id") Then machineId = File.ReadAllText("/etc/machine-id").Trim()
        Using md5Hasher As MD5 = MD5.Create()
            Dim digest() As Byte = md5Hasher.ComputeHash(Encoding.UTF8.GetBytes(machineId & ":" & drive.ToUpperInvariant()))
            Return BitConverter.ToUInt32(digest, 0).ToString("X8")
        End Using
    End Function
End Class
