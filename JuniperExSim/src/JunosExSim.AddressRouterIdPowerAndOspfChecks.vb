' Validates and applies CLI configuration commands for a simulated switch, backed by an OLE DB
' database. The code assigns interface addresses, loads a saved configuration file, and checks
' router IDs, numeric limits, MPLS settings and OSPF adjacency conditions. Every database method
' uses the shared open connection con, and most find the current device through system_device and
' its dev_num in dev_names. Results come back as a Boolean return value and through shared fields
' that callers read afterwards: cmd_status, config_modified, config_load and ping_host. Address
' changes are written to interface_details_temp, while the path and OSPF checks read
' interface_details_pmt and the other _pmt tables.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Assigns an "address/mask" value to the named interface of the current device, unless that
    ''' address is already held elsewhere. It then copies the same address into every row that names
    ''' this interface as its next hop.
    ''' </summary>
    Private Sub ip_add(ByVal interf_name As String, ByVal ip_add As String)

        Dim strIFace(), strIp, strIpMask As String
        Dim cmd As OleDbCommand
        Dim devnum As Integer
        Dim dtrRes As OleDbDataReader
        strIFace = Split(ip_add, "/")
        strIp = strIFace(0)
        strIpMask = strIFace(1)
        ' Read is not checked, so system_device must match a dev_names row or reading column 0
        ' fails.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dtrRes = cmd.ExecuteReader
        dtrRes.Read()
        devnum = dtrRes(0)
        dtrRes.Close()

        ' Only a row on a different interface name or a different device counts as a conflict.
        ' Re-entering the address already on this same interface of this device therefore passes
        ' and simply rewrites it.
        cmd = New OleDbCommand("select * from interface_details_temp where interface_ip = ? and (interface_name <> ? or dev_num <> " & devnum & ") ", con)  'here it matches if the intrefaace  is unique 
        cmd.Parameters.AddWithValue("@interface_ip", strIp)
        cmd.Parameters.AddWithValue("@interface_name", interf_name)
        dtrRes = cmd.ExecuteReader
        If dtrRes.HasRows Then
            dtrRes.Read()
            cmd_status = "This Address has already been assigned,please Choose another address"
            dtrRes.Close()

        Else
            dtrRes.Close()
            ' Set before the updates run, so the configuration counts as changed even if no row
            ' matches.
            config_modified = True
            cmd = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where interface_name = ? and dev_num = " & devnum, con)
            cmd.Parameters.AddWithValue("@interface_ip", strIp)
            cmd.Parameters.AddWithValue("@interface_mask", strIpMask)
            cmd.Parameters.AddWithValue("@interface_name", interf_name)
            Dim updated_rows As Integer = cmd.ExecuteNonQuery()
            ' Peer rows identify the neighbour by device name in next_dev, not by dev_num, so
            ' system_device itself is the match key here.
            cmd = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
            cmd.Parameters.AddWithValue("@next_interface_ip", strIp)
            cmd.Parameters.AddWithValue("@next_interface_mask", strIpMask)
            cmd.Parameters.AddWithValue("@next_interface_name", interf_name)
            cmd.Parameters.AddWithValue("@next_dev", system_device)
            cmd.ExecuteNonQuery()
            ' commands holds the split typed command, and its second word decides whether the VLAN
            ' details table is refreshed as well.
            If commands(1) = "vlan" Then
                Call updatevlan_dettable()
            End If
            ' lo0 may have no row yet. If the update touched zero rows, a new row is inserted with
            ' status True, protocol 'd' and 'UA' placeholders for every neighbour field.
            If interf_name = "lo0" And updated_rows = 0 Then
                cmd = New OleDbCommand("insert into interface_details_temp(interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,interface_protocol,dev_num) values (?,?," & True & ",?,'UA','UA','UA','UA','UA','d'," & devnum & ")", con)
                cmd.Parameters.AddWithValue("@interface_name", interf_name)
                cmd.Parameters.AddWithValue("@interface_ip", strIp)
                cmd.Parameters.AddWithValue("@interface_mask", strIpMask)
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub

    'checking the ip address format assumng that its always in human readble format 
    Private Function ipaddress_format_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        ' Accepts either a dotted quad whose four parts are each digits from 0 to 255, or a
        ' hostname of 1 to 10 ASCII letters and digits. ping_host is True only when the hostname
        ' form matched.
        Dim i As Integer
        Dim test_ip_add() As String
        Dim temp_string As String
        Dim int_val As Integer
        Dim char_val As String
        Dim str_bool As Boolean
        Dim match_check As Boolean = False
        test_ip_add = Split(identifier_value, ".")
        ' Cleared up front so a result from an earlier call never survives into this one.
        ping_host = False

        ' UBound of 3 means exactly four dot-separated parts; "1.2.3" skips straight to the
        ' hostname test, where the dot fails it.
        If UBound(test_ip_add) = 3 Then
            For i = 0 To UBound(test_ip_add) 'here i meanss three periods or 3 '.'
                match_check = False
                str_bool = False
                temp_string = test_ip_add(i)
                ' Checks one character at a time by taking the leftmost character and trimming it
                ' off. An empty octet such as in "1..2.3" never enters the loop, so str_bool stays
                ' False and the address fails.
                For j = 1 To Len(test_ip_add(i))
                    char_val = Strings.Left(temp_string, 1)
                    int_val = Asc(char_val)
                    If int_val >= 48 And int_val <= 57 Then
                        str_bool = True
                    Else
                        str_bool = False
                        Exit For
                    End If
                    temp_string = Strings.Right(temp_string, Len(temp_string) - 1)
                Next
                If str_bool = True Then
                    ' The string is converted to a number for the comparison, so "007" passes as 7
                    ' while "256" ends the loop with match_check False.
                    If test_ip_add(i) >= 0 And test_ip_add(i) <= 255 Then
                        match_check = True
                    Else
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
        End If

        If match_check = False Then


            'here we are checking whether it matches with the device name or not 
            ping_host = False
            temp_string = identifier_value
            For j = 1 To Len(identifier_value)
                char_val = Strings.Left(temp_string, 1)
                int_val = Asc(char_val)
                If (int_val >= 48 And int_val <= 57) Or (int_val >= 65 And int_val <= 90) Or (int_val >= 97 And int_val <= 122) Then
                    str_bool = True
                Else
                    str_bool = False
                    Exit For
                End If
                temp_string = Strings.Right(temp_string, Len(temp_string) - 1)
            Next

            'here i have taken only 10 as for the device name length but can be varied 
            match_check = False
            ' Example: "switch1" has 7 alphanumeric characters, so it returns True with ping_host
            ' True; an 11-character name fails on length alone.
            If Len(identifier_value) > 0 And Len(identifier_value) <= 10 And str_bool = True Then
                match_check = True
                ping_host = True
            End If
        End If
        Return match_check
    End Function

    ''' <summary>
    ''' Handles a load command typed at the [edit] level by copying the named .jcf file from
    ''' gstrpath into jconfig_tmp.jcf and jconfig_tmp1.jcf. The file contents are not checked.
    ''' </summary>
    Private Sub load_check(ByVal cmd_typed As String)
        Dim command_split() As String
        Dim fileload As String
        Dim read_file_num, write_file_num, write_cli_config As Integer
        Dim outputline As String


        If cmd_banner <> "[edit]" Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        'here we are only checking the validity between edit and load ie., assumming that the file has no issues
        command_split = Split(cmd_typed, " ")

        ' Requires exactly three space-separated words, e.g. "load override base"; a double space
        ' adds an empty word and changes this count.
        If Not UBound(command_split) = 2 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        ' The keyword is the string being searched, so the second word passes whenever it occurs
        ' inside "override". "over" or "ride" are accepted, while "merge" is rejected.
        If InStr("override", command_split(1)) = 0 Then
            cmd_status = "Command not found"
            Exit Sub
        End If

        fileload = command_split(2)                                                                 'command_split(2) gives you file name without extension
        Try
            read_file_num = FreeFile()
            ' Example: "load override base" opens gstrpath & "\base.jcf".
            FileOpen(read_file_num, gstrpath & "\" & fileload & ".jcf", OpenMode.Input)
            write_file_num = FreeFile()                                                             'write_file_num gives the number of the files that u opened
            ' Both temporary files receive an identical line-by-line copy of the source file.
            FileOpen(write_file_num, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
            write_cli_config = FreeFile()
            FileOpen(write_cli_config, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
            config_modified = True
            While Not EOF(read_file_num)
                outputline = LineInput(read_file_num)
                PrintLine(write_file_num, outputline)
                PrintLine(write_cli_config, outputline)
            End While
            cmd_status = "load complete"
            config_load = True
            FileClose(read_file_num)
            FileClose(write_file_num)
            FileClose(write_cli_config)
        Catch ex As Exception
            cmd_status = "File not found"
        End Try

    End Sub
    ''' <summary>
    ''' Accepts identifier_value as router ID only if it is the numerically highest assigned address
    ''' on the current device. Otherwise it appends "/router-id is not found" to cmd_status.
    ''' </summary>
    Private Function localrouterid_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dtrRes As OleDbDataReader
        Dim max_count_Ip, check_str, check_str_1 As String
        Dim new_ip(), new_ip_1() As String
        Dim bool_val As Boolean = False
        max_count_Ip = ""
        ' Rows are limited to the device that owns identifier_value, and that device must also be
        ' system_device. An address on another device therefore yields no rows, max_count_Ip stays
        ' empty and the check fails.
        cmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        cmd.Parameters.AddWithValue("@interface_ip", identifier_value)
        dtrRes = cmd.ExecuteReader

        ' The first returned address seeds the running maximum before the full comparison pass.
        If dtrRes.HasRows Then
            dtrRes.Read()
            max_count_Ip = dtrRes("interface_ip")
        End If
        dtrRes.Close()

        ' The same query is rerun to walk every row, because the first reader has already been
        ' closed.
        cmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        cmd.Parameters.AddWithValue("@interface_ip", identifier_value)
        dtrRes = cmd.ExecuteReader
        While dtrRes.Read()
            new_ip = Split(max_count_Ip, ".")
            new_ip_1 = Split(dtrRes("interface_ip"), ".")
            ' Values that are not four dot-separated parts are skipped and never become the
            ' maximum.
            If UBound(new_ip) = 3 And UBound(new_ip_1) = 3 Then
                check_str = new_ip(0).PadLeft(3, "0"c)
                check_str_1 = new_ip_1(0).PadLeft(3, "0"c)
                For i = 1 To 3
                    check_str = check_str & new_ip(i).PadLeft(3, "0"c)
                    check_str_1 = check_str_1 & new_ip_1(i).PadLeft(3, "0"c)
                Next
                If check_str < check_str_1 Then
                    max_count_Ip = dtrRes("interface_ip")
                End If
            End If
        End While

        dtrRes.Close()

        If max_count_Ip = identifier_value Then
            bool_val = True
        Else
            cmd_status = cmd_status & "/router-id is not found"
        End If

        Return bool_val
    End Function

    ''' <summary>
    ''' True only when the value is all digits and lies between 6 and 40 inclusive.
    ''' </summary>
    Private Function maxage_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean 'this function is for max_age
        Dim check As Boolean = False
        If number_check(identifier_value) = True Then
            ' The digit-only string is converted to a number here, so "06" passes as 6.
            If identifier_value >= 6 And identifier_value <= 40 Then
                check = True
            End If
        End If
        Return check
    End Function

    ''' <summary>
    ''' The allowed range depends on device_cat: 0 to 18.6 for the EX3200 models, 0 to 30 for the
    ''' EX2200 models. Any other model always returns False.
    ''' </summary>
    Private Function maxpowerwatt_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim check As Boolean = False

        If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
            ' AndAlso keeps the numeric comparison from running on non-numeric text; decimals such
            ' as "12.5" pass IsNumeric.
            If IsNumeric(identifier_value) AndAlso (identifier_value >= 0 And identifier_value <= 18.6) Then
                check = True
            End If
        ElseIf device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
            If IsNumeric(identifier_value) AndAlso (identifier_value >= 0 And identifier_value <= 30) Then
                check = True
            End If
        End If
        Return check
    End Function


    ''' <summary>
    ''' True only for a non-empty string made up entirely of ASCII digits.
    ''' </summary>
    Private Function number_check(ByVal identifier_value As String) As Boolean
        Dim return_value As Boolean
        Dim x_num As String
        Dim test_string As String
        Dim char_val As String
        test_string = identifier_value
        For i = 1 To Len(identifier_value)
            char_val = Strings.Left(test_string, 1)
            ' The character code is stored in a String and converted back to a number for the
            ' range test, e.g. "7" gives 55.
            x_num = Asc(char_val)
            If x_num >= 48 And x_num <= 57 Then
                return_value = True
            Else
                return_value = False
                Exit For
            End If
            test_string = Strings.Right(test_string, Len(test_string) - 1)
        Next
        ' For an empty string the loop never runs and the default False is returned.
        Return return_value
    End Function


    ''' <summary>
    ''' Returns the Boolean in the third column of the MPLS_det_pmt row for this interface on the
    ''' current device. It returns False when there is no such row.
    ''' </summary>
    Private Function mpls_familyenabledoninterface(ByVal strtmpintname As String) As Boolean
        Dim strtmpTFFmily As Boolean
        Dim tobjcmd As OleDbCommand
        Dim tobjdtr As OleDbDataReader
        Dim intdevnum As Integer

        tobjcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tobjcmd.Parameters.AddWithValue("@dev_name", system_device)
        tobjdtr = tobjcmd.ExecuteReader

        ' If the device name is not found, intdevnum stays 0 and the following lookup uses device
        ' 0.
        If tobjdtr.HasRows Then
            tobjdtr.Read()
            intdevnum = tobjdtr(0)
        End If
        tobjdtr.Close()

        tobjcmd = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", con)
        tobjcmd.Parameters.AddWithValue("@interface_name", strtmpintname)
        tobjdtr = tobjcmd.ExecuteReader
        If tobjdtr.HasRows Then
            tobjdtr.Read()
            strtmpTFFmily = CBool(tobjdtr(2))
        End If
        tobjdtr.Close()

        If strtmpTFFmily = True Then
            mpls_familyenabledoninterface = True
        Else
            mpls_familyenabledoninterface = False
        End If

    End Function

    ''' <summary>
    ''' Checks every address in all_paths except the last element, stopping at the first interface
    ''' whose device fails checkmplsenabledonthedevice.
    ''' </summary>
    Private Function mplsenabled_forallpaths() As Boolean
        Dim cmd As OleDbCommand
        Dim dev_no, i As Integer
        Dim dtrRes As OleDbDataReader
        Dim interface_name As String
        Dim pathbool As Boolean = False

        ' UBound - 1 excludes the final entry, so a one-element all_paths runs no iterations and
        ' returns False.
        For i = 0 To UBound(all_paths) - 1

            cmd = New OleDbCommand("select interface_name,dev_num from interface_details_pmt where interface_ip=?", con)
            cmd.Parameters.AddWithValue("@interface_ip", all_paths(i))
            dtrRes = cmd.ExecuteReader

            ' Addresses not found in interface_details_pmt are skipped without changing pathbool.
            ' The result is True only if at least one address was found and every found one
            ' passed.
            If dtrRes.HasRows Then
                dtrRes.Read()
                interface_name = dtrRes(0)
                dev_no = dtrRes(1)
                If checkmplsenabledonthedevice(dev_no, interface_name) = True Then
                    pathbool = True
                Else
                    pathbool = False
                    dtrRes.Close()
                    Exit For

                End If

            End If
            dtrRes.Close()
        Next

        Return pathbool
    End Function

    ''' <summary>
    ''' Decides whether two OSPF interfaces can form an adjacency, given their addresses and names.
    ''' Both must use protocol "o". They pass if they are in the same area; otherwise both areas
    ''' must be connected to the backbone and their area types must fit the allowed combinations.
    ''' </summary>
    Private Function ospf_area_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dtrRes As OleDbDataReader
        Dim intDevNum, intDevNum_next, intArea, intAreaVal_next As Integer
        Dim strIntProtocol, strCon_next As String
        Dim blnOSPFEnabled As Boolean

        strIntProtocol = ""
        strCon_next = ""
        blnOSPFEnabled = False

        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dtrRes = cmd.ExecuteReader
        dtrRes.Read()
        intDevNum = dtrRes("dev_num")
        dtrRes.Close()

        cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_ip", strIp)
        dtrRes = cmd.ExecuteReader
        ' Read is not checked, so both addresses must exist in interface_details_pmt or reading
        ' interface_protocol throws.
        dtrRes.Read()
        If dtrRes("interface_protocol") = "o" Then
            blnOSPFEnabled = True
            ' The address's own dev_num replaces the value looked up from system_device, so the
            ' area queries use the device that actually owns the interface.
            intDevNum = dtrRes("dev_num")
        End If
        dtrRes.Close()
        If Not blnOSPFEnabled Then
            Return False
        End If

        blnOSPFEnabled = False
        cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_ip", strNxtHopIP)
        dtrRes = cmd.ExecuteReader
        dtrRes.Read()
        If dtrRes("interface_protocol") = "o" Then
            blnOSPFEnabled = True
            intDevNum_next = dtrRes("dev_num")
        End If
        dtrRes.Close()
        If Not blnOSPFEnabled Then
            Return False
        End If
        blnOSPFEnabled = False

        cmd = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & intDevNum & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_name", strIFace)
        dtrRes = cmd.ExecuteReader
        ' An interface with no area row keeps area 0 and an empty type, and the empty type can
        ' never satisfy the type test below.
        If dtrRes.HasRows Then
            dtrRes.Read()
            intArea = dtrRes(0)
            strIntProtocol = dtrRes(1)
        End If
        dtrRes.Close()
        cmd = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & intDevNum_next & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_name", strNxtIFace)
        dtrRes = cmd.ExecuteReader
        If dtrRes.HasRows Then
            dtrRes.Read()
            intAreaVal_next = dtrRes(0)
            strCon_next = dtrRes(1)
        End If
        dtrRes.Close()

        ' Matching area numbers are enough, so the backbone and type checks only apply across
        ' different areas.
        If intArea = intAreaVal_next Then
            blnOSPFEnabled = True
        Else
            ' The local area must have con_to_backbone True; if it is False the method falls
            ' through and returns False.
            cmd = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = " & intDevNum & " and area_num = " & intArea, con)
            dtrRes = cmd.ExecuteReader
            dtrRes.Read()
            If dtrRes("con_to_backbone") = False Then
                dtrRes.Close()
            Else
                dtrRes.Close()
                cmd = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = " & intDevNum_next & " and area_num = " & intAreaVal_next & "  ", con)
                dtrRes = cmd.ExecuteReader
                dtrRes.Read()
                ' The neighbour's area must also be connected to the backbone, otherwise the
                ' method returns False before the area types are compared.
                If dtrRes("con_to_backbone") = True Then
                    blnOSPFEnabled = True
                    dtrRes.Close()
                End If
                dtrRes.Close()
                If Not blnOSPFEnabled Then
                    Return False
                End If
                blnOSPFEnabled = False

                ' The local area type must be "D" or "S", and the neighbour's may additionally be
                ' "T"; any other pairing rejects the adjacency.
                If (strIntProtocol = "D" Or strIntProtocol = "S") And (strCon_next = "D" Or strCon_next = "S" Or strCon_next = "T") Then
                    blnOSPFEnabled = True
                End If
            End If
        End If
        Return blnOSPFEnabled

    End Function

    ''' <summary>
    ''' The simpler form of the area check: both addresses must belong to OSPF interfaces, and their
    ''' interfaces must have the same area number. Backbone links and area types are not considered.
    ''' </summary>
    Private Function ospf_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dtrRes As OleDbDataReader
        Dim intDevNum, intDevNum_next, intArea, intAreaVal_next As Integer
        Dim blnOSPFEnabled As Boolean = False

        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dtrRes = cmd.ExecuteReader
        dtrRes.Read()
        intDevNum = dtrRes("dev_num")
        dtrRes.Close()

        cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_ip", strIp)
        dtrRes = cmd.ExecuteReader
        ' As in the area-type check, both addresses must have rows in interface_details_pmt
        ' because Read is not checked.
        dtrRes.Read()
        If dtrRes("interface_protocol") = "o" Then
            blnOSPFEnabled = True
            intDevNum = dtrRes("dev_num")
        End If
        dtrRes.Close()
        If Not blnOSPFEnabled Then
            Return False
        End If

        blnOSPFEnabled = False
        cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_ip", strNxtHopIP)
        dtrRes = cmd.ExecuteReader
        dtrRes.Read()
        If dtrRes("interface_protocol") = "o" Then
            blnOSPFEnabled = True
            intDevNum_next = dtrRes("dev_num")
        End If
        dtrRes.Close()
        If Not blnOSPFEnabled Then
            Return False
        End If
        blnOSPFEnabled = False

        cmd = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & intDevNum & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_name", strIFace)
        dtrRes = cmd.ExecuteReader
        If dtrRes.HasRows Then
            dtrRes.Read()
            intArea = dtrRes(0)
        End If
        dtrRes.Close()
        cmd = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & intDevNum_next & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_name", strNxtIFace)
        dtrRes = cmd.ExecuteReader
        If dtrRes.HasRows Then
            dtrRes.Read()
            intAreaVal_next = dtrRes(0)
        End If
        dtrRes.Close()

        ' Interfaces with no area rows both keep 0. For example, two OSPF interfaces missing from
        ' ospf_interfaces_pmt compare equal and return True.
        If intArea = intAreaVal_next Then
            blnOSPFEnabled = True
        End If
        Return blnOSPFEnabled

    End Function


End Class
