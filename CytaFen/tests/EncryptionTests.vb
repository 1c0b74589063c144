''' <summary>
''' Round-trip tests for Encryption: each test writes bytes to a temp file through TempFile, runs
''' them through the file, byte, string, gzip or SimpleCrypt members, and checks that the matching
''' key, sku or second call gives the original back while a mismatch does not.
''' </summary>
Public Class EncryptionTests
    Private ReadOnly crypt As New Encryption()
    ''' <summary>
    ''' The data is 5021 UTF-8 bytes, more than one 2049-byte read buffer, so the read loops take
    ''' several passes, and the long run of "q" compresses well.
    ''' </summary>
    Private ReadOnly original() As Byte = Text.Encoding.UTF8.GetBytes(New String("q"c, 5000) & " end of the test file")

    Private Function TempFile(ByVal bytes() As Byte) As String
        Dim filePath As String = Path.GetTempFileName()
        File.WriteAllBytes(filePath, bytes)
        Return filePath
    End Function

    <Fact>
    Public Sub FileEncryptedForThisMachineDecryptsWhole()
        ' The data is encrypted and decrypted under "SKU-1" on the same volume, so the key matches
        ' on both the byte route and the stream route.
        Dim encrypted As String = TempFile(crypt.encryptFile(TempFile(original), "SKU-1"))
        Assert.NotEqual(original, File.ReadAllBytes(encrypted))
        Assert.Equal(original, crypt.getDecryptedBytes(encrypted, "SKU-1"))
        Using decrypted As Stream = crypt.decryptfiles(encrypted, "SKU-1")
            Dim ms As New MemoryStream()
            decrypted.CopyTo(ms)
            Assert.Equal(original, ms.ToArray())
        End Using

        ' The key overloads skip the sku lookup, so any 32-byte key works as long as the same
        ' array is used on both sides.
        Dim key() As Byte = Encryption.getRijndaelKey("other")
        Dim withKey As String = TempFile(crypt.encryptFile(key, original))
        Assert.Equal(original, crypt.getDecryptedBytes(withKey, key))
    End Sub

    <Fact>
    Public Sub AnotherSkuDoesNotGiveTheFileBack()
        Dim encrypted As String = TempFile(crypt.encryptFile(TempFile(original), "SKU-1"))
        ' Under the wrong key, either the padding check fails and Nothing comes back, or some
        ' bytes come back that differ, and the assertion accepts both.
        Dim wrong() As Byte = crypt.getDecryptedBytes(encrypted, "SKU-2")
        Assert.False(wrong IsNot Nothing AndAlso wrong.SequenceEqual(original))
        Assert.Equal(original, crypt.getDecryptedBytes(encrypted, "SKU-1"))

        Dim underKey As String = TempFile(crypt.encryptFile(Enumerable.Repeat(CByte(9), 32).ToArray(), original))
        ' The stream overload is called directly, so its filter lets the wrapped mismatch
        ' exception reach the test with its fixed message.
        Dim failure As Exception = Assert.Throws(Of Exception)(Function() crypt.decryptfiles(New FileStream(underKey, FileMode.Open), Enumerable.Repeat(CByte(7), 32).ToArray()))
        Assert.Equal("The test file you tried to load was not created for your machine!", failure.Message)
    End Sub

    <Fact>
    Public Sub LicenseServerCommandSetNotUnderItsKeyGivesNothing()
        Dim key() As Byte = Enumerable.Range(1, 32).Select(Function(i) CByte(i)).ToArray()
        Dim encrypted As String = TempFile(crypt.encryptFile(key, original))
        ' The package is encrypted under bytes 1 to 32. When decrypting it under the
        ' licence-server key fails, getDecryptedBytes logs the wrapped exception and the call
        ' returns Nothing.
        Assert.Null(crypt.decryptLicenseServerCommandSet(encrypted))
    End Sub

    <Fact>
    Public Sub StringsEncryptAndDecrypt()
        Dim secret As String = crypt.encryptString("proxy password")
        Assert.NotEqual("proxy password", secret)
        ' Both calls use the empty-sku volume key, so the round trip works on the machine that ran
        ' encryptString.
        Assert.Equal("proxy password", crypt.decryptString(secret))
    End Sub

    <Fact>
    Public Sub GZipFilesAndBytesRoundTrip()
        Dim plain As String = TempFile(original)
        Dim packed() As Byte = crypt.compressFile(plain)
        Assert.True(packed.Length < original.Length)
        ' Compressing the same bytes twice gives the same gzip output, whether it starts from a
        ' file or from an array.
        Assert.Equal(packed, crypt.compressBytes(original))
        Assert.Equal(original, crypt.decompressBytes(packed))
        Assert.Equal(original, crypt.decompressFile(TempFile(packed)))
    End Sub

    <Fact>
    Public Sub DecompressBytesHandsBackDataThatIsNotGZip()
        Dim notGZip() As Byte = Text.Encoding.UTF8.GetBytes("plain text, not compressed")
        ' The read fails on data without a gzip header, and decompressBytes returns the input
        ' unchanged.
        Assert.Equal(notGZip, crypt.decompressBytes(notGZip))
    End Sub

    <Fact>
    Public Sub SimpleCryptTwiceGivesTheTextBack()
        Dim once As String = crypt.SimpleCrypt("Secret 42")
        Assert.NotEqual("Secret 42", once)
        Assert.Equal("Secret 42", crypt.SimpleCrypt(once))
    End Sub
End Class
