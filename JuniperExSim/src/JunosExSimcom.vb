' Builds the text of simulated Junos "show" outputs for the device named in system_device, mostly
' by querying the shared OleDb connection con and padding each value with Space to fixed column
' widths, joined by vbCrLf under a header line. The configuration display instead scans
' gstrpath\jconfig_pmt.jcf for the device's section and turns its Begin/End markers into braces,
' splicing in text from other helpers. Shared state read here includes con, system_device,
' device_cat, gstrpath and the form-level cmd_status. Column padding assumes short values: if a
' value is longer than its column, Space gets a negative count and raises an exception.
Imports System.Data.OleDb
Imports System.Math
Imports ExtensionMethods

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    Private Function functoret_poeinterfacedet() As String
        Dim poecmd As String
        ' These device models get a fixed message instead of a PoE table.
        If (device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL") Or device_cat = "EX8200-48TL" Then
            poecmd = "POE command is not supported for this device"
            Return poecmd
        Else
            poecmd = "Interface   Admin status   Oper status  Max power  Priority  Power consumption  Class" 'command header
            Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
            ' If() turns a Nothing device name into an empty string so the parameter always has a
            ' value.
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            Dim myreader As OleDbDataReader = cmd.ExecuteReader()
            ' devnum keeps its default of 0 when no device row matches, so the detail query then
            ' uses dev_num=0.
            Dim devnum As Integer
            If myreader.HasRows Then
                myreader.Read()
                devnum = myreader.Item(0)
            End If
            myreader.Close()
            Dim admin_enabled As Boolean
            Dim max_power As Decimal
            Dim priority As String
            Dim admin_status As String
            cmd = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & devnum, con)
            myreader = cmd.ExecuteReader()
            While myreader.Read()
                ' Columns are read by position: 0 is the interface name, 1 the admin flag, 2 the
                ' max power and 3 the priority.
                admin_enabled = myreader.Item(1)
                max_power = myreader.Item(2)
                priority = myreader.Item(3)
                If admin_enabled = True Then admin_status = "Enabled" Else admin_status = "Disabled"
                ' A stored power of 0 means "use the model default": 15.4 for the two EX3200
                ' models and 30 for the EX2200-24P-4G. Any other model keeps 0.
                If max_power = 0 Then
                    If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then max_power = 15.4
                    ' The 30 passes through a "##.0" format string before being stored back in the
                    ' Decimal.
                    If device_cat = "EX2200-24P-4G" Then max_power = 30 : max_power = Format(max_power, "##.0")
                End If
                If priority = "UA" Then priority = "Low"
                ' Operational status "ON", consumption "3.2w" and class "0" are fixed text.
                ' Example: "ge-0/0/1" has 8 characters, so it gets 4 spaces to fill its 12-wide
                ' column.
                poecmd = poecmd & vbCrLf & myreader.Item(0) & Space(12 - Len(myreader.Item(0))) & admin_status & Space(15 - Len(admin_status)) & "ON" & Space(11) & max_power & "w" & Space(11 - Len(CStr(max_power))) & priority & Space(10 - Len(priority)) & "3.2w" & Space(15) & "0"
            End While
            myreader.Close()
            Return poecmd
        End If
    End Function
    Private Function functoret_routershowconfdet() As String
        Dim interface_name As String = "", prevline As String = ""
        Dim par_data, interface_data1 As String
        Dim interface_protocol As String = ""
        Dim int_status As String = ""
        Dim filenum As Integer
        Dim filename As String
        filenum = FreeFile()
        ' Resetting cmd_status means the result holds only this call's text, and stays empty if
        ' the device section is not found.
        cmd_status = ""
        filename = gstrpath & "\jconfig_pmt.jcf"
        FileOpen(filenum, filename, OpenMode.Input)
        Try
        While Not EOF(filenum)
            par_data = LineInput(filenum)
            ' Only a line exactly equal to "Begin " plus the device name starts the device's
            ' section. The inner loop then copies lines until the bare "End".
            If par_data = "Begin " & system_device Then
                cmd_status = "version ""9.6I0"";" & vbCrLf & "global {"
                While Not EOF(filenum)
                    par_data = LineInput(filenum)
                    ' interface_name carries the most recent interface name forward across lines,
                    ' so later hold-time and MPLS handling apply to the block being read.
                    Dim tempstring As String = checkfor_interfacenameinfile(par_data)
                    If tempstring <> "" Then interface_name = tempstring
                    ' The exact "End" line is tested first, so it closes the whole device section
                    ' rather than being treated as a block end.
                    If par_data = "End" Then
                        par_data = Replace(par_data, "End", "}", 1, -1, vbTextCompare)
                        cmd_status = cmd_status & vbCrLf & par_data
                        Exit While
                    ElseIf InStr(par_data, "Begin", vbBinaryCompare) <> 0 Then
                        interface_data1 = ""
                        ' Example: "    Begin interfaces" becomes "     interfaces{" once the
                        ' keyword is removed and the brace is appended.
                        par_data = Replace(par_data, "Begin", "", 1, -1, vbTextCompare)
                        par_data = par_data & "{"
                        If Trim(par_data) = "policy-options{" Then
                            interface_data1 = functo_retroutingoptionsdet()
                            int_status = functo_dispbgpnegdet()
                            interface_protocol = fetch_policyoptionsdet()
                            ' With both routing-options text and BGP text present, both go before
                            ' the policy-options header. With routing-options text but no BGP
                            ' text, the header is left unchanged. With no routing-options text,
                            ' the BGP text goes before the header and the policy-options details
                            ' after it.
                            If interface_data1 <> "" Then
                                If int_status <> "" Then
                                    par_data = interface_data1 & vbCrLf & int_status & vbCrLf & par_data
                                End If
                            ElseIf interface_data1 = "" Then
                                par_data = int_status & vbCrLf & par_data & vbCrLf & interface_protocol
                            End If
                        End If
                        cmd_status = cmd_status & vbCrLf & par_data
                    ElseIf InStr(par_data, "End", vbBinaryCompare) <> 0 Then
                        ' prevline is "address" only when the previous line held an address inside
                        ' a named interface. In that case the block's closing brace may be
                        ' followed by a "family mpls;" line.
                        If prevline <> "" Then
                            If mpls_familyenabledoninterface(interface_name) = True Then
                                Dim add_family_mpls As String = Space(20) & "family mpls;"
                                par_data = Replace(par_data, "End", "}", 1, -1, vbTextCompare)
                                par_data = par_data & vbCrLf & add_family_mpls
                            Else
                                par_data = Replace(par_data, "End", "}", 1, -1, vbTextCompare)
                            End If
                        Else
                            par_data = Replace(par_data, "End", "}", 1, -1, vbTextCompare)
                        End If
                        cmd_status = cmd_status & vbCrLf & par_data
                        ' Clearing prevline after a closing brace keeps the MPLS line from being
                        ' added to a later block.
                        prevline = ""
                    Else
                        If InStr(par_data, "hold-time", vbBinaryCompare) > 0 Then
                            ' Hold-time lines are replaced by fetch_holdtime's text for the
                            ' current interface.
                            par_data = fetch_holdtime(par_data, interface_name)
                        End If
                        If InStr(par_data, "address", vbBinaryCompare) > 0 And interface_name <> "" Then
                            prevline = "address"
                        Else
                            prevline = ""
                        End If
                        cmd_status = cmd_status & vbCrLf & par_data
                    End If
                End While
            End If
        End While
        Finally
            ' Finally closes the file even when a helper call throws, so the file number is freed.
            FileClose(filenum)
        End Try
        Return cmd_status
    End Function
    Private Function functoret_show_ospfinterface() As String
        ' Joins areas to their OSPF interfaces through area_index=ref and keeps only the current
        ' device's rows. The name is matched with = here, not LIKE.
        Dim cmd As New OleDbCommand("SELECT area_pmt.area_num, ospf_interfaces_pmt.interface_name FROM (area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref) INNER JOIN dev_names ON area_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        Dim myreader As OleDbDataReader
        myreader = cmd.ExecuteReader()
        Dim ospfint As String
        ospfint = "Interface   State     Area            DR ID     BDR ID    Nbrs"
        While myreader.Read()
            ospfint = ospfint & vbCrLf & myreader.Item(1) & Space(12 - Len(myreader.Item(1))) & "PtToPt" & Space(10 - Len("PtToPt")) & "0.0.0." & myreader.Item(0) & Space(16 - (6 + Len(myreader.Item(0)))) & "0.0.0.0" & Space(3) & "0.0.0.0" & Space(3) & "1"
        End While
        myreader.Close()
        Return ospfint
    End Function
    Private Function functoret_show_ospfneighbourdet() As String
        Dim ospf_sim As String = ""
        Dim sourceip As String = ""
        ospf_sim = "Address           Interface   State  ID                Pri  Dead"
        ' Selects the device's OSPF interfaces whose next_interface_ip is known (not 'UA'). Column
        ' 1 is that next-hop address, not the local one.
        Dim cmd As New OleDbCommand("SELECT [interface_details_pmt].[interface_name], [interface_details_pmt].[next_interface_ip] FROM interface_details_pmt INNER JOIN dev_names ON [interface_details_pmt].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_pmt].[interface_protocol] = 'o' and [interface_details_pmt].[next_interface_ip] <> 'UA' ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        Dim myreader1, myreader2, myreader3 As OleDbDataReader
        myreader3 = cmd.ExecuteReader()
        While myreader3.Read()
            Dim source_int_name As String = myreader3.Item(0)
            Dim source_int_ip As String = myreader3.Item(1)
            sourceip = ""
            ' Finds the OSPF interface that owns the next-hop address, which identifies the
            ' neighbouring device through its dev_num.
            cmd = New OleDbCommand("SELECT interface_protocol,dev_num FROM interface_details_pmt where interface_protocol = 'o' and interface_ip = ? ", con)
            cmd.Parameters.AddWithValue("@interface_ip", source_int_ip)
            myreader1 = cmd.ExecuteReader()
            If myreader1.HasRows Then
                myreader1.Read()
                ' The neighbour's first non-'UA' address seeds sourceip before the scan below
                ' looks for a larger one.
                cmd = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = " & myreader1.Item(1) & " and interface_ip <> 'UA' ", con)
                myreader2 = cmd.ExecuteReader()
                If myreader2.HasRows Then
                    myreader2.Read()
                    sourceip = myreader2.Item("interface_ip")
                End If
                myreader2.Close()

                cmd = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = " & myreader1.Item(1) & " and interface_ip <> 'UA' ", con)
                myreader2 = cmd.ExecuteReader()
                While myreader2.Read()
                    Dim holdip1() As String = Split(sourceip, ".")
                    Dim holdip2() As String = Split(myreader2.Item("interface_ip"), ".")
                    ' Only values that split into four parts are compared. Other values leave
                    ' sourceip unchanged.
                    If UBound(holdip1) = 3 And UBound(holdip2) = 3 Then
                        Dim tempip1 As String = holdip1(0).PadLeft(3, "0"c)
                        Dim tempip2 As String = holdip2(0).PadLeft(3, "0"c)
                        For i As Integer = 1 To 3
                            tempip1 = tempip1 & holdip1(i).PadLeft(3, "0"c)
                            tempip2 = tempip2 & holdip2(i).PadLeft(3, "0"c)
                        Next
                        If tempip1 < tempip2 Then
                            sourceip = myreader2.Item("interface_ip")
                        End If
                    End If
                End While
                myreader2.Close()
            End If
            myreader1.Close()
            ' If no neighbour was found, sourceip is empty and the ID column is all spaces.
            ' Priority and dead time are fixed text.
            ospf_sim = ospf_sim & vbCrLf & source_int_ip & Space(18 - Len(source_int_ip)) & source_int_name & Space(12 - Len(source_int_name)) & "Full " & Space(2) & sourceip & Space(18 - Len(sourceip)) & "125  37"
        End While
        myreader3.Close()
        Return ospf_sim
    End Function
    Private Function functoret_show_ripneighbourdet() As String
        Dim cmd As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim rip_sim As String = ""
        Dim state As String = ""
        rip_sim = "Neighbor    State  Source Address    Destination Address   SendMode   ReceiveMode   InMet"
        ' Lists the device's RIP interfaces (protocol 'r'), including their status and next-hop
        ' address.
        cmd = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=? and interface_details_pmt.interface_protocol='r' ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        myreader = cmd.ExecuteReader()
        While myreader.Read()
            Dim source_ip As String = myreader.Item(0)
            Dim neighbor_name As String = myreader.Item(1)
            Dim dest_ip As String = myreader.Item(3)
            Dim sendmode As String
            ' With no recorded next hop, the row shows multicast to the RIP group 224.0.0.9.
            ' Otherwise it shows broadcast to the recorded next-hop address.
            If dest_ip = "UA" Then
                sendmode = "mcast"
                dest_ip = "224.0.0.9"
            Else
                sendmode = "bcast"
                dest_ip = myreader.Item(3)
            End If
            Dim int_status As Boolean = myreader.Item(2)
            If int_status = True Then
                state = "Up"
            ElseIf int_status = False Then
                state = "Dn"
            End If
            ' The Neighbor column shows the interface name. The receive mode "none" and metric "1"
            ' are fixed.
            rip_sim = rip_sim & vbCrLf & neighbor_name & Space(12 - Len(neighbor_name)) & state & Space(7 - Len(state)) & source_ip & Space(18 - Len(source_ip)) & dest_ip & Space(22 - Len(dest_ip)) & sendmode & Space(6) & "none" & Space(10) & "1"
        End While
        myreader.Close()
        Return rip_sim
    End Function
    Private Function functoret_showinterface_tersedet() As String
        Dim admin_state As String = ""
        Dim cmd As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim int_up As Boolean
        Dim int_name As String = ""
        Dim link_state As String = ""
        Dim local_ip As String
        Dim ter_intdet As String
        ter_intdet = "interface    Admin   Link   Proto   Local             Remote"
        ' Reads every interface of the device, whatever its protocol.
        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        myreader = cmd.ExecuteReader()
        While myreader.Read()
            int_name = myreader.Item(0)
            int_up = myreader.Item(1)
            local_ip = myreader.Item(2)
            ' Admin and link state both follow the single int_status flag. Protocol is always
            ' "inet" and the remote column is always "0/0".
            If int_up = True Then
                admin_state = "up"
                link_state = "up"
            ElseIf int_up = False Then
                admin_state = "down"
                link_state = "down"
            End If
            ter_intdet = ter_intdet & vbCrLf & int_name & Space(13 - Len(int_name)) & admin_state & Space(8 - Len(admin_state)) & link_state & Space(7 - Len(link_state)) & "inet    " & local_ip & Space(18 - Len(local_ip)) & "0/0"
        End While
        myreader.Close()
        Return ter_intdet
    End Function
    Private Function functoret_spanningtree_interfacebriefdet() As String
        Dim cmd As OleDbCommand
        Dim state_change As Boolean
        Dim myreader As OleDbDataReader
        Dim port_id As Long
        Dim line As String = ""
        Dim port As String
        Dim role As String = ""
        Dim blocking_state As String = ""
        Dim asbridge_t As Boolean
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        myreader = cmd.ExecuteReader()
        Dim devnum As Integer
        If myreader.HasRows Then
            myreader.Read()
            ' devnum stays 0 when the device is not found, which makes the interface query below
            ' return no rows.
            devnum = myreader.Item(0)
        End If
        myreader.Close()
        Dim tempstring1(0) As String
        ' proctosel_desport runs before tempstp is queried for this device.
        proctosel_desport()
        line = "Spanning tree interface parameters for instance 0" & vbCrLf & vbCrLf
        Dim bridge_mac As String
        line = line & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        bridge_mac = functofndmacadd(system_device)

        cmd = New OleDbCommand("select * from tempstp where devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(system_device, ""))
        myreader = cmd.ExecuteReader()
        While myreader.Read()
            port = myreader.Item(2)
            ' findportpriority's value fills both the Port ID and the Designated port ID columns,
            ' and port cost is always 19.
            port_id = findportpriority(port)
            port = myreader.Item(2) & ".0"
            state_change = myreader.Item(3)
            asbridge_t = myreader.Item(4)
            ' If a row has neither flag set, role and blocking_state keep the values from the
            ' previous row, or stay empty for the first row.
            If state_change = True Then
                role = "RP"
                blocking_state = "FWD"
            ElseIf asbridge_t = True Then
                role = "DESG"
                blocking_state = "FWD"
            End If
            line = line & port & Space(13 - Len(port)) & CStr(port_id) & Space(9 - Len(CStr(port_id))) & port_id & _
                      Space(20 - Len(CStr(port_id))) &
                              bridge_mac & Space(22 - Len(bridge_mac)) & "19" & Space(11 - Len("19")) & blocking_state & _
                                       Space(7 - Len(blocking_state)) & role + vbCrLf
        End While
        myreader.Close()
        ' Collects the names of interfaces that have a connected device (next_dev not 'UA').
        cmd = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devnum & " and next_dev<>'UA'", con)
        myreader = cmd.ExecuteReader()
        While myreader.Read
            ' The array is grown after each store, so it always ends with one unused slot.
            ' Example: three interfaces give indices 0 to 3 with slot 3 empty, which is why the
            ' loop below stops at UBound - 1.
            tempstring1(UBound(tempstring1)) = myreader.Item(0)
            ReDim Preserve tempstring1(UBound(tempstring1) + 1)
        End While
        myreader.Close()
        For i As Integer = 0 To UBound(tempstring1) - 1
            cmd = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            cmd.Parameters.AddWithValue("@devname", If(system_device, ""))
            cmd.Parameters.AddWithValue("@ports", tempstring1(i))
            myreader = cmd.ExecuteReader()
            ' Connected interfaces with no tempstp row for this device are listed as blocking
            ' (BLK) with role DIS.
            If Not myreader.HasRows Then
                myreader.Read()
                port = tempstring1(i)
                port_id = findportpriority(port)
                port = tempstring1(i) & ".0"
                line = line & port & Space(13 - Len(port)) & CStr(port_id) & Space(9 - Len(CStr(port_id))) & port_id & _
                      Space(20 - Len(CStr(port_id))) &
                              bridge_mac & Space(22 - Len(bridge_mac)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf

            End If
            myreader.Close()
        Next
        Return line
    End Function
End Class
