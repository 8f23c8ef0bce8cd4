' Handles the simulated console's Enter and Ctrl+C keys and runs a hop-by-hop path search from
' source addresses toward des_ip, using interface rows read through the shared OleDb connection
' con, which must already be open. path_find_dynamic fills the shared path and used_ip arrays. It
' ends either by calling calculate_path or by handing the walk to condfor_l. procfor_keyascii13
' reads the last console line and dispatches it by prompt: "#" goes to the configuration-mode
' handler, while ">" handles quit and configure itself. Both key handlers write to cmd_status,
' cli_prompt and txtconsole, which proctodisp_resintextbox and the other console routines also
' use.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    Public Sub path_find_dynamic()
        Dim out_int_ip As String, next_dev As String
        Dim used_length As Integer, src_ip_count As Integer
        Dim i, j, k, z, des_dev_index As Integer, otherip_dev As Boolean
        Dim export_checker As Boolean, import_checker As Boolean, int_status As Boolean
        Dim passiveipcheck_condfor_pingsuccess As Boolean, checklooporipaddress As Boolean
        Dim sproto As String, conds As Boolean, out_int_name As String, in_int_name As String
        Dim x_in As String

        out_int_ip = "" : out_int_name = "" : next_dev = "" : in_int_name = "" : x_in = ""
        ' Resets both arrays to a single empty slot, so each search starts from scratch.
        path = New String(0) {} : used_ip = New String(0) {}

        ' A count of zero skips the search and reports only the uncommitted-configuration status.
        src_ip_count = functo_ret_srcipaddress()
        If src_ip_count > 0 Then
            Dim lp = UBound(src_ipaddress)
            For k = 0 To lp
                Dim ips = src_ipaddress(k)

                sproto = "" : sproto = functo_retsourceprotocol(ips)

                ' path is cut back to one slot for every source, while used_ip keeps the addresses
                ' already visited across sources.
                i = 0 : otherip_dev = False : ReDim Preserve used_ip(used_length) : ReDim path(i)
                Dim lp2 = UBound(used_ip)
                ' A source already in used_ip sets otherip_dev, so no row is read and out_int_ip
                ' stays "". That blocks every hop check below for this source.
                For j = 0 To lp2
                    If ips = used_ip(j) Then
                        otherip_dev = True : Exit For
                    End If
                Next

                out_int_ip = "" : out_int_name = "" : next_dev = "" : in_int_name = "" : x_in = ""
                If Not otherip_dev Then
                    used_ip(used_length) = ips : path(i) = ips
                    ' Only interfaces whose int_status is true match. The row's next_interface_ip
                    ' becomes the hop address, and interface_group lands in out_int_name.
                    Dim command = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," _
                            + "interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev," _
                            + "interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt" _
                            + " ON dev_names.dev_num = interface_details_pmt.dev_num" _
                            + " where interface_details_pmt.interface_ip = ? and interface_details_pmt.int_status = true", con)
                    command.Parameters.AddWithValue("?", ips)
                    Dim reader = command.ExecuteReader : out_int_name = ""
                    ' Only the first matching row is used. With no row, every field stays "" and
                    ' this source yields no hop.
                    If reader.HasRows Then
                        reader.Read()
                        next_dev = reader(3)
                        out_int_ip = reader(2) : out_int_name = reader(6)
                        in_int_name = reader(4) : x_in = reader(7)
                    End If
                    reader.Close()
                End If

                int_status = False
                ' "UA", "NA" and "" all mean no usable next hop, so the status and subnet checks
                ' run only for a real address.
                If (out_int_ip <> "UA") And (out_int_ip <> "") And (out_int_ip <> "NA") Then
                    int_status = interfaceup_check(out_int_ip)
                    conds = route_subnetcal(out_int_ip)
                End If

                ' A hop that leads back to any source address is treated as a loop and rejected.
                checklooporipaddress = False
                Dim lp3 = UBound(src_ipaddress)
                For z = 0 To lp3
                    If out_int_ip = src_ipaddress(z) Then
                        checklooporipaddress = True : Exit For
                    End If
                Next

                ' Import, export and OSPF checks apply only when the source protocol is "r" or
                ' "o". For any other protocol they stay True and do not block the hop.
                import_checker = True
                If sproto = "r" Then
                    import_checker = False
                    If out_int_name <> "" Then
                        import_checker = import_check(in_int_name)
                    End If
                End If

                export_checker = True
                If sproto = "r" Then
                    export_checker = False
                    If (out_int_ip <> "UA") And (out_int_ip <> "") And (out_int_ip <> "NA") Then
                        export_checker = export_check(out_int_ip, next_dev)
                    End If
                End If

                passiveipcheck_condfor_pingsuccess = True
                If sproto = "o" Then
                    passiveipcheck_condfor_pingsuccess = False
                    If (out_int_ip <> "UA") And (out_int_ip <> "") And (out_int_ip <> "NA") Then
                        passiveipcheck_condfor_pingsuccess = ospf_cond_check(ips, out_int_ip, in_int_name, x_in)
                    End If
                End If

                ' Every gate must pass before the hop is recorded. For example, an "r" source
                ' whose export_check fails adds nothing to path.
                If (out_int_ip <> "UA") And (out_int_ip <> "") And (out_int_ip <> "NA") And (checklooporipaddress = False) _
                                      And conds = True And int_status = True And import_checker = True And export_checker = True _
                                      And passiveipcheck_condfor_pingsuccess = True Then
                    ' The hop is written to the new last slot of both arrays. Whether the callees
                    ' below change used_length or i is decided outside this method.
                    used_length = used_length + 1 : i = i + 1
                    i = i
                    ReDim Preserve used_ip(used_length) : ReDim Preserve path(i)
                    used_ip(used_length) = out_int_ip : path(i) = out_int_ip

                    ' Reaching des_ip directly ends the search here, so later sources are not
                    ' examined.
                    If out_int_ip = des_ip Then
                        calculate_path() : Exit Sub
                    End If

                    otherip_dev = fetch_otheripdet(next_dev, out_int_ip, sproto, x_in)

                    If otherip_dev = True Then
                        calculate_path() : Exit Sub
                    End If

                    ' The index returned by condtocheckfor_l is passed on with the current path
                    ' position and used count, and the walk continues from there.
                    des_dev_index = condtocheckfor_l(next_dev, out_int_ip, sproto, x_in)

                    condfor_l(next_dev, out_int_ip, sproto, x_in, des_dev_index, i, used_length)
                End If
            Next
        Else
            cmd_status = "Configuration is not committed to the database"
        End If
    End Sub

    Private Function policyname_checking_forhost(identifier As String, identifier_value As String) As Boolean
        Dim ch As Integer, chleft As String, konstr_chk As Integer, token_value() As String, totallen As Integer
        Dim i As Integer, chval As Boolean, identifier_value12 As String

        ' Appending "SPACE" before splitting on that literal guarantees an empty last token, which
        ' the loop bound excludes. For example, "ab-1SPACEx" gives "ab-1", "x" and "", and only
        ' the first two are checked.
        policyname_checking_forhost = False : identifier_value += "SPACE" : token_value = Split(identifier_value, "SPACE")

        For i = 0 To UBound(token_value) - 1
            identifier_value12 = token_value(i)
            If token_value(i) <> "" Then
                totallen = Len(token_value(i))
                ' Each character is read from the front of a shrinking copy. The scan stops at the
                ' first character that is not a digit, an ASCII letter or a hyphen, so "a_b" fails
                ' on "_".
                For ch = 1 To totallen
                    chleft = Microsoft.VisualBasic.Left(identifier_value12, 1) : konstr_chk = Asc(chleft)

                    If (konstr_chk >= 48 And konstr_chk <= 57) Or (konstr_chk >= 65 And konstr_chk <= 90) Or (konstr_chk >= 97 And konstr_chk <= 122) Or (konstr_chk = 45) Then
                        chval = True
                    Else
                        chval = False : Exit For
                    End If
                    identifier_value12 = Microsoft.VisualBasic.Right(identifier_value12, Len(identifier_value12) - 1)
                Next

                ' The result reflects the latest non-empty token checked. A token that is too long
                ' or has a bad character stops the loop with False, and input with no non-empty
                ' token also returns False.
                policyname_checking_forhost = False
                If (Len(token_value(i)) <= 255) And (chval = True) Then
                    policyname_checking_forhost = True
                Else
                    Exit For
                End If
            End If
        Next

    End Function

    Private Sub procfor_keyascii13() '13 represent Enter key
        Dim partial_command As String
        partial_command = ""

        ' Only the text after the last CrLf, the line holding the prompt and the typed text, is
        ' parsed.
        Dim rlines_obj() As String = Split(txtconsole.Text, vbCrLf)

        Dim rlines As String = rlines_obj(UBound(rlines_obj))
        ' del_response selects which of the two helpers pulls the command out of that line.
        If del_response = False Then
            partial_command = condfor_delresponsefalse(rlines)
        Else
            partial_command = condfor_delresponsetrue(rlines)
        End If

        If partial_command <> "" Then
            'to call the function written to check if customized command is typed
            condfor_commandtyped(partial_command)
        End If


        If prompt = "#" Then

            condfor_promptis_hash(partial_command)

        Else

            ' Any prompt other than "#" puts the console in operational mode.
            mode = "om"

            If partial_command <> "" Then

                If statementpath_check(partial_command) = False Then
                Else
                    ' The command is rebuilt from the shared commands array after
                    ' statementpath_check returns True. Joining stops at the first empty entry.
                    partial_command = commands(0)
                    For i As Integer = 1 To UBound(commands)
                        If commands(i) = "" Then Exit For
                        partial_command = partial_command & " " & commands(i)
                    Next

                    partial_command = Trim(partial_command)

                    If partial_command = "quit" Then
                        ' Quitting a telnet session restores the originating device and a ">"
                        ' prompt. It then deletes the userlogin_info rows keyed by
                        ' tel_from_sys_dev and falls through to display "Connection closed.".
                        If telnet_session = True Then
                            telnet_session = False : user_device = tel_from_use_dev
                            system_device = tel_from_sys_dev : user_host = "user" & "@" & user_device
                            prompt = ">" : cli_prompt = user_host & prompt : fetch_deviceused_index()
                            cmd_status = "Connection closed."
                            Dim command2 = New OleDbCommand("delete from userlogin_info where user_name=?", con)
                            command2.Parameters.AddWithValue("?", tel_from_sys_dev)
                            command2.ExecuteNonQuery()
                        Else
                            ' Outside telnet, quit only redraws the prompt and returns, so nothing
                            ' is displayed.
                            txtconsole.Text = cli_prompt
                            SendKeys.Send("{BACKSPACE}")
                            SendKeys.Send("{END}") : Exit Sub
                        End If
                    ElseIf (StrComp(partial_command, "configure", vbTextCompare) = 0) And (prompt = ">") Then
                        prompt = "#" : cli_prompt = user_host & prompt : mode = "cm"
                        cmd_status = ("Entering into Configuration Mode") : cmd_banner = ("[edit]")
                        ' Selecting the whole text and assigning SelectedText replaces the console
                        ' contents with the old text plus the status, the "[edit]" banner and the
                        ' new "#" prompt.
                        txtconsole.SelectionStart = 0
                        txtconsole.SelectionLength = Len(txtconsole.Text)
                        txtconsole.SelectedText = (txtconsole.Text + vbCrLf + cmd_status + vbCrLf + cmd_banner + vbCrLf + cli_prompt)
                        cmd_status = ""
                        ' The flag is set before the synthetic Backspace is queued. SendKeys
                        ' delivers both keys to the focused control after this method returns.
                        not_bkspace = True
                        SendKeys.Send("{BACKSPACE}") : SendKeys.Send("{END}")
                        Exit Sub
                    End If
                End If

            End If
        End If
        proctodisp_resintextbox(partial_command)
    End Sub

    ''' <summary>
    ''' Ctrl+C (ASCII 3) cancels the current output. It clears the ping display flag, the status and
    ''' the target address, then appends a fresh prompt line.
    ''' </summary>
    Private Sub procfor_keyascii3()
        ping_res_display = False : cmd_status = "" : des_ip = ""
        txtconsole.SelectionStart = 0 : txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = (txtconsole.Text + vbCrLf + cli_prompt)
    End Sub


End Class
