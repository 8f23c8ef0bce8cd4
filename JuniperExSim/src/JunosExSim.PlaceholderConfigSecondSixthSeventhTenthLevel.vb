' Resolves a placeholder token, such as an identifier, in a typed configuration command at the
' second, sixth, seventh or tenth level of the command tree. Each method reads the rows of table
' commandsN whose command starts with "<". A nested chain of ref/cmd_index subqueries limits those
' rows to the entries already chosen at lower levels and stored in cmdindex. A row that accepts
' the typed token records it in the shared arrays commands, cmd_smae_hier and blnLeafStmt, then
' updates the simulated configuration through config_modify or config_rename_check. It then
' reports the command as incomplete or complete in cmd_status, or hands control to the next
' level's checker. Callers must fill cmd_typed_split, with the verb at index 0 and level n's token
' at index n, and fill cmdindex up to the previous level before calling.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports System.Threading.Thread
Imports System.Windows.Forms

Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Handles a placeholder at level two, the token at cmd_typed_split(2), under the level-one
    ''' entry cmdindex(1). Unlike the deeper levels, it builds an empty route statement. When this
    ''' token ends the input, it checks commands3 for an end_cmd child itself instead of calling a
    ''' separate end-command checker.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seclevel()
        Dim command As String
        Dim cmd_str As String
        Dim anglebrac As String
        Dim objcmd As System.Data.OleDb.OleDbCommand
        Dim ObjdbRead, objrdr2 As OleDbDataReader
        Dim cmdtyped As String
        Dim endcmd As String
        Dim lastcmd_lvl As String
        Dim blnIncompcmd As Boolean
        Dim cmdvalid As Boolean
        Dim routstmt As String
        Dim i, f As Integer

        endcmd = "end_cmd"
        ' LIKE pattern matching any level-one command that starts with the first typed token, e.g.
        ' "interfaces" becomes "interfaces%"; it is used only in the end_cmd lookup.
        lastcmd_lvl = cmd_typed_split(1) & "%"
        ' Default result: it remains only if no placeholder row accepts the typed token, or if a
        ' valid row leaves the loop without resetting the status.
        cmd_status = "syntax error, expecting <identifier>."
        anglebrac = "<%"

        ' Selects every level-two row whose command begins with "<", i.e. a placeholder, limited
        ' to children of the level-one entry already matched; several rows may qualify and each is
        ' tried in turn.
        cmd_str = "SELECT * From commands2 WHERE command like '" & anglebrac & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        objcmd = New System.Data.OleDb.OleDbCommand(cmd_str, con)
        ObjdbRead = objcmd.ExecuteReader
        Do While ObjdbRead.Read()
            command = ObjdbRead("command")
            cmdtyped = cmd_typed_split(2)
            ' The placeholder text from the database decides what form of token is acceptable;
            ' rows that reject the token are skipped without any status change.
            cmdvalid = identfier_syntax_validate(command, cmdtyped)
            If cmdvalid = True Then
                ' Slot 1 of commands, cmd_smae_hier and blnLeafStmt belongs to the level-two
                ' token; deeper levels use slot level minus one, and later route statements read
                ' these slots back.
                commands(1) = cmd_typed_split(2)
                cmd_smae_hier(1) = ObjdbRead("nextcmd_same_hierarchy")
                blnLeafStmt(1) = ObjdbRead("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)

                ' routvbles is shared, so it is cleared before find_rout_vbles refills it from the
                ' query text; values left from an earlier level would otherwise reach the
                ' configuration update.
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next i
                find_rout_vbles(cmd_str)
                routstmt = ""
                ' rename and annotate only check the path; a failed check sets statementpathcheck
                ' to False and leaves at once, closing the reader first. Other verbs write the
                ' token into the configuration.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routstmt, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                        ObjdbRead.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, routstmt, cmd_typed_split(2))
                End If
                ' The placeholder has children and nothing was typed after it (UBound 2 means the
                ' last token is at index 2), so the command is incomplete unless an end_cmd child
                ' lets it stop here.
                If ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) <= 2) Then
                    cmd_status = "Incomplete Command"
                    cmdindex(2) = ObjdbRead("cmd_index")
                    ' cmd_str keeps the pattern as literal text because find_rout_vbles reads it
                    ' below; the command actually executed binds the same pattern through an OleDb
                    ' positional parameter.
                    cmd_str = "SELECT * From commands3 WHERE commands3.command like '" & endcmd & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.command like '" & lastcmd_lvl & "' )) "
                    objcmd = New System.Data.OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & endcmd & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.command like ? )) ", con)
                    objcmd.Parameters.AddWithValue("?", lastcmd_lvl)
                    objrdr2 = objcmd.ExecuteReader
                    ' An end_cmd row means the statement may end at this placeholder, so the
                    ' status is cleared and the configuration is updated again with an empty
                    ' value.
                    If objrdr2.HasRows Then
                        cmd_status = ""
                        For f = 0 To UBound(routvbles)
                            routvbles(f) = ""
                        Next f
                        find_rout_vbles(cmd_str)
                        routstmt = ""
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, routstmt, "") = False Then
                                statementpathcheck = False
                                objrdr2.Close()
                                ObjdbRead.Close()
                                Exit Sub
                            End If
                        Else
                            config_modify(routvbles, routstmt, "")
                        End If
                    ElseIf cmd_typed_split(0) = "edit" And ObjdbRead("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    ElseIf ObjdbRead("nextcmd_same_hierarchy") = False And Not (cmd_typed_split(0) = "set") Then
                        cmd_status = ""
                    End If
                    objrdr2.Close()
                    ' Once this decision is made, no further placeholder rows are considered.
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) >= 3) Then
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) = 2) Then
                    cmd_status = ""
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) > 2) Then
                    cmd_status = ""
                End If
                If ObjdbRead("nextlevel") = True Then
                    cmdindex(2) = ObjdbRead("cmd_index")
                    blnIncompcmd = ObjdbRead("leaf_stmt")
                    check_commandinthirdlevel(blnIncompcmd)
                End If
            End If
        Loop
        ObjdbRead.Close()
    End Sub
    ''' <summary>
    ''' Same pattern for level seven: the token at cmd_typed_split(7) is matched against
    ''' placeholders in commands7 beneath the entries cmdindex(1) to cmdindex(6), with results kept
    ''' in slot 6 of the shared arrays. cmd_status is not preset here, so a failed match leaves the
    ''' caller's value.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seventhlevel()
        Dim command As String
        Dim cmd_str As String
        Dim anglebrac As String
        Dim objcmd As System.Data.OleDb.OleDbCommand
        Dim ObjdbRead As OleDbDataReader
        Dim cmdtyped As String
        Dim blnIncompcmd As Boolean
        Dim cmdvalid As Boolean
        Dim routstmt As String
        Dim i As Integer

        anglebrac = "<%"

        cmd_str = "SELECT * From commands7 WHERE commands7.command like '" & anglebrac & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
        objcmd = New System.Data.OleDb.OleDbCommand(cmd_str, con)
        ObjdbRead = objcmd.ExecuteReader
        Do While ObjdbRead.Read()
            command = ObjdbRead("command")
            cmdtyped = cmd_typed_split(7)
            cmdvalid = identfier_syntax_validate(command, cmdtyped)
            If cmdvalid = True Then
                commands(6) = cmd_typed_split(7)
                cmd_smae_hier(6) = ObjdbRead("nextcmd_same_hierarchy")
                blnLeafStmt(6) = ObjdbRead("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next i
                find_rout_vbles(cmd_str)
                ' The route statement is the configuration path above this token: tokens 1 to 5,
                ' plus token 6 when token 5's row continues the same hierarchy (cmd_smae_hier(4))
                ' or token 6 is not a leaf (blnLeafStmt(5)). For "set a b c d e f <x>" this gives
                ' "a b c d e" or "a b c d e f".
                routstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)

                If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                    routstmt = routstmt & " " & cmd_typed_split(6)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routstmt, cmd_typed_split(7)) = False Then
                        statementpathcheck = False
                        ' Here a failed check leaves through Exit Do, so the reader is closed
                        ' after the loop rather than before exiting.
                        Exit Do
                    End If
                Else
                    config_modify(routvbles, routstmt, cmd_typed_split(7))
                End If
                ' A placeholder with children ends the input, so the status becomes "Incomplete
                ' Command". checkfor_endcommandin_eighthlevel then uses this row's leaf and
                ' same-hierarchy flags to decide whether an end command below lets it stand.
                If ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) <= 7) Then
                    cmd_status = "Incomplete Command"
                    cmdindex(7) = ObjdbRead("cmd_index")
                    blnIncompcmd = ObjdbRead("leaf_stmt")
                    Dim nextcmd_samehier As Boolean
                    nextcmd_samehier = ObjdbRead("nextcmd_same_hierarchy")
                    checkfor_endcommandin_eighthlevel(blnIncompcmd, nextcmd_samehier)
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) >= 8) Then
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) = 7) Then
                    cmd_status = ""
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) > 7) Then
                    cmd_status = ""
                End If
                ' Reached only when more tokens follow: this row's index is stored for the
                ' level-eight query chain, and control descends to the next level.
                If ObjdbRead("nextlevel") = True Then
                    cmdindex(7) = ObjdbRead("cmd_index")
                    blnIncompcmd = ObjdbRead("leaf_stmt")
                    check_commandineigthlevel(blnIncompcmd)
                End If
            End If
        Loop
        ObjdbRead.Close()
    End Sub
    ''' <summary>
    ''' Level-six version: validates cmd_typed_split(6) against commands6 placeholders under
    ''' cmdindex(1) to cmdindex(5) and stores results in slot 5. On a valid match it either hands an
    ''' incomplete command to checkfor_endcommandin_seventhlevel or descends through
    ''' check_commandinseventhlevel.
    ''' </summary>
    Private Sub checkfor_anglebracfor_sixthlevel()
        Dim command As String
        Dim cmd_str As String
        Dim anglebrac As String
        Dim objcmd As System.Data.OleDb.OleDbCommand
        Dim ObjdbRead As OleDbDataReader
        Dim cmdtyped As String
        Dim blnIncompcmd As Boolean
        Dim cmdvalid As Boolean
        Dim routstmt As String
        Dim i As Integer
        Dim nextcmd_samehier As Boolean

        anglebrac = "<%"

        cmd_str = "SELECT * From commands6 WHERE commands6.command like '" & anglebrac & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "
        objcmd = New System.Data.OleDb.OleDbCommand(cmd_str, con)
        ObjdbRead = objcmd.ExecuteReader
        Do While ObjdbRead.Read()
            command = ObjdbRead("command")
            cmdtyped = cmd_typed_split(6)
            cmdvalid = identfier_syntax_validate(command, cmdtyped)
            If cmdvalid = True Then
                commands(5) = cmd_typed_split(6)
                cmd_smae_hier(5) = ObjdbRead("nextcmd_same_hierarchy")
                blnLeafStmt(5) = ObjdbRead("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)


                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next i
                find_rout_vbles(cmd_str)
                ' Path of tokens 1 to 4, with token 5 appended when token 4's row continues the
                ' same hierarchy or token 5 is not a leaf; e.g. "a b c d" becomes "a b c d e".
                routstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)
                If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                    routstmt = routstmt & " " & cmd_typed_split(5)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routstmt, cmd_typed_split(6)) = False Then
                        statementpathcheck = False
                        ObjdbRead.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, routstmt, cmd_typed_split(6))
                End If
                ' UBound of 6 means this placeholder is the last token typed.
                If ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) <= 6) Then
                    cmd_status = "Incomplete Command"
                    cmdindex(6) = ObjdbRead("cmd_index")
                    blnIncompcmd = ObjdbRead("leaf_stmt")
                    nextcmd_samehier = ObjdbRead("nextcmd_same_hierarchy")
                    checkfor_endcommandin_seventhlevel(blnIncompcmd, nextcmd_samehier)
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) >= 7) Then
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) = 6) Then
                    cmd_status = ""
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) > 6) Then
                    cmd_status = ""
                End If
                If ObjdbRead("nextlevel") = True Then
                    cmdindex(6) = ObjdbRead("cmd_index")
                    blnIncompcmd = ObjdbRead("leaf_stmt")
                    check_commandinseventhlevel(blnIncompcmd)
                End If
            End If
        Loop
        ObjdbRead.Close()
    End Sub
    ''' <summary>
    ''' Deepest placeholder check here: validates cmd_typed_split(10) against commands10 under the
    ''' whole chain cmdindex(1) to cmdindex(9). It calls no further level, so every outcome is
    ''' settled in cmd_status.
    ''' </summary>
    Private Sub checkfor_anglebracfor_tenthlevel()
        Dim command As String
        Dim cmd_str As String
        Dim anglebrac As String
        Dim objcmd As System.Data.OleDb.OleDbCommand
        Dim ObjdbRead As OleDbDataReader
        Dim cmdtyped As String
        Dim cmdvalid As Boolean
        Dim routstmt As String
        Dim i As Integer

        anglebrac = "<%"

        ' Nine nested subqueries walk the ref links from level ten back to level one, each pinned
        ' to the index chosen at that level, so only placeholders under the exact path typed so
        ' far are returned.
        cmd_str = "SELECT * From commands10 WHERE commands10.command like '" & anglebrac & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
        objcmd = New System.Data.OleDb.OleDbCommand(cmd_str, con)
        ObjdbRead = objcmd.ExecuteReader
        Do While ObjdbRead.Read()
            command = ObjdbRead("command")
            cmdtyped = cmd_typed_split(10)
            cmdvalid = identfier_syntax_validate(command, cmdtyped)
            If cmdvalid = True Then
                commands(9) = cmd_typed_split(10)
                cmd_smae_hier(9) = ObjdbRead("nextcmd_same_hierarchy")
                blnLeafStmt(9) = ObjdbRead("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)


                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next i
                find_rout_vbles(cmd_str)
                ' Path of tokens 1 to 8, plus token 9 when token 8's row continues the same
                ' hierarchy or token 9 is not a leaf.
                routstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)

                If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                    routstmt = routstmt & " " & cmd_typed_split(9)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routstmt, cmd_typed_split(10)) = False Then
                        statementpathcheck = False
                        ObjdbRead.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, routstmt, cmd_typed_split(10))
                End If

                ' Children exist but nothing follows. edit on a leaf is rejected, and a row with
                ' no same-hierarchy successor clears the status for verbs other than set and
                ' stops. Otherwise "Incomplete Command" stands and the loop keeps reading rows.
                If ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) <= 10) Then
                    cmd_status = "Incomplete Command"

                    If cmd_typed_split(0) = "edit" And ObjdbRead("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    ElseIf ObjdbRead("nextcmd_same_hierarchy") = False And Not (cmd_typed_split(0) = "set") Then
                        cmd_status = ""
                        Exit Do
                    End If
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) >= 11) Then
                    cmd_status = "Command Not Found"
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = False And (UBound(cmd_typed_split) = 10) Then
                    ' Last token and a leaf: the command is complete, except that edit cannot move
                    ' into a leaf.
                    If cmd_typed_split(0) = "edit" And ObjdbRead("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                    End If
                    Exit Do
                ElseIf ObjdbRead("nextlevel") = True And (UBound(cmd_typed_split) > 10) Then
                    cmd_status = ""
                End If
            End If
        Loop
        ObjdbRead.Close()
    End Sub
End Class
