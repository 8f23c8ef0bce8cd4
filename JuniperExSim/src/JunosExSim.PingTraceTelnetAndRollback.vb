' Simulates the telnet, ping, traceroute and rollback CLI commands for the emulated switch, using
' the shared OleDb connection con and the class's shared state: des_ip, system_device,
' user_device, the path arrays all_paths and all_paths_ind, and cmd_status for output. Ping,
' telnet and traceroute each first look for des_ip among the current device's own active
' interfaces, then reset the path arrays and run a path search to decide reachability. A telnet
' that succeeds hands off to resolve_telneted_device, which switches the active device, rebuilds
' the prompt and logs the login. Rollback copies the saved rollback config file and every rollback
' table back into the working temp copies.
Imports System.IO
Partial Public Class JunosExSim
    Inherits UserControl
    'Variable declaration for all commands----
    'Telnet Command
    Private Sub resolve_telneted_device(ByVal telnet_dev_name As String)
        Dim tel_from_dev As String = ""
        ' One command object is reused for each query, and each reader is closed before the next
        ' ExecuteReader on con.
        Dim cmd As OleDb.OleDbCommand
        Dim tel_host As String
        Dim dev_count As Integer
        Dim tel_from_dev_name As String
        Dim tel_from_dev_name_num As Integer
        ' dev_count bounds the scans of user_System_devices_map, whose rows 0 to dev_count-1 pair
        ' a system name in column 0 with a user name in column 1.
        cmd = New OleDb.OleDbCommand("select count(dev_name) from dev_names", con)
        Dim dr1 As OleDb.OleDbDataReader = cmd.ExecuteReader
        If dr1.HasRows Then
            dr1.Read()
            dev_count = dr1(0)
        End If
        dr1.Close()
        ' When ping_host is False the target is found by address: the device owning the interface
        ' des_ip names. Otherwise telnet_dev_name is taken as the target's user-facing name.
        If ping_host = False Then
            cmd = New OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?  ", con)
            cmd.Parameters.AddWithValue("?", If(des_ip, ""))
            dr1 = cmd.ExecuteReader
            ' Read is not checked here, so this branch relies on des_ip belonging to some
            ' interface in interface_details_pmt.
            dr1.Read()
            ' The previous user and system names are saved before system_device is overwritten,
            ' because the login record below needs the device the session came from.
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            system_device = dr1(0)
            tel_host = dr1(0)
            dr1.Close()
            Dim k As Integer = 0
            ' With dev_count 3 the scan visits rows 0, 1 and 2. If no row matches, user_device
            ' keeps its previous value.
            While k <= (dev_count - 1)
                If user_System_devices_map(k, 0) = system_device Then
                    user_device = user_System_devices_map(k, 1)
                    Exit While
                End If
                k = k + 1
            End While
        Else
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            user_device = telnet_dev_name
            tel_host = telnet_dev_name
            Dim k As Integer = 0
            While k <= (dev_count - 1)
                If user_System_devices_map(k, 1) = user_device Then
                    system_device = user_System_devices_map(k, 0)
                    Exit While
                End If
                k = k + 1
            End While
        End If
        ' For target host R2 the prompt becomes "user@R2>".
        user_host = "user@" & tel_host
        prompt = ">"
        cli_prompt = user_host & prompt
        fetch_deviceused_index()
        ' The login is keyed by the system name of the device the session came from, not by the
        ' target.
        Dim tel_from_use_dev_tbl_key As String = tel_from_sys_dev
        Dim time_info = Now.ToString("HH:mm:ss")
        cmd = New OleDb.OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.next_dev from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(tel_from_sys_dev, ""))
        dr1 = cmd.ExecuteReader
        ' The source address is the previous device's interface whose next_dev is the target host.
        ' With no such interface, the loop ends holding the last row's address, and with no rows
        ' at all it stays "".
        While dr1.Read
            If dr1(1) = tel_host Then
                tel_from_dev = dr1(0)
                Exit While
            End If
            tel_from_dev = dr1(0)
        End While
        dr1.Close()
        cmd = New OleDb.OleDbCommand("select dev_num,dev_name from dev_names where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(tel_host, ""))
        dr1 = cmd.ExecuteReader
        ' When the host is not in dev_names, tel_from_dev_name_num stays at its initial 0.
        If dr1.HasRows Then
            dr1.Read()
            tel_from_dev_name_num = dr1(0)
            tel_from_dev_name = dr1(1)
        End If
        dr1.Close()
        ' This logs the login with the previous device's system name, the 24-hour time only (for
        ' example 14:05:09, with no date), the source interface address and the target's dev_num.
        ' dev_num is 0 when the host was not found.
        cmd = New OleDb.OleDbCommand("insert into userlogin_info (user_name,time_info,tty_from,ref) values (?,?,?,?)", con)
        cmd.Parameters.AddWithValue("?", If(tel_from_use_dev_tbl_key, ""))
        cmd.Parameters.AddWithValue("?", time_info)
        cmd.Parameters.AddWithValue("?", tel_from_dev)
        cmd.Parameters.AddWithValue("?", tel_from_dev_name_num)
        cmd.ExecuteNonQuery()
    End Sub

    'Rollback command in all modes
    Private Sub roolback_check(ByVal cmd_typed As String)
        Dim cmd As OleDb.OleDbCommand
        Dim commands() As String
        ' Any extra word makes UBound above 0, so "rollback 1" is rejected. A trailing space also
        ' does this, because "rollback " splits into "rollback" and "".
        commands = Split(cmd_typed, " ")
        If cmd_banner <> "[edit]" Or UBound(commands) > 0 Then
            cmd_status = "Command not found"
        ElseIf blnCommited = False Then
            cmd_status = "The configuration has not been yet comitted to rollback"
        Else
            ' Each FreeFile call comes after the previous FileOpen. Calling FreeFile twice before
            ' opening would return the same number for two files.
            Dim RollBackConfigfileno As Integer = FreeFile()
            FileOpen(RollBackConfigfileno, gstrpath & "\jconfig_roolback.jcf", OpenMode.Input)
            Dim CurrentConfigno As Integer = FreeFile()
            ' OpenMode.Output truncates both working config files, so afterwards each holds
            ' exactly the rollback file's lines.
            FileOpen(CurrentConfigno, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
            Dim CurrentConfigno1 As Integer = FreeFile()
            FileOpen(CurrentConfigno1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
            ' config_modified is set before any copying, so it is already True when the restored
            ' configuration differs from the one last committed.
            config_modified = True
            Dim lstrline As String
            While (Not EOF(RollBackConfigfileno))
                lstrline = LineInput(RollBackConfigfileno) 'Read line from file 
                PrintLine(CurrentConfigno, lstrline)
                PrintLine(CurrentConfigno1, lstrline)
            End While
            FileClose(RollBackConfigfileno)
            FileClose(CurrentConfigno)
            FileClose(CurrentConfigno1)
            ' Each temp table is emptied first and then refilled from its _roll counterpart, so
            ' rows added since the commit do not survive.
            cmd = New OleDb.OleDbCommand("DELETE * from " & "interface_details_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("SELECT * From " & "interface_details_roll", con)
            Dim dr1 As OleDb.OleDbDataReader = cmd.ExecuteReader
            ' interface_details is copied column by column. Columns 0 through 8 map to the listed
            ' fields, column 10 supplies dev_num, and column 9 of the rollback row is not carried
            ' over.
            While dr1.Read
                ' Reassigning cmd does not affect the open reader dr1, which keeps reading rows
                ' from its own command.
                cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_temp " & "(interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,dev_num) VALUES(?,?,?,?,?,?,?,?,?,?)", con)
                cmd.Parameters.AddWithValue("?", dr1(0).ToString)
                cmd.Parameters.AddWithValue("?", dr1(1).ToString)
                cmd.Parameters.AddWithValue("?", dr1(2))
                cmd.Parameters.AddWithValue("?", dr1(3).ToString)
                cmd.Parameters.AddWithValue("?", dr1(4).ToString)
                cmd.Parameters.AddWithValue("?", dr1(5).ToString)
                cmd.Parameters.AddWithValue("?", dr1(6).ToString)
                cmd.Parameters.AddWithValue("?", dr1(7).ToString)
                cmd.Parameters.AddWithValue("?", dr1(8).ToString)
                cmd.Parameters.AddWithValue("?", dr1(10))
                cmd.ExecuteNonQuery()
            End While
            dr1.Close()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "static_routes_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("SELECT * From " & "static_routes_roll", con)
            dr1 = cmd.ExecuteReader
            While dr1.Read
                cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_temp" & "(dest_ip,dest_mask,nexthop_ip,preference,metric,route_active,dev_num) VALUES " & "(?,?,?,?,?,?,?)", con)
                cmd.Parameters.AddWithValue("?", dr1(0).ToString)
                cmd.Parameters.AddWithValue("?", dr1(1).ToString)
                cmd.Parameters.AddWithValue("?", dr1(2).ToString)
                cmd.Parameters.AddWithValue("?", dr1(3))
                cmd.Parameters.AddWithValue("?", dr1(4))
                cmd.Parameters.AddWithValue("?", dr1(5))
                cmd.Parameters.AddWithValue("?", dr1(6))
                cmd.ExecuteNonQuery()
            End While
            dr1.Close()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "from_matchconditions_temp", con)
            cmd.ExecuteNonQuery()
            ' INSERT ... SELECT * depends on each _temp table having the same columns, in the same
            ' order, as its _roll table.
            cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_temp SELECT * FROM " & "from_matchconditions_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "to_matchconditions_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_temp SELECT * FROM " & "to_matchconditions_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "then_actions_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_temp SELECT * FROM " & "then_actions_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "gropus_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO gropus_temp SELECT * FROM " & "gropus_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "neighbors_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_temp SELECT * FROM " & "neighbors_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "area_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO area_temp SELECT * FROM " & "area_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "ospf_interfaces_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_temp SELECT * FROM " & "ospf_interfaces_roll", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("DELETE * from " & "ospf_neighbors_temp", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_temp SELECT * FROM " & "ospf_neighbors_roll", con)
            cmd.ExecuteNonQuery()
            ' The tables are processed one at a time with no transaction, so a failure partway
            ' leaves the earlier tables already restored.
            cmd_status = "rollback complete"
        End If

    End Sub

    'Sim the Ping command for the routes
    Private Function route_ping() As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim k As Integer
        Dim dr1 As OleDb.OleDbDataReader
        Dim tmp_init_dev_index As Integer
        Dim tmp_current_dev_index As Integer
        Dim blnreach As Boolean = False
        k = 0
        tmp_current_dev_index = 0
        ' A direct hit means des_ip is an interface on the current system_device whose int_status
        ' is True, excluding "UA" entries. That case succeeds at once, with the fixed five-reply
        ' output.
        cmd = New OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        dr1 = cmd.ExecuteReader
        While dr1.Read
            ' Operands are compared through late-bound Object comparison, so int_status must
            ' convert to Boolean.
            If (dr1(1) = des_ip And dr1(0) = system_device And dr1(1) <> "UA" And dr1(2) = True) Then
                cmd_status = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                blnreach = True
                dr1.Close()
                Return blnreach
            End If
        End While
        dr1.Close()
        tmp_init_dev_index = 0
        ' The path arrays are reset to a single element before the search. UBound(all_paths) above
        ' 0 afterwards means path_find_dynamic added at least one entry, which counts as
        ' reachable.
        ReDim all_paths_ind(tmp_init_dev_index)
        all_paths_ind(tmp_init_dev_index) = 0
        ReDim all_paths(0)
        path_find_dynamic()
        ' When a path is found this method sets no cmd_status, so that output is left to the
        ' caller.
        If UBound(all_paths) <= 0 Then
            blnreach = False

        Else
            blnreach = True
        End If
        ' The ip_* cursors are cleared so that the next command starts its path search without a
        ' previous hop.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        Return blnreach
    End Function

    'Checks whether the interface and its next interface are on the same subnet
    Private Function route_subnetcal(ByVal current_ipadd As String) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim current_mask As String = ""
        Dim current_mask_parts() As String
        Dim current_subnet As String
        Dim dr1 As OleDb.OleDbDataReader
        Dim i As Integer
        ' current_ipadd must be a dotted four-part address, because indices 0 to 3 of the split
        ' are converted with CLng.
        Dim current_ip_parts() As String = Split(current_ipadd, ".")
        cmd = New OleDb.OleDbCommand("SELECT interface_mask,next_interface_ip, next_interface_mask from interface_details_pmt where interface_ip = ?", con)
        cmd.Parameters.AddWithValue("?", If(current_ipadd, ""))
        dr1 = cmd.ExecuteReader
        Dim next_ip As String
        Dim next_ip_parts() As String
        Dim next_mask As String
        Dim next_mask_parts() As String
        Dim next_subnet As String
        Dim blnsame As Boolean
        Dim cmp_result As Integer
        If dr1.HasRows Then
            dr1.Read()
            ' With no matching row current_mask stays "" and is passed to con_bits_toipadd_format
            ' unchanged.
            current_mask = dr1(0)
        End If
        current_mask = con_bits_toipadd_format(current_mask)
        current_mask_parts = Split(current_mask, ".")
        current_subnet = CLng(current_ip_parts(0)) And CLng(current_mask_parts(0))
        For i = 1 To 3
            current_subnet = current_subnet & "." & (CLng(current_ip_parts(i)) And CLng(current_mask_parts(i)))
        Next
        ' The comparison is skipped, giving False, only when the next address and next mask are
        ' both empty or both "UA". A single empty or "UA" field still goes on to the split below.
        If (dr1(1) <> "" Or dr1(2) <> "") And (dr1(1) <> "UA" Or dr1(2) <> "UA") Then
            next_ip = dr1(1)
            next_mask = dr1(2)
            next_ip_parts = Split(next_ip, ".")
            next_mask = con_bits_toipadd_format(next_mask)
            next_mask_parts = Split(next_mask, ".")
            next_subnet = CLng(next_ip_parts(0)) And CLng(next_mask_parts(0))
            For i = 1 To 3
                next_subnet = next_subnet & "." & (CLng(next_ip_parts(i)) And CLng(next_mask_parts(i)))
            Next
            cmp_result = StrComp(current_subnet, next_subnet, CompareMethod.Text)
            If cmp_result = 0 Then
                blnsame = True
            Else
                blnsame = False
            End If
        Else
            blnsame = False
        End If
        dr1.Close()
        Return blnsame
    End Function

    'Sim the Telnet command for the routes
#Region "Telnet_SimOutput"
    ''' <summary>
    ''' This follows route_ping's steps but searches with path_find instead of path_find_dynamic. On
    ''' success it calls resolve_telneted_device, so the session moves to the target device only
    ''' when the target is reachable.
    ''' </summary>
    Private Function route_telnet(ByVal telneted_dev As String) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim k As Integer
        Dim dr1 As OleDb.OleDbDataReader
        Dim tmp_init_dev_index As Integer
        Dim tmp_current_dev_index As Integer
        Dim blnreach As Boolean = False
        k = 0
        tmp_current_dev_index = 0
        cmd = New OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        dr1 = cmd.ExecuteReader
        While dr1.Read
            ' Even when des_ip is on the current device, resolve_telneted_device still runs, so
            ' the login is logged and the prompt is rebuilt.
            If (dr1(1) = des_ip And dr1(0) = system_device And dr1(1) <> "UA" And dr1(2) = True) Then
                blnreach = True
                resolve_telneted_device(telneted_dev)
                dr1.Close()
                Return blnreach
            End If
        End While
        dr1.Close()
        tmp_init_dev_index = 0
        ReDim all_paths_ind(tmp_init_dev_index)
        all_paths_ind(tmp_init_dev_index) = 0
        ReDim all_paths(0)
        path_find()
        If UBound(all_paths) <= 0 Then
            blnreach = False
        Else
            resolve_telneted_device(telneted_dev)
            blnreach = True
        End If
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        Return blnreach
    End Function

    'Routine for the Traceroute Command

    Private Function route_trace(ByVal ip_add As String) As Boolean
        Dim k As Integer
        ' des_ip is set from ip_add here, so later lookups and path searches use the traced
        ' address.
        currentip_index = 0
        path_intiindex = 0
        des_ip = ip_add
        Dim numofloops As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr1 As OleDb.OleDbDataReader
        Dim tmp_init_dev_index As Integer
        Dim key As Integer
        Dim blnreach As Boolean = False
        cmd = New OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        dr1 = cmd.ExecuteReader
        While dr1.Read
            ' When the target is on the current device, only the header line is written, with no
            ' hop lines.
            If (dr1(1) = des_ip And dr1(0) = system_device And dr1(1) <> "UA" And dr1(2) = True) Then
                blnreach = True
                cmd_status = vbCrLf & "Tracing route to  " & ip_add & " , 30 hops max, 40 byte packets"
                dr1.Close()
                Return blnreach
            End If
        End While
        dr1.Close()
        tmp_init_dev_index = 0
        ReDim all_paths_ind(tmp_init_dev_index)
        all_paths_ind(tmp_init_dev_index) = 0
        ReDim all_paths(0)
        path_find_dynamic()
        Dim pc As Integer
        pc = 1
        ' all_paths_ind holds segment boundaries in all_paths, starting at 0. numofloops is read
        ' again after each pass because path_find_dynamic may append new segments, and those are
        ' then processed too.
        numofloops = UBound(all_paths_ind)
        While pc <= numofloops
            Dim loop_end As Integer
            Dim pc1 As Integer
            ' Each segment is walked backwards in steps of 2. With boundaries {0, 6}, k takes 4, 2
            ' and 0, and the search is run again from all_paths(k) toward all_paths(k+1).
            loop_end = all_paths_ind(pc) - 2
            pc1 = all_paths_ind(pc - 1)
            For k = loop_end To pc1 Step -2
                ip_prev = ""
                path_intiindex = all_paths_ind(pc - 1)
                If all_paths(k) <> des_ip Then
                    ip_current = all_paths(k)
                    currentip_index = k
                    ip_next = all_paths(k + 1)
                    ' A previous hop is set only for entries after the segment start. At k = 0
                    ' ip_prev stays "", and it is also left "" when that entry is the destination.
                    If (k > all_paths_ind(pc - 1)) And (k > 0) Then
                        If all_paths(k - 1) <> des_ip Then
                            ip_prev = all_paths(k - 1)
                        End If
                    End If
                    path_find_dynamic()
                End If
            Next
            numofloops = UBound(all_paths_ind)
            pc = pc + 1
        End While
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        ' Only the first segment is printed, from all_paths_ind(0) up to one before
        ' all_paths_ind(1). If there is only one boundary, leaset_path_end keeps whatever value it
        ' already had.
        key = all_paths_ind(0)
        If UBound(all_paths_ind) > 0 Then
            leaset_path_end = all_paths_ind(1) - 1
        End If
        If (leaset_path_end <= 0) Then
            blnreach = False
        Else
            ' commands here is the class's command array, not the local in roolback_check. The
            ' form "traceroute mpls ip ..." chooses the labelled output, and that output needs
            ' mplsenabled_forallpaths to be True.
            If commands(1) = "mpls" And commands(2) = "ip" Then
                If mplsenabled_forallpaths() Then
                    If (UBound(all_paths) > 0) Then
                        For k = key To leaset_path_end
                            ' Hop lines are appended to whatever cmd_status already held. Each hop
                            ' is numbered k+1, so with key 0 the first hop is 1.
                            cmd_status = cmd_status & vbCrLf & (k + 1) & " 1 ms " & all_paths(k) & " Label switched at stack-depth/1"
                            blnreach = True
                        Next
                    End If
                    If blnreach = True Then
                        If all_paths(k - 1) <> ip_add Then
                            cmd_status = cmd_status & vbCrLf & (k + 1) & " 1 ms " & ip_add & " Label switched at stack-depth/1"

                        End If
                        Dim str As String
                        str = "Tracing LDP IPv4 prefix, timeout = 2 sec, Max TTL 32" & vbCrLf & "MplsNextHopIndex 60, handle 8073312 " & ip_add & ", 30 hops max, 40 byte packets"
                        ' The header is prepended only after the hop lines are built, so it always
                        ' comes first in the output.
                        cmd_status = str & cmd_status
                    End If
                End If
            Else
                If (UBound(all_paths) > 0) Then
                    For k = key To leaset_path_end
                        ' Each plain hop shows fixed timings of 0.500 ms, three times.
                        cmd_status = cmd_status & vbCrLf & (k + 1) & " " & all_paths(k) & " 0.500 ms 0.500 ms 0.500 ms "
                        blnreach = True
                    Next
                End If
                If blnreach = True Then
                    If all_paths(k - 1) <> ip_add Then
                        cmd_status = cmd_status & vbCrLf & (k + 1) & " " & ip_add & " 0.500 ms 0.500 ms 0.500 ms "
                    End If
                    Dim str As String
                    str = "Tracing route to  " & ip_add & ", 30 hops max, 40 byte packets"
                    cmd_status = str & cmd_status
                End If
            End If
        End If
        Return blnreach
    End Function
#End Region

End Class
