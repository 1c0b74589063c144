''' <summary>
''' Pairs a directory to zip with the root prefix that is cut from each entry's name.
''' </summary>
Public NotInheritable Class PathForZip
    Public Property FullPath As String
    Public Property RootPathToStripFromZip As String

    Public Sub New(fullPath As String, rootPathToStripFromZip As String)
        Me.FullPath = fullPath
        Me.RootPathToStripFromZip = rootPathToStripFromZip
    End Sub
End Class
