Imports System.IO
Imports system.text
Imports system.security.cryptography
Imports Volume
Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Runtime.InteropServices
Imports log4net

''' <summary>
''' Encrypts, decrypts, compresses and decompresses files, byte arrays and strings, and ComClass
''' exposes the class to COM. Keys for the file and string methods come from getRijndaelKey, which
''' hashes the string GetVolumeSerial returns for "c" with an optional sku appended, so data
''' encrypted under one sku decrypts only with the same sku on a volume that reports the same
''' serial. The path and sku overloads read the file and pass down to encryptFile(key, bytes) or
''' decryptfiles(stream, key), and both share the byteIV set in the constructor. Most methods catch
''' their exceptions, log the message and return Nothing, so callers must check for Nothing. The
''' exception is decryptfiles(stream, key) called directly, which lets a key mismatch escape as an
''' Exception with a fixed message.
''' </summary>
<ComClass(Encryption.ClassId, Encryption.InterfaceId, Encryption.EventsId)> _
Public Class Encryption

#Region "ComVisible GUIDs"
    ''' <summary>
    ''' Fixed identifiers that ComClass uses for the COM class, its interface and its events
    ''' interface, so changing them changes the COM identity that registered clients bind to.
    ''' </summary>
    Public Const ClassId As String = "6AEA3799-B4A6-473D-8C29-432EA52675CB"
    Public Const InterfaceId As String = "4D8C523F-783E-4C56-8CD2-6B954B1ED506"
    Public Const EventsId As String = "3EDD82A1-5955-4E59-ADF1-E89BD42CB2C3"
#End Region
    ''' <summary>
    ''' One shared logger, which every catch block in this class writes the exception message to
    ''' before the method returns Nothing.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(GetType(Encryption))
    ''' <summary>
    ''' Every encryptor and decryptor here uses this IV with its key, so encryption and decryption
    ''' only match while both sides use these same 16 bytes.
    ''' </summary>
    Private byteIV As Byte()
    ''' <summary>
    ''' The 32-byte key that only decryptLicenseServerCommandSet uses, in place of the per-volume
    ''' key.
    ''' </summary>
    Private licenseServerEncryptionKey() As Byte
    Public Sub New()
        byteIV = New Byte() {&H79, &HF1, &HA, &H1, &H84, &H4A, &HB, &H27, &HFF, &H5B, &H2D, &H4E, &HE, &HD3, &H16, &H3E}
        ' placeholder: the 32-byte license server key goes here
        licenseServerEncryptionKey = New Byte() {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    End Sub

#Region "encryption code"
    ''' <summary>
    ''' encrypts an unencrypted test file a for our test disc.  note: the key we're encrypting with is a hash of 
    ''' the disk serial number, so the disc will only play on the computer for which it was created.
    ''' </summary>
    ''' <param name="pathToUnencryptedFile">path to the unencrypted file on disk</param>
    ''' <returns>byte array of encrypted bytes</returns>
    Public Function encryptFile(ByVal pathToUnencryptedFile As String) As Byte()
        ' An empty sku gives the same key as getRijndaelKey() and decryptfiles(path), so files
        ' made here open through those overloads.
        Return encryptFile(pathToUnencryptedFile, "")
    End Function
    Public Function encryptFile(ByVal pathToUnencryptedFile As String, ByVal sku As String) As Byte()
        Try
            ' The sku is hashed into the key, so the file decrypts only when the same sku is
            ' passed back.
            Dim key() As Byte = getRijndaelKey(sku)
            Dim f As FileStream = New FileStream(pathToUnencryptedFile, FileMode.Open)
            ' A VB array bound is the upper index, so this buffer holds 2049 bytes. The loop reads
            ' until Read returns 0, so a file of any length is copied whole, and an empty file
            ' becomes an empty array.
            Dim byteBuffer() As Byte = New Byte(2048) {}
            Dim bytesRead As Integer = 0
            Dim m As New MemoryStream
            Do
                bytesRead = f.Read(byteBuffer, 0, byteBuffer.Length)
                If bytesRead > 0 Then
                    m.Write(byteBuffer, 0, bytesRead)
                Else
                    Exit Do
                End If
            Loop
            f.Close()
            Dim dataToEncrypt() As Byte = m.ToArray
            Return encryptFile(key, dataToEncrypt)
        Catch x As Exception
            ' The function then ends without a Return and gives Nothing, which also happens when
            ' the file is missing.
            log.Info(x.Message)
        End Try

    End Function
    ''' <summary>
    ''' encrypts an unencrypted test file a for our test disc.  note: the key we're encrypting with is a hash of 
    ''' the disk serial number, so the disc will only play on the computer for which it was created.
    ''' </summary>
    ''' <param name="keyToEncryptWith">the byte array representing the hash of the volume serial number of the disk
    ''' you want to encrypt with.</param>
    ''' <param name="bytesToEncrypt">a byte array of the data you want to encrypt.</param>
    ''' <returns>byte array of encrypted bytes</returns>
    Public Function encryptFile(ByVal keyToEncryptWith() As Byte, ByVal bytesToEncrypt() As Byte) As Byte()
        Try
            ' Rijndael.Create defaults to a 128-bit block, CBC mode and PKCS7 padding, and the key
            ' must be 16, 24 or 32 bytes. The output is rounded up to whole blocks: 5021 bytes are
            ' 13 past 5008, so 3 padding bytes make 5024, and an empty input still gives one
            ' 16-byte block.
            Dim rijndaelAlg As Rijndael = Rijndael.Create
            Dim m As New MemoryStream()
            Dim cs As New CryptoStream(m, rijndaelAlg.CreateEncryptor(keyToEncryptWith, byteIV), CryptoStreamMode.Write)
            cs.Write(bytesToEncrypt, 0, bytesToEncrypt.Length)
            ' FlushFinalBlock writes the padded last block into m. Without it, the result would
            ' lack that block and could not be decrypted.
            cs.FlushFinalBlock()
            ' The bytes are taken before Close, which also closes m.
            Dim retVal As Byte() = m.ToArray
            cs.Close()

            Return retVal
        Catch x As Exception
            log.Info(x.Message)

        End Try
    End Function


    ''' <summary>
    ''' decryps a file
    ''' </summary>
    ''' <param name="pathToEncryptedPackage"></param>
    ''' <returns></returns>
    Public Function decryptLicenseServerCommandSet(ByVal pathToEncryptedPackage As String) As Byte()

        Try
            Dim key() As Byte = licenseServerEncryptionKey
            Return getDecryptedBytes(pathToEncryptedPackage, key)
        Catch ex As Exception
            log.Info(ex.Message)
        End Try
    End Function

    Public Function getDecryptedBytes(ByVal pathToEncryptedPackage As String) As Byte()
        Return getDecryptedBytes(pathToEncryptedPackage, "")
    End Function
    Public Function getDecryptedBytes(ByVal pathToEncryptedPackage As String, ByVal sku As String) As Byte()
        Try
            ' DirectCast relies on decryptfiles returning a MemoryStream. When decryptfiles
            ' returns Nothing, the Seek throws, the catch logs it, and this method also returns
            ' Nothing.
            Dim decryptedStream As MemoryStream = DirectCast(decryptfiles(pathToEncryptedPackage, sku), MemoryStream)
            decryptedStream.Seek(0L, SeekOrigin.Begin)
            ' ToArray copies the whole buffer whatever the position is, so the Seek does not
            ' change the result.
            Dim retVal() As Byte = decryptedStream.ToArray()
            Return retVal
        Catch x As Exception
            log.Info(x.Message)

        End Try

    End Function

    Public Function getDecryptedBytes(ByVal pathToEncryptedPackage As String, ByVal keyToDecryptWith() As Byte) As Byte()

        Try
            ' decryptfiles(stream, key) closes this stream when it finishes.
            Dim streamToDecrypt As New FileStream(pathToEncryptedPackage, FileMode.Open)
            Dim decryptedStream As MemoryStream = DirectCast(decryptfiles(streamToDecrypt, keyToDecryptWith), MemoryStream)
            Dim retVal() As Byte = decryptedStream.ToArray()
            Return retVal
        Catch x As Exception
            ' A key mismatch arrives here as the wrapped exception from decryptfiles, so this
            ' overload logs it and returns Nothing instead of throwing.
            log.Info(x.Message)

        End Try

    End Function

    ''' <summary>
    ''' decrypts a package file
    ''' </summary>
    ''' <param name="pathToEncryptedPackage">the path to package on disk</param>
    ''' <returns>stream containing the unecrypted test file</returns>
    Public Function decryptfiles(ByVal pathToEncryptedPackage As String) As Stream
        Return decryptfiles(pathToEncryptedPackage, "")
    End Function

    Public Function decryptfiles(ByVal pathToEncryptedPackage As String, ByVal sku As String) As Stream
        Try
            Dim encryptedStream As New FileStream(pathToEncryptedPackage, FileMode.Open)
            Return decryptfiles(encryptedStream, getRijndaelKey(sku))

        Catch x As Exception
            ' This catch also takes the wrapped key-mismatch exception, so a wrong sku passed to a
            ' path overload gives Nothing and not an exception.
            log.Info(x.Message)
        End Try
    End Function


    ''' <summary>
    '''  Decrypts an encrypted test file
    ''' </summary>
    ''' <param name="streamToDecrypt">the stream of the encrypted file to decrypt</param>
    ''' <param name="keyToDecryptWith">the key to decrypt the stream with</param>
    ''' <returns>stream containing the unecrypted test file</returns>
    Public Function decryptfiles(ByVal streamToDecrypt As Stream, ByVal keyToDecryptWith() As Byte) As Stream
        Try
            ' A Nothing key falls back to the empty-sku key of this volume.
            If keyToDecryptWith Is Nothing Then
                keyToDecryptWith = getRijndaelKey()
            End If
            Dim md5Hasher As HashAlgorithm = MD5.Create()
            Dim gvol As New GetVol()
            Dim serialNum As String = gvol.GetVolumeSerial("c")
            Dim serialNumInBytes(serialNum.Length) As Byte
            Dim i As Integer
            For i = 0 To serialNum.Length - 1
                serialNumInBytes(i) = Convert.ToByte(serialNum.ToCharArray()(i))
            Next
            Dim hash() As Byte = md5Hasher.ComputeHash(serialNumInBytes)
            Dim b As Byte
            Dim v(31) As Byte

            Dim j As Integer = 0
            For Each b In serialNumInBytes
                v(j) = b

                j += 1
            Next
            For Each b In serialNumInBytes
                v(j) = b

                j += 1
            Next
            Dim rijndaelAlg As Rijndael = Rijndael.Create
            Dim decryptedStream As MemoryStream


            Try
                ' In Read mode, the data is decrypted as it is pulled from streamToDecrypt, and
                ' the padding is checked at the end. A wrong key usually raises
                ' CryptographicException there.
                Dim cs As CryptoStream = New CryptoStream(streamToDecrypt, rijndaelAlg.CreateDecryptor(keyToDecryptWith, byteIV), CryptoStreamMode.Read)
                decryptedStream = New MemoryStream()
                Const bufferLen As Integer = 2048
                Dim bytesRead As Integer = 0
                Dim readBuffer() As Byte
                ' ReDim also allocates 2049 bytes, but each Read asks for at most bufferLen of
                ' them.
                ReDim readBuffer(bufferLen)
                Do
                    bytesRead = cs.Read(readBuffer, 0, bufferLen)
                    If bytesRead > 0 Then
                        decryptedStream.Write(readBuffer, 0, bytesRead)
                    Else
                        Exit Do
                    End If
                Loop
                ' This method owns the caller's stream from here on, closing it both on success
                ' and on a key mismatch.
                streamToDecrypt.Close()
                decryptedStream.Flush()
                ' The stream is rewound so that callers read the plaintext from its start.
                decryptedStream.Seek(0L, System.IO.SeekOrigin.Begin)
                Return decryptedStream
            Catch e As System.Security.Cryptography.CryptographicException
                streamToDecrypt.Close()
                ' The CryptographicException is kept as InnerException, which the filter below
                ' checks.
                Throw New Exception("The test file you tried to load was not created for your machine!", e)
            End Try


        Catch x As Exception When Not TypeOf x.InnerException Is System.Security.Cryptography.CryptographicException
            log.Info(x.Message)
        End Try
    End Function
    Public Overloads Shared Function getRijndaelKey() As Byte()
        log.Info("no sku passed")
        Return getRijndaelKey("")
    End Function
    Public Overloads Shared Function getRijndaelKey(ByVal sku As String) As Byte()
        Try
            Dim md5Hasher As HashAlgorithm = MD5.Create()
            Dim gvol As New GetVol()
            Dim myCode As String = gvol.GetVolumeSerial("c")
            ' For example, sku "SKU-1" is appended to the serial string before hashing, so each
            ' sku gives a different key on the same volume.
            myCode += sku
            log.Debug("serialNumber read")
            Dim serialNumInBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(myCode.ToCharArray())
            ' MD5 always yields a 16-byte digest.
            Dim serialNumDigest() As Byte = md5Hasher.ComputeHash(serialNumInBytes)
            ' The 32-byte key is filled from the 16-byte digest by a cycling index. At i=15, j is
            ' 15 and resets to 0, so i=16 takes digest byte 0 again, and the key is the digest
            ' written twice.
            Dim integerKeyByteArray(31) As Byte
            Dim i, j As Integer
            j = 0
            For i = 0 To integerKeyByteArray.Length - 1
                integerKeyByteArray(i) = serialNumDigest(j)
                If (j + 1) >= serialNumDigest.Length Then
                    j = 0
                Else
                    j += 1
                End If
            Next
            Return integerKeyByteArray
        Catch x As Exception
            ' On failure the method returns Nothing, and callers then fail while creating the
            ' transform and log that failure.
            log.Info(x.Message)

        End Try

    End Function

    ''' <summary>
    '''  Decrypts a string that has been encrypted with EncryptString
    ''' </summary>
    ''' <param name="encryptedtext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function decryptString(ByVal encryptedtext As String) As String
        Try

            Dim rijndaelAlg As Rijndael = Rijndael.Create
            ' Input that is not Base64 throws FormatException here, which the catch turns into
            ' Nothing.
            Dim byteData() As Byte = Convert.FromBase64String(encryptedtext)
            Dim m As New MemoryStream()
            ' This uses the empty-sku volume key, so only a machine whose volume reports the same
            ' serial can read the string.
            Dim cs As New CryptoStream(m, rijndaelAlg.CreateDecryptor(getRijndaelKey(), byteIV), CryptoStreamMode.Write)
            cs.Write(byteData, 0, byteData.Length)
            cs.FlushFinalBlock()
            ' The text must be decoded as UTF-16 to match the Encoding.Unicode used by
            ' encryptString.
            Return Encoding.Unicode.GetString(m.ToArray)

        Catch x As Exception
            log.Info(x.Message)

        End Try

    End Function
    ''' <summary>
    '''  Encrypts a string so other objects can store it for typical strong string encryption
    ''' </summary>
    ''' <remarks>
    ''' The most secure way to encrypt a string is to convert the 
    ''' string into bytes, and then call the overloaded encrypt function that takes an array as
    ''' a parameter and returns an array.  Then encrypt that resulting array.
    ''' </remarks>
    Public Function encryptString(ByVal plaintext As String) As String
        Try
            log.Debug("Entering encryptString")

            Dim rijndaelAlg As Rijndael = Rijndael.Create
            log.Debug("created rij")

            ' UTF-16 uses two bytes for each of these characters. "proxy password" has 14
            ' characters, so it becomes 28 bytes, 32 after padding, and 44 characters of Base64.
            Dim byteData() As Byte = Encoding.Unicode.GetBytes(plaintext)
            Dim m As New MemoryStream()
            Dim cs As New CryptoStream(m, rijndaelAlg.CreateEncryptor(getRijndaelKey(), byteIV), CryptoStreamMode.Write)
            log.Debug("created encrypted stream")

            cs.Write(byteData, 0, byteData.Length)
            cs.FlushFinalBlock()
            log.Debug("about to convert to base64string and return")

            Return Convert.ToBase64String(m.ToArray)
        Catch x As Exception
            log.Info(x.Message)

        End Try

    End Function

    Public Function decompressFile(ByVal pathToCompressedFile As String) As Byte()
        Try

            Dim f As FileStream = New FileStream(pathToCompressedFile, FileMode.Open)
            Dim byteBuffer() As Byte = New Byte(2048) {}
            Dim bytesRead As Integer = 0
            Dim m As New MemoryStream
            Do
                bytesRead = f.Read(byteBuffer, 0, byteBuffer.Length)
                If bytesRead > 0 Then
                    m.Write(byteBuffer, 0, bytesRead)
                Else
                    Exit Do
                End If
            Loop
            f.Close()
            Dim zipped() As Byte = m.ToArray

            Return decompressBytes(zipped)
        Catch ex As Exception
            ' Unlike the other methods, this one logs its failure at Error level before returning
            ' Nothing.
            log.Error("could not decompress file!" + ex.Message)
        End Try

    End Function
    Public Function decompressBytes(ByRef zippedBytes() As Byte) As Byte()
        Try
            Dim ms As New MemoryStream()
            ms.Write(zippedBytes, 0, zippedBytes.Length)
            ' The copy is rewound so that GZipInputStream reads the data from its first byte.
            ms.Seek(0L, SeekOrigin.Begin)
            Dim gzipstream As New GZipInputStream(ms)
            Dim outputStream As New MemoryStream()
            Const bufferLen As Integer = 2048
            Dim readBuffer() As Byte
            ReDim readBuffer(bufferLen)
            Dim inflaterSize As Integer = 0
            Try
                Do
                    ' Each Read gives up to 2048 inflated bytes and returns 0 at the end of the
                    ' gzip data.
                    inflaterSize = gzipstream.Read(readBuffer, 0, bufferLen)
                    If inflaterSize > 0 Then
                        outputStream.Write(readBuffer, 0, inflaterSize)
                    Else
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
                ' When the input is not valid gzip, any partial output is discarded and the input
                ' bytes are returned unchanged, so callers cannot tell whether the data was
                ' decompressed.
                log.Info(ex.Message)
                ms.Seek(0L, SeekOrigin.Begin)
                outputStream.SetLength(0L)
                outputStream.Write(ms.ToArray, 0, ms.ToArray.Length)
                outputStream.Seek(0L, SeekOrigin.Begin)
            End Try
            gzipstream.Close()

            ' ToArray ignores the position, so the rewind does not affect the returned bytes.
            outputStream.Seek(0L, SeekOrigin.Begin)
            Return outputStream.ToArray

        Catch ex As Exception
            log.Info(ex.Message)
        End Try
    End Function
    Public Function compressFile(ByVal pathToUncompressedFile As String) As Byte()

        Try
            Dim f As FileStream = New FileStream(pathToUncompressedFile, FileMode.Open)
            Dim byteBuffer() As Byte = New Byte(2048) {}
            Dim bytesRead As Integer = 0
            Dim m As New MemoryStream
            Do
                bytesRead = f.Read(byteBuffer, 0, byteBuffer.Length)

                If bytesRead > 0 Then
                    m.Write(byteBuffer, 0, bytesRead)
                Else
                    Exit Do
                End If
            Loop
            f.Close()
            Dim uncompressedBytes() As Byte = m.ToArray
            ' The result holds the same bytes as compressBytes gives for this file's content.
            Return compressBytes(uncompressedBytes)
        Catch x As Exception
            log.Info(x.Message)

        End Try

    End Function
    Public Function compressBytes(ByVal unzippedBytes() As Byte) As Byte()
        Try
            Dim unzippedMS As New MemoryStream()
            unzippedMS.Write(unzippedBytes, 0, unzippedBytes.Length)
            Dim gzipms As New MemoryStream()
            Dim gzipstream As New GZipOutputStream(gzipms)
            ' bytesToCompress is a copy of unzippedBytes with the same length and content.
            Dim bytesToCompress() As Byte = unzippedMS.ToArray
            gzipstream.Write(bytesToCompress, 0, bytesToCompress.Length)
            gzipstream.Flush()
            ' Close writes the gzip trailer. gzipms.ToArray still works afterwards, because a
            ' MemoryStream keeps its buffer after it is closed.
            gzipstream.Close()
            unzippedMS.Close()
            Dim zippedBytes() As Byte = gzipms.ToArray
            gzipms.Close()
            Return zippedBytes
        Catch x As Exception
            log.Info(x.Message)

        End Try

    End Function

    ''' <summary>
    ''' Each character below 128 moves up by 128, and each other character moves down by 128, so a
    ''' second call restores the text. For example, "S" is 83, becomes 211, and then returns to 83.
    ''' </summary>
    Public Function SimpleCrypt(ByVal strText As String) As String
        ' PURPOSE: Encrypt/Decrypt sensitive values with Value + 128
        ' RETURNS: Encrypted/Decrypted Text

        Dim itemp As Integer
        Dim strTemp As String

        Try
            ' For Nothing or an empty string, Len gives 0, the loop is skipped and the input is
            ' returned as it is.
            For itemp = 1 To Len(strText)
                If Asc(Mid(strText, itemp, 1)) < 128 Then
                    strTemp = CStr(Asc(Mid(strText, itemp, 1)) + 128)
                ElseIf Asc(Mid(strText, itemp, 1)) >= 128 Then
                    strTemp = CStr(Asc(Mid(strText, itemp, 1)) - 128)
                End If

                ' The Mid statement replaces one character in the local ByVal copy, so the
                ' caller's string is left unchanged.
                Mid(strText, itemp, 1) = Chr(CInt(strTemp))
            Next itemp
            Return strText
        Catch x As Exception
            log.Info(x.Message)

        End Try
    End Function

#End Region

End Class
