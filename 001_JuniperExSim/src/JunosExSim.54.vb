Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' txtconsole_KeyPress completes the word on Tab and then removes the Tab character with a
    ''' queued {BACKSPACE}, as the Windows edit control types it after the key press. The Mono text
    ''' box types it before the key press, or not at all once the key is handled, so here the Tab is
    ''' typed after the key press unless the text box has already done so.
    ''' </summary>
    Private Sub txtconsole_TabKeyDown(sender As Object, e As KeyEventArgs) Handles txtconsole.KeyDown
        If e.KeyCode = Keys.Tab Then
            e.Handled = True
            txtconsole.BeginInvoke(New MethodInvoker(Sub()
                                                         If Not txtconsole.Text.EndsWith(vbTab) Then txtconsole.SelectedText = vbTab
                                                     End Sub))
        End If
    End Sub

    ''' <summary>
    ''' The console text is rebuilt by replacing the whole selection after every command. The Mono
    ''' text box miscounts its length across such replacements and, once its count passes MaxLength
    ''' (32767 by default), refuses every typed character although the console holds only a few
    ''' thousand (seen after about a dozen answers). Lifting the limit keeps the console typeable.
    ''' </summary>
    Private Sub txtconsole_MaxLengthHandleCreated(sender As Object, e As EventArgs) Handles txtconsole.HandleCreated
        txtconsole.MaxLength = Integer.MaxValue
    End Sub
End Class
