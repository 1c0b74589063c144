''' <summary>
''' A file, named relative to a root folder, for Compression.CompressFolderToZipStream.
''' </summary>
Public Class SelneroFileInfo
    Public Property FileName As String
End Class
