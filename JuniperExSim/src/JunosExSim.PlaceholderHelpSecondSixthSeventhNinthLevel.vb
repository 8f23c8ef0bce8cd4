' Builds help text for a typed command line when the token at level two, six, seven or nine fills
' a placeholder entry rather than a fixed keyword. Each method queries that level's table for rows
' whose command begins with "<". Nested subqueries limit the rows to children of the exact path
' already resolved in cmdindex(1) up to the parent level, and each row is then tested against the
' typed token. On a match the token goes into commands and the row's cmd_index into cmdindex, so
' the next-level check it calls can build its own query. Help output accumulates in cmd_help. The
' _withoutspace variants take no typed string and list the matched row itself when its token is
' the last one.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl


    ''' <summary>
    ''' Ninth-level handler for input typed with a trailing space. The token is cmd_typed_split(9),
    ''' its text goes to commands(8), and cmdindex(1) through cmdindex(8) must already hold the
    ''' resolved path before this is called.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinninethlevel(ByVal cmd_typed As String)
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String
        Dim ni_cmd_same_level As Boolean
        Dim cmdhelpstr_secondlevel As String = ""
        Dim identify_flag As Boolean

        ' LIKE '<%' keeps only commands whose text starts with "<". Each nested "ref in" ties a
        ' row to a parent whose cmd_index matches the stored index one level up, down to level
        ' one, so only placeholders under the path typed so far come back.
        Dim cmd_ninth As New OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & left_anglebrac & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) ", con)
        Dim cmd_read_ninth As OleDbDataReader = cmd_ninth.ExecuteReader
        While cmd_read_ninth.Read
            databasecmd = cmd_read_ninth.Item("command")
            cmd_seq = cmd_typed_split(9)
            ' Rows the validator rejects are skipped and the loop reads the next placeholder row.
            identify_flag = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(8) = cmd_typed_split(9)

                ' A terminal placeholder with more tokens after it cannot lead anywhere, so the
                ' loop ends without adding help.
                identify_flag = cmd_read_ninth.Item("nextlevel") = False And UBound(cmd_typed_split) >= 10
                If identify_flag = True Then
                    Exit While
                End If

                ' UBound = 9 means ten tokens (indices 0 to 9), so the placeholder is the last
                ' word typed. The next-level help then replaces cmd_help rather than appending to
                ' it.
                identify_flag = cmd_read_ninth.Item("nextlevel") = True And UBound(cmd_typed_split) = 9
                If identify_flag = True Then
                    cmdindex(9) = cmd_read_ninth.Item("cmd_index")
                    cmd_leaf = cmd_read_ninth.Item("leaf_stmt")
                    ni_cmd_same_level = cmd_read_ninth.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, cmd_leaf, ni_cmd_same_level)
                    Exit While
                End If

                ' A terminal placeholder typed last can only be followed by Enter, so just the
                ' carriage return line is appended.
                identify_flag = cmd_read_ninth.Item("nextlevel") = False And UBound(cmd_typed_split) = 9
                If identify_flag = True Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & cmdhelpstr_secondlevel
                    Exit While
                End If
                ' Reached only when more tokens follow, because each equal-to-9 case above exits.
                ' The index is recorded before the tenth-level check, which relies on cmdindex(9),
                ' and the loop keeps reading rows afterwards.
                identify_flag = cmd_read_ninth.Item("nextlevel") = True
                If identify_flag = True Then
                    cmdindex(9) = cmd_read_ninth.Item("cmd_index")
                    cmd_leaf = cmd_read_ninth.Item("leaf_stmt")
                    check_help_commandintenthlevel(cmd_typed, cmd_leaf)
                End If

            End If
        End While
        cmd_read_ninth.Close()
    End Sub
    ''' <summary>
    ''' Ninth-level handler for input with no trailing space. It reads the same fields as the method
    ''' above but takes no typed string and calls the no-space tenth-level check.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String


        ' Same parent-chained placeholder query as the spaced ninth-level handler.
        Dim cmd_ninth As New OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & left_anglebrac & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in (SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) ", con)
        Dim cmd_read_ninth As OleDbDataReader = cmd_ninth.ExecuteReader
        While cmd_read_ninth.Read
            databasecmd = cmd_read_ninth.Item("command")
            cmd_seq = cmd_typed_split(9)
            Dim identify_flag As Boolean = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(8) = cmd_typed_split(9)

                ' The descent happens before the listing below. When more than ten tokens exist,
                ' the deeper level adds its own help first.
                identify_flag = cmd_read_ninth.Item("nextlevel") = True And UBound(cmd_typed_split) > 9

                If identify_flag = True Then
                    cmdindex(9) = cmd_read_ninth.Item("cmd_index")
                    check_help_commandintenthlevel_withoutspace(cmd_read_ninth.Item("leaf_stmt"))
                End If
                ' The placeholder is the last token, so this row is listed as the current
                ' completion.
                identify_flag = UBound(cmd_typed_split) = 9

                If identify_flag = True Then
                    ' Leaf rows are hidden only when the first token is "edit". With "set" as the
                    ' first word, a leaf placeholder is still listed.
                    If cmd_read_ninth.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        ' A row whose command is "end_cmd" is shown as "carriage return" instead
                        ' of its stored text.
                        If cmd_read_ninth.Item("command") = "end_cmd" = True Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & cmd_read_ninth.Item("command")
                        End If
                        ' Pads the name to column 40 before the description. For example, a
                        ' 9-character name such as "<address>" gets 31 spaces.
                        cmd_help = cmd_help & Space(40 - (Len(cmd_read_ninth.Item("command")))) & cmd_read_ninth.Item("command_desc")
                    End If
                End If
                identify_flag = cmd_read_ninth.Item("nextlevel") = False And UBound(cmd_typed_split) > 9
                If identify_flag = True Then

                End If
                ' The loop ends after the first row the validator accepts, so at most one
                ' placeholder row is handled.
                Exit While
            End If
        End While
        cmd_read_ninth.Close()
    End Sub
    ''' <summary>
    ''' Second-level handler for input typed with a trailing space. The token is cmd_typed_split(2),
    ''' stored in commands(1), and only cmdindex(1) needs to be set beforehand.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel(ByVal cmd_typed As String)
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String
        Dim ni_cmd_same_level As Boolean
        Dim cmdhelpstr_secondlevel As String = ""
        Dim identify_flag As Boolean

        ' Only one parent level is chained here: the placeholder must be a child of the level-one
        ' row whose index matches cmdindex(1).
        Dim cmd_sec As New OleDbCommand("SELECT * From commands2 WHERE command like '" & left_anglebrac & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') ", con)
        Dim cmd_read_sec As OleDbDataReader = cmd_sec.ExecuteReader
        While cmd_read_sec.Read
            databasecmd = cmd_read_sec.Item("command")
            ' Index 2 is the third word typed, counting the first word as index 0.
            cmd_seq = cmd_typed_split(2)
            identify_flag = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(1) = cmd_typed_split(2)

                ' A terminal placeholder with a third or later token after it ends the search with
                ' no help added.
                identify_flag = cmd_read_sec.Item("nextlevel") = False And UBound(cmd_typed_split) >= 3
                If identify_flag = True Then
                    Exit While
                End If

                ' The placeholder is the last token and has children. Unlike the deeper levels,
                ' the second-level helper also receives the typed token.
                identify_flag = cmd_read_sec.Item("nextlevel") = True And UBound(cmd_typed_split) = 2
                If identify_flag = True Then
                    cmdindex(2) = cmd_read_sec.Item("cmd_index")
                    cmd_leaf = cmd_read_sec.Item("leaf_stmt")
                    ni_cmd_same_level = cmd_read_sec.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseclevel(cmd_typed, cmd_leaf, ni_cmd_same_level, cmd_seq)
                    Exit While
                End If

                ' A terminal placeholder typed last only offers the carriage return line.
                identify_flag = cmd_read_sec.Item("nextlevel") = False And UBound(cmd_typed_split) = 2
                If identify_flag = True Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & cmdhelpstr_secondlevel
                    Exit While
                End If
                ' More tokens follow here. cmdindex(2) must be set before the third-level check,
                ' because that check's query chains on it.
                identify_flag = cmd_read_sec.Item("nextlevel") = True
                If identify_flag = True Then
                    cmdindex(2) = cmd_read_sec.Item("cmd_index")
                    cmd_leaf = cmd_read_sec.Item("leaf_stmt")
                    check_help_commandinthirdlevel(cmd_typed, cmd_leaf)
                End If

            End If
        End While
        cmd_read_sec.Close()
    End Sub
    ''' <summary>
    ''' Second-level handler for input with no trailing space, following the same flow as the
    ''' ninth-level no-space handler.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel_withoutspace()
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String
        Dim ni_cmd_same_level As Boolean

        ' Same single-parent placeholder query as the spaced second-level handler.
        Dim cmd_sec As New OleDbCommand("SELECT * From commands2 WHERE command like '" & left_anglebrac & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') ", con)
        Dim cmd_read_sec As OleDbDataReader = cmd_sec.ExecuteReader
        While cmd_read_sec.Read
            databasecmd = cmd_read_sec.Item("command")
            cmd_seq = cmd_typed_split(2)
            Dim identify_flag As Boolean = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(1) = cmd_typed_split(2)

                ' Descends into the third level only when later tokens exist and the row has
                ' children, recording cmdindex(2) first.
                identify_flag = cmd_read_sec.Item("nextlevel") = True And UBound(cmd_typed_split) > 2
                If identify_flag = True Then
                    cmdindex(2) = cmd_read_sec.Item("cmd_index")
                    check_help_commandinthirdlevel_withoutspace(cmd_read_sec.Item("leaf_stmt"))
                End If

                ' UBound = 2 means three tokens, so the placeholder word itself is the last one
                ' and this row becomes a help entry.
                identify_flag = UBound(cmd_typed_split) = 2
                If identify_flag = True Then
                    ' Leaf entries are suppressed only under "edit". Any other first word lists
                    ' them.
                    If cmd_read_sec.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If cmd_read_sec.Item("command") = "end_cmd" = True Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & cmd_read_sec.Item("command")
                        End If
                        ' The name is left-aligned in a 40-character column ahead of its
                        ' description.
                        cmd_help = cmd_help & Space(40 - (Len(cmd_read_sec.Item("command")))) & cmd_read_sec.Item("command_desc")
                    End If
                End If
                identify_flag = cmd_read_sec.Item("nextlevel") = False And UBound(cmd_typed_split) > 2
                If identify_flag = True Then

                End If
                ' Ends at the first row the validator accepts, whether or not anything was listed.
                Exit While
            End If
        End While
        cmd_read_sec.Close()
    End Sub
    ''' <summary>
    ''' Seventh-level handler for input typed with a trailing space. It reads token
    ''' cmd_typed_split(7) into commands(6) and requires cmdindex(1) through cmdindex(6).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel(ByVal cmd_typed As String)
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String
        Dim ni_cmd_same_level As Boolean
        Dim cmdhelpstr_secondlevel As String = ""
        Dim identify_flag As Boolean

        ' Six nested subqueries walk the stored indices back from level six to level one.
        Dim cmd_seventh As New OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & left_anglebrac & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))", con)
        Dim cmd_read_seventh As OleDbDataReader = cmd_seventh.ExecuteReader
        While cmd_read_seventh.Read
            databasecmd = cmd_read_seventh.Item("command")
            cmd_seq = cmd_typed_split(7)
            identify_flag = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(6) = cmd_typed_split(7)

                ' A terminal placeholder followed by an eighth or later token ends the loop with
                ' no help.
                identify_flag = cmd_read_seventh.Item("nextlevel") = False And UBound(cmd_typed_split) >= 8
                If identify_flag = True Then
                    Exit While
                End If

                ' UBound = 7 means eight tokens, so the placeholder is the last one. The
                ' seventh-level helper's result replaces cmd_help.
                identify_flag = cmd_read_seventh.Item("nextlevel") = True And UBound(cmd_typed_split) = 7
                If identify_flag = True Then
                    cmdindex(7) = cmd_read_seventh.Item("cmd_index")
                    cmd_leaf = cmd_read_seventh.Item("leaf_stmt")
                    ni_cmd_same_level = cmd_read_seventh.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, cmd_leaf, ni_cmd_same_level)
                    Exit While
                End If

                ' Nothing can follow this terminal placeholder except Enter.
                identify_flag = cmd_read_seventh.Item("nextlevel") = False And UBound(cmd_typed_split) = 7
                If identify_flag = True Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & cmdhelpstr_secondlevel
                    Exit While
                End If
                ' More tokens follow. cmdindex(7) is set so the eighth-level check can chain its
                ' query on it, and the loop then continues reading rows.
                identify_flag = cmd_read_seventh.Item("nextlevel") = True
                If identify_flag = True Then
                    cmdindex(7) = cmd_read_seventh.Item("cmd_index")
                    cmd_leaf = cmd_read_seventh.Item("leaf_stmt")
                    check_help_commandineighthlevel(cmd_typed, cmd_leaf)
                End If

            End If
        End While
        cmd_read_seventh.Close()
    End Sub
    ''' <summary>
    ''' Seventh-level handler for input with no trailing space. It resolves the placeholder and
    ''' either descends a level or lists the row.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String
        Dim ni_cmd_same_level As Boolean

        ' Same level-six-to-level-one chained placeholder query as the spaced seventh-level
        ' handler.
        Dim cmd_seventh As New OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & left_anglebrac & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) ", con)
        Dim cmd_read_seventh As OleDbDataReader = cmd_seventh.ExecuteReader
        While cmd_read_seventh.Read
            databasecmd = cmd_read_seventh.Item("command")
            cmd_seq = cmd_typed_split(7)
            Dim identify_flag As Boolean = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(6) = cmd_typed_split(7)

                ' Descends into the eighth level when later tokens exist and the row has children.
                identify_flag = cmd_read_seventh.Item("nextlevel") = True And UBound(cmd_typed_split) > 7
                If identify_flag = True Then
                    cmdindex(7) = cmd_read_seventh.Item("cmd_index")
                    check_help_commandineighthlevel_withoutspace(cmd_read_seventh.Item("leaf_stmt"))
                End If
                ' The eighth token, index 7, is the last one typed, so this row is listed.
                identify_flag = UBound(cmd_typed_split) = 7

                If identify_flag = True Then
                    If cmd_read_seventh.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If cmd_read_seventh.Item("command") = "end_cmd" = True Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & cmd_read_seventh.Item("command")
                        End If
                        ' Pads to column 40. For example, a 6-character name gets 34 spaces before
                        ' its description.
                        cmd_help = cmd_help & Space(40 - (Len(cmd_read_seventh.Item("command")))) & cmd_read_seventh.Item("command_desc")
                    End If
                End If
                identify_flag = cmd_read_seventh.Item("nextlevel") = False And UBound(cmd_typed_split) > 7
                If identify_flag = True Then

                End If
                ' Any validated row stops the loop, so later placeholder rows at this level are
                ' never examined.
                Exit While
            End If
        End While
        cmd_read_seventh.Close()
    End Sub
    ''' <summary>
    ''' Sixth-level handler for input typed with a trailing space. It reads token cmd_typed_split(6)
    ''' into commands(5) and needs cmdindex(1) through cmdindex(5).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel(ByVal cmd_typed As String)
        Dim left_anglebrac As String = "<%"
        Dim cmd_full As String
        Dim databasecmd As String
        Dim cmd_leaf As Boolean
        Dim cmd_seq As String
        Dim ni_cmd_same_level As Boolean
        Dim cmdhelpstr_secondlevel As String = ""
        Dim identify_flag As Boolean

        ' Five nested subqueries limit the placeholders to children of the path resolved from
        ' level five back to level one.
        Dim cmd_sixth As New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & left_anglebrac & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) ", con)
        Dim cmd_read_sixth As OleDbDataReader = cmd_sixth.ExecuteReader
        While cmd_read_sixth.Read
            databasecmd = cmd_read_sixth.Item("command")
            cmd_seq = cmd_typed_split(6)
            identify_flag = identfier_syntax_validate(databasecmd, cmd_seq) 'to check whether netry is ipaddress
            If identify_flag = True Then
                commands(5) = cmd_typed_split(6)

                ' A terminal placeholder with a seventh or later token after it ends the loop with
                ' no help.
                identify_flag = cmd_read_sixth.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7
                If identify_flag = True Then
                    Exit While
                End If

                ' UBound = 6 means seven tokens, so the placeholder is the last word. Its
                ' children's help replaces cmd_help.
                identify_flag = cmd_read_sixth.Item("nextlevel") = True And UBound(cmd_typed_split) = 6
                If identify_flag = True Then
                    cmdindex(6) = cmd_read_sixth.Item("cmd_index")
                    cmd_leaf = cmd_read_sixth.Item("leaf_stmt")
                    ni_cmd_same_level = cmd_read_sixth.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, cmd_leaf, ni_cmd_same_level)
                    Exit While
                End If

                ' A terminal placeholder typed last only offers the carriage return line.
                identify_flag = cmd_read_sixth.Item("nextlevel") = False And UBound(cmd_typed_split) = 6
                If identify_flag = True Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & cmdhelpstr_secondlevel
                    Exit While
                End If
                ' More tokens follow, so cmdindex(6) is recorded and the seventh-level check
                ' continues resolving from there.
                identify_flag = cmd_read_sixth.Item("nextlevel") = True
                If identify_flag = True Then
                    cmdindex(6) = cmd_read_sixth.Item("cmd_index")
                    cmd_leaf = cmd_read_sixth.Item("leaf_stmt")
                    check_help_commandinseventhlevel(cmd_typed, cmd_leaf)
                End If

            End If
        End While
        cmd_read_sixth.Close()
    End Sub


End Class
