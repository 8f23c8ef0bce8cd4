' Validates typed CLI words against placeholder rows in the levelled command tables, handles the
' annotate statement, records BGP settings for the current device, checks bridge priority values
' and merges a computed route into the stored path list. The placeholder checks share cmdindex,
' cmd_typed_split, cmd_typed_words and cmd_status with the rest of the class. Before a level-n
' check runs, cmdindex(0) to cmdindex(n-2) must hold the rows matched at the levels above, and a
' matching row hands control to the next level's check. The BGP routines key every row by the
' dev_num found for modsim.system_device, and the neighbor routine needs an AS number already
' stored by BGP_table_add.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    '************************specific to cli********************************
    '***********function for checking the identifier at the sixth level in the heirarchy************************

    Private Function anglebrac_checkfor_sixthlevel() As String
        ' Only rows whose command text matches this LIKE pattern are considered: entries beginning
        ' with '<', where % is the OleDb wildcard. These are checked as identifiers rather than
        ' compared word for word.
        Dim head As String = "<%"
        Dim Cmdref As OleDbCommand
        Dim cmdread As OleDbDataReader
        Dim cmdtxt As String
        Dim cmdtypword As String

        ' The nested IN subqueries keep only children of the chain already matched, since each
        ' level's ref must equal the cmd_index chosen one level up. cmdindex(0) to cmdindex(4)
        ' must be set before this runs.
        Cmdref = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & head & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))", modsim.con)
        cmdread = Cmdref.ExecuteReader()

        While cmdread.Read()
            cmdtxt = cmdread.Item("command")
            ' cmd_typed_split(5) is the sixth typed word, the value tested against each
            ' candidate's identifier syntax.
            cmdtypword = cmd_typed_split(5)

            ' Only the first row whose syntax accepts the word is acted on, because the Exit While
            ' at the end of this block stops the scan. If no row accepts it, the function returns
            ' Nothing and cmd_status is left unchanged.
            If identfier_syntax_validate(cmdtxt, cmdtypword) Then
                ' When more words remain, the row is recorded in cmdindex(5) and matching
                ' continues at the seventh level. cmd_status is preset so it stays at the
                ' not-found message unless the deeper check changes it.
                If cmdread.Item("nextlevel") = True And cmd_typed_words >= 6 Then
                    cmdindex(5) = cmdread.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_sixthlevel = check_commandin_seventhlevel()
                End If
                ' A leaf row (nextlevel False) ends the scan with no result assigned. The ElseIf
                ' covers a row with children when the count is exactly five, handing over to
                ' check_nextcommandin_seventhlevel instead.
                If cmdread.Item("nextlevel") = False And cmd_typed_words >= 5 Then

                    Exit While
                ElseIf cmdread.Item("nextlevel") = True And cmd_typed_words = 5 Then
                    cmdindex(5) = cmdread.Item(0)
                    anglebrac_checkfor_sixthlevel = check_nextcommandin_seventhlevel()
                End If
                Exit While

            End If
        End While
        cmdread.Close()

    End Function
    '***********function for checking the identifier at the tenth level in the heirarchy************************

    Private Function anglebrac_checkfor_tenthlevel() As String
        ' Uses the same placeholder LIKE filter as the sixth-level check, here applied to
        ' commands10.
        Dim head As String = "<%"
        Dim Cmdref As OleDbCommand
        Dim cmdread As OleDbDataReader
        Dim cmdtxt As String
        Dim cmdtypword As String

        ' Requires cmdindex(0) to cmdindex(8) to hold the indexes matched at levels one to nine.
        ' The nine nested subqueries keep only rows under that chain.
        Cmdref = New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & head & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))", modsim.con)
        cmdread = Cmdref.ExecuteReader()

        While cmdread.Read()
            cmdtxt = cmdread.Item("command")
            cmdtypword = cmd_typed_split(9)

            ' No deeper table is queried from here, so the result string is never assigned. The
            ' only effects are on cmd_status and, when exactly eight words are typed, on
            ' cmdindex(8).
            If identfier_syntax_validate(cmdtxt, cmdtypword) Then
                ' A row with children, when ten or more words are typed, leaves cmd_status at the
                ' not-found message, since no level past ten is searched.
                If cmdread.Item("nextlevel") = True And cmd_typed_words >= 10 Then
                    cmd_status = "Command Not Found"
                End If
                If cmdread.Item("nextlevel") = False And cmd_typed_words >= 9 Then

                    Exit While
                ElseIf cmdread.Item("nextlevel") = True And cmd_typed_words = 8 Then
                    cmdindex(8) = cmdread.Item(0)
                End If
                Exit While

            End If
        End While
        cmdread.Close()

    End Function
    Private Function anglebrac_checkfor_thirdlevel() As String
        Dim head As String = "<%"
        Dim Cmdref As OleDbCommand
        Dim cmdread As OleDbDataReader
        Dim cmdtxt As String
        Dim cmdtypword As String

        ' Requires cmdindex(0) and cmdindex(1). cmd_typed_split(2), the third word, is validated
        ' against each placeholder row.
        Cmdref = New OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & head & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))", modsim.con)
        cmdread = Cmdref.ExecuteReader()

        While cmdread.Read()
            cmdtxt = cmdread.Item("command")
            cmdtypword = cmd_typed_split(2)

            If identfier_syntax_validate(cmdtxt, cmdtypword) Then
                ' Follows the same flow as the sixth-level check, one tier lower. A match with
                ' three or more words stores cmdindex(2) and descends to
                ' check_commandin_fourthlevel, while exactly two words hands over to
                ' check_nextcommandin_fourthlevel.
                If cmdread.Item("nextlevel") = True And cmd_typed_words >= 3 Then
                    cmdindex(2) = cmdread.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_thirdlevel = check_commandin_fourthlevel()
                End If
                If cmdread.Item("nextlevel") = False And cmd_typed_words >= 2 Then

                    Exit While
                ElseIf cmdread.Item("nextlevel") = True And cmd_typed_words = 2 Then
                    cmdindex(2) = cmdread.Item(0)
                    anglebrac_checkfor_thirdlevel = check_nextcommandin_fourthlevel()
                End If
                Exit While

            End If
        End While
        cmdread.Close()

    End Function

    Public Sub annotate_check(ByVal cmd_comment As String)

        Dim tmpstring As String = ""
        Dim banner_text As String = ""
        Dim syscom As String
        Dim banner() As String
        Dim syscom_temp() As String
        Dim comment_only As String
        Dim comment As String
        Dim comment_split() As String
        Dim total_cmd() As String
        Dim i, d, c, t, z As Integer

        ' The last double quote must be the final character. An empty string also passes here
        ' because InStrRev and Len both give 0, and only that case reaches the no-quote message
        ' below.
        If InStrRev(cmd_comment, """") <> Len(cmd_comment) Then
            cmd_status = "Comment should be with in double quotes"
        Else
            If InStr(cmd_comment, """") = 0 Then
                cmd_status = "Please type the comment after the statement in Double quotes"
            Else
                ' comment keeps everything from the first quote onward, quotes included. Example:
                ' annotate system "hi" has 20 characters with the first quote at 17, so Right
                ' takes 20 - 16 = 4 characters, giving "hi" with its quotes.
                comment = Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, """") - 1))
                comment = Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, """") - 1))

                ' syscom is the text before the first quote; trimmed, the example gives annotate
                ' system.
                syscom = Microsoft.VisualBasic.Left(cmd_comment, Len(cmd_comment) - Len(Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, """") - 1))))
                syscom = Trim(syscom)
                comment_only = syscom
                ' Dropping the first word leaves the statement being annotated, e.g. system. If
                ' there is only one word, comment_only stays as the whole text.
                comment_split = Split(comment_only, " ")
                If UBound(comment_split) > 0 Then
                    comment_only = comment_split(1)
                End If
                For i = 2 To UBound(comment_split)
                    comment_only = comment_only & " " & comment_split(i)
                Next
                ' Strips the banner's first and last characters, then keeps its words after the
                ' first, so [edit protocols] gives protocols. A one-word banner leaves banner_text
                ' empty. cmd_banner needs at least two characters, because a negative length makes
                ' Left or Right throw.
                tmpstring = Microsoft.VisualBasic.Left(modsim.cmd_banner, Len(modsim.cmd_banner) - 1)
                tmpstring = Microsoft.VisualBasic.Right(tmpstring, Len(tmpstring) - 1)

                banner = Split(tmpstring, " ")
                If UBound(banner) > 0 Then
                    banner_text = banner(1)
                    For t = 2 To UBound(banner)
                        banner_text = banner_text & " " & banner(t)
                    Next
                End If
                ' The path checked is the banner context followed by the typed words after the
                ' command keyword. With banner protocols and input annotate bgp, it becomes
                ' annotate protocols bgp.
                total_cmd = Split(syscom, " ")
                If UBound(total_cmd) > 0 Then
                    If banner_text <> "" Then
                        syscom = banner_text
                        For z = 1 To UBound(total_cmd)
                            syscom = syscom & " " & total_cmd(z)
                        Next
                    Else
                        syscom = total_cmd(1)
                        For d = 2 To UBound(total_cmd)
                            syscom = syscom & " " & total_cmd(d)
                        Next
                    End If
                End If
                syscom = "annotate " & syscom

                ' The comment is stored only when statementpath_check accepts that path.
                ' comment_insert receives the raw banner, the path without banner context, and the
                ' quoted comment.
                If statementpath_check(syscom) Then
                    syscom_temp = Split(syscom, " ")
                    syscom = syscom_temp(1)
                    For c = 2 To UBound(syscom_temp)
                        syscom = syscom & " " & syscom_temp(c)
                    Next


                    comment_insert(modsim.cmd_banner, comment_only, comment)
                End If
            End If
        End If
    End Sub
    '*********************
    Private Sub BGP_table_add(ByVal tmpstr As String, ByVal tmpstrvalue As String)
        Dim cmdr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim dev_index As Integer
        ' Every BGP row is keyed by the device number of modsim.system_device. That device must
        ' exist in dev_names, because reading column 0 with no row raises an exception.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", modsim.con)
        cmd.Parameters.AddWithValue("?", modsim.system_device)
        cmdr = cmd.ExecuteReader
        cmdr.Read()
        dev_index = cmdr(0)
        cmdr.Close()
        ' Performs an upsert for one setting. If a row exists for the device, the named column is
        ' updated; otherwise a new row is created with only that column and dev_num set.
        cmd = New OleDbCommand("select * from BGP_details_temp where dev_num=" & dev_index, modsim.con)
        cmdr = cmd.ExecuteReader

        If cmdr.HasRows Then
            cmdr.Read()
            ' tmpstr selects the column, and any value other than router-id or autonomous-system
            ' changes nothing. The If(...,"") stores an empty string when the value is Nothing.
            If tmpstr = "router-id" Then
                cmd = New OleDbCommand("update BGP_details_temp set router_id=? where dev_num=" & dev_index, modsim.con)
                cmd.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                cmd = New OleDbCommand("update BGP_details_temp set as_number=? where dev_num=" & dev_index, modsim.con)
                cmd.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd.ExecuteNonQuery()
            End If
        Else
            If tmpstr = "router-id" Then
                cmd = New OleDbCommand("insert into BGP_details_temp(router_id,dev_num) values(?," & dev_index & ")", modsim.con)
                cmd.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                cmd = New OleDbCommand("insert into BGP_details_temp(as_number,dev_num) values(?," & dev_index & ")", modsim.con)
                cmd.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd.ExecuteNonQuery()
            End If
        End If

        cmdr.Close()
    End Sub
    '******************************

    '******************************
    Private Sub BGP_table_addneighborinfo()
        Dim cmdr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim dev_index As Integer
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", modsim.con)
        cmd.Parameters.AddWithValue("?", modsim.system_device)
        cmdr = cmd.ExecuteReader
        cmdr.Read()
        dev_index = cmdr(0)
        cmdr.Close()
        ' Neighbor settings are accepted only after BGP_table_add has stored a nonzero AS number
        ' for this device.
        cmd = New OleDbCommand("select * from BGP_details_temp where dev_num=" & dev_index & " and as_number<>0", modsim.con)
        cmdr = cmd.ExecuteReader


        If cmdr.HasRows Then
            Dim ass_num As Long

            cmdr.Read()
            ' Column 0 of the first matching row is kept as a Long and passed on in the peer-as
            ' case.
            ass_num = CLng(cmdr.Item(0))

            ' commands holds the split statement: position 2 is group, 3 the group name, 4 the
            ' setting keyword and 5 its value, e.g. group G1 type internal.
            If commands(2) = "group" And commands(4) = "type" Then
                ' type and hold-time update the existing group row when checkfor_groupnameexists
                ' finds one, so repeating them replaces the value instead of adding rows.
                If Not checkfor_groupnameexists(commands(3), dev_index) Then

                    cmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,type_name,dev_num) values(?,?," & dev_index & ")", modsim.con)
                    cmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd.ExecuteNonQuery()

                Else
                    cmd = New OleDbCommand("update BGP_negdetails_temp set type_name=? where group_name=? and dev_num=" & dev_index, modsim.con)
                    cmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd.ExecuteNonQuery()
                End If

            ElseIf commands(2) = "group" And commands(4) = "peer-as" Then
                insert_peerasto_bgptable(ass_num)
            ElseIf commands(2) = "group" And commands(4) = "neighbor" And commands(6) = "" Then
                ' A plain neighbor line always inserts, so each address, even one typed twice,
                ' gets its own row. This branch is tested first, so the later form is reached only
                ' when commands(6) is peer-as.
                cmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,dev_num) values(?,?," & dev_index & ")", modsim.con)
                cmd.Parameters.AddWithValue("?", If(commands(3), ""))
                cmd.Parameters.AddWithValue("?", If(commands(5), ""))
                cmd.ExecuteNonQuery()
            ElseIf commands(2) = "group" And commands(4) = "hold-time" Then
                If Not checkfor_groupnameexists(commands(3), dev_index) Then
                    cmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,hold_time,dev_num) values(?,?," & dev_index & ")", modsim.con)
                    cmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("update BGP_negdetails_temp set hold_time=? where group_name=? and dev_num=" & dev_index, modsim.con)
                    cmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd.ExecuteNonQuery()
                End If

            ElseIf commands(2) = "group" And commands(4) = "neighbor" And commands(6) = "peer-as" Then
                ' The peer AS is taken from commands(7), the word after peer-as.
                cmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,peer_as,dev_num) values(?,?,?," & dev_index & ")", modsim.con)
                cmd.Parameters.AddWithValue("?", If(commands(3), ""))
                cmd.Parameters.AddWithValue("?", If(commands(5), ""))
                cmd.Parameters.AddWithValue("?", If(commands(7), ""))
                cmd.ExecuteNonQuery()
            End If
        Else
            ' Without a stored AS, a statement that names a setting is refused with a status
            ' message. When commands(4) is empty, nothing is recorded and no message is set.
            If commands(4) <> "" Then
                cmd_status = "Configure local autonomous system (AS) number of the router"
                cmdr.Close()
                Exit Sub
            End If

        End If
        cmdr.Close()
    End Sub
    '***************************
    Private Function bridgepriority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim divisor As Long = 4096
        Dim b As Integer
        bridgepriority_checking = False
        ' Accepted values are the multiples of 4096 from 0 to 61440 (15 × 4096). For example, 8192
        ' matches at b = 2, while 4095 or 5000 fall through and leave the result False.
        If number_check(identifier_value) Then

            ' identifier_value is a string compared with numbers, so this relies on late-bound
            ' conversion, guarded by the number_check above.
            If identifier_value >= 0 And identifier_value <= 61440 Then
                If identifier_value = 0 Or identifier_value = 4096 Then
                    bridgepriority_checking = True

                ElseIf identifier_value > 4096 Then
                    Dim multiplier As Long
                    For b = 2 To 15
                        multiplier = 0
                        multiplier = divisor * b
                        multiplier = multiplier & ""
                        If identifier_value = multiplier Then
                            bridgepriority_checking = True

                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    '**********************************************************************************
    Private Sub calculate_path()
        Dim i, k, x, j, l, m, index As Integer
        Dim pathexit As String
        Dim loopcnt As Boolean

        ' temp_path gets one slot for each all_paths entry from path_intiindex to currentip_index
        ' - 1, plus one for each entry of path. Slots left over when des_ip entries are skipped
        ' stay Nothing.
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        k = 0

        ' The candidate route is the current prefix of all_paths, without des_ip, followed by
        ' path.
        For i = path_intiindex To currentip_index - 1
            If all_paths(i) <> des_ip Then
                temp_path(k) = all_paths(i)

                k = k + 1
            End If

        Next
        For i = 0 To UBound(path)
            temp_path(k) = path(i)
            k = k + 1
        Next
        ' Checks for a duplicate by finding an occurrence of the candidate's first entry in
        ' all_paths and comparing the following entries one by one. i is advanced inside the loop,
        ' so after a mismatch the outer scan continues past the entries already compared. A
        ' one-entry candidate never sets path_exists.
        pathexit = temp_path(0)
        path_exists = False

        For i = 0 To UBound(all_paths)
            If pathexit = all_paths(i) Then
                i = i + 1
                For j = 1 To UBound(temp_path)
                    If i <= UBound(all_paths) AndAlso temp_path(j) = all_paths(i) Then
                        path_exists = True
                        i = i + 1
                    Else
                        path_exists = False

                        Exit For
                    End If
                Next
                If path_exists Then
                    Exit For
                End If
            End If

        Next
        ' loopcnt flags a loop: any prefix entry other than des_ip that also appears in path.
        loopcnt = False
        For x = path_intiindex To currentip_index - 1
            If all_paths(x) <> des_ip Then
                For m = 0 To UBound(path)
                    If path(m) = all_paths(x) Then
                        loopcnt = True
                        Exit For
                    End If
                Next
            End If
        Next

        ' Only a new, loop-free route is stored. all_paths is grown, the prefix and path entries
        ' are written from its old upper bound onward, and the new upper bound is appended to
        ' all_paths_ind to mark where this route ends.
        If loopcnt = False And path_exists = False Then
            index = UBound(all_paths)
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex))

            For x = path_intiindex To currentip_index - 1
                If all_paths(x) <> des_ip Then
                    all_paths(index) = all_paths(x)
                    index = index + 1
                End If

            Next

            For l = 0 To UBound(path)
                all_paths(index) = path(l)
                index = index + 1
            Next
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)
        End If

    End Sub

End Class
