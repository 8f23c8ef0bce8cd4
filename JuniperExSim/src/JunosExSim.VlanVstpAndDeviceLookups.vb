Partial Public Class JunosExSim
    Inherits UserControl
    ''' <summary>
    ''' Builds a configuration-style text block of every VLAN stored for the current device. It
    ''' first looks up the device number in dev_names by system_device, then emits one nested
    ''' "vlans{ name{ ... } }" block for each vlan_details_pmt row with that dev_ref. It returns an
    ''' empty string when the device has no VLAN rows.
    ''' </summary>
    Private Function functo_retvlanconfdet() As String
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmpno As Integer
        Dim retvlanconfdet As String = ""
        ' The device name is bound positionally through the "?" placeholder and used as a LIKE
        ' pattern; a null system_device is sent as an empty string.
        command = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        command.Parameters.AddWithValue("?", If(system_device, ""))
        reader = command.ExecuteReader
        ' The first row returned supplies the device number that keys the VLAN query below.
        reader.Read()
        tmpno = reader.Item("dev_num")
        reader.Close()
        ' The column order in this select fixes the indexes read below: 0 vlan_id, 1 vlan_name, 2
        ' primary_vlanname, 3 vlan_range, 4 description, 5 mac_table_aging, 6 l3interface.
        command = New OleDb.OleDbCommand("select vlan_id,vlan_name,primary_vlanname,vlan_range,description,mac_table_aging,l3interface from vlan_details_pmt where dev_ref=" & tmpno, con)
        reader = command.ExecuteReader
        While (reader.Read)
            ' Each row adds one block, with the name at 11 spaces, each attribute at 15, the inner
            ' brace at 10 and the outer brace at 5. The printed order differs from the column
            ' order, so description (index 4) comes first and vlan-id (index 0) comes near the
            ' end.
            retvlanconfdet = retvlanconfdet & "      vlans{" & vbCrLf & Space(11) & reader.Item(1) & "{" & vbCrLf & Space(15) & "description = " & reader.Item(4) & vbCrLf & Space(15) & "l3-interface = " & reader.Item(6) & vbCrLf & Space(15) & "mac-table-aging-time = " & reader.Item(5) & vbCrLf & Space(15) & "primary-vlan = " & reader.Item(2) & vbCrLf & Space(15) & "vlan-id = " & reader.Item(0) & vbCrLf & Space(15) & "vlan-range = " & reader.Item(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}" & vbCrLf
        End While
        reader.Close()
        Return retvlanconfdet
    End Function
    ''' <summary>
    ''' Builds the VLAN logical-unit text for the current device. It resolves the device number the
    ''' same way as functo_retvlanconfdet, then emits a "vlan{ unit N{ family inet{ address = ... }
    ''' } }" block for each VLAN row that has a logical unit.
    ''' </summary>
    Private Function functo_retvlanintdet() As String
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmpno As Integer
        Dim retvlanintdet As String = ""
        command = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        command.Parameters.AddWithValue("?", If(system_device, ""))
        reader = command.ExecuteReader
        reader.Read()
        tmpno = reader.Item("dev_num")
        reader.Close()
        ' Rows with logical_interface_number 0 are excluded, so VLANs without a logical unit
        ' produce no block.
        command = New OleDb.OleDbCommand("select logical_interface_number,address from vlan_details_pmt where dev_ref=" & tmpno & " and logical_interface_number<>0", con)
        reader = command.ExecuteReader
        While (reader.Read)
            retvlanintdet = retvlanintdet & "           vlan{" & vbCrLf & Space(15) & " unit " & reader.Item(0) & "{" & vbCrLf & Space(20) & " family inet{" & vbCrLf & Space(25) & "address = " & reader.Item(1) & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf
        End While
        reader.Close()
        Return retvlanintdet
    End Function
    ''' <summary>
    ''' Produces the spanning-tree interface table for the VLAN given in commands(4) on the current
    ''' device. Rows come from two passes: first the ports recorded in tempvstp for this device and
    ''' VLAN, then each connected interface (next_dev not 'UA') that has no tempvstp row for the
    ''' device, which is listed as BLK/DIS.
    ''' </summary>
    Private Function functo_retvstpinfo() As String
        Dim command As OleDb.OleDbCommand
        ' This growable list always carries one unused trailing slot, which is why the loop
        ' further down stops at UBound - 1.
        Dim bottomnbrswitches(0) As String
        Dim devno As Integer
        Dim reader As OleDb.OleDbDataReader
        Dim tmpportcost As Long
        Dim tmproleinfo As String = ""
        Dim isdesignated, isroot As Boolean
        Dim dispinterface, dispdesignatedbridgeid As String
        Dim tmpprintstate As String = ""
        command = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        command.Parameters.AddWithValue("?", If(system_device, ""))
        reader = command.ExecuteReader
        ' If the device name is not found, devno stays 0 and the interface query below filters on
        ' dev_num=0.
        If (reader.HasRows) Then
            reader.Read()
            devno = reader.Item(0)
        End If
        reader.Close()
        ' commands(4) holds the VLAN token of the parsed command. It serves both as the heading
        ' text and as the vlannum filter below.
        dispdesignatedbridgeid = "Spanning tree interface parameters for VLAN " & commands(4) & vbCrLf
        dispdesignatedbridgeid = dispdesignatedbridgeid & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        Dim tmprootmacaddr As String
        ' The current device's own MAC address fills the Designated bridge ID column of every row.
        tmprootmacaddr = functofndmacadd(system_device)
        command = New OleDb.OleDbCommand("select * from tempvstp where devname=? and vlannum=?", con)
        command.Parameters.AddWithValue("?", If(system_device, ""))
        command.Parameters.AddWithValue("?", If(commands(4), ""))
        reader = command.ExecuteReader
        ' Columns are read by position: 2 holds the port, 3 the root flag and 4 the designated
        ' flag.
        While (reader.Read)
            dispinterface = reader.Item(2)
            tmpportcost = reader.Item(2) & ".0"
            isroot = reader.Item(3)
            isdesignated = reader.Item(4)
            ' A root port prints RP/FWD and a designated port prints DESG/FWD. When neither flag
            ' is set, role and state keep the previous row's values, which are empty on the first
            ' row.
            If isroot Then
                tmproleinfo = "RP"
                tmpprintstate = "FWD"
            Else
                If isdesignated Then
                    tmproleinfo = "DESG"
                    tmpprintstate = "FWD"
                End If
            End If
            ' findnextdevexistin_samevlan decides, per port, whether the row shows the computed
            ' state and role or is printed as BLK/DIS.
            If findnextdevexistin_samevlan(reader.Item(2), devno) Then
                ' Columns are padded with Space(width - length) to fixed widths of 13, 9, 20, 22,
                ' 11 and 7. The port value fills both port-ID columns, and the cost column is the
                ' constant 19. For example, "ge-0/0/1" (8 characters) is followed by 5 spaces.
                dispdesignatedbridgeid = dispdesignatedbridgeid & dispinterface & Space(13 - Len(dispinterface)) & tmpportcost & Space(9 - Len(CStr(tmpportcost))) & tmpportcost & Space(20 - Len(CStr(tmpportcost))) & tmprootmacaddr & Space(22 - Len(tmprootmacaddr)) & "19" & Space(11 - Len("19")) & tmpprintstate & Space(7 - Len(tmpprintstate)) & tmproleinfo & vbCrLf
            Else
                dispdesignatedbridgeid = dispdesignatedbridgeid & dispinterface & Space(13 - Len(dispinterface)) & tmpportcost & Space(9 - Len(CStr(tmpportcost))) & tmpportcost & Space(20 - Len(CStr(tmpportcost))) & tmprootmacaddr & Space(22 - Len(tmprootmacaddr)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
            End If
        End While
        reader.Close()
        ' Excluding next_dev 'UA' keeps only interfaces that have a neighbour; their names feed
        ' the second pass.
        command = New OleDb.OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devno & " and next_dev<>'UA'", con)
        reader = command.ExecuteReader
        While (reader.Read)
            ' Each name is stored in the spare last slot before the array grows by one, so n rows
            ' leave n names plus one empty slot.
            bottomnbrswitches(UBound(bottomnbrswitches)) = reader.Item(0)
            ReDim Preserve bottomnbrswitches(UBound(bottomnbrswitches) + 1)
        End While
        reader.Close()
        For i As Integer = 0 To UBound(bottomnbrswitches) - 1 Step 1
            ' This check looks only at whether the port appears in tempvstp for this device;
            ' unlike the first pass, it has no vlannum filter.
            command = New OleDb.OleDbCommand("select ports from tempvstp where devname=? and ports=?", con)
            command.Parameters.AddWithValue("?", If(system_device, ""))
            command.Parameters.AddWithValue("?", If(bottomnbrswitches(i), ""))
            reader = command.ExecuteReader
            ' Only ports with no tempvstp row get a line in this pass.
            If Not (reader.HasRows) Then
                reader.Read()
                dispinterface = bottomnbrswitches(i)
                ' findportpriority receives the bare interface name; ".0" is appended afterwards,
                ' for display only.
                tmpportcost = findportpriority(dispinterface)
                dispinterface = bottomnbrswitches(i) & ".0"
                dispdesignatedbridgeid = dispdesignatedbridgeid & dispinterface & Space(13 - Len(dispinterface)) & tmpportcost & Space(9 - Len(CStr(tmpportcost))) & tmpportcost & Space(20 - Len(CStr(tmpportcost))) & tmprootmacaddr & Space(22 - Len(tmprootmacaddr)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
            End If
            reader.Close()
        Next
        Return dispdesignatedbridgeid
    End Function
    ''' <summary>
    ''' Returns fixed "show interfaces"-style text for the interface named in commands(2). Only the
    ''' two MAC addresses passed in vary; link state, MTU, counters, flap time and index numbers are
    ''' constant text.
    ''' </summary>
    Private Function functodisp_intdet(ByVal curaddr As String, ByVal hardwareadd As String) As String
        Dim dispstring As String
        dispstring = "Physical interface: " & commands(2) & ",Enabled, Physical link is Down" & vbCrLf & "  Link-level type: Ethernet, MTU: 1514, Speed: Unspecified, Loopback: Disabled," & vbCrLf & "  Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & "  Remote fault: Online" & vbCrLf & "  Device flags   : Present Running Down" & vbCrLf & "  Interface flags: Hardware-Down SNMP-Traps Internal: 0x0" & vbCrLf & "  CoS queues     : 8 supported, 8 maximum usable queues" & vbCrLf & "  Current address: " & curaddr & ", Hardware address: " & hardwareadd & vbCrLf & "  Last flapped   : 2008-01-16 11:40:53 UTC (4d 02:30 ago)" & vbCrLf & "  Input rate     : 0 bps (0 pps)" & vbCrLf & "  Output rate    : 0 bps (0 pps)" & vbCrLf & "  Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & "  Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & "  Active alarms  : None" & vbCrLf & "  Active defects : None" & vbCrLf & vbCrLf & "Logical interface " & commands(2) & ".0 (Index 65) (SNMP ifIndex 22)" & vbCrLf & "  Flags: SNMP-Traps" & vbCrLf & "  Encapsulation: ENET2" & vbCrLf & "  Input packets : 0 " & vbCrLf & "  Output packets: 0" & vbCrLf & "Protocol eth-switch" & vbCrLf & "  Flags: None "

        Return dispstring
    End Function
    ''' <summary>
    ''' Elects the root bridge of the common spanning tree and returns it as "name#mac". A device
    ''' flagged root_switch in stp_details_pmt wins outright. Otherwise the lowest bridge_priority
    ''' wins, and when several devices share that priority the smallest mac_addr in switch_macaddr
    ''' decides.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmpbridpriority As Long
        Dim tmpdevnum As Integer
        Dim nbrroot As Integer
        Dim tmprootname As String = ""
        Dim tmprootaddr As String = ""
        Dim tmprootaddrandname As String
        Dim claquery As String
        ' root_switch=yes is an Access-style boolean literal, and only the first flagged row is
        ' used.
        command = New OleDb.OleDbCommand("select dev_num,dev_name from stp_details_pmt where root_switch=yes", con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmprootname = reader.Item(1)
            reader.Close()
            command = New OleDb.OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
            command.Parameters.AddWithValue("?", If(tmprootname, ""))
            reader = command.ExecuteReader
            If (reader.HasRows) Then
                reader.Read()
                tmprootaddr = reader.Item(0)
            End If
            reader.Close()
            ' This early return skips the priority election below. If the flagged device has no
            ' MAC row, the result ends in "#" with an empty address.
            tmprootaddrandname = tmprootname & "#" & tmprootaddr
            Return tmprootaddrandname
        End If
        reader.Close()
        ' The subquery finds the smallest priority. When several devices share it, the first row
        ' read gives the provisional name.
        claquery = "select dev_num,dev_name,bridge_priority from stp_details_pmt where bridge_priority=(select min(bridge_priority) from stp_details_pmt)"
        command = New OleDb.OleDbCommand(claquery, con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmpdevnum = reader.Item(0)
            tmprootname = reader.Item(1)
            tmpbridpriority = reader.Item(2)
        End If
        reader.Close()
        ' Counting the devices at the minimum priority chooses between the single-device path and
        ' the tie-break path. For example, priorities 4096, 4096 and 32768 give a count of 2, so
        ' the MAC tie-break runs.
        command = New OleDb.OleDbCommand("select count(bridge_priority) from stp_details_pmt where bridge_priority=" & tmpbridpriority, con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            nbrroot = reader.Item(0)
        End If
        reader.Close()
        ' With a count of 0, as with an empty table, name and address stay empty and the result is
        ' "#".
        If Not (nbrroot = 0) Then
            If (nbrroot > 1) Then
                ' The tie-break takes the smallest stored mac_addr text over every row of
                ' switch_macaddr and returns that row's device name.
                command = New OleDb.OleDbCommand("select dev_name,mac_addr from switch_macaddr where mac_addr=(select min(mac_addr) from switch_macaddr)", con)
                reader = command.ExecuteReader
                If (reader.HasRows) Then
                    reader.Read()
                    tmprootname = reader.Item(0)
                    tmprootaddr = reader.Item(1)
                End If
            ElseIf (nbrroot = 1) Then

                ' With a single lowest-priority device, the name from the min-priority query is
                ' kept and only its MAC is looked up.
                command = New OleDb.OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                command.Parameters.AddWithValue("?", If(tmprootname, ""))
                reader = command.ExecuteReader
                reader.Read()
                tmprootaddr = reader.Item(0)
            End If
            reader.Close()
        End If
        tmprootaddrandname = tmprootname & "#" & tmprootaddr
        Return tmprootaddrandname
    End Function
    ''' <summary>
    ''' Per-VLAN form of the root election for VLAN vlnum, returning "name#mac". It finds the lowest
    ''' bridge_priority for the VLAN, counts how many rows share it, and on a tie picks the device
    ''' whose MAC text is smallest among that VLAN's devices.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(ByVal vlnum As Integer) As String
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim tmprootaddr As String = ""
        Dim nbrroot As Integer
        Dim tmpdevnum As Integer
        Dim tmpvlanroot, tmproot As String
        Dim nbrmacaddr(0), dispmacaddr(0) As String
        Dim tmpbridpriority As Long
        Dim curpriority As Integer
        Dim rvsrret As String
        tmproot = ""

        ' The minimum is taken over the vstp_details_pmt rows for vlnum, while the row carrying
        ' that priority is read from vstp_details_temp and supplies the provisional root.
        tmpvlanroot = "select dev_num,dev_name,bridge_priority from vstp_details_temp where bridge_priority=(select min(bridge_priority) from vstp_details_pmt where vlan_id=" & vlnum & ")"
        command = New OleDb.OleDbCommand(tmpvlanroot, con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmpdevnum = reader.Item(0)
            tmproot = reader.Item(1)
            tmpbridpriority = reader.Item(2)
        End If
        reader.Close()
        ' vlnum and the priority are concatenated into the SQL text as numbers.
        command = New OleDb.OleDbCommand("select count(bridge_priority) from vstp_details_pmt where bridge_priority=" & tmpbridpriority & " and vlan_id=" & vlnum, con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            nbrroot = reader.Item(0)
        End If
        reader.Close()
        If (nbrroot <> 0) Then
            If (nbrroot > 1) Then
                ' Collects every device listed for the VLAN, and curpriority counts them as it
                ' goes.
                command = New OleDb.OleDbCommand("select dev_name from vstp_details_pmt where vlan_id=" & vlnum, con)
                reader = command.ExecuteReader
                While (reader.Read)
                    nbrmacaddr(UBound(nbrmacaddr)) = reader.Item(0)
                    ReDim Preserve nbrmacaddr(UBound(nbrmacaddr) + 1)
                    curpriority = curpriority + 1
                End While
                reader.Close()
                ' With exactly one device listed, that device is the root directly.
                If (curpriority = 1) Then
                    tmproot = nbrmacaddr(0)
                    command = New OleDb.OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                    command.Parameters.AddWithValue("?", If(tmproot, ""))
                    reader = command.ExecuteReader
                    If (reader.HasRows) Then
                        reader.Read()
                        tmprootaddr = reader.Item(0)
                    End If
                    reader.Close()
                Else
                    ' dispmacaddr is filled in the same order as nbrmacaddr and grows by one after
                    ' each lookup, so one empty trailing slot remains at the end.
                    For i As Integer = 0 To UBound(nbrmacaddr) - 1 Step 1
                        command = New OleDb.OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                        command.Parameters.AddWithValue("?", If(nbrmacaddr(i), ""))
                        reader = command.ExecuteReader
                        If (reader.HasRows) Then
                            reader.Read()
                            dispmacaddr(UBound(dispmacaddr)) = reader.Item(0)
                        End If
                        reader.Close()
                        ReDim Preserve dispmacaddr(UBound(dispmacaddr) + 1)
                    Next
                    tmprootaddr = dispmacaddr(0)
                    ' A linear scan keeps the smallest MAC under VB string comparison; for
                    ' example, "0011.2233.4455" beats "0011.2233.4466".
                    For j As Integer = 0 To UBound(dispmacaddr) - 1 Step 1
                        If dispmacaddr(j) < tmprootaddr Then
                            tmprootaddr = dispmacaddr(j)
                        End If
                    Next
                    ' The winning MAC is mapped back to its device name.
                    command = New OleDb.OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                    command.Parameters.AddWithValue("?", If(tmprootaddr, ""))
                    reader = command.ExecuteReader
                    If (reader.HasRows) Then
                        reader.Read()
                        tmproot = reader.Item(0)
                    End If
                    reader.Close()
                End If
            ElseIf (nbrroot = 1) Then
                ' With a single lowest-priority device, its name is kept and only its MAC is
                ' looked up.
                command = New OleDb.OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                command.Parameters.AddWithValue("?", If(tmproot, ""))
                reader = command.ExecuteReader
                If (reader.HasRows) Then
                    reader.Read()
                    tmprootaddr = reader.Item(0)
                End If
                reader.Close()
            End If
        End If
        ' When nothing is found, both parts are empty and the result is just "#".
        rvsrret = tmproot & "#" & tmprootaddr
        Return rvsrret

    End Function

    ''' <summary>
    ''' Returns the dev_name of the first stp_details_pmt row whose bridge_priority equals priority.
    ''' </summary>
    Private Function functofinddevname(ByVal priority As Long) As String
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmprootname As String
        command = New OleDb.OleDbCommand("select dev_name from stp_details_pmt where bridge_priority=" & priority, con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmprootname = reader.Item(0)
        End If
        reader.Close()
        Return tmprootname
    End Function
    ''' <summary>
    ''' Performs the same lookup against vstp_details_pmt with no VLAN filter, so a priority used in
    ''' several VLANs matches whichever row comes first.
    ''' </summary>
    Private Function functofinddevnameforvstp(ByVal priority As Long) As String
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmprootname As String
        command = New OleDb.OleDbCommand("select dev_name from vstp_details_pmt where bridge_priority=" & priority, con)
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmprootname = reader.Item(0)
        End If
        reader.Close()
        Return tmprootname
    End Function
    ''' <summary>
    ''' Maps a device name to its dev_num in stp_details_pmt and returns 0 when no row matches.
    ''' </summary>
    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmpdevnum As Integer
        command = New OleDb.OleDbCommand("select dev_num from stp_details_pmt where dev_name=?", con)
        command.Parameters.AddWithValue("?", If(dev_name, ""))
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmpdevnum = reader.Item(0)
        End If
        reader.Close()
        Return tmpdevnum
    End Function
    ''' <summary>
    ''' Returns the first mac_addr stored for the device name in switch_macaddr; functo_retvstpinfo
    ''' uses it for the designated bridge column.
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String
        Dim reader As OleDb.OleDbDataReader
        Dim command As OleDb.OleDbCommand
        Dim tmpmacadd As String
        command = New OleDb.OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        command.Parameters.AddWithValue("?", If(tmpdevname, ""))
        reader = command.ExecuteReader
        If (reader.HasRows) Then
            reader.Read()
            tmpmacadd = reader.Item(0)
        End If
        reader.Close()
        Return tmpmacadd
    End Function
    ''' <summary>
    ''' Looks up the current device's model by joining dev_names to devmodel_info on dev_num =
    ''' devmodel_id. Only the model "M7i" gets the fixed PIC slot text; any other model, or a device
    ''' not found, returns an empty string.
    ''' </summary>
    Private Function functoret_chassis_picslotdet() As String
        Dim command As OleDb.OleDbCommand
        Dim tmppicslotinfo As String = ""
        Dim readerqpp As OleDb.OleDbDataReader
        Dim tmpmodel As String = ""
        ' Of the three selected columns, only index 2, devmodel_name, is read.
        command = New OleDb.OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        command.Parameters.AddWithValue("?", If(system_device, ""))
        readerqpp = command.ExecuteReader
        If (readerqpp.HasRows) Then
            readerqpp.Read()
            tmpmodel = readerqpp.Item(2)
        End If

        readerqpp.Close()
        If (tmpmodel = "M7i") Then
            tmppicslotinfo = vbCrLf & "PIC fpc slot 1 pic slot 3 information:" & vbCrLf & "Type                2x FE, 1000 BASE" & vbCrLf & "ASIC type           QGE FPGA" & vbCrLf & "State               Online" & vbCrLf & "PIC version         NA" & vbCrLf & "Uptime              12 hours, 11 minutes, 39 seconds" & vbCrLf & vbCrLf & "PIC Port Information:" & vbCrLf & "Port        Cable             SFP               SFP Vendor" & vbCrLf & "Number      Type              Vendor Name       Part Number" & vbCrLf & "0" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown" & vbCrLf & "1" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown"
        End If
        Return tmppicslotinfo
    End Function
End Class
