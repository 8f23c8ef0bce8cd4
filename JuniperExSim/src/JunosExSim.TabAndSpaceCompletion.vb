' Implements Tab and Space completion for a simulated switch console, routes a finished
' configuration command to the handler that updates the matching table or file, records typed
' commands, clears BGP rows in the OleDb database, and resets the working configuration files from
' a default. The methods share form-level state: the txtconsole text box, cli_prompt, prompt,
' cmd_banner, cmd_status, the commands word array, the connection con and the folder gstrpath.
' Completion reads the console line, builds the full hierarchy path, asks command_complete for the
' matching keyword and appends only the untyped part.
Imports System.Data.OleDb
Imports System.IO.Ports
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' intkey 9 is Tab and 32 is Space. Both run the same command resolution; they differ only in
    ''' how the console is redrawn.
    ''' </summary>
    Private Sub procfor_keyascii9and32(ByVal intkey As Integer)
        Dim originalcmdsplit() As String
        Dim Cmdsplit() As String
        Dim ConsoleCmdSplit() As String
        Dim strafterto As String
        Dim strbeforeto As String
        Dim originalcmd As String
        Dim dbcmd As String = ""
        Dim dacmdsplit() As String
        Dim lastcmdeexecuted As String
        Dim joinedcmdstring As String = ""
        Dim replacedcmd As String
        Dim strcmdstatus As String
        Dim consolelines() As String
        ' The line being typed is always the last line of the console text.
        consolelines = Split(txtconsole.Text, vbCrLf)
        lastcmdeexecuted = consolelines(UBound(consolelines))
        ' If the prompt text appears anywhere on the line, Len(cli_prompt) characters are dropped
        ' from the left. For example, a 12-character line with a 9-character prompt leaves its
        ' rightmost 3 characters.
        If InStr(lastcmdeexecuted, cli_prompt) <> 0 Then
            originalcmd = Microsoft.VisualBasic.Right(lastcmdeexecuted, Microsoft.VisualBasic.Len(lastcmdeexecuted) - Microsoft.VisualBasic.Len(cli_prompt))
        Else
            originalcmd = ""
        End If
        originalcmd = Trim(originalcmd)
        originalcmd = Trim_spaces(originalcmd)
        ' replacedcmd keeps the words exactly as typed, while originalcmd may be rewritten into a
        ' full path. replacedcmd is later used to find the last typed word and to redraw the line.
        replacedcmd = originalcmd
        ' Empty input returns with the console unchanged.
        If originalcmd = "" Then
            Exit Sub
        End If
        Cmdsplit = Split(originalcmd, " ")
        strcmdstatus = ""
        Cmdsplit = Split(originalcmd, " ")
        Dim strcmpre As String = ""
        If UBound(Cmdsplit) >= 0 Then
            strcmpre = Cmdsplit(0)
        End If
        ' The full completion path runs only when the first word resolves at level one. Otherwise
        ' the Else branch reports that first-word error.
        If Not (Cmd_Fill_Level1(strcmpre) = "Command Not Found" Or Cmd_Fill_Level1(strcmpre) = "Ambigiuos Command") Then
            ' In configuration mode, inside a hierarchy deeper than top-level [edit], the banner's
            ' path is spliced into the command.
            If UBound(Cmdsplit) >= 0 And cmd_banner <> "[edit]" Then
                If prompt = "#" Then
                    Dim str_indbcmds As String
                    Dim dbarr() As String
                    ' The first and last characters of the banner are removed. "[edit interfaces
                    ' ge-0/0/0]" becomes "edit interfaces ge-0/0/0"; after splitting, dbarr(0) is
                    ' skipped and joinedcmdstring becomes "interfaces ge-0/0/0".
                    str_indbcmds = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
                    str_indbcmds = Microsoft.VisualBasic.Right(str_indbcmds, Len(str_indbcmds) - 1)
                    dbarr = Split(str_indbcmds)
                    If UBound(dbarr) > 0 Then
                        joinedcmdstring = dbarr(1)
                        For i As Integer = 2 To UBound(dbarr)
                            joinedcmdstring = joinedcmdstring + " " + dbarr(i)
                        Next i
                    End If
                    If UBound(Cmdsplit) >= 0 Then
                        If joinedcmdstring <> "" Then
                            originalcmd = joinedcmdstring
                            For i As Integer = 1 To UBound(Cmdsplit)
                                originalcmd = originalcmd + " " + Cmdsplit(i)
                            Next i
                        Else
                            originalcmd = Cmdsplit(1)
                            For i As Integer = 2 To UBound(Cmdsplit)
                                originalcmd = originalcmd + " " + Cmdsplit(i)
                            Next i
                        End If

                    End If
                    originalcmd = Cmdsplit(0) + " " + originalcmd
                End If
            End If
            ' A space is appended so that a trailing "to" still matches " to ".
            If InStr(originalcmd & " ", " to ") <> 0 Then
                Dim tosplit() As String = Split(originalcmd & " ", " to ")
                strbeforeto = tosplit(0)
                strbeforeto = Trim(strbeforeto)
                originalcmdsplit = Split(strbeforeto, " ")
                strafterto = tosplit(1)
                strafterto = Trim(strafterto)
                ConsoleCmdSplit = Split(strafterto, " ")
                ' When a single word follows "to", the command is rebuilt from the words before
                ' "to", minus the last two, plus that word. "set a b c to x" traces i=1 then i=0
                ' and gives "set a x".
                If UBound(ConsoleCmdSplit) = 0 Then
                    For i As Integer = UBound(originalcmdsplit) - 2 To 0 Step -1
                        strafterto = originalcmdsplit(i) + " " + strafterto
                    Next i
                    originalcmd = strafterto
                End If
            End If
            ' dbcmd is the last typed word; when it already equals the completion, nothing is
            ' appended.
            dbcmd = Cmdsplit(UBound(Cmdsplit))
            If prompt = "#" Then
                mode = "cm"
            Else
                mode = "om"
            End If
            Dim bcheck As Boolean
            bcheck = False
            ' bcheck records whether the first word is a top-level command. The comparison ignores
            ' case.
            For i As Integer = 0 To UBound(top_levelcmds)
                If StrComp(Cmdsplit(0), top_levelcmds(i), CompareMethod.Text) = 0 Then
                    bcheck = True
                    Exit For
                End If
            Next i
            ' Completion is attempted for top-level commands, in operational mode, or for a single
            ' word. Other configuration-mode input is accepted only as exit, quit or load with one
            ' argument.
            If strcmdstatus = "" And (bcheck = True Or Not prompt = "#" Or UBound(Cmdsplit) = 0) Then
                strcmdstatus = command_complete(originalcmd, replacedcmd)
            Else
                If (Cmdsplit(0) = "exit" Or Cmdsplit(0) = "quit" Or Cmdsplit(0) = "load") And UBound(Cmdsplit) = 1 Then
                    ' InStr returning 1 means the argument is a prefix of the keyword. "conf"
                    ' matches "configuration-mode", while "mode" returns 15 and falls through.
                    If InStr("configuration-mode", Cmdsplit(1)) = 1 Then
                        strcmdstatus = "configuration-mode"
                    ElseIf InStr("override", Cmdsplit(1)) = 1 Then
                        strcmdstatus = "override"
                    Else
                        strcmdstatus = "Command Not Found"
                    End If
                Else
                    strcmdstatus = "Command Not Found"
                End If

            End If
        Else
            ' The level-one lookup result, which is "Command Not Found" or "Ambigiuos Command"
            ' here, becomes the status only while cmd_status is empty.
            If cmd_status = "" Then
                If strcmdstatus = "" Then
                    strcmdstatus = Cmd_Fill_Level1(strcmpre)
                End If
            End If
        End If

        If intkey = 9 Then
            ' The status is treated as a full keyword. The two error strings and "Identifier" are
            ' never appended.
            If strcmdstatus <> "Command Not Found" And strcmdstatus <> "Ambigiuos Command" And strcmdstatus <> "Identifier" And dbcmd <> strcmdstatus Then
                dacmdsplit = Split(replacedcmd)
                dbcmd = dacmdsplit(UBound(dacmdsplit))
                ' Only the untyped remainder is kept. Typed "conf" with status "configure" gives 9
                ' - 4 = 5 rightmost characters, "igure".
                If Len(dbcmd) <= Len(strcmdstatus) Then
                    strcmdstatus = Microsoft.VisualBasic.Right(strcmdstatus, Microsoft.VisualBasic.Len(strcmdstatus) - Microsoft.VisualBasic.Len(dbcmd))
                End If
                ' Replacing the whole selection with the text plus the suffix leaves the caret at
                ' the end of the console.
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Microsoft.VisualBasic.Len(txtconsole.Text)
                txtconsole.SelectedText = txtconsole.Text + strcmdstatus
                ' not_bkspace is set before the synthetic Backspace is queued. SendKeys.Send does
                ' not wait, so Backspace and then End are processed after this method returns.
                not_bkspace = True
                SendKeys.Send("{BACKSPACE}")
                SendKeys.Send("{END}")
            End If
        ElseIf intkey = 32 Then
            ' Space also requires a non-empty status. Unlike Tab, it queues no Backspace or End
            ' keys.
            If strcmdstatus <> "Command Not Found" And strcmdstatus <> "Ambigiuos Command" And strcmdstatus <> "Identifier" And dbcmd <> strcmdstatus And strcmdstatus <> "" Then
                dacmdsplit = Split(replacedcmd)
                dbcmd = dacmdsplit(UBound(dacmdsplit))
                If Len(dbcmd) <= Len(strcmdstatus) Then
                    strcmdstatus = Microsoft.VisualBasic.Right(strcmdstatus, Microsoft.VisualBasic.Len(strcmdstatus) - Microsoft.VisualBasic.Len(dbcmd))
                End If
                txtconsole.SelectionStart = 0
                Dim bufferr As String
                bufferr = txtconsole.Text
                txtconsole.SelectionLength = Microsoft.VisualBasic.Len(bufferr)
                txtconsole.SelectedText = txtconsole.Text + strcmdstatus
            End If
        End If
        ' For an ambiguous word, the console beeps 500 times and then redraws the line.
        If strcmdstatus = "Ambigiuos Command" Then
            For i As Integer = 1 To 500
                Beep()
            Next
            ' cmd_status is cleared before Help_CmdMiddle runs. Whatever that call leaves in
            ' cmd_status is printed after the message.
            cmd_status = ""
            Help_CmdMiddle(originalcmd, replacedcmd)
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Microsoft.VisualBasic.Len(txtconsole.Text)
            ' The banner line is redrawn only when one is set; then the prompt and the text as
            ' typed follow.
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text + vbCrLf + vbCrLf + "Ambigiuos Command" + cmd_status + vbCrLf + cli_prompt + replacedcmd
            Else
                txtconsole.SelectedText = txtconsole.Text + vbCrLf + vbCrLf + "Ambigiuos Command" + cmd_status + vbCrLf + cmd_banner + vbCrLf + cli_prompt + replacedcmd
            End If
            not_bkspace = True
            SendKeys.Send("{BACKSPACE}")
            SendKeys.Send("{END}")
            ' cmd_status is cleared again so the next keystroke starts clean.
            cmd_status = ""
        End If
    End Sub

    ''' <summary>
    ''' Joins the commands array into the typed statement and records it. It then dispatches on
    ''' keywords at fixed word positions. The ElseIf order decides the handler: the first match
    ''' wins, so the neighbor form of an OSPF area must be tested before the plain interface form.
    ''' Positions up to commands(8) are read, so the array must hold at least nine entries.
    ''' </summary>
    Private Sub procto_checkthecomandtyped(ByVal tmpdevmap As String)
        Dim originalcmd As String
        originalcmd = commands(0)
        ' Trailing unused entries are empty strings, so the first empty entry ends the statement.
        For i As Integer = 1 To UBound(commands)
            If commands(i) = "" Then
                Exit For
            End If
            originalcmd = originalcmd + " " + commands(i)
        Next i
        procto_store_usertypedcommand(originalcmd, tmpdevmap)
        If commands(1) = "host-name" Then
            condto_assignhostname(tmpdevmap)

        ElseIf commands(0) = "routing-options" And commands(4) = "next-hop" Then
            staticroute_add(commands(3), commands(5))
            save_staticroutedettofile()

        ElseIf commands(0) = "routing-options" And (commands(1) = "router-id" Or commands(1) = "autonomous-system") Then

            BGP_table_add(commands(1), commands(2))
            save_routingoption_asnumtofile()

        ElseIf commands(0) = "protocols" And commands(1) = "bgp" Then
            BGP_table_addneighborinfo()
            save_bgptabledettofile()

        ElseIf commands(0) = "clear" And commands(1) = "bgp" Then
            procto_clearbgptable()

        ElseIf commands(6) = "address" Then
            ip_add(commands(1), commands(7))

        ElseIf commands(0) = "ping" Then
            condto_check_pingcommand()

        ElseIf commands(0) = "traceroute" Then
            condto_check_traceroutecommand()

        ElseIf commands(0) = "vlans" And (commands(2) = "vlan-id" Or commands(2) = "description" Or commands(2) = "l3-interface" Or commands(2) = "mac-table-aging-time" Or commands(2) = "primary-vlan" Or commands(2) = "vlan-range") Then
            procto_insert_vlandet()

        ElseIf commands(0) = "interfaces" And Not commands(5) = "mpls" Then
            update_vlan_detailstable()

        ElseIf commands(0) = "poe" Then
            update_poetable()

        ElseIf commands(1) = "stp" Then
            update_stptable()

        ElseIf commands(1) = "vstp" Then
            update_vstptable()

        ElseIf commands(0) = "telnet" Then
            condto_check_telnetcommand()

        ElseIf commands(2) = "disable" Then
            int_det_mod(originalcmd)
        ElseIf commands(2) = "hold-time" Then
            config_modify_exception_cmds(originalcmd, "interfaces " + commands(1), "hold-time")
        ElseIf commands(4) = "export" Then
            add_export_policy(commands(3), commands(5))
        ElseIf commands(6) = "import" Then
            add_import_policy(commands(5), commands(7))
            add_group_name(commands(3), commands(5))
            save_ripdettofile()
        ElseIf commands(5) = "from" And Not commands(6) = "" Then
            add_from_match_cond(commands(2), commands(4), commands(6) + " " + commands(7))
        ElseIf commands(5) = "to" And Not commands(6) = "" Then
            add_to_match_cond(commands(2), commands(4), commands(6) + " " + commands(7))
        ElseIf commands(5) = "then" And Not commands(6) = "" Then
            add_then_action(commands(2), commands(4), commands(6))
            store_policystatement_tofile()
        ElseIf commands(4) = "neighbor" Then
            add_group_name(commands(3), commands(5))
        ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) = "neighbor" Then
            insert_area_number(commands(3))
            insert_ospf_interfaces(commands(3), commands(5))
            insert_ospf_neighbors(commands(3), commands(5), commands(7))
            proctostore_ospfdettofile()
        ElseIf commands(2) = "area" And commands(4) = "interface" Then
            insert_area_number(commands(3))
            insert_ospf_interfaces(commands(3), commands(5))
            proctostore_ospfdettofile()
        ElseIf commands(2) = "area" And commands(4) = "stub" Then
            insert_area_number(commands(3))
            ' "T" is passed when no-summaries follows stub, otherwise "S".
            If commands(5) = "no-summaries" Then
                cmd_status = CreateStubArea(commands(3), "T")
            Else
                cmd_status = CreateStubArea(commands(3), "S")
            End If
            ' A non-empty status from the stub or virtual-link creation clears statementpathcheck.
            If Not cmd_status = "" Then
                statementpathcheck = False
            End If
        ElseIf commands(2) = "area" And commands(4) = "virtual-link" Then
            insert_area_number(commands(3))
            cmd_status = CreateVirtualLink(commands(8), commands(6))
            If Not cmd_status = "" Then
                statementpathcheck = False
            End If
        ElseIf commands(5) = "ethernet-switching" Then
            update_vlan_detailstable()
        ElseIf commands(4) = "family" And commands(5) = "mpls" Then
            procto_update_mplstbl(commands(1), commands(4))
        ElseIf commands(1) = "mpls" And commands(2) = "interface" And commands(0) = "protocols" Then
            procto_update_mplstbl(commands(3), commands(0))
        ElseIf commands(1) = "ldp" And commands(2) = "interface" And commands(0) = "protocols" Then
            procto_update_mplstbl(commands(3), commands(0))
        End If
    End Sub

    ''' <summary>
    ''' Appends the command as "user@" + system_device + prompt + text on a new line of
    ''' strconsoleres1. Empty input is ignored.
    ''' </summary>
    Private Sub procto_store_usertypedcommand(ByVal strconsoleres As String, ByVal tmpdevmap As String)
        If Not strconsoleres = "" Then
            strconsoleres = Trim(strconsoleres)
            strconsoleres = "user@" & system_device & prompt & strconsoleres
            ' The EUI-64 argument is matched case-insensitively and echoed after the command.
            If UCase(tmpdevmap) = "EUI-64" Then
                strconsoleres1 = strconsoleres1 & vbCrLf & strconsoleres + " " + tmpdevmap
            Else
                strconsoleres1 = strconsoleres1 & vbCrLf & strconsoleres
            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears BGP data for the current device, then overwrites config_stmt.txt with a single empty
    ''' line. The file is rewritten for any third word, not only table or neighbor.
    ''' </summary>
    Private Sub procto_clearbgptable()
        Dim fileNumber As Integer
        fileNumber = FreeFile()
        Dim clearbgpquery As OleDbCommand
        ' The device number comes from the first row whose dev_name matches system_device through
        ' a parameterized LIKE.
        clearbgpquery = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        clearbgpquery.Parameters.AddWithValue("?", system_device)
        Dim clearbgpquery_data As OleDbDataReader
        Dim intdevnum As Integer
        clearbgpquery_data = clearbgpquery.ExecuteReader()
        clearbgpquery_data.Read()
        intdevnum = clearbgpquery_data(0)
        clearbgpquery_data.Close()
        ' "clear bgp table" removes route rows from both the temporary and the permanent tables;
        ' "clear bgp neighbor" removes the neighbor rows.
        If commands(2) = "table" Then
            clearbgpquery = New OleDbCommand("delete * from BGP_details_temp where dev_num=" & intdevnum, con)
            clearbgpquery.ExecuteNonQuery()
            clearbgpquery = New OleDbCommand("delete * from BGP_details_pmt where dev_num=" & intdevnum, con)
            clearbgpquery.ExecuteNonQuery()
        ElseIf commands(2) = "neighbor" Then
            clearbgpquery = New OleDbCommand("delete * from BGP_negdetails_pmt where dev_num=" & intdevnum, con)
            clearbgpquery.ExecuteNonQuery()
            clearbgpquery = New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & intdevnum, con)
            clearbgpquery.ExecuteNonQuery()
        End If
        FileOpen(fileNumber, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fileNumber, "")
        FileClose(fileNumber)
    End Sub

    ''' <summary>
    ''' Copies the default configuration line by line into the permanent file and two temporary
    ''' files. Output mode truncates each target, so all three end up identical to the default.
    ''' </summary>
    Private Sub procto_copydeftotempandpermanent()
        Dim lineread As String
        Dim fileNumber As Integer
        Dim fileNumber1 As Integer
        Dim fileNumber2 As Integer
        Dim fileNumber3 As Integer

        ' FreeFile is called after each FileOpen, since it returns a number not yet in use only
        ' once the previous one is open; the four handles therefore differ.
        fileNumber = FreeFile()
        FileOpen(fileNumber, gstrpath & "\jconfig_def.jcf", OpenMode.Input)

        fileNumber1 = FreeFile()
        FileOpen(fileNumber1, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)

        fileNumber2 = FreeFile()
        FileOpen(fileNumber2, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)

        fileNumber3 = FreeFile()
        FileOpen(fileNumber3, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        Do While Not EOF(fileNumber)
            lineread = LineInput(fileNumber)
            PrintLine(fileNumber1, lineread)
            PrintLine(fileNumber2, lineread)
            PrintLine(fileNumber3, lineread)
        Loop
        FileClose(fileNumber)
        FileClose(fileNumber1)
        FileClose(fileNumber2)
        FileClose(fileNumber3)
    End Sub


End Class
