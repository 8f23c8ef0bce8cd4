' Builds context help for a simulated router command line held in the txtconsole text box, with
' one routine for the '?' key and one for Backspace. The '?' routine reads the last console line,
' removes cli_prompt, expands the first word with Cmd_Fill_Level1 and, in configuration mode,
' prefixes the hierarchy taken from cmd_banner. It then hands the line to help_CmdComplete,
' Help_CmdMiddle or Help_CmdLinePrompt. If cmd_status is still empty after that, a fixed table
' supplies the help. Finally it rewrites the console, clears cmd_status and queues a Backspace.
' The Backspace routine makes the console read-only once the current line holds no more than the
' prompt.
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handles '?' (character code 63). typcharpost and finallen are taken before trimming, so they
    ''' are equal when the raw line ends in a space or is empty, which means the user wants the next
    ''' word. When they differ, the cursor sits in a partial word that should be completed.
    ''' </summary>
    Private Sub procfor_keyascii63()
        Dim root_command_typed As String
        Dim num_lines() As String
        Dim current_line As String
        Dim full_cmd_entered As String
        Dim only_cmd_typed As String
        Dim ToIP As String
        Dim Ips() As String
        Dim FromIP As String
        Dim fromips() As String
        Dim finallen As Integer
        Dim AMB_IP_CMDLN As Boolean = False
        Dim CMPLTE_IP_CMDLN As Boolean = False
        Dim str_for_cmd_bnr_sp As String = ""
        Dim typcharpost As Integer

        ''display '?' if this IOS cmd is not acceptable
        If del_response = True Then
            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "no       Don't delete everything under this level" & _
                vbCrLf & "yes      Delete everything under this level" & vbCrLf & "Delete everything under this level? [yes, no] (no)"
            ' Selecting all text and replacing it through SelectedText rewrites the whole console
            ' and leaves the caret after the inserted text.
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
            Else
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
            End If
        Else
            Dim commandstr As String

            '' get last line - should have prompt & command typed
            num_lines = Split(txtconsole.Text, vbCrLf)
            commandstr = num_lines(UBound(num_lines))
            ' The prompt length is cut from the left whenever the prompt appears anywhere in the
            ' line, so this assumes the line begins with cli_prompt. A line without it is treated
            ' as empty and falls through to Help_CmdLinePrompt.
            If Not InStr(commandstr, cli_prompt) = 0 Then
                current_line = Microsoft.VisualBasic.Right(commandstr, Len(commandstr) - Len(cli_prompt))
            Else
                current_line = ""
            End If
            ' Example: for "set inter " with a trailing space, InStrRev gives 10 and Len gives 10,
            ' so the next-word branch runs. For "set inter" they are 4 and 9, so the mid-word
            ' branch runs.
            typcharpost = InStrRev(current_line, " ")
            finallen = Len(current_line)
            current_line = Trim_spaces(current_line)
            current_line = LTrim(current_line)
            ' full_cmd_entered keeps the trimmed text with its first word unexpanded, because that
            ' is what gets re-echoed after the help. current_line is rewritten below into the full
            ' path that the helpers search.
            full_cmd_entered = current_line
            cmd_typed_split = Split(current_line, " ")
            only_cmd_typed = ""
            If UBound(cmd_typed_split) >= 0 Then
                only_cmd_typed = cmd_typed_split(0)
            End If

            ' The first word is replaced by its full form when Cmd_Fill_Level1 resolves it, and
            ' also when it is the only word. In that case a lone unknown or ambiguous word is
            ' replaced by Cmd_Fill_Level1's message text. An unresolved first word followed by
            ' more words goes to the final Else.
            If (Not (Cmd_Fill_Level1(only_cmd_typed) = "Command Not Found") And Not (Cmd_Fill_Level1(only_cmd_typed) _
               = "Ambigiuos Command")) Or UBound(cmd_typed_split) = 0 Then
                cmd_typed_split(0) = Cmd_Fill_Level1(only_cmd_typed)
                ' Below the top configuration level ("[edit]"), the words typed in configuration
                ' mode are prefixed with the hierarchy shown in cmd_banner.
                If UBound(cmd_typed_split) >= 0 And Not (cmd_banner = "[edit]") And Not (current_line = "") Then

                    If prompt = "#" Then
                        ' Strips the first and last characters of cmd_banner (the brackets) and
                        ' then drops its first word. Example: banner "[edit interfaces ge-0/0/1]"
                        ' gives "edit interfaces ge-0/0/1" and then str_for_cmd_bnr_sp "interfaces
                        ' ge-0/0/1".
                        root_command_typed = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
                        root_command_typed = Microsoft.VisualBasic.Right(root_command_typed, Len(root_command_typed) - 1)
                        fromips = Split(root_command_typed)
                        If UBound(fromips) > 0 Then
                            str_for_cmd_bnr_sp = fromips(1)
                            For ind = 2 To UBound(fromips)
                                str_for_cmd_bnr_sp = str_for_cmd_bnr_sp + " " & fromips(ind)
                            Next
                        End If

                        If UBound(cmd_typed_split) >= 0 Then
                            If Not str_for_cmd_bnr_sp = "" Then
                                current_line = str_for_cmd_bnr_sp
                                For ind = 1 To UBound(cmd_typed_split)
                                    current_line = current_line & " " & cmd_typed_split(ind)
                                Next
                            Else
                                ' With no hierarchy beyond the banner's first word, only the typed
                                ' words after the first are kept here, before the first word is
                                ' put back.
                                current_line = cmd_typed_split(1)
                                For ind = 2 To UBound(cmd_typed_split)
                                    current_line = current_line & " " & cmd_typed_split(ind)
                                Next
                            End If


                        End If
                        ' The expanded first word goes back in front. With banner "[edit
                        ' interfaces ge-0/0/1]", the input "set unit" becomes "set interfaces
                        ' ge-0/0/1 unit".
                        current_line = cmd_typed_split(0) & " " & current_line
                        root_command_typed = cmd_typed_split(UBound(cmd_typed_split))
                    End If
                End If
                ' The space appended to current_line lets a trailing "to" match " to ". The words
                ' before " to " lose their last two, and the rest is placed ahead of the text
                ' after " to ". Example: "rename a b c to d" gives Ips rename,a,b,c and
                ' current_line "rename a d".
                If cmd_typed_split(0) = "rename" And Not InStr(current_line & " ", " to ") = 0 Then
                    Ips = Split(current_line & " ", " to ")
                    ToIP = Ips(0)
                    FromIP = Ips(1)
                    ToIP = Trim(ToIP)
                    Ips = Split(ToIP, " ")
                    FromIP = Trim(FromIP)
                    fromips = Split(FromIP, " ")
                    If Not FromIP = "" Then

                        For indx = UBound(Ips) - 2 To 0 Step -1

                            FromIP = Ips(indx) & " " & FromIP
                        Next
                        current_line = FromIP
                    Else
                        ' Nothing follows "to", so current_line keeps the words before it minus
                        ' the last two ("rename a b c to" gives "rename a"). AMB_IP_CMDLN records
                        ' this case so that, if the cursor is also mid-word, the help is replaced
                        ' by "to".
                        AMB_IP_CMDLN = True
                        FromIP = Ips(0)
                        For inds = 1 To UBound(Ips) - 2
                            FromIP = FromIP & " " & Ips(inds)
                        Next
                        current_line = FromIP
                    End If

                End If
                ' An empty line, holding only the prompt or spaces, is answered by
                ' Help_CmdLinePrompt.
                If current_line = "" Then
                    Call Help_CmdLinePrompt()
                Else
                    If typcharpost = finallen Then
                        ' In configuration mode, only edit, set, top, rename and annotate are
                        ' passed to help_CmdComplete. Other configuration commands get no call
                        ' here and rely on the fixed table below.
                        If ((cmd_typed_split(0) = "edit") Or (cmd_typed_split(0) = "set") Or cmd_typed_split(0) = "top" _
                            Or cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Or Not (prompt = "#")) Then
                            Call help_CmdComplete(current_line, full_cmd_entered)
                        ElseIf cmd_typed_split(0) = "run" And UBound(cmd_typed_split) = 0 Then
                            mode = "om"
                            Call Help_CmdLinePrompt()
                            mode = "cm"
                        ElseIf cmd_typed_split(0) = "run" Then
                            mode = "om"
                            ' Removes the first "run", ignoring case, so the rest is completed as an
                            ' operational command.
                            current_line = Replace(current_line, "run", "", 1, 1, CompareMethod.Text)
                            current_line = LTrim(current_line)
                            Call help_CmdComplete(current_line, full_cmd_entered)
                            mode = "cm"
                        End If
                        ' full_cmd_entered was trimmed, so the trailing space is put back to
                        ' re-echo the line exactly as the user left it.
                        current_line = full_cmd_entered
                        full_cmd_entered = full_cmd_entered & " "
                    Else
                        ' The mid-word branch is also taken for a single word in any mode, so
                        ' Help_CmdMiddle completes the first word itself.
                        CMPLTE_IP_CMDLN = True
                        If cmd_typed_split(0) = "edit" Or cmd_typed_split(0) = "set" Or cmd_typed_split(0) = "top" _
                            Or cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Or Not (prompt = "#") Or UBound(cmd_typed_split) = 0 Then
                            Call Help_CmdMiddle(current_line, full_cmd_entered)
                        ElseIf cmd_typed_split(0) = "run" And UBound(cmd_typed_split) = 0 Then
                            mode = "om"
                            Call Help_CmdLinePrompt()
                            mode = "cm"
                        ElseIf cmd_typed_split(0) = "run" Then
                            mode = "om"
                            current_line = Replace(current_line, "run", "", 1, 1, CompareMethod.Text)
                            current_line = LTrim(current_line)
                            Call help_CmdComplete(current_line, full_cmd_entered)
                            mode = "cm"

                        End If

                    End If
                End If
                ' When nothing filled cmd_status, a fixed table answers with "Commands Not
                ' Available" by default, or with a known next token. InStr(literal, word) = 1
                ' tests that the word is a prefix of the literal, so "sa" matches "save".
                If cmd_status = "" Then
                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "Commands Not Available"
                    If ((cmd_typed_split(0) = "exit") Or (cmd_typed_split(0) = "quit")) And UBound(cmd_typed_split) = 0 Then
                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "configuration-mode"
                    ElseIf cmd_typed_split(0) = "load" And UBound(cmd_typed_split) = 0 Then
                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "override"
                    Else
                        If UBound(cmd_typed_split) >= 0 Then
                            If (cmd_typed_split(0) = "commit" Or cmd_typed_split(0) = "delete" Or cmd_typed_split(0) = "rollback" _
                                Or cmd_typed_split(0) = "show" Or cmd_typed_split(0) = "up" Or cmd_typed_split(0) = "exit" _
                                Or cmd_typed_split(0) = "quit") Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                            ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 0 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                            Else
                                If UBound(cmd_typed_split) > 0 Then
                                    ' And binds tighter than Or. This is true for any prefix of
                                    ' "configuration-mode" as the second word, or for a prefix of
                                    ' "override" when exactly three words were typed.
                                    If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 2 Then
                                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                                    ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 1 Then
                                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                                    ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 1 Then
                                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                '' invalid cmd typed and succeeding chars not allowed 
                If current_line = "" Then
                    Call Help_CmdLinePrompt()
                Else
                    ' An unresolved first word followed by more words reaches here. It uses the
                    ' same table minus the load case, and restores the trailing space only when
                    ' one was typed.
                    If cmd_status = "" Then
                        If typcharpost = finallen Then
                            full_cmd_entered = full_cmd_entered + " "
                        End If
                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "Commands Not Available"
                        If ((cmd_typed_split(0) = "exit") Or (cmd_typed_split(0) = "quit")) And UBound(cmd_typed_split) = 0 Then
                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "configuration-mode"
                        Else
                            If UBound(cmd_typed_split) >= 0 Then
                                If (cmd_typed_split(0) = "commit" Or cmd_typed_split(0) = "delete" Or cmd_typed_split(0) = "rollback" _
                                    Or cmd_typed_split(0) = "show" Or cmd_typed_split(0) = "up" Or cmd_typed_split(0) = "exit" _
                                    Or cmd_typed_split(0) = "quit") Then
                                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                                ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 0 Then
                                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                                Else
                                    If UBound(cmd_typed_split) > 0 Then
                                        If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 2 Then
                                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                                        ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 1 Then
                                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                                        ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 1 Then
                                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The rename "to" suggestion overrides whatever help was built, but only when the line
            ' ended in "to" and the cursor was mid-word.
            If AMB_IP_CMDLN = True And CMPLTE_IP_CMDLN = True Then
                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "to"
                AMB_IP_CMDLN = False
                CMPLTE_IP_CMDLN = False
            End If
            ' Rewrites the console as the old text, the help lines, the banner when one is set,
            ' the prompt and the command as typed, so the user can keep typing on the new last
            ' line.
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cli_prompt & full_cmd_entered
            Else
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt & full_cmd_entered
            End If
        End If

        ' Cleared so the next '?' starts with an empty cmd_status, which the fallback tests depend
        ' on.
        cmd_status = ""

        ' not_bkspace is set before the Backspace is queued. SendKeys delivers that key to the
        ' focused control later, so the flag is already True when the key arrives.
        not_bkspace = True
        SendKeys.Send("{BACKSPACE}")

    End Sub

    ''' <summary>
    ''' Handles Backspace (character code 8). Takes the last console line, or the one before it when
    ''' the text ends in a line break.
    ''' </summary>
    Private Sub procfor_keyascii8()
        Dim num_lines() As String
        Dim currentline As String
        num_lines = Split(txtconsole.Text, vbCrLf)
        If Not (num_lines(UBound(num_lines)) = "") Then
            currentline = num_lines(UBound(num_lines))
        Else
            currentline = num_lines(UBound(num_lines) - 1)
        End If
        ' When the line is no longer than cli_prompt, only the prompt remains, so the console is
        ' made read-only to stop further Backspaces from deleting it. The length test assumes the
        ' line starts with the prompt.
        If Not Len(currentline) > Len(cli_prompt) Then
            txtconsole.ReadOnly = True
        End If

    End Sub
End Class
