' Checks the typed configuration words at the second and seventh levels of the command tree
' against the commands2 to commands7 tables, through the shared OleDb connection in modsim.con. At
' each level the word is matched by prefix and the matches are counted. No match goes to the
' angle-bracket checks, several matches make the command ambiguous, and one match is read back
' into the per-level arrays. A matched word then either passes control to the next level or ends
' the command there. The outcome is left in cmd_status, where an empty string means accepted. The
' cmdindex entries for earlier levels must already be set, because every query filters on them.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.Common
Partial Public Class JunosExSim
    Inherits UserControl

#Region "check for commands in 2 level"
    ''' <summary>
    ''' Resolves cmd_typed_split(2), the word after the verb and the first-level word. It is matched
    ''' only among the commands2 rows whose ref is the first-level cmd_index already stored in
    ''' cmdindex(1).
    ''' </summary>
    Private Sub check_commandinsecondlevel()
        Dim blnleafstmt, blnnextcmd As Boolean
        ' Despite its name, this holds the same second-level token that is used in the query
        ' below.
        Dim cmd_1stlevel As String = cmd_typed_split(2)
        Dim cfg_statement As String
        ' Single quotes are doubled so the token stays inside the SQL literal, and "%" is appended
        ' so the word matches as a prefix. For example, "ri" becomes "ri%".
        Dim cmd_2ndlevel As String = Replace(cmd_typed_split(2), "'", "''") & "%"
        Dim sql_search As String = "SELECT * From commands2 WHERE commands2.command like '" & cmd_2ndlevel & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand(sql_search, modsim.con)
        Dim rdr As OleDbDataReader
        rdr = cmd.ExecuteReader()
        Dim icount As Integer = 0
        ' The reader is only counted here, so the unique row must be fetched again with a second
        ' query.
        While rdr.Read() = True
            icount = icount + 1
        End While
        rdr.Close()
        If icount = 0 Then
            '  did not find match for second level, now check if it is has <xyz> anglebrackets
            checkfor_anglebracfor_seclevel()
        ElseIf icount >= 2 Then
            'in this case if there is option of <xyz> then we have to consider both path , for example
            'for level 2 if the command is 'set routing-instances<Inst-name>'
            ' then if search does not bring up exact match for routing-instance then extact command ambigious
            If cmd_1stlevel = "rip" Or cmd_1stlevel = "ospf" Then
                ' The typed word is exactly "rip" or "ospf". Because "rip%" matches every command
                ' that starts with rip, the exact-match query is tried before reporting an
                ' ambiguous command.
                condcheckfor_ambiguscommand_seclevel()
                Return
            Else
                cmd_status = "Ambigiuos Command"
                Return
            End If
        ElseIf icount = 1 Then

            ' Re-runs the same query, because the counting loop above has already used up the
            ' first reader.
            cmd = New OleDbCommand(sql_search, modsim.con)
            rdr = cmd.ExecuteReader()
            rdr.Read()
            cmd_status = ""
            ' The per-level arrays commands, cmd_smae_hier and blnLeafStmt are indexed one below
            ' the level, so level 2 fills slot 1. cmdindex uses the level number itself.
            commands(1) = rdr.Item("command")
            cmd_smae_hier(1) = rdr.Item("nextcmd_same_hierarchy")
            Me.blnLeafStmt(1) = rdr.Item("leaf_stmt")
            cmdindex(2) = rdr.Item("cmd_index")
            ' The row values are copied into locals before the reader is closed, because the later
            ' branches still need them.
            Dim row_nextlevel As Object = rdr.Item("nextlevel")
            Dim row_leaf As Object = rdr.Item("leaf_stmt")
            Dim row_nextcmd As Object = rdr.Item("nextcmd_same_hierarchy")
            Dim row_index As Object = rdr.Item("cmd_index")
            rdr.Close()
            ' Passes level slot 1 so that ChkForHieriarchy works on the flags just stored for this
            ' word.
            Call ChkForHieriarchy(cmd_smae_hier(1), Me.blnLeafStmt(1), 1)
            ' Empties routvbles before find_rout_vbles refills it from this level's query, so
            ' values from an earlier command do not carry over.
            For incrvbles As Integer = 0 To UBound(routvbles)
                routvbles(incrvbles) = ""
            Next
            Call find_rout_vbles(sql_search)


            Dim cfg_path As String = ""
            ' For rename and annotate, config_rename_check must succeed. A False result clears
            ' statementpathcheck and stops all further level checks. Every other verb updates the
            ' configuration through config_modify.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, cfg_path, cmd_typed_split(2)) = False Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else
                config_modify(routvbles, cfg_path, cmd_typed_split(2))
            End If

            ' UBound(cmd_typed_split) > 2 means more words follow, so for tokens "set a b c" the
            ' third-level check takes over. nextlevel tells whether the tree allows a deeper word
            ' at all.
            If row_nextlevel = True And UBound(cmd_typed_split) > 2 Then
                cmdindex(2) = row_index
                blnleafstmt = row_leaf
                Call check_commandinthirdlevel(blnleafstmt)
            ElseIf row_nextlevel = False And UBound(cmd_typed_split) >= 3 Then
                cmd_status = "Command Not Found"
            ElseIf row_nextlevel = False And UBound(cmd_typed_split) = 2 Then
                ' With edit, the command must move into a hierarchy. A leaf statement has nothing
                ' to move into, so it is rejected here.
                If cmd_typed_split(0) = "edit" And row_leaf = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                    Exit Sub
                Else
                    ' Adds a statement only when the previous level is not a leaf. If that level
                    ' shares its hierarchy flag, the path joins both stored command words,
                    ' otherwise it is the first-level word alone. When blnLeafStmt(0) is True, no
                    ' statement is added.
                    cmd_status = ""
                    'check if prevcommand or nextcommand or current command as same hierarchy
                    If cmd_smae_hier(0) = True And Me.blnLeafStmt(0) = False Then

                        cfg_statement = ""
                        cfg_path = commands(0) & " " & commands(1)
                        Call AddStatement(cfg_statement, cfg_path)

                    ElseIf cmd_smae_hier(0) = False And Me.blnLeafStmt(0) = False Then
                        cfg_statement = ""
                        cfg_path = commands(0)
                        Call AddStatement(cfg_statement, cfg_path)
                    End If

                    ' The variables are rebuilt from the same query, and cfg_path is reset below,
                    ' so the second configuration call gets an empty path and not the one given to
                    ' AddStatement.
                    For incrvbles As Integer = 0 To UBound(routvbles)
                        routvbles(incrvbles) = ""
                    Next
                    Call find_rout_vbles(sql_search)


                    cfg_path = ""
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, cfg_path, cmd_typed_split(2)) = False Then
                            statementpathcheck = False
                            Exit Sub
                        Else

                        End If
                    Else
                        config_modify(routvbles, cfg_path, cmd_typed_split(2))
                    End If


                End If
            ElseIf row_nextlevel = True And UBound(cmd_typed_split) = 2 Then
                ' The command ends exactly at this word but the tree allows more levels. The
                ' third-level end check decides from the leaf flag and the same-hierarchy flag
                ' whether that is acceptable.
                blnleafstmt = row_leaf
                blnnextcmd = row_nextcmd
                Call checkfor_endcommandin_thirdlevel(blnleafstmt, blnnextcmd)
            End If
        End If
    End Sub
    ''' <summary>check for command if options in second level is <xxx> 
    '''</summary>
    Private Sub condcheckfor_ambiguscommand_seclevel()
        ' Uses an exact equality match in place of the prefix match, then follows the same steps
        ' as the single-match branch of check_commandinsecondlevel. It fills the same array slots,
        ' uses the same rename and annotate handling, and takes the same next-level decisions.
        Dim blnleafstmt, blnnextcmd As Boolean
        Dim cfg_statement As String
        Dim cmd_2ndlevel As String = Replace(cmd_typed_split(2), "'", "''")
        ' Without the "%" suffix, only a commands2 row whose command equals the typed word is
        ' returned, under the same first-level parent.
        Dim sql_search As String = "SELECT * From commands2 WHERE commands2.command = '" & cmd_2ndlevel & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand(sql_search, modsim.con)
        Dim rdr As OleDbDataReader
        rdr = cmd.ExecuteReader()
        ' The first returned row is used directly, with no count, on the assumption that the exact
        ' word exists once under this parent.
        rdr.Read()
        cmd_status = ""
        commands(1) = rdr.Item("command")
        cmd_smae_hier(1) = rdr.Item("nextcmd_same_hierarchy")
        Me.blnLeafStmt(1) = rdr.Item("leaf_stmt")
        cmdindex(2) = rdr.Item("cmd_index")
        Dim row_nextlevel As Object = rdr.Item("nextlevel")
        Dim row_leaf As Object = rdr.Item("leaf_stmt")
        Dim row_nextcmd As Object = rdr.Item("nextcmd_same_hierarchy")
        Dim row_index As Object = rdr.Item("cmd_index")
        rdr.Close()
        Call ChkForHieriarchy(cmd_smae_hier(1), Me.blnLeafStmt(1), 1)
        For incrvbles As Integer = 0 To UBound(routvbles)
            routvbles(incrvbles) = ""
        Next
        Call find_rout_vbles(sql_search)
        Dim cfg_path As String = ""
        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
            If config_rename_check(routvbles, cfg_path, cmd_typed_split(2)) = False Then
                statementpathcheck = False
                Exit Sub
            End If
        Else
            config_modify(routvbles, cfg_path, cmd_typed_split(2))
        End If
        If row_nextlevel = True And UBound(cmd_typed_split) > 2 Then
            cmdindex(2) = row_index
            blnleafstmt = row_leaf
            Call check_commandinthirdlevel(blnleafstmt)
        ElseIf row_nextlevel = False And UBound(cmd_typed_split) >= 3 Then
            cmd_status = "Command Not Found"
        ElseIf row_nextlevel = False And UBound(cmd_typed_split) = 2 Then
            If cmd_typed_split(0) = "edit" And row_leaf = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
                Exit Sub
            Else
                cmd_status = ""
                'check if prevcommand or nextcommand or current command as same hierarchy
                If cmd_smae_hier(0) = True And Me.blnLeafStmt(0) = False Then

                    cfg_statement = ""
                    cfg_path = commands(0) & " " & commands(1)
                    Call AddStatement(cfg_statement, cfg_path)

                ElseIf cmd_smae_hier(0) = False And Me.blnLeafStmt(0) = False Then
                    cfg_statement = ""
                    cfg_path = commands(0)
                    Call AddStatement(cfg_statement, cfg_path)
                End If

                For incrvbles As Integer = 0 To UBound(routvbles)
                    routvbles(incrvbles) = ""
                Next
                Call find_rout_vbles(sql_search)


                cfg_path = ""
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, cfg_path, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, cfg_path, cmd_typed_split(2))
                End If
            End If
        ElseIf row_nextlevel = True And UBound(cmd_typed_split) = 2 Then
            blnleafstmt = row_leaf
            blnnextcmd = row_nextcmd
            Call checkfor_endcommandin_thirdlevel(blnleafstmt, blnnextcmd)
        End If
    End Sub

#End Region
#Region "check for commands in 7 level"
    ''' <summary>
    ''' Resolves cmd_typed_split(7). The leaf_stmt argument is the leaf flag of the sixth-level
    ''' match, and it decides whether an edit may continue into this level.
    ''' </summary>
    Private Sub check_commandinseventhlevel(ByVal leaf_stmt As Boolean)
        Dim blnnextcmd As Boolean

        ' Quote-doubling and the "%" prefix match are applied as at level two. The cmdindex values
        ' are inserted into the query as they stand.
        Dim cmd_seventhlevel As String = Replace(cmd_typed_split(7), "'", "''") & "%"
        ' Each nested subquery ties one level to its parent through ref and the stored cmdindex. A
        ' seventh-level word is therefore found only under the exact chain of levels one to six
        ' already matched.
        Dim sql_search As String = "SELECT * From commands7 WHERE commands7.command like '" & cmd_seventhlevel & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim icount As Integer = 0
        ' This status stays in place when the edit guard below refuses the command. The other
        ' outcomes overwrite it.
        cmd_status = "Command Not Found"
        ' An edit whose sixth-level match is a leaf cannot go deeper, so only the else branch runs
        ' for that case.
        If leaf_stmt = False Or (cmd_typed_split(0) <> "edit") Then
            cmd = New OleDbCommand(sql_search, modsim.con)
            rdr = cmd.ExecuteReader()
            While rdr.Read() = True
                icount = icount + 1
            End While
            rdr.Close()
            If icount = 0 Then
                '  did not find match for seventh level, now check if it is has <xyz> anglebrackets
                cmd_status = "syntax error, expecting <identifier>."
                ' The status is set first, so it is the one reported unless the angle-bracket
                ' check changes it. Unlike level two, several matches here are always ambiguous,
                ' with no exact-word retry.
                checkfor_anglebracfor_seventhlevel()
            ElseIf icount >= 2 Then
                cmd_status = "Ambigiuos Command"
                Return


            ElseIf icount = 1 Then
                Dim cfg_path As String
                cmd_status = ""
                ' Runs the query again to read the single matching row, because the count loop has
                ' already used up the first reader.
                cmd = New OleDbCommand(sql_search, modsim.con)
                rdr = cmd.ExecuteReader()
                rdr.Read()
                ' Following the one-below indexing, level 7 fills slot 6 of commands,
                ' cmd_smae_hier and blnLeafStmt, and fills cmdindex(7).
                commands(6) = rdr.Item("command")
                cmd_smae_hier(6) = rdr.Item("nextcmd_same_hierarchy")
                blnLeafStmt(6) = rdr.Item("leaf_stmt")
                cmdindex(7) = rdr.Item("cmd_index")
                Dim row_nextlevel As Object = rdr.Item("nextlevel")
                Dim row_leaf As Object = rdr.Item("leaf_stmt")
                Dim row_nextcmd As Object = rdr.Item("nextcmd_same_hierarchy")
                Dim row_index As Object = rdr.Item("cmd_index")
                rdr.Close()
                Call ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                For incrvbles As Integer = 0 To UBound(routvbles)
                    routvbles(incrvbles) = ""
                Next
                Call find_rout_vbles(sql_search)

                'call routine for storing static routes 
                cfg_path = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)

                ' The path always holds typed words 1 to 5. Word 6 is added when level 5's
                ' same-hierarchy flag is set or level 6 is not a leaf. For tokens "set a b c d e f
                ' g", this gives "a b c d e" or "a b c d e f", and "g" is passed to the
                ' configuration call as the value.
                If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                    cfg_path = cfg_path & " " & cmd_typed_split(6)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, cfg_path, cmd_typed_split(7)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, cfg_path, cmd_typed_split(7))
                End If

                ' For example, tokens up to index 8 go on to the eighth-level check. Extra words
                ' under a row that has no next level are reported as not found.
                If row_nextlevel = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = row_index
                    leaf_stmt = row_leaf
                    Call check_commandineigthlevel(leaf_stmt)
                ElseIf row_nextlevel = False And UBound(cmd_typed_split) >= 8 Then
                    cmd_status = "Command Not Found"
                ElseIf row_nextlevel = False And UBound(cmd_typed_split) = 7 Then
                    ' Unlike level two, no AddStatement call is made here. The hierarchy check is
                    ' repeated, and then the routing variables and the path are rebuilt exactly as
                    ' above before the configuration call is made again.
                    If cmd_typed_split(0) = "edit" And row_leaf = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                        Exit Sub
                    Else
                        cmd_status = ""
                        'check if prevcommand or nextcommand or current command as same hierarchy
                        Call ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)

                        For incrvbles As Integer = 0 To UBound(routvbles)
                            routvbles(incrvbles) = ""
                        Next
                        Call find_rout_vbles(sql_search)


                        'call routine for storing static routes 
                        cfg_path = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)

                        If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                            cfg_path = cfg_path & " " & cmd_typed_split(6)
                        End If

                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, cfg_path, cmd_typed_split(7)) = False Then
                                statementpathcheck = False
                                Exit Sub
                            Else

                            End If
                        Else
                            config_modify(routvbles, cfg_path, cmd_typed_split(7))
                        End If
                    End If
                ElseIf row_nextlevel = True And UBound(cmd_typed_split) = 7 Then
                    ' The status is set before the eighth-level end check, so "Incomplete Command"
                    ' remains unless that check replaces it. The parameter is ByVal, so
                    ' reassigning leaf_stmt changes only this call's copy.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = row_leaf
                    blnnextcmd = row_nextcmd
                    Call checkfor_endcommandin_eighthlevel(leaf_stmt, blnnextcmd)
                End If
            End If

        Else
            ' Reached only by edit when the sixth-level match is a leaf, because nothing below a
            ' leaf can be entered.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub

#End Region
End Class
