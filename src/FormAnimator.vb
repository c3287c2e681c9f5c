''' <summary>
''' Plays a window animation through the user32 AnimateWindow call whenever the wrapped form loads,
''' changes visibility or is about to close. The constructors store the form and the chosen effect,
''' direction and duration. Each event handler ORs these values with the show or hide flag and
''' passes the result, with the form's handle and the duration in milliseconds, to AnimateWindow.
''' The enumeration values are themselves the native flag bits, so no translation is needed. MDI
''' child forms skip Blend on load and close, and skip the visibility animation entirely.
''' </summary>
Public NotInheritable Class FormAnimator


    '== Private Constants (API)
    Private Const AW_HIDE As Integer = &H10000
    Private Const AW_ACTIVATE As Integer = &H20000


    '== Private Constants (Class)
    Private Const DEFAULT_DURATION As Integer = 250


    '== Api
    Private Declare Function AnimateWindow Lib "user32" _
        (ByVal hWnd As IntPtr, ByVal dwTime As Integer, ByVal dwFlags As Integer) _
    As Boolean


    '== Private Variables
    Private WithEvents _form As Form
    Private _method As AnimationMethod
    Private _direction As AnimationDirection
    Private _duration As Integer


    '== Public Properties
    Public Property Method() As AnimationMethod
        Get
            Return _method
        End Get
        Set(ByVal value As AnimationMethod)
            _method = value
        End Set
    End Property

    Public Property Direction() As AnimationDirection
        Get
            Return _direction
        End Get
        Set(ByVal value As AnimationDirection)
            _direction = value
        End Set
    End Property

    Public Property Duration() As Integer
        Get
            Return _duration
        End Get
        Set(ByVal value As Integer)
            _duration = value
        End Set
    End Property

    Public ReadOnly Property Form() As Form
        Get
            Return _form
        End Get
    End Property


    '== Constructor
    Public Sub New(ByVal form As Form)
        _form = form

        ' Without a method or direction argument both stay zero, which means Roll with no
        ' direction bits; the duration defaults to a quarter second.
        _duration = DEFAULT_DURATION
    End Sub

    Public Sub New(ByVal form As Form, ByVal method As AnimationMethod, ByVal duration As Integer)
        Me.New(form)

        _method = method
        _duration = duration
    End Sub

    Public Sub New(ByVal form As Form, ByVal method As AnimationMethod, ByVal direction As AnimationDirection, ByVal duration As Integer)
        Me.New(form, method, duration)

        _direction = direction
    End Sub


    '== Form Events
    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles _form.Load
        If _form.MdiParent Is Nothing OrElse _method <> AnimationMethod.Blend Then
            ' Example: Slide with Left gives &H40000 Or &H2 Or &H20000 = &H60002, which shows the
            ' form while animating from right to left.
            AnimateWindow(_form.Handle, _duration, AW_ACTIVATE Or _method Or _direction)
        End If
    End Sub

    Private Sub Form_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _form.VisibleChanged
        If _form.MdiParent Is Nothing Then
            Dim flags As Integer

            flags = _method Or _direction

            ' The new Visible value decides the flag: showing adds the activate flag and hiding
            ' adds the hide flag.
            If _form.Visible Then
                flags = flags Or AW_ACTIVATE
            Else
                flags = flags Or AW_HIDE
            End If

            AnimateWindow(_form.Handle, _duration, flags)
        End If
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _form.Closing
        ' A close already cancelled by an earlier handler keeps its window, so the hide animation
        ' runs only when the close will go ahead.
        If Not e.Cancel AndAlso (_form.MdiParent Is Nothing OrElse _method <> AnimationMethod.Blend) Then
            AnimateWindow(_form.Handle, _duration, AW_HIDE Or _method Or _direction)
        End If
    End Sub


    '== Enumerations
    Public Enum AnimationMethod
        Roll = 0
        Centre = &H10
        Slide = &H40000
        Blend = &H80000
    End Enum

    ''' <summary>
    ''' Direction bits can be combined, for example Down Or Right for a diagonal movement.
    ''' </summary>
    <System.Flags()> _
    Public Enum AnimationDirection
        Right = &H1
        Left = &H2
        Down = &H4
        Up = &H8
    End Enum


End Class
