''' <summary>
''' Checks Encryption, Drawing and UI.CommandLink through their public results. SimpleCrypt must
''' change the text and restore it when applied again. The hash function takes base64 input, so text
''' that is not base64 throws FormatException. ComputeHashSHA1 gives the same lowercase hex digest
''' for bytes and for a file holding them, while a missing file throws FileNotFoundException and an
''' empty array NullReferenceException. scaleImage must turn a 101 by 50 bitmap at 0.5 into 51 by
''' 25, so 50.5 becomes 51. createImageFromText must keep the requested width and leave at least one
''' pixel with nonzero alpha. On a shown form, assigning CommandLink.Image turns UACShield off while
''' the note, the image and a 270 by 60 size remain.
''' </summary>
Public Class EncryptionDrawingTests
    <Fact>
    Public Sub SimpleCryptTwiceGivesTheTextBack()
        Dim once As String = Encryption.SimpleCrypt("Secret 42")
        Assert.NotEqual("Secret 42", once)
        Assert.Equal("Secret 42", Encryption.SimpleCrypt(once))
    End Sub

    <Fact>
    Public Sub HashesMatchKnownDigests()
        Dim abc() As Byte = Text.Encoding.ASCII.GetBytes("abc")
        Assert.Equal("kAFQmDzST7DWlj99KOF/cg==", Encryption.hash(Convert.ToBase64String(abc)))
        Assert.Equal("a9993e364706816aba3e25717850c26c9cd0d89d", Encryption.ComputeHashSHA1(abc))
        Dim filePath As String = Path.GetTempFileName()
        File.WriteAllBytes(filePath, abc)
        Assert.Equal("a9993e364706816aba3e25717850c26c9cd0d89d", Encryption.ComputeHashSHA1(filePath))
    End Sub

    <Fact>
    Public Sub HashRejectsMissingInput()
        Assert.Throws(Of FileNotFoundException)(Function() Encryption.ComputeHashSHA1(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())))
        Assert.Throws(Of NullReferenceException)(Function() Encryption.ComputeHashSHA1(New Byte() {}))
        Assert.Throws(Of FormatException)(Function() Encryption.hash("not base64!"))
    End Sub

    <Fact>
    Public Sub ImagesScaleAndDrawText()
        Using source As New System.Drawing.Bitmap(101, 50)
            Dim scaled As System.Drawing.Image = Drawing.scaleImage(source, 0.5)
            Assert.Equal(51, scaled.Width)
            Assert.Equal(25, scaled.Height)
        End Using

        Using f As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 20)
            Dim img As System.Drawing.Bitmap = DirectCast(Drawing.createImageFromText("Hi", f, 60, 40), System.Drawing.Bitmap)
            Assert.Equal(60, img.Width)
            Dim inked As Boolean = False
            For x As Integer = 0 To img.Width - 1
                For y As Integer = 0 To img.Height - 1
                    If img.GetPixel(x, y).A > 0 Then inked = True
                Next
            Next
            Assert.True(inked)
        End Using
    End Sub

    <Fact>
    Public Sub CommandLinkKeepsNoteShieldAndImageOnAForm()
        Using form As New System.Windows.Forms.Form()
            Dim link As New UI.CommandLink With {.Text = "Install"}
            form.Controls.Add(link)
            form.Show()
            link.SupplementalExplanation = "Adds the new skin"
            link.UACShield = True
            Assert.True(link.UACShield)
            Dim picture As New System.Drawing.Bitmap(16, 16)
            link.Image = picture
            Assert.Equal("Adds the new skin", link.SupplementalExplanation)
            Assert.Same(picture, link.Image)
            Assert.False(link.UACShield)
            Assert.Equal(New System.Drawing.Size(270, 60), link.Size)
            form.Close()
        End Using
    End Sub
End Class
