' A Windows Forms button that, unless TempClass reports a pre-Vista system, is created with the
' native command-link style and receives its note, shield and icon through SendMessage to its
' window handle. Each setter stores the value in its field first, so the getters work on every
' system, and the native message is skipped on pre-Vista systems, where the control stays a plain
' button. Setters read Handle, so setting a property forces the native window to be created.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace UI
''' <summary>
''' This allows for the display of an external icon for the command link.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
Public Class CommandLink
    Inherits System.Windows.Forms.Button

    ''' <summary>
    ''' Style bit combined with the button's window style in CreateParams.
    ''' </summary>
    Friend Const BS_COMMANDLINK As Integer = 14
    Friend Const BCM_SETNOTE As Integer = &H1609
    Friend Const BCM_SETSHIELD As Integer = &H160C
    ''' <summary>
    ''' The three overloads let lParam be marshalled as a string, a pointer or an integer; Auto
    ''' selects the Unicode entry point on NT-based Windows.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "User32.dll" Alias "SendMessage" (ByVal hWnd As HandleRef, ByVal Msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As String) As System.IntPtr
    Public Declare Auto Function SendMessage Lib "User32.dll" Alias "SendMessage" (ByVal hWnd As HandleRef, ByVal Msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As System.IntPtr
    Public Declare Auto Function SendMessage Lib "User32.dll" Alias "SendMessage" (ByVal hWnd As HandleRef, ByVal Msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As Integer) As System.IntPtr
    Friend Const BM_SETIMAGE As Int32 = 247
    Private Declare Function DestroyIcon Lib "User32.dll" (ByVal hIcon As System.IntPtr) As Boolean

    Public Sub New()
        ' System flat style leaves drawing to the native control, so the command-link style added
        ' in CreateParams is what appears.
        Me.FlatStyle = System.Windows.Forms.FlatStyle.System
    End Sub

    'Set default size of the control to make it look good
    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(270, 60)
        End Get
    End Property

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' CreateParams is read when the window handle is created, so the style bit takes
            ' effect only at that point.
            If TempClass.IsPreVistaOS Then
                Return MyBase.CreateParams
            Else
                Dim c As CreateParams = MyBase.CreateParams
                c.Style = c.Style Or BS_COMMANDLINK
                Return c
            End If
        End Get
    End Property


    Private _note As String = String.Empty
    <Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design", "System.Drawing.Design.UITypeEditor"), _
    Description("The optional supplemental explanation for the CommandLink control."), _
    Category("Appearance"), DefaultValue("")> _
    Public Property SupplementalExplanation() As String
        Get
            Return _note
        End Get
        Set(ByVal value As String)
            _note = value
            If TempClass.IsPreVistaOS Then
                Exit Property
            Else
                Dim c As New HandleRef(Me, Me.Handle)
                ' The string overload passes the note text as the message's lParam.
                SendMessage(c, BCM_SETNOTE, IntPtr.Zero, value)
            End If
        End Set
    End Property

    Private _uacShieldIcon As Boolean = False
    <Description("Indicates if the UAC shield icon will be displayed on the control."), _
    Category("Appearance"), DefaultValue(False)> _
    Public Property UACShield() As Boolean
        Get
            Return _uacShieldIcon
        End Get
        Set(ByVal value As Boolean)
            _uacShieldIcon = value
            If TempClass.IsPreVistaOS Then
                Exit Property
            Else
                Dim c As New HandleRef(Me, Me.Handle)
                ' The shield flag is sent as 1 for on and 0 for off in lParam.
                SendMessage(c, BCM_SETSHIELD, IntPtr.Zero, New IntPtr(CType(IIf(_uacShieldIcon = True, 1, 0), Integer)))
            End If
        End Set
    End Property

    Private _bmp As Bitmap = Nothing
    <DefaultValue(GetType(Nullable)), Description("The image that will be displayed on the control."), _
    Category("Appearance")> _
    Public Property Image() As Bitmap
        Get
            Return _bmp
        End Get
        Set(ByVal value As Bitmap)
            _bmp = value
            ' Assigning the property rather than the field also sends the shield-off message on
            ' newer systems.
            UACShield = False
            ' A Nothing image only clears the field; no message is sent to the native button.
            If value Is Nothing OrElse TempClass.IsPreVistaOS Then Exit Property
            Dim c As New HandleRef(Me, Me.Handle)
            ' wParam 1 marks lParam as an icon handle, created here from the bitmap by GetHicon.
            ' The message returns the icon it replaces, which is destroyed.
            DestroyIcon(SendMessage(c, BM_SETIMAGE, New IntPtr(1), _bmp.GetHicon.ToInt32))
        End Set
    End Property

End Class
End Namespace
