' Implements several actions of the simulated device CLI on shared control state: committing the
' candidate configuration, recording typed commands, reading the answer to a delete confirmation,
' turning a prefix length into a dotted mask, and searching next-hop addresses for a route path. A
' commit moves data one tier at a time over the shared connection con: each _pmt table and
' jconfig_pmt.jcf go to their rollback copies, then each _temp table and jconfig_tmp.jcf go to
' _pmt. In the route search, condfor_l fills IpAddress with usable interface addresses of one
' next-hop device and hands it to condfor_k, which walks it backwards while growing and trimming
' the shared used_ip and path arrays.
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

#Region "command executions"
    ''' <summary>
    ''' Runs the commit command. Every configuration table exists in three tiers, _temp for edits,
    ''' _pmt for the active set and _roll for the previous active set, and the text configuration
    ''' file gets the same two-step rotation.
    ''' </summary>
    Private Sub commit_check(ByVal cmd_typed As String)
        Dim extra_param() As String = Split(cmd_typed, " ")
        ' Cleared before the level check, so even a rejected commit leaves config_modified False.
        config_modified = False
        ' Example: "commit" typed at banner "[edit]" splits to one word, UBound 0, and proceeds;
        ' "commit now" gives UBound 1 and is rejected, as is plain "commit" at any deeper banner.
        If cmd_banner <> "[edit]" Or UBound(extra_param) > 0 Then
            cmd_status = "Command not found"
            Return
        End If
        Dim cmd As OleDb.OleDbCommand
        ' The active file is copied line by line into the rollback file before it is overwritten
        ' further down; FreeFile is called after the first FileOpen, so the two handles differ.
        Dim jconfig_pmt As Int32 = FreeFile()
        FileOpen(jconfig_pmt, gstrpath & "\jconfig_pmt.jcf", OpenMode.Input)

        Dim jconfig_rollback As Int32 = FreeFile()
        FileOpen(jconfig_rollback, gstrpath & "\jconfig_roolback.jcf", OpenMode.Output)

        Dim data1 As String
        While EOF(jconfig_pmt) = False
            data1 = LineInput(jconfig_pmt)
            PrintLine(jconfig_rollback, data1)
        End While
        FileClose(jconfig_pmt)
        FileClose(jconfig_rollback)

        ' Database changes for running config
        cmd = New OleDb.OleDbCommand("DELETE * from interface_details_roll", con)
        ' Each table group repeats four steps in this order: empty _roll, copy _pmt into _roll,
        ' empty _pmt, copy _temp into _pmt. Filling _roll must come before _pmt is emptied, or the
        ' previous active rows are lost. INSERT ... SELECT * relies on each trio of tables sharing
        ' one column order. The _temp tables are not emptied, so after a commit they still equal
        ' _pmt and later edits start from the committed state.
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from static_routes_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_roll SELECT * FROM static_routes_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from static_routes_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_pmt SELECT * FROM static_routes_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_roll SELECT * FROM from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_pmt SELECT * FROM from_matchconditions_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_roll SELECT * FROM to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_pmt SELECT * FROM to_matchconditions_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from then_actions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_roll SELECT * FROM then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_pmt SELECT * FROM then_actions_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from gropus_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO gropus_roll SELECT * FROM gropus_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from gropus_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO gropus_pmt SELECT * FROM gropus_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from neighbors_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_roll SELECT * FROM neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_pmt SELECT * FROM neighbors_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from area_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO area_roll SELECT * FROM area_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from area_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO area_pmt SELECT * FROM area_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_roll SELECT * FROM ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_pmt SELECT * FROM ospf_interfaces_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_roll SELECT * FROM ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_pmt SELECT * FROM ospf_neighbors_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from vlan_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from poe_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from stp_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from vstp_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from BGP_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into BGP_details_roll select * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into BGP_details_pmt select * from BGP_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_roll select * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_pmt select * from BGP_negdetails_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_roll select * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_pmt select * from interface_holdtime_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into MPLS_det_roll select * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into MPLS_det_pmt select * from MPLS_det_temp", con)
        cmd.ExecuteNonQuery()


        ' The candidate file is copied over jconfig_pmt.jcf only after every table group is
        ' promoted. If any statement above throws, the remaining groups and this copy are skipped,
        ' while earlier groups stay promoted.
        Dim jconfig_tmp As Int32 = FreeFile()
        FileOpen(jconfig_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        jconfig_pmt = FreeFile()
        FileOpen(jconfig_pmt, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)

        Dim data As String
        While EOF(jconfig_tmp) = False
            data = LineInput(jconfig_tmp)
            PrintLine(jconfig_pmt, data)
        End While
        cmd_status = "commit complete"
        FileClose(jconfig_tmp)
        FileClose(jconfig_pmt)

        ' After a configuration load, device names are read again and the prompt is rebuilt as
        ' "user@" plus the first user device name, followed by prompt. Clearing config_load makes
        ' this happen once per load.
        If config_load = True Then
            user_devicenames_find()
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            user_host = "user@" & user_device
            cli_prompt = user_host & prompt
            config_load = False
        End If
        ' Reached only on the success path; the early return above leaves blnCommited unchanged.
        blnCommited = True
    End Sub
    ''' <summary>
    ''' Builds a 32-character string of ones followed by zeros from a prefix length given as text,
    ''' cuts it into four 8-character octets, and sums powers of two within each octet. Example:
    ''' "20" gives 11111111 11111111 11110000 00000000, so the third octet is 128+64+32+16 = 240 and
    ''' the result is 255.255.240.0. The value must lie between 0 and 32; outside that range
    ''' PadRight gets a negative width and throws.
    ''' </summary>
    Private Function con_bits_toipadd_format(ByVal current_mask As String) As String
        Dim retnip, ipbyte, ipbit As String
        Dim i, ipbytelen As Integer
        Dim octect_stag As String = ""
        Dim octect_remaining As String = ""
        Dim ip_bytes(3) As String
        octect_stag = octect_stag.PadRight(CInt(current_mask), "1"c)
        octect_remaining = octect_remaining.PadRight(CInt(32 - current_mask), "0"c)
        octect_stag = octect_stag & octect_remaining
        retnip = octect_stag
        ip_bytes(0) = Strings.Left(octect_stag, 8)
        ip_bytes(3) = Strings.Right(octect_stag, 8)
        ' Dropping the last 8 characters and then the first 8 leaves the middle 16 bits, which
        ' split into octets 1 and 2.
        octect_remaining = Strings.Left(octect_stag, Len(octect_stag) - 8)
        octect_remaining = Strings.Right(octect_remaining, Len(octect_remaining) - 8)
        ip_bytes(1) = Strings.Left(octect_remaining, 8)
        ip_bytes(2) = Strings.Right(octect_remaining, 8)
        For i = 0 To 3
            ipbyte = ip_bytes(i)
            ' octect_stag is reused as the running total for the current octet, switching between
            ' text and number through implicit conversion.
            octect_stag = 0
            For ipbytelen = 1 To Len(ip_bytes(i))
                ipbit = Strings.Left(ipbyte, 1)
                ' The bit at position ipbytelen, counted from 1 at the left, weighs 2^(8 -
                ' ipbytelen): the first bit adds 128 and the eighth adds 1.
                If ipbit = 1 Then octect_stag = octect_stag + 2 ^ (Len(ip_bytes(i)) - ipbytelen)
                ipbyte = Strings.Right(ipbyte, Len(ipbyte) - 1)
            Next
            ip_bytes(i) = octect_stag
        Next i
        retnip = ip_bytes(0)
        For i = 1 To 3
            retnip = retnip & "." & ip_bytes(i)
        Next i
        con_bits_toipadd_format = retnip
    End Function
    ''' <summary>
    ''' Appends the typed command to the history, keeping cmdhis and cmdhis_time index-aligned with
    ''' the time of entry. The first call replaces any old arrays with one-element arrays, and later
    ''' calls grow both by one. uparrow_cmd ends as the entry count, one past the newest index; for
    ''' example it is 3 after the third command.
    ''' </summary>
    Private Sub condfor_commandtyped(ByVal command_typed As String)
        If not_first_cmd = False Then
            ReDim cmdhis_time(0)
            cmdhis_time(0) = Date.Now
            ReDim cmdhis(0)
            cmdhis(0) = command_typed
            uparrow_cmd = 1
            not_first_cmd = True
        Else
            ReDim Preserve cmdhis_time(UBound(cmdhis_time) + 1)
            cmdhis_time(UBound(cmdhis_time)) = Date.Now
            ReDim Preserve cmdhis(UBound(cmdhis) + 1)
            cmdhis(UBound(cmdhis)) = command_typed
            uparrow_cmd = UBound(cmdhis) + 1
        End If
    End Sub
    ''' <summary>
    ''' Returns the text typed after the CLI prompt on the last line, or an empty string when the
    ''' prompt is absent. The tail is cut by the prompt's length, which assumes the prompt starts
    ''' the line. The result is trimmed at both ends and then passed through Trim_spaces.
    ''' </summary>
    Private Function condfor_delresponsefalse(ByVal lastline As String) As String
        If InStr(lastline, cli_prompt) <> 0 Then
            condfor_delresponsefalse = Strings.Right(lastline, Len(lastline) - Len(cli_prompt))
        Else
            condfor_delresponsefalse = ""
        End If

        condfor_delresponsefalse = Trim(condfor_delresponsefalse)
        condfor_delresponsefalse = Trim_spaces(condfor_delresponsefalse)
    End Function
    ''' <summary>
    ''' Reads the reply to the delete confirmation and calls delete_config for the current edit
    ''' level when the reply is a case-insensitive "yes". The trimmed reply is returned so the
    ''' caller can act on it. del_response is cleared whatever the answer, which ends the
    ''' confirmation state.
    ''' </summary>
    Private Function condfor_delresponsetrue(ByVal lastline As String) As String
        Dim lastparameter As String = ""
        Dim delokmsg As String = "Delete everything under this level [yes/no]? "
        ' A line shorter than the question leaves lastparameter empty, so it matches nothing and
        ' an empty reply is returned.
        If Len(lastline) >= Len(delokmsg) Then
            lastparameter = Strings.Right(lastline, Len(lastline) - Len("Delete everything under this level [yes/no]? "))
            lastparameter = Strings.Right(lastline, Len(lastline) - Len("Delete everything under this level [yes/no]? (no) "))
            ' Only the last three characters are kept, enough to hold "yes"; a shorter reply such
            ' as "no" is kept whole.
            lastparameter = Strings.Right(lastparameter, 3)
        End If
        del_response = False
        lastparameter = Trim(lastparameter)
        Dim indexstring As String
        If StrComp(lastparameter, "yes", vbTextCompare) = 0 Then
            ' At the top level, the whole configuration is addressed with the index "host".
            If cmd_banner = "[edit]" Then
                indexstring = "host"
            Else
                ' Otherwise the brackets are stripped and the first word dropped: "[edit
                ' interfaces ge-0/0/1]" becomes "edit interfaces ge-0/0/1" and then "interfaces
                ' ge-0/0/1". paramstring(1) requires the banner to hold at least two words.
                indexstring = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
                indexstring = Strings.Right(indexstring, Len(indexstring) - 1)
                Dim paramstring() As String = Split(indexstring, " ")
                indexstring = paramstring(1)
                For word As Integer = 2 To UBound(paramstring)
                    indexstring = indexstring & " " & paramstring(word)
                Next
            End If
            delete_config(indexstring, cmd_banner)
        End If
        condfor_delresponsetrue = lastparameter
    End Function
    ''' <summary>
    ''' Runs a backtracking depth-first search over the candidate addresses in IpAddress, starting
    ''' at index k and moving down. used_ip holds every address tried, and path holds the current
    ''' chain. An address already tried is skipped, and if it lies on path, path is cut back to just
    ''' before it. A new address is appended to both arrays and passed to fetch_otheripdet1. On
    ''' success, calculate_path runs and the method returns. Because uip_index is ByVal, its
    ''' increments stay local apart from what is passed on.
    ''' </summary>
    Private Sub condfor_k(ByVal k As Integer, ByVal uip_index As Integer, ByVal strSrcIFaceProt As String)
        Dim retvalue As Boolean = False, fopadr As String, found As Boolean, fopstr As String = ""
        Dim lenpath As Integer
        While k >= 0
            fopadr = IpAddress(k)
            found = False
            While k >= 0
                fopadr = IpAddress(k)
                ' used_ip must already hold at least one element, since UBound is taken without a
                ' check.
                For counter As Integer = 0 To UBound(used_ip) Step 1
                    If fopadr = used_ip(counter) Then
                        found = True
                        Exit For
                    End If
                Next
                If found Then
                    found = False

                    ' The first position is handled separately because ReDim Preserve path(-1)
                    ' would leave an empty array, and path(UBound(path)) below would then fail;
                    ' ReDim path(0) keeps one blank slot instead.
                    If path(0) = fopadr Then
                        ReDim path(0)
                    Else
                        For counter As Integer = 0 To UBound(path) Step 1
                            If path(counter) = fopadr Then
                                ReDim Preserve path(counter - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1
                Else

                    uip_index = uip_index + 1
                    ' A blank last slot, as left by the reset above, is reused rather than
                    ' appended after, so a path reset to one slot and then extended holds the new
                    ' address at index 0.
                    If path(UBound(path)) <> "" Then
                        lenpath = UBound(path) + 1
                    Else
                        lenpath = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(lenpath)

                    used_ip(uip_index) = fopadr
                    path(lenpath) = fopadr
                    Exit While
                End If
            End While

            If k >= 0 Then

                ' The reply is split on "#": element 0 is read as the found flag and element 1 as
                ' the k to resume from. An empty reply leaves k unchanged, so the next pass finds
                ' this address in used_ip and steps past it.
                fopstr = fetch_otheripdet1(fopadr, strSrcIFaceProt, uip_index, lenpath, k)
                Dim fopval() As String = Split(fopstr, "#")
                If fopstr <> "" Then
                    retvalue = CBool(fopval(0))
                    k = CInt(fopval(1))
                End If
                If retvalue = True Then
                    calculate_path()
                    Return
                End If
            End If
        End While
        ' Reached only when every candidate is exhausted; IpAddress is reset to a single element.
        ReDim IpAddress(0)
        uip_index = uip_index + 1

    End Sub
#End Region

#Region "Routes Windows command conditions"

    ''' <summary>
    ''' Collects usable interface addresses of the next-hop device from the active interface table
    ''' into IpAddress, then starts condfor_k at the last collected index. An address is kept only
    ''' when it is assigned (not empty, "UA" or "Unassigned"), differs from nexthop_ip and passes
    ''' interfaceup_check. For sources marked "o" it must also pass ospf_area_cond_check. When l is
    ''' not positive, no query runs, path is reset, and condfor_k receives -1, so it only resets
    ''' IpAddress.
    ''' </summary>
    Private Sub condfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal uip_index1 As Integer, ByVal uip_index As Integer)
        Dim frstreadip As Boolean
        Dim lastip_index As Integer
        If l > 0 Then
            Dim cmd = New OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
            cmd.Parameters.AddWithValue("?", nexthop_dev)
            Dim rdr = cmd.ExecuteReader
            ' IpAddress is sized to l slots and is not grown inside the loop, so l must be at
            ' least the number of addresses that qualify.
            ReDim Preserve IpAddress(l - 1)
            Dim sublen As Integer = 0, prot As Boolean
            Dim ifip_nh As String
            Dim ifnm_nh As String
            While rdr.Read
                prot = False
                If rdr(1) <> "" And rdr(1) <> "UA" Then

                    ifip_nh = rdr(1)
                    ifnm_nh = rdr(3)
                    prot = interfaceup_check(ifip_nh)
                    ' frstreadip is not reset for each row, but a row without an address also
                    ' leaves prot False, so it is never added.
                    frstreadip = True
                    If strSrcIFaceProt = "o" Then
                        frstreadip = False
                        frstreadip = ospf_area_cond_check(nexthop_ip, ifip_nh, strNxtIFaceName, ifnm_nh)
                    End If
                End If
                If rdr(1) <> nexthop_ip And (rdr(1) <> "UA" And rdr(1) <> "") And Not StrComp(rdr(1), "Unassigned", vbTextCompare) = 0 And prot And frstreadip Then
                    IpAddress(sublen) = rdr(1)
                    sublen = sublen + 1
                End If

            End While
            rdr.Close()
            ' Example: three qualifying rows fill IpAddress(0) to IpAddress(2) and give
            ' lastip_index 2, which condfor_k tries first.
            lastip_index = sublen - 1

        Else
            lastip_index = -1
            ReDim path(0)
            uip_index1 = 0
        End If
        condfor_k(lastip_index, uip_index, strSrcIFaceProt)
    End Sub

#End Region

End Class
