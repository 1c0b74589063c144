' Encrypts a file for this machine and a SKU, writes it beside the original, decrypts it back and
' checks the proxy settings against the Helpers service named in App.config.
' Usage: mono CytaFenExample.exe FILE
Imports CytaFen

Module Program
    Sub Main(ByVal args() As String)
        Const sku As String = "SKU100"
        Dim crypt As New Encryption()
        Dim encryptedPath As String = args(0) & ".encrypted"
        IO.File.WriteAllBytes(encryptedPath, crypt.encryptFile(args(0), sku))
        Console.WriteLine("Encrypted for this machine: " & encryptedPath)
        Dim matches As Boolean = crypt.getDecryptedBytes(encryptedPath, sku).SequenceEqual(IO.File.ReadAllBytes(args(0)))
        Console.WriteLine("Decrypted copy matches the original: " & matches)
        Try
            Console.WriteLine("Proxy settings work: " & New Proxy().testProxySettings(Net.WebRequest.DefaultWebProxy))
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
End Module
