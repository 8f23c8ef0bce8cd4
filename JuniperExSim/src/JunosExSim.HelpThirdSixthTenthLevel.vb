' Builds help text for a typed command line by looking up one typed word at a time in the level
' tables commands3, commands6 and commands10 of an OLE DB database, and appends the result to the
' shared cmd_help string. Each lookup only matches children of the commands already chosen at
' earlier levels, whose cmd_index values earlier levels left in the shared cmdindex array, so
' levels must be resolved in order from the first word down. Every lookup runs its query once to
' count matches and again to read them. No match hands the input to an anglebrac_ routine; one
' match records the command and either moves to the next level or writes help; several matches may
' be listed. A separate function checks identifier values such as <policy-name>, <domain-name> and
' <group-name> for allowed characters and length.
Imports System
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

#Region "command_help"
    ''' <summary>
    ''' Handles the word at index 6 as a prefix: it lists the commands6 rows under the chosen path
    ''' that start with it, or, when exactly one fits, records it and either moves to the seventh
    ''' level or writes that row's help line.
    ''' </summary>
    Private Sub check_help_commandinsixthlevel_withoutspace(ByVal leaf_stmt As Boolean)


        Dim rowc As Integer
        Dim strSQL As String
        Dim readercmd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim scriptstring As String
        Dim quantifier_value As String
        Dim nextlevel As Boolean
        ' Index 6 must exist in cmd_typed_split; later checks treat UBound = 6 as this word being
        ' the last one typed.
        quantifier_value = cmd_typed_split(6) & "%"


        scriptstring = ""

        ' Leaf commands are only offered outside edit, so when the parent is a leaf and the first
        ' word is edit, the method adds nothing at all.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            ' Each nested IN ties the ref column of one level to the cmd_index that earlier levels
            ' saved in cmdindex(1) to cmdindex(5), so only children of the already chosen path are
            ' searched; only the typed word is passed as a parameter.
            strSQL = "SELECT * From commands6 WHERE commands6.command like ? and ref in(" & _
                        "SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & _
                        " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & _
                        " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & _
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & _
                        " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))"

            cmd = New OleDbCommand(strSQL, con)
            ' OLE DB binds ? placeholders by position, so the parameter name does not matter; this
            ' single value fills the single ?.
            cmd.Parameters.AddWithValue("@command", quantifier_value)
            readercmd = cmd.ExecuteReader

            'Error checking for no command entered in the hierarchy level

            rowc = 0
            ' The data reader is forward-only, so this pass only counts matches, and each branch
            ' below runs the query again to read the rows.
            Do While readercmd.Read
                rowc = rowc + 1
            Loop

            readercmd.Close()


            If rowc = 0 Then
                ' No command under this path starts with the typed word, so the anglebrac_ routine
                ' handles the input instead.
                anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()

            ElseIf rowc >= 2 Then

                ' Candidates are listed only when the ambiguous word is the last one typed; with
                ' more words after it nothing is added.
                If UBound(cmd_typed_split) = 6 Then

                    cmd = New OleDbCommand(strSQL, con)
                    cmd.Parameters.AddWithValue("@command", quantifier_value)
                    readercmd = cmd.ExecuteReader
                    Do While readercmd.Read
                        ' Applies the same leaf rule as on entry, this time to each candidate row.
                        If readercmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            ' An end_cmd row is shown with the text "carriage return" instead of
                            ' its stored name.
                            If readercmd.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help + vbCrLf + "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & readercmd.Item("command")

                            End If
                            ' Padding is based on the stored name, not the text shown.
                            ' "interfaces" gets 30 spaces, so its description starts at column 41.
                            ' end_cmd (7 characters) gets 33 spaces after the 15-character
                            ' "carriage return", so its description starts at column 49. Names
                            ' must be at most 40 characters, because Space rejects a negative
                            ' count.
                            cmd_help = cmd_help & Space(40 - Len(readercmd.Item("command"))) & readercmd.Item("command_desc")
                        End If
                    Loop
                    readercmd.Close()
                ElseIf UBound(cmd_typed_split) > 6 Then
                End If

            ElseIf rowc = 1 Then
                ' A new command and parameter are built because the counting reader has already
                ' been read to its end.
                cmd = New OleDbCommand(strSQL, con)
                cmd.Parameters.AddWithValue("@command", quantifier_value)
                readercmd = cmd.ExecuteReader
                readercmd.Read()
                ' commands is indexed one lower than cmdindex: the sixth-level command goes into
                ' commands(5), and its cmd_index goes into cmdindex(6) so that deeper queries can
                ' tie to this level.
                commands(5) = readercmd.Item("command")
                cmdindex(6) = readercmd.Item("cmd_index")
                ' A single match followed by more words moves down only if the row has a next
                ' level; the seventh-level routine depends on cmdindex(6) being set just above.
                If readercmd.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then

                    cmdindex(6) = readercmd.Item("cmd_index")
                    leaf_stmt = readercmd.Item("leaf_stmt")
                    ' The reader for this level stays open during the seventh-level call and is
                    ' closed only after it returns.
                    check_help_commandinseventhlevel_withoutspace(leaf_stmt)

                ElseIf readercmd.Item("nextlevel") = False And UBound(cmd_typed_split) > 6 Then
                    ' Words remain but the command has no children, so no help is added; the jump
                    ' only skips ahead to closing the reader.
                    GoTo jump_toend

                ElseIf UBound(cmd_typed_split) = 6 Then

                    ' The word is the last one typed, so the single match is written as one help
                    ' line in the same format as the candidates above.
                    If readercmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then

                        If readercmd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help + vbCrLf + "carriage return"
                        Else


                            cmd_help = cmd_help & vbCrLf & readercmd.Item("command")

                        End If

                        cmd_help = cmd_help & Space(40 - Len(readercmd.Item("command"))) & readercmd.Item("command_desc")

                    End If
                End If
' Every path through the single-match branch reaches this label, so the reader is closed on each
' of them.
jump_toend:
                readercmd.Close()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Tenth-level handler for a complete word: when exactly one commands10 row under the chosen
    ''' path matches, it records commands(9) and adds a carriage return line. Several matches add
    ''' nothing, and no deeper level is tried. cmd_typed is only passed on to the anglebrac_
    ''' routine.
    ''' </summary>
    Private Sub check_help_commandintenthlevel(ByVal cmd_typed As String, leaf_stmt As Boolean)

        Dim rowc As Integer
        Dim strSQL As String
        Dim readercmd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim scriptstring As String
        Dim parameter_value As String
        Dim quantifier_value As String
        quantifier_value = cmd_typed_split(10) & "%"

        scriptstring = ""
        ' parameter_value stays empty, so appending it after the carriage return line adds
        ' nothing.
        parameter_value = ""
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            ' Uses the same ancestry filter as the sixth level, extended through cmdindex(6) to
            ' cmdindex(9).
            strSQL = "SELECT * From commands10 WHERE commands10.command like ? and ref in(" & _
                    "SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(" & _
                    "SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(" & _
                    "SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(" & _
                    "SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & _
                    " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & _
                    " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & _
                    " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & _
                    " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & _
                    " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "

            cmd = New OleDbCommand(strSQL, con)
            cmd.Parameters.AddWithValue("@command", quantifier_value)
            readercmd = cmd.ExecuteReader

            'Error checking for no command entered in the hierarchy level

            rowc = 0
            Do While readercmd.Read
                rowc = rowc + 1
            Loop

            readercmd.Close()


            If rowc = 0 Then
                anglebrac_checkfor_helpcmdintenthlevel(cmd_typed)
            ElseIf rowc >= 2 Then
                ' An ambiguous prefix produces no help at this level; the jump goes past the
                ' branch without running the query again.
                GoTo jump_end
            ElseIf rowc = 1 Then
                cmd = New OleDbCommand(strSQL, con)
                cmd.Parameters.AddWithValue("@command", quantifier_value)
                readercmd = cmd.ExecuteReader
                readercmd.Read()
                ' Only commands(9) is recorded; cmdindex(10) is not set because this method
                ' queries no level below ten.
                commands(9) = readercmd.Item("command")
                cmd_help = cmd_help + vbCrLf + "carriage return"
                cmd_help = cmd_help + parameter_value


                readercmd.Close()
            End If
jump_end:
        End If


    End Sub

    ''' <summary>
    ''' Tenth-level prefix handler: when the tenth word is the last one, it lists the matching
    ''' commands10 rows or writes the single match, and it never moves to a deeper level.
    ''' </summary>
    Private Sub check_help_commandintenthlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim rowc As Integer
        Dim strSQL As String
        Dim readercmd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim scriptstring As String
        Dim quantifier_value As String
        quantifier_value = cmd_typed_split(10) & "%"

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            strSQL = "SELECT * From commands10 WHERE commands10.command like ? and ref in(" & _
                    "SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(" & _
                    "SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(" & _
                    "SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(" & _
                    "SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & _
                    " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & _
                    " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & _
                    " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & _
                    " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & _
                    " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "

            cmd = New OleDbCommand(strSQL, con)
            ' As in the other lookups, the % is added, so a row is counted when its command is
            ' the whole typed word or a longer word starting with it.
            cmd.Parameters.AddWithValue("@command", quantifier_value)
            readercmd = cmd.ExecuteReader

            'Error checking for no command entered in the hierarchy level

            rowc = 0
            Do While readercmd.Read
                rowc = rowc + 1
            Loop

            readercmd.Close()


            If rowc = 0 Then
                ' With no match, the input goes to the tenth-level anglebrac_ routine that takes
                ' no arguments.
                anglebrac_checkfor_helpcmdintenthlevel_withoutspace()

            ElseIf rowc >= 2 Then

                ' Candidates are listed only when the tenth word is the last one typed; otherwise
                ' the branch adds nothing.
                If UBound(cmd_typed_split) = 10 Then

                    cmd = New OleDbCommand(strSQL, con)
                    cmd.Parameters.AddWithValue("@command", quantifier_value)
                    readercmd = cmd.ExecuteReader
                    Do While readercmd.Read
                        If readercmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If readercmd.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help + vbCrLf + "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & readercmd.Item("command")

                            End If
                            cmd_help = cmd_help & Space(40 - Len(readercmd.Item("command"))) & readercmd.Item("command_desc")
                        End If
                    Loop
                    readercmd.Close()
                ElseIf UBound(cmd_typed_split) > 10 Then
                End If


            ElseIf rowc = 1 Then
                cmd = New OleDbCommand(strSQL, con)
                cmd.Parameters.AddWithValue("@command", quantifier_value)
                readercmd = cmd.ExecuteReader
                readercmd.Read()
                ' With one match, help is written only when the word is last; if more words
                ' follow, the reader is simply closed.
                If UBound(cmd_typed_split) = 10 Then
                    commands(9) = readercmd.Item("command")
                    If readercmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If readercmd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help + vbCrLf + "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & readercmd.Item("command")
                        End If

                        cmd_help = cmd_help & Space(40 - Len(readercmd.Item("command"))) & readercmd.Item("command_desc")

                    End If
                End If

                readercmd.Close()

                If UBound(cmd_typed_split) > 10 Then

                End If
                readercmd.Close()

            End If

        End If


    End Sub
    ''' <summary>
    ''' Third-level handler for a complete word. It finds the single commands3 row under the first
    ''' two chosen commands and records it. Then, depending on whether the command has children and
    ''' whether more words follow, it moves to the fourth level, writes a carriage return line, or
    ''' replaces cmd_help with next-level help.
    ''' </summary>
    Private Sub check_help_commandinthirdlevel(ByVal cmd_typed As String, leaf_stmt As Boolean)

        Dim rowc As Integer
        Dim strSQL As String
        Dim readercmd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim quantifier_value As String
        quantifier_value = cmd_typed_split(3) & "%"


        Dim multicmd_itr As Boolean
        Dim parameter_value As String

        parameter_value = ""

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            ' Only two ancestor levels are tied here, through cmdindex(2) and cmdindex(1).
            strSQL = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "

            cmd = New OleDbCommand(strSQL, con)
            cmd.Parameters.AddWithValue("@command", quantifier_value)
            readercmd = cmd.ExecuteReader

            'Error checking for no command entered in the hierarchy level

            rowc = 0
            Do While readercmd.Read
                rowc = rowc + 1
            Loop

            readercmd.Close()


            If rowc = 0 Then
                ' With no match, the whole typed line is handed to the third-level anglebrac_
                ' routine.
                anglebrac_checkfor_helpcmdinthirdlevel(cmd_typed)
            ElseIf rowc >= 2 Then
                GoTo jump_end
            ElseIf rowc = 1 Then
                cmd = New OleDbCommand(strSQL, con)
                cmd.Parameters.AddWithValue("@command", quantifier_value)
                readercmd = cmd.ExecuteReader
                readercmd.Read()
                commands(2) = readercmd.Item("command")
                cmdindex(3) = readercmd.Item("cmd_index")
                ' leaf_stmt is overwritten with the matched row's flag, so the fourth level and
                ' the next-level help apply the leaf rule to this command rather than its parent.
                leaf_stmt = readercmd.Item("leaf_stmt")
                ' nextcmd_same_hierarchy is read only to pass it to
                ' check_nextlevelhelpcommand_forthirdlevel.
                multicmd_itr = readercmd.Item("nextcmd_same_hierarchy")
                If readercmd.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then

                    check_help_commandinfourthlevel(cmd_typed, leaf_stmt)
                ElseIf readercmd.Item("nextlevel") = False And UBound(cmd_typed_split) = 3 Then
                    ' A command with no children and no words after it can only be ended, so a
                    ' single carriage return line is added.
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + parameter_value
                ElseIf readercmd.Item("nextlevel") = True And UBound(cmd_typed_split) = 3 Then
                    ' This is an assignment, not an append: anything cmd_help held before is
                    ' replaced by the next-level help text.
                    cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, leaf_stmt, multicmd_itr)


                ElseIf readercmd.Item("nextlevel") = False And UBound(cmd_typed_split) > 3 Then

                End If


                readercmd.Close()
            End If
jump_end:
        End If


    End Sub
    ''' <summary>
    ''' Third-level prefix handler. It has the same shape as the sixth-level one, but it is tied
    ''' only by cmdindex(1) and cmdindex(2), and it moves on to the fourth-level prefix handler.
    ''' </summary>
    Private Sub check_help_commandinthirdlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim rowc As Integer
        Dim strSQL As String
        Dim readercmd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim scriptstring As String
        Dim quantifier_value As String
        quantifier_value = cmd_typed_split(3) & "%"


        scriptstring = ""
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            strSQL = "SELECT * From commands3 WHERE commands3.command like ? and ref in(" & _
                "SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & _
                " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "

            cmd = New OleDbCommand(strSQL, con)
            cmd.Parameters.AddWithValue("@command", quantifier_value)
            readercmd = cmd.ExecuteReader

            'Error checking for no command entered in the hierarchy level

            rowc = 0
            Do While readercmd.Read
                rowc = rowc + 1
            Loop

            readercmd.Close()


            If rowc = 0 Then
                anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()

            ElseIf rowc >= 2 Then

                ' Several matches are listed only when the third word is the last one typed.
                If UBound(cmd_typed_split) = 3 Then

                    cmd = New OleDbCommand(strSQL, con)
                    cmd.Parameters.AddWithValue("@command", quantifier_value)
                    readercmd = cmd.ExecuteReader
                    Do While readercmd.Read
                        If readercmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If readercmd.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help + vbCrLf + "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & readercmd.Item("command")

                            End If
                            cmd_help = cmd_help & Space(40 - Len(readercmd.Item("command"))) & readercmd.Item("command_desc")
                        End If
                    Loop
                    readercmd.Close()
                ElseIf UBound(cmd_typed_split) > 3 Then
                End If


            ElseIf rowc = 1 Then
                cmd = New OleDbCommand(strSQL, con)
                cmd.Parameters.AddWithValue("@command", quantifier_value)
                readercmd = cmd.ExecuteReader
                readercmd.Read()
                ' Records the match in commands(2) and cmdindex(3) before branching, so the
                ' fourth-level query can tie to it.
                commands(2) = readercmd.Item("command")
                cmdindex(3) = readercmd.Item("cmd_index")
                If readercmd.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then

                    cmdindex(3) = readercmd.Item("cmd_index")
                    leaf_stmt = readercmd.Item("leaf_stmt")
                    ' Passes the row's own leaf flag, which is the same value just stored in
                    ' leaf_stmt.
                    check_help_commandinfourthlevel_withoutspace(readercmd.Item("leaf_stmt"))
                ElseIf readercmd.Item("nextlevel") = False And UBound(cmd_typed_split) > 3 Then
                    ' Words follow but the command has no children, so the jump skips straight to
                    ' closing the reader.
                    GoTo jump_end
                ElseIf UBound(cmd_typed_split) = 3 Then

                    If readercmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then

                        If readercmd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help + vbCrLf + "carriage return"
                        Else


                            cmd_help = cmd_help & vbCrLf & readercmd.Item("command")

                        End If

                        cmd_help = cmd_help & Space(40 - Len(readercmd.Item("command"))) & readercmd.Item("command_desc")

                    End If
                End If

jump_end:
                readercmd.Close()

            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns True only when identifier_value is non-empty, within the length limit for its
    ''' identifier, and made only of allowed characters. Letters and digits are always allowed; a
    ''' hyphen is allowed only for &lt;policy-name&gt; and &lt;group-name&gt;, and a dot only for
    ''' &lt;domain-name&gt;.
    ''' </summary>
    Private Function check_hostname_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean


        'This functions checks for the hostname restrictions


        Dim counter As Integer
        Dim asciival As Integer
        Dim retval As Boolean
        Dim loopval As Boolean
        Dim modarg1 As String
        Dim argloop As Integer
        Dim rest_val As String
        Dim rest_ascii As Integer


        modarg1 = identifier_value
        ' Walks the string by taking its first character and then dropping it; for an empty value
        ' the loop never runs, and retval keeps its default of False.
        For argloop = 1 To Len(identifier_value)
            rest_val = Strings.Left(modarg1, 1)
            ' Codes 48-57, 65-90 and 97-122 are the ASCII digits, uppercase letters and lowercase
            ' letters; 45 is the hyphen and 46 the dot.
            rest_ascii = Asc(rest_val)
            'check each character in the identifier value to be a number or an alphabet of any case, or a hyphen or a dot depending on the identifier
            If ((rest_ascii >= 48 And rest_ascii <= 57) Or (rest_ascii >= 65 And rest_ascii <= 90) Or (rest_ascii >= 97 And rest_ascii <= 122)) Then
                retval = True
            ElseIf identifier = "<policy-name>" And rest_ascii = 45 Then
                retval = True
            ElseIf identifier = "<domain-name>" And rest_ascii = 46 Then
                retval = True
            ElseIf identifier = "<group-name>" And rest_ascii = 45 Then
                retval = True
            Else
                retval = False
                ' The first disallowed character ends the scan with False, so later characters
                ' cannot set retval back to True.
                Exit For
            End If
            modarg1 = Strings.Right(modarg1, Len(modarg1) - 1)
        Next


        ' The default limit of 10 characters is raised to 255 for <policy-name>, 15 for
        ' <domain-name> and 16 for <group-name>. For example, "switch01abc" (11 letters and
        ' digits) fails an unlisted identifier but passes all three named ones. "core-sw-01"
        ' passes as <group-name> but fails as <domain-name> at its hyphen.
        loopval = False
        'Checks if the length of the identifier is a maximum of 10 characters
        If Len(identifier_value) > 0 And (Len(identifier_value) <= 10 Or (Len(identifier_value) <= 255 And identifier = "<policy-name>") Or (Len(identifier_value) <= 15 And identifier = "<domain-name>") Or (Len(identifier_value) <= 16 And identifier = "<group-name>")) And retval = True Then
            loopval = True
        End If

        ' An unrecognised identifier gets only the alphanumeric, 10-character rule.
        Return loopval

    End Function

#End Region

End Class
