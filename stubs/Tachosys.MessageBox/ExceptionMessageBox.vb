' Stand-in for the maker's Tachosys.MessageBox library: shows an exception and its inner exceptions in a WinForms message box.

Namespace Tachosys.MessageBox

    Public Enum ExceptionMessageBoxSymbol
        [Error] = 0
        Information = 1
    End Enum

    Public Class ExceptionMessageBox

        Private ReadOnly _exception As Exception

        Public Sub New(exception As Exception)
            _exception = exception
        End Sub

        Public Property Symbol As ExceptionMessageBoxSymbol = ExceptionMessageBoxSymbol.Error

        ' The exception's message, then each inner exception's message, one per line.
        Public Function Show(owner As IWin32Window) As DialogResult
            Dim lines As New Global.System.Collections.Generic.List(Of String)
            Dim current = _exception
            Do While current IsNot Nothing
                lines.Add(current.Message)
                current = current.InnerException
            Loop
            Dim text = String.Join(Environment.NewLine, lines)
            Dim caption = Application.ProductName
            Dim icon = If(Symbol = ExceptionMessageBoxSymbol.Information, MessageBoxIcon.Information, MessageBoxIcon.Error)
            If owner Is Nothing Then
                Return Global.System.Windows.Forms.MessageBox.Show(text, caption, MessageBoxButtons.OK, icon)
            Else
                Return Global.System.Windows.Forms.MessageBox.Show(owner, text, caption, MessageBoxButtons.OK, icon)
            End If
        End Function

    End Class

End Namespace
