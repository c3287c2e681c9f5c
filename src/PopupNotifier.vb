' Shows a small notification window at the bottom-right of the primary screen with a title, two
' lines of status text, an optional progress bar and a close glyph, and fades it toward partial
' opacity while the mouse is away. All popups share one background worker that takes stacking jobs
' from a shared queue. The constructor queues MoveUp to push existing popups upward, and Close
' queues MoveDown and then waits until that job marks the form closable. Property changes made
' from the worker or timer threads go through ThreadSafePropertySetter so they run on the form's
' own thread.
Imports System.Runtime.InteropServices
Imports digiCentralArchiveSync.ObveRix.Collections
Imports System.ComponentModel
Imports System.Threading

Partial Public Class PopupNotifier
#Region "ArrangePopupWorker with a BlockingQueue Member"

    ''' <summary>
    ''' Pairs a stacking method with the popup it applies to, so the worker can run it later on its
    ''' own thread.
    ''' </summary>
    Private Class ArrangePopupInfo
        Public ArrangePopup As ArrangePopup
        Public PopupNotifier As PopupNotifier

        Public Sub New(ByVal method As ArrangePopup, ByVal popup As PopupNotifier)
            Me.ArrangePopup = method
            Me.PopupNotifier = popup
        End Sub

    End Class

    ''' <summary>
    ''' Open popups in the order they were created, oldest first, so the oldest sits highest on
    ''' screen. Only MoveUp and MoveDown touch it, and both run on the worker thread.
    ''' </summary>
    Private Shared ReadOnly openForms As New List(Of PopupNotifier)()

    Private Shared arrangePopups As New BlockingQueue(Of ArrangePopupInfo)()
    Private Shared WithEvents ArrangePopupWorker As BackgroundWorker
    ''' <summary>
    ''' Set only by MoveDown, once this form has been taken out of the stack. Close waits on it.
    ''' </summary>
    Private AllowClose As Boolean = False

    Private Delegate Sub ArrangePopup(ByVal popup As PopupNotifier)

    ''' <summary>
    ''' Runs for the life of the process, handling one queued stacking job per pass. A Nothing
    ''' result from Dequeue is skipped rather than invoked.
    ''' </summary>
    Private Shared Sub ArrangePopupWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles ArrangePopupWorker.DoWork
        Do
            If ArrangePopupWorker.CancellationPending Then
                e.Cancel = True
                Return
            Else
                Dim popupInfo As ArrangePopupInfo = DirectCast(arrangePopups.Dequeue(), ArrangePopupInfo)
                If popupInfo IsNot Nothing Then
                    popupInfo.ArrangePopup.Invoke(popupInfo.PopupNotifier)
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' The shared constructor starts the single worker before the first popup is built, so jobs
    ''' queued by any instance have a consumer.
    ''' </summary>
    Shared Sub New()
        ArrangePopupWorker = New BackgroundWorker()
        ArrangePopupWorker.RunWorkerAsync()
    End Sub
#End Region

#Region "Popup Methods"

    Private threadSafePropertySetter As ThreadSafePropertySetter

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        threadSafePropertySetter = New ThreadSafePropertySetter(Me)
        animator = New FormAnimator(Me, FormAnimator.AnimationMethod.Blend, 500)
        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)

        ' Places the form in the bottom-right corner with a 5 px margin. For example, a working
        ' area 1920 wide and a form 300 wide give X = 1615.
        Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width - Me.Width - 5, Screen.PrimaryScreen.WorkingArea.Height - Me.Height - 5)
        ' The new popup takes the bottom slot. The worker later shifts every popup already listed
        ' up by this form's height plus 5.
        arrangePopups.Enqueue(New ArrangePopupInfo(AddressOf MoveUp, Me))

    End Sub

    Private fadeTimer As System.Threading.Timer
    Private ReadOnly TitleFontFamily As FontFamily = SystemFonts.SmallCaptionFont.FontFamily
    Private ReadOnly MessageFontFamily As FontFamily = SystemFonts.MessageBoxFont.FontFamily
    Private ReadOnly FontSize As Single = 8.25F
    Private ReadOnly OpacityLevel As Single = 0.8F
    Private CloseBox As Rectangle
    Private MouseOver As Boolean = False
    Private MouseOverCloseBox As Boolean = False
    Private ProgressBarBox As Rectangle

    Public Overloads Sub Show(ByVal owner As IWin32Window)
        ' Remembers which window had focus so OnActivated can hand it back, since allowFocus stays
        ' False until OnShown runs.
        currentForegroundWindow = GetForegroundWindow()
        allowFocus = False
        Opacity = 1.0
        animator.Method = FormAnimator.AnimationMethod.Blend
        animator.Duration = 500
        If Visible Then
            ' An already visible popup is not shown again. Its pending messages are pumped
            ' instead.
            Application.DoEvents()
        Else
            MyBase.Show(owner)
            ' The fade timer is created only on the first Show; a Show after Hide reuses it. It
            ' waits 1000 ms, then ticks every 100 ms.
            If fadeTimer Is Nothing Then fadeTimer = New System.Threading.Timer(AddressOf Fade_Callback)
            fadeTimer.Change(1000, 100)
        End If
    End Sub

    Public Overloads Sub Show()
        Show(Nothing)
    End Sub

    Public Sub Reveal()
        If InvokeRequired Then
            ' Re-enters Reveal on the form's thread when it is called from another thread.
            Invoke(New MethodInvoker(AddressOf Reveal))
            Return
        End If

        currentForegroundWindow = GetForegroundWindow()
        allowFocus = False

        Opacity = 1.0
        animator.Method = FormAnimator.AnimationMethod.Slide
        animator.Direction = FormAnimator.AnimationDirection.Up
        animator.Duration = 500
        MyBase.Show()
        ' Restarts fading with the same 1000 ms delay and 100 ms tick that Show uses.
        fadeTimer.Change(1000, 100)
    End Sub

    Public Overloads Sub Hide()
        MouseOver = False
        ' Passing Infinite for both values stops the timer. Like Reveal, Hide needs Show to have run
        ' first.
        fadeTimer.Change(Timeout.Infinite, Timeout.Infinite)
        Opacity = 1.0
        animator.Method = FormAnimator.AnimationMethod.Slide
        animator.Direction = FormAnimator.AnimationDirection.Down
        animator.Duration = 500
        MyBase.Hide()
    End Sub

    Public Overloads Sub Close()
        If fadeTimer IsNot Nothing Then
            fadeTimer.Change(Timeout.Infinite, Timeout.Infinite)
        End If

        ' Sends MoveDown to the worker and then pumps messages until it sets AllowClose. MoveDown
        ' moves the other popups through Invoke onto this thread, so blocking here without
        ' DoEvents would stop those calls from running.
        Application.DoEvents()
        animator.Method = FormAnimator.AnimationMethod.Blend
        animator.Duration = 1000
        arrangePopups.Enqueue(New ArrangePopupInfo(AddressOf MoveDown, Me))
        While AllowClose = False
            Application.DoEvents()
            Thread.Sleep(1)
        End While

        MyBase.Close()
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        ' Activation that happens before OnShown pushes focus back to the window captured in Show
        ' or Reveal, so the popup does not take focus when it appears.
        If Not allowFocus Then
            SetForegroundWindow(currentForegroundWindow)
        End If
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        allowFocus = True
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics

        ' Create border
        Dim borderRectangle As New Rectangle(New Point(0, 0), Me.Size)
        ' DrawRectangle paints one pixel past the given width and height, so shrinking by one
        ' keeps the right and bottom border lines inside the form.
        borderRectangle.Height -= 1
        borderRectangle.Width -= 1

        ' Create gradient brush
        Using backColorBrush As New Drawing2D.LinearGradientBrush(borderRectangle, _
            Color.FromArgb(232, 232, 242), Color.FromArgb(180, 179, 205), _
            Drawing2D.LinearGradientMode.Vertical)

            ' Create rectangle path
            g.FillRectangle(backColorBrush, borderRectangle)
        End Using

        ' Create rectangle for title bar  
        Dim titleBarRectangle As New Rectangle(0, 0, Me.Width, 9)

        ' Create gradient brush for title bar       
        Using titleBrush As New Drawing2D.LinearGradientBrush(titleBarRectangle, _
            Color.FromArgb(168, 167, 191), Color.FromArgb(118, 117, 149), _
            Drawing2D.LinearGradientMode.Vertical)

            ' Draw title bar
            g.FillRectangle(titleBrush, titleBarRectangle)
        End Using

        ' Draw Border 
        Using borderPen As New Pen(Color.FromArgb(75, 75, 111))
            g.DrawRectangle(borderPen, borderRectangle)
        End Using

        ' Draw title text
        Using titleFont As New Font(TitleFontFamily, FontSize, GraphicsUnit.Point)
            ' Text rows sit at y = 12, 30 and 45. The progress bar at y = 62 in OnSizeChanged lies
            ' below them.
            g.DrawString(Title, titleFont, SystemBrushes.ControlText, 5, 12)
        End Using

        ' Draw message text
        Using messageFont As New Font(MessageFontFamily, FontSize, GraphicsUnit.Point)
            g.DrawString(CurrentAction, messageFont, SystemBrushes.ControlText, 5, 30)
            g.DrawString(CurrentStage, messageFont, SystemBrushes.ControlText, 5, 45)
        End Using

        ' Draw progress bar
        If ShowProgressBar Then
            PaintProgressBar(g)
        End If

        PaintCloseBox(g)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' Keeps the close box and progress bar tied to the current width. For a width of 300, the
        ' close box covers x 277 to 293 and the bar is 290 wide.
        CloseBox = New Rectangle(New Point(Me.Size.Width - 23, 11), New Size(17, 17))
        ProgressBarBox = New Rectangle(5, 62, Me.Size.Width - 10, 10)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        If CloseBox.Contains(e.Location) Then
            ' Passes focus to the desktop window before hiding. Me.Hide resolves to the overload
            ' that also stops the fade timer.
            SetForegroundWindow(GetDesktopWindow())
            Me.Hide()
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MouseOver = True
        ' Hovering makes the popup fully opaque and pauses fading. Leaving drops it straight to
        ' OpacityLevel.
        Opacity = 1.0
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MouseOver = False
        MouseOverCloseBox = False
        Opacity = OpacityLevel
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim inCloseBox As Boolean = CloseBox.Contains(e.Location)
        ' Repaints only when the pointer crosses the close box edge, not on every move.
        If inCloseBox <> MouseOverCloseBox Then
            MouseOverCloseBox = inCloseBox
            Invalidate()
        End If
    End Sub

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
            ' The three text setters can widen the form but never narrow it. They repaint the
            ' whole form.
            AdjustWidth(value, TitleFontFamily)
            Invalidate()
        End Set
    End Property
    Private _title As String


    Public Property CurrentAction() As String
        Get
            Return _currentAction
        End Get
        Set(ByVal value As String)
            _currentAction = value
            AdjustWidth(value, MessageFontFamily)
            Invalidate()
        End Set
    End Property
    Private _currentAction As String


    Public Property CurrentStage() As String
        Get
            Return _currentStage
        End Get
        Set(ByVal value As String)
            _currentStage = value
            AdjustWidth(value, MessageFontFamily)
            Invalidate()
        End Set
    End Property
    Private _currentStage As String

    Public Property Progress() As Integer
        Get
            Return _Progress
        End Get
        Set(ByVal value As Integer)
            _Progress = value
            ' Only the bar region is repainted, since progress affects nothing else.
            Invalidate(ProgressBarBox)
        End Set
    End Property
    Private _Progress As Integer

    Public Property ShowProgressBar() As Boolean
        Get
            Return _showProgressBar
        End Get
        Set(ByVal value As Boolean)
            _showProgressBar = value
            Invalidate(ProgressBarBox)
        End Set
    End Property
    Private _showProgressBar As Boolean = True

    ''' <summary>
    ''' Runs on a timer thread. While the mouse is away, each tick lowers opacity by 0.05 down to
    ''' the 0.8 floor, so 1.0 falls through 0.95, 0.9 and 0.85 to 0.8 in four ticks, about 1.3 s
    ''' after Show.
    ''' </summary>
    Private Sub Fade_Callback(ByVal state As Object)

        If Not IsDisposed Then
            Try

                If (Not MouseOver) AndAlso (Opacity > OpacityLevel) Then
                    ' Math.Max of a Single and a Double gives a Double, which matches the type of
                    ' Opacity, so the setter's type check accepts it.
                    threadSafePropertySetter.SetProperty(Me, "Opacity", Math.Max(OpacityLevel, Opacity - 0.05))
                End If

            Catch e As Exception
                ' Wasn't able to set property since form was closed
            End Try

        End If

    End Sub

    Private Sub PaintCloseBox(ByVal g As Graphics)
        ' Draw highlight
        If MouseOverCloseBox Then
            Using highlightBrush As New SolidBrush(Color.FromArgb(255, 238, 194))
                g.FillRectangle(highlightBrush, CloseBox)
            End Using
            g.DrawRectangle(SystemPens.ControlDarkDark, CloseBox)
        End If

        ' Draw "X"
        Dim LeftPoint As Point = CloseBox.Location
        Dim RightPoint As Point = CloseBox.Location
        Dim BottomPoint As Point = CloseBox.Location

        ' These offsets draw a filled downward triangle in the box. With the box at (277, 11), its
        ' corners are (282, 18), (289, 18) and (285, 22).
        LeftPoint.Offset(5, 7)
        RightPoint.Offset(12, 7)
        BottomPoint.Offset(8, 11)

        g.FillPolygon(SystemBrushes.ControlText, New Point() {LeftPoint, RightPoint, BottomPoint})
    End Sub

    Private Sub PaintProgressBar(ByVal g As Graphics)

        With ProgressBarBox
            g.FillRectangle(SystemBrushes.Window, .X, .Y, .Width, .Height)
            ' The fill width uses integer division. A 290 px bar at Progress 40 fills 290 * 40 \
            ' 100 = 116 px.
            g.FillRectangle(SystemBrushes.Highlight, .X, .Y, .Width * Progress \ 100, .Height)
            g.DrawRectangle(SystemPens.WindowFrame, ProgressBarBox)
        End With
    End Sub

