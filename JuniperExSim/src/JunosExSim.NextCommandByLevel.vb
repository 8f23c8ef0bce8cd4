' Matches one typed word of a command line against the command tables commands1 to commands10 at a
' given depth, and builds help text from commands9. Each check function takes the word for its
' depth from cmd_typed_split and matches it as a prefix in that level's table. The match is
' limited to children of the path already recorded in cmdindex, so the entries for all shallower
' words must be filled in first. A unique match returns the full stored command name, and several
' matches return "Ambigiuos Command". When no keyword matches, the result is "Identifier" or
' "Command Not Found". All queries share the open connection con, and each reader is closed before
' the next query runs.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

#Region " function to select next level commands in every level "


    ''' <summary>
    ''' Resolves the ninth word (index 8) against commands9. The row's ref must point at the
    ''' commands8 entry cmdindex(7), which must hang under cmdindex(6), and so on down to
    ''' cmdindex(0) in commands1.
    ''' </summary>
    Private Function check_nextcommandin_ninethlevel() As String
        check_nextcommandin_ninethlevel = ""
        Dim search_string As String
        Dim search_string_brackets As String
        search_string = Me.cmd_typed_split(8)
        search_string_brackets = "<%"
        ' Appending % turns the word into a prefix pattern: "sh" becomes "sh%", so any child whose
        ' name begins with "sh" counts as a match.
        search_string = search_string + "%"
        ' Only the typed word goes in as a parameter. The path indexes are written into the text,
        ' and each nested IN limits one level to children of the level above it.
        Dim nextlevel_cmds As String = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & Me.cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & Me.cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & Me.cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "'))))))))"
        Dim comm As New OleDbCommand(nextlevel_cmds, con)
        ' OleDb binds ? placeholders by position, so the name @search is only a label and the
        ' single placeholder receives this value.
        comm.Parameters.AddWithValue("@search", search_string)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        Dim kount1 As Integer = 0
        ' Counting needs a full pass, and a forward-only reader cannot be rewound, so the
        ' single-match branch below runs the same query again.
        While reader.Read = True
            kount1 += 1
        End While
        reader.Close()
        ' No keyword starts with the word, so the code falls back to the children whose command
        ' begins with "<", which it checks as identifier slots.
        If kount1 = 0 Then
            check_nextcommandin_ninethlevel = "Command Not Found"
            ' This query has no placeholder, so no parameter is added: the pattern "<%" is written
            ' straight into the text.
            nextlevel_cmds = "SELECT * From commands9 WHERE commands9.command like '" & search_string_brackets & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & Me.cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & Me.cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & Me.cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "'))))))))"
            comm = New OleDbCommand(nextlevel_cmds, con)
            reader = comm.ExecuteReader
            While (reader.Read = True)
                Dim each_cmd1 As String = reader.Item("command")
                Dim cmd_partial As String = Me.cmd_typed_split(8)
                ' The first "<" row whose syntax check accepts the typed word gives "Identifier"
                ' and ends the loop. If none accepts it, the preset "Command Not Found" stays.
                If identfier_syntax_validate(each_cmd1, cmd_partial) = True Then
                    check_nextcommandin_ninethlevel = "Identifier"
                    Exit While
                End If

            End While
            reader.Close()


        ElseIf kount1 >= 2 Then
            ' Two or more prefix matches cannot be settled at this level. For example, if two
            ' children both begin with "in", then typing "in" counts 2 rows.
            check_nextcommandin_ninethlevel = "Ambigiuos Command"
        ElseIf kount1 = 1 Then
            comm = New OleDbCommand(nextlevel_cmds, con)
            comm.Parameters.AddWithValue("@search", search_string)
            reader = comm.ExecuteReader
            reader.Read()
            ' Preset for the case where the only match is a leaf statement while cmd_edit is
            ' "edit". Any other single match replaces it with the full stored name, so a prefix
            ' such as "sh" completes to the stored command.
            check_nextcommandin_ninethlevel = "Command Not Found"
            If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                check_nextcommandin_ninethlevel = reader.Item("command")
            End If
            reader.Close()
        End If

    End Function

    ''' <summary>
    ''' Second-level version: the word at index 1 is matched in commands2 among the children of the
    ''' commands1 entry cmdindex(0). Unlike the other levels here, it accepts several matches for
    ''' two specific words.
    ''' </summary>
    Private Function check_nextcommandin_seclevel() As String
        check_nextcommandin_seclevel = ""
        Dim search_string As String
        Dim search_string_brackets As String
        ' Kept without the trailing % so that the rip/ospf test below compares the word exactly as
        ' typed.
        Dim partial_cmd As String = Me.cmd_typed_split(1)
        search_string_brackets = "<%"
        search_string = Me.cmd_typed_split(1)
        search_string = search_string + "%"
        ' With only one parent table, the path filter is a single IN subquery on commands1.
        Dim nextlevel_cmds As String = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "') "
        Dim comm As New OleDbCommand(nextlevel_cmds, con)
        comm.Parameters.AddWithValue("@search", search_string)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        Dim kount1 As Integer = 0
        While reader.Read = True
            kount1 += 1
        End While
        reader.Close()
        If kount1 = 0 Then
            check_nextcommandin_seclevel = "Command Not Found"
            ' Same fallback as the other levels: the children of cmdindex(0) whose command begins
            ' with "<" are tried in turn.
            nextlevel_cmds = "SELECT * From commands2 WHERE commands2.command like '" & search_string_brackets & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "')"
            comm = New OleDbCommand(nextlevel_cmds, con)
            reader = comm.ExecuteReader
            While (reader.Read = True)
                Dim each_cmd1 As String = reader.Item("command")
                Dim cmd_partial As String = Me.cmd_typed_split(1)
                If identfier_syntax_validate(each_cmd1, cmd_partial) = True Then
                    check_nextcommandin_seclevel = "Identifier"
                    Exit While
                End If

            End While
            reader.Close()
        ElseIf kount1 >= 2 Then
            ' Only for "rip" and "ospf" is a match against two or more children accepted. The rows
            ' are read again in command order, so the exact word comes first. Any other word that
            ' matches several children is ambiguous.
            If partial_cmd = "rip" Or partial_cmd = "ospf" Then
                ' ORDER BY follows the closing parenthesis of the IN clause, so it sorts the outer
                ' commands2 rows. A name that is a prefix of others sorts before them, so with
                ' "rip%" a row named exactly "rip" comes ahead of longer names, and only that
                ' first row is read.
                comm = New OleDbCommand(nextlevel_cmds & " ORDER BY commands2.command", con)
                ' A fresh command object needs its parameter added again, since the earlier
                ' command's parameter does not carry over.
                comm.Parameters.AddWithValue("@search", search_string)
                reader = comm.ExecuteReader
                reader.Read()
                check_nextcommandin_seclevel = "Command Not Found"
                ' The leaf test is the same as in the single-match branch, so the first sorted row
                ' is still refused when it is a leaf and cmd_edit is "edit".
                If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                    check_nextcommandin_seclevel = reader.Item("command")
                End If
                reader.Close()
            Else
                check_nextcommandin_seclevel = "Ambigiuos Command"
            End If
        ElseIf kount1 = 1 Then
            ' Re-runs the counting query because its reader was already consumed and closed.
            comm = New OleDbCommand(nextlevel_cmds, con)
            comm.Parameters.AddWithValue("@search", search_string)
            reader = comm.ExecuteReader
            reader.Read()
            check_nextcommandin_seclevel = "Command Not Found"
            If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                check_nextcommandin_seclevel = reader.Item("command")
            End If
            reader.Close()
        End If

    End Function

    ''' <summary>
    ''' Seventh-level version: word index 6 is matched in commands7, with the path from cmdindex(5)
    ''' down to cmdindex(0) fixed in the query text.
    ''' </summary>
    Private Function check_nextcommandin_seventhlevel() As String
        check_nextcommandin_seventhlevel = ""
        Dim search_string As String
        Dim search_string_brackets As String
        search_string_brackets = "<%"
        search_string = Me.cmd_typed_split(6)
        search_string = search_string + "%"
        ' Six IN subqueries are nested, one per ancestor table. The closing parentheses at the end
        ' must match that count.
        Dim nextlevel_cmds As String = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & Me.cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "'))))))"
        Dim comm As New OleDbCommand(nextlevel_cmds, con)
        comm.Parameters.AddWithValue("@search", search_string)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        Dim kount1 As Integer = 0
        While reader.Read = True
            kount1 += 1
        End While
        reader.Close()
        If kount1 = 0 Then
            ' The preset remains the answer unless a "<" row below accepts the word.
            check_nextcommandin_seventhlevel = "Command Not Found"
            nextlevel_cmds = "SELECT * From commands7 WHERE commands7.command like '" & search_string_brackets & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & Me.cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "'))))))"
            comm = New OleDbCommand(nextlevel_cmds, con)
            reader = comm.ExecuteReader
            While (reader.Read = True)
                Dim each_cmd1 As String = reader.Item("command")
                Dim cmd_partial As String = Me.cmd_typed_split(6)
                If identfier_syntax_validate(each_cmd1, cmd_partial) = True Then
                    check_nextcommandin_seventhlevel = "Identifier"
                    Exit While
                End If

            End While
            reader.Close()
        ElseIf kount1 >= 2 Then
            ' This level has no rip/ospf-style exception, so any count of 2 or more is reported as
            ' ambiguous.
            check_nextcommandin_seventhlevel = "Ambigiuos Command"
        ElseIf kount1 = 1 Then
            comm = New OleDbCommand(nextlevel_cmds, con)
            comm.Parameters.AddWithValue("@search", search_string)
            reader = comm.ExecuteReader
            reader.Read()
            check_nextcommandin_seventhlevel = "Command Not Found"
            ' When cmd_edit is not "edit", leaf rows are accepted as well. Only a leaf row under
            ' edit is refused.
            If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                check_nextcommandin_seventhlevel = reader.Item("command")
            End If
            reader.Close()
        End If

    End Function
    ''' <summary>
    ''' Sixth-level version: word index 5 is matched in commands6 under the commands5 entry
    ''' cmdindex(4), continuing down to cmdindex(0).
    ''' </summary>
    Private Function check_nextcommandin_sixthlevel() As String
        check_nextcommandin_sixthlevel = ""
        Dim search_string As String
        Dim search_string_brackets As String
        search_string_brackets = "<%"
        search_string = Me.cmd_typed_split(5)
        search_string = search_string + "%"
        ' The path indexes are compared with LIKE but no wildcard is added to them, so each acts
        ' as an equality test on cmd_index.
        Dim nextlevel_cmds As String = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "')))))"
        Dim comm As New OleDbCommand(nextlevel_cmds, con)
        comm.Parameters.AddWithValue("@search", search_string)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        Dim kount1 As Integer = 0
        While reader.Read = True
            kount1 += 1
        End While
        reader.Close()
        If kount1 = 0 Then
            check_nextcommandin_sixthlevel = "Command Not Found"
            ' The fallback query repeats the same path filter, so identifier slots are only
            ' searched under the same parent chain.
            nextlevel_cmds = "SELECT * From commands6 WHERE commands6.command like '" & search_string_brackets & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "')))))"
            comm = New OleDbCommand(nextlevel_cmds, con)
            reader = comm.ExecuteReader
            While (reader.Read = True)
                Dim each_cmd1 As String = reader.Item("command")
                Dim cmd_partial As String = Me.cmd_typed_split(5)
                If identfier_syntax_validate(each_cmd1, cmd_partial) = True Then
                    check_nextcommandin_sixthlevel = "Identifier"
                    Exit While
                End If

            End While
            reader.Close()


        ElseIf kount1 >= 2 Then
            ' The count here includes every prefix match under this parent, even when one of them
            ' equals the typed word exactly.
            check_nextcommandin_sixthlevel = "Ambigiuos Command"
        ElseIf kount1 = 1 Then
            comm = New OleDbCommand(nextlevel_cmds, con)
            comm.Parameters.AddWithValue("@search", search_string)
            reader = comm.ExecuteReader
            reader.Read()
            check_nextcommandin_sixthlevel = "Command Not Found"
            ' On a single match, the result is the stored command from the row, not the typed
            ' prefix.
            If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                check_nextcommandin_sixthlevel = reader.Item("command")
            End If
            reader.Close()
        End If

    End Function
    ''' <summary>
    ''' Tenth-level version and the deepest shown: word index 9 is matched in commands10, nested
    ''' through all nine parent tables from cmdindex(8) down to cmdindex(0).
    ''' </summary>
    Private Function check_nextcommandin_tenthlevel() As String
        check_nextcommandin_tenthlevel = ""
        Dim search_string As String
        Dim search_string_brackets As String
        search_string_brackets = "<%"
        search_string = Me.cmd_typed_split(9)
        search_string = search_string + "%"
        ' Nine IN subqueries are nested here. Adding or removing a level means keeping the closing
        ' parentheses at the end in step with that count.
        Dim nextlevel_cmds As String = "SELECT * From commands10 WHERE commands10.command like ? and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & Me.cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & Me.cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & Me.cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & Me.cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "')))))))))"
        Dim comm As New OleDbCommand(nextlevel_cmds, con)
        comm.Parameters.AddWithValue("@search", search_string)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        Dim kount1 As Integer = 0
        While reader.Read = True
            kount1 += 1
        End While
        reader.Close()
        If kount1 = 0 Then
            check_nextcommandin_tenthlevel = "Command Not Found"
            nextlevel_cmds = "SELECT * From commands10 WHERE commands10.command like '" & search_string_brackets & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & Me.cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & Me.cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & Me.cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & Me.cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & Me.cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & Me.cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & Me.cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "')))))))))"
            comm = New OleDbCommand(nextlevel_cmds, con)
            reader = comm.ExecuteReader
            While (reader.Read = True)
                Dim each_cmd1 As String = reader.Item("command")
                Dim cmd_partial As String = Me.cmd_typed_split(9)
                ' Each row's command is passed with the typed word to identfier_syntax_validate,
                ' and the first acceptance stops the search.
                If identfier_syntax_validate(each_cmd1, cmd_partial) = True Then
                    check_nextcommandin_tenthlevel = "Identifier"
                    Exit While
                End If

            End While
            reader.Close()


        ElseIf kount1 >= 2 Then
            ' Ambiguity is reported without reading any row, so the caller gets no candidate names
            ' from this branch.
            check_nextcommandin_tenthlevel = "Ambigiuos Command"
        ElseIf kount1 = 1 Then
            comm = New OleDbCommand(nextlevel_cmds, con)
            comm.Parameters.AddWithValue("@search", search_string)
            reader = comm.ExecuteReader
            reader.Read()
            check_nextcommandin_tenthlevel = "Command Not Found"
            ' A leaf match while editing gives "Command Not Found", even though the row exists.
            If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                check_nextcommandin_tenthlevel = reader.Item("command")
            End If
            reader.Close()
        End If

    End Function
    ''' <summary>
    ''' Third-level version: word index 2 is matched in commands3 under the commands2 entry
    ''' cmdindex(1), which itself must sit under cmdindex(0).
    ''' </summary>
    Private Function check_nextcommandin_thirdlevel() As String
        check_nextcommandin_thirdlevel = ""
        Dim search_string As String
        Dim search_string_brackets As String
        search_string_brackets = "<%"
        search_string = Me.cmd_typed_split(2)
        search_string = search_string + "%"
        Dim nextlevel_cmds As String = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "'))"
        Dim comm As New OleDbCommand(nextlevel_cmds, con)
        comm.Parameters.AddWithValue("@search", search_string)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        Dim kount1 As Integer = 0
        While reader.Read = True
            kount1 += 1
        End While
        reader.Close()
        If kount1 = 0 Then
            check_nextcommandin_thirdlevel = "Command Not Found"
            ' Without a parameter, this fallback query runs even if the typed word holds
            ' characters that LIKE would treat as wildcards.
            nextlevel_cmds = "SELECT * From commands3 WHERE commands3.command like '" & search_string_brackets & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & Me.cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & Me.cmdindex(0) & "'))"
            comm = New OleDbCommand(nextlevel_cmds, con)
            reader = comm.ExecuteReader
            While (reader.Read = True)
                Dim each_cmd1 As String = reader.Item("command")
                Dim cmd_partial As String = Me.cmd_typed_split(2)
                If identfier_syntax_validate(each_cmd1, cmd_partial) = True Then
                    check_nextcommandin_thirdlevel = "Identifier"
                    Exit While
                End If

            End While
            reader.Close()
        ElseIf kount1 >= 2 Then
            ' With several children matching the prefix, no completion is chosen at this level.
            check_nextcommandin_thirdlevel = "Ambigiuos Command"
        ElseIf kount1 = 1 Then
            comm = New OleDbCommand(nextlevel_cmds, con)
            comm.Parameters.AddWithValue("@search", search_string)
            reader = comm.ExecuteReader
            reader.Read()
            check_nextcommandin_thirdlevel = "Command Not Found"
            ' The returned name is the full stored command, which the caller can use in place of
            ' the abbreviated word.
            If reader.Item("leaf_stmt") = False Or Me.cmd_edit <> "edit" Then
                check_nextcommandin_thirdlevel = reader.Item("command")
            End If
            reader.Close()
        End If

    End Function
