' Matches one typed configuration word against the entries of a level table (commands4, commands5,
' commands8 or commands9) whose command text starts with '<'. A nested ref IN chain limits those
' entries to children of the commands already matched at each lower level, using the indexes
' stored in cmdindex. When a word matches, the method stores it and its flags in slot N-1 of
' commands, cmd_smae_hier and blnLeafStmt, and applies it through config_rename_check or
' config_modify. It then reports an incomplete command, stops, or descends to the next level's
' check. All four methods rely on shared state set before they run: cmd_typed_split with the verb
' at index 0, cmdindex(1) up to the parent level, the open connection con and the routvbles array.
Imports System.Data.OleDb
Imports System.Xml.XPath
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handles the eighth typed word, cmd_typed_split(8), against commands8 and records what it
    ''' finds in slot 7 of the shared arrays; the other three methods follow the same steps at other
    ''' depths.
    ''' </summary>
    Private Sub checkfor_anglebracfor_eighthlevel()
        Dim key_word As String = "<%"
        Dim configline As String
        Dim incompletecmd As Boolean
        Dim cmdpsplit, datareader As String
        Dim leafstmtl8 As Boolean

        ' The innermost subquery picks the level-1 entry by cmdindex(1), and each outer level
        ' keeps only rows whose ref is in the level below, so the outer SELECT returns only the
        ' '<' entries under the path cmdindex(1) to cmdindex(7); with '%' as the wildcard, '<%'
        ' matches any command text starting with '<'.
        Dim com_qry As String = "SELECT * From commands8 WHERE commands8.command like '" & key_word & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))"

        Dim cmdline As OleDbCommand = New OleDbCommand(com_qry, con)
        Dim reader_1 As OleDbDataReader = cmdline.ExecuteReader
        ' Each candidate row is tried in turn; a row that fails validation is skipped, so when
        ' none fits, this method changes no shared state and leaves cmd_status as it was.
        Do While reader_1.Read
            datareader = reader_1.Item("command")

            cmdpsplit = cmd_typed_split(8)
            ' identfier_syntax_validate decides whether the user's word fits the row's command
            ' pattern; only then is the row taken as the match.
            If identfier_syntax_validate(datareader, cmdpsplit) = True Then

                ' Slot 7 holds the eighth word because these arrays are indexed one below the
                ' position of the typed word.
                commands(7) = cmd_typed_split(8)
                cmd_smae_hier(7) = reader_1.Item("nextcmd_same_hierarchy")
                blnLeafStmt(7) = reader_1.Item("leaf_stmt")

                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)

                ' routvbles is emptied before find_rout_vbles runs with the same query, and it is
                ' then passed to the config call below, so nothing left from an earlier match
                ' reaches that call.
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(com_qry)

                ' configline is the path built from words 1 to 6; word 7, the one just before the
                ' word being set, is added only when cmd_smae_hier(5) is True or blnLeafStmt(6) is
                ' False, both values recorded by earlier levels.
                configline = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                    configline = configline & " " & cmd_typed_split(7)
                End If

                ' For rename and annotate the edit is only checked; a failed check closes the
                ' reader so the shared connection can run further commands, sets
                ' statementpathcheck to False and abandons the remaining rows.
                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    If config_rename_check(routvbles, configline, cmd_typed_split(8)) = False Then
                        reader_1.Close()
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    ' Any other verb applies the word to the configuration under configline.
                    config_modify(routvbles, configline, cmd_typed_split(8))
                End If

                ' UBound(cmd_typed_split) is the index of the last typed word, so 8 or less means
                ' nothing was typed after this word; a row that expects a next level then makes
                ' the command incomplete.
                If reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) <= 8 Then 'doesn't have next level

                    cmd_status = ("Incomplete Command")
                    cmdindex(8) = reader_1.Item("cmd_index")
                    leafstmtl8 = reader_1.Item("leaf_stmt")

                    ' The row's leaf and same-hierarchy flags are passed to the ninth-level end
                    ' check, and the loop stops at this row.
                    incompletecmd = reader_1.Item("nextcmd_same_hierarchy")

                    checkfor_endcommandin_ninethlevel(leafstmtl8, incompletecmd)
                    Exit Do

                Else
                    ' A row with no next level while more words follow ends the search and leaves
                    ' cmd_status untouched; with no next level and no more words, the status is
                    ' cleared.
                    If reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                        cmd_status = ("")
                        Exit Do

                    ElseIf reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                        cmd_status = ("")
                    End If

                    ' With a next level and more words, the row's index becomes cmdindex(8) before
                    ' the ninth-level check runs; no Exit Do follows, so after that check returns
                    ' the loop goes on to any further matching row.
                    If reader_1.Item("nextlevel") = True Then
                        cmdindex(8) = reader_1.Item("cmd_index")
                        leafstmtl8 = reader_1.Item("leaf_stmt")
                        check_commandinninethlevel(leafstmtl8)
                    End If
                End If
            End If
        Loop
        ' The reader is closed on every exit from the loop; the rename failure path closes it on
        ' its own before leaving.
        reader_1.Close()

    End Sub

    ''' <summary>
    ''' Runs the same steps for the fifth word against commands5, chaining through cmdindex(1) to
    ''' cmdindex(4) and recording in slot 4.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fifthlevel()
        Dim key_word As String = "<%"
        Dim configline As String
        Dim incompletecmd As Boolean
        Dim cmdpsplit, datareader As String
        Dim leafstmtl5 As Boolean

        Dim com_qry As String = "SELECT * From commands5 WHERE commands5.command like '" & key_word & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "

        Dim cmdline As OleDbCommand = New OleDbCommand(com_qry, con)
        Dim reader_1 As OleDbDataReader = cmdline.ExecuteReader
        Do While reader_1.Read
            datareader = reader_1.Item("command")

            cmdpsplit = cmd_typed_split(5)
            If identfier_syntax_validate(datareader, cmdpsplit) = True Then

                commands(4) = cmd_typed_split(5)
                cmd_smae_hier(4) = reader_1.Item("nextcmd_same_hierarchy")
                blnLeafStmt(4) = reader_1.Item("leaf_stmt")

                ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)

                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(com_qry)

                ' Word 4 is appended when cmd_smae_hier(2) is True or blnLeafStmt(3) is False; for
                ' 'set a b c d e', configline is 'a b c' or 'a b c d', and 'e' is the word passed
                ' to the config call.
                configline = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
                If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                    configline = configline & " " & cmd_typed_split(4)
                End If

                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    If config_rename_check(routvbles, configline, cmd_typed_split(5)) = False Then
                        reader_1.Close()
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, configline, cmd_typed_split(5))
                End If

                ' With exactly six typed words UBound is 5, so a next-level row here reports
                ' 'Incomplete Command' and hands off to the sixth-level end check.
                If reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) <= 5 Then 'doesn't have next level

                    cmd_status = ("Incomplete Command")
                    cmdindex(5) = reader_1.Item("cmd_index")
                    leafstmtl5 = reader_1.Item("leaf_stmt")
                    incompletecmd = reader_1.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_sixthlevel(leafstmtl5, incompletecmd)
                    Exit Do
                Else
                    If reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                        cmd_status = ("")
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                        cmd_status = ("")
                    End If

                    If reader_1.Item("nextlevel") = True Then
                        cmdindex(5) = reader_1.Item("cmd_index")
                        leafstmtl5 = reader_1.Item("leaf_stmt")
                        check_commandinsixthlevel(leafstmtl5)
                    End If
                End If
            End If
        Loop
        reader_1.Close()

    End Sub
    ''' <summary>
    ''' Fourth-level version: matches cmd_typed_split(4) against commands4 under the path
    ''' cmdindex(1) to cmdindex(3) and records in slot 3.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fourthlevel()
        Dim key_word As String = "<%"
        Dim configline As String
        Dim incompletecmd As Boolean
        Dim cmdpsplit, datareader As String
        Dim leafstmtl4 As Boolean

        Dim com_qry As String = "SELECT * From commands4 WHERE commands4.command like '" & key_word & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "

        Dim cmdline As OleDbCommand = New OleDbCommand(com_qry, con)
        Dim reader_1 As OleDbDataReader = cmdline.ExecuteReader
        Do While reader_1.Read
            datareader = reader_1.Item("command")

            cmdpsplit = cmd_typed_split(4)
            If identfier_syntax_validate(datareader, cmdpsplit) = True Then

                commands(3) = cmd_typed_split(4)
                cmd_smae_hier(3) = reader_1.Item("nextcmd_same_hierarchy")
                blnLeafStmt(3) = reader_1.Item("leaf_stmt")

                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)

                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(com_qry)

                ' For 'set a b c d' the split is set, a, b, c, d with UBound 4; configline starts
                ' as 'a b' and becomes 'a b c' when cmd_smae_hier(1) is True or blnLeafStmt(2) is
                ' False, and 'd' is the word validated and applied.
                configline = cmd_typed_split(1) & " " & cmd_typed_split(2)
                If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                    configline = configline & " " & cmd_typed_split(3)
                End If

                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    If config_rename_check(routvbles, configline, cmd_typed_split(4)) = False Then
                        reader_1.Close()
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, configline, cmd_typed_split(4))
                End If

                ' In that example a row with nextlevel True meets UBound 4 <= 4, so the command is
                ' reported incomplete; typing 'set a b c d e' gives UBound 5, and the method
                ' descends to the fifth level instead.
                If reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) <= 4 Then 'doesn't have next level

                    cmd_status = ("Incomplete Command")
                    cmdindex(4) = reader_1.Item("cmd_index")
                    leafstmtl4 = reader_1.Item("leaf_stmt")
                    incompletecmd = reader_1.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fifthlevel(leafstmtl4, incompletecmd)
                    Exit Do
                Else
                    If reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then 'doesn't have 5th level and command has 5 arguments
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                        cmd_status = ("")
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                        cmd_status = ("")
                    End If

                    ' cmdindex(4) is stored before descending; the fifth-level query in this class
                    ' filters its parent chain on that value.
                    If reader_1.Item("nextlevel") = True Then
                        cmdindex(4) = reader_1.Item("cmd_index")
                        leafstmtl4 = reader_1.Item("leaf_stmt")
                        check_commandinfifthlevel(leafstmtl4)
                    End If
                End If
            End If
        Loop
        reader_1.Close()

    End Sub
    ''' <summary>
    ''' Ninth-level version: tries cmd_typed_split(9) against commands9 under the path cmdindex(1)
    ''' to cmdindex(8), fills slot 8 and, when a next level exists, passes on to the tenth-level
    ''' checks.
    ''' </summary>
    Private Sub checkfor_anglebracfor_ninethlevel()

        Dim key_word As String = "<%"
        Dim configline As String
        Dim incompletecmd As Boolean
        Dim cmdpsplit, datareader As String
        Dim leafstmtl9 As Boolean

        ' Eight parent tables are nested, one per stored index, so every entry from cmdindex(1) to
        ' cmdindex(8) must already hold the index matched at its level.
        Dim com_qry As String = "SELECT * From commands9 WHERE commands9.command like '" & key_word & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "

        Dim cmdline As OleDbCommand = New OleDbCommand(com_qry, con)
        Dim reader_1 As OleDbDataReader = cmdline.ExecuteReader
        Do While reader_1.Read
            datareader = reader_1.Item("command")

            cmdpsplit = cmd_typed_split(9)
            If identfier_syntax_validate(datareader, cmdpsplit) = True Then
                commands(8) = cmd_typed_split(9)
                cmd_smae_hier(8) = reader_1.Item("nextcmd_same_hierarchy")
                blnLeafStmt(8) = reader_1.Item("leaf_stmt")

                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)

                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(com_qry)

                ' Words 1 to 7 always form the path here; word 8 joins it when cmd_smae_hier(6) is
                ' True or blnLeafStmt(7) is False.
                configline = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)

                If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                    configline = configline & " " & cmd_typed_split(8)
                End If

                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    If config_rename_check(routvbles, configline, cmd_typed_split(9)) = False Then
                        reader_1.Close()
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, configline, cmd_typed_split(9))
                End If

                ' Ten typed words (UBound 9) together with a next-level row report the command
                ' incomplete and call the tenth-level end check with this row's flags.
                If reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) <= 9 Then 'doesn't have next level
                    cmd_status = ("Incomplete Command")
                    cmdindex(9) = reader_1.Item("cmd_index")
                    leafstmtl9 = reader_1.Item("leaf_stmt")

                    incompletecmd = reader_1.Item("nextcmd_same_hierarchy")

                    checkfor_endcommandin_tenthlevel(leafstmtl9, incompletecmd)
                    Exit Do
                Else
                    If reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
                        cmd_status = ("")
                        Exit Do
                    ElseIf reader_1.Item("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                        cmd_status = ("")
                    End If
                    ' cmdindex(9) is written before the tenth-level check is called, in the same
                    ' way the lower levels store their index before descending.
                    If reader_1.Item("nextlevel") = True Then
                        cmdindex(9) = reader_1.Item("cmd_index")
                        leafstmtl9 = reader_1.Item("leaf_stmt")
                        check_commandintenthlevel(leafstmtl9)
                    End If
                End If
            End If
        Loop
        reader_1.Close()
    End Sub

End Class
