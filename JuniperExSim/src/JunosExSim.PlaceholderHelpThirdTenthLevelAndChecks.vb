' Matches a typed word against the placeholder entries of a command tree stored in the tables
' commands1 to commands10, then either builds help text in cmd_help or hands control to the next
' level's check. Each method selects the rows of one level whose command starts with "<" and whose
' chain of parents matches the indices already kept in cmdindex. It tests each row with
' identfier_syntax_validate against the word at the same position in cmd_typed_split. The first
' accepted row records the typed word in commands, may store its index for the next level, and
' then descends, appends help or stops. Every level depends on state left by the levels above it
' (cmd_typed_split, cmd_typed_words, cmdindex) and on the open connection modsim.con, so levels
' must be checked top-down.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Help for a placeholder at the seventh word (index 6) when the line ends without a trailing
    ''' space. If more words follow and the row has children, it descends into the seventh-level
    ''' check. If this is the last word, it adds one aligned help line for the row.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()
        Dim cmd_elements As String = "<%"
        Dim cmd_typed_element As String
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader

        ' The nested IN subqueries walk the parent chain. A commands6 row qualifies only if its
        ' ref points at the commands5 row named by cmdindex(5), whose ref points at cmdindex(4),
        ' and so on up to cmdindex(1) in commands1. No wildcard is added to the index values, so
        ' each LIKE on cmd_index acts as an exact match unless a value holds wildcard characters.
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & cmd_elements & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) ", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader

        While datareaderq_cmd_low_level.Read
            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            ' Rows are tried in reader order, and the first placeholder whose syntax check accepts
            ' the typed word wins. cmd_typed_split needs at least seven elements, or the access at
            ' index 6 throws.
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(6)) Then
                commands(5) = cmd_typed_split(6)
                ' A UBound above 6 means words follow this one. The row's cmd_index becomes the
                ' parent for the seventh level, and its leaf_stmt flag is passed down.
                If datareaderq_cmd_low_level.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = datareaderq_cmd_low_level.Item("cmd_index")
                    Call check_help_commandinseventhlevel_withoutspace(datareaderq_cmd_low_level.Item("leaf_stmt"))
                End If
                ' A UBound of exactly 6 means this placeholder is the last word typed, so help is
                ' listed for the row itself.
                If UBound(cmd_typed_split) = 6 Then
                    ' The line is shown unless the row is a leaf statement and the first word is
                    ' edit. For example, a leaf row typed after edit adds nothing.
                    If datareaderq_cmd_low_level.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If datareaderq_cmd_low_level.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & datareaderq_cmd_low_level.Item("command")
                        End If
                        ' The padding lines descriptions up in one column. A command of 16
                        ' characters gets 40 - 16 = 24 spaces. Space rejects a negative count, so
                        ' this layout assumes command texts of at most 40 characters.
                        cmd_help = cmd_help & Space(40 - Len(datareaderq_cmd_low_level.Item("command"))) & datareaderq_cmd_low_level.Item("command_desc")
                    End If
                End If
                ' The scan stops after the first accepted row, whether or not anything was added.
                Exit While
            End If
        End While
        datareaderq_cmd_low_level.Close()

    End Sub
    ''' <summary>
    ''' Placeholder check at the eleventh word (index 10) for help typed after a space. The
    ''' cmd_typed parameter is not read here.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel(ByVal cmd_typed As String)
        Dim cmd_elements1 As String = "<%"
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader
        Dim cmd_typed_element As String
        Dim startswithqmap As String = ""
        ' Same parent-chain filter as above, extended through cmdindex(9) in commands9.
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & cmd_elements1 & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) ", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read
            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(10)) Then
                commands(9) = cmd_typed_split(10)
                ' A terminal placeholder followed by more words gives no help. A row with children
                ' followed by more words matches none of these branches, so the loop goes on to
                ' the next row.
                If datareaderq_cmd_low_level.Item("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then
                    Exit While
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = True And UBound(cmd_typed_split) = 10 Then
                    Exit While
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & startswithqmap
                    Exit While
                End If
            End If
        End While
        datareaderq_cmd_low_level.Close()
    End Sub

    ''' <summary>
    ''' Variant for the line without a trailing space. When the eleventh word is the last one, it
    ''' lists the accepted placeholder with its padded description. This method never descends
    ''' further.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel_withoutspace()
        Dim cmd_elements1 As String = "<%"
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader
        Dim cmd_typed_element As String
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & cmd_elements1 & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) ", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read
            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(10)) Then
                commands(9) = cmd_typed_split(10)
                If UBound(cmd_typed_split) = 10 Then
                    ' Leaf rows are hidden only under edit, the same rule as the seventh-level
                    ' variant.
                    If datareaderq_cmd_low_level.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If datareaderq_cmd_low_level.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & datareaderq_cmd_low_level.Item("command")
                        End If
                        ' The description starts after padding to 40 characters, as in the other
                        ' help variants.
                        cmd_help = cmd_help & Space(40 - Len(datareaderq_cmd_low_level.Item("command"))) & datareaderq_cmd_low_level.Item("command_desc")
                    End If
                End If
                Exit While
            End If
        End While
        datareaderq_cmd_low_level.Close()
    End Sub

    ''' <summary>
    ''' Third-level placeholder check for help typed after a space. cmd_typed is passed on to the
    ''' deeper help builders.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel(ByVal cmd_typed As String)
        Dim cmd_elements As String = "<%"
        Dim cmd_typed_element As String
        Dim leaf_stmt As Boolean
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader
        Dim startswithqmap As String = ""
        Dim nextqcommand As Boolean
        ' Only two parent levels are chained here: commands2 through cmdindex(2) and commands1
        ' through cmdindex(1).
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & cmd_elements & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) ", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read
            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(3)) Then
                commands(2) = cmd_typed_split(3)
                ' The branches split on two things: whether the row has children (nextlevel), and
                ' whether the fourth word (index 3) is the last one typed.
                If datareaderq_cmd_low_level.Item("nextlevel") = False And UBound(cmd_typed_split) >= 4 Then
                    Exit While
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = True And UBound(cmd_typed_split) = 3 Then
                    cmdindex(3) = datareaderq_cmd_low_level.Item("cmd_index")
                    leaf_stmt = datareaderq_cmd_low_level.Item("leaf_stmt")
                    nextqcommand = datareaderq_cmd_low_level.Item("nextcmd_same_hierarchy")
                    ' This assigns rather than appends, so any earlier cmd_help text is replaced.
                    ' The new help list is built from this row's leaf_stmt and
                    ' nextcmd_same_hierarchy flags.
                    cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, leaf_stmt, nextqcommand)
                    Exit While
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = False And UBound(cmd_typed_split) = 3 Then
                    ' A terminal placeholder typed as the last word can only be followed by
                    ' carriage return.
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & startswithqmap
                    Exit While
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = True Then
                    cmdindex(3) = datareaderq_cmd_low_level.Item("cmd_index")
                    leaf_stmt = datareaderq_cmd_low_level.Item("leaf_stmt")
                    check_help_commandinfourthlevel(cmd_typed, leaf_stmt)
                End If
            End If
        End While
        datareaderq_cmd_low_level.Close()
    End Sub

    ''' <summary>
    ''' Third-level variant for the line without a trailing space. It either descends to the fourth
    ''' level or, when the fourth word is last, lists this placeholder.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()
        Dim cmd_elements As String = "<%"
        Dim cmd_typed_element As String
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader


        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & cmd_elements & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) ", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read
            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(3)) Then
                commands(2) = cmd_typed_split(3)
                ' UBound cannot be both above and equal to 3, so at most one of the next two
                ' blocks acts for the accepted row.
                If datareaderq_cmd_low_level.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    cmdindex(3) = datareaderq_cmd_low_level.Item("cmd_index")
                    Call check_help_commandinfourthlevel_withoutspace(datareaderq_cmd_low_level.Item("leaf_stmt"))
                End If
                If UBound(cmd_typed_split) = 3 Then
                    ' The same edit and leaf rule as the other without-space variants decides
                    ' whether the line appears.
                    If datareaderq_cmd_low_level.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If datareaderq_cmd_low_level.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & datareaderq_cmd_low_level.Item("command")
                        End If
                        ' With a command of 10 characters, 30 spaces are inserted before
                        ' command_desc.
                        cmd_help = cmd_help & Space(40 - Len(datareaderq_cmd_low_level.Item("command"))) & datareaderq_cmd_low_level.Item("command_desc")
                    End If
                End If
                Exit While
            End If
        End While
        datareaderq_cmd_low_level.Close()
    End Sub

    ''' <summary>
    ''' Returns whatever the tenth-level check chosen below returns. If no row is accepted, or the
    ''' accepted row has no children, the return value is never assigned and the function returns
    ''' Nothing.
    ''' </summary>
    Private Function anglebrac_checkfor_ninethlevel() As String
        Dim cmd_elements As String = "<%"
        Dim cmd_typed_element As String
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader

        ' Unlike the help routines, this chain reads cmdindex one position lower. cmdindex(0)
        ' names the commands1 row and cmdindex(7) the commands8 row, and the accepted ninth-level
        ' row is stored in cmdindex(8).
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & cmd_elements & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read

            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(8)) Then

                ' With at least nine words and a row that has children, the lookup continues into
                ' the tenth level. The row's first column, Item(0), is taken as its index.
                ' cmd_status is preset to "Command Not Found" before delegating.
                If datareaderq_cmd_low_level.Item("nextlevel") = True And cmd_typed_words >= 9 Then
                    cmdindex(8) = datareaderq_cmd_low_level.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_ninethlevel = check_commandin_tenthlevel()
                End If

                ' The empty first branch makes a terminal placeholder a no-op. Only a row with
                ' children and exactly eight words reaches the next-command lookup. For example,
                ' with cmd_typed_words = 8 the earlier test (>= 9) fails, so only this call sets
                ' the result.
                If datareaderq_cmd_low_level.Item("nextlevel") = False And cmd_typed_words >= 8 Then
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = True And cmd_typed_words = 8 Then
                    cmdindex(8) = datareaderq_cmd_low_level.Item(0)
                    anglebrac_checkfor_ninethlevel = check_nextcommandin_tenthlevel()
                End If
                Exit While
            End If
        End While
        datareaderq_cmd_low_level.Close()

    End Function

    ''' <summary>
    ''' Second-level placeholder match for command checking rather than help. It returns the
    ''' third-level result, or Nothing when nothing deeper is checked.
    ''' </summary>
    Private Function anglebrac_checkfor_seclevel() As String
        Dim cmd_elements As String = "<%"
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader
        Dim cmd_typed_element As String

        ' The parent is taken from cmdindex(0), so this family of functions stores level k in
        ' cmdindex(k - 1).
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & cmd_elements & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read
            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(1)) Then

                ' At least two words plus a row with children means a third word must be checked.
                ' The accepted row's first column becomes cmdindex(1).
                If datareaderq_cmd_low_level.Item("nextlevel") = True And cmd_typed_words >= 2 Then
                    cmdindex(1) = datareaderq_cmd_low_level.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_seclevel = check_commandin_thirdlevel()
                End If

                ' Exactly one word with a row that has children leads to the next-command lookup
                ' at the third level. A terminal row returns Nothing.
                If datareaderq_cmd_low_level.Item("nextlevel") = False And cmd_typed_words >= 1 Then

                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = True And cmd_typed_words = 1 Then
                    cmdindex(1) = datareaderq_cmd_low_level.Item(0)
                    anglebrac_checkfor_seclevel = check_nextcommandin_thirdlevel()

                End If
                Exit While
            End If
        End While

        datareaderq_cmd_low_level.Close()


    End Function

    ''' <summary>
    ''' Seventh-level placeholder match for command checking. It delegates to the eighth level,
    ''' using the same word-count rules as the second- and ninth-level functions.
    ''' </summary>
    Private Function anglebrac_checkfor_seventhlevel() As String
        Dim cmd_elements As String = "<%"
        Dim cmd_typed_element As String
        Dim dbq_cmd_low_level As OleDb.OleDbCommand
        Dim datareaderq_cmd_low_level As OleDb.OleDbDataReader

        ' The chain runs from cmdindex(0) for commands1 up to cmdindex(5) for commands6.
        dbq_cmd_low_level = New OleDb.OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & cmd_elements & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", modsim.con)
        datareaderq_cmd_low_level = dbq_cmd_low_level.ExecuteReader
        While datareaderq_cmd_low_level.Read

            cmd_typed_element = datareaderq_cmd_low_level.Item("command")
            If identfier_syntax_validate(cmd_typed_element, cmd_typed_split(6)) Then

                ' For example, cmd_typed_words = 7 with a row that has children stores the row in
                ' cmdindex(6) and runs the eighth-level check.
                If datareaderq_cmd_low_level.Item("nextlevel") = True And cmd_typed_words >= 7 Then
                    cmdindex(6) = datareaderq_cmd_low_level.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_seventhlevel = check_commandin_eighthlevel()
                End If

                ' Only exactly six words with a row that has children reaches the next-command
                ' lookup. In every case, the scan stops at the first accepted row.
                If datareaderq_cmd_low_level.Item("nextlevel") = False And cmd_typed_words >= 6 Then
                ElseIf datareaderq_cmd_low_level.Item("nextlevel") = True And cmd_typed_words = 6 Then
                    cmdindex(6) = datareaderq_cmd_low_level.Item(0)
                    anglebrac_checkfor_seventhlevel = check_nextcommandin_eigthlevel()

                End If
                Exit While
            End If
        End While
        datareaderq_cmd_low_level.Close()

    End Function

End Class