#End Region


#Region " Function to Get Current level help in Current level "


    ''' <summary>
    ''' Appends one line to Me.cmd_help for each commands9 row whose ref equals cmdindex(8), in
    ''' command-name order, and returns the whole text. The cmd_typed, leaf_stmt and nxtcmdhrchy
    ''' arguments only decide whether a leading "carriage return" entry is added.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_foreighthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        check_nextlevelhelpcommand_foreighthlevel = ""
        Dim nextlevelhelp_cmds As String = ""
        ' All of commands9 is fetched and filtered in the loop below, so the ORDER BY is what
        ' keeps the help list alphabetical.
        nextlevelhelp_cmds = "SELECT * From commands9 order by commands9.command "
        Dim temp_command As String = ""
        Dim comm As New OleDbCommand(nextlevelhelp_cmds, con)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        ' When the first word is "edit", the typed line contains a space, and neither leaf_stmt
        ' nor nxtcmdhrchy is True, "carriage return" is listed ahead of all child commands.
        If leaf_stmt = False And Me.cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            Me.cmd_help = Me.cmd_help + vbCrLf + "carriage return"
            Me.cmd_help = Me.cmd_help & temp_command
        End If
        While (reader.Read = True)
            ' The leaf filter tests the first typed word rather than cmd_edit, as the check
            ' functions do: leaf rows are hidden only when that word is "edit".
            If reader.Item("ref") = Me.cmdindex(8) And (reader.Item("leaf_stmt") = False Or Me.cmd_typed_split(0) <> "edit") Then ' show commands in next level
                ' The row named end_cmd is shown as "carriage return", but the padding below still
                ' uses the length of "end_cmd".
                If reader.Item("command") = "end_cmd" Then
                    Me.cmd_help = Me.cmd_help + vbCrLf + "carriage return"
                Else
                    Me.cmd_help = Me.cmd_help + vbCrLf & reader.Item("command")
                End If

                ' Pads each name out to 40 characters so descriptions line up. "show" (4
                ' characters) gets 36 spaces, while "end_cmd" (7) gets 33 spaces after the
                ' 15-character "carriage return", so that description starts at column 48. Names
                ' must be at most 40 characters, because Space rejects a negative count.
                Me.cmd_help = Me.cmd_help & Space(40 - Len(reader.Item("command"))) & reader.Item("command_desc")
            End If
        End While
        reader.Close()
        ' Text is appended to whatever Me.cmd_help already held and is never cleared here, so any
        ' earlier content stays in front of this list.
        Return Me.cmd_help

    End Function

#End Region


End Class
