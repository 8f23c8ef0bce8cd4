' Handles console commands for a simulated switch: steps of a path search toward des_ip,
' operational and configuration mode dispatch, hostname assignment, and ping, telnet and
' traceroute checks. The path helpers add a device's usable interface IPs to the shared IpAddress
' candidate array, or backtrack by dropping the top candidate and cutting path, and hand the top
' index back to the caller. Command handlers read the shared commands array, which a check
' function fills before dispatch, and report through cmd_status, cmd_banner and cli_prompt. Output
' is written by replacing all of txtconsole with its text plus new lines, then queuing Backspace
' and End keystrokes. Ping, telnet and traceroute map a hostname to IPs through
' user_System_devices_map and try each IP with a route_ function until one returns True.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns "result#k" because k is passed ByVal, so the caller must split the string to get the
    ''' new top index. With l &gt; 0 it adds candidates; with l = 0 it tests for arrival or
    ''' backtracks; with negative l it returns "False#k" unchanged.
    ''' </summary>
    Private Function condfor_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal k As Integer) As String
        Dim cmdpathdev_int_ip As OleDbCommand
        Dim drpathdev_int_ip As OleDbDataReader
        Dim i_p As Integer, j_p As Integer, k_p As Integer
        Dim nexthop_ip2 As String
        Dim strNxtIFaceName2 As String
        Dim ip_used_check As Boolean
        Dim str As String = ""
        Dim result1 As Boolean = False
        Dim ospf As Boolean
        Dim ip_used_flag As Boolean
        ospf = False

        If l > 0 Then

            ' Loads every interface of the next-hop device, so each one can be judged as the next
            ' step of the path.
            cmdpathdev_int_ip = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
            cmdpathdev_int_ip.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            drpathdev_int_ip = cmdpathdev_int_ip.ExecuteReader()
            ' Grows IpAddress by l slots and starts writing just past the old end. Example: UBound
            ' 4 and l = 3 give k_p = 7 and j_p = 5, so new candidates go to slots 5, 6 and 7.
            k_p = l + UBound(IpAddress)
            j_p = UBound(IpAddress) + 1
            ReDim Preserve IpAddress(k_p)

            Do While drpathdev_int_ip.Read()
                ' Reset for each row, so a down interface on one row cannot count as up on a later
                ' row.
                ip_used_flag = False
                If drpathdev_int_ip(1) <> "" And drpathdev_int_ip(1) <> "UA" Then
                    nexthop_ip2 = drpathdev_int_ip(1)
                    strNxtIFaceName2 = drpathdev_int_ip(3)
                    ip_used_flag = interfaceup_check(nexthop_ip2)
                    ' Without OSPF on the source interface any up interface passes; with "o" the
                    ' pair must also pass the area check.
                    ospf = True
                    If strSrcIFaceProt = "o" Then
                        ospf = False
                        ospf = ospf_area_cond_check(nexthop_ip1, nexthop_ip2, strNxtIFaceName, strNxtIFaceName2)
                    End If
                End If

                ' A candidate must not be the IP just arrived on, must hold a real address, must
                ' be up, and must pass the OSPF rule.
                If drpathdev_int_ip(1) <> nexthop_ip1 And (drpathdev_int_ip(1) <> "UA" And drpathdev_int_ip(1) <> "") And StrComp(drpathdev_int_ip(1), "Unassigned", CompareMethod.Text) <> 0 And ip_used_flag = True And ospf = True Then
                    ip_used_check = False
                    ' Skips IPs already in used_ip, so no address is visited twice in the search.
                    For i_p = 0 To UBound(used_ip)
                        If drpathdev_int_ip(1) = used_ip(i_p) Then
                            ip_used_check = True
                            Exit For
                        End If
                    Next i_p
                    If ip_used_check = False Then
                        IpAddress(j_p) = drpathdev_int_ip(1)
                        j_p = j_p + 1
                    End If
                End If
            Loop
            drpathdev_int_ip.Close()
            ' k becomes the index of the last candidate added. If none qualified it is the old
            ' UBound, so in the example above k = 4 if no rows pass and k = 6 if two do.
            k = j_p - 1
        ElseIf l = 0 Then

            ip_used_flag = False
            nexthop_ip2 = nexthop_ip1
            If nexthop_ip2 <> "" And nexthop_ip2 <> "UA" Then
                ip_used_flag = interfaceup_check(nexthop_ip2)
            End If
            ' Success needs the hop IP to be the destination and its interface to be up; the
            ' returned k is unchanged.
            If nexthop_ip1 = des_ip And ip_used_flag = True Then
                result1 = True
                str = result1 & "#" & k
                Return str
            Else
                Dim ip_temp As String
                ' Backtrack: drop the top candidate and cut path just before that IP. A match at
                ' index 0 leaves one empty slot.
                ip_temp = IpAddress(k)
                ' Drops the top candidate; the decremented value reaches the caller only through
                ' the returned string.
                k = k - 1
                For l_p = 0 To UBound(path)
                    If path(l_p) = ip_temp Then
                        If l_p = 0 Then
                            ReDim path(0)
                        Else
                            ReDim Preserve path(l_p - 1)
                        End If
                        Exit For
                    End If
                Next l_p
            End If
        End If
        ' Reached after adding candidates or after backtracking, so result1 is False here and only
        ' k tells the caller what changed.
        str = result1 & "#" & k
        Return str
    End Function

    ''' <summary>
    ''' Same test as the l = 0 branch of condfor_l1, but returns only the Boolean. The decrement of
    ''' k is lost to the caller, so truncating path is its only lasting effect.
    ''' </summary>
    Private Function condfor_liszero(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal k As Integer) As Boolean
        Dim ip_used_flag As Boolean
        Dim result1 As Boolean = False
        Dim nexthop_ip2 As String

        ip_used_flag = False
        nexthop_ip2 = nexthop_ip1
        If nexthop_ip2 <> "" And nexthop_ip2 <> "UA" Then
            ip_used_flag = interfaceup_check(nexthop_ip2)
        End If
        ' Returns True without touching path when the destination is reached on an up interface.
        If nexthop_ip1 = des_ip And ip_used_flag = True Then
            result1 = True
            Return result1
        Else
            Dim ip_temp As String
            ip_temp = IpAddress(k)
            k = k - 1
            ' Cuts path just before the first occurrence of the dropped candidate. Example: path
            ' {A, B, C} with B on top leaves {A}.
            For l = 0 To UBound(path)
                If path(l) = ip_temp Then
                    If l = 0 Then
                        ReDim path(0)
                    Else
                        ReDim Preserve path(l - 1)
                    End If
                    Exit For
                End If
            Next l
            Return result1
        End If

    End Function

    ''' <summary>
    ''' Appends the reply to the console by replacing the whole text with itself plus new lines.
    ''' Which lines appear depends on whether cmd_status and cmd_banner are set and on the command
    ''' typed.
    ''' </summary>
    Private Sub condfor_pingandtelnetdisplay_false(ByVal command_typed As String)
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        If cmd_status <> "" Then
            ' For delete no prompt follows the status, and del_response is set instead.
            If cmd_banner = "" Then
                If command_typed = "delete" Then
                    With txtconsole
                        .SelectedText = txtconsole.Text & vbCrLf & cmd_status
                        del_response = True
                    End With
                Else
                    With txtconsole
                        .SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cli_prompt
                    End With
                End If
            Else
                If command_typed = "delete" Then
                    del_response = True
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
                ElseIf command_typed = "yes" Or command_typed = "no" Then
                    With txtconsole
                        .SelectedText = txtconsole.Text & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                    End With
                Else
                    With txtconsole
                        .SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                    End With
                End If
            End If
            ' Cleared so the same message is not shown again after the next command.
            cmd_status = ""
        Else
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
            Else
                With txtconsole
                    .SelectedText = txtconsole.Text & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                End With
            End If
        End If
        ' The keystrokes are queued to the active window and act after this method returns; End
        ' moves the caret to the end of the console.
        not_bkspace = True
        SendKeys.Send("{BACKSPACE}")
        SendKeys.Send("{END}")
    End Sub

    ''' <summary>
    ''' Configuration mode dispatch. It switches on commands(0), which configmode_topcheck is
    ''' expected to fill, not on the raw first word. An unmatched keyword does nothing here.
    ''' </summary>
    Private Sub condfor_promptis_hash(ByVal command_typed As String)
        Dim str() As String
        str = Split(command_typed, " ")
        If UBound(str) >= 0 Then
            If configmode_topcheck(str(0)) Then
                Select Case commands(0)
                    Case "edit"
                        edit_check(command_typed)
                    Case "set"
                        set_check(command_typed)
                    Case "top"
                        top_check(command_typed)
                    Case "run"
                        run_check(command_typed)
                    Case "commit"
                        commit_check(command_typed)
                    Case "delete"
                        delete_check(command_typed)
                    Case "rollback"
                        roolback_check(command_typed)
                    Case "save"
                        save_check(command_typed)
                    Case "load"
                        load_check(command_typed)
                    Case "rename"
                        rename_check(command_typed)
                    Case "annotate"
                        annotate_check(command_typed)
                    Case "show"
                        show_check(command_typed)
                    Case "exit", "quit"
                        exit_quit_check(command_typed)
                    Case "up"
                        up_check(command_typed)
                End Select
            ElseIf command_typed = "configure" And cmd_status = "" Then
                cmd_status = "Command not supported in this mode"
            ElseIf cmd_status = "" Then
                cmd_status = "Command not Supported"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Operational mode: only quit and configure are acted on here. Any other valid command leaves
    ''' the console untouched.
    ''' </summary>
    Private Sub condfor_promptisnot_hash(ByVal command_typed As String)
        ''******** Operational Mode for junose *********
        mode = "om"

        If command_typed <> "" Then
            ' statementpath_check validates the text and fills commands; on failure nothing more
            ' is done.
            If Not statementpath_check(command_typed) Then
                Exit Sub
            End If
            command_typed = commands(0)
            ' Rebuilds the command from the tokens up to the first empty one, with single spaces.
            ' Example: "configure", "" gives "configure".
            For i = 1 To UBound(commands)
                If commands(i) = "" Then
                    Exit For
                End If
                command_typed = command_typed & " " & commands(i)
            Next i
            command_typed = Trim(command_typed)
            If command_typed = "quit" Then
                ' Leaving a telnet session restores the originating device and the ">" prompt, and
                ' deletes its login row from userlogin_info. Outside telnet the console is reset
                ' to the bare prompt.
                If telnet_session Then
                    Dim temp_command As OleDbCommand
                    telnet_session = False
                    user_device = tel_from_use_dev
                    system_device = tel_from_sys_dev
                    user_host = "user@" & user_device
                    prompt = ">"
                    cli_prompt = user_host & prompt
                    cmd_status = "Connection closed."
                    temp_command = New OleDbCommand("delete from userlogin_info where user_name=?", con)
                    temp_command.Parameters.AddWithValue("?", If(tel_from_sys_dev, ""))
                    temp_command.ExecuteNonQuery()
                Else
                    txtconsole.Text = cli_prompt
                    SendKeys.Send("{BACKSPACE}")
                    SendKeys.Send("{END}")
                End If
            ElseIf StrComp(command_typed, "configure", CompareMethod.Text) = 0 And prompt = ">" Then
                prompt = "#"
                cli_prompt = user_host & prompt
                mode = "cm"
                cmd_status = "Entering into Configuration Mode"
                ' The banner stays set after this method, so later replies in configuration mode
                ' show it.
                cmd_banner = "[edit]"
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                cmd_status = ""
                not_bkspace = True
                SendKeys.Send("{BACKSPACE}")
                SendKeys.Send("{END}")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the current device the hostname tmpdevmap. The map holds 3 rows: column 0 is the
    ''' system device and column 1 its user hostname.
    ''' </summary>
    Private Sub condto_assignhostname(ByVal tmpdevmap As String)
        Dim n As Integer = 0
        Dim strBootFileName As String
        Dim strConfigFile1 As String
        Do While n < 3
            ' A clash only counts when another system device holds the name; giving a device its
            ' own name again goes on to the rename step.
            If user_System_devices_map(n, 1) = tmpdevmap And user_System_devices_map(n, 0) <> system_device Then

                cmd_status = "Hostname already assigned"
                Dim strConfigFile As String = ""

                strBootFileName = gstrpath & "\jconfig_buf.jcf"
                If File.Exists(strBootFileName) Then
                    ''Load Boot file
                    Dim srBootFile As StreamReader = New StreamReader(strBootFileName)
                    ' Reads line by line and adds CRLF after each, so the copy always ends with a
                    ' line break even if the source did not.
                    Do While srBootFile.Peek <> -1
                        strConfigFile = strConfigFile & (srBootFile.ReadLine() + vbCrLf)
                    Loop
                    srBootFile.Close()
                End If

                strConfigFile1 = gstrpath & "\jconfig_tmp.jcf"
                ' Both copies are written only when the buffer file exists, so a missing buffer
                ' leaves the temp files as they were.
                If File.Exists(strBootFileName) Then
                    Dim swBootFile As StreamWriter = New StreamWriter(strConfigFile1)
                    swBootFile.Write(strConfigFile)
                    swBootFile.Close()
                End If

                Dim strConfigFile2 As String = gstrpath & "\jconfig_tmp1.jcf"
                If File.Exists(strBootFileName) Then
                    Dim swBootFile As StreamWriter = New StreamWriter(strConfigFile2)
                    swBootFile.Write(strConfigFile)
                    swBootFile.Close()
                End If

                ' Clearing statementpathcheck tells later steps that the statement failed.
                statementpathcheck = False
                Return
            End If
            n = n + 1
        Loop

        n = 0
        Do While n < 3
            ' Renames the row whose hostname matches the current user device; if no row matches,
            ' nothing changes.
            If user_System_devices_map(n, 1) = user_device Then

                user_System_devices_map(n, 1) = tmpdevmap
                user_device = user_System_devices_map(n, 1)
                ' During telnet the prompt is not rebuilt from the new name.
                If Not telnet_session Then
                    user_host = "user@" & user_device
                    cli_prompt = user_host & prompt
                End If

                Exit Do
            End If
            n = n + 1
        Loop
    End Sub

    ''' <summary>
    ''' Resolves the ping target, tries routes, and sets cmd_status to a failure or success reply.
    ''' "ping mpls ip X" takes its target from commands(3), other forms from commands(1).
    ''' </summary>
    Private Sub condto_check_pingcommand()
        Dim dr_dev As OleDbCommand
        Dim dev_name2 As OleDbDataReader
        Dim host_name As String = ""
        Dim ip() As String
        Dim count As Integer
        Dim i As Integer
        Dim result As Boolean

        ping_res_display = False
        result = False
        des_ip = ""

        If ping_host Then
            Dim strpingcmd As String = ""
            ' The device count bounds the map scan, so only the first count rows are searched.
            dr_dev = New OleDbCommand("select count(dev_name) from dev_names", con)
            dev_name2 = dr_dev.ExecuteReader()
            count = 0
            If dev_name2.HasRows Then
                dev_name2.Read()
                count = CInt(dev_name2(0))
            End If
            dev_name2.Close()
            If commands(1) = "mpls" And commands(2) = "ip" Then
                strpingcmd = commands(3)
            Else
                strpingcmd = commands(1)
            End If
            For l_p = 0 To count - 1
                If user_System_devices_map(l_p, 1) = strpingcmd Then
                    host_name = user_System_devices_map(l_p, 0)
                    Exit For
                End If
            Next
            If host_name <> "" Then
                ip = find_host_ips(host_name)
                ' Starts at index 1, so element 0 of the array from find_host_ips is never tried;
                ' stops at the first IP that route_ping accepts.
                For i = 1 To UBound(ip)
                    des_ip = ip(i)
                    result = route_ping()
                    If result Then
                        Exit For
                    End If
                Next i
            End If
        Else
            If commands(1) = "mpls" And commands(2) = "ip" Then
                des_ip = commands(3)
            Else
                des_ip = commands(1)
            End If
            result = route_ping()
        End If
        If Not result Then
            ' des_ip is empty when the hostname was not found or had no IPs tried, so the typed
            ' target is shown instead.
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & If(commands(1) = "mpls" And commands(2) = "ip", commands(3), commands(1)) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        ElseIf commands(1) = "mpls" And commands(2) = "ip" Then
            ' An MPLS ping also needs MPLS on every path; otherwise it reports as unreachable even
            ' though the route exists.
            If mplsenabled_forallpaths() Then
                cmd_status = "PING " & des_ip & ":  56 data bytes" & vbCrLf & "Sending UDP echo requests for LDP IPv4 prefix, timeout = 2 sec" & vbCrLf & "!!!!!" & vbCrLf & "Success rate = 100% (5/5), round-trip min/avg/max = 4294967295/4/0 ms"
            ElseIf des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(3) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If

        Else
            cmd_status = "PING " & des_ip & ":  56 data bytes"
            ' One reply line is owed, and condfor_pingandtelnetdisplay brings the count back to 0.
            tel_dot_num = 1
            ping_res_display = True
            condfor_pingandtelnetdisplay()
        End If
    End Sub

    ''' <summary>
    ''' Appends one reply line: a ping echo or the telnet connect message. It clears cmd_status
    ''' afterwards; no prompt is added.
    ''' </summary>
    Private Sub condfor_pingandtelnetdisplay()
        Dim str As String
        If ping_res_display Then
            cmd_status = "64 bytes from " & des_ip & " :  icmp_seq=0 ttl=253 time=1.028 ms"
            ' Ping mode also clears des_ip, so the target must be read before this call.
            tel_dot_num = tel_dot_num - 1
            des_ip = ""
        ElseIf telnet_res_display Then
            ' Marks the session as open and clears the display flag, so the next call does not
            ' repeat the connect message.
            telnet_session = True
            cmd_status = "Connected to " & user_device & "."
            telnet_res_display = False
        End If
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        ' Selecting all first makes SelectedText the full console text, which is then replaced by
        ' itself plus the new line.
        str = txtconsole.SelectedText
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        If telnet_res_display Then
            txtconsole.SelectedText = str & cmd_status
        Else
            txtconsole.SelectedText = str & vbCrLf & cmd_status
            cmd_status = ""
        End If

    End Sub

    ''' <summary>
    ''' Same target lookup as ping, without the mpls form. route_telnet is given the typed name as
    ''' well as des_ip.
    ''' </summary>
    Private Sub condto_check_telnetcommand()
        Dim result As Boolean
        telnet_res_display = False
        des_ip = ""
        If ping_host Then
            Dim dr_dev As OleDbCommand
            Dim dev_name2 As OleDbDataReader
            Dim host_name As String = ""
            Dim ip() As String
            Dim count As Integer
            Dim i As Integer

            dr_dev = New OleDbCommand("select count(dev_name) from dev_names", con)
            dev_name2 = dr_dev.ExecuteReader()
            count = 0
            If dev_name2.HasRows Then
                dev_name2.Read()
                count = CInt(dev_name2(0))
            End If
            dev_name2.Close()
            For l_p = 0 To count - 1
                If user_System_devices_map(l_p, 1) = commands(1) Then
                    host_name = user_System_devices_map(l_p, 0)
                    Exit For
                End If
            Next
            If host_name <> "" Then
                ip = find_host_ips(host_name)
                ' Index 0 is skipped as in the ping check; the first IP accepted by route_telnet
                ' wins.
                For i = 1 To UBound(ip)
                    des_ip = ip(i)
                    result = route_telnet(commands(1))
                    If result Then
                        Exit For
                    End If
                Next i
            End If
        Else
            des_ip = commands(1)
            result = route_telnet(commands(1))
        End If

        If Not result Then
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        Else
            cmd_status = "Trying " & des_ip
            telnet_res_display = True
            tel_dot_num = 0
            ' Rnd is below 1, so tel_dot_max is 1 to 5. Example: Rnd 0.99 gives Int(5.95) = 5.
            tel_dot_max = Int((5 * Rnd()) + 1)
            condfor_pingandtelnetdisplay()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as ping, testing each IP with route_trace. Only a failure sets cmd_status here;
    ''' on success this method writes nothing.
    ''' </summary>
    Private Sub condto_check_traceroutecommand()
        Dim dr_dev As OleDbCommand
        Dim dev_name2 As OleDbDataReader
        Dim host_name As String = ""
        Dim result As Boolean = False
        des_ip = ""

        If ping_host Then
            Dim count As Integer
            Dim i As Integer
            Dim strpingcmd As String
            Dim ip() As String

            dr_dev = New OleDbCommand("select count(dev_name) from dev_names", con)
            dev_name2 = dr_dev.ExecuteReader()
            count = 0
            If dev_name2.HasRows Then
                dev_name2.Read()
                count = CInt(dev_name2(0))
            End If
            dev_name2.Close()
            If commands(1) = "mpls" And commands(2) = "ip" Then
                strpingcmd = commands(3)
            Else
                strpingcmd = commands(1)
            End If
            For l_p = 0 To count - 1
                If user_System_devices_map(l_p, 1) = strpingcmd Then
                    host_name = user_System_devices_map(l_p, 0)
                    Exit For
                End If
            Next
            If host_name <> "" Then
                ip = find_host_ips(host_name)
                ' Index 0 is skipped again; des_ip keeps the last IP tried, which the failure
                ' message shows.
                For i = 1 To UBound(ip)
                    des_ip = ip(i)
                    result = route_trace(des_ip)
                    If result Then
                        Exit For
                    End If
                Next i
            End If
        Else
            If commands(1) = "mpls" And commands(2) = "ip" Then
                des_ip = commands(3)
            Else
                des_ip = commands(1)
            End If
            result = route_trace(des_ip)
        End If
        If Not result Then
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & If(commands(1) = "mpls" And commands(2) = "ip", commands(3), commands(1)) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        End If
    End Sub

End Class
