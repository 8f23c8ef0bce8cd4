' Resolves a typed command line word by word against a tree of database tables, commands1 through
' commands9, with one table per word position. Each level function matches one word of
' cmd_typed_split as a prefix and keeps only rows whose ref chain leads back through the entries
' already chosen in cmdindex. On a single match it records the stored word in commands and its key
' in cmdindex, then calls the next level. The levels must run in order from the first, because
' each deeper query reads the cmdindex entries written above it. No match hands over to an
' anglebrac_checkfor function, several matches set the ambiguity status, and a matched word that
' ends the input but has nextlevel set hands over to a check_nextcommandin function.
Imports System.Data.OleDb


Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Resolves the word at index 7 among commands8 rows that hang off the entries chosen at levels
    ''' one to seven. It works in two passes: one to count candidates, then one to read the single
    ''' match.
    ''' </summary>
    Private Function check_commandin_eighthlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        ' The trailing % makes the typed word a prefix pattern, so "int" becomes "int%" and
        ' matches any stored command beginning with "int".
        cmdtyped = CStr(cmd_typed_split(7)) & "%"
        check_commandin_eighthlevel = "Command Not Found"
        ' Each nested IN clause restricts ref to the cmd_index chosen one level up, and that entry
        ' must itself hang off the one chosen above it, back to cmdindex(0). The cmdindex values
        ' are spliced in with no wildcard, so each LIKE matches the stored index itself.
        cmd = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        ' The reader is only walked to count matching rows. The count decides between not found,
        ' ambiguous and a unique match.
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_eighthlevel = anglebrac_checkfor_eighthlevel()
        ElseIf counter >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf counter = 1 Then
            ' The counting pass consumed and closed the forward-only reader, so the same query is
            ' run again to read the single matching row.
            cmd = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(7) = data("command")
            cmdindex(7) = data("cmd_index")
            ' Level eight reads word index 7 and descends when cmd_typed_words is at least 8,
            ' which is the next index that level nine reads. With cmd_typed_words equal to 7 this
            ' word is the last one, and the next-level helper runs instead.
            If (data("nextlevel") = True) And (cmd_typed_words >= 8) Then
                check_commandin_eighthlevel = "Command Not Found"
                check_commandin_eighthlevel = check_commandin_ninethlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 7) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 7) Then
                check_commandin_eighthlevel = check_nextcommandin_ninethlevel()
            End If
            ' This reader stays open until any deeper level call has returned.
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the word at index 4 against commands5, limited to rows under the path stored in
    ''' cmdindex(0) to cmdindex(3).
    ''' </summary>
    Private Function check_commandin_fifthlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        ' The word at index 4 is turned into a prefix pattern. For example, "ad" becomes "ad%", so
        ' a stored "address" row counts as a match.
        cmdtyped = CStr(cmd_typed_split(4)) & "%"
        check_commandin_fifthlevel = "Command Not Found"
        ' The ? placeholder is positional in OleDb. The "@command" name given to AddWithValue does
        ' not bind it; only the order of the added parameters does.
        cmd = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))", con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        ' When nothing matches, the status is set first and then the angle-bracket check for this
        ' level decides the result.
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_fifthlevel = anglebrac_checkfor_fifthlevel()
        ElseIf counter >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf counter = 1 Then
            ' The query is rebuilt from the same cmdindex values, so it returns the same single
            ' row that was counted.
            cmd = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))", con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(4) = data("command")
            cmdindex(4) = data("cmd_index")
            ' Example: with cmd_typed_words = 5, a sixth word exists at index 5 and the sixth
            ' level resolves it. With cmd_typed_words = 4, the word just matched ends the input.
            If (data("nextlevel") = True) And (cmd_typed_words >= 5) Then
                check_commandin_fifthlevel = "Command Not Found"
                check_commandin_fifthlevel = check_commandin_sixthlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 4) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 4) Then
                ' A matched word that can take further words but ends the input is passed to the
                ' helper for the sixth level.
                check_commandin_fifthlevel = check_nextcommandin_sixthlevel()
            End If
            ' The reader is closed only after the deeper call finishes, so readers from each level
            ' stay open at the same time along the descent.
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the first typed word against commands1 and returns its result strings directly
    ''' rather than through cmd_status. Matching rows must belong to the current mode and to the
    ''' device whose index is dev_used_ind. A unique match fills commands(0) and cmdindex(0), which
    ''' every deeper level query depends on.
    ''' </summary>
    Private Function check_commandin_firstlevel(ByVal cmdtyped As String) As String
        ' The typed word becomes a prefix pattern. For example, "sh" becomes "sh%", so two stored
        ' commands that both start with "sh" give a count of 2 and the ambiguity message.
        cmdtyped = cmdtyped & "%"
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        Dim foundCmd As Integer = 0
        Dim sql As String
        ' The device index is concatenated into the text, while the command and mode are bound to
        ' the two ? marks. They must be added in that order.
        sql = "SELECT * From commands1 WHERE command like ? and commandmode = ? and ref=" & dev_used_ind
        cmd = New OleDbCommand(sql, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        cmd.Parameters.AddWithValue("@commandmode", mode)
        data = cmd.ExecuteReader
        Do While data.Read = True
            foundCmd = foundCmd + 1
        Loop
        data.Close()
        ' Zero and multiple matches return the message text at once and leave commands and
        ' cmdindex unchanged.
        If foundCmd = 0 Then
            Return "Command Not Found"
        ElseIf foundCmd >= 2 Then
            Return "Ambigiuos Command"
        ElseIf foundCmd = 1 Then
            ' A second reader is opened because the first was exhausted while counting.
            cmd = New OleDbCommand(sql, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            cmd.Parameters.AddWithValue("@commandmode", mode)
            data = cmd.ExecuteReader
            data.Read()
            ' With a unique match the result starts empty. It stays empty unless a later branch
            ' assigns a value.
            check_commandin_firstlevel = ""
            commands(0) = data("command")
            cmdindex(0) = data("cmd_index")
            ' Level one reads word index 0 and descends when cmd_typed_words is at least 1, the
            ' index the second level reads next.
            If (data("nextlevel") = True) And (cmd_typed_words >= 1) Then
                check_commandin_firstlevel = "Command Not Found"
                check_commandin_firstlevel = check_commandin_secondlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 0) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 0) Then
                ' The matched first word ends the input but has deeper commands, so the helper for
                ' the second level supplies the result.
                check_commandin_firstlevel = check_nextcommandin_seclevel()
            ElseIf UBound(cmd_typed_split) = 0 Then
                check_commandin_firstlevel = "Command Not Found"
                If data("leaf_stmt") = False Or cmd_edit <> "edit" Then
                    check_commandin_firstlevel = data("command")
                End If
            End If
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the word at index 3 against commands4 under the path chosen in cmdindex(0) to
    ''' cmdindex(2). It keeps the query text in sql so that the counting and reading passes use
    ''' identical text.
    ''' </summary>
    Private Function check_commandin_fourthlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        cmdtyped = CStr(cmd_typed_split(3)) & "%"
        Dim sql As String
        ' The nesting goes three levels deep here: the candidate's parent in commands3 must itself
        ' sit under the chosen commands2 entry, which sits under the chosen commands1 entry.
        sql = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"
        cmd = New OleDbCommand(sql, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_fourthlevel = anglebrac_checkfor_fourthlevel()
        ElseIf counter >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf counter = 1 Then
            ' The status is set before descending. Deeper levels in this file assign cmd_status
            ' only on their zero or multiple-match paths, or at level two.
            cmd_status = "Command Not Found"

            cmd = New OleDbCommand(sql, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(3) = data("command")
            cmdindex(3) = data("cmd_index")
            ' Example: with cmd_typed_words = 3, the word at index 3 is the last one, so the
            ' fifth-level helper runs. With 4 or more, check_commandin_fifthlevel reads
            ' cmd_typed_split(4).
            If (data("nextlevel") = True) And (cmd_typed_words >= 4) Then
                check_commandin_fourthlevel = "Command Not Found"
                check_commandin_fourthlevel = check_commandin_fifthlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 3) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 3) Then
                check_commandin_fourthlevel = check_nextcommandin_fifthlevel()
            End If
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the word at index 8 against commands9. The query requires the full chain of eight
    ''' chosen entries, cmdindex(0) to cmdindex(7), so every level up to eight must have matched.
    ''' </summary>
    Private Function check_commandin_ninethlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        ' The word at index 8 is the ninth word typed and becomes a prefix pattern, like the other
        ' levels.
        cmdtyped = CStr(cmd_typed_split(8)) & "%"
        check_commandin_ninethlevel = "Command Not Found"
        ' This is the deepest chain in the file, with eight nested IN clauses, one per level above
        ' this one.
        cmd = New OleDbCommand("SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))", con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_ninethlevel = anglebrac_checkfor_ninethlevel()
        ElseIf counter >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf counter = 1 Then
            cmd = New OleDbCommand("SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))", con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(8) = data("command")
            cmdindex(8) = data("cmd_index")
            ' Descending needs cmd_typed_words of at least 9, so that a tenth word exists for the
            ' tenth-level check.
            If (data("nextlevel") = True) And (cmd_typed_words >= 9) Then
                check_commandin_ninethlevel = "Command Not Found"
                check_commandin_ninethlevel = check_commandin_tenthlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 8) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 8) Then
                ' With cmd_typed_words equal to 8, the ninth word is the last one, and the
                ' tenth-level helper decides the result.
                check_commandin_ninethlevel = check_nextcommandin_tenthlevel()
            End If
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the second typed word against commands2 entries under the first-level entry in
    ''' cmdindex(0). It has one exception to the ambiguity rule, for the words "rip" and "ospf".
    ''' </summary>
    Private Function check_commandin_secondlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        cmdtyped = CStr(cmd_typed_split(1)) & "%"
        Dim word_tocheck As String
        ' The raw word, without the % pattern, is kept so the exception below can compare it
        ' exactly.
        word_tocheck = cmd_typed_split(1)
        Dim sql As String
        ' A single IN clause is enough here, because the parent is a first-level row identified by
        ' cmdindex(0).
        sql = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')"
        cmd = New OleDbCommand(sql, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_secondlevel = anglebrac_checkfor_seclevel()
        ElseIf counter >= 2 Then
            ' An exact "rip" or "ospf" can also be the prefix of longer commands at this level, so
            ' several rows may match. For these two words the first row in command order, the
            ' exact word, is used instead of reporting ambiguity.
            If word_tocheck = "rip" Or word_tocheck = "ospf" Then
                cmd_status = ""
                ' Appending ORDER BY makes the first row read predictable. The shortest stored
                ' command with the typed prefix sorts first, which is the exact word when it
                ' exists.
                cmd = New OleDbCommand(sql & " ORDER BY commands2.command", con)
                cmd.Parameters.AddWithValue("@command", cmdtyped)
                data = cmd.ExecuteReader
                data.Read()
                commands(1) = data("command")
                cmdindex(1) = data("cmd_index")
                ' The chosen row then follows the same descent rules as a unique match.
                If (data("nextlevel") = True) And (cmd_typed_words >= 2) Then
                    check_commandin_secondlevel = check_commandin_thirdlevel()
                ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 1) Then
                ElseIf (data("nextlevel") = True) And (cmd_typed_words = 1) Then
                    check_commandin_secondlevel = check_nextcommandin_thirdlevel()
                End If
                data.Close()
            Else
                cmd_status = "Ambigiuos Command"
            End If
        ElseIf counter = 1 Then
            ' A unique match clears cmd_status, so a message left by an earlier check does not
            ' remain.
            cmd_status = ""
            cmd = New OleDbCommand(sql, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(1) = data("command")
            cmdindex(1) = data("cmd_index")
            ' Level two reads word index 1 and descends when cmd_typed_words is at least 2.
            If (data("nextlevel") = True) And (cmd_typed_words >= 2) Then
                check_commandin_secondlevel = check_commandin_thirdlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 1) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 1) Then
                check_commandin_secondlevel = check_nextcommandin_thirdlevel()
            End If
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the word at index 6 against commands7 under the six entries already chosen in
    ''' cmdindex(0) to cmdindex(5).
    ''' </summary>
    Private Function check_commandin_seventhlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        ' The word at index 6 is the seventh word typed, and the % makes it a prefix match.
        cmdtyped = CStr(cmd_typed_split(6)) & "%"
        check_commandin_seventhlevel = "Command Not Found"
        cmd = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        ' A zero count leaves commands(6) and cmdindex(6) untouched, and the angle-bracket check
        ' for level seven takes over.
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_seventhlevel = anglebrac_checkfor_seventhlevel()
        ElseIf counter >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf counter = 1 Then
            cmd = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(6) = data("command")
            cmdindex(6) = data("cmd_index")
            ' Example: with cmd_typed_words = 7, the eighth level reads cmd_typed_split(7). With
            ' cmd_typed_words = 6, the seventh word ends the input.
            If (data("nextlevel") = True) And (cmd_typed_words >= 7) Then
                check_commandin_seventhlevel = "Command Not Found"
                check_commandin_seventhlevel = check_commandin_eighthlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 6) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 6) Then
                ' The seventh word ends the input but has deeper commands, so the helper for level
                ' eight handles it.
                check_commandin_seventhlevel = check_nextcommandin_eigthlevel()
            End If
            data.Close()
        End If
    End Function

    ''' <summary>
    ''' Resolves the word at index 5 against commands6 under the path chosen in cmdindex(0) to
    ''' cmdindex(4). Like the other levels, it counts candidates first and then reads the single
    ''' match.
    ''' </summary>
    Private Function check_commandin_sixthlevel() As String
        Dim cmdtyped As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        ' The word at index 5 is the sixth word typed, turned into a prefix pattern.
        cmdtyped = CStr(cmd_typed_split(5)) & "%"
        check_commandin_sixthlevel = "Command Not Found"
        cmd = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))", con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        data = cmd.ExecuteReader
        Dim counter As Integer = 0
        Do While data.Read = True
            counter = counter + 1
        Loop
        data.Close()
        If counter = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_sixthlevel = anglebrac_checkfor_sixthlevel()
        ElseIf counter >= 2 Then
            ' Two or more prefix matches only set the ambiguity status. No entry is stored for
            ' this level, and there is no descent.
            cmd_status = "Ambigiuos Command"
        ElseIf counter = 1 Then
            cmd = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))", con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            data = cmd.ExecuteReader
            data.Read()
            commands(5) = data("command")
            cmdindex(5) = data("cmd_index")
            ' Level six descends when cmd_typed_words is at least 6, so that word index 6 exists
            ' for the seventh level.
            If (data("nextlevel") = True) And (cmd_typed_words >= 6) Then
                check_commandin_sixthlevel = "Command Not Found"
                check_commandin_sixthlevel = check_commandin_seventhlevel()
            ElseIf (data("nextlevel") = False) And (cmd_typed_words >= 5) Then
            ElseIf (data("nextlevel") = True) And (cmd_typed_words = 5) Then
                check_commandin_sixthlevel = check_nextcommandin_seventhlevel()
            End If
            ' The reader closes after any call to a deeper level has returned.
            data.Close()
        End If
    End Function

End Class
