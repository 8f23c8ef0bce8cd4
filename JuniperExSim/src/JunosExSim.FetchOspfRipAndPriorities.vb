' Builds text for a simulated Junos device, the device named in system_device, by querying an OLE
' DB database through the shared connection con and, for interface speed, a buffered configuration
' file. functo_dispbgpnegdet builds the whole protocols block: it calls fetchrip_det and
' fetchospf_det, adds BGP groups itself, and appends the MPLS and LDP text.
' fetchotheripsofthe_nexthopdev walks two hops out from the device and hands each second-hop
' device to fetchotheripsofthe_nexthopdev1, which adds fixed-width route rows and records them in
' the shared deviceinfoarr so later calls can skip them. The remaining helpers look up device
' numbers, STP bridge and port priorities, host IPs and route variables, and fill src_ipaddress
' and routvbles.
Imports System.Data.OleDb
Imports vb = Microsoft.VisualBasic
Partial Public Class JunosExSim
    Inherits UserControl

    'it will not carry forward the information of the last device to the following 

    Private Function fetchinterfacenamefor_ospfarea(intareaind As Integer)
        ' For each ospf_interfaces_temp row whose ref matches intareaind, this adds a new line
        ' indented 20 spaces with "interface" and the row's second column. It returns an empty
        ' string when no row matches.
        Dim strintname As String = ""
        Dim ospfcmd As OleDbCommand = New OleDbCommand("select * from ospf_interfaces_temp where ref=" & intareaind, con)
        Dim reader_ospf As OleDbDataReader = ospfcmd.ExecuteReader
        While reader_ospf.Read
            strintname = strintname & vbCrLf & Space(20) & "interface " & reader_ospf(1)
        End While
        reader_ospf.Close()
        Return strintname
    End Function

    ''' <summary>
    ''' Each area_pmt row of the device gives a reference (column 0) and an area number (column 1).
    ''' The reference fetches the interface lines, and the area becomes an "area N{" block at 15
    ''' spaces with those lines and a closing brace. A device with no areas gives an empty string.
    ''' </summary>
    Private Function fetchospf_det(ByVal intdevnum As Integer) As String
        Dim arearef As Integer
        Dim area As Integer
        Dim strareanam As String = ""
        Dim ospfcmd As OleDbCommand = New OleDbCommand("select * from area_pmt where dev_num=" & intdevnum, con)
        Dim readerospf As OleDbDataReader = ospfcmd.ExecuteReader
        While readerospf.Read
            arearef = readerospf(0)
            area = readerospf(1)
            Dim interfacenamess As String
            interfacenamess = fetchinterfacenamefor_area(arearef)
            strareanam = strareanam & vbCrLf & Space(15) & "area " & area & "{" & vbCrLf & interfacenamess & vbCrLf & Space(15) & "}"
        End While
        readerospf.Close()
        Return strareanam
    End Function

    ''' <summary>
    ''' Works in two passes. The first stores each connected interface of system_device as
    ''' "interface#next device#next ip". The second finds, for each next device, its own neighbours
    ''' other than system_device. Each such second-hop device goes to
    ''' fetchotheripsofthe_nexthopdev1, and the returned rows are concatenated.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev() As String
        Dim iarae As Integer
        Dim strdevip1 As String
        Dim striname1 As String
        Dim strnxtdev1 As String
        Dim nxtdevnum As Integer
        Dim intfnam2 As String
        Dim nxthopdevip As String
        Dim ipaddinfo() As String
        Dim routeinfo As String = ""
        Dim devnum As Integer

        ' The array starts with one slot and grows one past each stored entry, so its last slot is
        ' always empty. With two rows, slots 0 and 1 are filled, UBound is 2 and the loop runs
        ' from 0 to 1.
        ReDim ipaddinfo(0)
        devnum = function_toretdevicenumber(system_device)
        Dim ofocmd1 As OleDbCommand = New OleDbCommand("select interface_name,next_dev,next_interface_ip from interface_details_pmt where dev_num=" & devnum & " and next_dev<>'UA'", con)
        Dim ofreader1 As OleDbDataReader = ofocmd1.ExecuteReader
        While ofreader1.Read
            ' The fields are joined with "#" so that Split can separate them again below. This
            ' relies on no field containing "#".
            routeinfo = ofreader1(0) & "#" & ofreader1(1) & "#" & ofreader1(2)
            ipaddinfo(UBound(ipaddinfo)) = routeinfo
            ReDim Preserve ipaddinfo(UBound(ipaddinfo) + 1)
        End While
        ofreader1.Close()
        routeinfo = ""
        For m As Integer = 0 To UBound(ipaddinfo) - 1
            Dim tmparr() As String
            tmparr = Split(ipaddinfo(m), "#")
            ' tmparr(0) is the local interface name from the first query, even though it is stored
            ' in strdevip1. It is passed on as the interface column of the route rows.
            strdevip1 = tmparr(0)
            strnxtdev1 = tmparr(1)
            nxthopdevip = tmparr(2)
            nxtdevnum = function_toretdevicenumber(strnxtdev1)
            ' Excluding system_device keeps the second hop from leading back to the device itself.
            ' Neighbours marked 'UA' are skipped, as they are in the first pass.
            ofocmd1 = New OleDbCommand("select next_dev from interface_details_pmt where dev_num=" & nxtdevnum & " and next_dev<>'UA'  and next_dev<>?", con)
            ofocmd1.Parameters.AddWithValue("?", If(system_device, ""))
            ofreader1 = ofocmd1.ExecuteReader
            Dim tmpnxtdev As String
            While ofreader1.Read
                tmpnxtdev = ofreader1(0)
                routeinfo = routeinfo & fetchotheripsofthe_nexthopdev1(strdevip1, nxthopdevip, tmpnxtdev)
            End While
            ofreader1.Close()
        Next

        Return routeinfo
    End Function

    ''' <summary>
    ''' For each addressed interface on the second-hop device, this builds one route row:
    ''' destination, "user", next-hop IP (strdevip1), "ucast", a generated label and the outgoing
    ''' interface (strint1). The parameters are untyped, so they arrive as Object.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1(ByVal strint1, strdevip1, strtmpnxthopdev) As String
        Dim ripcmd As OleDbCommand
        Dim ripreader As OleDbDataReader
        Dim strintname4 As String
        Dim strintip4 As String
        Dim strintmask As String
        Dim ripd2 As String = ""
        Dim intdevnum1 As Integer
        Dim olabeltopush As Integer
        intdevnum1 = function_toretdevicenumber(strtmpnxthopdev)
        ripcmd = New OleDbCommand("select interface_name,interface_ip,interface_mask from interface_details_pmt where dev_num=" & intdevnum1 & " and interface_ip<>'UA'", con)
        ripreader = ripcmd.ExecuteReader
        While ripreader.Read = True
            strintname4 = ripreader(0)
            strintip4 = ripreader(1)
            strintmask = ripreader(2)
            strintmask = destntion_prefix_calculation(strintmask)
            ' An interface whose name contains "LO0", in any case, keeps its address unchanged.
            ' Every other interface is reduced by subnetanding, using the mask converted by
            ' destntion_prefix_calculation.
            If InStr(UCase(Trim(strintname4)), "LO0") > 0 Then
                strintip4 = strintip4
            Else
                strintip4 = subnetanding(strintip4, strintmask)
            End If
            ' A destination that checknegipexistalready reports is skipped entirely: it gets no
            ' label, no row and no record.
            If checknegipexistalready(strintip4) = False Then
                olabeltopush = generatempls_label()
                If checkipaddfinalrepeat(deviceinfoarr, strintip4, strdevip1) = False Then
                    ' Each column is padded to a fixed width: destination and next hop to 22, "-"
                    ' fields to 8, the label to 7. For example, a 9-character destination is
                    ' followed by 13 spaces.
                    ripd2 = ripd2 & strintip4 & Space(22 - Len(strintip4)) & "user  " & "-" & Space(8 - Len("-")) & strdevip1 & Space(22 - Len(strdevip1)) & "ucast  " & olabeltopush & Space(7 - Len(CStr(olabeltopush))) & "-" & Space(8 - Len("-")) & strint1 & vbCrLf
                End If
                ' The destination/next-hop pair is recorded even when no row was written.
                ' deviceinfoarr is shared and keeps the same trailing empty slot, so records build
                ' up across calls and drive checkipaddfinalrepeat.
                deviceinfoarr(UBound(deviceinfoarr)) = strintip4 & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
            End If
        End While
        ripreader.Close()
        Return ripd2
    End Function
    ''' <summary>
    ''' Group rows (name and export policy) come from gropus_pmt, and neighbor rows (name and import
    ''' policy) come from neighbors_pmt. Only the neighbor blocks close their own braces. The final
    ''' step adds one closing brace at 15 spaces after whichever parts exist. With no groups and no
    ''' neighbors, the result is an empty string.
    ''' </summary>
    Private Function fetchrip_det(ByVal intdev_num As Integer) As String
        Dim ripengrp As String
        Dim ripgrpname As String
        Dim ripgrpnam As String = ""
        Dim exportstmnt As String = ""
        Dim ripreader As OleDbDataReader
        Dim ripcmd As OleDbCommand
        Dim importstmnt As String = ""
        Dim ripneighbor As String = ""
        ripcmd = New OleDbCommand("select * from gropus_pmt where dev_num=" & intdev_num, con)
        ripreader = ripcmd.ExecuteReader
        While ripreader.Read
            ripgrpname = ripreader(1)
            ripengrp = ripreader(2)
            ripgrpnam = ripgrpnam & Space(15) & "group " & ripgrpname & "{" & vbCrLf & Space(20) & "export " & ripengrp
        End While
        ripreader.Close()
        ripcmd = New OleDbCommand("select * from neighbors_pmt where dev_num=" & intdev_num, con)
        ripreader = ripcmd.ExecuteReader
        While ripreader.Read
            ripgrpname = ripreader(1)
            ripengrp = ripreader(2)
            ripneighbor = ripneighbor & vbCrLf & Space(20) & "neighbor " & ripgrpname & "{" & vbCrLf & Space(25) & "import " & ripengrp & vbCrLf & Space(20) & "}"
        End While
        ripreader.Close()
        ' Four cases: both parts are joined by a line break and closed; neighbors alone are
        ' closed; groups alone are closed; neither leaves "" unchanged.
        If ripgrpnam <> "" And ripneighbor <> "" Then
            ripgrpnam = ripgrpnam & vbCrLf & ripneighbor & vbCrLf & Space(15) & "}"
        ElseIf ripgrpnam = "" And ripneighbor <> "" Then
            ripgrpnam = ripneighbor & vbCrLf & Space(15) & "}"
        ElseIf ripgrpnam <> "" And ripneighbor = "" Then
            ripgrpnam = ripgrpnam & vbCrLf & Space(15) & "}"
        End If
        Return ripgrpnam
    End Function

    ''' <summary>
    ''' Slot 0 always holds "", and the addresses start at index 1. For example, a host with two
    ''' addressed interfaces returns {"", ip1, ip2}, and an unknown host returns {""}. Interfaces
    ''' marked 'UA' are left out.
    ''' </summary>
    Private Function find_host_ips(ByVal hostname As String) As String()
        ' finds the ip addresses of the device
        Dim strline() As String
        ReDim Preserve strline(0)
        strline(0) = ""
        Dim intloop As Integer = 1
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(hostname, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        While reader.Read
            If reader(1) <> "UA" Then
                ReDim Preserve strline(intloop)
                strline(intloop) = reader(1)
                intloop = intloop + 1
            End If
        End While
        reader.Close()
        Return strline
    End Function

    ''' <summary>
    ''' Runs the SQL the caller supplies and reads only the first row. That row must exist and must
    ''' have columns routvar1 to routvar4, which are copied into routvbles(0) to routvbles(3). Null
    ''' or empty columns are stored as "".
    ''' </summary>
    Private Sub find_rout_vbles(ByVal strsql As String)
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, con)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()

        If IIf(IsDBNull(reader("routvar1")), "", reader("routvar1")) <> "" Then
            routvbles(0) = reader("routvar1")
        Else
            routvbles(0) = ""
        End If
        If IIf(IsDBNull(reader("routvar2")), "", reader("routvar2")) <> "" Then
            routvbles(1) = reader("routvar2")
        Else
            routvbles(1) = ""
        End If
        If IIf(IsDBNull(reader("routvar3")), "", reader("routvar3")) <> "" Then
            routvbles(2) = reader("routvar3")
        Else
            routvbles(2) = ""
        End If

        If IIf(IsDBNull(reader("routvar4")), "", reader("routvar4")) <> "" Then
            routvbles(3) = reader("routvar4")
        Else
            routvbles(3) = ""
        End If
        reader.Close()


    End Sub

    ''' <summary>
    ''' Looks up the next device on the named interface of device intdevnum, using only the first
    ''' row. It returns True only when vstp_details_pmt lists that device for the VLAN held in
    ''' commands(4). It returns False when the interface is not found.
    ''' </summary>
    Private Function findnextdevexistin_samevlan(ByVal stpintname As String, ByVal intdevnum As Integer) As Boolean
        Dim cmd1 As OleDbCommand
        Dim findnextdev As Boolean = False
        Dim cmd As OleDbCommand
        Dim nextdev As String
        Dim reader As OleDbDataReader
        Dim reader1, reader2 As OleDbDataReader
        cmd = New OleDbCommand("select next_dev from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, con)
        cmd.Parameters.AddWithValue("?", If(stpintname, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            nextdev = reader(0)
            cmd1 = New OleDbCommand("select dev_name from vstp_details_pmt where dev_name=? and vlan_id=?", con)
            cmd1.Parameters.AddWithValue("?", If(nextdev, ""))
            ' commands(4) is read as the VLAN id, so the command array must have at least five
            ' elements when this runs.
            cmd1.Parameters.AddWithValue("?", If(commands(4), ""))
            reader2 = cmd1.ExecuteReader
            If reader2.HasRows = True Then
                findnextdev = True
            Else
                findnextdev = False
            End If
            reader2.Close()
        End If
        reader.Close()
        Return findnextdev
    End Function

    ''' <summary>
    ''' Gives the STP port priority of an interface on system_device. When there is no row, or the
    ''' stored value is 0, it returns 128.
    ''' </summary>
    Private Function findportpriority(ByVal stpinterface As String) As Long
        Dim tmpacc As Long
        Dim maccmd As OleDbCommand = New OleDbCommand("select port_priority from stp_interfacedet_pmt where int_name=? and dev_name=?", con)
        maccmd.Parameters.AddWithValue("?", If(stpinterface, ""))
        maccmd.Parameters.AddWithValue("?", If(system_device, ""))
        Dim reader As OleDbDataReader = maccmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            If reader(0) = 0 Then
                tmpacc = 128
            Else
                tmpacc = reader(0)
            End If
        Else
            tmpacc = 128
        End If
        reader.Close()
        Return tmpacc
    End Function


    ''' <summary>
    ''' Gives the device's bridge priority from the first matching row, or 32768 when the device has
    ''' no stp_details_pmt row. Unlike the port priority, a stored 0 is returned as it is.
    ''' </summary>
    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim tmpaccn1 As Long
        Dim tmpacc1 As Long
        Dim cmd As OleDbCommand = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(tmpdevname, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            tmpacc1 = reader(0)
            tmpaccn1 = tmpacc1
        Else
            tmpacc1 = 32768
            tmpaccn1 = tmpacc1
        End If

        reader.Close()
        Return tmpaccn1

    End Function

    ''' <summary>
    ''' Scans jconfig_buf.jcf line by line. It looks for a line exactly equal to "Begin " plus the
    ''' device name, then, inside that section, a line of ten spaces plus "Begin " plus the
    ''' interface type, then the first later line containing "speed".
    ''' </summary>
    Private Function fndspeedofinterfacetype(ByVal interfacetype As String) As String
        Dim filehandle As Integer
        filehandle = FreeFile()
        Dim lk, lk1 As Integer
        lk = 1
        Dim strstring As String
        Dim retstring As String = ""
        Dim tmpdevname As String
        Dim strr As String
        Dim Path As String
        Path = gstrpath & "\jconfig_buf.jcf"
        FileOpen(filehandle, Path, OpenMode.Input)
        Do While Not EOF(filehandle)
            strstring = FileSystem.LineInput(filehandle)


            If strstring = "Begin " & system_device Then
                tmpdevname = system_device
                Do While Not EOF(filehandle)
                    strstring = FileSystem.LineInput(filehandle)
                    ' Only a line that starts with "Begin " ends the device section. Interface
                    ' "Begin" lines are indented, so they do not end it.
                    If InStr(strstring, "Begin ") = 1 Then Exit Do

                    If strstring = "          Begin " & interfacetype And tmpdevname = system_device Then
                        Do While Not EOF(filehandle)
                            strstring = FileSystem.LineInput(filehandle)
                            If InStr(strstring, "speed") > 0 Then
                                retstring = strstring
                                ' Clearing tmpdevname stops later interface lines in the same
                                ' section from matching again. It is set back only when another
                                ' "Begin" line for the device is found.
                                tmpdevname = ""
                                Exit Do
                            End If

                        Loop
                    End If

                Loop


            End If
        Loop
        FileClose(filehandle)
        ' Drops the first 23 characters and trims the rest, so a 30-character speed line keeps its
        ' last 7. When nothing matched, Math.Max keeps the count at 0 and the result is "".
        retstring = vb.Right(retstring, Math.Max(Len(retstring) - 23, 0))
        retstring = Trim(retstring)
        Return retstring
    End Function

    ''' <summary>
    ''' Returns the bridge priority for the device and VLAN as an untyped value. It returns Nothing
    ''' when no row exists.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, ByVal vlannum As Integer)
        Dim retacc As Object
        Dim accmd As OleDbCommand = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        accmd.Parameters.AddWithValue("?", If(tdevname, ""))
        Dim reader As OleDbDataReader = accmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            retacc = reader(0)
        End If

        reader.Close()
        Return retacc
    End Function

    ''' <summary>
    ''' Returns the dev_num for a device name, or 0, the Integer default, when the name is not in
    ''' dev_names.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim rtnumber As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", con)
        cmd.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()

            rtnumber = reader(0)
        End If

        reader.Close()
        Return rtnumber
    End Function
    ''' <summary>
    ''' The device must exist in dev_names, because the first Read is used without checking it. The
    ''' RIP, OSPF, MPLS and LDP text is built first. Then the output opens protocols, rip, ospf and
    ''' bgp in that order, with each nested level indented five more spaces.
    ''' </summary>
    Private Function functo_dispbgpnegdet() As String
        Dim bgpcmd As OleDbCommand
        Dim bgpreader As OleDbDataReader
        Dim bgpcmd1 As OleDbCommand
        Dim bgpreader1 As OleDbDataReader
        Dim intdevnum As Integer
        Dim oldpeeras As Long
        Dim strrip As String
        Dim stroutput, strospf, strmpls, strldp As String
        strrip = ""
        strospf = ""
        strmpls = ""
        strldp = ""
        oldpeeras = 0

        bgpcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        bgpcmd.Parameters.AddWithValue("?", If(system_device, ""))
        bgpreader = bgpcmd.ExecuteReader

        bgpreader.Read()
        intdevnum = bgpreader("dev_num")
        bgpreader.Close()

        strrip = fetchrip_det(intdevnum)
        strospf = fetchospf_det(intdevnum)
        strmpls = check_mplsprotocolenabled()
        strldp = check_ldpprotocolenabled()

        stroutput = Space(5) & "protocols{" & vbCrLf & Space(10) & "rip{" & vbCrLf & strrip & vbCrLf & Space(10) & "}" & vbCrLf & Space(10) & "ospf{" & vbCrLf & strospf & vbCrLf & Space(10) & "}" & vbCrLf & Space(10) & "bgp{"


        ' Each distinct group and type pair starts one group block. A second query, keyed by the
        ' group name, lists that group's peers, and the block is closed after the peers.
        bgpcmd1 = New OleDbCommand("select distinct group_name,type_name from BGP_negdetails_pmt where dev_num=" & intdevnum & " and group_name<>'UA' and type_name<>'UA'", con)
        bgpreader1 = bgpcmd1.ExecuteReader
        While bgpreader1.Read = True
            stroutput = stroutput & vbCrLf & Space(15) & "group " & bgpreader1(0) & "{" & vbCrLf & Space(20) & "type " & bgpreader1(1)

            bgpcmd = New OleDbCommand("select peer_address,peer_as from BGP_negdetails_pmt where dev_num=" & intdevnum & " and group_name=?", con)
            bgpcmd.Parameters.AddWithValue("?", bgpreader1(0))
            bgpreader = bgpcmd.ExecuteReader
            ' Resetting oldpeeras for each group lets each group's first peer set its AS. For
            ' example, peers with AS 100, 100 and 200 give "peer-as 100", two plain neighbor
            ' lines, and a third neighbor block carrying "peer-as 200".
            oldpeeras = 0
            While bgpreader.Read = True
                ' oldpeeras holds the group-level AS, taken from the group's first peer. Later
                ' peers with that AS print a bare neighbor line, and peers with a different AS get
                ' their own peer-as block.
                If oldpeeras = 0 Then
                    stroutput = stroutput & vbCrLf & Space(20) & "peer-as " & bgpreader(1) & vbCrLf & Space(20) & "neighbor " & bgpreader(0)
                    oldpeeras = bgpreader(1)
                ElseIf oldpeeras <> 0 Then
                    If bgpreader(1) = oldpeeras Then
                        stroutput = stroutput & vbCrLf & Space(20) & "neighbor " & bgpreader(0)
                    Else
                        stroutput = stroutput & vbCrLf & Space(20) & "neighbor " & bgpreader(0) & " {" & vbCrLf & Space(25) & "peer-as " & bgpreader(1) & vbCrLf & Space(20) & "}"
                    End If
                End If
            End While
            bgpreader.Close()
            stroutput = stroutput & vbCrLf & Space(15) & "}"

        End While
        bgpreader1.Close()
        stroutput = stroutput & vbCrLf & Space(10) & "}"

        ' The MPLS and LDP text follows the closed bgp block, and the protocols block closes at 5
        ' spaces.
        stroutput = stroutput & vbCrLf & strmpls & vbCrLf & strldp & vbCrLf & Space(5) & "}"


        Return stroutput
    End Function


    ''' <summary>
    ''' Makes two passes with the same filter. The first counts system_device's interfaces whose IP
    ''' is neither empty nor 'UA' and sizes src_ipaddress to that count. The second fills the array
    ''' in the same order. It returns the count. When the count is 0, src_ipaddress is not resized
    ''' and keeps what it held before.
    ''' </summary>
    Private Function functo_ret_srcipaddress() As Integer

        Dim hostcmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        Dim hostreader As OleDbDataReader = hostcmd.ExecuteReader
        Dim hoscount As Integer = 0
        Do While hostreader.Read
            If hostreader(0) = system_device And (hostreader(1) <> "" And hostreader(1) <> "UA") Then
                hoscount = hoscount + 1
            End If

        Loop
        hostreader.Close()
        If hoscount > 0 Then
            ReDim src_ipaddress(hoscount - 1)
        End If
        hostcmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        hostreader = hostcmd.ExecuteReader
        hoscount = 0
        Do While hostreader.Read
            If hostreader(0) = system_device And (hostreader(1) <> "" And hostreader(1) <> "UA") Then
                src_ipaddress(hoscount) = hostreader(1)
                hoscount = hoscount + 1
            End If

        Loop
        hostreader.Close()

        Return hoscount
    End Function

End Class
