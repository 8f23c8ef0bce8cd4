' Checks single words of a typed CLI command against the commands1 to commands10 tables, with one
' method per word position, and a help variant that builds help text instead of changing
' configuration. Each method prefix-matches its word in that level's table and uses nested
' subqueries to allow only children of the entries already chosen, whose indexes are stored in
' cmdindex. The number of matches decides the result: no match gives a syntax error plus an
' angle-bracket check, several matches give an ambiguity, and exactly one records the entry,
' updates the configuration and, when more words follow, calls the next level's method. The shared
' arrays cmd_typed_split, cmdindex, commands, cmd_smae_hier, blnLeafStmt and routvbles carry the
' command from level to level, so each level relies on earlier levels having filled cmdindex for
' every ancestor.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Handles the word at position 6 of cmd_typed_split (position 0 is the verb such as edit,
    ''' rename or annotate), and leaves its outcome in cmd_status; leaf_stmt is the leaf flag of the
    ''' entry matched at level 5.
    ''' </summary>
    Private Sub check_commandinsixthlevel(ByVal leaf_stmt As Boolean)
        Dim cmd_typed_split5156 As String
        ' Doubling single quotes keeps the typed word inside the SQL literal, and the trailing %
        ' turns the LIKE into a prefix match, so an abbreviation such as "ab" matches any command
        ' that starts with "ab".
        Dim cmd_typed_sixthlvl As String = Replace(cmd_typed_split(6), "'", "''") & "%"
        ' This default stays in place only if no later branch overwrites it.
        cmd_status = "Command Not Found"

        ' Only the combination of edit with a leaf parent is rejected here, because edit cannot
        ' descend below a leaf statement; every other verb is checked against the tables.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            ' The query accepts a level-6 row only when its ref points to the level-5 row
            ' cmdindex(5), whose own ref points to cmdindex(4), and so on up to cmdindex(1), so
            ' the word must be a child of the exact path already matched.
            Dim cmd1_5 As String = "SELECT * From commands6 WHERE commands6.command like '" _
                                       & cmd_typed_sixthlvl & "' and ref in(SELECT commands5.cmd_index From commands5 " _
                                       & "WHERE commands5.cmd_index like '" & cmdindex(5) & _
                                       "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" _
                                       & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" _
                                       & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" _
                                       & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" _
                                       & cmdindex(1) & "'))))) "

            Dim cmd_count, i As Integer
            Dim chkaftr_nthlvl As Boolean
            cmd_count = 0
            Dim cmd11 As New OleDbCommand(cmd1_5, con)
            Dim cmd_reader As OleDbDataReader
            ' The first pass only counts rows. The reader is forward-only, so the single row is
            ' read again later with a fresh command.
            cmd_reader = cmd11.ExecuteReader()
            While cmd_reader.Read
                cmd_count = cmd_count + 1
            End While
            cmd_reader.Close()
            ' With zero matches the word is not a known keyword here; the angle-bracket check can
            ' still accept it as a value placeholder for this level.
            If cmd_count = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_sixthlevel()
            ElseIf cmd_count >= 2 Then
                ' Example: when the typed word "ab" prefix-matches both "abc" and "abd", cmd_count
                ' is 2 and no single command can be picked.
                cmd_status = "Ambigiuos Command"
            ElseIf cmd_count = 1 Then
                ' The query is re-executed because the counting pass already consumed and closed
                ' the earlier reader.
                cmd11 = New OleDbCommand(cmd1_5, con)
                cmd_reader = cmd11.ExecuteReader()
                cmd_reader.Read()
                cmd_status = ""
                ' These arrays are indexed one below the word position, so level 6 fills slot 5,
                ' and cmdindex(6) stores the matched row's key for the level-7 query.
                commands(5) = cmd_reader.Item("command")
                cmd_smae_hier(5) = cmd_reader.Item("nextcmd_same_hierarchy")
                blnLeafStmt(5) = cmd_reader.Item("leaf_stmt")
                cmdindex(6) = cmd_reader.Item("cmd_index")
                ' Passes the level-6 hierarchy and leaf flags together with their slot number, so
                ' the shared hierarchy state reflects this word.
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                ' routvbles is cleared before find_rout_vbles refills it from the same query, so
                ' no values left over from an earlier level reach the config call.
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(cmd1_5)
                ' For "set a b c d e f", words 1 to 4 give "a b c d". Word 5 is added only when
                ' the level-4 entry continues in the same hierarchy or the level-5 entry is not a
                ' leaf, which gives "a b c d e". Word 6 is passed separately.
                cmd_typed_split5156 = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) & " " & cmd_typed_split(4)
                If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                    cmd_typed_split5156 = cmd_typed_split5156 & " " & cmd_typed_split(5)
                End If
                ' rename and annotate only validate the statement path and change nothing, while
                ' every other verb applies the word through config_modify.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    ' A failed rename check clears statementpathcheck and stops here, before the
                    ' next-level handling runs.
                    If config_rename_check(routvbles, cmd_typed_split5156, cmd_typed_split(6)) = False Then
                        statementpathcheck = False
                        cmd_reader.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, cmd_typed_split5156, cmd_typed_split(6))
                End If

                ' UBound greater than 6 means more words follow. A row that has a next level and
                ' more typed words hands control to level 7 with this row's leaf flag, and the
                ' reader is closed before the recursive call.
                If cmd_reader.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = cmd_reader.Item("cmd_index")
                    leaf_stmt = cmd_reader.Item("leaf_stmt")
                    cmd_reader.Close()
                    check_commandinseventhlevel(leaf_stmt)
                    Exit Sub
                ElseIf cmd_reader.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    ' The row has no deeper level but the user typed more words, so the extra
                    ' words cannot be matched.
                    cmd_status = "Command Not Found"
                    cmd_reader.Close()
                    Exit Sub
                ElseIf cmd_reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    ' This is the last word and the row has no deeper level; edit is refused when
                    ' the row is a leaf, otherwise the hierarchy, route variables and config steps
                    ' run again with the same inputs.
                    If cmd_typed_split(0) = "edit" And cmd_reader.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(cmd1_5)
                        cmd_typed_split5156 = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) & " " & cmd_typed_split(4)
                        If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                            cmd_typed_split5156 = cmd_typed_split5156 & " " & cmd_typed_split(5)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, cmd_typed_split5156, cmd_typed_split(6)) = False Then
                                statementpathcheck = False
                                cmd_reader.Close()
                                Exit Sub
                            Else

                            End If
                        Else
                            config_modify(routvbles, cmd_typed_split5156, cmd_typed_split(6))
                        End If
                    End If
                ElseIf cmd_reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    ' The row expects a deeper level but nothing follows it. The status is set
                    ' before the level-7 end check, which receives the leaf and same-hierarchy
                    ' flags.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = cmd_reader.Item("leaf_stmt")
                    chkaftr_nthlvl = cmd_reader.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_seventhlevel(leaf_stmt, chkaftr_nthlvl)
                End If
                ' Closes the re-read reader on every path through the single-match branch that did
                ' not already exit.
                cmd_reader.Close()
            Else
            End If
        Else
            ' Reached only when the verb is edit and the parent entry is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Handles the word at position 10 in the same way as the lower levels, but has no deeper
    ''' level, so it never reads nextlevel and never recurses.
    ''' </summary>
    Private Sub check_commandintenthlevel(ByVal leaf_stmt As Boolean)
        Dim cmd_typed_split12 As String
        Dim cmd_typed_tenthlvl As String = Replace(cmd_typed_split(10), "'", "''") & "%"
        cmd_status = "Command Not Found"
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The ref chain runs through nine ancestor tables, using cmdindex(9) down to
            ' cmdindex(1).
            Dim cmd1_10 As String = "SELECT * From commands10 WHERE commands10.command like '" _
                                       & cmd_typed_tenthlvl & "' and ref in(SELECT commands9.cmd_index From commands9 " _
                                       & "WHERE commands9.cmd_index like '" & cmdindex(9) & _
                                       "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" _
                                       & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 " _
                                       & "WHERE commands7.cmd_index like '" _
                                       & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 " _
                                       & "WHERE commands6.cmd_index like '" _
                                       & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 " _
                                       & "WHERE commands5.cmd_index like '" & cmdindex(5) & _
                                       "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" _
                                       & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" _
                                       & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" _
                                       & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" _
                                       & cmdindex(1) & "'))))))))) "

            Dim cmd_count, i As Integer
            cmd_count = 0
            Dim cmd11 As New OleDbCommand(cmd1_10, con)
            Dim cmd_reader As OleDbDataReader
            cmd_reader = cmd11.ExecuteReader()
            While cmd_reader.Read
                cmd_count = cmd_count + 1
            End While
            cmd_reader.Close()
            If cmd_count = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_tenthlevel()
            ElseIf cmd_count >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf cmd_count = 1 Then
                cmd_status = ""
                cmd11 = New OleDbCommand(cmd1_10, con)
                cmd_reader = cmd11.ExecuteReader()
                cmd_reader.Read()
                commands(9) = cmd_reader.Item("command")
                cmd_smae_hier(9) = cmd_reader.Item("nextcmd_same_hierarchy")
                blnLeafStmt(9) = cmd_reader.Item("leaf_stmt")
                ' The reader is closed right after the fields are copied, because nothing later in
                ' this method reads the row.
                cmd_reader.Close()
                ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(cmd1_10)
                ' Words 1 to 8 form the path. Word 9 is appended when the level-8 entry continues
                ' in the same hierarchy or the level-9 entry is not a leaf, and word 10 is passed
                ' as the last argument.
                cmd_typed_split12 = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
                If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                    cmd_typed_split12 = cmd_typed_split12 & " " & cmd_typed_split(9)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    ' On a failed check there is no open reader to close, since it was closed
                    ' above.
                    If config_rename_check(routvbles, cmd_typed_split12, cmd_typed_split(10)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, cmd_typed_split12, cmd_typed_split(10))
                End If
            Else
            End If

        Else
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Handles the word at position 3, the shallowest level in this file, and chains to the fourth
    ''' level when more words follow.
    ''' </summary>
    Private Sub check_commandinthirdlevel(ByVal leaf_stmt As Boolean)
        cmd_status = "Command Not Found"
        Dim cmd_typed_split123 As String
        Dim cmd_typed_thirdlvl As String = Replace(cmd_typed_split(3), "'", "''") & "%"
        Dim cmd_reader As OleDbDataReader
        Dim i As Integer
        Dim chkaftr_nthlvl As Boolean
        Dim cmd11 As OleDbCommand
        Dim cmd_count As Integer
        ' The query is built before the edit guard is checked, but it is only executed when the
        ' guard passes.
        Dim cmd1_2 As String = "SELECT * From commands3 WHERE commands3.command like '" _
                               & cmd_typed_thirdlvl & "' and ref in(SELECT commands2.cmd_index  From commands2 " _
                               & "WHERE commands2.cmd_index like '" & cmdindex(2) & _
                                   "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" _
                                   & cmdindex(1) & "')) "

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            cmd11 = New OleDbCommand(cmd1_2, con)
            cmd_reader = cmd11.ExecuteReader()
            cmd_count = 0

            While cmd_reader.Read
                cmd_count = cmd_count + 1
            End While
            cmd_reader.Close()
            If cmd_count = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_thirdlevel()
            ElseIf cmd_count >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf cmd_count = 1 Then
                cmd_status = ""
                cmd11 = New OleDbCommand(cmd1_2, con)
                cmd_reader = cmd11.ExecuteReader()
                cmd_reader.Read()
                commands(2) = cmd_reader.Item("command")
                cmd_smae_hier(2) = cmd_reader.Item("nextcmd_same_hierarchy")
                blnLeafStmt(2) = cmd_reader.Item("leaf_stmt")
                ' cmdindex(3) holds the matched row's key, which the fourth-level query uses as
                ' its closest ancestor.
                cmdindex(3) = cmd_reader.Item("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(cmd1_2)
                ' The path starts at word 1. Word 2 is added when the level-1 entry continues in
                ' the same hierarchy or the level-2 entry is not a leaf, so for "set a b c" it
                ' becomes "a b" and "c" is passed separately.
                cmd_typed_split123 = cmd_typed_split(1)
                If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                    cmd_typed_split123 = cmd_typed_split123 & " " & cmd_typed_split(2)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, cmd_typed_split123, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        cmd_reader.Close()
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, cmd_typed_split123, cmd_typed_split(3))
                End If


                ' UBound greater than 3 means words remain after this one, so level 4 continues
                ' with this row's leaf flag.
                If cmd_reader.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    cmdindex(3) = cmd_reader.Item("cmd_index")
                    leaf_stmt = cmd_reader.Item("leaf_stmt")
                    cmd_reader.Close()
                    check_commandinfourthlevel(leaf_stmt)
                    Exit Sub
                ElseIf cmd_reader.Item("nextlevel") = False And UBound(cmd_typed_split) >= 4 Then
                    cmd_status = "Command Not Found"
                    cmd_reader.Close()
                    Exit Sub
                ElseIf cmd_reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 3 Then
                    If cmd_typed_split(0) = "edit" And cmd_reader.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ' Unlike the first call above, the hierarchy update here runs only when
                        ' the level-2 entry is not a leaf and either its same-hierarchy flag is
                        ' set, or both the level-1 and level-2 flags are clear.
                        If cmd_smae_hier(1) = True And blnLeafStmt(1) = False Then
                            ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                        ElseIf cmd_smae_hier(1) = False And cmd_smae_hier(0) = False And blnLeafStmt(1) = False Then
                            ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                        End If

                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(cmd1_2)
                        cmd_typed_split123 = cmd_typed_split(1)
                        If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                            cmd_typed_split123 = cmd_typed_split123 & " " & cmd_typed_split(2)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, cmd_typed_split123, cmd_typed_split(3)) = False Then
                                statementpathcheck = False
                                cmd_reader.Close()
                                Exit Sub
                            Else

                            End If
                        Else
                            config_modify(routvbles, cmd_typed_split123, cmd_typed_split(3))
                        End If
                    End If
                ElseIf cmd_reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 3 Then
                    ' The row needs a deeper keyword that was not typed, so the fourth-level end
                    ' check receives the leaf and same-hierarchy flags.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = cmd_reader.Item("leaf_stmt")
                    chkaftr_nthlvl = cmd_reader.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fourthlevel(leaf_stmt, chkaftr_nthlvl)
                End If
                cmd_reader.Close()
            Else
            End If
        Else
            ' Reached only when the verb is edit and the level-2 entry is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub

    ''' <summary>
    ''' Help version of the eighth-level check. It resolves word 8 the same way but writes to
    ''' cmd_help instead of changing configuration, and passes cmd_typed on to the angle-bracket and
    ''' deeper help methods.
    ''' </summary>
    Private Sub check_help_commandineighthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim cmd_typed_eighthlvl As String = Replace(cmd_typed_split(8), "'", "''") & "%"
        Dim cmd11 As OleDbCommand
        Dim cmd_reader As OleDbDataReader
        Dim cmd_count As Integer
        Dim nxtlevel As Boolean
        Dim cmd1_8, nxt_level_str As String
        cmd1_8 = ""
        nxt_level_str = ""
        ' With edit under a leaf parent, the query stays empty and the identical guard below skips
        ' execution, so the method returns without changing any state.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            cmd1_8 = "SELECT * From commands8 WHERE commands8.command like '" _
                         & cmd_typed_eighthlvl & "' and ref in(SELECT commands7.cmd_index From commands7 " _
                         & "WHERE commands7.cmd_index like '" & cmdindex(7) & _
                         "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" _
                         & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 " _
                         & "WHERE commands5.cmd_index like '" _
                         & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 " _
                         & "WHERE commands4.cmd_index like '" & cmdindex(4) & _
                     "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" _
                         & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" _
                         & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" _
                         & cmdindex(1) & "'))))))) "

        End If
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            cmd11 = New OleDbCommand(cmd1_8, con)
            cmd_reader = cmd11.ExecuteReader()
            cmd_count = 0

            While cmd_reader.Read
                cmd_count = cmd_count + 1
            End While
            cmd_reader.Close()
            ' No keyword matched, so the angle-bracket help check for this level gets the full
            ' typed command.
            If cmd_count = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                anglebrac_checkfor_helpcmdineighthlevel(cmd_typed)
            ElseIf cmd_count >= 2 Then
                ' An ambiguous prefix ends the help lookup without setting cmd_status or adding
                ' any help text.
                Exit Sub
            ElseIf cmd_count = 1 Then
                cmd11 = New OleDbCommand(cmd1_8, con)
                cmd_reader = cmd11.ExecuteReader()
                cmd_reader.Read()
                ' commands uses slot 7 for level 8, while cmdindex(8) stores the key that the
                ' ninth-level help query needs.
                commands(7) = cmd_reader.Item("command")
                cmdindex(8) = cmd_reader.Item("cmd_index")
                ' The ninth-level help call runs while this reader is still open, and the reader
                ' is closed only after that call returns.
                If cmd_reader.Item("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    cmdindex(8) = cmd_reader.Item("cmd_index")
                    leaf_stmt = cmd_reader.Item("leaf_stmt")
                    check_help_commandinninethlevel(cmd_typed, leaf_stmt)
                ElseIf cmd_reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    ' The last word has no deeper level, so the only valid continuation is
                    ' pressing Enter, which is appended to the existing help text.
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & nxt_level_str
                ElseIf cmd_reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 8 Then
                    leaf_stmt = cmd_reader.Item("leaf_stmt")
                    nxtlevel = cmd_reader.Item("nextcmd_same_hierarchy")
                    ' The result of the next-level help builder replaces cmd_help instead of being
                    ' appended to it.
                    cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, nxtlevel)
                End If

                cmd_reader.Close()
            Else
            End If
        Else
        End If
    End Sub

End Class
