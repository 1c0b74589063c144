' Builds new bitmaps with System.Drawing: one method resizes an existing image by a factor, the
' other draws a string as a filled black outline on a blank canvas of a given size. The methods
' share no state, and each returns a new Bitmap that the caller owns and should dispose.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class Drawing

    ''' <summary>
    ''' This will scale the image and return the scaled 
    ''' image.
    ''' </summary>
    ''' <param name="imageToScale"></param>
    ''' <param name="scaleFactor"></param>
    ''' <returns></returns>
    ''' <remarks>This was really cool.</remarks>
    Public Shared Function scaleImage(ByVal imageToScale As Image, ByVal scaleFactor As Double) As Image
        ' Both sides are rounded up, so a 101-pixel width at factor 0.5 gives 50.5 and becomes 51;
        ' a factor that yields a zero size makes the Bitmap constructor throw.
        Dim newBmp As New Bitmap(Convert.ToInt32(Math.Ceiling(imageToScale.Width * scaleFactor)), _
                                 Convert.ToInt32(Math.Ceiling(imageToScale.Height * scaleFactor)))
        Dim g As Graphics = Graphics.FromImage(newBmp)
        ' The source is stretched over the whole new bitmap, so both axes scale by the same
        ' factor.
        g.DrawImage(imageToScale, 0, 0, newBmp.Width, newBmp.Height)
        g.Dispose()
        Return newBmp
    End Function

    Public Shared Function createImageFromText(ByVal theText As String, ByVal f As Font, ByVal width As Integer, ByVal height As Integer) As Image
        Dim graphicsPath As New GraphicsPath()
        Dim stringF As New StringFormat()
        ' The text becomes outlines at the font's size from the top-left corner; anything beyond
        ' the width and height given later is clipped.
        graphicsPath.AddString(theText, _
                                f.FontFamily, _
                                CInt(f.Style), _
                                f.Size, _
                                New Point(0, 0), _
                                stringF)
        Dim newBmp As Image = New Bitmap(width, height)
        Dim g As Graphics = Graphics.FromImage(newBmp)
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim b As New SolidBrush(Color.Black)
        ' Only the glyph shapes are painted, so the rest of the new bitmap stays transparent.
        g.FillPath(b, graphicsPath)
        b.Dispose()
        g.Dispose()
        stringF.Dispose()
        graphicsPath.Dispose()

        Return newBmp
    End Function

End Class
