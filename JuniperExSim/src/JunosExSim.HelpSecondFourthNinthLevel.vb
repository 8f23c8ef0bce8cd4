' Builds the help text for a typed command line by matching the word at one depth against that
' depth's command table, then deciding whether to descend, list choices, or stop. Each routine
' reads its word from the shared cmd_typed_split array and limits candidates to children of the
' parents already resolved in cmdindex. It then appends to or replaces the shared cmd_help string.
' When exactly one row matches, it records that row's index so the next-depth routine can query
' its children, and it calls that routine while more words remain. Zero matches go to the
' angle-bracket handler for the same depth. Callers must fill cmdindex for every shallower depth
' first, and con must be open for ExecuteReader to run.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Math
Imports System.Data.OleDb
Imports System.Windows.Forms.ToolStripItem

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl
#Region "Help Command"
    ''' <summary>
    ''' Handles the word at index 4 when help is wanted for what may follow it; leaf_stmt is the
    ''' parent row's flag and gates the whole lookup.
    ''' </summary>
    Private Sub check_help_commandinfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The trailing % turns the LIKE into a prefix match, so an abbreviation finds every
        ' command that starts with it.
        Dim select_cmd As String = cmd_typed_split(4) & "%"
        Dim newcmd As OleDb.OleDbCommand
        Dim result As OleDb.OleDbDataReader
        Dim count As Integer = 0, next_command_sameh As Boolean
        Dim cmd_help2 As String = ""
        Dim query_command As String
        ' The lookup is skipped only when the first word is edit and the parent's leaf_stmt is
        ' True; any other first word runs it whatever leaf_stmt is.
        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            ' Candidates are commands4 rows whose ref points to the row in cmdindex(3), which must
            ' itself hang under cmdindex(2) and cmdindex(1), so the same word under a different
            ' parent path does not match. The parent indexes are written into the SQL text as
            ' quoted LIKE patterns, while the typed word goes through the single ? placeholder.
            query_command = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))"
            newcmd = New OleDb.OleDbCommand(query_command, con)
            ' OleDb binds parameters by position, so the name @command only labels the value for
            ' the ? in the query.
            newcmd.Parameters.AddWithValue("@command", select_cmd)
            result = newcmd.ExecuteReader()
            ' A data reader gives no row count for a SELECT, so the rows are counted in one pass
            ' and the query is run a second time to read the match.
            While result.Read()
                count = count + 1
            End While
            result.Close()
            ' No command starts with the typed word, so the angle-bracket handler for this depth
            ' takes over with the full line.
            If count = 0 Then
                anglebrac_checkfor_helpcmdinfourthlevel(cmd_typed)
            ElseIf count >= 2 Then
                Exit Sub
            ElseIf count = 1 Then
                ' The second run returns the single matching row; its name goes into commands(3)
                ' and its index into cmdindex(4), which the fifth-level query uses as its parent.
                newcmd = New OleDb.OleDbCommand(query_command, con)
                newcmd.Parameters.AddWithValue("@command", select_cmd)
                result = newcmd.ExecuteReader()
                result.Read()
                commands(3) = result("command")
                cmdindex(4) = result("cmd_index")
                ' A UBound above 4 means more words follow, so when this command has children the
                ' search descends. For a line split into six words, UBound is 5 and the
                ' fifth-level routine handles the word at index 5.
                If result("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = result("cmd_index")
                    leaf_stmt = result("leaf_stmt")
                    check_help_commandinfifthlevel(cmd_typed, leaf_stmt)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                    cmd_help = cmd_help & vbCrLf + "carriage return"
                    cmd_help = cmd_help & cmd_help2
                ElseIf result("nextlevel") = True And UBound(cmd_typed_split) = 4 Then
                    leaf_stmt = result("leaf_stmt")
                    next_command_sameh = result("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, next_command_sameh)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) > 4 Then
                End If
                result.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This variant runs when no space follows the typed word: instead of help for the next word,
    ''' it lists the commands that the word at index 4 could still become.
    ''' </summary>
    Private Sub check_help_commandinfourthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim select_cmd As String = cmd_typed_split(4) & "%"
        Dim newcmd As OleDb.OleDbCommand
        Dim result As OleDb.OleDbDataReader
        Dim query_command As String
        Dim count As Integer = 0

        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            query_command = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
            newcmd = New OleDb.OleDbCommand(query_command, con)
            newcmd.Parameters.AddWithValue("@command", select_cmd)
            result = newcmd.ExecuteReader()
            While result.Read()
                count = count + 1
            End While
            result.Close()
            If count = 0 Then
                ' With no prefix match, the angle-bracket handler for this depth is called without
                ' the line and relies on the shared split array.
                anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()
            ElseIf count >= 2 Then
                ' All candidates are listed only when the partial word is the last one typed; an
                ' ambiguous word followed by more words adds nothing.
                If UBound(cmd_typed_split) = 4 Then
                    newcmd = New OleDb.OleDbCommand(query_command, con)
                    newcmd.Parameters.AddWithValue("@command", select_cmd)
                    result = newcmd.ExecuteReader()
                    While result.Read()
                        ' Under edit, rows marked as leaf statements are left out of the listing;
                        ' other first words list every row.
                        If result("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            ' Rows named end_cmd are shown as carriage return instead of their
                            ' stored name.
                            If result("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf + "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & result("command")
                            End If
                            ' Descriptions are aligned by padding to 40 characters, counted from
                            ' the stored name: interface (9 characters) gets 31 spaces. For
                            ' end_cmd the padding is 33 spaces after the 15-character label. A
                            ' stored name longer than 40 makes the count negative, and Space
                            ' rejects that with an exception.
                            cmd_help = cmd_help & Space(40 - Len(result("command"))) & result("command_desc")
                        End If
                    End While
                    result.Close()
                ElseIf UBound(cmd_typed_split) > 4 Then
                End If
            ElseIf count = 1 Then
                newcmd = New OleDb.OleDbCommand(query_command, con)
                newcmd.Parameters.AddWithValue("@command", select_cmd)
                result = newcmd.ExecuteReader()
                result.Read()
                commands(3) = result("command")
                cmdindex(4) = result("cmd_index")
                ' This uses the same descent rule as the spaced variant, but calls the fifth-level
                ' routine that also lists completions.
                If result("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = result("cmd_index")
                    leaf_stmt = result("leaf_stmt")
                    check_help_commandinfifthlevel_withoutspace(leaf_stmt)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) > 4 Then
                ElseIf UBound(cmd_typed_split) = 4 Then
                    If result("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If result("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf + "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & result("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(result("command"))) & result("command_desc")
                    End If
                End If
                result.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This is the ninth-depth counterpart of the fourth-level routine: it reads the word at index
    ''' 9 and descends to the tenth level.
    ''' </summary>
    Private Sub check_help_commandinninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim select_cmd As String = cmd_typed_split(9) & "%"
        Dim newcmd As OleDb.OleDbCommand
        Dim result As OleDb.OleDbDataReader
        Dim count As Integer = 0, next_command_sameh As Boolean
        Dim cmd_help2 As String = ""
        Dim query_command As String
        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            ' The parent chain now runs through eight tables, one per earlier depth, so
            ' cmdindex(1) through cmdindex(8) must all be set.
            query_command = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            newcmd = New OleDb.OleDbCommand(query_command, con)
            newcmd.Parameters.AddWithValue("@command", select_cmd)
            result = newcmd.ExecuteReader()
            While result.Read()
                count = count + 1
            End While
            result.Close()
            If count = 0 Then
                anglebrac_checkfor_helpcmdinninethlevel(cmd_typed)
            ElseIf count >= 2 Then
                Exit Sub
            ElseIf count = 1 Then
                newcmd = New OleDb.OleDbCommand(query_command, con)
                newcmd.Parameters.AddWithValue("@command", select_cmd)
                result = newcmd.ExecuteReader()
                result.Read()
                ' Unlike the fourth-level routine, this one writes neither commands nor
                ' cmdindex(9) unless it descends, so in the other branches cmdindex(9) keeps
                ' whatever value it already held.
                If result("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmdindex(9) = result("cmd_index")
                    leaf_stmt = result("leaf_stmt")
                    check_help_commandintenthlevel(cmd_typed, leaf_stmt)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
                    cmd_help = cmd_help & vbCrLf + "carriage return"
                    cmd_help = cmd_help & cmd_help2
                ElseIf result("nextlevel") = True And UBound(cmd_typed_split) = 9 Then
                    leaf_stmt = result("leaf_stmt")
                    next_command_sameh = result("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, leaf_stmt, next_command_sameh)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
                End If
                result.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This is the completion-listing counterpart at index 9; a unique match is recorded in
    ''' commands(8) and cmdindex(9) before branching.
    ''' </summary>
    Private Sub check_help_commandinninethlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim select_cmd As String = cmd_typed_split(9) & "%"
        Dim newcmd As OleDb.OleDbCommand
        Dim result As OleDb.OleDbDataReader
        Dim count As Integer = 0
        Dim query_command As String
        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            query_command = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            newcmd = New OleDb.OleDbCommand(query_command, con)
            newcmd.Parameters.AddWithValue("@command", select_cmd)
            result = newcmd.ExecuteReader()
            While result.Read()
                count = count + 1
            End While
            result.Close()
            If count = 0 Then
                anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
            ElseIf count >= 2 Then
                ' Candidates are listed only when index 9 holds the last word, using the same edit
                ' filter and 40-column layout as the fourth-level listing.
                If UBound(cmd_typed_split) = 9 Then
                    newcmd = New OleDb.OleDbCommand(query_command, con)
                    newcmd.Parameters.AddWithValue("@command", select_cmd)
                    result = newcmd.ExecuteReader()
                    While result.Read()
                        If result("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If result("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf + "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & result("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(result("command"))) & result("command_desc")
                        End If
                    End While
                    result.Close()
                ElseIf UBound(cmd_typed_split) > 9 Then
                End If
            ElseIf count = 1 Then
                newcmd = New OleDb.OleDbCommand(query_command, con)
                newcmd.Parameters.AddWithValue("@command", select_cmd)
                result = newcmd.ExecuteReader()
                result.Read()
                commands(8) = result("command")
                cmdindex(9) = result("cmd_index")
                If result("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmdindex(9) = result("cmd_index")
                    leaf_stmt = result("leaf_stmt")
                    check_help_commandintenthlevel_withoutspace(leaf_stmt)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
                ElseIf UBound(cmd_typed_split) = 9 Then
                    If result("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If result("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf + "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & result("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(result("command"))) & result("command_desc")
                    End If
                End If
                result.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles the word at index 2, matched against commands2 under the first-level row in
    ''' cmdindex(1). Unlike the deeper routines, it takes no leaf flag and applies no edit filter.
    ''' </summary>
    Private Sub check_help_commandinseclevel(ByVal cmd_typed As String)
        Dim select_cmd As String = cmd_typed_split(2) & "%"
        ' The bare word, without the wildcard, is kept so it can be tested for the two words
        ' allowed to resolve an ambiguous match.
        Dim select_cmd2 As String = cmd_typed_split(2)
        Dim newcmd As OleDb.OleDbCommand
        Dim result As OleDb.OleDbDataReader
        Dim count As Integer = 0, leaf_stmt As Boolean, next_command_sameh As Boolean
        Dim cmd_help2 As String = ""
        Dim query_command2 As String
        query_command2 = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        newcmd = New OleDb.OleDbCommand(query_command2, con)
        newcmd.Parameters.AddWithValue("@command", select_cmd)
        result = newcmd.ExecuteReader()
        While result.Read()
            count = count + 1
        End While
        result.Close()
        If count = 0 Then
            anglebrac_checkfor_helpcmdinseclevel(cmd_typed)
        ElseIf count >= 2 Then
            ' An ambiguous match is accepted only for a word typed exactly as rip or ospf; any
            ' other ambiguous word adds nothing.
            If select_cmd2 = "rip" Or select_cmd2 = "ospf" Then
                ' Ordering by command and reading only the first row picks the alphabetically
                ' first match. So when a row named exactly rip or ospf exists, it sorts ahead of
                ' longer names that start with it and wins.
                newcmd = New OleDb.OleDbCommand(query_command2 & "ORDER BY commands2.command", con)
                newcmd.Parameters.AddWithValue("@command", select_cmd)
                result = newcmd.ExecuteReader()
                result.Read()
                ' From here the chosen row is handled exactly like a unique match: its name, index
                ' and flags are stored before branching, and the third-level routine reads
                ' cmdindex(2) as its parent.
                commands(1) = result("command")
                cmdindex(2) = result("cmd_index")
                leaf_stmt = result("leaf_stmt")
                next_command_sameh = result("nextcmd_same_hierarchy")
                If result("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    check_help_commandinthirdlevel(cmd_typed, leaf_stmt)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                    cmd_help = cmd_help & vbCrLf + "carriage return"
                    cmd_help = cmd_help & cmd_help2
                ElseIf result("nextlevel") = True And UBound(cmd_typed_split) = 2 Then
                    cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, leaf_stmt, next_command_sameh)
                ElseIf result("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
                End If
                result.Close()
            End If
        ElseIf count = 1 Then
            newcmd = New OleDb.OleDbCommand(query_command2, con)
            newcmd.Parameters.AddWithValue("@command", select_cmd)
            result = newcmd.ExecuteReader()
            result.Read()
            commands(1) = result("command")
            cmdindex(2) = result("cmd_index")
            leaf_stmt = result("leaf_stmt")
            next_command_sameh = result("nextcmd_same_hierarchy")
            ' With more words and children, the third-level routine continues with this row's leaf
            ' flag. At the last word, a carriage return line or the next-level listing is
            ' produced, and a childless row followed by more words yields nothing.
            If result("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                check_help_commandinthirdlevel(cmd_typed, leaf_stmt)
            ElseIf result("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                cmd_help = cmd_help & vbCrLf + "carriage return"
                cmd_help = cmd_help & cmd_help2
            ElseIf result("nextlevel") = True And UBound(cmd_typed_split) = 2 Then
                cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, leaf_stmt, next_command_sameh)
            ElseIf result("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
            End If
            result.Close()
        End If
    End Sub
#End Region
End Class
