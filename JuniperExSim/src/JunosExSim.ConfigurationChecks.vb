' Validates commands typed into the simulated switch and answers configuration questions by
' querying the OLE DB database on the shared connection con. command_complete resets the shared
' commands and cmdindex arrays, splits the typed line into cmd_typed_split and hands off to
' first-level matching. Later hierarchy steps such as ChkForHieriarchy and
' checkfor_endcommandin_thirdlevel read those arrays to build statement paths through
' AddStatement. Most existence checks first turn system_device into a dev_num through dev_names
' and then test whether a per-device table has a matching row. comment_insert rewrites the
' jconfig_tmp1.jcf and jconfig_tmp.jcf working files under gstrpath.
Imports system.windows.forms
Imports System.Drawing.Drawing2D
Imports System
Imports System.Data.OleDb
Imports System.Array
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ' common variable between set_view and no_view and delete : start

    ' common variable between set_view and no_view and delete : stop

    'used for insert command 


    ''for set and no set : start

    ''for set and no set : stop

    Private Sub checkfor_endcommandin_thirdlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)
        'this sub checks for "end_cmd" as in level 3rd under exit command and childs
        Dim end_cmd As String = "end_cmd"
        ' The status stays "Incomplete Command" unless a matching end marker or one of the later
        ' branches below replaces it.
        cmd_status = "Incomplete Command"
        Dim cmd_reply As String
        Dim cmd_string As String
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim i As Integer
        Dim strCmdPath As String
        ' Looks for an "end_cmd" row in commands3 whose parent chain runs through cmdindex(2) in
        ' commands2 and cmdindex(1) in commands1; such a row means the command is complete at the
        ' third level.
        oblcmd = New OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & end_cmd & "' and ref in" & _
                                  "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & _
                                  "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) ", con)

        precmddat = oblcmd.ExecuteReader
        ' HasRows is read before Close so the reader is released before AddStatement and
        ' config_modify issue their own queries.
        Dim blnEndFound As Boolean = precmddat.HasRows()
        precmddat.Close()
        If blnEndFound Then
            cmd_status = ""
            ' A statement is recorded only when blnLeafStmt(0) is false; cmd_smae_hier(0) decides
            ' whether the second word joins the first in the recorded string.
            If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then
                cmd_reply = ""
                cmd_string = commands(0) & " " & commands(1)
                AddStatement(cmd_reply, cmd_string)
            ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then
                cmd_reply = ""
                cmd_string = commands(0)
                AddStatement(cmd_reply, cmd_string)
            End If


            ' routvbles is cleared before find_rout_vbles refills it from cmd_string, so values
            ' from an earlier command cannot leak into this one.
            For i = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next
            Call find_rout_vbles(cmd_string)
            strCmdPath = ""


            ' rename and annotate go through config_rename_check; a failed check sets
            ' statementpathcheck to False. Every other verb updates the configuration through
            ' config_modify.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, strCmdPath, "") = False Then
                    statementpathcheck = False
                Else
                End If
            Else
                config_modify(routvbles, strCmdPath, "")
            End If
        ElseIf cmd_typed_split(0) = "edit" And ((leafstmt = True)) Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
            cmd_status = ""
        End If

    End Sub
    ''' <summary>
    ''' Returns True when BGP_negdetails_temp already holds the given group name for device dev_num;
    ''' a Nothing name is matched as an empty string.
    ''' </summary>
    Private Function checkfor_groupnameexists(ByVal tmpgrpname As String, ByVal dev_num As Integer) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim intgrpnumber As Integer
        oblcmd = New OleDbCommand("select * from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", con)
        oblcmd.Parameters.AddWithValue("?", If(tmpgrpname, ""))
        precmddat = oblcmd.ExecuteReader
        If precmddat.HasRows = True Then
            precmddat.Read()
            checkfor_groupnameexists = True
        Else
            checkfor_groupnameexists = False
        End If
        precmddat.Close()
    End Function
    ''' <summary>
    ''' Returns the interface name when newline has the form "Begin &lt;name&gt; ..." and
    ''' &lt;name&gt; appears among the current device's rows in interface_details_pmt; otherwise it
    ''' returns "".
    ''' </summary>
    Private Function checkfor_interfacenameinfile(ByVal newline As String) As String
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim intdevnum As Integer
        Dim infcstr As String = ""
        Dim intfacename As String = ""
        Dim strtmparr() As String
        oblcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        oblcmd.Parameters.AddWithValue("?", If(system_device, ""))
        precmddat = oblcmd.ExecuteReader
        ' The current device is expected to have a row in dev_names; the dev_num from the first
        ' row read is used.
        precmddat.Read()
        intdevnum = precmddat("dev_num")
        precmddat.Close()
        ' The line is trimmed before splitting so leading indentation does not yield empty leading
        ' words; for example "  Begin ge-0/0/0" splits into "Begin" and "ge-0/0/0".
        newline = Trim(newline)
        strtmparr = Split(newline, " ")
        oblcmd = New OleDbCommand("select *  from interface_details_pmt where dev_num=" & intdevnum, con)

        precmddat = oblcmd.ExecuteReader
        Do While precmddat.Read()
            infcstr = precmddat(0)
            ' A line with a single word cannot carry a name and is skipped. Otherwise the first
            ' row whose first column equals the second word ends the scan.
            If UBound(strtmparr) > 0 Then
                If strtmparr(0) = "Begin" And strtmparr(1) = infcstr Then
                    intfacename = precmddat(0)
                    Exit Do
                End If
            End If
        Loop

        precmddat.Close()
        checkfor_interfacenameinfile = intfacename

    End Function
    ''' <summary>
    ''' Reports whether stp_interfacedet_temp has a row for interface intname on the current device.
    ''' </summary>
    Private Function checkfor_intname(ByVal intname As String) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim intdevnum As Integer
        checkfor_intname = False
        oblcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        oblcmd.Parameters.AddWithValue("?", If(system_device, ""))
        precmddat = oblcmd.ExecuteReader
        precmddat.Read()
        intdevnum = precmddat(0)
        precmddat.Close()
        oblcmd = New OleDbCommand("select * from stp_interfacedet_temp where int_name=? and dev_num=" & intdevnum, con)
        oblcmd.Parameters.AddWithValue("?", If(intname, ""))

        precmddat = oblcmd.ExecuteReader
        If precmddat.HasRows = False Then
            checkfor_intname = False
        Else
            checkfor_intname = True
        End If
        precmddat.Close()
    End Function

    ''' <summary>
    ''' Checks a "dotted-address/prefix" value. The prefix must be numeric and between 0 and 24, and
    ''' each of the four octets must be between 0 and 255. For a BGP next hop it also requires the
    ''' address to be a configured neighbour address.
    ''' </summary>
    Private Function checkfor_ipaddress_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim strtmparr() As String
        Dim strres As String = ""
        Dim check_ip_arr() As String
        If identifier = "<nexthop_address>" Or identifier = "<name-server-address>" Or identifier = "<area-id>" Or identifier = "<neighbor_addr>" Then
            strres = identifier_value
            identifier_value = identifier_value & "/" & 5
        End If
        ' Single quotes are doubled before any further use of the value.
        identifier_value = Replace(identifier_value, "'", "''")
        strtmparr = Split(identifier_value, "/")
        If UBound(strtmparr) = 1 Then
            If number_check(strtmparr(1)) = True Then
                If CDbl(strtmparr(1)) >= 0 And CDbl(strtmparr(1)) <= 24 Then

                    check_ip_arr = Split(strtmparr(0), ".")
                    If UBound(check_ip_arr) = 3 Then
                        Dim i As Integer
                        For i = 0 To UBound(check_ip_arr)
                            ' The result is reset to False for each octet and set to True only
                            ' when that octet passes, so an octet that fails leaves the loop with
                            ' False.
                            checkfor_ipaddress_format = False
                            If check_ip_arr(i) <> "" Then
                                If number_check(check_ip_arr(i)) = False Then Exit For

                                If CDbl(check_ip_arr(i)) >= 0 And CDbl(check_ip_arr(i)) <= 255 And identifier <> "<area-id>" Then
                                    checkfor_ipaddress_format = True
                                ElseIf identifier = "<area-id>" And (CDbl(check_ip_arr(i)) = 0 And i <> 3 Or CDbl(check_ip_arr(i)) >= 0 And CDbl(check_ip_arr(i)) <= 255 And i = 3) Then
                                    checkfor_ipaddress_format = True
                                Else : Exit For

                                End If
                            End If
                        Next
                    ElseIf identifier = "<area-id>" Then
                        If number_check(strtmparr(0)) = True Then
                            If CDbl(strtmparr(0)) >= 0 And CDbl(strtmparr(0)) <= 255 Then
                                checkfor_ipaddress_format = True
                            End If
                        End If
                    End If
                End If
            End If

            ' Under bgp, the result from the format checks is replaced by whether
            ' interface_details_temp has next_interface_ip equal to the bare address for this
            ' device. The extra text is appended to cmd_status for the error message.
            If identifier = "<nexthop_address>" And commands(1) = "bgp" Then
                Dim oblcmd As OleDbCommand
                Dim precmddat As OleDbDataReader
                oblcmd = New OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[next_interface_ip] = ?", con)
                oblcmd.Parameters.AddWithValue("?", If(system_device, ""))
                oblcmd.Parameters.AddWithValue("?", If(strres, ""))
                precmddat = oblcmd.ExecuteReader()
                If precmddat.HasRows() Then
                    checkfor_ipaddress_format = True
                Else
                    checkfor_ipaddress_format = False
                    cmd_status = cmd_status & " " & "or neighbor ip address is not configured"
                End If
                precmddat.Close()

            End If
        End If
    End Function
    ''' <summary>
    ''' Reports whether vlan_details_temp already uses logical interface number idvalue for the
    ''' current device; idvalue is passed untyped as the query parameter.
    ''' </summary>
    Private Function checkforlogicaintnumber(ByVal idvalue) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim intdevnum As Integer
        checkforlogicaintnumber = False
        oblcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        oblcmd.Parameters.AddWithValue("?", If(system_device, ""))
        precmddat = oblcmd.ExecuteReader
        precmddat.Read()
        intdevnum = precmddat("dev_num")
        precmddat.Close()
        oblcmd = New OleDbCommand("select * from vlan_details_temp where logical_interface_number=? and dev_ref=" & intdevnum, con)
        oblcmd.Parameters.AddWithValue("?", idvalue)
        precmddat = oblcmd.ExecuteReader
        If precmddat.HasRows = False Then
            checkforlogicaintnumber = False
        Else
            checkforlogicaintnumber = True
        End If
        precmddat.Close()
    End Function
    ''' <summary>
    ''' Returns True when the current device has at least one row in vlan_details_temp, whatever its
    ''' VLAN.
    ''' </summary>
    Private Function checkforvlanentry() As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim intdevnum As Integer
        checkforvlanentry = False
        oblcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        oblcmd.Parameters.AddWithValue("?", If(system_device, ""))
        precmddat = oblcmd.ExecuteReader
        precmddat.Read()
        intdevnum = precmddat("dev_num")
        precmddat.Close()
        oblcmd = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & intdevnum, con)
        precmddat = oblcmd.ExecuteReader
        If precmddat.HasRows = False Then
            checkforvlanentry = False
        Else
            checkforvlanentry = True
        End If
        precmddat.Close()
    End Function
    ''' <summary>
    ''' Reports whether VLAN id idvalue already exists in vlan_details_temp for the current device.
    ''' </summary>
    Private Function checkforvlanexists(ByVal idvalue) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim intdevnum As Integer

        checkforvlanexists = False
        oblcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        oblcmd.Parameters.AddWithValue("?", If(system_device, ""))
        precmddat = oblcmd.ExecuteReader
        precmddat.Read()
        intdevnum = precmddat(0)
        precmddat.Close()
        oblcmd = New OleDbCommand("select * from vlan_details_temp where vlan_id=? and dev_ref=" & intdevnum, con)
        oblcmd.Parameters.AddWithValue("?", idvalue)
        precmddat = oblcmd.ExecuteReader
        If precmddat.HasRows = False Then
            checkforvlanexists = False
        Else
            checkforvlanexists = True
        End If
        precmddat.Close()
    End Function
    ''' <summary>
    ''' Reports whether MPLS_det_temp has interface strintname for device intdev_num; the caller
    ''' supplies the device number, so no dev_names lookup is done.
    ''' </summary>
    Private Function checkintnamefordevexists(ByVal strintname As String, ByVal intdev_num As Integer) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        oblcmd = New OleDbCommand("select * from MPLS_det_temp  where interface_name=? and dev_num=" & intdev_num, con)
        oblcmd.Parameters.AddWithValue("?", If(strintname, ""))
        precmddat = oblcmd.ExecuteReader

        If precmddat.HasRows = True Then

            checkintnamefordevexists = True
        Else
            checkintnamefordevexists = False
        End If
        precmddat.Close()


    End Function
    ''' <summary>
    ''' Scans entries of the form "ip1#ip2" from index 0 up to the one before last. It returns True
    ''' when an entry pairs stripadd as the first address with strdevip1 as the connected address.
    ''' </summary>
    Private Function checkipaddfinalrepeat(ByVal strfinalresarr() As String, ByVal stripadd As String, ByVal strdevip1 As String) As Boolean    'added in ver 1.3

        Dim intip1ind, intip2 As Integer
        Dim strip1, strip2 As String
        Dim strtmpsplit() As String
        checkipaddfinalrepeat = False
        For intip1ind = 0 To UBound(strfinalresarr) - 1
            ' Each entry must contain "#", since element 1 of the split is read without a bounds
            ' check.
            strtmpsplit = Split(strfinalresarr(intip1ind), "#")
            strip1 = strtmpsplit(0) 'receives the first ip in the first device
            strip2 = strtmpsplit(1) ' receives the second ip connected to the first ip in the first device
            'for instance strip1 belongs to interface (a.b) member of first device and strip2 is the ip connected to (a.b from second device this can be on any interface
            If strip1 = stripadd And strdevip1 = strip2 Then
                checkipaddfinalrepeat = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns True when the interface is a loopback or when its MPLS_det_pmt row has the flags in
    ''' columns 2, 3 and 4 all true.
    ''' </summary>
    Private Function checkmplsenabledonthedevice(ByVal intdevnum As Integer, ByVal strtmpintname As String) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim blnres, blnlthres, bllsres As Boolean
        ' A name containing "lo0" in any letter case passes at once without a query.
        If InStr(UCase(strtmpintname), "LO0") > 0 Then
            Return True
        End If
        oblcmd = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", con)
        oblcmd.Parameters.AddWithValue("?", If(strtmpintname, ""))

        precmddat = oblcmd.ExecuteReader
        ' When no row exists, all three flags stay at their default False, so the function returns
        ' False.
        If precmddat.HasRows = True Then
            precmddat.Read()
            blnres = precmddat(2)
            bllsres = precmddat(3)
            blnlthres = precmddat(4)
        End If
        precmddat.Close()
        If blnres And blnlthres And bllsres Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Looks for strtmpip in the shared stripaddarr, checking indexes from 0 up to the one before
    ''' last, and stops at the first match.
    ''' </summary>
    Private Function checknegipexistalready(ByVal strtmpip As String) As Boolean
        Dim intloopind As Integer
        checknegipexistalready = False
        For intloopind = 0 To UBound(stripaddarr) - 1
            If stripaddarr(intloopind) = strtmpip Then
                checknegipexistalready = True
                Exit For
            End If
        Next intloopind
    End Function
    ''' <summary>
    ''' Reports whether vlan_interfacedet_pmt has VLAN details for interface devintname on device
    ''' intdevnum.
    ''' </summary>
    Private Function checkvlandetforinterface(ByVal intdevnum As Integer, ByVal devintname As String) As Boolean
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        oblcmd = New OleDbCommand("select * from vlan_interfacedet_pmt where dev_ref=" & intdevnum & " and int_name=?", con)
        oblcmd.Parameters.AddWithValue("?", If(devintname, ""))
        precmddat = oblcmd.ExecuteReader
        If precmddat.HasRows = True Then
            checkvlandetforinterface = True
        Else
            checkvlandetforinterface = False
        End If
        precmddat.Close()
    End Function

    ''' <summary>
    ''' Turns the typed words in commands into a hierarchy path plus a statement path and records
    ''' them through AddStatement. Leaf statements are ignored here.
    ''' </summary>
    Public Sub ChkForHieriarchy(ByVal blnNxtLvl As Boolean, ByVal blnLeafStmt As Boolean, ByVal intCmdsLevel As Integer)
        Dim strCmdHierPath, strCmdPath As String
        Dim i, j, k As Integer
        If blnLeafStmt = True Then Exit Sub
        ' While the command still opens deeper levels, only the first such level is remembered in
        ' intHierMinInd; later levels do not overwrite it.
        If blnNxtLvl = True Then
            If intHierMinInd = 0 Then
                intHierMinInd = intCmdsLevel
            End If
        Else
            ' Example: with commands "set protocols ospf area", intHierMinInd 2 and intCmdsLevel
            ' 3, the hierarchy is "set protocols" and the statement is "ospf area".
            If intHierMinInd <> 0 Then
                strCmdHierPath = commands(0)
                For i = 1 To intHierMinInd - 1
                    strCmdHierPath = strCmdHierPath & " " & commands(i)
                Next
                strCmdPath = commands(intHierMinInd)
                For i = intHierMinInd + 1 To intCmdsLevel
                    strCmdPath = strCmdPath & " " & commands(i)
                Next
                ' intHierMinInd is reset to 0 so the next command starts without a remembered
                ' hierarchy level.
                intHierMinInd = 0
            Else
                ' With no remembered level, the last word at intCmdsLevel is the statement and all
                ' earlier words form the hierarchy.
                strCmdHierPath = commands(0)
                For i = 1 To intCmdsLevel - 1
                    strCmdHierPath = strCmdHierPath & " " & commands(i)
                Next
                strCmdPath = commands(intCmdsLevel)
            End If
            AddStatement(strCmdHierPath, strCmdPath)
        End If

    End Sub

    ''' <summary>
    ''' Completes a first-level abbreviation through a prefix LIKE match. It returns the full
    ''' command when exactly one command matches, "Command Not Found" when none match and "Ambigiuos
    ''' Command" when two or more match.
    ''' </summary>
    Private Function Cmd_Fill_Level1(ByVal level1_cmd As String) As String
        Dim oblcmd As OleDbCommand
        Dim precmddat As OleDbDataReader
        Dim strcmd As String

        ' Appending "%" turns the typed text into a prefix pattern; for example "sh" becomes
        ' "sh%".
        level1_cmd = level1_cmd & "%"
        Dim cmdcnt As Integer
        ' Operational mode reads commands1 limited to the device type in dev_used_ind.
        ' Configuration mode reads configmode_cmds1.
        If mode = "om" Then
            strcmd = "SELECT * from commands1 where command like ? and commandmode = 'om' and ref=" & dev_used_ind
        Else
            strcmd = "SELECT * from configmode_cmds1 where command like ? "
        End If

        oblcmd = New OleDbCommand(strcmd, con)
        oblcmd.Parameters.AddWithValue("?", level1_cmd)
        precmddat = oblcmd.ExecuteReader
        cmdcnt = 0
        ' The matches are counted in a first pass; a single match is then fetched again by a
        ' second query to read its command column.
        While precmddat.Read()
            cmdcnt = cmdcnt + 1
        End While
        precmddat.Close()

        If cmdcnt = 0 Then
            Cmd_Fill_Level1 = "Command Not Found"
        ElseIf cmdcnt >= 2 Then
            Cmd_Fill_Level1 = "Ambigiuos Command"
        ElseIf cmdcnt = 1 Then
            oblcmd = New OleDbCommand(strcmd, con)
            oblcmd.Parameters.AddWithValue("?", level1_cmd)
            precmddat = oblcmd.ExecuteReader
            precmddat.Read()
            Cmd_Fill_Level1 = precmddat("command")
            precmddat.Close()
        End If


    End Function
    ''' <summary>
    ''' Prepares the shared parse state for a newly typed line and returns the first-level result. A
    ''' single word goes to Cmd_Fill_Level1; longer input goes to check_commandin_firstlevel.
    ''' </summary>
    Private Function command_complete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String) As String
        Dim cmd_reply As String = "Command Not Found"
        Dim cmdbanner As String
        Dim cmdarr(), tempcmdarr() As String
        Dim cmd_typed_words_cnt, oblstrng1, oblstrng2 As String
        Dim i, j, m As Integer
        cmd_response = ""
        ' Indexes 0 to 9 of commands and cmdindex are cleared, so both arrays must hold at least
        ' ten elements.
        For m = 0 To 9
            commands(m) = ""
            cmdindex(m) = 0
        Next
        If mode = "om" Then
            ' In operational mode the "omcmd " prefix is added in front of the banner text.
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If
        cmd_reply = ""
        ' Quotes are doubled and "[" is replaced with two quotes before the text is split into
        ' words.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "''")
        cmd_typed_split = Split(cmd_typed_banner, " ")

        cmd_edit = cmd_typed_split(0)
        ' Input typed without a space is completed as a first-level word only when
        ' procto_fillfirstlevelcommand allows it.
        If InStr(cmd_typed, " ") = 0 Then
            Dim flag1 As Boolean
            flag1 = procto_fillfirstlevelcommand(cmd_typed)
            If flag1 = True Then
                cmd_reply = Cmd_Fill_Level1(cmd_typed)
                flag1 = False
            Else
                cmd_reply = "Command Not Found"
            End If
        Else

            ' The banner is rebuilt from word 1 onward, dropping the first word of the split line.
            cmd_typed_banner = cmd_typed_split(1)

            For i = 2 To UBound(cmd_typed_split)
                cmd_typed_banner = cmd_typed_banner & " " & cmd_typed_split(i)
            Next

            ' banner text begins here 
            cmdbanner = cmd_typed_banner


            If InStr(cmdbanner, "[") <> 0 Then '1007
                tempcmdarr = Split(cmd_typed_banner, "[")

                ' Text between "[" and "]" has its spaces replaced by "SPACE" so the bracketed
                ' list stays one word when split on spaces; without a closing "]" the brackets are
                ' simply removed.
                If InStr(cmdbanner, "]") <> 0 Then '1007
                    cmdarr = Split(tempcmdarr(1), "]")

                    oblstrng1 = Replace(cmdarr(0), " ", "SPACE")
                    cmdbanner = tempcmdarr(0) & oblstrng1 & " " & cmdarr(1)
                    cmdbanner = RTrim(cmdbanner)
                Else

                    cmdbanner = Replace(cmdbanner, "[", "")
                    cmdbanner = Replace(cmdbanner, "]", "")
                End If

                tempcmdarr = Split(cmdbanner, " ")
                cmd_typed_split = Split(cmdbanner, " ")
                ' cmd_typed_words is the upper bound of the split minus one; for "interfaces
                ' ge-0/0/0 unit" the split has upper bound 2, giving 1.
                cmd_typed_words = UBound(cmd_typed_split) - 1
            Else
                cmd_typed_split = Split(cmd_typed_banner, " ")
                tempcmdarr = Split(cmd_typed_banner, " ")
                cmd_typed_words = UBound(cmd_typed_split) - 1
            End If
            cmd_reply = check_commandin_firstlevel(cmd_typed_split(0))
        End If

        command_complete = cmd_reply


    End Function

    ''' <summary>
    ''' Inserts a comment at search_string under the given hierarchy in the working configuration
    ''' file, then cleans up quote lines in jconfig_tmp1.jcf.
    ''' </summary>
    Private Sub comment_insert(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        ' Removes the first and last character of the hierarchy text; for example "[edit]" becomes
        ' "edit", which selects insertion at the top of the file.
        cmd_hirarchy = Strings.Left(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        cmd_hirarchy = Strings.Right(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        Dim tempfleinfo, tmeflename As String

        Dim filenum_Out, filenum_In As Integer
        Dim strtempdata, tempprnstr As String
        tmeflename = system_device
        tmeflename = "Begin " & tmeflename
        If cmd_hirarchy = "edit" Then
            procto_insert_commentatthetop(cmd_hirarchy, search_string, comment)
        Else
            procto_insert_comment(cmd_hirarchy, search_string, comment)
        End If
        filenum_In = FreeFile()
        FileOpen(filenum_In, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Input)
        filenum_Out = FreeFile()
        FileOpen(filenum_Out, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)

        ' When a line containing a double quote is followed by another quoted line, only the
        ' second is written; otherwise both lines are kept in order.
        Do While Not EOF(filenum_In)

            strtempdata = LineInput(filenum_In)
            If InStr(strtempdata, """") <> 0 Then
                tempprnstr = strtempdata
                strtempdata = LineInput(filenum_In)
                If (InStr(strtempdata, """") <> 0) Then
                    PrintLine(filenum_Out, strtempdata)
                Else
                    PrintLine(filenum_Out, tempprnstr)
                    PrintLine(filenum_Out, strtempdata)
                End If
            Else
                PrintLine(filenum_Out, strtempdata)
            End If
        Loop
        FileClose(filenum_In)
        FileClose(filenum_Out)
        ' The cleaned text in jconfig_tmp.jcf is copied back to jconfig_tmp1.jcf, so later steps
        ' read the cleaned version from the same file name.
        filenum_In = FreeFile()
        FileOpen(filenum_In, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        filenum_Out = FreeFile()
        FileOpen(filenum_Out, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        Do While Not EOF(filenum_In)

            strtempdata = LineInput(filenum_In)
            PrintLine(filenum_Out, strtempdata)
        Loop
        FileClose(filenum_In)
        FileClose(filenum_Out)
    End Sub

End Class
