' Builds spanning-tree roles for one VLAN in a temporary table, writes small configuration blocks
' to text files, copies an exported configuration into working files, and checks a rename command.
' The VLAN routine takes the root switch, then its direct neighbours, then the switches one hop
' further, and uses bridge priority and MAC address to choose designated and root ports. The two
' writers build an indented brace block and overwrite config_stmt.txt in gstrpath, so only the
' last block written survives. The rename check rewrites the typed command as a "rename" and a
' "set" statement path and passes each to statementpath_check.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Clears tempvstp and fills it for vlannum. Every port of the root switch is marked
    ''' designated. For each root neighbour, a port facing the root becomes its root port, and a
    ''' port facing another root neighbour goes to insertupdatestptblforpvst. For a port facing a
    ''' switch further out, that far switch's neighbours among the root's neighbours are compared by
    ''' priority, then by MAC, and the winner decides its root port.
    ''' </summary>
    Private Sub proctosel_desport_forvstp(ByVal vlannum As Integer)
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd1 As OleDbDataReader
        Dim rd2 As OleDbDataReader
        Dim i, j, k As Integer
        Dim dont_insertrec As Boolean
        Dim temp_desport, p_pathcost As String
        Dim sel_desport As Long
        Dim diff_desport As String
        Dim macdetails() As Long
        Dim devmacdetails() As String
        Dim stbid, nextdevid As Integer
        Dim tmp_dnm As String
        Dim next_switch() As String
        Dim rcvd_root_bid As String = ""
        Dim prev_rpd As String
        Dim rcvd_rootswitch() As String

        ' The arrays grow with one spare slot at the end, so UBound always equals the number of
        ' filled entries and loops stop at UBound - 1.
        ReDim macdetails(0)
        ReDim devmacdetails(0)

        'get all switches that are part of stpgrp and that too in root bridge area
        'distance is the field in the db that will say root/designated port.
        cmd = New OleDbCommand("delete * from tempvstp", con)
        cmd.ExecuteNonQuery()

        Dim rootswitch As String
        rootswitch = functofind_rootswitchforpvst(vlannum)
        ' The root lookup returns '#'-separated fields, and only the first is used as the root
        ' switch name.
        rcvd_rootswitch = Split(rootswitch, "#")

        ' With a single field, no root name is taken and nothing below runs.
        If UBound(rcvd_rootswitch) > 0 Then
            rcvd_root_bid = rcvd_rootswitch(0)
        End If
        stbid = functofnddevid(rcvd_root_bid)

        If rcvd_root_bid <> "" Then
            ReDim next_switch(0)

            ' Only interfaces with a neighbour are read, since 'UA' marks an interface with no
            ' device attached.
            cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & stbid & " and next_dev<>'UA'", con)
            rd = cmd.ExecuteReader
            Do While rd.Read
                next_switch(UBound(next_switch)) = rd(1)
                ' Each root interface gets a row flagged both rootswitch and desport, so every
                ' root port is designated.
                cmd = New OleDbCommand("insert into tempvstp(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & vlannum & ")", con)
                cmd.Parameters.AddWithValue("?", rcvd_root_bid)
                cmd.Parameters.AddWithValue("?", rd(0))
                cmd.ExecuteNonQuery()
                ' With three root neighbours, next_switch holds three names plus one empty slot,
                ' and UBound is 3.
                ReDim Preserve next_switch(UBound(next_switch) + 1)
            Loop
            rd.Close()

            'next root designated port
            For j = 0 To UBound(next_switch) - 1
                ' Reading the rows ordered by next_dev makes ports toward the same neighbour come
                ' up together.
                nextdevid = functofnddevid(next_switch(j))
                cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & nextdevid & " and next_dev<>'UA' order by next_dev", con)
                rd = cmd.ExecuteReader
                Do While rd.Read
                    dont_insertrec = False
                    temp_desport = rd(1)

                    ' A port whose far end is the root switch becomes this neighbour's root port.
                    If temp_desport = rcvd_root_bid Then
                        'Insert record into tempvstp
                        cmd = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
                        cmd.Parameters.AddWithValue("?", next_switch(j))
                        cmd.Parameters.AddWithValue("?", rd(0))
                        cmd.ExecuteNonQuery()

                    Else
                        'temp_desport <> rcvd_root_bid
                        'Will check whether the designated port is part of interface already selected
                        For k = 0 To UBound(next_switch) - 1
                            ' A link between two root neighbours is passed on as "device#port" and
                            ' "far device#far port" rather than stored here.
                            If temp_desport = next_switch(k) Then
                                tmp_dnm = next_switch(j) & "#" & rd(0)
                                p_pathcost = temp_desport & "#" & rd(2)
                                insertupdatestptblforpvst(tmp_dnm, p_pathcost, vlannum)
                                dont_insertrec = True
                                Exit For
                            End If
                        Next

                        If dont_insertrec = False Then
                            ' The far switch is two hops from the root. nextdevid now refers to
                            ' it, and the later lookups of its port toward next_switch(j) depend
                            ' on that.
                            nextdevid = functofnddevid(rd(1))
                            cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & nextdevid & " and next_dev<>'UA' order by next_dev", con)
                            rd1 = cmd.ExecuteReader

                            ' Resetting here keeps the comparison to the neighbours of this far
                            ' switch only.
                            ReDim macdetails(0)
                            ReDim devmacdetails(0)
                            Do While rd1.Read
                                For k = 0 To UBound(next_switch) - 1
                                    ' Only neighbours that are root neighbours and have a
                                    ' vstp_details_temp row for this VLAN are compared. Exit For
                                    ' records each far port once.
                                    If rd1(1) = next_switch(k) Then
                                        cmd = New OleDbCommand("select dev_name from vstp_details_temp where dev_name=? and vlan_id=" & vlannum, con)
                                        cmd.Parameters.AddWithValue("?", rd1(1))
                                        rd2 = cmd.ExecuteReader
                                        If rd2.HasRows Then
                                            rd2.Read()
                                            ' macdetails and devmacdetails are reset for each far
                                            ' device, so the minimum below is taken over that
                                            ' device's neighbours only.
                                            macdetails(UBound(macdetails)) = func_tofindpriority(rd1(1), vlannum)
                                            ReDim Preserve macdetails(UBound(macdetails) + 1)
                                            devmacdetails(UBound(devmacdetails)) = functofndmacadd(rd1(1))
                                            ReDim Preserve devmacdetails(UBound(devmacdetails) + 1)
                                            rd2.Close()
                                            Exit For
                                        End If
                                        rd2.Close()
                                    End If
                                Next

                                ' The far switch's link back to next_switch(j) makes the port on
                                ' next_switch(j) (the far interface name in rd1(2)) designated.
                                If rd1(1) = next_switch(j) Then
                                    'Insert record into tempvstp
                                    cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
                                    cmd.Parameters.AddWithValue("?", rd1(1))
                                    cmd.Parameters.AddWithValue("?", rd1(2))
                                    cmd.ExecuteNonQuery()
                                End If
                            Loop
                            rd1.Close()

                            ' Lowest priority wins. With priorities 32768 and 4096, macdetails is
                            ' {32768, 4096, 0}, the loop covers indexes 0 to 1, and 4096 is
                            ' chosen. The spare trailing 0 is skipped.
                            sel_desport = macdetails(0)
                            For i = 0 To UBound(macdetails) - 1
                                If macdetails(i) < sel_desport Then
                                    sel_desport = macdetails(i)
                                End If
                            Next

                            ' A minimum of 0 also results when no neighbour was collected, because
                            ' the reset array holds one zero slot. On 0 or the 32768 default, the
                            ' tie is broken by the lowest MAC, compared as text.
                            If sel_desport = 0 Or sel_desport = 32768 Then
                                sel_desport = 32768
                                diff_desport = devmacdetails(0)
                                For i = 0 To UBound(devmacdetails) - 1
                                    If devmacdetails(i) < diff_desport Then
                                        diff_desport = devmacdetails(i)
                                    End If
                                Next
                                ' The winning MAC is mapped back to a switch name. Only when that
                                ' switch is next_switch(j) does the far switch take its port
                                ' toward it as root port.
                                cmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                                cmd.Parameters.AddWithValue("?", diff_desport)
                                rd1 = cmd.ExecuteReader
                                If rd1.HasRows Then
                                    rd1.Read()
                                    If rd1(0) = next_switch(j) Then
                                        ' The query reads the far switch's interfaces (dev_num =
                                        ' nextdevid) whose neighbour is next_switch(j). Its first
                                        ' match is stored against the far device name in rd(1).
                                        cmd = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & nextdevid, con)
                                        cmd.Parameters.AddWithValue("?", next_switch(j))
                                        rd2 = cmd.ExecuteReader
                                        If rd2.HasRows Then
                                            rd2.Read()
                                            cmd = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
                                            cmd.Parameters.AddWithValue("?", rd(1))
                                            cmd.Parameters.AddWithValue("?", rd2(0))
                                            cmd.ExecuteNonQuery()
                                        End If
                                        rd2.Close()
                                    End If
                                End If
                                rd1.Close()

                            Else
                                'find the root switch name with root bid.
                                prev_rpd = functofinddevnameforvstp(sel_desport)
                                ' With a clear priority winner, the switch owning that priority is
                                ' looked up. Only when it is next_switch(j) does the far switch's
                                ' port toward it become the root port.
                                If prev_rpd = next_switch(j) Then
                                    cmd = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & nextdevid, con)
                                    cmd.Parameters.AddWithValue("?", next_switch(j))
                                    rd1 = cmd.ExecuteReader
                                    If rd1.HasRows Then
                                        rd1.Read()
                                        cmd = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
                                        cmd.Parameters.AddWithValue("?", rd(1))
                                        cmd.Parameters.AddWithValue("?", rd1(0))
                                        cmd.ExecuteNonQuery()
                                    End If
                                    rd1.Close()
                                End If

                            End If

                        End If

                    End If
                Loop
                rd.Close()

            Next

        End If

    End Sub
    ''' <summary>
    ''' Lists the OSPF areas stored for the current device in a "protocols { ospf { ... } }" block
    ''' and overwrites config_stmt.txt with it.
    ''' </summary>
    Private Sub proctostore_ospfdettofile()

        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim area_num As Integer
        Dim area_num1 As Integer
        Dim str_toprint As String = ""
        Dim area_area_name As String = ""
        Dim area_ospfdetailsstr As String = ""
        Dim cur_dev_num As Integer

        Dim fileNumber As Integer
        fileNumber = FreeFile()

        'area connected to different interfaces
        cur_dev_num = function_toretdevicenumber(system_device)
        ' Each area_temp row gives a key in column 0, used to fetch the interface text, and the
        ' area number to print in column 1.
        cmd = New OleDbCommand("select * from area_temp where dev_num=" & cur_dev_num, con)
        reader = cmd.ExecuteReader()
        Do While reader.Read
            area_num = reader(0)
            area_num1 = reader(1)
            area_area_name = fetchinterfacenamefor_ospfarea(area_num)
            ' Each area adds its own indented "area N{ ... }" section. With no rows, the ospf
            ' block holds only a blank line.
            area_ospfdetailsstr = area_ospfdetailsstr & vbCrLf & Space(15) & "area " & area_num1 & "{" & vbCrLf & _
                  area_area_name & vbCrLf & Space(15) & "}"
        Loop
        reader.Close()

        ' Indents of 5, 10 and 15 spaces give the three nesting levels of the block.
        str_toprint = Space(5) & "protocols {" & vbCrLf & Space(10) & "ospf {" & vbCrLf & area_ospfdetailsstr & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

        ' OpenMode.Output replaces the file's contents each time it is written.
        FileOpen(fileNumber, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fileNumber, str_toprint)
        FileClose(fileNumber)

    End Sub
    ''' <summary>
    ''' Writes one statement for MPLS display into config_stmt.txt. "family" shows the interface
    ''' address under family inet and family mpls. "protocols" shows an mpls or ldp interface line,
    ''' chosen by commands(1).
    ''' </summary>
    Private Sub proctostorethecurrentconf_incmds_show_formpls(ByVal tmpintname As String, ByVal intdev_num As Integer, ByVal tmpcmd As String)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim str_toprint As String = ""
        Dim fileNumber As Integer

        fileNumber = FreeFile()
        Dim tmp_ipadd As String = ""
        ' The address is read from the named interface on device intdev_num. A missing row leaves
        ' it empty.
        If tmpcmd = "family" Then
            cmd = New OleDbCommand("select interface_ip from interface_details_pmt where interface_name=? and dev_num=" & intdev_num, con)
            cmd.Parameters.AddWithValue("?", tmpintname)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                tmp_ipadd = reader(0)
            End If
            reader.Close()
            ' An empty address or the 'UA' marker is printed as "unassigned".
            If tmp_ipadd = "" Or tmp_ipadd = "UA" Then
                tmp_ipadd = "unassigned"
            End If

            If tmpcmd = "family" Then
                str_toprint = Space(5) & "interfaces {" & vbCrLf & Space(10) & tmpintname & " {" & vbCrLf & Space(15) & "unit 0 {" & vbCrLf & Space(20) & _
                    "family inet {" & vbCrLf & Space(25) & "address = " & tmp_ipadd & vbCrLf & Space(20) & "}" & vbCrLf & _
                    Space(20) & "family mpls;" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            End If

        ElseIf tmpcmd = "protocols" Then
            ' "all" is written as "interface all;". A specific name is written without the
            ' semicolon.
            If commands(1) = "mpls" Then
                If tmpintname = "all" Then
                    str_toprint = Space(5) & "protocols {" & vbCrLf & Space(10) & "mpls {" & vbCrLf & Space(15) & "interface all;" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                Else
                    str_toprint = Space(5) & "protocols {" & vbCrLf & Space(10) & "mpls {" & vbCrLf & Space(15) & "interface " & tmpintname & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                End If
            ElseIf commands(1) = "ldp" Then
                If tmpintname = "all" Then
                    str_toprint = Space(5) & "protocols {" & vbCrLf & Space(10) & "ldp {" & vbCrLf & Space(15) & "interface all;" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                Else
                    str_toprint = Space(5) & "protocols {" & vbCrLf & Space(10) & "ldp {" & vbCrLf & Space(15) & "interface " & tmpintname & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                End If
            End If
        End If

        ' For any other tmpcmd, or another second word, str_toprint stays empty and the file is
        ' overwritten with a blank line.
        FileOpen(fileNumber, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fileNumber, str_toprint)
        FileClose(fileNumber)

    End Sub
    ''' <summary>
    ''' Copies every line of the given file into three working files in gstrpath, replacing their
    ''' previous contents.
    ''' </summary>
    Private Sub readfrom_exportedfile(ByVal strfname As String)
        Dim fileNumber As Integer
        Dim fileNumber1 As Integer
        Dim fileNumber2 As Integer
        Dim recd_line As String = ""
        Dim fileNumber3 As Integer

        fileNumber = FreeFile()
        FileOpen(fileNumber, strfname, OpenMode.Input)

        ' FreeFile returns the lowest unused number, so it is called only after the previous
        ' FileOpen. Calling it earlier would hand out the same number twice.
        fileNumber1 = FreeFile()
        FileOpen(fileNumber1, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)

        fileNumber2 = FreeFile()
        FileOpen(fileNumber2, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)

        fileNumber3 = FreeFile()
        FileOpen(fileNumber3, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        ' Lines are copied one at a time with LineInput and PrintLine, so the three outputs end up
        ' identical.
        Do Until EOF(fileNumber)
            recd_line = LineInput(fileNumber)
            PrintLine(fileNumber1, recd_line)
            PrintLine(fileNumber2, recd_line)
            PrintLine(fileNumber3, recd_line)

        Loop

        FileClose(fileNumber)
        FileClose(fileNumber1)
        FileClose(fileNumber2)
        FileClose(fileNumber3)


    End Sub
    ''' <summary>
    ''' Checks "&lt;path&gt; to &lt;new&gt;". The path is resolved against the current edit banner
    ''' and checked as a rename statement. If it passes, the new words replace the tail of the path
    ''' from the first matching word, and the result is checked as a set statement.
    ''' </summary>
    Private Sub rename_check(ByVal cmd_typed As String)
        Dim newname As String
        Dim oldname() As String
        Dim cur_name As String
        Dim cur_namepat() As String
        Dim newname_pattern As String
        Dim newname_patternsplit() As String
        Dim tmp_name As String = ""
        Dim rcvd_cmd() As String
        Dim i, k As Integer


        rcvd_cmd = Split(cmd_typed, " to ")

        'chk for to
        If UBound(rcvd_cmd) < 1 Then
            ' Splitting on " to " gives exactly two parts only when the phrase appears once.
            ' Errors are reported through cmd_status.
            cmd_status = "syntax error, expecting to."
            Exit Sub
        End If

        'chk for only one to
        If UBound(rcvd_cmd) > 1 Then
            cmd_status = "syntax error, can be rennamed only once."
            Exit Sub
        End If

        cur_name = rcvd_cmd(0)
        newname = rcvd_cmd(1)

        ' The first and last characters of the banner are cut off and the rest is split on spaces.
        ' tmp_name keeps every word after the first, so "[a b c]" gives "b c".
        newname_pattern = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
        newname_pattern = Strings.Right(newname_pattern, Len(newname_pattern) - 1)
        newname_patternsplit = Split(newname_pattern)

        ' A banner of a single word leaves tmp_name empty.
        If UBound(newname_patternsplit) > 0 Then
            tmp_name = newname_patternsplit(1)
            For i = 2 To UBound(newname_patternsplit)
                tmp_name = tmp_name & " " & newname_patternsplit(i)
            Next
        End If
        ' The first typed word is replaced by the banner path when there is one, or dropped
        ' otherwise. A single typed word is kept unchanged.
        rcvd_cmd = Split(cur_name)
        '2 scenarios:
        '1 - With Cur Name
        '2 - With out Cur Name
        If UBound(rcvd_cmd) > 0 Then
            If tmp_name <> "" Then
                cur_name = tmp_name
                For i = 1 To UBound(rcvd_cmd)
                    cur_name = cur_name & " " & rcvd_cmd(i)
                Next
            Else
                cur_name = rcvd_cmd(1)
                For i = 2 To UBound(rcvd_cmd)
                    cur_name = cur_name & " " & rcvd_cmd(i)
                Next
            End If
        End If
        ' "rename " is put in front so the path is checked as a rename statement.
        cur_name = "rename " & cur_name
        cur_name = Trim(cur_name)

        cur_namepat = Split(cur_name)
        cur_name = cur_namepat(0)
        For i = 1 To UBound(cur_namepat)
            cur_name = cur_name & " " & cur_namepat(i)
        Next

        Dim res1 As Boolean
        ' The rest runs only when statementpath_check accepts the rename path.
        res1 = statementpath_check(cur_name)

        If res1 = True Then
            ' The new part is trimmed and split into words, and oldname(0) is the word searched
            ' for in the path.
            newname = Trim(newname)
            oldname = Split(newname)

            For i = 0 To UBound(cur_namepat)

                ' At the first matching position i, the path words from index 1 up to i - 1 are
                ' kept and followed by all the new words. With the path {rename, x, y, z} and the
                ' new part "y w", i is 2 and the result is "x y w".
                If cur_namepat(i) = oldname(0) Then
                    newname = cur_namepat(1)

                    For k = 2 To i - 1
                        newname = newname & " " & cur_namepat(k)
                    Next

                    For k = 0 To UBound(oldname)
                        newname = newname & " " & oldname(k)
                    Next

                    Exit For

                End If
            Next

            ' When no path word matches, the trimmed new part alone follows "set ".
            newname = "set " & newname
            Dim res2 As Boolean
            res2 = statementpath_check(newname)
            If res2 = True Then

            End If
        End If

    End Sub
End Class
