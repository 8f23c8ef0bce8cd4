' Validates interface names typed into the simulated device CLI, builds ldp and mpls configuration
' text from per-interface flags in the database, and resolves the typed word at command levels
' four, five and eight against the commandsN tables. All of it works through the shared connection
' con and shared state such as system_device, cmd_typed_split, cmdindex, cmd_edit, device_cat and
' commands, and the interface check also writes cmd_status. Each level resolver counts prefix
' matches for the typed word under the parent chain stored in cmdindex, then returns the full
' command, "Ambigiuos Command", "Identifier" or "Command Not Found". cmdindex must already hold
' the indexes of the lower levels before a resolver runs.
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports System.Math
Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Returns True only when identifier_value exists as an interface of system_device in
    ''' interface_details_temp and also passes the name-format rules for its interface family; on
    ''' failure it may leave a reason in cmd_status.
    ''' </summary>
    Private Function check_intandneighname(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        check_intandneighname = False
        ' intname_val_split starts with one empty slot, so UBound is 0 unless a slash split
        ' happens later; the poe uplink check depends on this.
        Dim intname_split() As String, intname_val_split(0) As String 'used in case of interface
        Dim cmd12 As OleDbCommand = New OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[interface_name] = ?", con)
        cmd12.Parameters.AddWithValue("?", If(system_device, ""))
        cmd12.Parameters.AddWithValue("?", If(identifier_value, ""))
        ' Without a matching row nothing else is checked, and the result stays False.
        Dim reader12 As OleDbDataReader = cmd12.ExecuteReader()
        If reader12.HasRows Then
            reader12.Read()
            Dim intname As String, loopback_num As String, char_check As Boolean, asc_value As Integer
            intname_split = Split(identifier_value, "-", , CompareMethod.Binary)
            ' Accepts only names with exactly one hyphen and one of the seven listed prefixes,
            ' compared case-insensitively, e.g. "GE-0/1/2" splits into "GE" and "0/1/2".
            If UBound(intname_split) = 1 And (StrComp(intname_split(0), "so", CompareMethod.Text) = 0 Or StrComp(intname_split(0), "fe", CompareMethod.Text) = 0 Or StrComp(intname_split(0), "ge", CompareMethod.Text) = 0 Or StrComp(intname_split(0), "se", CompareMethod.Text) = 0 Or StrComp(intname_split(0), "e1", CompareMethod.Text) = 0 Or StrComp(intname_split(0), "t1", CompareMethod.Text) = 0 Or StrComp(intname_split(0), "t3", CompareMethod.Text) = 0) Then
                intname_val_split = Split(intname_split(1), "/", , CompareMethod.Binary)
                ' Requires exactly three slash-separated parts, e.g. "0/1/2" gives "0", "1", "2";
                ' "0/1" or "0/1/2/3" is left False.
                If UBound(intname_val_split) = 2 Then
                    For i = 0 To 2
                        char_check = False
                        intname = intname_val_split(i)
                        ' Each character is checked by peeling off the leftmost one until the part
                        ' is used up; an empty part skips this loop, so char_check stays False and
                        ' the name is rejected.
                        For j = 1 To Len(intname_val_split(i))
                            asc_value = Asc(Strings.Left(intname, 1))
                            ' ASCII 48 to 57 are the characters "0" to "9".
                            If asc_value >= 48 And asc_value <= 57 Then
                                char_check = True
                            Else : char_check = False : Exit For
                            End If
                            intname = Strings.Right(intname, Len(intname) - 1)

                        Next
                        ' One non-digit part ends the outer loop, so char_check reports on every
                        ' part only when all of them are numeric.
                        If char_check = False Then Exit For
                    Next
                    ' When dev_used_ind is 1, each part must also fall in 0 to 3 after numeric
                    ' conversion, so "ge-0/3/1" passes and "ge-0/4/1" fails; when it is 2, the
                    ' digit check alone is enough.
                    If char_check = True And dev_used_ind = 1 Then
                        check_intandneighname = True
                        For i = 0 To 2
                            ' The same three fixed parts are tested on every pass, so the outcome
                            ' does not change with i.
                            If intname_val_split(0) < 0 Or intname_val_split(0) > 3 Or intname_val_split(1) < 0 Or intname_val_split(1) > 3 Or intname_val_split(2) < 0 Or intname_val_split(2) > 3 Then 'if some how after checking for characters in rest parts of name, the input doesn't contain characters
                                check_intandneighname = False
                                Exit For
                            End If

                        Next
                    ElseIf char_check = True And dev_used_ind = 2 Then
                        check_intandneighname = True
                    End If
                End If
            ElseIf InStr(identifier_value, "lo", CompareMethod.Binary) = 1 Then
                loopback_num = Strings.Right(identifier_value, Len(identifier_value) - 2)
                char_check = False
                intname = loopback_num
                For i = 1 To Len(loopback_num)
                    asc_value = Asc(Strings.Left(intname, 1))
                    If asc_value >= 48 And asc_value <= 57 Then
                        char_check = True
                    Else : char_check = False : Exit For
                    End If
                    intname = Strings.Right(intname, Len(intname) - 1)
                Next
                If char_check = True Then
                    If loopback_num = 0 Then
                        check_intandneighname = True
                    End If
                End If
            ElseIf InStr(identifier_value, "e0", CompareMethod.Binary) = 1 Or InStr(identifier_value, "Ethernet0", CompareMethod.Binary) = 1 Or InStr(identifier_value, "ethernet0", CompareMethod.Binary) = 1 Then
                check_intandneighname = True
            End If
            ' For poe on this model, the decision made above is replaced: only ge-0/0/0 to
            ' ge-0/0/7 give True. For example, ge-0/0/9 fails all eight comparisons, so the result
            ' is False and the message is set.
            If device_cat = "EX3200-24T" And commands(0) = "poe" Then
                For i = 0 To 7
                    If identifier_value = "ge-0/0/" & i Then
                        check_intandneighname = True
                        Exit For
                    Else
                        check_intandneighname = False
                        cmd_status = "This command is supported only for first 8 ports"
                    End If
                Next
            ElseIf device_cat = "EX2200-24P-4G" And commands(0) = "poe" Then
                ' The second slash part marks the port group, so "ge-0/1/0" gives False with the
                ' uplink message, while "ge-0/0/5" leaves the earlier result unchanged; a name
                ' never split on slashes has UBound 0 and is skipped.
                If UBound(intname_val_split) >= 1 AndAlso intname_val_split(1) > 0 Then
                    check_intandneighname = False
                    cmd_status = "This command is not supported for uplink ports"
                End If
            End If
        Else : cmd_status = cmd_status & "or particular interface not found for this router/switch"
        End If
        reader12.Close()
    End Function
    ''' <summary>
    ''' Builds an indented ldp block from interfaces whose MPLS_det_pmt row has a true flag in
    ''' column 4, or returns "" when there is nothing to list.
    ''' </summary>
    Private Function check_ldpprotocolenabled() As String
        Dim cmd14 As OleDbCommand, reader14 As OleDbDataReader, mpls_det As Boolean, discont_vals() As String, mpls_dets As OleDbDataReader
        check_ldpprotocolenabled = ""
        ReDim discont_vals(0)
        ' LIKE is used with the plain device name and no wildcards added; if no row matches,
        ' dev_num stays 0 and the later queries use device number 0.
        cmd14 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd14.Parameters.AddWithValue("?", If(system_device, ""))
        reader14 = cmd14.ExecuteReader
        Dim dev_num As Integer, flag As Integer, intname As String, i As Integer
        If reader14.HasRows Then
            reader14.Read()
            dev_num = reader14.Item(0)
        End If
        reader14.Close()
        cmd14 = New OleDbCommand("select * from interface_details_pmt where dev_num=" & dev_num, con)  'check for interfaces defined
        reader14 = cmd14.ExecuteReader
        ' i counts every interface of the device and flag counts the flagged ones; the first
        ' column of each interface row is taken as the interface name.
        While reader14.Read
            intname = reader14.Item(0)
            cmd14 = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & dev_num & " and interface_name=?", con)
            cmd14.Parameters.AddWithValue("?", intname)
            mpls_dets = cmd14.ExecuteReader
            If mpls_dets.HasRows Then
                mpls_dets.Read()
                mpls_det = mpls_dets.Item(4)
                If mpls_det = True Then
                    ' The name fills the current last slot and the array then grows by one, so it
                    ' always ends in an empty slot and UBound equals the number of names stored.
                    discont_vals(UBound(discont_vals)) = intname
                    ReDim Preserve discont_vals(UBound(discont_vals) + 1)
                    flag = flag + 1 'telling if interfaces are enabled
                End If
            End If
            mpls_dets.Close()
            i = i + 1
        End While
        reader14.Close()
        ' Example: 3 interfaces all flagged give flag = i = 3 and the single "interface all;"
        ' form; 2 of 3 flagged give flag 2, i 3, and a block listing those 2 names, each on its
        ' own line indented 15 spaces inside braces indented 10.
        If flag = i Then 'if all interfaces has mpls enabled then just return ldp{interface all}
            check_ldpprotocolenabled = Space(10) & "ldp{" & vbNewLine & Space(15) & "interface all;" & vbNewLine & Space(10) & "}"
        ElseIf UBound(discont_vals) > 0 Then
            check_ldpprotocolenabled = Space(10) & "ldp{"
            For i = 0 To UBound(discont_vals) - 1
                check_ldpprotocolenabled = check_ldpprotocolenabled & vbNewLine & Space(15) & "interface " & discont_vals(i)
            Next
            check_ldpprotocolenabled = check_ldpprotocolenabled & vbNewLine & Space(10) & "}"
        End If
    End Function
    ''' <summary>
    ''' Works the same way as the ldp builder, but reads the flag from column 3 of MPLS_det_pmt and
    ''' wraps the result in mpls{ }.
    ''' </summary>
    Private Function check_mplsprotocolenabled() As String
        Dim cmd14 As OleDbCommand, reader14 As OleDbDataReader, mpls_det As Boolean, discont_vals() As String, mpls_dets As OleDbDataReader
        check_mplsprotocolenabled = ""
        ReDim discont_vals(0)
        cmd14 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd14.Parameters.AddWithValue("?", If(system_device, ""))
        reader14 = cmd14.ExecuteReader
        Dim dev_num As Integer, flag As Integer, intname As String, i As Integer
        If reader14.HasRows Then
            reader14.Read()
            dev_num = reader14.Item(0)
        End If
        reader14.Close()
        cmd14 = New OleDbCommand("select * from interface_details_pmt where dev_num=" & dev_num, con)  'check for interfaces defined
        reader14 = cmd14.ExecuteReader
        While reader14.Read
            intname = reader14.Item(0)
            cmd14 = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & dev_num & " and interface_name=?", con)
            cmd14.Parameters.AddWithValue("?", intname)
            mpls_dets = cmd14.ExecuteReader
            If mpls_dets.HasRows Then
                mpls_dets.Read()
                mpls_det = mpls_dets.Item(3)
                If mpls_det = True Then
                    discont_vals(UBound(discont_vals)) = intname
                    ReDim Preserve discont_vals(UBound(discont_vals) + 1)
                    flag = flag + 1 'telling if interfaces are enabled
                End If
            End If
            mpls_dets.Close()
            i = i + 1
        End While
        reader14.Close()
        If flag = i Then 'if all interfaces has mpls enabled then just return mpls{interface all}
            check_mplsprotocolenabled = Space(10) & "mpls{" & vbNewLine & Space(15) & "interface all;" & vbNewLine & Space(10) & "}"
        ElseIf UBound(discont_vals) > 0 Then
            check_mplsprotocolenabled = Space(10) & "mpls{"
            For i = 0 To UBound(discont_vals) - 1
                check_mplsprotocolenabled = check_mplsprotocolenabled & vbNewLine & Space(15) & "interface " & discont_vals(i)
            Next
            check_mplsprotocolenabled = check_mplsprotocolenabled & vbNewLine & Space(10) & "}"
        End If
    End Function
    ''' <summary>
    ''' Resolves the eighth typed word (cmd_typed_split(7)) against commands8, restricted to the
    ''' rows reached through the chain of cmd_index values stored in cmdindex(0) to cmdindex(6).
    ''' </summary>
    Private Function check_nextcommandin_eigthlevel() As String
        ' Adding % makes the typed word a prefix pattern, so an abbreviation matches every command
        ' that starts with it; a stays "<%" to select placeholder entries whose command text
        ' begins with "<".
        Dim a As String = "<%", c As String = cmd_typed_split(7) & "%", cmd16 As OleDbCommand, reader16 As OleDbDataReader, i As Integer, cmdi, cmdn As String
        ' Each nested IN restricts one level to the children of the matching cmd_index one level
        ' down, so only commands under the path already typed are considered.
        cmdi = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))"
        i = 0
        cmd16 = New OleDbCommand(cmdi, con)
        cmd16.Parameters.AddWithValue("?", c)
        reader16 = cmd16.ExecuteReader
        ' Only the number of matching rows matters here, since it decides which of the three cases
        ' below applies.
        While reader16.Read
            i = i + 1
        End While
        reader16.Close()
        If i = 0 Then 'if the a wild card match not found in last level
            check_nextcommandin_eigthlevel = "Command Not Found"
            ' With no literal match, the typed word may still be a user-supplied value, so each
            ' placeholder entry at this level is tried in turn.
            cmd16 = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & a & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)
            'finding the a wild card match to check if exists
            reader16 = cmd16.ExecuteReader
            While reader16.Read
                cmdn = reader16.Item("command") 'storing database command index
                ' The first placeholder whose syntax accepts the typed word gives "Identifier"; if
                ' none does, the "Command Not Found" set above is kept.
                If identfier_syntax_validate(cmdn, cmd_typed_split(7)) Then
                    check_nextcommandin_eigthlevel = "Identifier"
                    Exit While
                End If
            End While
            reader16.Close()
        ElseIf i >= 2 Then
            ' Two or more prefix matches, e.g. a short abbreviation shared by two commands, cannot
            ' be resolved to a single command.
            check_nextcommandin_eigthlevel = "Ambigiuos Command"
        ElseIf i = 1 Then
            ' The count loop has already used up the first reader, so the query is run again to
            ' read the single matching row.
            cmd16 = New OleDbCommand(cmdi, con)
            cmd16.Parameters.AddWithValue("?", c)
            reader16 = cmd16.ExecuteReader
            reader16.Read()
            check_nextcommandin_eigthlevel = "Command Not Found"
            ' The full command text is returned unless the row is a leaf statement while cmd_edit
            ' is "edit"; in that case "Command Not Found" is kept.
            If (reader16.Item("leaf_stmt") = False Or Not cmd_edit = "edit") Then check_nextcommandin_eigthlevel = reader16.Item("command")
            reader16.Close()
        End If
    End Function
    ''' <summary>
    ''' Works like the eighth-level resolver, but for the fifth typed word against commands5,
    ''' checked under cmdindex(0) to cmdindex(3).
    ''' </summary>
    Private Function check_nextcommandin_fifthlevel() As String
        Dim a As String = "<%", c As String = cmd_typed_split(4) & "%", cmd7 As OleDbCommand, reader7 As OleDbDataReader, i As Integer, cmdi, cmdn As String
        cmdi = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))"

        cmd7 = New OleDbCommand(cmdi, con)
        cmd7.Parameters.AddWithValue("?", c)
        reader7 = cmd7.ExecuteReader
        i = 0
        While reader7.Read
            i = i + 1
        End While
        reader7.Close()
        ' Zero prefix matches leads to the placeholder search, where identfier_syntax_validate
        ' decides between "Identifier" and "Command Not Found".
        If i = 0 Then 'if the wild card match not found in last level
            check_nextcommandin_fifthlevel = "Command Not Found"
            cmd7 = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & a & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))", con)
            'finding the wild card match to check if exists
            reader7 = cmd7.ExecuteReader
            While reader7.Read
                cmdn = reader7.Item("command") 'storing database command index
                If identfier_syntax_validate(cmdn, cmd_typed_split(4)) Then
                    check_nextcommandin_fifthlevel = "Identifier"
                    Exit While
                End If
            End While
            reader7.Close()
        ElseIf i >= 2 Then
            check_nextcommandin_fifthlevel = "Ambigiuos Command"
        ElseIf i = 1 Then
            ' The count query is run again to fetch the single matching row, and the leaf_stmt and
            ' edit-mode rule below decides the result.
            cmd7 = New OleDbCommand(cmdi, con)
            cmd7.Parameters.AddWithValue("?", c)
            reader7 = cmd7.ExecuteReader
            reader7.Read()
            check_nextcommandin_fifthlevel = "Command Not Found"
            If (reader7.Item("leaf_stmt") = False Or Not cmd_edit = "edit") Then check_nextcommandin_fifthlevel = reader7.Item("command")
            reader7.Close()
        End If
    End Function
    ''' <summary>
    ''' Works like the other level resolvers, but for the fourth typed word against commands4,
    ''' checked under cmdindex(0) to cmdindex(2).
    ''' </summary>
    Private Function check_nextcommandin_fourthlevel() As String
        Dim a As String = "<%", c As String = cmd_typed_split(3) & "%", cmd6 As OleDbCommand, reader6 As OleDbDataReader, i As Integer, cmdn As String
        cmd6 = New OleDbCommand("SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))", con)
        cmd6.Parameters.AddWithValue("?", c)
        reader6 = cmd6.ExecuteReader
        ' i is not assigned before this loop; a Visual Basic Integer local starts at 0, so it
        ' counts from zero.
        While reader6.Read
            i = i + 1
        End While
        reader6.Close()
        If i = 0 Then 'if the wild card match not found in last level
            check_nextcommandin_fourthlevel = "Command Not Found"
            cmd6 = New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & a & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))", con)
            'finding the wild card match to check if exists
            reader6 = cmd6.ExecuteReader
            While reader6.Read
                cmdn = reader6.Item("command") 'storing database command index
                If identfier_syntax_validate(cmdn, cmd_typed_split(3)) Then
                    check_nextcommandin_fourthlevel = "Identifier"
                    Exit While
                End If
            End While
            reader6.Close()
        ElseIf i >= 2 Then
            check_nextcommandin_fourthlevel = "Ambigiuos Command"
        ElseIf i = 1 Then
            ' The same query text is written out again here to reopen the single match, so the two
            ' copies must be kept identical when editing either one.
            cmd6 = New OleDbCommand("SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))", con)
            cmd6.Parameters.AddWithValue("?", c)
            reader6 = cmd6.ExecuteReader
            reader6.Read()
            check_nextcommandin_fourthlevel = "Command Not Found"
            If (reader6.Item("leaf_stmt") = False Or Not cmd_edit = "edit") Then check_nextcommandin_fourthlevel = reader6.Item("command")
            reader6.Close()
        End If
    End Function
End Class
