' Builds the text replies for a simulated router's BGP and routing-options show commands by
' reading device, BGP neighbor, interface and static-route tables through OleDb. The group,
' neighbor, summary and routing-options replies first turn the current device name in
' system_device into a dev_num from dev_names. They then call the small counting and lookup
' helpers with that number and wrap the returned rows in fixed-format lines. Every helper opens
' its reader, takes what it needs and closes it before returning. The group reply keeps its group
' reader open while it runs its peer queries. Rows whose key column holds the literal 'UA' are
' left out wherever a query filters on it.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the type_name of the first BGP_negdetails_temp row for dev_num whose group_name
    ''' equals commands(3), with a Nothing element bound as an empty string. When no row matches it
    ''' returns "".
    ''' </summary>
    Private Function functo_ret_typename(ByVal dev_num As Integer) As String
        Dim check_cmd As OleDbCommand
        Dim check_rdr As OleDbDataReader
        Dim typename As String
        ' dev_num is joined into the SQL as a number, while the group name is bound to the
        ' positional ? placeholder. OleDb fills placeholders in the order parameters are added.
        check_cmd = New OleDbCommand("select type_name from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", con)
        check_cmd.Parameters.AddWithValue("?", If(commands(3), ""))
        check_rdr = check_cmd.ExecuteReader()
        If check_rdr.HasRows Then
            check_rdr.Read()
            typename = check_rdr.Item(0)
        Else
            typename = ""
        End If
        check_rdr.Close()
        Return typename
    End Function

    ''' <summary>
    ''' Builds the group listing. Each distinct (group_name, type_name, hold_time) row where neither
    ''' group nor type is 'UA' gets a three-line header followed by one line per peer address.
    ''' Because DISTINCT spans all three columns, a group stored with two different hold times is
    ''' printed twice.
    ''' </summary>
    Private Function functo_retBGPgroupdet() As String
        Dim bgp_neighborgroup_cmd As OleDbCommand
        Dim devnum, totalgroups, totalpeers, internal_neg, external_neg As Integer
        ' Takes the first dev_names row whose name matches system_device with LIKE. A matching row
        ' must exist, because Item raises once Read has returned False.
        Dim Enum_dev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", modsim.con)
        Enum_dev.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dev_rdr As OleDbDataReader = Enum_dev.ExecuteReader()
        dev_rdr.Read()
        devnum = dev_rdr.Item("dev_num")
        dev_rdr.Close()
        ' The device-wide AS number and counts are fetched once before the loop and reused in
        ' every group header and in the closing totals block.
        Dim localaS_no As Long = functoret_localas(devnum)
        totalgroups = functo_rettotalgroups(devnum)
        totalpeers = functo_rettotalpeers(devnum)
        internal_neg = functo_rettotalinternalneg(devnum)
        external_neg = functo_rettotalexternalneg(devnum)
        Dim bgpgrp_cmd As OleDbCommand = New OleDbCommand("select distinct(group_name),type_name,hold_time from BGP_negdetails_pmt where dev_num=" & devnum & " and group_name<>'UA' and type_name<>'UA'", con)
        Dim grp_rdr, peer_rdr As OleDbDataReader
        Dim groupname, typename As String
        Dim total_peers_group As Integer
        Dim holdtime As Long
        grp_rdr = bgpgrp_cmd.ExecuteReader()
        functo_retBGPgroupdet = ""
        While grp_rdr.Read
            groupname = grp_rdr.Item(0)
            typename = grp_rdr.Item(1)
            holdtime = grp_rdr.Item(2)
            ' A stored hold time of 0 is shown as 90. For example, a row with hold_time 0 prints
            ' "Holdtime: 90".
            If holdtime = 0 Then holdtime = 90
            ' Counts only peers whose address is not 'UA'. An aggregate COUNT always returns one
            ' row, so the value is 0 for an empty group.
            bgp_neighborgroup_cmd = New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & devnum & " and group_name=? and peer_address <>'UA'", con)
            bgp_neighborgroup_cmd.Parameters.AddWithValue("?", If(groupname, ""))
            peer_rdr = bgp_neighborgroup_cmd.ExecuteReader()
            If peer_rdr.HasRows Then
                peer_rdr.Read()
                total_peers_group = peer_rdr.Item(0)
            End If
            peer_rdr.Close()
            functo_retBGPgroupdet &= vbNewLine & "Group Type: " & typename & Space(1) & "Local AS: " & localaS_no
            functo_retBGPgroupdet &= vbNewLine & "Name: " & groupname & Space(1) & "Index: 0 Flags: NA"
            ' "Established" is printed with the same per-group count as "Total peers".
            functo_retBGPgroupdet &= vbNewLine & "Holdtime: " & holdtime & vbNewLine & "Total peers: " & total_peers_group & Space(1) & "Established: " & total_peers_group
            ' Lists every peer_address of the group, one per line. This query has no 'UA' filter,
            ' so the number of lines can differ from the count printed above.
            bgp_neighborgroup_cmd = New OleDbCommand("select peer_address from BGP_negdetails_pmt where dev_num=" & devnum & " and group_name=?", con)
            bgp_neighborgroup_cmd.Parameters.AddWithValue("?", If(groupname, ""))
            peer_rdr = bgp_neighborgroup_cmd.ExecuteReader()
            While peer_rdr.Read
                functo_retBGPgroupdet &= vbNewLine & peer_rdr.Item(0)
            End While
            peer_rdr.Close()
        End While
        grp_rdr.Close()
        ' The totals block is appended only when at least one group header was written. A device
        ' with no qualifying groups therefore returns "".
        If functo_retBGPgroupdet <> "" Then
            functo_retBGPgroupdet &= vbNewLine & "inet. 0: 0/0/0/0" & vbNewLine &
                "Groups: " & totalgroups & " Peers: " & totalpeers & " External: " & external_neg & " Internal: " & internal_neg _
                & " Down peers: 0  Flaps: 0" & vbNewLine & "Table Tot Paths Act Paths Suppressed History Damp State Pending" & vbNewLine & "inet. 0 0 0 0 0 0"
        End If
        Return functo_retBGPgroupdet
    End Function

    ''' <summary>
    ''' Writes one fixed block for each BGP_negdetails_pmt row of the device. Columns are read by
    ''' position from SELECT *: 1 is the type, 2 and 3 fill the Peer line, and 6 is the hold time.
    ''' The output therefore depends on the table's column order.
    ''' </summary>
    Private Function functo_retBGPneighbordet() As String
        Dim devnum As Integer
        Dim Enum_dev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", modsim.con)
        Enum_dev.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dev_rdr As OleDbDataReader = Enum_dev.ExecuteReader()
        dev_rdr.Read()
        devnum = dev_rdr.Item("dev_num")
        dev_rdr.Close()
        Dim localaS_no As Long = functoret_localas(devnum)
        Dim bgp_neighborgroup_cmd As OleDbCommand = New OleDbCommand("select * from BGP_negdetails_pmt where dev_num=" & devnum, modsim.con)
        Dim peeraddress, peerint, peertype As String
        Dim peer_as, holdtime, kalivetime As Long
        Dim peer_rdr As OleDbDataReader = bgp_neighborgroup_cmd.ExecuteReader()
        functo_retBGPneighbordet = ""
        While peer_rdr.Read()
            peertype = peer_rdr.Item(1)
            peeraddress = peer_rdr.Item(3)
            peer_as = peer_rdr.Item(4)
            holdtime = peer_rdr.Item(6)
            ' A hold time of 0 becomes 90, and the keepalive is then one third of the hold time.
            ' CLng rounds the quotient, so 90 gives 30 and 100 gives 33.
            If holdtime = 0 Then holdtime = 90
            kalivetime = CLng(holdtime / 3)
            ' The local address and interface come from the device's interface row whose
            ' next_interface_ip equals this peer's address. This ties each peer to its directly
            ' connected interface.
            Dim localaddress As String = functo_retlocaladdr(devnum, peeraddress)
            peerint = functo_retlocalint(devnum, peeraddress)
            functo_retBGPneighbordet &= "Peer: " & peer_rdr.Item(3) & " AS " & peer_rdr.Item(2) & " Local: " & localaddress & " AS " & localaS_no & vbNewLine _
                & "  Type:" & peertype & " State: Established " & "Flags: <sync> " & vbNewLine _
            & "  Last State: Idle          Last Event: Start " & vbNewLine _
            & "  Last Error: None" & vbNewLine _
            & "  Options: <Preference PeerAS Refresh>" & vbNewLine _
            & "  Holdtime: " & holdtime & " Preference: 170" & vbNewLine _
            & "  Number of flaps: NA" & vbNewLine _
            & "  Peer ID: " & peer_rdr.Item(3) & " Local ID: " & localaddress & " Active Holdtime: " & holdtime & vbNewLine _
            & "  Keepalive Interval: " & kalivetime & " Peer index: 0" & vbNewLine _
            & "  BFD: disabled, down" & vbNewLine _
            & vbNewLine _
            & "  Local Interface: " & peerint & ".0" & vbNewLine _
            & "  output omitted for brevity" & vbNewLine _
            & "  Peer supports  4 byte AS extension (peer-as " & peer_rdr.Item(2) & ")" & vbNewLine _
            & "  RIB State: BGP restart is complete" & vbNewLine _
            & "  Send state: in sync" & vbNewLine _
            & "  Active prefixes: 0 " & vbNewLine _
            & "  Received prefixes: 0" & vbNewLine _
            & "  Accepted prefixes 0 " & vbNewLine _
            & "  Suppressed due to damping: 0" & vbNewLine _
            & "  Advertised prefixes: 0" & vbNewLine
        End While
        peer_rdr.Close()
        If functo_retBGPneighbordet <> "" Then functo_retBGPneighbordet = functo_retBGPneighbordet
        Return functo_retBGPneighbordet
    End Function

    ''' <summary>
    ''' Produces the summary: a line of group and peer totals, a table header, then one padded row
    ''' per BGP_negdetails_pmt row of the device, all with NA counters.
    ''' </summary>
    Private Function functo_retBGPsummarydet() As String
        Dim devnum As Integer
        Dim Enum_dev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", modsim.con)
        Enum_dev.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dev_rdr As OleDbDataReader = Enum_dev.ExecuteReader()
        dev_rdr.Read()
        devnum = dev_rdr.Item("dev_num")
        dev_rdr.Close()
        Dim total_groups As Integer = functo_rettotalgroups(devnum)
        Dim total_peers As Integer = functo_rettotalpeers(devnum)
        ' The header assigned here means the result is never empty at the check below, so the
        ' trailing line is always appended.
        functo_retBGPsummarydet = "Groups: " & total_groups & " Peers: " & total_peers & " Down peers: NA" & vbNewLine & "Table Tot Paths Act Paths Suppressed History Samp State Pending" & vbNewLine & "inet. 0 0 0 0 0 0"
        functo_retBGPsummarydet &= vbNewLine & "peer              AS     InPkt  OutPkt  OutQ  Flaps  "
        Dim summary_cmd As OleDbCommand = New OleDbCommand("select peer_as,peer_address from BGP_negdetails_pmt where dev_num=" & devnum, modsim.con)
        Dim peer_rdr As OleDbDataReader = summary_cmd.ExecuteReader()
        Dim peeras As Long
        Dim peeradd As String
        While peer_rdr.Read()
            peeras = peer_rdr.Item(0)
            peeradd = peer_rdr.Item(1)
            functo_retBGPsummarydet &= vbNewLine & peer_rdr.Item(1) & Space(18 - Len(peeradd)) & peeras & Space(7 - Len(CStr(peeras))) & "NA     " & "NA      " & "NA    " & "NA"
        End While
        peer_rdr.Close()
        If functo_retBGPsummarydet <> "" Then functo_retBGPsummarydet &= vbNewLine & "Output omitted for brevity"
        Return functo_retBGPsummarydet
    End Function
    ''' <summary>
    ''' Returns the interface_ip of the first non-'UA' interface of the device whose
    ''' next_interface_ip equals peeradd. Here the device is matched by exact name, not with LIKE.
    ''' </summary>
    Private Function functo_retlocaladdr(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim addrcmd As OleDbCommand
        Dim addrrdr As OleDbDataReader
        Dim localaddr As String
        addrcmd = New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_ip<> 'UA' and interface_details_pmt.next_interface_ip=?", con)
        addrcmd.Parameters.AddWithValue("?", If(system_device, ""))
        addrcmd.Parameters.AddWithValue("?", If(peeradd, ""))
        addrrdr = addrcmd.ExecuteReader()
        ' With no matching row, localaddr stays Nothing. String concatenation with & treats
        ' Nothing as empty, so the neighbor block shows a blank local address.
        If addrrdr.HasRows Then
            addrrdr.Read()
            localaddr = addrrdr.Item(0)
        End If
        addrrdr.Close()
        Return localaddr
    End Function
    ''' <summary>
    ''' Mirrors functo_retlocaladdr but returns interface_name. It returns Nothing when no interface
    ''' of the device points at peeradd.
    ''' </summary>
    Private Function functo_retlocalint(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim intcmd As OleDbCommand
        Dim intrdr As OleDbDataReader
        Dim intname As String
        intcmd = New OleDbCommand("select interface_details_pmt.interface_name,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_name<> 'UA' and interface_details_pmt.next_interface_ip=?", con)
        intcmd.Parameters.AddWithValue("?", If(system_device, ""))
        intcmd.Parameters.AddWithValue("?", If(peeradd, ""))
        intrdr = intcmd.ExecuteReader()
        If intrdr.HasRows Then
            intrdr.Read()
            intname = intrdr.Item(0)
        End If
        intrdr.Close()
        Return intname
    End Function

    ''' <summary>
    ''' Reads the first BGP_details_pmt row for the AS number (column 0) and router id (column 1),
    ''' and takes the static-route text from fetch_staticroutedet. It then picks one of four block
    ''' layouts, or returns "" when nothing is configured.
    ''' </summary>
    Private Function functo_retroutingoptionsdet() As String
        Dim localaS_no As Long
        Dim routerid, static_routeinfo As String
        routerid = ""
        functo_retroutingoptionsdet = ""
        Dim devnum As Integer
        Dim Enum_dev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", modsim.con)
        Enum_dev.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dev_rdr As OleDbDataReader = Enum_dev.ExecuteReader()
        dev_rdr.Read()
        devnum = dev_rdr.Item("dev_num")
        dev_rdr.Close()
        Dim bgp_getinfo As OleDbCommand = New OleDbCommand("select * from BGP_details_pmt where dev_num=" & devnum, modsim.con)
        Dim bgpinfordr As OleDbDataReader = bgp_getinfo.ExecuteReader()
        ' With no BGP_details_pmt row, the AS number keeps its default of 0 and the router id
        ' stays "".
        If bgpinfordr.HasRows Then
            bgpinfordr.Read()
            localaS_no = bgpinfordr.Item(0)
            routerid = bgpinfordr.Item(1)
        End If
        ' An empty router id is normalized to 'UA' so that the branches below test a single value.
        If routerid = "" Then routerid = "UA"
        bgpinfordr.Close()
        static_routeinfo = fetch_staticroutedet(devnum)
        If localaS_no <> 0 And routerid = "UA" Then
            If static_routeinfo <> "" Then
                functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                    & Space(10) & "autonomous-system " & localaS_no & vbNewLine _
                    & static_routeinfo & vbNewLine _
                    & Space(5) & "}"
            Else
                functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                    & Space(10) & "autonomous-system " & localaS_no & vbNewLine _
                    & Space(5) & "}"
            End If
        ElseIf localaS_no <> 0 And routerid <> "UA" Then
            If static_routeinfo <> "" Then
                functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                    & Space(10) & "autonomous-system " & localaS_no & vbNewLine _
                    & Space(10) & "router-id " & routerid & vbNewLine _
                    & static_routeinfo & vbNewLine _
                    & Space(5) & "}"
            Else
                functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                    & Space(10) & "autonomous-system " & localaS_no & vbNewLine _
                    & Space(10) & "router-id " & routerid & vbNewLine _
                    & Space(5) & "}"
            End If
        ElseIf localaS_no = 0 And routerid <> "UA" Then
            If static_routeinfo <> "" Then
                functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                    & Space(10) & "router-id " & routerid & vbNewLine _
                    & static_routeinfo & vbNewLine _
                    & Space(5) & "}"
            Else
                functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                    & Space(10) & "router-id " & routerid & vbNewLine _
                    & Space(5) & "}"
            End If

        ElseIf static_routeinfo <> "" Then
            functo_retroutingoptionsdet = "     routing-options{" & vbNewLine _
                     & static_routeinfo & vbNewLine _
                     & Space(5) & "}"

        End If
        Return functo_retroutingoptionsdet
    End Function
    ''' <summary>
    ''' Returns interface_protocol of the first interface_details_temp row with the given IP. A
    ''' matching row must exist, because Item raises after a failed Read.
    ''' </summary>
    Private Function functo_retsourceprotocol(ByVal srcint_ip As String) As String
        Dim ripint As OleDbCommand
        Dim rdr As OleDbDataReader
        ripint = New OleDbCommand("SELECT interface_protocol from interface_details_temp where interface_ip = ?  ", con)
        ripint.Parameters.AddWithValue("?", If(srcint_ip, ""))
        rdr = ripint.ExecuteReader()
        rdr.Read()
        Dim srcprotocol As String = rdr.Item("interface_protocol")
        rdr.Close()
        Return srcprotocol
    End Function

    ''' <summary>
    ''' Lists the rows of static_routes_pmt that belong to this device. Returns an empty string when
    ''' there are none.
    ''' </summary>
    Private Function functo_retstaticroute_det() As String
        ' tempcounter starts at 0 and counts the emitted route lines. The header needs that count,
        ' so it can only be prepended after the loop.
        Dim tempcounter As Integer
        Dim summary_cmd As OleDbCommand
        Dim peer_rdr As OleDbDataReader
        functo_retstaticroute_det = ""
        summary_cmd = New OleDbCommand("select static_routes_pmt.* from static_routes_pmt inner join dev_names on static_routes_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ?", con)
        summary_cmd.Parameters.AddWithValue("?", system_device)
        peer_rdr = summary_cmd.ExecuteReader()
        Dim next_hop_fordest As String
        While peer_rdr.Read()
            Dim destname As String = peer_rdr.Item(0)
            Dim subnetmask As String = peer_rdr.Item(1)
            ' The stored mask is replaced by the output of destntion_prefix_calculation before it
            ' is padded.
            subnetmask = destntion_prefix_calculation(subnetmask)
            Dim nexthop As String = peer_rdr.Item(2)
            next_hop_fordest = fetch_interfacenameof_nexthop(nexthop)
            ' "NA" is shown when the next hop maps to no interface name.
            If (next_hop_fordest = "") Then next_hop_fordest = "NA"
            ' Destination, mask and next hop are each padded to 18 columns, followed by the fixed
            ' type "static". A value longer than 18 characters makes Space raise an error.
            functo_retstaticroute_det = functo_retstaticroute_det & destname & Space(18 - Len(destname)) & subnetmask & Space(18 - Len(subnetmask)) & nexthop & Space(18 - Len(nexthop)) & "static  " & next_hop_fordest & vbNewLine
            tempcounter += 1
        End While
        peer_rdr.Close()
        ' With no rows the header is skipped and "" is returned, which callers can test for.
        If tempcounter <> 0 Then
            functo_retstaticroute_det = "Number of Routing entries listed on this " & system_device & " device: " & tempcounter & vbNewLine & "Destination       Subnet Mask       Next Hop          Type    Interface" & vbNewLine & functo_retstaticroute_det
        Else
            functo_retstaticroute_det = ""
        End If
        Return functo_retstaticroute_det
    End Function
    ''' <summary>
    ''' COUNT(*) always yields one row, even with no matches, so this returns 0 when the device has
    ''' no peers typed 'external'.
    ''' </summary>
    Private Function functo_rettotalexternalneg(ByVal dev_num As Integer) As Integer
        Dim exneg As OleDbCommand
        Dim neighbor_info_rdr As OleDbDataReader
        exneg = New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='external'", con)
        neighbor_info_rdr = exneg.ExecuteReader()
        Dim group_count As Integer
        If (neighbor_info_rdr.HasRows) Then
            neighbor_info_rdr.Read()
            group_count = neighbor_info_rdr.Item(0)
        End If
        neighbor_info_rdr.Close()
        Return group_count
    End Function
    ''' <summary>
    ''' Counts the distinct non-'UA' group names of the device by reading the rows one at a time. An
    ''' empty result gives 0.
    ''' </summary>
    Private Function functo_rettotalgroups(ByVal dev_num As Integer) As Integer
        Dim bgpgrps As OleDbCommand
        Dim bgpgrp_rdr As OleDbDataReader
        Dim group_count, returnval As Integer
        group_count = 0
        bgpgrps = New OleDbCommand("select distinct group_name from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name<>'UA'", con)
        bgpgrp_rdr = bgpgrps.ExecuteReader()
        While bgpgrp_rdr.Read()
            group_count += 1
        End While
        returnval = group_count
        bgpgrp_rdr.Close()
        Return returnval
    End Function
    ''' <summary>
    ''' Same pattern as the external count, filtered on type_name 'internal'.
    ''' </summary>
    Private Function functo_rettotalinternalneg(ByVal dev_num As Integer) As Integer
        Dim inneg As OleDbCommand
        Dim neighbor_info_rdr As OleDbDataReader
        inneg = New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='internal'", con)
        neighbor_info_rdr = inneg.ExecuteReader()
        Dim ineg_count As Integer
        If (neighbor_info_rdr.HasRows) Then
            neighbor_info_rdr.Read()
            ineg_count = neighbor_info_rdr.Item(0)
        End If
        neighbor_info_rdr.Close()
        Return ineg_count
    End Function
    ''' <summary>
    ''' COUNT(peer_address) skips NULL addresses, and the filter also drops 'UA'. The single
    ''' aggregate row gives 0 when no peers qualify.
    ''' </summary>
    Private Function functo_rettotalpeers(ByVal dev_num As Integer) As Integer
        Dim pcmd As OleDbCommand
        Dim peercount_rdr As OleDbDataReader
        pcmd = New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & dev_num & " and peer_address<>'UA'", con)
        peercount_rdr = pcmd.ExecuteReader()
        Dim peer_count As Integer
        If peercount_rdr.HasRows = True Then
            peercount_rdr.Read()
            peer_count = peercount_rdr.Item(0)
        End If
        peercount_rdr.Close()
        Return peer_count
    End Function

End Class
'********************************************************************
'End of Class Junos Ex Simulator
'*********************************************************************
