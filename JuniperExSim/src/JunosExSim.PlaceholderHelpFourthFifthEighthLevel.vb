' Resolves angle-bracket placeholder tokens typed at the fourth, fifth and eighth levels of the
' simulated command tree, looking them up in the per-level tables commands4, commands5 and
' commands8 over the shared connection modsim.con. Each routine selects rows whose command starts
' with "<" and whose parent chain matches the cmd_index values already stored in cmdindex, then
' asks identfier_syntax_validate whether the typed word fits that placeholder. A match records the
' row's cmd_index in cmdindex and hands off to the next level's routine, or adds lines to the
' shared cmd_help text. The cmdindex entries for all earlier levels must therefore be filled
' before any of these routines runs. The paired variants with and without "_withoutspace" differ
' once the placeholder is the last typed word: the first kind delegates to a next-level help
' builder or adds "carriage return", while the second lists the placeholder row with its
' description.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Checks the fourth typed word, cmd_typed_split(3), against fourth-level placeholders and
    ''' returns the fifth-level result when the command goes deeper. If no row validates, or the
    ''' matched row ends the branch, the function returns its default Nothing.
    ''' </summary>
    Private Function anglebrac_checkfor_fourthlevel() As String
        Dim openbrace As String = "<%"
        ' The nested IN subqueries walk the tree upward: a commands4 row qualifies only if its ref
        ' is the commands3 row cmdindex(2), whose ref is the commands2 row cmdindex(1), whose ref
        ' is the commands1 row cmdindex(0). Unlike the help routines below, this chain is keyed
        ' from cmdindex(0).
        Dim cmd As New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & openbrace & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()
        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(3)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                ' With at least four words, a further word follows the placeholder, so the fifth
                ' level must be checked. cmd_status is set to "Command Not Found" before that
                ' check runs.
                If ((cmdreader("nextlevel") = True) And (cmd_typed_words >= 4)) Then
                    cmdindex(3) = cmdreader(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_fourthlevel = check_commandin_fifthlevel()
                End If
                ' A placeholder with no next level ends the search, and no value is assigned in
                ' this case.
                If ((cmdreader("nextlevel") = False) And (cmd_typed_words >= 3)) Then
                    Exit While
                End If
                ' This case cannot overlap the first one, because it needs exactly three words
                ' where the first needs four or more.
                If ((cmdreader("nextlevel") = True) And (cmd_typed_words = 3)) Then
                    cmdindex(3) = cmdreader(0)
                    ' The reader is closed here because Return skips the Close at the end of the
                    ' function.
                    cmdreader.Close()
                    Return check_nextcommandin_fifthlevel()
                End If
                ' Only the first validated placeholder row is considered; any later rows are never
                ' read.
                Exit While

            End If
        End While
        cmdreader.Close()
    End Function

    ''' <summary>
    ''' Builds help for the word at cmd_typed_split(8) against eighth-level placeholders chained
    ''' through cmdindex(7) down to cmdindex(1). There is no Exit While after a descent, so every
    ''' validated row that reaches the last branch recurses into the ninth level.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineighthlevel(ByVal cmd_typed As String)
        Dim openbrace As String = "<%"
        Dim cmd As New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & openbrace & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()
        Dim help As String = ""
        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(8)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                ' commands(k-1) keeps the typed word that matched level k, so the eighth level
                ' writes slot 7.
                commands(7) = cmd_typed_split(8)
                Dim leaf_stmt As Boolean
                Dim nextcmd_same_hierarchy As Boolean

                ' A row with no next level cannot accept the extra words when UBound is 9 or more,
                ' so the search stops with cmd_help untouched.
                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) >= 9)) Then
                    Exit While
                End If
                ' When the placeholder is the last word, cmd_help is replaced, not appended to, by
                ' the next-level help text, which is built from the row's leaf_stmt and
                ' nextcmd_same_hierarchy flags.
                If ((cmdreader("nextlevel") = True) And (UBound(cmd_typed_split) = 8)) Then
                    cmdindex(8) = cmdreader("cmd_index")
                    leaf_stmt = cmdreader("leaf_stmt")
                    nextcmd_same_hierarchy = cmdreader("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)

                    Exit While
                End If
                ' A terminal placeholder as the last word offers only the Enter option, shown as a
                ' "carriage return" line.
                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) = 8)) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & help
                    Exit While

                End If

                ' This point is reached only when UBound is above 8 and the row has a next level,
                ' so help for the following word is built at the ninth level.
                If (cmdreader("nextlevel") = True) Then
                    cmdindex(8) = cmdreader("cmd_index")
                    leaf_stmt = cmdreader("leaf_stmt")
                    check_help_commandinninethlevel(cmd_typed, leaf_stmt)
                End If

            End If
        End While
        cmdreader.Close()
    End Sub

    ''' <summary>
    ''' Lists the eighth-level placeholder rows that validate against cmd_typed_split(8). There is
    ''' no Exit While, so every validated row either descends or adds its own help line.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
        Dim openbrace As String = "<%"
        Dim cmd As New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & openbrace & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()

        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(8)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                commands(7) = cmd_typed_split(8)

                ' Further words remain, so the ninth-level listing runs with this row's leaf_stmt
                ' flag.
                If ((cmdreader("nextlevel") = True) And (UBound(cmd_typed_split) > 8)) Then
                    cmdindex(8) = cmdreader("cmd_index")
                    check_help_commandinninethlevel_withoutspace(cmdreader("leaf_stmt"))
                End If

                ' Rows are listed only when the placeholder is the last word. Leaf rows are hidden
                ' only for commands whose first word is "edit". AndAlso skips the leaf_stmt read
                ' when the word count differs.
                If ((UBound(cmd_typed_split) = 8) AndAlso ((cmdreader("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                    ' The "end_cmd" row stands for ending the command here and is displayed as
                    ' "carriage return".
                    If cmdreader("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbCrLf & "carriage return"

                    Else
                        cmd_help = cmd_help & vbCrLf & cmdreader("command")
                    End If

                    ' The description column is padded from the raw command text. For example,
                    ' "<name>" (6 characters) gets 34 spaces, while "end_cmd" gets 33 spaces after
                    ' the 15-character "carriage return". Space raises an ArgumentException if a
                    ' command exceeds 40 characters.
                    cmd_help = cmd_help & Space(40 - Len(cmdreader("command"))) & cmdreader("command_desc")

                End If

                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) > 8)) Then

                End If

            End If
        End While
        cmdreader.Close()
    End Sub

    ''' <summary>
    ''' This routine repeats the eighth-level help logic for the fifth typed-word slot,
    ''' cmd_typed_split(5). It chains through cmdindex(4) down to cmdindex(1) and descends to the
    ''' sixth level.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel(ByVal cmd_typed As String)
        Dim openbrace As String = "<%"
        Dim cmd As New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & openbrace & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) ", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()
        Dim help As String = ""
        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(5)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                ' Records the typed word in commands(4), following the same slot rule as the other
                ' levels.
                commands(4) = cmd_typed_split(5)
                Dim leaf_stmt As Boolean
                Dim nextcmd_same_hierarchy As Boolean

                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) >= 6)) Then
                    Exit While
                End If
                If ((cmdreader("nextlevel") = True) And (UBound(cmd_typed_split) = 5)) Then
                    cmdindex(5) = cmdreader("cmd_index")
                    leaf_stmt = cmdreader("leaf_stmt")
                    nextcmd_same_hierarchy = cmdreader("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)

                    Exit While
                End If
                ' With exactly five as UBound and no next level, only the "carriage return" line
                ' is added.
                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) = 5)) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & help
                    Exit While

                End If

                ' Every validated row that reaches this point descends, because this loop has no
                ' Exit While after the call.
                If (cmdreader("nextlevel") = True) Then
                    cmdindex(5) = cmdreader("cmd_index")
                    leaf_stmt = cmdreader("leaf_stmt")
                    check_help_commandinsixthlevel(cmd_typed, leaf_stmt)
                End If

            End If
        End While
        cmdreader.Close()
    End Sub

    ''' <summary>
    ''' Lists fifth-level placeholder help or descends to the sixth level. It stops at the first
    ''' validated row, so at most one placeholder row is listed.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
        Dim openbrace As String = "<%"
        Dim cmd As New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & openbrace & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) ", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()

        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(5)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                commands(4) = cmd_typed_split(5)

                If ((cmdreader("nextlevel") = True) And (UBound(cmd_typed_split) > 5)) Then
                    cmdindex(5) = cmdreader("cmd_index")
                    check_help_commandinsixthlevel_withoutspace(cmdreader("leaf_stmt"))
                End If

                ' The same filter and 40-column layout as the eighth-level listing apply, keyed on
                ' UBound = 5.
                If ((UBound(cmd_typed_split) = 5) AndAlso ((cmdreader("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                    If cmdreader("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbCrLf & "carriage return"
                    Else
                        cmd_help = cmd_help & vbCrLf & cmdreader("command")
                    End If

                    cmd_help = cmd_help & Space(40 - Len(cmdreader("command"))) & cmdreader("command_desc")

                End If

                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) > 5)) Then

                End If

                ' Leaves after the first row that validates. Rows that fail
                ' identfier_syntax_validate keep the loop going.
                Exit While

            End If
        End While
        cmdreader.Close()
    End Sub

    ''' <summary>
    ''' Fourth-level counterpart of the help routine for cmd_typed_split(4), filtered by the parent
    ''' chain cmdindex(3), cmdindex(2) and cmdindex(1). A deeper word hands off to
    ''' check_help_commandinfifthlevel after storing cmdindex(4).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel(ByVal cmd_typed As String)

        Dim openbrace As String = "<%"
        Dim cmd As New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & openbrace & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) ", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()
        Dim help As String = ""
        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(4)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                commands(3) = cmd_typed_split(4)
                Dim leaf_stmt As Boolean
                Dim nextcmd_same_hierarchy As Boolean

                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) >= 5)) Then
                    Exit While
                End If
                If ((cmdreader("nextlevel") = True) And (UBound(cmd_typed_split) = 4)) Then
                    cmdindex(4) = cmdreader("cmd_index")
                    leaf_stmt = cmdreader("leaf_stmt")
                    nextcmd_same_hierarchy = cmdreader("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)

                    Exit While
                End If
                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) = 4)) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & help
                    Exit While

                End If

                If (cmdreader("nextlevel") = True) Then
                    cmdindex(4) = cmdreader("cmd_index")
                    leaf_stmt = cmdreader("leaf_stmt")
                    check_help_commandinfifthlevel(cmd_typed, leaf_stmt)
                End If

            End If
        End While
        cmdreader.Close()

    End Sub

    ''' <summary>
    ''' Fourth-level listing variant: it descends to the fifth level when words follow the
    ''' placeholder, or lists the placeholder row when it is the last word.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()

        Dim openbrace As String = "<%"
        Dim cmd As New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & openbrace & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) ", modsim.con)
        Dim cmdreader As OleDbDataReader = cmd.ExecuteReader()

        While cmdreader.Read()
            Dim vvd As String = cmdreader.Item("command")
            Dim vvc As String = cmd_typed_split(4)
            Dim viv As Boolean = identfier_syntax_validate(vvd, vvc)
            If viv = True Then
                commands(3) = cmd_typed_split(4)

                If ((cmdreader("nextlevel") = True) And (UBound(cmd_typed_split) > 4)) Then
                    cmdindex(4) = cmdreader("cmd_index")
                    check_help_commandinfifthlevel_withoutspace(cmdreader("leaf_stmt"))
                End If

                If ((UBound(cmd_typed_split) = 4) AndAlso ((cmdreader("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                    If cmdreader("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbCrLf & "carriage return"

                    Else
                        cmd_help = cmd_help & vbCrLf & cmdreader("command")
                    End If

                    cmd_help = cmd_help & Space(40 - Len(cmdreader("command"))) & cmdreader("command_desc")

                End If

                If ((cmdreader("nextlevel") = False) And (UBound(cmd_typed_split) > 4)) Then

                End If

                ' As at the fifth level, only the first validated placeholder row contributes, so
                ' later matching rows add nothing to cmd_help.
                Exit While

            End If
        End While
        cmdreader.Close()

    End Sub
End Class
