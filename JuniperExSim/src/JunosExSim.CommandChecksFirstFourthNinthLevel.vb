' Checks a typed configuration command word by word against a tree of command tables, commands1 to
' commands9, in which each row's ref holds the cmd_index of its parent row one table up. Each
' level method matches one word by prefix and counts the matches to report no match or ambiguity.
' It then re-reads the single match, records it in the shared arrays, and applies it through
' find_rout_vbles with config_modify or config_rename_check. Finally it either hands off to the
' next level's method or decides whether the statement may end at that word. Slot k of commands,
' cmd_smae_hier and blnLeafStmt holds the row matched for word k+1, and cmdindex(k+1) holds the
' index that deeper levels use to restrict their search; outcomes travel mostly through the shared
' cmd_status and statementpathcheck.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl



    ''' <summary>
    ''' Matches the first word after the keyword against commands1 rows for the current mode and
    ''' dev_used_ind. It returns statementpathcheck when exactly one row matches, and returns False
    ''' on no match, on ambiguity, or on a failed rename or annotate check, because Exit Function
    ''' leaves the Boolean at its default.
    ''' </summary>
    Private Function check_commandinfirstlevel() As Boolean

        Dim query_string As String
        Dim cmd As OleDb.OleDbCommand
        Dim cmd_typed_temp As String
        Dim readers1 As OleDbDataReader
        Dim readers2 As OleDbDataReader
        Dim index_no As Integer
        Dim i As Integer
        Dim currentdevice As String

        Dim end_cmd As String
        ' Literal command name looked up in commands2 to tell whether the matched level-1
        ' statement may end with no further words.
        end_cmd = "end_cmd"
        ' Quotes are doubled so the word can sit inside a SQL string literal, and the trailing %
        ' turns it into a prefix match: "sys" becomes "sys%", so abbreviations match, and two
        ' commands sharing that prefix give two rows.
        cmd_typed_temp = Replace(cmd_typed_split(1), "'", "''") & "%"
        'That modefied since we have the spaces between the words in the devicemode
        query_string = "SELECT * From commands1 WHERE command like '" & cmd_typed_temp & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind


        cmd = New OleDbCommand(query_string, con)
        'Store the values returned from the query in reader1
        readers1 = cmd.ExecuteReader
        ' The reader only moves forward, so rows are counted first and the query is run again
        ' below to read the single match.
        index_no = 0
        While readers1.Read = True
            index_no = index_no + 1
        End While
        readers1.Close()
        ' Zero rows means no command starts with the word; two or more means the abbreviation is
        ' not unique.
        If index_no = 0 Then
            cmd_status = "syntax error, expecting <Statement>."
        ElseIf index_no >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf index_no = 1 Then
            query_string = "SELECT * From commands1 WHERE command like '" & cmd_typed_temp & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind

            cmd = New OleDbCommand(query_string, con)
            'Store the values returned from the query in reader1
            readers1 = cmd.ExecuteReader

            readers1.Read()
            cmd_status = ""
            ' The command text is taken here by column position 3, while the deeper levels read it
            ' by the name "command".
            commands(0) = readers1(3)
            cmd_smae_hier(0) = readers1("nextcmd_same_hierarchy")
            blnLeafStmt(0) = readers1("leaf_stmt")

            cmdindex(1) = readers1("cmd_index")
            ' routvbles is cleared before find_rout_vbles fills it from the same query, so values
            ' left from an earlier command cannot carry into this one.
            For i = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next
            find_rout_vbles(query_string)
            currentdevice = ""
            ' For rename and annotate the path is only checked, and a failed check clears
            ' statementpathcheck and returns False at once; other keywords go to config_modify
            ' with the matched word.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, currentdevice, cmd_typed_split(1)) = False Then
                    statementpathcheck = False
                    readers1.Close()
                    Exit Function
                End If
            Else
                config_modify(routvbles, currentdevice, cmd_typed_split(1))
            End If


            ' UBound(cmd_typed_split) is the index of the last word, with word 0 the keyword: "set
            ' system host-name" has UBound 2, so words follow the level-1 word and, when this row
            ' has children, matching goes one level down.
            If readers1("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                ' cmdindex(1) is overwritten with the first column of the row before descending,
                ' so the second level filters on it.
                cmdindex(1) = readers1(0)
                ' Default status in case the deeper check does not replace it.
                cmd_status = "syntax error, expecting <Statement>."
                ' edit may not move into a leaf statement, so the descent is skipped when both
                ' hold, leaving the syntax error status in place.
                If readers1("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                    'if you dont provide value and you wnat to move to next level
                    check_commandinsecondlevel()
                End If
            ElseIf readers1("nextlevel") = False And UBound(cmd_typed_split) >= 2 Then
                ' Extra words after a row with no children cannot be matched.
                cmd_status = "Command Not Found"
            ElseIf readers1("nextlevel") = False And UBound(cmd_typed_split) = 1 Then


                ' With exactly two words and no children, edit is refused on a leaf, and any other
                ' keyword repeats the rout-variable lookup and config step with the typed word.
                If cmd_typed_split(0) = "edit" And readers1("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    For i = 0 To UBound(routvbles)
                        routvbles(i) = ""
                    Next
                    find_rout_vbles(query_string)
                    currentdevice = ""
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, currentdevice, cmd_typed_split(1)) = False Then
                            statementpathcheck = False
                            readers1.Close()
                            Exit Function
                        End If
                    Else
                        config_modify(routvbles, currentdevice, cmd_typed_split(1))
                    End If
                End If
            ElseIf readers1("nextlevel") = True And UBound(cmd_typed_split) <= 1 Then
                ' For a row with children but no more words, Incomplete Command stands unless the
                ' row owns an end_cmd child in commands2, which marks it as a complete statement
                ' on its own.
                cmd_status = "Incomplete Command"
                ' The inner select keeps only commands2 rows whose ref equals the index stored in
                ' cmdindex(1), so end_cmd must be a direct child of this row.
                cmd = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & end_cmd & "' and ref in(SELECT commands1.cmd_index  From commands1 WHERE commands1.cmd_index like '" & CStr(cmdindex(1)) & "') ", con)
                readers2 = cmd.ExecuteReader
                If readers2.HasRows = True Then
                    ' The statement can end here, so the configuration step runs with an empty
                    ' value instead of a typed word.
                    cmd_status = ""


                    For i = 0 To UBound(routvbles)
                        routvbles(i) = ""
                    Next

                    find_rout_vbles(query_string)
                    currentdevice = ""
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, currentdevice, "") = False Then
                            statementpathcheck = False
                            readers2.Close()
                            readers1.Close()
                            Exit Function
                        End If
                    Else
                        config_modify(routvbles, currentdevice, "")
                    End If
                ElseIf cmd_typed_split(0) = "edit" And readers1("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                ElseIf readers1("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                    ' A row that does not continue in the same hierarchy is accepted for any
                    ' keyword except set.
                    cmd_status = ""
                End If
                readers2.Close()
            End If
            readers1.Close()
            ' statementpathcheck is returned as left by the config steps and any deeper level;
            ' this function itself only sets it to False.
            Return statementpathcheck
        End If
        ' Reached for zero or several matches, with cmd_status already describing the error.
        Return False
    End Function
    ''' <summary>
    ''' Matches word 4 against commands4 children of the rows chosen at levels 1 to 3. leaf_stmt is
    ''' the previous level's leaf flag, used to stop edit from moving below a leaf.
    ''' </summary>
    Private Sub check_commandinfourthlevel(leaf_stmt As Boolean)


        Dim index_no As Integer
        Dim search_cmd As String
        Dim query_string As String
        Dim cmd As OleDb.OleDbCommand
        Dim readers1 As OleDbDataReader

        Dim i As Integer
        Dim rowsfound As Boolean
        Dim currentdevice As String
        ' Same prefix pattern as at the first level, built from word 4: "int" becomes "int%".
        search_cmd = Replace(cmd_typed_split(4), "'", "''") & "%"
        cmd_status = "Command Not Found"
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Each nested IN walks one table up, so a commands4 row qualifies only if its ref
            ' matches cmdindex(3), that row's ref matches cmdindex(2), and so on up to
            ' cmdindex(1).
            query_string = "SELECT * From commands4 WHERE commands4.command like '" & search_cmd & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
            cmd = New OleDbCommand(query_string, con)
            'Store the values returned from the query in reader1
            readers1 = cmd.ExecuteReader
            index_no = 0
            While readers1.Read = True
                index_no = index_no + 1
            End While
            readers1.Close()
            ' No command name starts with the word, so after the identifier error is set,
            ' checkfor_anglebracfor_fourthlevel is given the word to handle.
            If index_no = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_fourthlevel()
            ElseIf index_no >= 2 Then
                cmd_status = "Ambigiuos Command"
                Exit Sub
            ElseIf index_no = 1 Then
                ' The query is rerun because the counting reader was closed; the single row fills
                ' slot 3 of the shared arrays and cmdindex(4) for the fifth level.
                cmd = New OleDbCommand(query_string, con)
                'Store the values returned from the query in reader1
                readers1 = cmd.ExecuteReader
                readers1.Read()
                cmd_status = ""
                commands(3) = readers1("command")
                cmd_smae_hier(3) = readers1("nextcmd_same_hierarchy")
                blnLeafStmt(3) = readers1("leaf_stmt")
                cmdindex(4) = readers1("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)

                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(query_string)
                ' currentdevice is the path of earlier words: for "set a b c d" it starts as "a b"
                ' and gains "c" when the level-2 row continues in the same hierarchy or the
                ' level-3 row is not a leaf.
                currentdevice = cmd_typed_split(1) & " " & cmd_typed_split(2)
                If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                    currentdevice = currentdevice & " " & cmd_typed_split(3)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, currentdevice, cmd_typed_split(4)) = False Then
                        statementpathcheck = False
                        readers1.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, currentdevice, cmd_typed_split(4))
                End If

                ' Word 5 exists and this row has children, so the fifth-level check runs with this
                ' row's leaf flag.
                If readers1("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = readers1("cmd_index")
                    leaf_stmt = readers1("leaf_stmt")
                    check_commandinfifthlevel(leaf_stmt)

                ElseIf readers1("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then
                    cmd_status = "Command Not Found"
                ElseIf readers1("nextlevel") = False And UBound(cmd_typed_split) = 4 Then

                    ' Word 4 is last and its row has no children, so the same edit-on-leaf rule as
                    ' at the first level applies; here a failed rename check clears
                    ' statementpathcheck without returning early.
                    If cmd_typed_split(0) = "edit" And readers1("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)
                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next

                        find_rout_vbles(query_string)
                        currentdevice = cmd_typed_split(1) & " " & cmd_typed_split(2)
                        If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                            currentdevice = currentdevice & " " & cmd_typed_split(3)
                        End If

                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, currentdevice, cmd_typed_split(4)) = False Then
                                statementpathcheck = False
                            End If
                        Else
                            config_modify(routvbles, currentdevice, cmd_typed_split(4))

                        End If
                    End If
                ElseIf readers1("nextlevel") = True And UBound(cmd_typed_split) = 4 Then
                    ' The row has children but no word follows, so after Incomplete Command is set
                    ' as the default, checkfor_endcommandin_fifthlevel gets the leaf and
                    ' same-hierarchy flags to decide whether the statement may end.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = readers1("leaf_stmt")
                    rowsfound = readers1("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fifthlevel(leaf_stmt, rowsfound)
                End If
                readers1.Close()
            End If
        Else
            ' edit below a leaf statement is refused before any query runs.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Matches word 9 against commands9 children of the chain cmdindex(1) to cmdindex(8), following
    ''' the same steps as the fourth level.
    ''' </summary>
    Private Sub check_commandinninethlevel(leaf_stmt As Boolean)
        Dim index_no As Integer
        Dim search_cmd As String
        Dim query_string As String
        Dim cmd As OleDb.OleDbCommand
        Dim readers1 As OleDbDataReader
        Dim i As Integer
        Dim rowsfound As Boolean
        Dim currentdevice As String
        search_cmd = Replace(cmd_typed_split(9), "'", "''") & "%"
        cmd_status = "Command Not Found"
        index_no = 0
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Eight nested IN clauses tie the commands9 row to the full chain of indexes stored by
            ' levels 1 to 8.
            query_string = "SELECT * From commands9 WHERE commands9.command like '" & search_cmd & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            cmd = New OleDbCommand(query_string, con)
            'Store the values returned from the query in reader1
            readers1 = cmd.ExecuteReader
            While readers1.Read = True
                index_no = index_no + 1
            End While
            readers1.Close()
            If index_no = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_ninethlevel()
            ElseIf index_no >= 2 Then
                cmd_status = "Ambigiuos Command"

                Exit Sub
            ElseIf index_no = 1 Then
                cmd_status = ""
                cmd = New OleDbCommand(query_string, con)
                'Store the values returned from the query in reader1
                readers1 = cmd.ExecuteReader
                readers1.Read()
                commands(8) = readers1("command")
                cmd_smae_hier(8) = readers1("nextcmd_same_hierarchy")
                blnLeafStmt(8) = readers1("leaf_stmt")
                cmdindex(9) = readers1("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)

                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(query_string)
                ' Words 1 to 7 form the path, and word 8 is added when the level-7 row continues
                ' in the same hierarchy or the level-8 row is not a leaf.
                currentdevice = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                    currentdevice = currentdevice & " " & cmd_typed_split(8)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, currentdevice, cmd_typed_split(9)) = False Then
                        statementpathcheck = False
                        readers1.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, currentdevice, cmd_typed_split(9))
                End If

                ' With more words and children, only cmdindex(9) and leaf_stmt are updated. No
                ' further level is called from here, so cmd_status keeps the empty value set on
                ' the match.
                If readers1("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmdindex(9) = readers1("cmd_index")
                    leaf_stmt = readers1("leaf_stmt")

                ElseIf readers1("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then
                    cmd_status = "Command Not Found"
                ElseIf readers1("nextlevel") = False And UBound(cmd_typed_split) = 9 Then

                    If cmd_typed_split(0) = "edit" And readers1("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""

                        ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next

                        find_rout_vbles(query_string)
                        currentdevice = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                        If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                            currentdevice = currentdevice & " " & cmd_typed_split(8)
                        End If

                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, currentdevice, cmd_typed_split(9)) = False Then
                                statementpathcheck = False
                            End If
                        Else
                            config_modify(routvbles, currentdevice, cmd_typed_split(9))

                        End If
                    End If


                ElseIf readers1("nextlevel") = True And UBound(cmd_typed_split) = 9 Then
                    ' As at the fourth level, checkfor_endcommandin_tenthlevel decides whether a
                    ' row with children may end the statement at word 9.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = readers1("leaf_stmt")
                    rowsfound = readers1("nextcmd_same_hierarchy")
                    checkfor_endcommandin_tenthlevel(leaf_stmt, rowsfound)

                End If
                readers1.Close()

            End If
        Else
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub

End Class
