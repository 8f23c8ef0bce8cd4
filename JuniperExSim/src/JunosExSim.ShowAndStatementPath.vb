' Simulates the show and statement-path parts of a switch/router CLI, working on class-level state
' such as cmd_status, cmd_banner, commands, cmds_show and gstrpath. statementpath_check is the
' entry point for a typed line: it resets per-command state, copies jconfig_tmp.jcf to
' jconfig_buf.jcf, normalises the input and hands it to the hierarchy checkers. It then dispatches
' show commands through show_cmd, which writes its result into cmd_status. show_check turns the
' edit path recorded in config_stmt.txt into a brace-indented block. show_search_rvble reads one
' key's value from the current device's nested Begin/End blocks, and staticroute_add records a
' static route in the OleDb database.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

#Region "Declaration of variables"
#End Region

#Region "show_check"
    ''' <summary>
    ''' Builds cmd_status from config_stmt.txt. At the top "[edit]" level the file is returned
    ''' verbatim; below it, only the part of the recorded path under the current banner is
    ''' re-rendered as nested braces. The command must be a single word, since any space is
    ''' rejected.
    ''' </summary>
    Private Sub show_check(ByVal command_typed)
        Dim filenum As Integer
        Dim line_read As String
        Dim merged_cmd As String
        Dim split_string() As String
        Dim searchbanner_list() As String
        Dim searchindex As Integer
        Dim word_frombanner As String
        Dim k As Integer
        Dim indexcounter As Integer
        Dim indenttbs As Integer
        Dim tabs As Integer
        Dim val_ubound As Integer
        Dim merge_string As String
        Dim counterstart As Integer
        Dim counterend As Integer
        Dim textindex As Integer

        filenum = FreeFile()

        If InStr(command_typed, " ") <> 0 Then
            cmd_status = "Command Not Found"
            Exit Sub

        Else
            ' Reads the details from the text file into the array block cmd_responses.
            FileOpen(filenum, gstrpath & "\config_stmt.txt", OpenMode.Input)

            ' Each line is joined to the previous one with vbNewLine; an empty file leaves
            ' cmd_status unchanged.
            If cmd_banner = "[edit]" Then
                If Not EOF(filenum) Then
                    line_read = LineInput(filenum)
                    cmd_status = line_read
                End If

                Do Until EOF(filenum)
                    line_read = LineInput(filenum)
                    cmd_status = cmd_status & vbNewLine & line_read
                Loop
            Else
                ' cmds_show is a shared array. Index 0 is forced to "edit" so the merged path
                ' lines up with the banner text, and path lines start at index 1.
                ReDim cmds_show(0)
                cmds_show(0) = "edit"
                Do Until EOF(filenum)
                    line_read = LineInput(filenum)
                    ' Reading stops at the first closing brace, so only the opening chain of the
                    ' path is kept; "{" is stripped and each entry is trimmed.
                    If Not InStr(line_read, "}") = 0 Then Exit Do
                    ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                    merged_cmd = Replace(line_read, "{", "", , , CompareMethod.Text)
                    merged_cmd = Trim(merged_cmd)
                    cmds_show(UBound(cmds_show)) = merged_cmd
                Loop
                merged_cmd = cmds_show(0)
                For indexcounter = 1 To UBound(cmds_show)
                    merged_cmd = merged_cmd & " " & cmds_show(indexcounter)
                    merged_cmd = Trim(merged_cmd)
                Next indexcounter

                ' These two steps drop the first and last characters of the banner, i.e. its
                ' square brackets, leaving the bare path text.
                word_frombanner = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
                word_frombanner = Strings.Right(word_frombanner, Len(word_frombanner) - 1)
                If Not InStr(merged_cmd, word_frombanner) = 0 Then
                    If Len(merged_cmd) >= Len(cmd_banner) Then
                        ' The part of the merged path longer than the banner is split on spaces,
                        ' and its first word is matched as a substring against cmds_show from
                        ' index 1; the first hit becomes textindex.
                        word_frombanner = Strings.Right(merged_cmd, Len(merged_cmd) - Len(cmd_banner))
                        searchbanner_list = Split(word_frombanner, " ")
                        For searchindex = 1 To UBound(cmds_show)
                            If Not InStr(cmds_show(searchindex), searchbanner_list(0)) = 0 Then
                                textindex = searchindex
                                Exit For
                            End If
                        Next searchindex
                    End If
                End If
                ' A textindex of zero means no deeper path was found, so the result is empty and
                ' the file is closed here because this early exit skips the close at the end.
                If textindex = 0 Then
                    cmd_status = ""
                    FileClose(filenum)
                    Exit Sub
                End If
                cmd_status = cmds_show(textindex)

                ' indenttbs counts the braces opened, so the right number can be closed later;
                ' tabs drives the indentation width at four spaces per level.
                indenttbs = 0
                tabs = 1
                For k = textindex + 1 To UBound(cmds_show) - 1
                    ' A previous entry without ";" is a container, so " {" is appended and the
                    ' entry goes one level deeper; an entry after a ";" line is printed one level
                    ' shallower than the current tabs value.
                    If Not InStr(cmds_show(k - 1), ";") <> 0 Then
                        cmd_status = cmd_status & " {" & vbNewLine & Space(tabs * 4) & cmds_show(k)
                        tabs = tabs + 1
                        indenttbs = indenttbs + 1
                    Else
                        cmd_status = cmd_status & vbNewLine & Space((tabs - 1) * 4) & cmds_show(k)
                        tabs = tabs + 1
                    End If
                Next k
                ' After the loop k is one past its upper bound, which is UBound(cmds_show)
                ' whenever the loop ran or textindex is UBound-1, so the last entry is rendered
                ' with the same brace rule here.
                If k = UBound(cmds_show) Then
                    If Not InStr(cmds_show(k - 1), ";") <> 0 Then
                        cmd_status = cmd_status & " {" & vbNewLine & Space(tabs * 4) & cmds_show(UBound(cmds_show))
                        indenttbs = indenttbs + 1
                    Else
                        cmd_status = cmd_status & vbNewLine & Space((tabs - 1) * 4) & cmds_show(UBound(cmds_show))
                    End If
                End If
                ' Closing braces are written at decreasing indentation for all but the outermost
                ' opened level, and that last one is placed at column zero.
                tabs = tabs - 1
                For indexcounter = 1 To indenttbs - 1
                    cmd_status = cmd_status & vbNewLine & Space(tabs * 4) & "}"
                    tabs = tabs - 1
                Next indexcounter

                If indenttbs > 0 Then
                    cmd_status = cmd_status & vbNewLine & "}"
                End If
            End If
            FileClose(filenum)
        End If
    End Sub
