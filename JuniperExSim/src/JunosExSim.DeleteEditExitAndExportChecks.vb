' Simulates Junos configuration-mode commands for the user control. It does this by rewriting a
' line-based configuration file and by reading an OleDb database through the shared connection
' con. delete_config resets a Begin/End block of the working file jconfig_tmp1.jcf from the
' matching lines of the default file jconfig_def.jcf. edit_check and exit_quit_check (via
' exit_findbanner) move the user between hierarchy levels by rebuilding the bracketed cmd_banner
' and setting mode, prompt and cli_prompt. The remaining members convert prefix lengths,
' range-check timer values, and query VSTP, export-policy and device tables.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reads the working file and the default file line by line in step, so line n of one always
    ''' pairs with line n of the other. Inside the block being deleted, each body and End line is
    ''' written from the default file (string2), while Begin lines come from the working file. The
    ''' result goes to jconfig_tmp.jcf and is then copied back over jconfig_tmp1.jcf.
    ''' </summary>
    Private Sub delete_config(ByVal search_string As String, ByVal banner As String)
        Dim i, j, k, L As Integer
        Dim matchstr As String = ""
        Dim tmpstr As String
        Dim banner_str = Split(search_string, " ")
        Dim tmp1, tmp2, filein, filecheck, fileout As Integer

        ' Only lines after this "Begin <system_device>" line are considered, so blocks belonging
        ' to other devices are copied untouched.
        tmpstr = system_device
        tmpstr = "Begin " & tmpstr

        filecheck = FreeFile()
        ' The default file must have at least as many lines as the working file and line up with
        ' it one-to-one, because every read from filein is paired with a read from filecheck.
        FileOpen(filecheck, gstrpath + "\jconfig_def.jcf", OpenMode.Input)
        filein = FreeFile()
        FileOpen(filein, gstrpath + "\jconfig_tmp1.jcf", OpenMode.Input)
        fileout = FreeFile()
        FileOpen(fileout, gstrpath + "\jconfig_tmp.jcf", OpenMode.Output)

        ' At the top level "[edit]", the whole device section is reset, whatever search_string
        ' holds.
        If banner = "[edit]" Then
            Do Until EOF(filein)
                Dim String1, string2 As String
                String1 = LineInput(filein)
                string2 = LineInput(filecheck)
                If String1 = tmpstr Then
                    config_modified = True
                    ' L counts Begin lines and j counts End lines, and the block closes when they
                    ' become equal. For example, Begin device (L=1), Begin x (L=2), End (j=1), End
                    ' (j=2=L) stops the loop after writing the second End.
                    L = L + 1
                    PrintLine(fileout, String1)
                    Do Until EOF(filein) Or EOF(filecheck)
                        String1 = LineInput(filein)
                        string2 = LineInput(filecheck)
                        If InStr(String1, "Begin") Then
                            If L = j Then
                                PrintLine(fileout, String1)
                                Exit Do
                            Else
                                PrintLine(fileout, String1)
                                L = L + 1
                            End If
                        ElseIf InStr(String1, "End") Then
                            j = j + 1
                            If L = j Then
                                PrintLine(fileout, string2)
                                Exit Do
                            Else
                                PrintLine(fileout, string2)
                            End If
                        ElseIf InStr(String1, "Begin") = 0 And InStr(String1, "End") = 0 Then
                            PrintLine(fileout, string2)

                        End If
                    Loop
                Else
                    ' Lines outside the device section are copied as they are, while filecheck is
                    ' still advanced to keep the two files aligned.
                    PrintLine(fileout, String1)
                End If
            Loop
        Else
            ' Below the top level, only the block whose full path equals search_string is reset,
            ' and its siblings and ancestors are copied unchanged.
            Do Until EOF(filein)
                Dim String1, string2 As String
                String1 = LineInput(filein)
                string2 = LineInput(filecheck)
                If String1 = tmpstr Then
                    PrintLine(fileout, String1)
                    Do Until EOF(filein)
                        String1 = LineInput(filein)
                        string2 = LineInput(filecheck)
                        If InStr(String1, "Begin") Then
                            Dim spstr() As String
                            spstr = Split(Trim(String1), " ")
                            ' Builds the path of this Begin line by appending its words to the
                            ' path matched so far. For example, with matchstr "protocols", the
                            ' line "Begin ospf" gives tmpstr "protocols ospf".
                            If matchstr = "" Then
                                tmpstr = spstr(1)
                                For i = 2 To UBound(spstr)
                                    tmpstr = tmpstr & " " & spstr(i)
                                Next i
                            Else
                                tmpstr = matchstr
                                For i = 1 To UBound(spstr)
                                    tmpstr = tmpstr & " " & spstr(i)
                                Next i

                            End If
                            ' tmp1 is the nesting depth inside blocks that are not on the search
                            ' path, and only Begin lines at depth 0 are tested. InStr makes this a
                            ' whole-word prefix test, so a partial match only extends matchstr. The reset
                            ' below needs a case-insensitive exact match.
                            If InStr(search_string & " ", tmpstr & " ") = 1 And tmp1 = 0 Then
                                matchstr = tmpstr
                                ' An exact path match, such as search_string "protocols ospf"
                                ' against tmpstr "protocols ospf", resets that block's body from
                                ' the default file. A prefix-only match just writes the Begin line
                                ' and keeps descending.
                                If StrComp(search_string, tmpstr, CompareMethod.Text) = 0 Then
                                    L = L + 1
                                    PrintLine(fileout, String1)
                                    Do
                                        String1 = LineInput(filein)
                                        string2 = LineInput(filecheck)
                                        If InStr(String1, "Begin") Then
                                            If L = j Then
                                                PrintLine(fileout, string2)
                                                Exit Do
                                            Else
                                                PrintLine(fileout, String1)
                                                L = L + 1
                                            End If
                                        ElseIf InStr(String1, "End") Then
                                            j = j + 1
                                            If L = j Then
                                                PrintLine(fileout, string2)
                                                Exit Do
                                            Else
                                                PrintLine(fileout, string2)
                                            End If
                                        ElseIf InStr(String1, "Begin") = 0 And InStr(String1, "End") = 0 Then
                                            PrintLine(fileout, string2)

                                        End If
                                    Loop
                                Else
                                    PrintLine(fileout, String1)
                                End If
                            Else
                                PrintLine(fileout, String1)
                                tmp1 = tmp1 + 1
                            End If
                        ElseIf InStr(String1, "End") Then
                            tmp1 = tmp1 - 1
                            PrintLine(fileout, String1)
                        Else
                            PrintLine(fileout, String1)
                        End If
                    Loop
                Else
                    PrintLine(fileout, String1)
                End If
            Loop
        End If

        FileClose(filein)
        FileClose(fileout)
        FileClose(filecheck)
        ' Copies the rebuilt file back so that jconfig_tmp1.jcf stays the working copy for later
        ' commands, reusing the file numbers freed just above.
        FileOpen(filein, gstrpath + "\jconfig_tmp.jcf", OpenMode.Input)
        FileOpen(fileout, gstrpath + "\jconfig_tmp1.jcf", OpenMode.Output)
        Do Until EOF(filein)
            Dim String1 As String
            String1 = LineInput(filein)
            PrintLine(fileout, String1)
        Loop
        FileClose(filein)
        FileClose(fileout)
        ' Opening config_stmt.txt for Output and closing it at once leaves that file empty.
        FileOpen(filein, gstrpath + "\config_stmt.txt", OpenMode.Output)
        FileClose(filein)
    End Sub

    Private Function destntion_prefix_calculation(ByVal strtmpdesmask As String) As String
        If strtmpdesmask = "24" Then
            strtmpdesmask = "255.255.255.0"
        ElseIf strtmpdesmask = "25" Then
            strtmpdesmask = "255.255.255.128"
        ElseIf strtmpdesmask = "26" Then
            strtmpdesmask = "255.255.255.192"
        ElseIf strtmpdesmask = "27" Then
            strtmpdesmask = "255.255.255.224"
        ElseIf strtmpdesmask = "28" Then
            strtmpdesmask = "255.255.255.240"
        ElseIf strtmpdesmask = "29" Then
            strtmpdesmask = "255.255.255.248"
        ElseIf strtmpdesmask = "30" Then
            strtmpdesmask = "255.255.255.252"
        ElseIf strtmpdesmask = "31" Then
            strtmpdesmask = "255.255.255.254"
        ElseIf strtmpdesmask = "32" Then
            strtmpdesmask = "255.255.255.255"
        Else
            strtmpdesmask = strtmpdesmask
        End If
        Return strtmpdesmask
    End Function

    ''' <summary>
    ''' Counts the VSTP rows stored for the VLAN and calls proctosel_desport_forvstp only when more
    ''' than one device row exists. A count of 0 or 1 does nothing.
    ''' </summary>
    Private Sub display_vstp_vlaninfo(ByVal vlannum As Integer)


        Dim sqlstr As String
        Dim comd As OleDbCommand
        sqlstr = "select count(dev_name) from vstp_details_pmt where vlan_id=" & vlannum
        comd = New OleDbCommand(sqlstr, con)
        Dim myReader As OleDbDataReader = comd.ExecuteReader()
        Dim vstp_ports_count As Integer
        If myReader.HasRows = True Then
            myReader.Read()
            vstp_ports_count = myReader(0)
            myReader.Close()
            If vstp_ports_count > 1 Then
                proctosel_desport_forvstp(vlannum)
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' The string value is compared as a number after number_check passes.
    ''' "&lt;deadinterval_sec&gt;" accepts 1–65535 and every other identifier accepts 1–255, so
    ''' "300" is valid only for the dead interval.
    ''' </summary>
    Private Function downupsecdeadinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim bln_valid As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 255 And identifier <> "<deadinterval_sec>" Then
                bln_valid = True
            ElseIf identifier_value >= 1 And identifier_value <= 65535 And identifier = "<deadinterval_sec>" Then
                bln_valid = True
            End If
        End If
        Return bln_valid
    End Function

    ''' <summary>
    ''' Turns a typed "edit ..." command into an absolute path by prefixing the current banner's
    ''' path. It then lets statementpath_check decide whether the path exists, and rebuilds
    ''' cmd_banner from commands(0) to commands(9) when it does.
    ''' </summary>
    Private Sub edit_check(ByVal cmd_typed As String)
        Dim i, j, k, l As Integer
        Dim cmdstr As String = ""
        Dim matchstr As String = ""
        cmd_response = ""

        ' Strips the surrounding brackets, so cmd_banner must hold at least two characters. "[edit
        ' protocols]" becomes "edit protocols".
        cmdstr = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
        cmdstr = Strings.Right(cmdstr, Len(cmdstr) - 1)

        Dim banner_str() As String = Split(cmdstr, " ")
        ' matchstr receives the banner words after "edit" and stays empty at the top level
        ' "[edit]".
        If UBound(banner_str) > 0 Then
            matchstr = banner_str(1)
            For j = 2 To UBound(banner_str)
                matchstr = matchstr & " " & banner_str(j)
            Next j
        End If
        Dim match_str() As String = Split(cmd_typed, " ")
        ' For example, banner "[edit protocols]" and typed "edit ospf area 0" give "edit protocols
        ' ospf area 0". A one-word command skips this block and keeps its single word.
        If UBound(match_str) > 0 Then
            If matchstr <> "" Then
                cmd_typed = matchstr
                For i = 1 To UBound(match_str)
                    cmd_typed = cmd_typed & " " & match_str(i)
                Next i
            Else
                cmd_typed = match_str(1)
                For k = 2 To UBound(match_str)
                    cmd_typed = cmd_typed & " " & match_str(k)
                Next k
            End If
        End If
        cmd_typed = "edit " & cmd_typed

        ' Configuration mode is set before the path check, whatever its outcome.
        mode = "cm"
        If statementpath_check(cmd_typed) = True Then
            cmd_banner = "[edit"
            For i = 0 To 9
                If commands(i) <> "" Then
                    cmd_banner = cmd_banner & " " & commands(i)
                End If
            Next
            cmd_banner = cmd_banner & "]"
        Else
            ' When the path check fails and up_config is set, the banner saved in
            ' cmd_banner_backup is restored and the flag is cleared so that this happens only
            ' once.
            If up_config = True Then
                cmd_banner = cmd_banner_backup
                up_config = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the banner one level up by trying ever shorter paths against the console text. It
    ''' scans lines from the newest up and returns either an exact match or the first bracketed line
    ''' whose inner text is contained in the candidate's inner text.
    ''' </summary>
    Private Function exit_findbanner(ByVal cmd_banner As String) As String
        Dim find_bannerstr As String
        Dim exitbanner As String = ""
        Dim exitbanner_edit As String
        Dim tmpstr As String
        Dim tmp As String

        Dim i, cnt As Integer
        tmpstr = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
        tmpstr = Strings.Right(tmpstr, Len(tmpstr) - 1)

        Dim banner_str() As String = Split(tmpstr, " ")

        cnt = 1
        Do
            find_bannerstr = "edit"
            ' cnt is the number of trailing words dropped. From "[edit protocols ospf area 0]",
            ' cnt=1 tries "[edit protocols ospf area]" and cnt=2 tries "[edit protocols ospf]".
            For i = 1 To UBound(banner_str) - cnt
                find_bannerstr = find_bannerstr & " " & banner_str(i)
            Next i
            find_bannerstr = "[" & find_bannerstr & "]"
            Dim strbanner_frm_contents() As String = Split(txtconsole.Text, vbCrLf)
            For j = UBound(strbanner_frm_contents) To 0 Step -1
                If find_bannerstr = strbanner_frm_contents(j) Then
                    exitbanner_edit = find_bannerstr
                    Exit Do
                ElseIf InStr(strbanner_frm_contents(j), "[") = 1 And InStrRev(strbanner_frm_contents(j), "]") = Len(strbanner_frm_contents(j)) Then
                    exitbanner = Strings.Left(find_bannerstr, Len(find_bannerstr) - 1)
                    exitbanner = Strings.Right(exitbanner, Len(exitbanner) - 1)
                    tmp = Strings.Left(strbanner_frm_contents(j), Len(strbanner_frm_contents(j)) - 1)
                    tmp = Strings.Right(tmp, Len(tmp) - 1)
                    ' The current banner, which is longer than every candidate, is never contained
                    ' in one, so the scan moves past it to an earlier, shorter banner.
                    If InStr(exitbanner, tmp) <> 0 Then
                        exitbanner_edit = strbanner_frm_contents(j)
                        Exit Do
                    End If
                End If
            Next j
            cnt = cnt + 1
        Loop

        Return exitbanner_edit
    End Function

    Private Sub exit_quit_check(ByVal cmd_typed As String)
        Dim flag As Boolean
        Dim match_str() As String = Split(cmd_typed, " ")
        ' A bare "exit" or "quit" leaves configuration mode only at "[edit]". Anywhere deeper, it
        ' moves up one level.
        If UBound(match_str) = 0 Then
            If cmd_banner = "[edit]" Then
                prompt = ">"
                mode = "om"
                If config_modified = True Then
                    cmd_status = "The configuration has been changed but not committed" & vbCrLf & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_banner = exit_findbanner(cmd_banner)
            End If
        ElseIf UBound(match_str) = 1 Then
            ' The second word matches when it is a prefix of "configuration-mode", so "conf"
            ' works. An empty word from a trailing space also matches, because InStr returns 1 for
            ' an empty search string. This form leaves configuration mode from any depth.
            flag = InStr("configuration-mode", match_str(1)) = 1
            If flag = True Then
                cmd_typed = match_str(0) & "configuration-mode"
                prompt = ">"
                mode = "om"
                If config_modified = True Then
                    cmd_status = "The configuration has been changed but not committed" & vbCrLf & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_status = "Command Not Found"
            End If
        Else
            cmd_status = "Command Not Found"
        End If

    End Sub
    ''' <summary>
    ''' Reports whether the group of the interface holding the next-hop IP has an export-policy term
    ''' matching only "rip" that does not reject. The search follows group, then policies in
    ''' groups_index order, then terms in match_index order, and stops at the first term whose
    ''' protocol rows are all "rip".
    ''' </summary>
    Private Function export_check(ByVal strNxtHopIP As String, ByVal strNxtHopDev As String) As Boolean
        Dim exportcheck As Boolean
        Dim ospf_check As Boolean
        Dim int_grp As String
        Dim cmd, cmd1, cmd2, cmd3 As OleDbCommand
        Dim reader, reader1, reader2, reader3 As OleDbDataReader
        ' LIKE applies any wildcard characters in the device name, and the code expects a matching
        ' row, because it reads dev_num without checking HasRows.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", strNxtHopDev)

        Dim device_number As Integer
        reader = cmd.ExecuteReader
        reader.Read()
        device_number = reader("dev_num")
        reader.Close()


        cmd1 = New OleDbCommand("SELECT interface_details_pmt.interface_group FROM interface_details_pmt where interface_details_pmt.interface_ip = ? ", con)
        cmd1.Parameters.AddWithValue("?", strNxtHopIP)

        reader = cmd1.ExecuteReader
        If reader.HasRows = False Then
            exportcheck = False
            reader.Close()
        Else
            reader.Read()
            int_grp = reader(0)
            reader.Close()
            cmd = New OleDbCommand("SELECT export_policy from gropus_pmt where group_name = ? and dev_num =  " & device_number & " order by groups_index ", con)
            cmd.Parameters.AddWithValue("?", int_grp)
            reader = cmd.ExecuteReader
            If reader.HasRows = False Then
                exportcheck = False
                reader.Close()
            Else
                While reader.Read()
                    ' One row is returned per match-condition line, so a term with several
                    ' conditions is visited more than once.
                    cmd1 = New OleDbCommand("SELECT  term_name from from_matchconditions_pmt where policy_name = ? and dev_num = " & device_number & " order by match_index ", con)
                    cmd1.Parameters.AddWithValue("?", reader(0))
                    reader1 = cmd1.ExecuteReader 'term_name lists
                    ' A policy with no terms ends the whole check with False, and later policies
                    ' are not examined.
                    If reader1.HasRows = False Then
                        exportcheck = False
                        reader1.Close()
                        reader.Close()
                        Return exportcheck
                    Else
                        While reader1.Read()
                            cmd2 = New OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & device_number & " order by match_index ", con)
                            cmd2.Parameters.AddWithValue("?", reader(0))
                            cmd2.Parameters.AddWithValue("?", reader1(0))
                            reader2 = cmd2.ExecuteReader
                            ' A term with no protocol rows keeps ospf_check True and is therefore
                            ' treated as qualifying.
                            ospf_check = True

                            While reader2.Read()
                                If reader2(0) <> "rip" Then
                                    ospf_check = False
                                    Exit While 'no need to check further matchcondition lines
                                End If
                            End While

                            reader2.Close()
                            If ospf_check = True Then

                                cmd3 = New OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & device_number & " order by actions_index ", con)
                                cmd3.Parameters.AddWithValue("?", reader(0))
                                cmd3.Parameters.AddWithValue("?", reader1(0))
                                reader3 = cmd3.ExecuteReader
                                If reader3.HasRows = True Then
                                    ' export policy is present
                                    reader3.Read()
                                    ' Only the first then-action is read. An action other than
                                    ' "accept" or "reject" leaves exportcheck at its previous
                                    ' value.
                                    If reader3(0) = "accept" Then
                                        exportcheck = True
                                    ElseIf reader3(0) = "reject" Then
                                        exportcheck = False
                                    End If
                                Else
                                    'export policy is not present
                                    exportcheck = True
                                End If
                                reader3.Close()
                                Exit While
                            End If
                        End While
                        reader1.Close()

                    End If
                    ' Stops scanning further policies once a qualifying term has decided the
                    ' result.
                    If ospf_check = True Then
                        Exit While
                    End If

                End While
                reader.Close()
            End If
        End If
        ' When no term qualifies, exportcheck keeps the Boolean default of False.
        Return exportcheck
    End Function

    ''' <summary>
    ''' Rebuilds the Device table as a copy of Device_def, then loads dev_used_ind and device_cat
    ''' from columns 0 and 1 of the row whose Device_Name equals user_device.
    ''' </summary>
    Private Sub fetch_devicedet()
        Dim dev_num, dev_ind As Integer
        Dim dev_cat, dev_name As String
        Dim cmd1, cmd2 As OleDbCommand
        Dim reader1, reader2 As OleDbDataReader
        cmd1 = New OleDbCommand("delete * from Device", con)
        cmd1.ExecuteNonQuery()
        cmd1 = New OleDbCommand("select * from Device_def", con)
        reader1 = cmd1.ExecuteReader()
        While (reader1.Read())
            dev_ind = reader1(0)
            dev_cat = reader1(2)
            dev_name = reader1(1)

            ' OleDb binds "?" by position, so Dev_Cat receives dev_name (Device_def column 1) and
            ' Device_Name receives dev_cat (Device_def column 2).
            cmd2 = New OleDbCommand("INSERT INTO device (Dev_Index,Dev_Cat,Device_Name) VALUES (" & dev_ind & ",?, ?)", con)
            cmd2.Parameters.AddWithValue("?", dev_name)
            cmd2.Parameters.AddWithValue("?", dev_cat)
            cmd2.ExecuteNonQuery()
        End While
        reader1.Close()

        cmd1 = New OleDbCommand("select * from Device where Device_Name = ?", con)
        cmd1.Parameters.AddWithValue("?", user_device)
        reader1 = cmd1.ExecuteReader()
        ' When no Device row matches, dev_used_ind and device_cat keep their earlier values.
        If reader1.HasRows = True Then
            reader1.Read()
            dev_used_ind = reader1(0)
            device_cat = reader1(1)
        End If
        reader1.Close()
    End Sub
End Class
