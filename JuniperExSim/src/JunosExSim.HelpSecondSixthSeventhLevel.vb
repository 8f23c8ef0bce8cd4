' Builds the help text shown when a user asks for help partway through a command, working from a
' command tree stored in database tables commands1, commands2 and so on, where each row points to
' its parent's cmd_index through ref. Each level method prefix-matches one typed word against its
' table, limited to the parents already recorded in cmdindex. It counts the matches first, then
' runs the query again to act on them. No match hands off to an angle-bracket fallback, several
' matches may be listed in cmd_help, and exactly one records the command and either recurses into
' the next level or appends its own help. The methods share cmd_typed_split, cmdindex, commands,
' cmd_help, cmd_status and the connection con, so cmdindex(1) up to the previous level must
' already be set before a level runs.
Partial Public Class JunosExSim
    Inherits UserControl


    ''' <summary>
    ''' Resolves the third typed word, cmd_typed_split(2), against commands2 under the first-level
    ''' entry in cmdindex(1), for input with no trailing space after that word.
    ''' </summary>
    Private Sub check_help_commandinseclevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim Rst As OleDb.OleDbDataReader

        ' The trailing wildcard turns the word into a prefix match, so "int" becomes "int%" and
        ' matches any command beginning with "int".
        Dim cmd2_typed As String = cmd_typed_split(2) & "%"
        Dim rowcount As Integer
        Dim Sql, Sql_mainhelp As String
        Sql_mainhelp = ""
        ' When the line starts with "edit" and the parent is a leaf statement, nothing at all is
        ' added to the help.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The typed word goes in as a parameter, while the parent index is pasted straight
            ' into the SQL text; the subquery keeps only children of that parent.
            Sql = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
            Dim Cmd As New OleDb.OleDbCommand(Sql, con)
            Cmd.Parameters.AddWithValue("@command", cmd2_typed)
            Rst = Cmd.ExecuteReader
            rowcount = 0
            ' A data reader only moves forward, so this first pass just counts rows, and each
            ' branch below runs the query again to read them.
            Do While Rst.Read
                rowcount += 1
            Loop
            Rst.Close()
            If rowcount = 0 Then

                ' No command starts with the typed text, so the angle-bracket fallback decides the
                ' output.
                anglebrac_checkfor_helpcmdinseclevel_withoutspace()

            ElseIf rowcount >= 2 Then
                Cmd = New OleDb.OleDbCommand(Sql, con)
                Cmd.Parameters.AddWithValue("@command", cmd2_typed)
                Rst = Cmd.ExecuteReader
                ' A highest index of 2 means this word is the last one typed, so every candidate
                ' is listed; when more words follow, an ambiguous word produces no output.
                If UBound(cmd_typed_split) = 2 Then
                    Do While Rst.Read
                        ' The leaf/edit filter is applied per row here, so in edit mode leaf rows
                        ' are left out of the list.
                        If Rst("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            ' A row named end_cmd is shown as "carriage return", meaning the
                            ' command may end here.
                            If Rst("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & Rst("command")
                            End If
                            ' Pads each name out to column 40 so descriptions line up; for
                            ' example, a 6-character name gets 34 spaces.
                            cmd_help = cmd_help & Space(40 - Len(Rst("command"))) & Rst("command_desc")
                        End If
                    Loop
                    Rst.Close()
                ElseIf UBound(cmd_typed_split) > 2 Then
                End If
            ElseIf rowcount = 1 Then
                Cmd = New OleDb.OleDbCommand(Sql, con)
                Cmd.Parameters.AddWithValue("@command", cmd2_typed)
                Rst = Cmd.ExecuteReader
                Rst.Read()
                commands(1) = Rst("command")
                ' commands is indexed one lower than cmdindex at each level, so this level fills
                ' commands(1) and cmdindex(2).
                cmdindex(2) = Rst("cmd_index")

                ' With a unique match that has children and more words typed, the search descends
                ' to the next table, passing this row's leaf flag.
                If Rst("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    cmdindex(2) = Rst("cmd_index")
                    leaf_stmt = Rst("leaf_stmt")
                    check_help_commandinthirdlevel_withoutspace(leaf_stmt)
                ElseIf Rst("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
                    ' The word has no children yet more words follow, so the method only closes
                    ' the reader and adds no help.
                    GoTo anglebrac_helpcmd_ifrowcount_1
                ElseIf UBound(cmd_typed_split) = 2 Then
                    If Rst("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If Rst("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & Rst("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(Rst("command"))) & Rst("command_desc")
                    End If
                End If
anglebrac_helpcmd_ifrowcount_1:
                Rst.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Resolves the eighth typed word, cmd_typed_split(7), in commands7 for input that ends with a
    ''' space, needing cmdindex(1) through cmdindex(6).
    ''' </summary>
    Private Sub check_help_commandinseventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim Rst As OleDb.OleDbDataReader
        Dim cmd7_typed As String = cmd_typed_split(7) & "%"
        Dim nextcmd_same_hierarchy As Boolean
        Dim cmd_option_joined As String
        Dim rowcount As Integer

        Dim Sql, Sql_mainhelp As String
        Sql_mainhelp = ""
        cmd_option_joined = " "
        ' The six nested subqueries chain each level's ref to the one above it, so a row matches
        ' only under the exact path recorded in cmdindex(1) to cmdindex(6).
        Sql = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & _
                " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            Dim Cmd As New OleDb.OleDbCommand(Sql, con)
            Cmd.Parameters.AddWithValue("@command", cmd7_typed)
            Rst = Cmd.ExecuteReader
            rowcount = 0
            Do While Rst.Read
                rowcount += 1
            Loop
            Rst.Close()
            If rowcount = 0 Then
                ' The status message is set before the fallback runs, so that fallback sees it and
                ' may replace it.
                cmd_status = "syntax error, expecting <identifier>."
                anglebrac_checkfor_helpcmdinseventhlevel(cmd_typed)
            ElseIf rowcount >= 2 Then
                ' Several matches at this level add nothing; the jump skips to the end of the
                ' method.
                GoTo anglebrac_helpcmd_ifrowcount_2
            ElseIf rowcount = 1 Then
                Cmd = New OleDb.OleDbCommand(Sql, con)
                Cmd.Parameters.AddWithValue("@command", cmd7_typed)
                Rst = Cmd.ExecuteReader
                Rst.Read()
                ' The matched row is stored in commands(6) and cmdindex(7), one slot apart as at
                ' every level.
                commands(6) = Rst("command")
                cmdindex(7) = Rst("cmd_index")
                If Rst("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = Rst("cmd_index")
                    leaf_stmt = Rst("leaf_stmt")
                    check_help_commandineighthlevel(cmd_typed, leaf_stmt)
                ElseIf Rst("nextlevel") = False And UBound(cmd_typed_split) = 7 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & cmd_option_joined
                ElseIf Rst("nextlevel") = True And UBound(cmd_typed_split) = 7 Then
                    leaf_stmt = Rst("leaf_stmt")
                    nextcmd_same_hierarchy = Rst("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)
                ElseIf Rst("nextlevel") = False And UBound(cmd_typed_split) > 7 Then
                    GoTo anglebrac_helpcmd_ifrowcount_1
                End If
anglebrac_helpcmd_ifrowcount_1:
                Rst.Close()
            End If
        End If
anglebrac_helpcmd_ifrowcount_2:

    End Sub

    ''' <summary>
    ''' A no-trailing-space version of the seventh-level lookup: the same query, but with listing of
    ''' candidates and no status message.
    ''' </summary>
    Private Sub check_help_commandinseventhlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim Rst As OleDb.OleDbDataReader
        Dim cmd7_typed As String = cmd_typed_split(7) & "%"
        Dim rowcount As Integer

        Dim Sql, Sql_mainhelp As String
        Sql_mainhelp = ""
        rowcount = 0
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Sql = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & _
                    " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
            Dim Cmd As New OleDb.OleDbCommand(Sql, con)
            Cmd.Parameters.AddWithValue("@command", cmd7_typed)
            Rst = Cmd.ExecuteReader
            Do While Rst.Read
                rowcount += 1
            Loop
            Rst.Close()
            If rowcount = 0 Then
                anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
            ElseIf rowcount >= 2 Then
                ' Candidates are listed only when the eighth word is the last one typed, using the
                ' same per-row edit filter and 40-column layout as the second level.
                If UBound(cmd_typed_split) = 7 Then
                    Cmd = New OleDb.OleDbCommand(Sql, con)
                    Cmd.Parameters.AddWithValue("@command", cmd7_typed)
                    Rst = Cmd.ExecuteReader
                    Do While Rst.Read
                        If Rst("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If Rst("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & Rst("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(Rst("command"))) & Rst("command_desc")
                        End If
                    Loop
                    Rst.Close()
                ElseIf UBound(cmd_typed_split) > 7 Then

                End If
            ElseIf rowcount = 1 Then
                Cmd = New OleDb.OleDbCommand(Sql, con)
                Cmd.Parameters.AddWithValue("@command", cmd7_typed)
                Rst = Cmd.ExecuteReader
                Rst.Read()
                commands(6) = Rst("command")
                cmdindex(7) = Rst("cmd_index")
                If Rst("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = Rst("cmd_index")
                    leaf_stmt = Rst("leaf_stmt")
                    ' Descends to the eighth level with this row's leaf flag when more words
                    ' follow.
                    check_help_commandineighthlevel_withoutspace(leaf_stmt)
                ElseIf Rst("nextlevel") = False And UBound(cmd_typed_split) > 7 Then
                    GoTo anglebrac_helpcmd_ifrowcount_1
                ElseIf UBound(cmd_typed_split) = 7 Then
                    ' When the final word has a single match, it is shown as a one-line help entry
                    ' unless the edit filter excludes it.
                    If Rst("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then

                        If Rst("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else

                            cmd_help = cmd_help & vbNewLine & Rst("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(Rst("command"))) & Rst("command_desc")
                    End If
                End If
anglebrac_helpcmd_ifrowcount_1:
                Rst.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resolves the seventh typed word, cmd_typed_split(6), in commands6 for input ending with a
    ''' space, chained through cmdindex(1) to cmdindex(5).
    ''' </summary>
    Private Sub check_help_commandinsixthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim Rst As OleDb.OleDbDataReader
        Dim cmd6_typed As String = cmd_typed_split(6) & "%"
        Dim nextcmd_same_hierarchy As Boolean
        Dim cmd_option_joined As String = " "
        Dim rowcount As Integer

        Dim Sql As String
        Sql = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            Dim Cmd As New OleDb.OleDbCommand(Sql, con)
            Cmd.Parameters.AddWithValue("@command", cmd6_typed)
            Rst = Cmd.ExecuteReader
            rowcount = 0
            Do While Rst.Read
                rowcount += 1
            Loop
            Rst.Close()

            If rowcount = 0 Then
                ' No match hands off to the sixth-level angle-bracket fallback; in this method,
                ' several matches add nothing.
                anglebrac_checkfor_helpcmdinsixthlevel(cmd_typed)
            ElseIf rowcount >= 2 Then

            ElseIf rowcount = 1 Then
                Cmd = New OleDb.OleDbCommand(Sql, con)
                Cmd.Parameters.AddWithValue("@command", cmd6_typed)
                Rst = Cmd.ExecuteReader
                Rst.Read()
                commands(5) = Rst("command")
                cmdindex(6) = Rst("cmd_index")
                If Rst("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = Rst("cmd_index")
                    leaf_stmt = Rst("leaf_stmt")
                    ' This changes the shared cmd_typed_split before the next level reads it; that
                    ' level appends "%" again, and two trailing wildcards match the same rows as
                    ' one.
                    cmd_typed_split(7) = cmd_typed_split(7) & "%"
                    check_help_commandinseventhlevel(cmd_typed, leaf_stmt)
                ElseIf Rst("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & cmd_option_joined
                ElseIf Rst("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    cmdindex(6) = Rst("cmd_index")
                    leaf_stmt = Rst("leaf_stmt")
                    nextcmd_same_hierarchy = Rst("nextcmd_same_hierarchy")
                    ' The next-level helper's return value overwrites cmd_help, so any help built
                    ' earlier is replaced.
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)
                ElseIf Rst("nextlevel") = False And UBound(cmd_typed_split) > 6 Then
                    GoTo anglebrac_helpcmd_ifrowcount_1
                End If
anglebrac_helpcmd_ifrowcount_1:
                Rst.Close()
            End If
        End If
    End Sub

End Class