#End Region

#Region "Private Methods"

    Private Sub AdjustWidth(ByVal text As String, ByVal family As FontFamily)
        Using font As New Font(family, FontSize, GraphicsUnit.Point)
            ' The 50 px allowance leaves room for the margins and the close box. Text measuring
            ' 250 gives a target width of 300.
            Dim width As Integer = TextRenderer.MeasureText(text, font).Width + 50

            If Me.Width < width Then
                threadSafePropertySetter.SetProperty(Me, "Width", width)
                ' Widening keeps the right edge 5 px from the working area, mirroring the
                ' placement in the constructor.
                threadSafePropertySetter.SetProperty(Me, "Left", Screen.PrimaryScreen.WorkingArea.Width - width - 5)
            End If
        End Using
    End Sub

    Private Sub MoveDown(ByVal form As PopupNotifier)
        Dim propertySetter As ThreadSafePropertySetter
        ' Older popups sit above this one, so only the entries before it move down, each by its
        ' height plus 5. With A, B and C open and B closing, only A moves.
        For Each openForm As PopupNotifier In openForms
            If openForm Is form Then Exit For
            propertySetter = New ThreadSafePropertySetter(openForm)
            propertySetter.SetProperty(openForm, "Top", openForm.Top + form.Height + 5)
        Next

        openForms.Remove(form)
        ' Releases the wait loop in Close. This runs only after the list no longer holds the form.
        form.AllowClose = True
    End Sub

    Private Sub MoveUp(ByVal form As PopupNotifier)
        Dim propertySetter As ThreadSafePropertySetter
        For Each openForm As PopupNotifier In openForms
            propertySetter = New ThreadSafePropertySetter(openForm)
            ' Every popup already open moves up to clear space for the new one. Each one gets its
            ' own setter so the move is marshalled to that popup's thread.
            propertySetter.SetProperty(openForm, "Top", openForm.Top - form.Height - 5)
        Next
        openForms.Add(form)
    End Sub

#End Region

#Region "Win32 Imports & AllowFocus"

    <DllImport("user32")> Private Shared Function GetDesktopWindow() As IntPtr
    End Function

    <DllImport("user32")> Private Shared Function GetForegroundWindow() As IntPtr
    End Function

    <DllImport("user32")> Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' False from Show or Reveal until OnShown, which tells OnActivated whether to return focus.
    ''' </summary>
    Private allowFocus As Boolean = False
    Private animator As FormAnimator
    Private currentForegroundWindow As IntPtr

#End Region

End Class
