Imports System.IO
Imports System.Data.OleDb
Imports System.Diagnostics

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

#Region "Global Variables"

#End Region
    ''' <summary>
    ''' Marks family, MPLS or LDP on one interface, or MPLS or LDP on every interface of the device
    ''' when tmpintname is "all". An interface gets a new row if none exists; otherwise its flag
    ''' column is set to 1.
    ''' </summary>
    Private Sub procto_update_mplstbl(ByVal tmpintname As String, ByVal tmpcmd As String)
        'to update mpls table while configuring mpls protocol on interfaces
        Dim dev_number As Integer
        'gets the device number
        Dim cmd As New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", If(system_device, ""))
        Dim reader As OleDb.OleDbDataReader
        Dim int_name As String

        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            ' dev_number stays 0 when no device name matches, and only the first matching row is
            ' used.
            reader.Read()
            dev_number = reader.Item(0)
        End If
        reader.Close()

        ' "all" is tested before tmpcmd, so tmpcmd is ignored in that case. If commands(1) is
        ' neither "mpls" nor "ldp", nothing is written for "all".
        If tmpintname = "all" Then
            'if all interfaces mpls/ldp is enabled
            cmd = New OleDb.OleDbCommand("select interface_name from interface_details_temp where dev_num=" & dev_number, con)
            reader = cmd.ExecuteReader()
            ' The shared commands array must already hold the parsed command, with the protocol in
            ' commands(1).
            If commands(1) = "mpls" Then
                'if mpls protocol is being configured
                While reader.Read
                    int_name = reader.Item(0)
                    If checkintnamefordevexists(int_name, dev_number) = False Then
                        'adding new records if int_name doesnt exists
                        cmd = New OleDb.OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolmpls) values(?," & dev_number & "," & True & ")", con)
                        cmd.Parameters.AddWithValue("?", int_name)
                        cmd.ExecuteNonQuery()
                    Else
                        'updating existing record
                        cmd = New OleDb.OleDbCommand("update MPLS_det_temp set protocolmpls=1 where interface_name=? and dev_num=" & dev_number, con)
                        cmd.Parameters.AddWithValue("?", int_name)
                        cmd.ExecuteNonQuery()
                    End If
                End While
                reader.Close()
            ElseIf commands(1) = "ldp" Then
                'if ldp protocol is configured
                While reader.Read
                    int_name = reader.Item(0)
                    If checkintnamefordevexists(int_name, dev_number) = False Then
                        'adding new record if int_name doesnt exists
                        cmd = New OleDb.OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolldp) values(?," & dev_number & "," & True & ")", con)
                        cmd.Parameters.AddWithValue("?", int_name)
                        cmd.ExecuteNonQuery()
                    Else
                        'updating ldp status
                        cmd = New OleDb.OleDbCommand("update MPLS_det_temp set protocolldp=1 where interface_name=? and dev_num=" & dev_number, con)
                        cmd.Parameters.AddWithValue("?", int_name)
                        cmd.ExecuteNonQuery()
                    End If
                End While
                reader.Close()
            End If
        ElseIf tmpcmd = "family" Then
            'if family is configured
            If checkintnamefordevexists(tmpintname, dev_number) = False Then
                'adding new record if int_name doesnt exists
                cmd = New OleDb.OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,family) values(?," & dev_number & "," & True & ")", con)
                cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
                cmd.ExecuteNonQuery()
            Else
                'updating existing record
                cmd = New OleDb.OleDbCommand("update MPLS_det_temp set family=1 where interface_name=? and dev_num=" & dev_number, con)
                cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
                cmd.ExecuteNonQuery()

            End If

        ElseIf tmpcmd = "protocols" Then
            'if protocol is configured
            If commands(1) = "mpls" Then
                'if mpls
                If checkintnamefordevexists(tmpintname, dev_number) = False Then
                    'adding new record if int_name doesnt exists
                    cmd = New OleDb.OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolmpls) values(?," & dev_number & "," & True & ")", con)
                    cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
                    cmd.ExecuteNonQuery()
                Else
                    'updating existing record
                    cmd = New OleDb.OleDbCommand("update MPLS_det_temp set protocolmpls=1 where interface_name=? and dev_num=" & dev_number, con)
                    cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf commands(1) = "ldp" Then
                'if ldp
                If checkintnamefordevexists(tmpintname, dev_number) = False Then
                    'adding new record if int_name doesnt exists
                    cmd = New OleDb.OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolldp) values(?," & dev_number & "," & True & ")", con)
                    cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
                    cmd.ExecuteNonQuery()
                Else
                    'updating existing record
                    cmd = New OleDb.OleDbCommand("update MPLS_det_temp set protocolldp=1 where interface_name=? and dev_num=" & dev_number, con)
                    cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
                    cmd.ExecuteNonQuery()
                End If
            End If
        End If
        'calling procedure to save current configuration as commands
        proctostorethecurrentconf_incmds_show_formpls(tmpintname, dev_number, tmpcmd)
    End Sub
    ''' <summary>
    ''' With no ping or telnet output pending, the display is handed to
    ''' condfor_pingandtelnetdisplay_false. Otherwise cmd_status is appended below the current
    ''' console text.
    ''' </summary>
    Private Sub proctodisp_resintextbox(command_typed)
        If ping_res_display = False And telnet_res_display = False Then
            'if only display of a command response is to be done
            'calling procedure to display command response
            condfor_pingandtelnetdisplay_false(command_typed)

        Else
            'displaying command response along with ping/telnet response
            txtconsole.SelectionStart = 0
            ' Selecting all text and then assigning SelectedText replaces the whole box with the
            ' old text, a newline and cmd_status.
            txtconsole.SelectionLength = Len(txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & vbNewLine & cmd_status
            ' SendKeys sends to the active window, so these keys reach the console only while it
            ' has focus.
            SendKeys.Send("{BACKSPACE}")
            SendKeys.Send("{END}")
        End If
    End Sub
    ''' <summary>
    ''' Overwrites config_stmt.txt with one vlans block that holds a single statement.
    ''' </summary>
    Private Sub proctosave_vlandet_tofile()
        'procedure to write command about re-writing vlan configuration
        'writes the vlan commands in the batch file
        Dim f As Integer = FreeFile()
        Dim strconf As String = ""
        Dim dev_num As Integer
        'gets the device number
        dev_num = function_toretdevicenumber(system_device)
        ' With commands(1) "myvlan", commands(2) "vlan-id" and commands(3) "10", the lines written
        ' are "     vlans {", "          myvlan{", "               vlan-id = 10", "          }"
        ' and "     }".
        strconf = Space(5) & "vlans {" & vbNewLine

        ' commands must reach index 3 when a keyword matches. If commands(1) is empty or
        ' commands(2) is not one of the keywords, only the opening "vlans {" line is written.
        If commands(1) <> "" And commands(2) = "vlan-id" Then
            'if vlan-id command is given
            strconf = strconf & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "vlan-id = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"

        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            'if set primary-vlan command is given
            strconf = strconf & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "primary-vlan = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "description" Then
            'if myvlan-3 description Hello is given
            strconf = strconf & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "description = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            'if myvlan-4 mac-table-aging-time 500 is given
            strconf = strconf & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "mac-table-aging-time = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            'if myvlan-4 l3-interfce vlan.0 is given
            strconf = strconf & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "l3-interface = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            'if set vlan-range 400-500  is given
            strconf = strconf & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "vlan-range = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"

        End If
        ' OpenMode.Output creates or truncates the file, so earlier content is lost. FreeFile
        ' picks a file number that is not in use.
        FileOpen(f, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(f, strconf)
        FileClose(f)
    End Sub
#Region "Procedure to select desport"
    ''' <summary>
    ''' Rebuilds tempstp. Root bridge ports become designated ports, ports facing the root become
    ''' root ports, and links between other switches are settled by priority, then by MAC address.
    ''' </summary>
    Private Sub proctosel_desport()
        'procedure to select desport
        'choose the port which goes towards root bridge

        Dim desp_str As String = ""
        Dim cmd As OleDb.OleDbCommand
        Dim reader, reader1, reader2 As OleDb.OleDbDataReader
        Dim i, j, k As Integer
        Dim next_int, next_int_dev, best_bid As String
        Dim min As Long
        Dim minpriority As String
        Dim flag_match As Boolean
        Dim next_dnum As Integer
        Dim nextdev_arr, smacaddr_arr As String()
        Dim next_dev_name As String
        Dim tmtmparr As Long()
        'for tempstp table to be used for designated port select..
        ReDim tmtmparr(0)
        ReDim smacaddr_arr(0)
        'clean the tempstp table of previous records
        cmd = New OleDb.OleDbCommand("delete * from tempstp", con)
        cmd.ExecuteNonQuery()

        'select the root bridge
        Dim root_sw As String = functofind_rootswitch()
        Dim str_rsarr As String() = Split(root_sw, "#")
        ' root_sw must contain "#" with the switch name first. Without it desp_str stays empty and
        ' the spanning-tree steps below are skipped.
        If UBound(str_rsarr) > 0 Then
            desp_str = str_rsarr(0)
        End If
        Dim root_dnum As Integer
        'gets the device number
        root_dnum = functofnddevid(desp_str)

        If desp_str <> "" Then

            'get the ports which are directly connected to nodes to root bridge
            ReDim nextdev_arr(0)
            ' Rows whose next_dev is 'UA' are left out, both here and in the queries below.
            cmd = New OleDb.OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & root_dnum & " and next_dev<>'UA'", con)
            reader = cmd.ExecuteReader
            While reader.Read
                'storing the devices next to the root bridge
                'and marking the root bridge's interfaces as designated ports
                nextdev_arr(UBound(nextdev_arr)) = reader.Item(1)
                ' Every root interface that has a neighbour is stored as a designated port and
                ' flagged as belonging to the root switch.
                cmd = New OleDb.OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", con)
                cmd.Parameters.AddWithValue("?", desp_str)
                cmd.Parameters.AddWithValue("?", reader.Item(0).ToString())
                cmd.ExecuteNonQuery()
                ' This is the same pattern: the last slot of nextdev_arr stays empty, so the array
                ' holds UBound neighbours.
                ReDim Preserve nextdev_arr(UBound(nextdev_arr) + 1)

            End While
            reader.Close()

            ' A neighbour with two links to the root appears twice in nextdev_arr and is processed
            ' once per link.
            For i = 0 To UBound(nextdev_arr) - 1
                'gets the device number
                next_dnum = functofnddevid(nextdev_arr(i))
                cmd = New OleDb.OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & next_dnum & " and next_dev<>'UA' order by next_dev", con)
                reader = cmd.ExecuteReader
                'else check for the interfaces linking the child nodes directly to the root bridge
                While reader.Read
                    flag_match = False
                    next_dev_name = reader.Item(1)

                    ' A link straight to the root bridge becomes this device's root port.
                    If next_dev_name = desp_str Then
                        'the interface which links the root bridge
                        'is the root port of this device
                        cmd = New OleDb.OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        cmd.Parameters.AddWithValue("?", nextdev_arr(i))
                        cmd.Parameters.AddWithValue("?", reader.Item(0).ToString())
                        cmd.ExecuteNonQuery()
                    Else
                        ' The link goes to another neighbour of the root. Both ends are passed to
                        ' insertupdatestptbl as "device#interface" strings, for example
                        ' "sw2#ge-0/0/1".
                        For j = 0 To UBound(nextdev_arr) - 1
                            If next_dev_name = nextdev_arr(j) Then
                                'if root port is not present then check for desport.
                                next_int = nextdev_arr(i) & "#" & reader.Item(0)
                                next_int_dev = next_dev_name & "#" & reader.Item(2)
                                insertupdatestptbl(next_int, next_int_dev)
                                flag_match = True
                                Exit For
                            End If
                        Next
                        ' No root neighbour matched, so the link leads to a switch two hops from
                        ' the root, and that switch's own links are read next.
                        If flag_match = False Then
                            ReDim tmtmparr(0)
                            ReDim smacaddr_arr(0)
                            'gets the device number
                            next_dnum = functofnddevid(reader.Item(1))
                            cmd = New OleDb.OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & next_dnum & " and next_dev<>'UA' order by next_dev", con)
                            reader1 = cmd.ExecuteReader
                            'choose the port which goes towards root bridge
                            While reader1.Read
                                For j = 0 To UBound(nextdev_arr) - 1
                                    If reader1.Item(1) = nextdev_arr(j) Then
                                        'check for equal priority and then check for mac address
                                        tmtmparr(UBound(tmtmparr)) = findswitchpriority(reader1.Item(1))
                                        ReDim Preserve tmtmparr(UBound(tmtmparr) + 1)
                                        smacaddr_arr(UBound(smacaddr_arr)) = functofndmacadd(reader1.Item(1))
                                        ReDim Preserve smacaddr_arr(UBound(smacaddr_arr) + 1)
                                        Exit For
                                    End If
                                Next

                                ' This is the far switch's link back to the current device. Its
                                ' remote interface is stored as a designated port of the current
                                ' device.
                                If reader1.Item(1) = nextdev_arr(i) Then
                                    cmd = New OleDb.OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                                    cmd.Parameters.AddWithValue("?", reader1.Item(1).ToString())
                                    cmd.Parameters.AddWithValue("?", reader1.Item(2).ToString())
                                    cmd.ExecuteNonQuery()
                                End If
                            End While
                            reader1.Close()

                            'select the lowest priority switch
                            'in case of the default priority select the lowest mac address
                            min = tmtmparr(0)
                            For k = 0 To UBound(tmtmparr) - 1
                                If tmtmparr(k) < min Then
                                    min = tmtmparr(k)
                                End If
                            Next

                            ' A priority of 0 is treated like the default 32768, and the tie is
                            ' broken by the lowest MAC address. 0 is also what min holds when no
                            ' priority was collected.
                            If min = 0 Or min = 32768 Then
                                min = 32768
                                best_bid = smacaddr_arr(0)
                                For k = 0 To UBound(smacaddr_arr) - 1
                                    ' MAC addresses are compared as strings, so they sort like
                                    ' their numeric value only when all are stored in one format
                                    ' and letter case.
                                    If smacaddr_arr(k) < best_bid Then
                                        best_bid = smacaddr_arr(k)
                                    End If
                                Next
                                cmd = New OleDb.OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                                cmd.Parameters.AddWithValue("?", If(best_bid, ""))
                                reader1 = cmd.ExecuteReader
                                If reader1.HasRows = True Then
                                    reader1.Read()
                                    ' The far switch takes its link to the current device as root
                                    ' port only when the lowest MAC belongs to the current device.
                                    If reader1.Item(0) = nextdev_arr(i) Then
                                        'here the best bid is assigned to the current device
                                        'hence it would receive best inferior bpdu
                                        cmd = New OleDb.OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & next_dnum, con)
                                        cmd.Parameters.AddWithValue("?", nextdev_arr(i))
                                        reader2 = cmd.ExecuteReader
                                        If reader2.HasRows = True Then
                                            reader2.Read()
                                            cmd = New OleDb.OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                                            ' The row is for the far switch named in reader, and
                                            ' the port is that switch's interface facing the
                                            ' current device.
                                            cmd.Parameters.AddWithValue("?", reader.Item(1).ToString())
                                            cmd.Parameters.AddWithValue("?", reader2.Item(0).ToString())
                                            cmd.ExecuteNonQuery()
                                        End If
                                        reader2.Close()
                                    End If
                                End If
                                reader1.Close()
                            Else
                                'gets the device name with low priority
                                minpriority = functofinddevname(min)
                                ' The far switch takes its link as root port only when the lowest
                                ' priority belongs to the current device.
                                If minpriority = nextdev_arr(i) Then
                                    cmd = New OleDb.OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & next_dnum, con)
                                    cmd.Parameters.AddWithValue("?", nextdev_arr(i))
                                    reader1 = cmd.ExecuteReader
                                    If reader1.HasRows = True Then
                                        reader1.Read()
                                        cmd = New OleDb.OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                                        cmd.Parameters.AddWithValue("?", reader.Item(1).ToString())
                                        cmd.Parameters.AddWithValue("?", reader1.Item(0).ToString())
                                        cmd.ExecuteNonQuery()
                                    End If
                                    reader1.Close()
                                End If

                            End If
                        End If
                    End If

                End While
                reader.Close()
            Next
        End If
    End Sub
#End Region
End Class
