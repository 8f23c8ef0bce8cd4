' Builds the text a simulated switch CLI prints for VLAN listings, VSTP configuration blocks and
' "Possible completions" help, all read through the shared OLE DB connection `con`. The VLAN and
' VSTP builders first turn the current device name in `system_device` into its `dev_num`, then
' query per-device tables and align columns with `Space`. The VSTP builder calls the per-interface
' builder once per VLAN row while its own reader is still open, so readers are nested on `con`.
' The help routines read `mode` ("om" or "cm") and `dev_used_ind`, write their listing into
' `cmd_status`, and add "Commands Not Available" when nothing was appended after the heading.
Imports System.Data.OleDb
Imports JuniperExSim.modsim

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

#Region "Private Function"

    ''' <summary>
    ''' Returns a table with a header row, a "Default" row and then one row per `vlan_details_pmt`
    ''' entry. The Default row lists every interface of the device for which
    ''' `checkvlandetforinterface` returns False.
    ''' </summary>
    Private Function functoret_vlan_det() As String
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        Dim dbsource As OleDbDataReader = cmd.ExecuteReader
        ' Only the first row matching the device name is used. The name is passed to LIKE without
        ' wildcards.
        dbsource.Read()
        Dim devnum As Integer = dbsource.Item("dev_num")
        dbsource.Close()
        Dim i As Integer, vlanname, int_name As String, tag As Integer
        i = 1
        Dim s As String = "Name                Tag       Interfaces" + vbNewLine
        cmd = New OleDbCommand("select interface_details_pmt.interface_name from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dbsource = cmd.ExecuteReader
        ' The 10 leading spaces follow the 20-column name cell, so interface names start at column
        ' 30. Continuation lines are indented with `Space(30)` to line up under them.
        Dim str_int As String = Space(10)
        While dbsource.Read
            int_name = dbsource.Item(0)
            int_name = dbsource.Item(0) & ".0"
            If checkvlandetforinterface(devnum, dbsource.Item(0)) = False Then
                ' `i` counts the interfaces appended so far, starting at 1. At i = 5, 9, 13 and so
                ' on, the trailing comma is stripped and added back before a line break. As a
                ' result each output line holds four interfaces: the fifth one starts a new line
                ' indented 30 columns.
                If i Mod 4 = 1 And i > 4 Then
                    str_int = Microsoft.VisualBasic.Left(str_int, Len(str_int) - 1)
                    str_int = str_int & "," & vbNewLine & Space(30) & int_name & ","
                Else
                    str_int = str_int & int_name & ","
                End If
                i = i + 1

            End If
        End While
        dbsource.Close()
        ' Drops the final trailing comma. If no interface was added, this trims one of the 10
        ' padding spaces instead.
        str_int = Microsoft.VisualBasic.Left(str_int, Len(str_int) - 1)
        ' "Default" plus 13 spaces fills the same 20-column name cell used for the VLAN rows.
        s = s & "Default             " + str_int & vbNewLine & vbNewLine
        cmd = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & devnum & "", con)
        dbsource = cmd.ExecuteReader
        While dbsource.Read
            i = 1
            vlanname = dbsource.Item(1)
            ' Column 0 holds the VLAN tag and column 1 holds its name.
            tag = dbsource.Item(0)
            ' Pads the tag to 10 columns. For example, tag 100 gets 7 spaces, so its interfaces
            ' start at column 30 as in the Default row.
            str_int = Space(10 - Len(CStr(tag)))
            ' Runs a second reader while the outer VLAN reader is still open, and reuses `cmd` for
            ' it.
            cmd = New OleDbCommand("select int_name from vlan_interfacedet_pmt where dev_ref=" & devnum & " and vlan_name=?", con)
            cmd.Parameters.AddWithValue("@vlan_name", vlanname)
            Dim dbsource1 As OleDbDataReader = cmd.ExecuteReader
            While dbsource1.Read
                int_name = dbsource1.Item(0) & ".0"
                If i Mod 4 = 1 And i > 4 Then
                    str_int = Microsoft.VisualBasic.Left(str_int, Len(str_int) - 1)
                    str_int = str_int & "," & vbNewLine & Space(30) & int_name & ","
                Else
                    str_int = str_int & int_name & ","
                End If
                i = i + 1
            End While
            dbsource1.Close()

            ' Removes the last comma. For a VLAN with no member interfaces, it removes one
            ' tag-padding space instead.
            str_int = Microsoft.VisualBasic.Left(str_int, Len(str_int) - 1)
            ' Names are padded to 20 columns. A name longer than 20 characters gets no padding.
            s = s & vlanname & Space(Math.Max(0, 20 - Microsoft.VisualBasic.Len(vlanname))) & dbsource.Item(0) & str_int & vbNewLine
        End While
        dbsource.Close()
        Return s
    End Function

    ''' <summary>
    ''' Produces a `protocols{ vstp{ ... } }` block with one `vlan` stanza per `vstp_details_pmt`
    ''' row of this device. Each stanza is followed by its interface stanzas from
    ''' `functoret_vstpintdet`.
    ''' </summary>
    Private Function functoret_vstpdet() As String
        Dim htime, fdelay, maxage As Integer
        Dim s As String = ""
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        Dim dbsource As OleDbDataReader = cmd.ExecuteReader
        dbsource.Read()
        Dim devnum As Integer = dbsource.Item("dev_num")
        dbsource.Close()

        cmd = New OleDbCommand("select * from vstp_details_pmt where dev_num=" & devnum & " and dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dbsource = cmd.ExecuteReader
        Dim vlanintdetails, result As String
        While dbsource.Read
            ' Column indexes: 3 is the VLAN name, 4 the bridge priority, 5 the hello time, 6 the
            ' forward delay and 7 the max age.
            fdelay = dbsource.Item(6)
            htime = dbsource.Item(5)
            maxage = dbsource.Item(7)
            ' A stored 0 means unset and is shown with a default: hello-time 2, forward-delay 15,
            ' max-age 20. For example, a row with max age 0 prints "max-age = 20".
            If htime = 0 Then
                htime = 2
            End If
            If fdelay = 0 Then
                fdelay = 15
            End If
            If maxage = 0 Then
                maxage = 20
            End If
            ' Called while `dbsource` is still open, so the per-interface queries run nested
            ' inside this loop.
            vlanintdetails = functoret_vstpintdet(dbsource.Item(3), devnum)
            s = s & Space(16) & "vlan " & dbsource.Item(3) & "{" & vbNewLine & Space(20) & "bridge-priority = " & dbsource.Item(4) & vbNewLine & Space(20) & "forward-delay = " & fdelay & vbNewLine & Space(20) & "hello-time = " & htime & vbNewLine & Space(20) & "max-age = " & maxage & vbNewLine & vlanintdetails & vbNewLine & Space(16) & "}" & vbNewLine

        End While
        dbsource.Close()
        ' With no VSTP rows, `s` stays empty and the wrapper braces are still returned around a
        ' blank line.
        result = Space(6) & "protocols{" & vbNewLine & Space(11) & "vstp{" & vbNewLine & s & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        Return result
    End Function

    ''' <summary>
    ''' Emits one `interface` stanza for every interface of device `intdevnum`. Values come from
    ''' that interface's own row for the VLAN, otherwise from the VLAN's row whose int_name is
    ''' "all", otherwise from built-in defaults.
    ''' </summary>
    Private Function functoret_vstpintdet(ByVal vlanname As String, ByVal intdevnum As Integer) As String
        Dim interfacename As String
        Dim asval, edgval, lnkval As String
        Dim s As String = ""
        Dim bpdutoact, state, logval As String
        Dim cost As Integer
        Dim priority As Long

        ' These are set once before the loop. Every branch below assigns all eight printed values,
        ' so nothing carries over from the previous interface.
        asval = ""
        edgval = ""
        lnkval = ""
        state = ""
        bpdutoact = ""
        logval = ""
        Dim nm_all_int As String = "all"
        Dim cmd As OleDbCommand = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & intdevnum, con)
        Dim dbsource, dbsource2, dbsource1 As OleDbDataReader
        dbsource = cmd.ExecuteReader
        While dbsource.Read
            interfacename = dbsource.Item(0)

            ' This query filters by device name (`system_device`) while the outer one filters by
            ' `intdevnum`. The two must identify the same device.
            cmd = New OleDbCommand("select * from vstp_interfacedet_pmt where dev_name=? and int_name=? and vlan_name=?", con)
            cmd.Parameters.AddWithValue("@dev_name", system_device)
            cmd.Parameters.AddWithValue("@int_name", interfacename)
            cmd.Parameters.AddWithValue("@vlan_name", vlanname)
            dbsource1 = cmd.ExecuteReader
            If dbsource1.HasRows = True Then
                ' Only the first matching row is read.
                dbsource1.Read()
                bpdutoact = dbsource1.Item(5)
                ' The stored marker "UA" is printed as "unassigned". The same mapping is applied
                ' to each text setting below.
                If bpdutoact = "UA" Then
                    bpdutoact = "unassigned"
                End If
                logval = dbsource1.Item(6)
                If logval = "UA" Then
                    logval = "unassigned"
                End If
                ' In the output, column 9 is printed as "edge", column 10 as "mode" and column 11
                ' as "no-root-port".
                asval = dbsource1.Item(9)
                edgval = dbsource1.Item(10)
                If asval = "UA" Then
                    asval = "unassigned"
                End If
                If edgval = "UA" Then
                    edgval = "unassigned"
                End If
                lnkval = dbsource1.Item(11)
                If lnkval = "UA" Then
                    lnkval = "unassigned"
                End If
                ' A priority of 0 prints as 128 and a cost of 0 prints as 19. A True in column 7
                ' prints "disable", otherwise "enable".
                If dbsource1.Item(12) = 0 Then
                    priority = 128
                Else
                    priority = dbsource1.Item(12)
                End If
                cost = dbsource1.Item(8)
                If cost = 0 Then
                    cost = 19
                End If
                If dbsource1.Item(7) = True Then
                    state = "disable"
                Else
                    state = "enable"
                End If
            Else
                If dbsource1.HasRows = False Then
                    ' Fallback: looks up the VLAN's "all" row, so one row can supply settings for
                    ' every interface that lacks its own.
                    cmd = New OleDbCommand("select * from vstp_interfacedet_pmt where dev_name=? and int_name = ? and vlan_name=?", con)
                    cmd.Parameters.AddWithValue("@dev_name", system_device)
                    cmd.Parameters.AddWithValue("@int_name", nm_all_int)
                    cmd.Parameters.AddWithValue("@vlan_name", vlanname)
                    dbsource2 = cmd.ExecuteReader
                    If dbsource2.HasRows Then
                        dbsource2.Read()
                        bpdutoact = dbsource2.Item(5)
                        If bpdutoact = "UA" Then
                            bpdutoact = "unassigned"
                        End If
                        logval = dbsource2.Item(6)
                        If logval = "UA" Then
                            logval = "unassigned"
                        End If
                        asval = dbsource2.Item(9)
                        edgval = dbsource2.Item(10)
                        If asval = "UA" Then
                            asval = "unassigned"
                        End If
                        If edgval = "UA" Then
                            edgval = "unassigned"
                        End If
                        lnkval = dbsource2.Item(11)
                        If lnkval = "UA" Then
                            lnkval = "unassigned"
                        End If
                        If dbsource2.Item(12) = 0 Then
                            priority = 128
                        Else
                            priority = dbsource2.Item(12)
                        End If
                        cost = dbsource2.Item(8)
                        If cost = 0 Then
                            cost = 19
                        End If
                        If dbsource2.Item(7) = True Then
                            state = "disable"
                        Else
                            state = "enable"
                        End If
                    Else
                        ' With no specific and no "all" row, the defaults match the values used
                        ' above when stored fields are 0 or "UA".
                        asval = "unassigned"
                        edgval = "unassigned"
                        lnkval = "unassigned"
                        priority = 128
                        state = "enable"
                        cost = 19
                        bpdutoact = "unassigned"
                        logval = "unassigned"
                    End If
                    dbsource2.Close()
                End If

            End If


            dbsource1.Close()
            ' Indentation is 21 columns for the interface line, 25 for its settings and 30 for the
            ' bpdu-timeout-action entries.
            s = s & Space(21) & " interface " & interfacename & "{" & vbNewLine & Space(25) & "bpdu-timeout-action{" & vbNewLine & Space(30) & "block =" & bpdutoact & vbNewLine & Space(30) & "log = " & logval & vbNewLine & Space(25) & "}" & vbNewLine & Space(25) & "cost =" & cost & vbNewLine & Space(25) & state & vbNewLine & Space(25) & "edge = " & asval & vbNewLine & Space(25) & "mode = " & edgval & vbNewLine & Space(25) & "no-root-port = " & lnkval & vbNewLine & Space(25) & "priority = " & priority & vbNewLine & Space(21) & "}" & vbNewLine

        End While
        dbsource.Close()
        Return s
    End Function

    ''' <summary>
    ''' Reseeds from the system timer. `Rnd` is in [0, 1), so `1000 * Rnd + 16` lies in [16, 1016)
    ''' and `Int` yields a label from 16 to 1015.
    ''' </summary>
    Private Function generatempls_label() As Integer
        Dim label As Integer
        Randomize()
        label = Int((1000 * Rnd()) + 16)
        Return label
    End Function

    ''' <summary>
    ''' Returns True only when `number_check` accepts the text and its value converts to a number
    ''' from 1 to 10 inclusive. For example, "10" passes and "11" fails.
    ''' </summary>
    Private Function hellotime_checking(identifier As String, identifier_value As String) As Boolean
        Dim flag As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 10 Then
                flag = True
            End If
        End If
        Return flag
    End Function
#End Region

#Region "Help & HelpCmd Subroutines"

    ''' <summary>
    ''' Resets `cmd_help`, `cmd_response` and the ten `commands` slots, then builds completions for
    ''' the command typed so far. In "om" mode the banner gets the prefix "omcmd ", so token 1 is
    ''' the first typed word. In "cm" mode token 1 is the second typed word.
    ''' </summary>
    Private Sub help_CmdComplete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        Dim cmd_typed_banx As String()
        cmd_help = vbNewLine & "Possible completions:"
        Dim carriageret As String = Space(40 - Len("carriage return")) & "Press Enter"

        cmd_response = ""


        For i As Integer = 0 To 9
            commands(i) = ""
        Next

        If mode = "om" Then
            cmd_typed_banner = "omcmd" & " " & cmd_typed_banner
        End If
        ' Single quotes are doubled, as in SQL string literals, and "[" is replaced with two
        ' quotes before the banner is split.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''", 1, , CompareMethod.Binary)
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "''", 1, , CompareMethod.Binary)
        cmd_typed_split = Split(cmd_typed_banner, " ", , CompareMethod.Binary)

        cmd_typed_banx = Split(cmd_typed_banner, " ", , CompareMethod.Binary)
        If mode = "cm" Then
            ' In config mode, a single word with no space gets first-level help. When that finds
            ' no match, the routine stops with the status Help_Conf_FirstLevel already set.
            If InStr(cmd_typed, " ", CompareMethod.Binary) = 0 Then
                Hlp_CmdMid = False
                If Help_Conf_FirstLevel(cmd_typed) = False Then
                    Exit Sub
                End If
            End If
            ' A banner that splits into one token (upper bound 0) also gets only the first-level
            ' listing.
            If UBound(cmd_typed_split) = 0 Then
                Hlp_CmdMid = False
                Call Help_Conf_FirstLevel(cmd_typed_split(0))
                Exit Sub
            End If
        End If
        ' Index 1 needs at least two tokens. In "om" mode the "omcmd" prefix supplies the first
        ' one.
        check_help_commandinfirstlevel(cmd_typed_banx(1), cmd_typed)

        cmd_status = cmd_help
        ' If nothing was appended after the heading, the empty result is reported as unavailable.
        If cmd_status = "" & vbNewLine & "Possible completions:" Then
            cmd_status = cmd_status & vbNewLine & "Commands Not Available"
        End If
    End Sub

    ''' <summary>
    ''' Lists every command for the current mode. In "om" mode these come from `commands1` for
    ''' `dev_used_ind`, and in config mode from all of `configmode_cmds1`, each sorted by command
    ''' name. Names are padded to 14 columns.
    ''' </summary>
    Private Sub Help_CmdLinePrompt()
        Dim str As String = "" & vbNewLine & "Possible completions:"
        Dim cmd_om As OleDbCommand
        Dim dbsourc_om As OleDbDataReader
        Dim nm_om, rem_desc, cm_str As String
        If mode = "om" Then
            cmd_om = New OleDbCommand("SELECT * from commands1 where commandmode = 'om' and ref=" & dev_used_ind & " ORDER BY command  ", con)
            dbsourc_om = cmd_om.ExecuteReader
            While dbsourc_om.Read
                nm_om = dbsourc_om.Item("command")
                str = str & vbNewLine & dbsourc_om.Item("command") & Space(14 - Len(dbsourc_om.Item("command"))) & IIf(IsDBNull(dbsourc_om.Item("command_desc")), "", dbsourc_om.Item("command_desc"))
            End While
            dbsourc_om.Close()
        Else

            cmd_om = New OleDbCommand("SELECT * from configmode_cmds1 ORDER BY command ", con)
            dbsourc_om = cmd_om.ExecuteReader
            While dbsourc_om.Read

                nm_om = dbsourc_om.Item("command_desc")
                ' A description of 93 or more characters is split after character 80, with the
                ' rest on a new line indented 13. For example, a 100-character text prints as 80
                ' characters followed by 20.
                If Len(nm_om) >= 93 Then
                    cm_str = Mid(nm_om, 1, 80)
                    rem_desc = Mid(dbsourc_om.Item("command_desc"), 81)
                    nm_om = cm_str & vbNewLine & Space(13) & rem_desc
                End If

                str = str & vbNewLine & dbsourc_om.Item("command") & Space(14 - Len(dbsourc_om.Item("command"))) & nm_om
            End While
            dbsourc_om.Close()
        End If

        cmd_status = str
        If cmd_status = "" & vbNewLine & "Possible completions:" Then
            cmd_status = cmd_status & vbNewLine & "Commands Not Available"
        End If
    End Sub

    ''' <summary>
    ''' Uses the same banner preparation as `help_CmdComplete`. A single config-mode word sets
    ''' `Hlp_CmdMid` so that `Help_Conf_FirstLevel` lists the configuration commands beginning with
    ''' it. Otherwise token 1 is passed to `check_help_commandinfirstlevel_withoutspace`.
    ''' </summary>
    Private Sub Help_CmdMiddle(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        Dim cmd_typed_banx As String()

        cmd_help = vbNewLine & "Possible completions:"
        cmd_response = ""


        For i As Integer = 0 To 9
            commands(i) = ""
        Next

        If mode = "om" Then
            cmd_typed_banner = "omcmd" & " " & cmd_typed_banner
        End If
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''", 1, , CompareMethod.Binary)
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "''", 1, , CompareMethod.Binary)

        cmd_typed_split = Split(cmd_typed_banner, " ", , CompareMethod.Binary)

        cmd_typed_banx = Split(cmd_typed_banner, " ", , CompareMethod.Binary)

        If mode = "cm" Then
            If InStr(cmd_typed, " ", CompareMethod.Binary) = 0 Then
                Hlp_CmdMid = True
                Call Help_Conf_FirstLevel(cmd_typed)
                Exit Sub
            End If

        End If
        check_help_commandinfirstlevel_withoutspace(cmd_typed_banx(1))

        cmd_status = cmd_help
        If cmd_status = "" & vbNewLine & "Possible completions:" Then
            cmd_status = cmd_status & vbNewLine & "Commands Not Available"
        End If
    End Sub

    ''' <summary>
    ''' Adds "%" to make a prefix LIKE match, so "se" becomes "se%". If `Hlp_CmdMid` is set, it
    ''' lists the matching `configmode_cmds1` commands. Otherwise, when any of them match, it lists
    ''' every "cm" command in `commands1` for `dev_used_ind`. It returns False when nothing was
    ''' listed.
    ''' </summary>
    Private Function Help_Conf_FirstLevel(ByVal config_cmd As String) As Boolean
        Dim ret_value As Boolean = True
        Dim cmd_om As OleDbCommand
        Dim dbsourc_om As OleDbDataReader
        Dim nm_help As String = "" & vbNewLine & "Possible completions:"

        config_cmd = config_cmd & "%"
        If Hlp_CmdMid = True Then
            cmd_om = New OleDbCommand("SELECT * from configmode_cmds1 where command like ? ", con)
            cmd_om.Parameters.AddWithValue("@command", config_cmd)
            dbsourc_om = cmd_om.ExecuteReader
            While dbsourc_om.Read

                nm_help = nm_help & vbNewLine & dbsourc_om.Item("command")
                ' Command names are padded to 40 columns, and a null description prints as empty.
                nm_help = nm_help & Space(40 - Len(dbsourc_om.Item("command"))) & IIf(IsDBNull(dbsourc_om.Item("command_desc")), "", dbsourc_om.Item("command_desc"))

            End While
            dbsourc_om.Close()
        Else

            cmd_om = New OleDbCommand("SELECT * from configmode_cmds1 where command like ? ", con)
            cmd_om.Parameters.AddWithValue("@command", config_cmd)
            dbsourc_om = cmd_om.ExecuteReader
            ' `HasRows` is used only as an existence test. The reader is closed before the next
            ' query reuses `dbsourc_om`.
            If dbsourc_om.HasRows Then
                dbsourc_om.Close()
                cmd_om = New OleDbCommand("SELECT * From commands1 WHERE commandmode = 'cm' and ref=" & dev_used_ind & " order by command", con)
                dbsourc_om = cmd_om.ExecuteReader
                While dbsourc_om.Read
                    nm_help = nm_help & vbNewLine & dbsourc_om.Item("command")
                    nm_help = nm_help & Space(40 - Len(dbsourc_om.Item("command"))) & IIf(IsDBNull(dbsourc_om.Item("command_desc")), "", dbsourc_om.Item("command_desc"))
                End While
                dbsourc_om.Close()
            Else
                dbsourc_om.Close()
            End If
        End If

        ' Writes `cmd_status` directly, so callers that stop after a False result still show
        ' "Commands Not Available".
        cmd_status = nm_help
        If cmd_status = "" & vbNewLine & "Possible completions:" Then
            ret_value = False
            cmd_status = cmd_status & vbNewLine & "Commands Not Available"
        End If
        Return ret_value
    End Function
#End Region

End Class
