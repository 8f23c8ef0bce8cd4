' Stores routing-policy settings for the simulated device and walks its configuration and command
' tables for configure mode. Every routing method first looks up the device number of
' system_device in dev_names and finally sets config_modified, all through the shared OleDb
' connection con. All but add_group_name then delete the rows the new setting replaces in a *_temp
' table, take the next index as the table-wide maximum plus one, and insert. AddStatement streams
' jconfig_tmp.jcf under gstrpath into jconfig_tmp1.jcf while tracking Begin/End nesting, records
' the Begin lines along the searched path in cmds_show, and copies the result back. The
' angle-bracket checks read the resolved path from cmdindex and the typed words from
' cmd_typed_split and cmd_typed_words, store the matched index and pass control to the next
' level's check.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl


#Region "ROUTING"

    ''' <summary>
    ''' Replaces one "from" match condition of a policy term for the current device: the second word
    ''' of strMatchCond (e.g. "bgp" from "protocol bgp") is the value, and commands(6) decides
    ''' whether it goes into the protocol or the prefix_list column. strMatchCond needs at least two
    ''' words, or matchcondsplit(1) is out of range.
    ''' </summary>
    Private Sub add_from_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)

        Dim bridgecmd As OleDbCommand
        Dim bridgedata As OleDbDataReader
        Dim found As Boolean
        Dim intdevno As Integer
        Dim strsplit As String
        Dim matchcondsplit() As String
        Dim maxmatch_index As Integer
        matchcondsplit = Split(strMatchCond, " ")
        ' The device number comes from the first dev_names row whose name matches system_device
        ' with LIKE; the same lookup opens every routing method here, and each expects that row to
        ' exist, as dev_num is read right after Read.
        bridgecmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        bridgecmd.Parameters.AddWithValue("?", system_device & "")
        bridgedata = bridgecmd.ExecuteReader()
        found = bridgedata.Read()
        intdevno = bridgedata("dev_num")
        bridgedata.Close()

        ' Removes any earlier row for the same policy, term, value and device so repeating the
        ' command does not stack duplicates; dev_num is concatenated as a number while the text
        ' values go through positional ? parameters, which OleDb binds in the order they are
        ' added.
        strsplit = "DELETE * from from_matchconditions_temp where policy_name = ?" & " and term_name = ?" & _
                    " and protocol = ?" & " and dev_num = " & CStr(intdevno)
        bridgecmd = New OleDbCommand(strsplit, con)
        bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
        bridgecmd.Parameters.AddWithValue("?", strTerm & "")
        bridgecmd.Parameters.AddWithValue("?", matchcondsplit(1))
        bridgecmd.ExecuteNonQuery()


        ' The next match_index is the maximum over the whole table, across all devices, plus one:
        ' on an empty table MAX yields NULL, the IIf turns it into 0 and the new row gets 1; with
        ' a highest index of 7 the new row gets 8.
        bridgecmd = New OleDbCommand("select max(match_index) from from_matchconditions_temp", con)
        bridgedata = bridgecmd.ExecuteReader()
        found = bridgedata.HasRows()
        If found = True Then
            bridgedata.Read()
            maxmatch_index = IIf(IsDBNull(bridgedata(0)), 0, bridgedata(0))
        End If
        bridgedata.Close()
        maxmatch_index = maxmatch_index + 1

        ' commands(6) is the seventh word of the command being run; a value other than "protocol"
        ' or "prefix-list" leaves only the delete done, yet config_modified is still set.
        If commands(6) = "protocol" Then
            strsplit = "INSERT INTO from_matchconditions_temp (match_index,policy_name,term_name,protocol,dev_num)" & " VALUES (" & CStr(maxmatch_index) & _
                   ", ?,?,?," & CStr(intdevno) & ")"
            bridgecmd = New OleDbCommand(strsplit, con)
            bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
            bridgecmd.Parameters.AddWithValue("?", strTerm & "")
            bridgecmd.Parameters.AddWithValue("?", matchcondsplit(1))
            bridgecmd.ExecuteNonQuery()
        ElseIf commands(6) = "prefix-list" Then
            ' This branch writes the value into prefix_list and leaves protocol unset; the
            ' parameters follow the column list, so the third ? binds to prefix_list.
            strsplit = "INSERT INTO from_matchconditions_temp (match_index,policy_name,term_name,dev_num,prefix_list)" & " VALUES (" & _
                    CStr(maxmatch_index) & ", ?,?," & CStr(intdevno) & ",?)"
            bridgecmd = New OleDbCommand(strsplit, con)
            bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
            bridgecmd.Parameters.AddWithValue("?", strTerm & "")
            bridgecmd.Parameters.AddWithValue("?", matchcondsplit(1))
            bridgecmd.ExecuteNonQuery()

        End If
        config_modified = True
    End Sub
    ''' <summary>
    ''' Puts an interface of the current device into group strGroupName and marks its
    ''' interface_protocol as 'r'; if no interface_details_temp row has that name and device, the
    ''' UPDATE changes nothing and no row is created, though config_modified is still set.
    ''' </summary>
    Private Sub add_group_name(ByVal strGroupName As String, ByVal strIFace As String)

        Dim bridgecmd As OleDbCommand
        Dim bridgedata As OleDbDataReader
        Dim found As Boolean
        Dim intdevno As Integer
        bridgecmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        bridgecmd.Parameters.AddWithValue("?", system_device & "")
        bridgedata = bridgecmd.ExecuteReader()
        found = bridgedata.Read()
        intdevno = bridgedata("dev_num")
        bridgedata.Close()

        Dim strsplit As String = "UPDATE interface_details_temp SET interface_group  = ?,interface_protocol = 'r' where interface_name = ? and dev_num = " & CStr(intdevno)

        bridgecmd = New OleDbCommand(strsplit, con)
        bridgecmd.Parameters.AddWithValue("?", strGroupName & "")
        bridgecmd.Parameters.AddWithValue("?", strIFace & "")
        bridgecmd.ExecuteNonQuery()
        config_modified = True

    End Sub
    ''' <summary>
    ''' Replaces all import-policy rows of a neighbour on the current device with the policies
    ''' listed in strPolicy, one row per policy, each with its own neigh_index.
    ''' </summary>
    Private Sub add_import_policy(ByVal strNeigName As String, ByVal strPolicy As String)

        Dim bridgecmd As OleDbCommand
        Dim bridgedata As OleDbDataReader
        bridgecmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        bridgecmd.Parameters.AddWithValue("?", system_device & "")
        bridgedata = bridgecmd.ExecuteReader()
        bridgedata.Read()
        Dim intdevno As Integer = bridgedata(0)
        bridgedata.Close()

        ' The existence check only guards the delete; either way the neighbour's old rows for this
        ' device are gone before the new ones are inserted.
        bridgecmd = New OleDbCommand("select neighbor_name from neighbors_temp where neighbor_name = ? and dev_num = " & CStr(intdevno), con)
        bridgecmd.Parameters.AddWithValue("?", strNeigName & "")
        bridgedata = bridgecmd.ExecuteReader()
        Dim neighExists As Boolean = bridgedata.HasRows()
        bridgedata.Close()
        If (neighExists) Then
            bridgecmd = New OleDbCommand("DELETE * from neighbors_temp where neighbor_name = ? and dev_num = " & CStr(intdevno), con)
            bridgecmd.Parameters.AddWithValue("?", strNeigName & "")
            bridgecmd.ExecuteNonQuery()
        End If
        bridgedata.Close()

        Dim maxneigh_index As Integer

        ' As with the match conditions, neigh_index continues from the highest index in the whole
        ' table, or from 0 when the table is empty.
        bridgecmd = New OleDbCommand("select max(neigh_index) from neighbors_temp", con)
        bridgedata = bridgecmd.ExecuteReader()
        If bridgedata.HasRows() Then
            bridgedata.Read()
            maxneigh_index = IIf(IsDBNull(bridgedata(0)), 0, bridgedata(0))
        End If
        bridgedata.Close()
        Dim i As Integer
        maxneigh_index = maxneigh_index + 1
        ' strPolicy is a bracketed list whose items are separated by the literal token "SPACE";
        ' the brackets are stripped and one more "SPACE" is appended so every item, the last
        ' included, ends with the separator. Example: "[p1SPACEp2]" becomes "p1SPACEp2SPACE" and
        ' splits into {"p1", "p2", ""}.
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy & "SPACE"
        Dim imptpolicies() As String = Split(strPolicy, "SPACE")
        ' Stopping one short of UBound skips the empty element after the appended separator, so
        ' the example inserts p1 with index n and p2 with n+1. An empty strPolicy splits into {"",
        ' ""} and inserts one row with an empty import_policy.
        For i = 0 To UBound(imptpolicies) - 1
            Dim strsplit As String = "INSERT INTO neighbors_temp (neigh_index,neighbor_name,import_policy,dev_num)" & " VALUES (" & CStr(maxneigh_index) & _
                                       ", ?,?," & CStr(intdevno) & ")"

            bridgecmd = New OleDbCommand(strsplit, con)
            bridgecmd.Parameters.AddWithValue("?", strNeigName & "")
            bridgecmd.Parameters.AddWithValue("?", imptpolicies(i))
            bridgecmd.ExecuteNonQuery()
            maxneigh_index = maxneigh_index + 1
        Next i
        config_modified = True
    End Sub


    ''' <summary>
    ''' Sets the flow-control action of a policy term on the current device.
    ''' </summary>
    Private Sub add_then_action(ByVal strPolicy As String, ByVal strTerm As String, ByVal strAction As String)

        Dim bridgecmd As OleDbCommand
        Dim bridgedata As OleDbDataReader

        bridgecmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        bridgecmd.Parameters.AddWithValue("?", system_device & "")
        bridgedata = bridgecmd.ExecuteReader()
        bridgedata.Read()
        Dim intdevno As Integer = bridgedata(0)
        bridgedata.Close()

        ' The delete ignores the action value, so any earlier action of this term is removed and
        ' the term keeps one row from this method: calling it with "accept" and then "reject"
        ' leaves only "reject".
        Dim strsplit As String = "DELETE * from then_actions_temp where policy_name = ?" & " and term_name = ?" & _
                    " and dev_num = " & CStr(intdevno)
        bridgecmd = New OleDbCommand(strsplit, con)
        bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
        bridgecmd.Parameters.AddWithValue("?", strTerm & "")
        bridgecmd.ExecuteNonQuery()


        Dim maxactions_index As Integer
        ' actions_index follows the same table-wide max-plus-one rule and starts at 1 on an empty
        ' table.
        bridgecmd = New OleDbCommand("select max(actions_index) from then_actions_temp ", con)
        bridgedata = bridgecmd.ExecuteReader()
        If bridgedata.HasRows() Then
            bridgedata.Read()
            maxactions_index = IIf(IsDBNull(bridgedata(0)), 0, bridgedata(0))
        End If
        bridgedata.Close()
        maxactions_index = maxactions_index + 1

        strsplit = "INSERT INTO then_actions_temp (actions_index,policy_name,term_name,flowcontrol_action,dev_num)" & " VALUES (" & CStr(maxactions_index) & _
                   ", ?,?,?," & CStr(intdevno) & ")"

        bridgecmd = New OleDbCommand(strsplit, con)
        bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
        bridgecmd.Parameters.AddWithValue("?", strTerm & "")
        bridgecmd.Parameters.AddWithValue("?", strAction & "")
        bridgecmd.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Replaces a "to" match condition; unlike the "from" version it does not look at commands(6)
    ''' and always stores the second word of strMatchCond in the protocol column, so strMatchCond
    ''' needs at least two words.
    ''' </summary>
    Private Sub add_to_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)

        Dim bridgecmd As OleDbCommand
        Dim bridgedata As OleDbDataReader
        Dim found As Boolean
        Dim intdevno As Integer
        Dim strsplit As String
        Dim matchcondsplit() As String
        Dim maxmatch_index As Integer

        matchcondsplit = Split(strMatchCond, " ")
        bridgecmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        bridgecmd.Parameters.AddWithValue("?", system_device & "")
        bridgedata = bridgecmd.ExecuteReader()
        found = bridgedata.Read()
        intdevno = bridgedata(0)
        bridgedata.Close()

        strsplit = "DELETE * from to_matchconditions_temp where policy_name = ?" & " and term_name = ?" & _
                    " and protocol = ?" & " and dev_num = " & CStr(intdevno)
        bridgecmd = New OleDbCommand(strsplit, con)
        bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
        bridgecmd.Parameters.AddWithValue("?", strTerm & "")
        bridgecmd.Parameters.AddWithValue("?", matchcondsplit(1))
        bridgecmd.ExecuteNonQuery()

        ' The index is taken from to_matchconditions_temp alone, so from- and to-conditions are
        ' numbered independently.
        bridgecmd = New OleDbCommand("select max(match_index) from to_matchconditions_temp", con)
        bridgedata = bridgecmd.ExecuteReader()
        found = bridgedata.HasRows()
        If found = True Then
            bridgedata.Read()
            maxmatch_index = IIf(IsDBNull(bridgedata(0)), 0, bridgedata(0))
        End If
        bridgedata.Close()
        maxmatch_index = maxmatch_index + 1

        strsplit = "INSERT INTO to_matchconditions_temp (match_index,policy_name,term_name,protocol,dev_num)" & " VALUES (" & CStr(maxmatch_index) & ", " & _
                    "?,?,?," & CStr(intdevno) & ")"
        bridgecmd = New OleDbCommand(strsplit, con)
        bridgecmd.Parameters.AddWithValue("?", strPolicy & "")
        bridgecmd.Parameters.AddWithValue("?", strTerm & "")
        bridgecmd.Parameters.AddWithValue("?", matchcondsplit(1))
        bridgecmd.ExecuteNonQuery()
        config_modified = True
    End Sub
#End Region

#Region "CONFIGURE MODE"
    ''' <summary>
    ''' Walks jconfig_tmp.jcf to the block headed "Begin " plus system_device, follows its nested
    ''' Begin/End lines along the path in search_string and appends each Begin line on that path to
    ''' cmds_show; every line read is written to jconfig_tmp1.jcf, which then replaces the original.
    ''' </summary>
    Private Sub AddStatement(ByVal search_string As String, ByVal strStmtToSearch As String)
        Dim total_split() As String
        Dim noofspace As Integer = 0
        Dim tmp_string As String = ""
        Dim tmp_cmp_string As String = ""

        Dim strline As String = ""
        Dim tmp_line_split() As String
        Dim cmd_typed_split() As String
        ' A blank is appended before splitting so total_split ends with one empty element, e.g.
        ' "protocols bgp" gives {"protocols", "bgp", ""}; an empty search_string gives {"", ""},
        ' and since InStr on an empty first string returns 0, no Begin line matches and the file
        ' is copied as is.
        Dim cmp_string_withblank As String = search_string & " "

        If search_string <> "" Then
            total_split = Split(cmp_string_withblank, " ")
        Else
            Dim tempblank As String = " "
            total_split = Split(tempblank, " ")
            search_string = ""
        End If

        ' strStmtToSearch gets the same "Begin " prefix as the block header lines, so it has the
        ' form of a whole header line.
        strStmtToSearch = "Begin " & strStmtToSearch
        Dim cmp_string As String = system_device
        cmp_string = "Begin " & cmp_string

        Dim rdr_filenum As Integer
        Dim wrt_filenum As Integer
        Dim w As Integer

        Dim ch As String = ""
        ' FreeFile returns the lowest unused number, so the reader must be opened before the
        ' writer's number is requested; asking twice first would give both handles the same
        ' number.
        rdr_filenum = FreeFile()
        FileOpen(rdr_filenum, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        wrt_filenum = FreeFile()
        FileOpen(wrt_filenum, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        While (Not EOF(rdr_filenum))
            ch = LineInput(rdr_filenum)
            '''''''''to rechea begin command
            If ch = cmp_string Then
                PrintLine(wrt_filenum, ch)
                While (Not EOF(rdr_filenum))
                    ch = LineInput(rdr_filenum)
                    If InStr(ch, "Begin") <> 0 Then
                        ' For a Begin line the words after "Begin" are taken; tmp_string holds the
                        ' path matched so far, so nested headers build a full path. With
                        ' search_string "protocols bgp", "Begin protocols" gives strline
                        ' "protocols" and a later "Begin bgp" gives "protocols bgp".
                        tmp_line_split = Split(Trim(ch), " ")
                        If tmp_string = "" Then
                            If UBound(tmp_line_split) > 0 Then
                                strline = tmp_line_split(1)
                            End If
                            For w = 2 To UBound(tmp_line_split)
                                strline = strline & " " & tmp_line_split(w)
                            Next w
                        Else
                            strline = tmp_string
                            For w = 1 To UBound(tmp_line_split)
                                strline = strline & " " & tmp_line_split(w)
                            Next w
                        End If
                        ''strline carries the actual command to be typed 
                        ''split the given.typed command using spaces
                        cmd_typed_split = Split(strline, " ")
                        ''checking for the matching between given (total split) command 
                        ''and typed command by String comparison.If it matches then INSERT otherwise
                        ''increment noofspace and go for the next iteration
                        '''commompart should also be true for the true command already typed
                        If (InStr(search_string, strline) <> 0 And noofspace = 0) Then
                            If total_split(UBound(cmd_typed_split)) = cmd_typed_split(UBound(cmd_typed_split)) Then
                                tmp_string = strline
                                '''increase cmds_show() for every string comparison match
                                ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                cmds_show(UBound(cmds_show)) = ch
                                ' CompareMethod.Text ignores case, so the full path counts as
                                ' reached when strline equals search_string in any casing; in the
                                ' example this happens at "Begin bgp".
                                If StrComp(search_string, strline, CompareMethod.Text) = 0 Then
                                    PrintLine(wrt_filenum, ch)
                                    ''looping again for the inserted command  to sub-command searching
                                    Dim begincounter As Integer = 0
                                    Dim endcounter As Integer = 0
                                    ' From here the rest of the file is read and written out in
                                    ' order, each branch below printing the line it read, until
                                    ' end of file.
                                    While (Not EOF(rdr_filenum))
                                        ch = LineInput(rdr_filenum)
                                        tmp_cmp_string = Trim(tmp_cmp_string)
                                        '''to identify the sub-command group and end 
                                        '''if no match found then print the total command
                                        If tmp_cmp_string = strStmtToSearch Then
                                            PrintLine(wrt_filenum, ch)
                                            While (Not EOF(rdr_filenum))
                                                ch = LineInput(rdr_filenum)
                                                PrintLine(wrt_filenum, ch)
                                            End While
                                            Exit While
                                        Else
                                            If InStr(tmp_cmp_string, "Begin") <> 0 Then
                                                PrintLine(wrt_filenum, ch)
                                                begincounter = begincounter + 1
                                            ElseIf InStr(tmp_cmp_string, "End") <> 0 And begincounter <> 0 Then
                                                PrintLine(wrt_filenum, ch)
                                                begincounter = begincounter - 1
                                            ElseIf InStr(tmp_cmp_string, "End") <> 0 And begincounter = 0 Then
                                                While (Not EOF(rdr_filenum))
                                                    ch = LineInput(rdr_filenum)
                                                    PrintLine(wrt_filenum, ch)
                                                End While
                                                Exit While
                                            Else
                                                PrintLine(wrt_filenum, ch)
                                            End If
                                        End If
                                    End While
                                Else
                                    PrintLine(wrt_filenum, ch)
                                End If
                            Else
                                ' A header that is not the next step opens an unmatched block:
                                ' noofspace goes up by one and later headers are not tested until
                                ' its End brings it back down. With "protocols bgp", "Begin
                                ' interfaces" raises noofspace to 1 and its End returns it to 0
                                ' before "Begin protocols".
                                PrintLine(wrt_filenum, ch)
                                noofspace = noofspace + 1
                            End If
                        Else
                            PrintLine(wrt_filenum, ch)
                            noofspace = noofspace + 1
                        End If
                    Else
                        ''If end command found for the not to be typed command then the no of space is checked 
                        '' if it is 0 then print it else decrement noofspace
                        If InStr(ch, "End") <> 0 And noofspace <> 0 Then
                            noofspace = noofspace - 1
                            PrintLine(wrt_filenum, ch)
                        ElseIf InStr(ch, "End") <> 0 And noofspace = 0 Then
                            PrintLine(wrt_filenum, ch)
                        Else
                            PrintLine(wrt_filenum, ch)
                        End If
                    End If
                End While
            Else
                PrintLine(wrt_filenum, ch)
            End If
        End While
        ' From here the handle names swap roles: rdr_filenum writes jconfig_tmp.jcf, which Output
        ' mode truncates, and wrt_filenum reads jconfig_tmp1.jcf, so the temporary output replaces
        ' the original line for line.
        FileClose(rdr_filenum) ''close the read_file
        FileClose(wrt_filenum) ''close the write file
        rdr_filenum = FreeFile()
        FileOpen(rdr_filenum, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
        wrt_filenum = FreeFile()
        FileOpen(wrt_filenum, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Input)
        While (Not EOF(wrt_filenum))
            ch = LineInput(wrt_filenum)
            PrintLine(rdr_filenum, ch)
        End While
        FileClose(rdr_filenum)
        FileClose(wrt_filenum)

        config_modified = True

    End Sub
    ''' <summary>
    ''' Tries the eighth typed word against angle-bracket placeholder entries at level 8 of the
    ''' command tree, under the path already resolved in cmdindex(0) to cmdindex(6), and moves on to
    ''' level 9 when the matched entry has a further level.
    ''' </summary>
    Private Function anglebrac_checkfor_eighthlevel() As String

        Dim cmdchk_res As String
        Dim grammaranglebracket As String = "<%"

        Dim bridgedata As OleDbDataReader
        Dim bridgerdr As OleDbCommand
        ' The nested IN subqueries keep only commands8 rows whose ref chain leads through
        ' commands7 down to commands1 along the indexes in cmdindex; LIKE '<%' selects entries
        ' whose command text starts with "<". The index values are concatenated into the SQL text.
        bridgerdr = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & grammaranglebracket & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE " & _
     "commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " & _
    " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index " & _
    "From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & _
    "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)
        bridgedata = bridgerdr.ExecuteReader()
        Dim typedcmd, cmdtable As String
        ' Rows are tried in reader order and the first one identfier_syntax_validate accepts for
        ' cmd_typed_split(7) wins; Exit While stops there, so later placeholders are not tried.
        While bridgedata.Read()
            typedcmd = bridgedata("command")
            cmdtable = cmd_typed_split(7)
            If identfier_syntax_validate(typedcmd, cmdtable) Then
                ' With eight or more words and a deeper level, the row's first column becomes
                ' cmdindex(7) and cmd_status is set to "Command Not Found" before
                ' check_commandin_ninethlevel runs, so it keeps that value unless the deeper check
                ' changes it.
                If ((bridgedata("nextlevel") = True) And (cmd_typed_words >= 8)) Then
                    cmdindex(7) = bridgedata(0)
                    cmd_status = "Command Not Found"
                    cmdchk_res = check_commandin_ninethlevel()
                End If
                ' The empty branch leaves cmdchk_res as it is for an entry without a deeper level;
                ' with exactly seven words and a deeper level, check_nextcommandin_ninethlevel
                ' supplies the result.
                If ((bridgedata("nextlevel") = False) And (cmd_typed_words >= 7)) Then
                ElseIf ((bridgedata("nextlevel") = True) And (cmd_typed_words = 7)) Then
                    cmdindex(7) = bridgedata(0)
                    cmdchk_res = check_nextcommandin_ninethlevel()
                End If

                Exit While
            End If
        End While
        ' If no row validates, cmdchk_res is never assigned and the function returns Nothing.
        bridgedata.Close()
        Return cmdchk_res
    End Function

    ''' <summary>
    ''' Does the same placeholder check at level 5: the fifth typed word, cmd_typed_split(4), is
    ''' tried against commands5 entries starting with "&lt;" under cmdindex(0) to cmdindex(3), and a
    ''' match is stored in cmdindex(4) before handing off to the sixth-level checks.
    ''' </summary>
    Private Function anglebrac_checkfor_fifthlevel() As String
        Dim cmdchk_res As String
        Dim grammaranglebracket As String = "<%"
        Dim bridgedata As OleDbDataReader
        Dim bridgerdr As OleDbCommand
        bridgerdr = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & grammaranglebracket & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE " & _
    "commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))", con)
        bridgedata = bridgerdr.ExecuteReader()
        Dim typedcmd, cmdtable As String
        While bridgedata.Read()
            typedcmd = bridgedata("command")
            cmdtable = cmd_typed_split(4)
            If identfier_syntax_validate(typedcmd, cmdtable) Then
                ' Five or more words with a deeper level descend through
                ' check_commandin_sixthlevel with cmd_status preset to "Command Not Found";
                ' exactly four words with a deeper level ask check_nextcommandin_sixthlevel; an
                ' entry without a deeper level leaves cmdchk_res unchanged, which is Nothing when
                ' neither call ran.
                If ((bridgedata("nextlevel") = True) And (cmd_typed_words >= 5)) Then
                    cmdindex(4) = bridgedata(0)
                    cmd_status = "Command Not Found"
                    cmdchk_res = check_commandin_sixthlevel()
                End If
                If ((bridgedata("nextlevel") = False) And (cmd_typed_words >= 4)) Then
                ElseIf ((bridgedata("nextlevel") = True) And (cmd_typed_words = 4)) Then
                    cmdindex(4) = bridgedata(0)
                    cmdchk_res = check_nextcommandin_sixthlevel()
                End If

                Exit While
            End If
        End While
        bridgedata.Close()
        Return cmdchk_res
    End Function


#End Region

End Class
