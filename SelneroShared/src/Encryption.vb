Imports System.Convert
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Selnero.Shared.Extensions

''' <summary>
''' This class contains everything needed to get the job done securely.
''' </summary>
Public Class Encryption

    ''' <summary>
    ''' Only SHA1 is used by the public members. The SHA256 branches can only be reached from
    ''' inside this class.
    ''' </summary>
    Private Enum CryptoOptions
        SHA1
        SHA256
    End Enum

    ' A more simlpe way do de/encrypt text with random Key ( Keycode )
    Public Shared Function SimpleCrypt(ByVal strText As String) As String
        Dim s1 As String = String.Empty
        ' Mid and Asc are 1-based. Characters below 128 move up by 128 and the others move
        ' down, so applying the function twice restores the text, for example 65 to 193 and
        ' back to 65.
        For i = 1 To strText.Length
            If Asc(Mid(strText, i, 1)) < 128 Then
                ' encrypt
                s1 = Asc(Mid(strText, i, 1)) + 128
            ElseIf Asc(Mid(strText, i, 1)) >= 128 Then
                ' decrypt
                s1 = Asc(Mid(strText, i, 1)) - 128
            End If
            ' The Mid statement replaces the character in the local copy, so the caller's
            ' string is unchanged.
            Mid(strText, i, 1) = Chr(CInt(s1))
        Next i
        Return strText
    End Function

    ''' <summary>
    ''' MD5 wrapper used for simple hashing of a string. An MD5 hash is one way.
    ''' </summary>
    ''' <param name="input">Must be relatively small. No documents, thumbnails, etc allowed.</param>
    ''' <returns>MD5 is a one way only encryption (obscuration) algorithm. If password file is compromised,
    ''' data cannot be recovered.</returns>
    Public Shared Function hash(ByVal input As String) As String
        Dim algo As HashAlgorithm
        algo = MD5.Create()
        ' Input must be Base64, otherwise FormatException is thrown. The hash covers the
        ' decoded bytes, not the text, and the result is the 16-byte digest as 24 Base64
        ' characters.
        Dim data As Byte() = Convert.FromBase64String(input)
        Dim hashBytes As Byte() = algo.ComputeHash(data)
        Return System.Convert.ToBase64String(hashBytes)
    End Function

    Public Shared Function ComputeHashSHA1(ByVal filePath As String) As String
        Return ByteExtensions.BytesToString(Encryption.ComputeHash(filePath, CryptoOptions.SHA1))
    End Function

    Public Shared Function ComputeHashSHA1(ByVal byteArray() As Byte) As String
        Return ByteExtensions.BytesToString(Encryption.ComputeHash(byteArray, CryptoOptions.SHA1))
    End Function

    ''' <summary>
    ''' A missing file throws FileNotFoundException; it never returns Nothing.
    ''' </summary>
    Private Shared Function ComputeHash(ByVal filePath As String, ByVal crypto As CryptoOptions) As Byte()
        Dim bytes() As Byte = Nothing
        If IO.File.Exists(filePath) Then
            Using strm As FileStream = File.OpenRead(filePath)
                Select Case crypto
                    Case CryptoOptions.SHA1
                        Using sha1 As SHA1 = New SHA1CryptoServiceProvider
                            bytes = sha1.ComputeHash(strm)
                        End Using
                    Case CryptoOptions.SHA256
                        Using sha256 As New SHA256Managed
                            bytes = sha256.ComputeHash(strm)
                        End Using
                    Case Else
                        Throw New Exception("Crypto implementation not defined. Please email our support.")
                End Select
            End Using
        Else
            Throw New IO.FileNotFoundException("Please provide a valid file path.", filePath)
        End If
        Return bytes
    End Function

    Private Shared Function ComputeHash(ByVal byteArray() As Byte, ByVal crypto As CryptoOptions) As Byte()
        Dim bytes() As Byte = Nothing
        ' Nothing and empty arrays both throw, so an empty array cannot be hashed.
        If byteArray IsNot Nothing AndAlso byteArray.Length > 0 Then
            Select Case crypto
                Case CryptoOptions.SHA1
                    Using sha1 As SHA1 = New SHA1CryptoServiceProvider
                        bytes = sha1.ComputeHash(byteArray)
                    End Using
                Case CryptoOptions.SHA256
                    Using sha256 As New SHA256Managed
                        bytes = sha256.ComputeHash(byteArray)
                    End Using
                Case Else
                    Throw New Exception("Crypto implementation not defined. Please email our support.")
            End Select
        Else
            Throw New NullReferenceException("Nulls not allowed!")
        End If
        Return bytes
    End Function

End Class
