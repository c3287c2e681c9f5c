''' <summary>
''' Shows the application-wide wait cursor for as long as an instance lives: the constructor
''' switches it on and Dispose switches it off once, so it fits a Using block around slow work.
''' Changing Enabled also sends WM_SETCURSOR to the active form, so the cursor updates at once
''' rather than on the next mouse move.
''' </summary>
Public Class Hourglass

    Implements IDisposable
    Private disposedValue As Boolean = False

    Private Const WM_SETCURSOR As Integer = &H20

    Private Declare Function SendMessage Lib "user32" _
        (ByVal hWnd As Integer, ByVal msg As UInteger, ByVal wp As Integer, ByVal lp As Integer) _
    As Integer

    Public Sub New()
        Enabled = True
    End Sub


    Public Property Enabled() As Boolean
        Get
            Return System.Windows.Forms.Application.UseWaitCursor
        End Get
        Set(ByVal value As Boolean)
            If value <> System.Windows.Forms.Application.UseWaitCursor Then
                System.Windows.Forms.Application.UseWaitCursor = value
                Dim activeForm As Form = Form.ActiveForm
                If Not activeForm Is Nothing Then
                    ' The message is sent only from the active form's own thread; from any other
                    ' thread only the application flag changes.
                    If activeForm.InvokeRequired = False Then
                        If activeForm.Handle <> CType(1, IntPtr) Then
                            SendMessage(CType(activeForm.Handle, Integer), WM_SETCURSOR, CType(activeForm.Handle, Integer), 1)
                        End If
                    End If
                End If
            End If
        End Set
    End Property


    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Enabled = False
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
