' Builds question-mark help for the first, fifth and eighth words of a typed command by querying
' the level tables commands1 to commands8 through the shared OLE DB connection con. Each method
' runs a query twice: once to count the rows whose command starts with the typed word, then again
' to act on the count. Zero matches hand off to an angle-bracket check or simply end, several
' matches may list candidates into cmd_help, and exactly one match records the word in commands
' and its index in cmdindex, then descends to the next-level method or appends help text. Level n
' reads cmdindex(1) to cmdindex(n-1), so the lower levels must have filled those entries before it
' runs.
Imports System.Data.OleDb
Imports System.Drawing.Text

Partial Public Class JunosExSim
    Inherits UserControl

    Private Sub check_help_commandineighthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim helpcmd_count As Integer
        Dim sql2 As String
        Dim r As OleDbDataReader
        ' Appending "%" turns the typed word into a LIKE prefix pattern, so "int" becomes "int%"
        ' and matches every eighth-level command starting with "int".
        Dim helpcmd_typedwithoutspace As String = cmd_typed_split(8) + "%"
        ' The lookup is skipped only when leaf_stmt is True and the first word is "edit"; every
        ' other combination goes ahead.
        If Not leaf_stmt = True Or Not cmd_typed_split(0) = "edit" Then
            ' The nested IN subqueries keep only commands8 rows whose ref chain runs through the
            ' rows already chosen at levels 7 down to 1 (cmdindex(7) to cmdindex(1)). The typed
            ' word is bound as the ? parameter, while the cmdindex values are spliced into the SQL
            ' text.
            sql2 = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
            Dim com1 As New OleDbCommand(sql2, con)
            com1.Parameters.AddWithValue("@command", helpcmd_typedwithoutspace)
            r = com1.ExecuteReader
            ' This first pass only counts rows; the reader is closed and the same query is run
            ' again once the count decides which branch applies.
            While r.Read = True
                helpcmd_count = helpcmd_count + 1
            End While
            r.Close()
            If helpcmd_count = 0 Then
                ' With no prefix match, the angle-bracket check runs instead, and this method
                ' appends nothing.
                anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
            ElseIf helpcmd_count >= 2 Then
                ' Candidates are listed only when the eighth word is the last one typed (nine
                ' words, indices 0 to 8); longer input with an ambiguous word produces no output.
                If UBound(cmd_typed_split) = 8 Then
                    com1 = New OleDbCommand(sql2, con)
                    com1.Parameters.AddWithValue("@command", helpcmd_typedwithoutspace)
                    r = com1.ExecuteReader
                    While r.Read = True
                        ' Each row is filtered by the same leaf/"edit" rule as the whole lookup,
                        ' but using that row's own leaf_stmt.
                        If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                            ' A row whose command is "end_cmd" is shown as "carriage return"
                            ' rather than by its stored name.
                            If r("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & r("command")
                            End If
                            ' The description is padded to column 40 based on the command's
                            ' length; for example, "mtu" (3 characters) gets 37 spaces before its
                            ' command_desc.
                            cmd_help = cmd_help & Space(40 - Len(r("command"))) & r("command_desc")
                        End If
                    End While
                    r.Close()
                ElseIf UBound(cmd_typed_split) > 8 Then
                End If
            ElseIf helpcmd_count = 1 Then
                com1 = New OleDbCommand(sql2, con)
                com1.Parameters.AddWithValue("@command", helpcmd_typedwithoutspace)
                r = com1.ExecuteReader()
                ' The count already showed that exactly one row exists, so a single Read positions
                ' the reader on it.
                r.Read()
                ' commands(7) keeps the full stored word, and cmdindex(8) becomes the parent index
                ' that the ninth-level query will filter on.
                commands(7) = r("command")
                cmdindex(8) = r("cmd_index")
                ' The method descends only when the row has a next level and more words follow;
                ' the row's own leaf_stmt is passed down in place of the incoming one.
                If r("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    cmdindex(8) = r("cmd_index")
                    leaf_stmt = r("leaf_stmt")
                    check_help_commandinninethlevel_withoutspace(leaf_stmt)
                ElseIf r("nextlevel") = False And UBound(cmd_typed_split) > 8 Then
                ElseIf UBound(cmd_typed_split) = 8 Then
                    ' Here the single match is the last word, so its help line is appended with
                    ' the same end_cmd and padding rules used in the list above.
                    If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                        If r("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & r("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(r("command"))) & r("command_desc")
                    End If
                End If
                r.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the full typed text so it can pass it on to the sixth-level and next-level helpers,
    ''' unlike the variant that takes only leaf_stmt.
    ''' </summary>
    Private Sub check_help_commandinfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim newhelpcmd As String = cmd_typed_split(5) + "%"
        Dim sql2 As String
        Dim com1 As OleDbCommand
        Dim r As OleDbDataReader
        Dim helpcmd_count As Integer
        Dim nextcmd_same_hierarchy As Boolean
        Dim help_cmd_sameheirarchy As String = ""


        ' The query matches fifth-level commands by prefix under the parent chain cmdindex(4) to
        ' cmdindex(1), using the same nested structure as the eighth-level query.
        sql2 = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
        If Not leaf_stmt = True Or Not cmd_typed_split(0) = "edit" Then
            com1 = New OleDbCommand(sql2, con)
            com1.Parameters.AddWithValue("@command", newhelpcmd)
            r = com1.ExecuteReader
            helpcmd_count = 0
            While r.Read = True
                helpcmd_count = helpcmd_count + 1
            End While
            r.Close()
            ' Zero matches go to the angle-bracket check; two or more matches leave cmd_help
            ' unchanged in this method.
            If helpcmd_count = 0 Then
                anglebrac_checkfor_helpcmdinfifthlevel(cmd_typed)
            ElseIf helpcmd_count >= 2 Then
            ElseIf helpcmd_count = 1 Then
                com1 = New OleDbCommand(sql2, con)
                com1.Parameters.AddWithValue("@command", newhelpcmd)
                r = com1.ExecuteReader()
                r.Read()
                ' The word is stored in commands(4) and its row index in cmdindex(5), so the
                ' sixth-level lookup can use it as the parent.
                commands(4) = r("command")
                cmdindex(5) = r("cmd_index")
                If r("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = r("cmd_index")
                    leaf_stmt = r("leaf_stmt")
                    ' cmd_status is set to "Command Not Found" before descending, so it keeps that
                    ' value unless the sixth-level call changes it.
                    cmd_status = "Command Not Found"
                    check_help_commandinsixthlevel(cmd_typed, leaf_stmt)
                ElseIf r("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    ' A single match with no next level, as the last word, appends only a
                    ' "carriage return" line with no description.
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & help_cmd_sameheirarchy
                ElseIf r("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    leaf_stmt = r("leaf_stmt")
                    nextcmd_same_hierarchy = r("nextcmd_same_hierarchy")
                    ' When the match has a next level and is the last word, cmd_help is replaced,
                    ' not appended to, by the text returned for the level below.
                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)
                ElseIf r("nextlevel") = False And UBound(cmd_typed_split) > 5 Then
                End If
                r.Close()
            End If
        End If
    End Sub

    Private Sub check_help_commandinfifthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim helpcmd_count As Integer
        Dim sql2 As String
        Dim r As OleDbDataReader
        Dim helpcmd_typedwithoutspace As String = cmd_typed_split(5) + "%"
        ' The same leaf/"edit" rule applies as in the eighth-level variant: the lookup is skipped
        ' only for a leaf statement under "edit".
        If Not leaf_stmt = True Or Not cmd_typed_split(0) = "edit" Then
            sql2 = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
            Dim com1 As New OleDbCommand(sql2, con)
            com1.Parameters.AddWithValue("@command", helpcmd_typedwithoutspace)
            r = com1.ExecuteReader
            While r.Read = True
                helpcmd_count = helpcmd_count + 1
            End While
            r.Close()
            If helpcmd_count = 0 Then
                anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
            ElseIf helpcmd_count >= 2 Then
                ' The list is built only when the fifth word is the last one typed (six words,
                ' indices 0 to 5).
                If UBound(cmd_typed_split) = 5 Then
                    com1 = New OleDbCommand(sql2, con)
                    com1.Parameters.AddWithValue("@command", helpcmd_typedwithoutspace)
                    r = com1.ExecuteReader
                    While r.Read = True
                        If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                            If r("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & r("command")
                            End If

                            ' Padding works as before: a 10-character command gets 30 spaces, so
                            ' descriptions line up at column 40.
                            cmd_help = cmd_help & Space(40 - Len(r("command"))) & r("command_desc")
                        End If
                    End While
                    r.Close()
                ElseIf UBound(cmd_typed_split) > 5 Then
                End If
            ElseIf helpcmd_count = 1 Then
                com1 = New OleDbCommand(sql2, con)
                com1.Parameters.AddWithValue("@command", helpcmd_typedwithoutspace)
                r = com1.ExecuteReader
                r.Read()
                ' The word and its index are recorded before the branch, so commands(4) and
                ' cmdindex(5) are set even when nothing is appended.
                commands(4) = r("command")
                cmdindex(5) = r("cmd_index")
                If r("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = r("cmd_index")
                    leaf_stmt = r("leaf_stmt")
                    ' When more words follow and a next level exists, help for the sixth word is
                    ' built under the index just stored.
                    check_help_commandinsixthlevel_withoutspace(leaf_stmt)
                ElseIf r("nextlevel") = False And UBound(cmd_typed_split) > 5 Then
                ElseIf UBound(cmd_typed_split) = 5 Then
                    If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                        If r("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & r("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(r("command"))) & r("command_desc")
                    End If
                End If
                r.Close()
            End If
        End If
    End Sub

    Private Sub check_help_commandinfirstlevel(ByVal cmdtyped As String, ByVal cmd_typed As String)
        Dim helpcmd_count As Integer
        Dim com1 As OleDbCommand
        Dim r As OleDbDataReader
        Dim nextcmd_same_hierarchy As Boolean
        Dim help_cmd_sameheirarchy As String = ""

        cmdtyped = cmdtyped & "%"
        ' Unlike the deeper levels, the first-level query has no parent chain; it filters by the
        ' current mode and by ref equal to dev_used_ind.
        Dim sql2 As String = "SELECT * From commands1 WHERE command like ? and commandmode = '" & mode & "' and ref=" & dev_used_ind


        com1 = New OleDbCommand(sql2, con)
        com1.Parameters.AddWithValue("@command", cmdtyped)
        r = com1.ExecuteReader
        While r.Read = True
            helpcmd_count = helpcmd_count + 1
        End While
        r.Close()
        ' At the first level, zero matches and ambiguous matches both end without any output and
        ' without a fallback check.
        If helpcmd_count = 0 Then
            Exit Sub
        ElseIf helpcmd_count >= 2 Then
            Exit Sub
        ElseIf helpcmd_count = 1 Then
            com1 = New OleDbCommand(sql2, con)
            com1.Parameters.AddWithValue("@command", cmdtyped)
            r = com1.ExecuteReader()
            r.Read()
            ' commands(0) and cmdindex(1) start the chain that every deeper query filters on.
            commands(0) = r("Command")
            cmdindex(1) = r("cmd_index")

            If r("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = r("cmd_index")
                ' The method descends only when the matched row is not a leaf statement or the
                ' command is not "edit".
                If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                    check_help_commandinseclevel(cmd_typed)
                End If
            ElseIf r("nextlevel") = False And UBound(cmd_typed_split) = 1 Then
                ' All four conditions must hold: an "edit" command, a non-leaf row, a space
                ' somewhere in cmd_typed and no next command in the same hierarchy.
                If r("leaf_stmt") = False And cmd_typed_split(0) = "edit" And Not InStr(cmd_typed, " ") = 0 And r("nextcmd_same_hierarchy") = False Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & help_cmd_sameheirarchy
                End If
                ' In mode "om" the carriage return line is added regardless of the conditions
                ' above, so an input that satisfied both checks would get two such lines.
                If mode = "om" Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & help_cmd_sameheirarchy
                End If
            ElseIf r("nextlevel") = True And UBound(cmd_typed_split) = 1 Then
                Dim leaf_stmt As Boolean
                leaf_stmt = r("leaf_stmt")
                nextcmd_same_hierarchy = r("nextcmd_same_hierarchy")
                ' The returned text replaces cmd_help entirely rather than being appended to it.
                cmd_help = fetch_nextlevelcommand1(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)
            ElseIf r("nextlevel") = False And UBound(cmd_typed_split) > 1 Then
            End If
            r.Close()
        End If

    End Sub
    Private Sub check_help_commandinfirstlevel_withoutspace(ByVal cmdtyped As String)
        Dim helpcmd_count As Integer
        cmdtyped = cmdtyped & "%"
        Dim sql2 As String = "SELECT * From commands1 WHERE command like ? and commandmode = '" & mode & "' and ref=" & dev_used_ind
        Dim com1 As New OleDbCommand(sql2, con)
        com1.Parameters.AddWithValue("@command", cmdtyped)
        Dim r As OleDbDataReader
        r = com1.ExecuteReader
        While r.Read = True
            helpcmd_count = helpcmd_count + 1
        End While
        r.Close()
        ' No matches means no help at all; unlike levels five and eight, there is no angle-bracket
        ' fallback here.
        If helpcmd_count = 0 Then
            Exit Sub
        ElseIf helpcmd_count >= 2 Then
            ' Candidates are listed only when cmd_typed_split has exactly two elements.
            If UBound(cmd_typed_split) = 1 Then

                com1 = New OleDbCommand(sql2, con)
                com1.Parameters.AddWithValue("@command", cmdtyped)
                r = com1.ExecuteReader
                While r.Read = True
                    ' The per-row filter hides leaf statements from the list only when the first
                    ' word is "edit".
                    If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                        If r("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & r("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(r("command"))) & r("command_desc")
                    End If
                End While
                r.Close()
            ElseIf UBound(cmd_typed_split) > 2 Then
            End If
        ElseIf helpcmd_count = 1 Then
            com1 = New OleDbCommand(sql2, con)
            com1.Parameters.AddWithValue("@command", cmdtyped)
            r = com1.ExecuteReader()
            r.Read()
            commands(0) = r("command")
            ' The matched index is saved before branching so that the second-level lookup can
            ' filter on cmdindex(1).
            cmdindex(1) = r("cmd_index")
            If r("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = r("cmd_index")
                Dim leaf_stmt As Boolean
                leaf_stmt = r("leaf_stmt")
                ' The row's leaf_stmt is passed down so that the second level can apply the same
                ' "edit" filter to its own words.
                check_help_commandinseclevel_withoutspace(leaf_stmt)
            ElseIf r("nextlevel") = False And UBound(cmd_typed_split) > 1 Then
            ElseIf UBound(cmd_typed_split) = 1 Then
                ' For a single unambiguous last word, only its own help line is appended,
                ' formatted the same way as the candidate list.
                If r("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                    If r("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbNewLine & "carriage return"
                    Else
                        cmd_help = cmd_help & vbNewLine & r("command")
                    End If
                    cmd_help = cmd_help & Space(40 - Len(r("command"))) & r("command_desc")
                End If
            End If
            r.Close()

        End If

    End Sub
End Class
