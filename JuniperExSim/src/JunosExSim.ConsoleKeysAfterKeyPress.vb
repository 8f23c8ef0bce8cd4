Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The Windows edit control acts on Tab, Backspace and Enter after the KeyPress event, and
    ''' txtconsole_KeyPress relies on that: it stops Backspace at the prompt by making the box
    ''' read-only, and removes a typed Tab or line break again with a queued {BACKSPACE}. The Mono
    ''' text box acts on Tab and Backspace before KeyPress (or not at all once the key is handled),
    ''' and types Enter as a bare line feed. So here these keys are applied after KeyPress as the
    ''' edit control applies them, unless the text box has already done so. Mono raises KeyPress for
    ''' Tab only when it could open the X input method, which fails now and then, so the Tab's
    ''' KeyPress is raised here instead, always before the Tab is typed.
    ''' </summary>
    Private Sub txtconsole_KeyDownAfterKeyPress(sender As Object, e As KeyEventArgs) Handles txtconsole.KeyDown
        Dim textlength As Integer = txtconsole.TextLength
        If e.KeyCode = Keys.Tab Then
            e.SuppressKeyPress = True
            txtconsole.BeginInvoke(New MethodInvoker(Sub()
                                                         txtconsole_KeyPress(txtconsole, New KeyPressEventArgs(ControlChars.Tab))
                                                         If Not txtconsole.Text.EndsWith(vbTab) Then txtconsole.SelectedText = vbTab
                                                     End Sub))
        ElseIf e.KeyCode = Keys.Back Then
            e.Handled = True
            txtconsole.BeginInvoke(New MethodInvoker(Sub()
                                                         If txtconsole.TextLength <> textlength Or txtconsole.ReadOnly Then Exit Sub
                                                         If txtconsole.SelectionLength = 0 And txtconsole.SelectionStart > 0 Then
                                                             Dim charcount As Integer = If(txtconsole.Text.Substring(0, txtconsole.SelectionStart).EndsWith(vbCrLf), 2, 1)
                                                             txtconsole.Select(txtconsole.SelectionStart - charcount, charcount)
                                                         End If
                                                         txtconsole.SelectedText = ""
                                                     End Sub))
        ElseIf e.KeyCode = Keys.Enter Then
            txtconsole.BeginInvoke(New MethodInvoker(Sub()
                                                         Dim caret As Integer = txtconsole.SelectionStart
                                                         If caret > 0 AndAlso txtconsole.Text(caret - 1) = vbLf AndAlso (caret = 1 OrElse txtconsole.Text(caret - 2) <> vbCr) Then
                                                             txtconsole.Select(caret - 1, 1)
                                                             txtconsole.SelectedText = vbCrLf
                                                         End If
                                                     End Sub))
        End If
    End Sub

    ''' <summary>
    ''' After the caret was moved with the keyboard, the Mono text box extends the selection from the
    ''' caret when SelectionStart is set, where the edit control starts a new one; txtconsole_KeyDown
    ''' selects the console text that way to recall a command on Up and Down. A selection of no
    ''' characters at the caret, made once the key has moved it, starts it anew.
    ''' </summary>
    Private Sub txtconsole_KeyUp(sender As Object, e As KeyEventArgs) Handles txtconsole.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.End Then txtconsole.Select(txtconsole.SelectionStart, 0)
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
