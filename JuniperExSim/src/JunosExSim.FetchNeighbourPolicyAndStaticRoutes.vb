' Helpers for a simulated Junos device CLI that read a shared OleDb connection `con` and return
' text for display or for a path search. One group renders configuration text for the current
' device `system_device`: interface hold-time lines, policy-options, static routes and OSPF area
' interface lists. Another builds command help into the shared `cmd_help` and MPLS forwarding rows
' into `stripaddarr`. The `fetch_otheripdet` pair walks neighbour links toward `des_ip`, recording
' hops in `used_ip` and `path` and reporting progress as a "flag#counter" string. Each query's
' reader is closed before the method returns.
Imports System.Data.OleDb


Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl
#Region "Command_line_Interface"
    ''' <summary>
    ''' Finds the dev_num of the first device whose name matches `system_device`, then reads that
    ''' device's up/down hold times for the interface. If the up time is 0 or NULL, the caller's
    ''' `newline` comes back unchanged, even when a down time is set. Otherwise it is replaced by a
    ''' line indented 15 spaces. For example, up 200 and down 300 give "hold-time = up 200, down
    ''' 300".
    ''' </summary>
    Private Function fetch_holdtime(ByVal newline As String, ByVal strintname1 As String) As String
        Dim cmd_holdtime As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_holdtime.Parameters.AddWithValue("?", If(system_device, ""))
        Dim readholdtime As OleDbDataReader = cmd_holdtime.ExecuteReader
        readholdtime.Read()
        ' The result of Read is not checked, so `system_device` must match a dev_names row before
        ' this runs.
        Dim int_devnum As Integer = readholdtime("dev_num")
        readholdtime.Close()
        ' The integer dev_num is concatenated into the SQL, while the interface name goes in as a
        ' positional parameter.
        cmd_holdtime = New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_pmt where int_name=? and dev_num=" & int_devnum, con)
        cmd_holdtime.Parameters.AddWithValue("?", If(strintname1, ""))
        readholdtime = cmd_holdtime.ExecuteReader
        Dim holdtimedown As Integer
        Dim holdtimeup As Integer
        If readholdtime.HasRows Then
            readholdtime.Read()
            ' NULL columns become 0, so a missing up time is treated the same as having no
            ' hold-time row.
            holdtimeup = IIf(IsDBNull(readholdtime(0)), 0, readholdtime(0))
            holdtimedown = IIf(IsDBNull(readholdtime(1)), 0, readholdtime(1))
        End If
        readholdtime.Close()
        If holdtimeup = 0 Then Return newline
        newline = Space(15) + "hold-time = up " & holdtimeup & ", down " & holdtimedown
        Return newline
    End Function
    ''' <summary>
    ''' Returns the name of the first interface whose IP equals the next-hop address. If no row
    ''' matches, the uninitialised String is returned as Nothing, not "".
    ''' </summary>
    Private Function fetch_interfacenameof_nexthop(ByVal strtmpnexthop As String) As String
        Dim cmd_netwadr1 As New OleDbCommand("select interface_name from interface_details_pmt where interface_ip=?", con)
        cmd_netwadr1.Parameters.AddWithValue("?", If(strtmpnexthop, ""))
        Dim reader_netwadr As OleDbDataReader = cmd_netwadr1.ExecuteReader
        Dim newintname As String
        If reader_netwadr.HasRows Then
            reader_netwadr.Read()
            newintname = reader_netwadr(0)
        End If
        reader_netwadr.Close()
        Return newintname
    End Function
    ''' <summary>
    ''' Resolves the device number through `function_toretdevicenumber` and returns that device's
    ''' lo0 address, or "" when it has no lo0 row.
    ''' </summary>
    Private Function fetch_loopbackaddressofthe_negdevice(ByVal strnxtdev As String) As String
        Dim nxt_devnum As Integer = function_toretdevicenumber(strnxtdev)
        Dim cmd_loop_add_neg As New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & nxt_devnum & " and interface_name ='lo0'", con)
        Dim reader_loop_add_neg As OleDbDataReader = cmd_loop_add_neg.ExecuteReader
        Dim loop_add_neg As String = ""
        If reader_loop_add_neg.HasRows Then
            reader_loop_add_neg.Read()
            loop_add_neg = reader_loop_add_neg(0)
        End If
        reader_loop_add_neg.Close()
        Return loop_add_neg
    End Function
    ''' <summary>
    ''' Builds one forwarding-table text row for each MPLS-enabled interface on the neighbour
    ''' device, skipping the interface whose IP is `strnegip`. Columns are read by position: 0 is
    ''' the name, 1 the IP and 3 the value passed to `destntion_prefix_calculation`. Every kept row
    ''' also appends its address to `stripaddarr` and gets a fresh label from `generatempls_label`.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String
        Dim newintname As String = ""
        Dim extestr As String
        Dim testaddress As String
        Dim extestr1 As String = ""
        Dim affix_temp As String
        Dim mplsaddr As String = ""
        Dim tmp_devnum As Integer = function_toretdevicenumber(strnegdevname)
        Dim query_nxtipadd As New OleDbCommand("select * from  interface_details_pmt where dev_num=" & tmp_devnum & " and interface_ip<>?", con)
        query_nxtipadd.Parameters.AddWithValue("?", If(strnegip, ""))
        Dim reader_nexhopdet As OleDbDataReader = query_nxtipadd.ExecuteReader
        While reader_nexhopdet.Read()
            If checkmplsenabledonthedevice(tmp_devnum, reader_nexhopdet(0)) Then
                newintname = reader_nexhopdet(0)
                mplsaddr = reader_nexhopdet(1)
                extestr = reader_nexhopdet(3)
                testaddress = destntion_prefix_calculation(extestr)
                ' The loopback keeps its own host address. Other interfaces are reduced to their
                ' network address by ANDing the IP with the computed prefix mask.
                If InStr(UCase(newintname), "LO0") > 0 Then
                    mplsaddr = mplsaddr
                Else
                    mplsaddr = subnetanding(mplsaddr, testaddress)
                End If
                affix_temp = reader_nexhopdet(4)
                ' "UA" is treated as an unassigned address, and no row or label is produced for
                ' it.
                If mplsaddr <> "UA" Then
                    Dim mplslabel As Integer = generatempls_label()
                    ' The address fills the current last slot, and the array then grows by one.
                    ' This keeps a trailing empty slot ready for the next append.
                    stripaddarr(UBound(stripaddarr)) = mplsaddr
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
                    extestr1 = extestr1 + mplsaddr + Space(22 - Len(mplsaddr)) + "user  -" + Space(8 - Len("-")) + strnegip + Space(22 - Len(strnegip)) + "ucast  " & mplslabel & Space(7 - Len(CStr(mplslabel))) + "-" + Space(8 - Len("-")) + strdevintname + vbCrLf
                End If
            End If
        End While
        reader_nexhopdet.Close()
        Return extestr1
    End Function
    ''' <summary>
    ''' Appends to the shared `cmd_help` every commands2 entry whose ref equals `cmdindex(1)`, in
    ''' alphabetical order, and returns the accumulated text. Nothing here resets `cmd_help`, so
    ''' earlier content stays in front.
    ''' </summary>
    Private Function fetch_nextlevelcommand1(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhr As Boolean) As String
        Dim end_cmd As String = ""
        Dim cmd_nextlevel As New OleDbCommand("SELECT * From commands2 order by commands2.command ", con)
        Dim net_neighborreader1 As OleDbDataReader = cmd_nextlevel.ExecuteReader
        ' A "carriage return" option is offered first when the line starts with "edit", has more
        ' than one word, and neither the leaf flag nor `nxtcmdhr` is set.
        If (Not leafstmt) And (cmd_typed_split(0) = "edit") _
                And (Not InStr(cmd_typed, " ") = 0) And (Not nxtcmdhr) Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help & end_cmd
        End If
        While net_neighborreader1.Read
            ' In edit mode, rows flagged as leaf statements are hidden. Outside edit mode, every
            ' row with the matching ref is listed.
            If ((net_neighborreader1("ref") = cmdindex(1)) And (net_neighborreader1("leaf_stmt") = False Or Not (cmd_typed_split(0) = "edit"))) Then
                If net_neighborreader1("command") = "end_cmd" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & net_neighborreader1("command")
                End If
                ' Padding uses the stored command text, so an "end_cmd" row pads by 40 - 7 = 33
                ' spaces, even though it displays as "carriage return".
                cmd_help = cmd_help & Space(40 - Len(net_neighborreader1("command"))) & IIf(IsDBNull(net_neighborreader1("command_desc")) = True, "", net_neighborreader1("command_desc"))
            End If
        End While
        net_neighborreader1.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Returns True when `des_ip` is an interface on `nexthop_dev` that is up and, for OSPF
    ''' (`strSrcIFaceProt` "o"), passes `ospf_area_cond_check`. Otherwise it returns False.
    ''' </summary>
    Private Function fetch_otheripdet(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String) As Boolean
        Dim flagint As Boolean
        Dim fifnup As Boolean
        Dim cmd_otheriphero As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
        cmd_otheriphero.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        Dim reader_nexthop As OleDbDataReader = cmd_otheriphero.ExecuteReader
        Dim fintif As Boolean
        While reader_nexthop.Read
            ' Empty, "UA" and the arriving `nexthop_ip` addresses are not evaluated. For such
            ' rows, `fifnup` and `fintif` keep the values from the last evaluated row.
            If (reader_nexthop(1) <> "" And reader_nexthop(1) <> "UA" And reader_nexthop(1) <> nexthop_ip) Then
                Dim fipaddresst As String = reader_nexthop(1)
                Dim intname As String = reader_nexthop(3)
                fifnup = False
                fifnup = interfaceup_check(fipaddresst)
                fintif = True
                If strSrcIFaceProt = "o" Then
                    fintif = False
                    fintif = ospf_area_cond_check(nexthop_ip, fipaddresst, strNxtIFaceName, intname)
                End If
            End If
            If reader_nexthop(1) = des_ip And fifnup And fintif Then
                flagint = True
                reader_nexthop.Close()
                Return flagint
            End If
        End While
        reader_nexthop.Close()
        Return flagint
    End Function
    ''' <summary>
    ''' Performs one step of the route walk from the interface `src1_ip` to its linked
    ''' `next_interface_ip`. The result is Boolean &amp; "#" &amp; k. On success that is "True#k".
    ''' When the link is valid but a check fails, k drops by one and the last path slot is removed,
    ''' so k=3 yields "False#2". If no usable next IP exists, the method returns Nothing.
    ''' </summary>
    Private Function fetch_otheripdet1(ByVal src1_ip As String, ByVal strSrcIFaceProt As String, ByVal uip_index As Integer, ByVal uip_index2 As Integer, ByVal k As Integer) As String
        Dim newip As String = ""

        Dim destreachable As Boolean = False
        Dim fifnup As Boolean
        Dim importpolicy As Boolean
        Dim exportpolicy As Boolean
        Dim intmplspolicy As Boolean
        Dim cmd_otheriphero1 As OleDbCommand
        Dim reader_nexthop1 As OleDbDataReader
        Dim intdevnumt As Integer
        Dim destroutdev As String = ""
        Dim exportdev As String = ""
        Dim preflg As Boolean = False
        Dim nhintname As String = ""
        intdevnumt = 0
        Dim concatenatestr As String = ""
        Dim grpName As String = ""
        cmd_otheriphero1 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? ", con)
        cmd_otheriphero1.Parameters.AddWithValue("?", If(src1_ip, ""))
        reader_nexthop1 = cmd_otheriphero1.ExecuteReader
        Dim nextifname1 As String
        If reader_nexthop1.HasRows Then
            reader_nexthop1.Read()
            fifnup = False
            destroutdev = reader_nexthop1(3)
            ' Column 2 is the neighbour's IP, 3 its device, 4 this interface's name, 6 its group
            ' and 7 the neighbour interface's name.
            newip = reader_nexthop1(2)
            grpName = reader_nexthop1(6)
            exportdev = reader_nexthop1(4)
            nhintname = reader_nexthop1(7)
            If Not newip = "" And Not newip = "UA" Then
                nextifname1 = newip
                fifnup = interfaceup_check(nextifname1)
            End If
        End If
        reader_nexthop1.Close()
        Dim cont_add As Boolean = False
        ' A neighbour IP that is one of the source addresses is treated as a loop and blocks the
        ' step.
        For i = 0 To UBound(src_ipaddress)
            If newip = src_ipaddress(i) Then
                cont_add = True
                Exit For
            End If
        Next
        If Not newip = "UA" And Not newip = "" And Not newip = "NA" Then
            destreachable = route_subnetcal(src1_ip)
        End If
        importpolicy = True
        ' For "r", import passes only if the interface has a group and `import_check` accepts the
        ' interface name. Export is tested against the neighbour IP and device.
        If strSrcIFaceProt = "r" Then
            importpolicy = False
            If Not grpName = "" Then importpolicy = import_check(exportdev)
        End If
        exportpolicy = True
        If strSrcIFaceProt = "r" Then
            exportpolicy = False
            If Not newip = "UA" And Not newip = "" And Not newip = "NA" Then exportpolicy = export_check(newip, destroutdev)
        End If
        intmplspolicy = True
        ' For "o", `ospf_cond_check` must accept the link. For other protocol codes, the MPLS/OSPF
        ' condition stays True.
        If strSrcIFaceProt = "o" Then
            intmplspolicy = False
            intmplspolicy = ospf_cond_check(src1_ip, newip, exportdev, nhintname)
        End If

        If Not newip = "UA" And Not newip = "" And Not newip = "NA" _
                            And Not cont_add _
                            And destreachable _
                            And fifnup _
                            And importpolicy _
                            And exportpolicy _
                            And intmplspolicy Then
            ' `uip_index` and `uip_index2` are ByVal, so these updates only affect this call.
            uip_index = uip_index + 1
            ' Reuses an empty last slot of `path`, otherwise appends. {""} gives index 0, while
            ' {"a","b"} gives index 2.
            If Not path(UBound(path)) = "" Then uip_index2 = UBound(path) + 1 _
                            Else uip_index2 = UBound(path)
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index2)
            used_ip(uip_index) = newip
            path(uip_index2) = newip
            If newip = des_ip And fifnup And intmplspolicy Then
                preflg = True
                concatenatestr = preflg & "#" & k
                Return concatenatestr
            End If

            ' The neighbour is not the destination, so its other up interfaces are scanned for
            ' `des_ip`. The OSPF area check is applied to each one.
            cmd_otheriphero1 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
            cmd_otheriphero1.Parameters.AddWithValue("?", If(destroutdev, ""))
            reader_nexthop1 = cmd_otheriphero1.ExecuteReader
            While reader_nexthop1.Read
                fifnup = False
                If (reader_nexthop1(1) <> "" And reader_nexthop1(1) <> "UA" And reader_nexthop1(1) <> newip) Then
                    nextifname1 = reader_nexthop1(1)
                    Dim intname As String = reader_nexthop1(3)
                    fifnup = interfaceup_check(nextifname1)
                    intmplspolicy = True
                    If strSrcIFaceProt = "o" Then
                        intmplspolicy = False
                        intmplspolicy = ospf_area_cond_check(newip, nextifname1, nhintname, intname)
                    End If
                End If
                If reader_nexthop1(1) = des_ip And fifnup And intmplspolicy Then
                    preflg = True
                    concatenatestr = preflg & "#" & k
                    reader_nexthop1.Close()
                    Return concatenatestr
                End If
            End While
            reader_nexthop1.Close()
            ' Neither test reached `des_ip`, so `condtocheckfor_l1` and `condfor_l1` decide how
            ' the walk continues from the neighbour, and their result is returned as-is.
            Dim condsatisfy As Integer = condtocheckfor_l1(destroutdev, strSrcIFaceProt, newip, nhintname)
            concatenatestr = condfor_l1(destroutdev, newip, strSrcIFaceProt, nhintname, condsatisfy, k)
            Return concatenatestr
        Else
            If Not newip = "UA" And Not newip = "" And Not newip = "NA" Then
                k = k - 1

                ' Drops the last hop when backtracking. With one slot left, `path` is reset to a
                ' single empty slot instead.
                uip_index2 = UBound(path) - 1
                If uip_index2 < 0 Then
                    ReDim path(0)
                Else
                    ReDim Preserve path(uip_index2)
                End If
                concatenatestr = preflg & "#" & k
                Return concatenatestr
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Renders policy-options for `system_device`. There is one Policy-statement block per
    ''' from_matchconditions_pmt row, with the name, term and protocol taken from columns 1-3. Each
    ''' block's then{} holds column 3 of the first matching then_actions_pmt row. When no action row
    ''' exists, the then{} block is left out, but its blank line remains.
    ''' </summary>
    Private Function fetch_policyoptionsdet() As String
        Dim dev_num As Integer
        Dim frompolicy As String = ""
        Dim thenpolicy As String = ""
        Dim cmd_policy As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_policy.Parameters.AddWithValue("?", If(system_device, ""))
        Dim policy_reader As OleDbDataReader = cmd_policy.ExecuteReader
        policy_reader.Read()
        dev_num = policy_reader("dev_num")
        policy_reader.Close()
        cmd_policy = New OleDbCommand("select * from from_matchconditions_pmt where dev_num=" & dev_num, con)
        policy_reader = cmd_policy.ExecuteReader
        Dim cmd_policy1 As OleDbCommand
        Dim policy_reader1 As OleDbDataReader
        While policy_reader.Read
            ' A new command and inner reader are opened for each policy while the outer reader is
            ' still open on the same connection.
            cmd_policy1 = New OleDbCommand("select * from then_actions_pmt where dev_num=" & dev_num & " and policy_name=?", con)
            cmd_policy1.Parameters.AddWithValue("?", policy_reader(1).ToString)
            policy_reader1 = cmd_policy1.ExecuteReader
            thenpolicy = ""
            If policy_reader1.HasRows Then
                policy_reader1.Read()
                thenpolicy = Space(20) + "then{" + vbCrLf + Space(25) & policy_reader1(3) & vbCrLf + Space(20) + "}"
            End If
            policy_reader1.Close()

            frompolicy = frompolicy + vbCrLf + Space(10) + "Policy-statement " & policy_reader(1) & "{" + vbCrLf + Space(15) + "term " & policy_reader(2) & "{" + vbCrLf + Space(20) + "from{" + vbCrLf + Space(25) + "protocol " & policy_reader(3) & vbCrLf + Space(20) + "}" & vbCrLf & thenpolicy & vbCrLf & Space(15) + "}" + vbCrLf + Space(10) + "}"
        End While
        policy_reader.Close()
        Return frompolicy
    End Function
    Private Function fetch_staticroutedet(ByVal intdevnum As Integer) As String
        Dim staticroutes As String = ""
        Dim cmd_staticroutes As New OleDbCommand("select * from static_routes_pmt where dev_num=" & intdevnum, con)
        Dim reader_staticroutes As OleDbDataReader = cmd_staticroutes.ExecuteReader
        If reader_staticroutes.HasRows Then
            staticroutes = Space(10) + "static{"
            While reader_staticroutes.Read()
                Dim destip As String = reader_staticroutes(0)
                Dim netwm As String = reader_staticroutes(1)
                Dim nxthop As String = reader_staticroutes(2)
                staticroutes = staticroutes + vbCrLf + Space(15) + "route " & destip & "/" & netwm & " next-hop " & nxthop
            End While
            staticroutes = staticroutes + vbCrLf + Space(10) + "}"
            ' The result is assigned to the function name instead of being returned, so the reader
            ' Close below still runs before exit.
            fetch_staticroutedet = staticroutes
        Else
            staticroutes = ""
            fetch_staticroutedet = staticroutes
        End If
        reader_staticroutes.Close()
    End Function
    ''' <summary>
    ''' Copies every devmodel_info row into Device. The name comes from column 1 and the model from
    ''' column 2, which is also stored as the category.
    ''' </summary>
    Private Sub fetchdevmodel_det()
        Dim cmd_devmodel As New OleDbCommand("select * from devmodel_info", con)
        Dim devclassif As String
        Dim devname As String
        Dim devindex As Integer
        Dim strSQL As String
        Dim reader_devmodel As OleDbDataReader = cmd_devmodel.ExecuteReader
        While reader_devmodel.Read
            devname = reader_devmodel(1)
            devclassif = reader_devmodel(2)
            ' Models map to a category index: the listed J and M models to 1, EX switches to 2 and
            ' "PC" to 3. An unlisted model keeps the index of the previous row, or 0 on the first
            ' row.
            If devclassif = "J2320" Or devclassif = "J2350" Or devclassif = "J4350" Or devclassif = "J6350" Or devclassif = "M7i" Or devclassif = "M10i" Then
                devindex = 1
            ElseIf devclassif = "PC" Then
                devindex = 3
            ElseIf devclassif = "EX2200-24T-4G" Or devclassif = "EX2200-24P-4G" _
                    Or devclassif = "EX3200-24T" Or devclassif = "EX3200-24P" Or devclassif = "EX8200-48T" _
                    Or devclassif = "EX8200-48T-ES" Or devclassif = "EX8200-48F" Or devclassif = "EX8200-48F-ES" _
                    Or devclassif = "EX8200-48PL" Or devclassif = "EX8200-48TL" Then
                devindex = 2
            End If
            ' The index is concatenated into the SQL, while the model and name are bound as
            ' positional parameters in column order.
            strSQL = "insert into Device(Dev_Index,Dev_Cat,Device_Name) values(" & devindex & ",?,?)"
            Dim cmd_insert As New OleDbCommand(strSQL, con)
            cmd_insert.Parameters.AddWithValue("?", devclassif)
            cmd_insert.Parameters.AddWithValue("?", devname)
            cmd_insert.ExecuteNonQuery()
        End While
        reader_devmodel.Close()
    End Sub

#End Region
    ''' <summary>
    ''' Lists the interfaces of an OSPF area as lines indented 20 spaces, taking the name from
    ''' column 1 of each row whose ref matches. Returns "" when the area has no interfaces.
    ''' </summary>
    Private Function fetchinterfacenamefor_area(ByVal intareaind As Integer) As String
        Dim ospfheadarea As String = ""
        Dim cmd_areaint As New OleDbCommand("select * from ospf_interfaces_pmt where ref=" & intareaind, con)
        Dim reader_area As OleDbDataReader = cmd_areaint.ExecuteReader
        While reader_area.Read
            ospfheadarea = ospfheadarea & vbCrLf + Space(20) + "interface " & reader_area(1)
        End While
        reader_area.Close()
        Return ospfheadarea
    End Function
End Class
