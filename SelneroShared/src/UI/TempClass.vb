Namespace UI
Public NotInheritable Class TempClass
    Private Sub New()
    End Sub

    ''' <summary>
    ''' True unless the OS is Windows NT 6 (Vista) or later, the only systems whose User32 takes the
    ''' command-link messages.
    ''' </summary>
    Public Shared ReadOnly Property IsPreVistaOS() As Boolean
        Get
            Return Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major < 6
        End Get
    End Property
End Class
End Namespace