#End Region

#Region "show_cmd"

    ''' <summary>
    ''' Maps the exact show command text to the routine that produces its output. Most branches
    ''' assign cmd_status directly, while the procto_ routines are called for their side effects.
    ''' Text that matches no branch leaves cmd_status as it was.
    ''' </summary>
    Private Sub show_cmd(ByVal sh_cmd As String)

        ' dev_used_ind selects between two device flavours. Value 1 gets fixed CLI settings text,
        ' and value 2 is delegated to procto_showcli_foswitch.
        If sh_cmd = "show cli" And dev_used_ind = 1 Then

            cmd_status = "CLI screen length set to 60" & vbNewLine & "CLI screen width  set to 80" & vbNewLine + "CLI complete-on-space set to on"

        ElseIf sh_cmd = "show cli" And dev_used_ind = 2 Then
            procto_showcli_foswitch() '' if statment modified the else replace by elseif
        ElseIf sh_cmd = "show cli history" Then
            procto_showcli_history()

        ElseIf sh_cmd = "show version" Or sh_cmd = "show version brief" Then
            procto_showversion_brief()

        ElseIf sh_cmd = "show ospf interface" Then
            cmd_status = functoret_show_ospfinterface()

        ElseIf sh_cmd = "show ospf neighbor" Then
            cmd_status = functoret_show_ospfneighbourdet()

        ElseIf sh_cmd = "show rip neighbor" Then
            cmd_status = functoret_show_ripneighbourdet()

        ElseIf sh_cmd = "show interfaces terse" Then
            cmd_status = functoret_showinterface_tersedet()


        ElseIf sh_cmd = "show interfaces brief" Then
            cmd_status = functoret_interfacebrief_det()

        ElseIf sh_cmd = "show system users" Then
            cmd_status = functoret_system_usersdet()

        ElseIf sh_cmd = "show chassis environment" Then
            cmd_status = functoret_chassisenvdet()

        ElseIf sh_cmd = "show chassis hardware" Then
            cmd_status = functoret_chassishardware()

        ElseIf sh_cmd = "show chassis pic pic-slot 3 fpc-slot 1" Then
            cmd_status = functoret_chassis_picslotdet()

        ElseIf sh_cmd = "show interfaces " & commands(2) And dev_used_ind = 1 Then
            cmd_status = functoret_interfaces_det()
        ElseIf sh_cmd = "show ospf database" Then
            cmd_status = functoret_ospfdatabase_det()

        ElseIf sh_cmd = "show vlans" And dev_used_ind = 2 Then
            cmd_status = functoret_vlan_det()
        ElseIf sh_cmd = "show ethernet-switching interfaces" Then
            cmd_status = functoret_ethernetswitchdet()
        ElseIf sh_cmd = "show interfaces " & commands(2) And dev_used_ind = 2 Then
            cmd_status = functoret_interfaces_det_forswitch()

            'For polining commands
        ElseIf sh_cmd = "show poe interface" Then
            cmd_status = functoret_poeinterfacedet()

        ElseIf sh_cmd = "show spanning-tree interface" Or sh_cmd = "show spanning-tree interface brief" Then
            cmd_status = functoret_spanningtree_interfacebriefdet()

        ElseIf sh_cmd = "show spanning-tree interface detail" Then
            cmd_status = functoret_spanningtree_interfacedet()
        ElseIf sh_cmd = "show spanning-tree interface " & commands(3) Then
            cmd_status = functoret_spanningtree_interfacenamedet()

        ElseIf sh_cmd = "show spanning-tree interface vlan-id " & commands(4) Then
            cmd_status = functoret_spanningtree_interfacevlanid()


        ElseIf sh_cmd = "show bgp group" Then
            cmd_status = functo_retBGPgroupdet()

        ElseIf sh_cmd = "show bgp summary" Then
            cmd_status = functo_retBGPsummarydet()

        ElseIf sh_cmd = "show bgp neighbor" Then
            cmd_status = functo_retBGPneighbordet()

        ElseIf sh_cmd = "show routing-options static route" Then
            cmd_status = functo_retstaticroute_det()
        ElseIf sh_cmd = "show configuration" And dev_used_ind = 1 Then
            cmd_status = functoret_routershowconfdet()

        ElseIf sh_cmd = "show configuration" And dev_used_ind = 2 Then
            cmd_status = functoret_switchshowconfdet()

        ElseIf sh_cmd = "show mpls interface" Then
            cmd_status = functoret_mplsintdet()

        ElseIf sh_cmd = "show ldp neighbor" Then
            cmd_status = functoret_ldpneighbordet()
        Else
            'new sh commands
            If sh_cmd = "show route forwarding-table" Then
                ' This is checked only after every earlier condition has failed.
                cmd_status = functoret_forwarding_table_det()
            End If
        End If
    End Sub
#End Region

#Region "show_search_rvble"
    ''' <summary>
    ''' Returns the value of key router_vble from the block path search_string inside the current
    ''' device's section of jconfig_tmp.jcf, or "" when it is not found. For example, with a "Begin
    ''' interfaces" line followed by "Begin ge-0/0/0", search_string "interfaces ge-0/0/0" and a
    ''' "mtu = 1500" line under it, asking for "mtu" returns "1500".
    ''' </summary>
    Private Function show_search_rvble(ByVal router_vble As String, ByVal search_string As String) As String
        Dim filenum As Integer
        Dim searchstring_word As String
        Dim mask As String
        Dim k As Integer
        Dim line_read As String
        Dim trim_value() As String
        Dim mask_ind As Integer
        Dim ret_value As String
        Dim search_value() As String
        ret_value = ""
        show_search_rvble = ""
        search_value = Split(search_string, " ")

        filenum = FreeFile()

        ' The device section starts at a line exactly equal to "Begin " followed by system_device.
        mask = system_device
        mask = "Begin " & mask
        FileOpen(filenum, gstrpath & "\" & "jconfig_tmp.jcf", OpenMode.Input)

        Do Until EOF(filenum)
            line_read = LineInput(filenum)
            If line_read = mask Then
                Do Until EOF(filenum)
                    line_read = LineInput(filenum)
                    ' On a Begin line the words after "Begin" are appended to ret_value, the path
                    ' matched so far, so nested block names accumulate into a space-separated path
                    ' like the search string.
                    If Not InStr(line_read, "Begin") = 0 Then
                        trim_value = Split(Trim(line_read), " ")
                        If ret_value = "" Then
                            searchstring_word = trim_value(1)
                            For k = 2 To UBound(trim_value)
                                searchstring_word = searchstring_word & " " & trim_value(k)
                            Next k
                        Else
                            searchstring_word = ret_value
                            For k = 1 To UBound(trim_value)
                                searchstring_word = searchstring_word & " " & trim_value(k)
                            Next k
                        End If
                        ' The candidate path is accepted only if it is contained in search_string
                        ' and no unmatched block is open. mask_ind counts the depth of skipped
                        ' blocks, rising on a non-matching Begin and falling on each End.
                        If Not InStr(search_string, searchstring_word) = 0 And mask_ind = 0 Then
                            ret_value = searchstring_word
                            ' Once the accumulated path equals search_string (case-insensitive),
                            ' the following key = value lines are scanned until the next Begin or
                            ' End line; the key is trimmed and compared exactly with router_vble.
                            If StrComp(search_string, searchstring_word, vbTextCompare) = 0 Then
                                Do
                                    line_read = LineInput(filenum)
                                    If InStr(line_read, "Begin") = 0 And InStr(line_read, "End") = 0 Then

                                        trim_value = Split(line_read, "=")
                                        trim_value(0) = Trim(trim_value(0))
                                        If trim_value(0) = router_vble Then

                                            show_search_rvble = Trim(trim_value(1))
                                            FileClose(filenum)

                                            Exit Function
                                        End If
                                    Else
                                        ' Reaching a nested Begin or the block's End before the
                                        ' key is found ends the search with "".
                                        FileClose(filenum)

                                        Exit Function
                                    End If
                                Loop
                            End If
                        Else
                            mask_ind = mask_ind + 1
                        End If
                    Else
                        If Not InStr(line_read, "End") = 0 Then
                            mask_ind = mask_ind - 1
                        End If
                    End If
                Loop

            End If
        Loop
        ' Reached when the device section or the key is absent, and the function returns "".
        FileClose(filenum)
    End Function
#End Region

#Region "statementpath_check"
    'blnflag=true   means two level down else one level down
    Private Function statementpath_check(ByVal cmd_typed As String) As Boolean
        ' Checks a typed configuration or operational-mode line against the command hierarchy and
        ' returns True only when check_commandinfirstlevel leaves cmd_status empty. The PoE
        ' rejection exits early and returns False.
        Dim cmd_cmp As Boolean
        Dim split_configstmt() As String
        Dim strconfigreplace_typed As String
        Dim filenum1 As Integer
        Dim filenum2 As Integer
        Dim filenum3 As Integer
        Dim k As Integer
        Dim counter As Integer
        Dim i As Integer
        Dim strline As String
        Dim strconfline As String
        Dim strarrayinput() As String
        Dim strinputbermes() As String
        Dim strsplitarray() As String
        Dim strconfigtext() As String
        Dim strconfigreadtext As String
        Dim strconfigreaderror As String
        Dim inputconfstmtarray() As String

        Dim tempreplace_th() As String
        Dim tempreplace_tmp As String
        Dim strcmdinput As String

        Dim merged_val As String
        Dim indexcounter As Integer
        Dim val_end As Integer
        Dim val_begin As Integer
        Dim insertthere As Integer
        Dim pathorlineno As Integer
        Dim strprompt_input As String


        'change chars in the seachstring...
        merged_val = ""
        ''''''check the path'''''''''''''''
        filenum1 = FreeFile()
        strline = ""
        gstrpath = My.Application.Info.DirectoryPath
        ' Opening config_stmt.txt for output and closing it straight away empties the file, so
        ' show_check never sees the path from a previous command.
        FileOpen(filenum1, gstrpath & "\config_stmt.txt", OpenMode.Output)
        FileClose(filenum1)

        ReDim cmds_show(0)
        cmds_show(0) = ""
        filenum2 = FreeFile()
        ' jconfig_tmp.jcf is copied line by line into jconfig_buf.jcf, giving the later steps a
        ' snapshot of the configuration taken before this command.
        FileOpen(filenum2, gstrpath & "\" & "jconfig_tmp.jcf", OpenMode.Input)

        filenum3 = FreeFile()
        FileOpen(filenum3, gstrpath & "\jconfig_buf.jcf", OpenMode.Output)
        Do Until EOF(filenum2)
            strline = LineInput(filenum2)
            PrintLine(filenum3, strline)
        Loop
        FileClose(filenum2)
        FileClose(filenum3)
        cmd_response = ""
        ' The parsed-word and hierarchy arrays are cleared, indices 0 to 9, so that later code
        ' here sees only what the checkers fill in for this command.
        For counter = 0 To 9
            commands(counter) = ""
        Next counter
        For counter = 0 To 9

            cmdindex(counter) = 0
        Next counter
        For counter = 0 To 9

            cmd_smae_hier(counter) = False
        Next counter
        For counter = 0 To 9

            blnLeafStmt(counter) = False
        Next counter

        ' Single quotes are doubled, the usual escaping for quotes inside SQL string literals.
        cmd_typed = Replace(cmd_typed, "'", "''")
        ' In operational mode the line gets an "omcmd " prefix so it is matched against that
        ' branch of the hierarchy.
        If mode = "om" Then
            cmd_typed = "omcmd " & cmd_typed
        End If

        strcmdinput = cmd_typed
        strconfigreplace_typed = cmd_typed

        ' Any line containing "poe" is refused on the listed device categories before any parsing
        ' happens.
        If InStr(strconfigreplace_typed, "poe") > 0 Then
            If device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                cmd_status = "POE command is not supported for this device"
                Exit Function
            End If
        End If

        If Not InStr(strcmdinput, "[") = 0 Then
            strsplitarray = Split(cmd_typed, "[", , CompareMethod.Binary)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not InStr(strcmdinput, "]") = 0 Then

                ' Spaces inside the brackets become "SPACE" so the list stays one token. For
                ' example, "set vlan members [a b]" splits into "set vlan members " and "a b]",
                ' and the result is "set vlan members aSPACEb".
                tempreplace_th = Split(strsplitarray(1), "]")
                tempreplace_tmp = Replace(tempreplace_th(0), " ", "SPACE")
                strcmdinput = strsplitarray(0) & tempreplace_tmp & " " & tempreplace_th(1)
                strcmdinput = RTrim(strcmdinput)

            Else
                ' With an opening bracket but no closing one, both bracket characters are simply
                ' removed.
                strcmdinput = Replace(strcmdinput, "[", "")
                strcmdinput = Replace(strcmdinput, "]", "")

            End If

            split_configstmt = Split(strcmdinput, " ")
            ' cmd_typed_split is a class-level field and is split the same way as the local array,
            ' presumably for the checking routines.
            cmd_typed_split = Split(strcmdinput, " ")
        Else
            split_configstmt = Split(cmd_typed, " ")
            cmd_typed_split = Split(cmd_typed, " ")

        End If
        ' An empty cmd_status after this call means the first-level check accepted the command;
        ' its result is also kept in statementpathcheck.
        statementpathcheck = check_commandinfirstlevel()
        If cmd_status = "" Then
            statementpath_check = True
            statementpathcheck = True
            merged_val = split_configstmt(UBound(split_configstmt))
            ' The last word of the line is passed on for the final check.
            procto_checkthecomandtyped(merged_val)
        Else
            If Not cmd_status = "Incomplete Command" Then
                ' Both non-empty outcomes, including "Incomplete Command", take the same path.
                procto_readwrite_totextfile1()
            Else
                procto_readwrite_totextfile1()
            End If

        End If

        ''Initialise the command hierarchy
        ''Four possibilities 1. It can be a show command
        ''2.Set command while editing without change mode
        ''3.It can be not a set command but the command is while editing without entering edit
        ''4.It is not a set comand.
        If commands(0) = "show" And cmd_status = "" Then

            ' commands was cleared above, so any words in it now were filled in by the checks. The
            ' show text is rebuilt from them up to the first empty slot.
            Dim command_typed As String
            Dim i1 As Integer
            command_typed = commands(0)

            For i1 = 1 To 9
                If commands(i1) = "" Then
                    Exit For
                End If
                command_typed = command_typed & " " & commands(i1)
            Next i1

            show_cmd(command_typed)

        End If
        ' The current configuration is regenerated only after a successful check that set
        ' configured, and the flag is reset so it runs once per change.
        If statementpath_check = True And configured = True Then
            create_current_config()
            configured = False
        End If
    End Function
#End Region

#Region "staticroute_add"
    ''' <summary>
    ''' Stores a static route for the device named in system_device. dest_ip must be in
    ''' address/length form because it is split on "/" into the address and the mask.
    ''' </summary>
    Private Sub staticroute_add(ByVal dest_ip As String, ByVal nexthop_ip As String)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tmp() As String
        Dim temp_mask As String
        Dim dev_num As Integer
        tmp = Split(dest_ip, "/")

        dest_ip = tmp(0)
        temp_mask = tmp(1)

        'get the router id for the current router

        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", con)
        ' OleDb binds "?" placeholders by position, not by parameter name, so parameters must be
        ' added in the same order as the placeholders.
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader = cmd.ExecuteReader
        reader.Read()
        dev_num = reader("dev_num")
        reader.Close()

        ' The flag is set after the device lookup and before the insert, so it stays set even if
        ' the insert fails.
        config_modified = True


        ' The row goes into static_routes_temp keyed by the device number looked up above, and a
        ' Nothing next hop is stored as "".
        cmd = New OleDbCommand("INSERT INTO static_routes_temp (dest_ip,dest_mask,nexthop_ip,dev_num) VALUES (?,?,?,?)", con)
        cmd.Parameters.AddWithValue("@dest_ip", dest_ip)
        cmd.Parameters.AddWithValue("@dest_mask", temp_mask)
        cmd.Parameters.AddWithValue("@nexthop_ip", If(nexthop_ip, ""))
        cmd.Parameters.AddWithValue("@dev_num", dev_num)
        cmd.ExecuteNonQuery()

    End Sub
#End Region

End Class
