' Builds the text replies that a simulated Junos EX switch gives for spanning-tree interface
' queries, for the protocols/stp configuration block, for the full configuration listing and for
' the logged-in users list. Every reply works on the device named by system_device and queries the
' shared OLE DB connection con. The interface listings call proctosel_desport before they read
' tempstp, whose rows carry a port name with root and designated flags, and they take the bridge
' ID text from functofndmacadd. Ports found in tempstp are reported as forwarding, while cabled
' ports in interface_details_pmt that are absent from tempstp are reported as blocking and
' disabled. The configuration listing copies one device section of a text file and splices in
' generated blocks, including the stp block built here.
Imports System
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Returns the long, one-field-per-line interface report for instance 0: first every tempstp
    ''' row for the device, then every cabled interface that tempstp lacks.
    ''' </summary>
    Private Function functoret_spanningtree_interfacedet() As String
        Dim vdev As Integer
        Dim cms As OleDbCommand
        Dim asel As OleDbDataReader
        Dim ablock, iroot As Boolean
        Dim l_prio As Long
        Dim port_role As String = ""
        Dim l_strsql As String
        Dim port_name, dbr_port As String
        Dim port_state As String = ""
        ' Resolves the device number with LIKE on the name; if no row matches, vdev keeps its
        ' default of 0, and the later interface query then finds nothing for that number.
        cms = New OleDbCommand("select dev_names.dev_num from dev_names " & _
                       "where dev_names.dev_name like ? ", con)
        cms.Parameters.AddWithValue("@devname", If(system_device, ""))
        asel = cms.ExecuteReader()
        If asel.HasRows Then
            asel.Read()
            vdev = asel.Item(0)
        End If
        asel.Close()
        Dim strarr(0) As String
        Dim idx As Integer
        ' Runs before tempstp is read, so the port rows below depend on this call coming first.
        proctosel_desport()
        Dim l_retstr As String = "Spanning tree interface parameters for instance 0" & vbCrLf & vbCrLf
        ' Despite its name, l_strsql holds the bridge ID text that functofndmacadd returns, not
        ' SQL; the same value is printed for every port.
        l_strsql = functofndmacadd(system_device)
        cms = New OleDbCommand("select * from tempstp where devname=?", con)
        cms.Parameters.AddWithValue("@devname", If(system_device, ""))
        asel = cms.ExecuteReader()
        ' Column 2 is the port name, column 3 the root flag and column 4 the designated flag; each
        ' row appends one block with ".0" added to the port name.
        While asel.Read
            dbr_port = asel.Item(2)
            l_prio = findportpriority(dbr_port)
            port_name = asel.Item(2) & ".0"
            iroot = asel.Item(3)
            ablock = asel.Item(4)
            ' The root flag is checked first, so a row with both flags set is shown as Root Port.
            If iroot = True Then
                port_role = "Root Port"
                port_state = "Forwarding"

            ElseIf ablock = True Then
                port_role = "Designated Port"
                port_state = "Forwarding"
            End If

            ' The port identifier and the designated port ID both print the value from
            ' findportpriority, and the port cost is always 19.
            l_retstr = l_retstr & "Interface Name           : " & port_name & _
                "" & vbCrLf & "Port Identifier          : " & l_prio & _
                "" & vbCrLf & "Designated port ID       : " & _
                l_prio & vbCrLf & "Port cost                : 19" & vbCrLf & _
                "Port state               : " & port_state & vbCrLf & _
                "Designated bridge ID     : " & l_strsql & vbCrLf & _
                "Port role                : " & port_role & vbCrLf & _
                "Link type                : Pt-Pt/EDGE" & vbCrLf & _
                "Boundary port            : NA" & vbCrLf
        End While
        asel.Close()
        ' Only interfaces whose next_dev is not 'UA' are collected; vdev is an Integer, so it is
        ' joined into the SQL text directly.
        cms = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & vdev & " and next_dev<>'UA'", con)
        asel = cms.ExecuteReader()
        While asel.Read
            ' The array always keeps one empty slot at its end: after three rows UBound is 3,
            ' slots 0 to 2 hold names, and so the loop below stops at UBound - 1.
            strarr(UBound(strarr)) = asel.Item(0)
            ReDim Preserve strarr(UBound(strarr) + 1)
        End While
        asel.Close()
        For idx = 0 To UBound(strarr) - 1
            cms = New OleDbCommand("select ports from tempstp " & _
                               "where devname=? and ports=?", con)
            cms.Parameters.AddWithValue("@devname", If(system_device, ""))
            cms.Parameters.AddWithValue("@ports", If(strarr(idx), ""))
            asel = cms.ExecuteReader()
            ' Only cabled interfaces with no tempstp row are added here, always as Blocking with
            ' the Disabled role.
            If Not asel.HasRows Then
                asel.Read()
                dbr_port = strarr(idx)
                l_prio = findportpriority(dbr_port)
                port_name = strarr(idx) & ".0"
                ' A blank line separates each of these blocks from the one before it.
                l_retstr = l_retstr & vbCrLf & "Interface Name           : " & port_name & _
                "" & vbCrLf & "Port Identifier          : " & l_prio & _
                "" & vbCrLf & "Designated port ID       : " & _
                l_prio & vbCrLf & "Port cost                : 19" & vbCrLf & _
                "Port state               : Blocking" & vbCrLf & _
                "Designated bridge ID     : " & l_strsql & vbCrLf & _
                "Port role                : Disabled" & vbCrLf & _
                "Link type                : Pt-Pt/EDGE" & vbCrLf & _
                "Boundary port            : NA" & vbCrLf
            End If
            asel.Close()
        Next
        Return l_retstr
    End Function

    ''' <summary>
    ''' Returns the one-row tabular reply for the single interface named in commands(3), with a
    ''' column header line.
    ''' </summary>
    Private Function functoret_spanningtree_interfacenamedet() As String
        Dim cms As OleDbCommand
        Dim ablock, iroot As Boolean
        Dim asel As OleDbDataReader
        Dim l_prio As Long
        Dim port_role As String = ""
        Dim l_retstr As String
        Dim port_name As String
        Dim port_state As String = ""
        l_retstr = "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        Dim vsubmac As String
        vsubmac = functofndmacadd(system_device)
        ' commands(3) is matched against the ports column; it is used without ".0", and ".0" is
        ' added only for display.
        cms = New OleDbCommand("select * from tempstp where devname=? and ports=?", con)
        cms.Parameters.AddWithValue("@devname", If(system_device, ""))
        cms.Parameters.AddWithValue("@ports", If(commands(3), ""))
        asel = cms.ExecuteReader()
        If asel.HasRows Then
            asel.Read()
            port_name = commands(3)
            l_prio = findportpriority(port_name)
            port_name = commands(3) & ".0"
            iroot = asel.Item(3)
            ablock = asel.Item(4)
            ' As in the long report, the root flag outranks the designated flag and yields RP/FWD;
            ' a designated port yields DESG/FWD.
            If iroot = True Then
                port_role = "RP"
                port_state = "FWD"

            ElseIf ablock = True Then
                port_role = "DESG"
                port_state = "FWD"
            End If
            ' Each field is padded with Space(width - Len) to widths 13, 9, 20, 22, 11 and 7:
            ' "ge-0/0/1.0" is 10 characters and gets 3 spaces. A value longer than its width gives
            ' Space a negative count, which raises an ArgumentException.
            l_retstr = l_retstr & port_name & Space(13 - Len(port_name)) &
                                 "" & l_prio & Space(9 - Len(CStr(l_prio))) &
                                   "" & l_prio & Space(20 - Len(CStr(l_prio))) &
                                   "" & vsubmac & Space(22 - Len(vsubmac)) &
                                   "19" & Space(11 - Len("19")) &
                                   "" & port_state & Space(7 - Len(port_state)) &
                                   "" & port_role & vbCrLf

        Else

            ' An interface with no tempstp row is still listed, with its priority, as BLK and DIS.
            port_name = commands(3)
            l_prio = findportpriority(port_name)
            port_name = commands(3) & ".0"
            l_retstr = l_retstr & port_name & Space(13 - Len(port_name)) &
                                  "" & l_prio & Space(9 - Len(CStr(l_prio))) &
                                  "" & l_prio & Space(20 - Len(CStr(l_prio))) &
                                  "" & vsubmac & Space(22 - Len(vsubmac)) &
                                  "19" & Space(11 - Len("19")) &
                                  "" & "BLK" & Space(7 - Len("BLK")) &
                                  "" & "DIS" & vbCrLf
        End If
        asel.Close()

        Return l_retstr
    End Function

    ''' <summary>
    ''' Answers the per-VLAN interface query: VLAN 1 gets a table built from tempstp and
    ''' interface_details_pmt, and any other VLAN is passed to the VSTP routines.
    ''' </summary>
    Private Function functoret_spanningtree_interfacevlanid() As String
        Dim vdev As Integer
        Dim cms As OleDbCommand
        Dim asel As OleDbDataReader
        Dim ablock, iroot As Boolean
        Dim l_prio As Long
        Dim port_role As String = ""
        Dim l_strsql, port_name, dbr_port As String
        Dim idx As Integer
        Dim port_state As String = ""
        cms = New OleDbCommand("select dev_names.dev_num from dev_names " & _
                       "where dev_names.dev_name like ? ", con)
        cms.Parameters.AddWithValue("@devname", If(system_device, ""))
        asel = cms.ExecuteReader()
        If asel.HasRows Then
            asel.Read()
            vdev = asel.Item(0)
        End If
        asel.Close()
        ' commands(4) is the VLAN token from the parsed command; comparing it with 1 converts it
        ' to a number, so a non-numeric token raises a conversion error.
        If commands(4) = 1 Then
            Dim strarr(0) As String
            proctosel_desport()
            Dim l_retstr As String = "Spanning tree interface parameters for VLAN 1" & vbCrLf
            l_retstr = l_retstr & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
            l_strsql = functofndmacadd(system_device)
            cms = New OleDbCommand("select * from tempstp where devname=?", con)
            cms.Parameters.AddWithValue("@devname", If(system_device, ""))
            asel = cms.ExecuteReader()
            While asel.Read
                dbr_port = asel.Item(2)
                l_prio = findportpriority(dbr_port)
                port_name = asel.Item(2) & ".0"
                iroot = asel.Item(3)
                ablock = asel.Item(4)
                If iroot = True Then
                    port_role = "RP"
                    port_state = "FWD"

                ElseIf ablock = True Then
                    port_role = "DESG"
                    port_state = "FWD"
                End If
                ' Same column layout and widths as the single-interface reply, so the widths and
                ' the overflow case described there apply to every row.
                l_retstr = l_retstr & port_name & Space(13 - Len(port_name)) &
                                 "" & l_prio & Space(9 - Len(CStr(l_prio))) &
                                   "" & l_prio & Space(20 - Len(CStr(l_prio))) &
                                   "" & l_strsql & Space(22 - Len(l_strsql)) &
                                   "19" & Space(11 - Len("19")) &
                                   "" & port_state & Space(7 - Len(port_state)) &
                                   "" & port_role & vbCrLf
            End While
            asel.Close()
            cms = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & vdev & " and next_dev<>'UA'", con)
            asel = cms.ExecuteReader()
            While asel.Read
                ' Same growing-array pattern as the long report: the last slot stays empty, so the
                ' loop stops at UBound - 1.
                strarr(UBound(strarr)) = asel.Item(0)
                ReDim Preserve strarr(UBound(strarr) + 1)
            End While
            asel.Close()
            For idx = 0 To UBound(strarr) - 1
                cms = New OleDbCommand("select ports from tempstp " & _
                                   "where devname=? and ports=?", con)
                cms.Parameters.AddWithValue("@devname", If(system_device, ""))
                cms.Parameters.AddWithValue("@ports", If(strarr(idx), ""))
                asel = cms.ExecuteReader()
                ' Cabled interfaces missing from tempstp are appended as BLK/DIS beneath the
                ' tempstp rows.
                If Not asel.HasRows Then
                    asel.Read()
                    port_name = strarr(idx)
                    l_prio = findportpriority(port_name)
                    port_name = strarr(idx) & ".0"
                    l_retstr = l_retstr & port_name & Space(13 - Len(port_name)) &
                                 "" & l_prio & Space(9 - Len(CStr(l_prio))) &
                                    "" & l_prio & Space(20 - Len(CStr(l_prio))) &
                                    "" & l_strsql & Space(22 - Len(l_strsql)) &
                                    "19" & Space(11 - Len("19")) &
                                   "" & "BLK" & Space(7 - Len("BLK")) &
                                   "" & "DIS" & vbCrLf

                End If
                asel.Close()
            Next
            Return l_retstr
        End If
        ' display_vstp_vlaninfo is called with the VLAN ID before functo_retvstpinfo builds the
        ' returned text, so this order is kept.
        display_vstp_vlaninfo(commands(4))
        Return functo_retvstpinfo()


    End Function

    ''' <summary>
    ''' Builds the "protocols { stp { ... } }" configuration text: one block of settings per
    ''' interface of the device, followed by the device-wide timers and priority.
    ''' </summary>
    Private Function functoret_stpprotocoldet() As String
        Dim bridge_priority As Long
        Dim cms, acm As OleDbCommand
        Dim areader, assel, asel As OleDbDataReader
        Dim prto As String
        Dim fwd_delay As Integer
        Dim l_int As String
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim root_cost As String = ""
        Dim atnum As Integer
        Dim int_excep As Boolean
        Dim l_retstr As String = ""
        Dim edge As String = ""
        Dim no_root_port As String = ""
        Dim stp_status As String
        Dim edge_prio As Long
        Dim adef_name As String = "all"
        cms = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cms.Parameters.AddWithValue("@devname", If(system_device, ""))
        areader = cms.ExecuteReader()
        ' Read is called without checking HasRows; if no device matches the name, reading dev_num
        ' raises an exception.
        areader.Read()
        atnum = areader.Item("dev_num")
        areader.Close()
        ' Unlike the interface reports, this query takes every interface of the device, whether
        ' cabled or not.
        cms = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & atnum, con)
        areader = cms.ExecuteReader()
        While areader.Read
            l_int = areader.Item(0)
            ' Columns in stp_interfacedet_pmt: 1 is edge, 2 is mode (stored in root_cost), 3 is
            ' the no-root-port flag and 4 is the priority.
            acm = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name=?", con)
            acm.Parameters.AddWithValue("@devname", If(system_device, ""))
            acm.Parameters.AddWithValue("@intname", If(l_int, ""))
            asel = acm.ExecuteReader()
            If asel.HasRows Then
                asel.Read()
                edge = asel.Item(1)
                root_cost = asel.Item(2)
                ' The stored marker "UA" is shown as "unassigned".
                If edge = "UA" Then
                    edge = "unassigned"
                End If
                If root_cost = "UA" Then
                    root_cost = "unassigned"
                End If
                If asel.Item(3) = True Then
                    no_root_port = "no-root-port"
                Else
                    no_root_port = "unassigned"
                End If
                ' A stored priority of 0 means it was never set, so the default of 128 is printed.
                If asel.Item(4) = 0 Then
                    edge_prio = 128
                Else
                    edge_prio = asel.Item(4)
                End If
            Else

                ' With no row for this interface, the row stored under the interface name "all"
                ' gives the values; if that row is missing too, every field falls back to its
                ' default.
                If Not asel.HasRows Then
                    acm = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name = ?", con)
                    acm.Parameters.AddWithValue("@devname", If(system_device, ""))
                    acm.Parameters.AddWithValue("@intname", adef_name)
                    assel = acm.ExecuteReader()
                    If assel.HasRows Then
                        assel.Read()
                        edge = assel.Item(1)
                        root_cost = assel.Item(2)

                        If edge = "UA" Then
                            edge = "unassigned"
                        End If
                        If root_cost = "UA" Then
                            root_cost = "unassigned"
                        End If
                        If assel.Item(3) = True Then
                            no_root_port = "no-root-port"
                        Else
                            no_root_port = "unassigned"
                        End If
                        If assel.Item(4) = 0 Then
                            edge_prio = 128
                        Else
                            edge_prio = assel.Item(4)
                        End If

                    Else

                        ' These defaults match the values used for an unset column above:
                        ' "unassigned" text and priority 128.
                        edge = "unassigned"
                        root_cost = "unassigned"
                        no_root_port = "unassigned"
                        edge_prio = 128

                    End If
                    assel.Close()


                End If
            End If


            asel.Close()
            ' Each interface adds a brace-delimited block indented by 15 and 20 spaces; the "mode"
            ' line prints the value held in root_cost.
            l_retstr = l_retstr & Space(15) & " interface " & l_int & "{" & vbCrLf & _
                Space(20) & "edge = " & edge & vbCrLf & _
                Space(20) & "mode = " & root_cost & vbCrLf & _
                Space(20) & "no-root-port = " & no_root_port & vbCrLf & _
                Space(20) & "priority = " & edge_prio & vbCrLf & _
                Space(15) & "}" & vbCrLf
        End While
        areader.Close()

        ' Columns in stp_details_pmt: 2 is the hello time, 3 the forward delay, 4 the max age, 5
        ' the bridge priority and 7 the disable flag.
        cms = New OleDbCommand("select * from stp_details_pmt where dev_name=?", con)
        cms.Parameters.AddWithValue("@devname", If(system_device, ""))
        areader = cms.ExecuteReader()
        If areader.HasRows Then
            areader.Read()
            bridge_priority = areader.Item(5)
            hellotime = areader.Item(2)
            ' A stored 0 counts as unset and is replaced by the default: hello time 2, forward
            ' delay 15, max age 20.
            If hellotime = 0 Then
                hellotime = 2
            End If
            fwd_delay = areader.Item(3)
            If fwd_delay = 0 Then
                fwd_delay = 15
            End If
            maxage = areader.Item(4)
            If maxage = 0 Then
                maxage = 20
            End If
            int_excep = areader.Item(7)
            ' A true flag at column 7 prints stp-status = disable; a false flag prints enable.
            If int_excep Then
                stp_status = "disable"
            Else
                stp_status = "enable"
            End If
        Else
            ' With no device row, every value takes its default, and the bridge priority is 32768.
            bridge_priority = 32768
            hellotime = 2
            stp_status = "enable"
            fwd_delay = 15
            maxage = 20
        End If
        areader.Close()
        ' The device-wide lines come first and the per-interface blocks follow them, inside the
        ' stp braces.
        prto = "      protocols{" & vbCrLf & Space(10) & _
                " stp{" & vbCrLf & Space(15) & _
               "bridge-priority = " & bridge_priority & vbCrLf & Space(15) & _
               "stp-status = " & stp_status & vbCrLf & Space(15) & _
               "forward-delay = " & fwd_delay & vbCrLf & Space(15) & _
               "hello-time = " & hellotime & vbCrLf & Space(15) & _
               "max-age = " & maxage & vbCrLf & l_retstr & vbCrLf & Space(10) & "}" & vbCrLf & _
               Space(5) & "}"

        Return prto
    End Function

    ''' <summary>
    ''' Returns the whole configuration of the device, taken from the section of jconfig_pmt.jcf
    ''' that lies between "Begin &lt;device&gt;" and "End", with each marker turned into a brace;
    ''' the result is also kept in cmd_status.
    ''' </summary>
    Private Function functoret_switchshowconfdet() As String
        Dim sdirpath As String
        Dim ifilnum As Integer
        Dim l_linerres As String
        Dim l_stp As String
        Dim l_vstp As String
        Dim l_poe As String
        Dim l_intcfg As String = ""
        cmd_status = ""
        l_stp = ""
        l_vstp = ""
        l_poe = ""
        ' The file number comes from FreeFile, and the Finally block closes it even when a
        ' generated block throws.
        ifilnum = FreeFile()
        sdirpath = (gstrpath & "\" & "jconfig_pmt.jcf")
        FileOpen(ifilnum, sdirpath, OpenMode.Input)
        Try
        Do While Not EOF(ifilnum)
            l_linerres = LineInput(ifilnum)
            ' The outer loop skips lines until one equals "Begin " plus the device name exactly;
            ' if none matches, only the empty cmd_status is returned.
            If l_linerres = "Begin " & system_device Then
                cmd_status = "version ""9.6I0"";" & vbCrLf + "global {"

                Do While Not EOF(ifilnum)
                    l_linerres = LineInput(ifilnum)
                    ' A line that is exactly "End" closes the section: the VLAN, STP, VSTP and PoE
                    ' blocks are generated and placed before its closing brace, and the inner loop
                    ' then exits.
                    If l_linerres = "End" Then
                        l_linerres = Replace(l_linerres, "End", "}", , , vbTextCompare)
                        l_intcfg = functo_retvlanconfdet()
                        l_stp = functoret_stpprotocoldet()
                        l_vstp = functoret_vstpdet()
                        l_poe = functoret_poedet()
                        l_linerres = l_intcfg + _
                                    vbCrLf + l_stp + _
                                    vbCrLf + l_vstp + vbCrLf + l_poe + vbCrLf + l_linerres
                        cmd_status = cmd_status & vbCrLf & l_linerres
                        Exit Do
                    ElseIf InStr(l_linerres, "Begin", vbBinaryCompare) <> 0 Then

                        l_linerres = Replace(l_linerres, "Begin", "", , , vbTextCompare)
                        l_linerres = l_linerres + "{"
                        ' Only the me0 block gets the generated VLAN interface text put before it,
                        ' and only when that text is not empty.
                        If Trim(l_linerres) = "me0{" Then
                            l_intcfg = functo_retvlanintdet()
                            If l_intcfg <> "" Then
                                l_linerres = l_intcfg + vbCrLf + l_linerres
                            End If
                        End If
                        cmd_status = cmd_status & vbCrLf & l_linerres

                    Else
                        ' The test for "End" is case-sensitive, but Replace with vbTextCompare
                        ' then turns every "end" in the line into "}", in any case.
                        If InStr(l_linerres, "End", vbBinaryCompare) <> 0 Then
                            l_linerres = Replace(l_linerres, "End", "}", , , vbTextCompare)
                            cmd_status = cmd_status & vbCrLf & l_linerres
                        Else
                            cmd_status = cmd_status & vbCrLf & l_linerres
                        End If

                    End If
                Loop
            End If

        Loop
        Finally
            FileClose(ifilnum)
        End Try
        Return cmd_status
    End Function

    ''' <summary>
    ''' Returns the users reply: a header line that gives the current time, the user count and fixed
    ''' load averages, then one row per login record of the device.
    ''' </summary>
    Private Function functoret_system_usersdet() As String
        Dim acm As OleDbCommand
        Dim vdevid As Integer
        Dim aresp As OleDbDataReader
        Dim sdate As String
        Dim suser As String
        Dim sfrom As String
        Dim l_users As Integer
        Dim l_retstr As String = ""
        ' COUNT always returns a single row, so reading it without HasRows works even for a device
        ' with no logins, giving 0.
        acm = New OleDbCommand("select count(user_name) from userlogin_info " & _
                               "inner join dev_names on dev_names.dev_num=userlogin_info.ref where dev_names.dev_name =?", con)
        acm.Parameters.AddWithValue("@devname", If(system_device, ""))
        aresp = acm.ExecuteReader()
        aresp.Read()
        l_users = aresp.Item(0)
        aresp.Close()
        ' Date.Now is printed as the uptime field, and the load averages are always the same
        ' constant text.
        l_retstr = Date.Now & " up, " & l_users & " users, load averages: 0.07, 0.02, 0.01 " & vbCrLf & _
                    "USER      TTY FROM          LOGIN@         IDLE    WHAT"
        acm = New OleDbCommand("select userlogin_info.user_name,userlogin_info.time_info,userlogin_info.tty_from,dev_names.dev_num " & _
                               " from userlogin_info " & _
                               "inner join dev_names on dev_names.dev_num = userlogin_info.ref " & _
                               "where dev_names.dev_name=?", con)
        acm.Parameters.AddWithValue("@devname", If(system_device, ""))
        aresp = acm.ExecuteReader()
        While aresp.Read()
            suser = aresp.Item(0)
            sdate = aresp.Item(1)
            sfrom = aresp.Item(2)
            vdevid = aresp.Item(3)

            ' Rows are padded to widths 10, 18 and 15 for user, origin and login time, and each
            ' ends with a fixed idle "-" and the command "cli"; a value longer than its width
            ' makes Space raise an ArgumentException.
            l_retstr = l_retstr & vbCrLf & suser & Space(10 - Len(suser)) & sfrom &
                        Space(18 - Len(sfrom)) & sdate & Space(15 - Len(sdate)) &
                        " -      cli"
        End While
        aresp.Close()
        Return l_retstr
    End Function

End Class
