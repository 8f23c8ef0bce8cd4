' Simulates parts of a Junos switch CLI on top of OleDb temp tables reached through the shared
' connection con. It writes policy statements out as an indented text block, checks STP priority
' values, masks dotted addresses, moves the "[edit ...]" banner for top and up, and squeezes
' whitespace in typed input. The update routines share one pattern: look up dev_num for
' system_device, then write into a temp table from the tokens in the shared commands array, then
' call a save routine. The commands array must therefore already be filled when they run.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class JunosExSim
	Inherits System.Windows.Forms.UserControl

#Region "Policy statement implementation"
    ''' <summary>
    ''' For each from_matchconditions_temp row of this device, finds the then action by policy name
    ''' (column 1) and nests policy, term, from and then blocks at 10, 15, 20 and 25 spaces inside a
    ''' "policy-options" block.
    ''' </summary>
    Private Sub store_policystatement_tofile()
        Dim obj As OleDb.OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader

        Dim filename As Integer
        filename = FreeFile()
        Dim strtofile As String
        Dim strtofile_thenact As String
        strtofile = ""
        strtofile_thenact = ""
        Dim dev_num As Integer
        dev_num = function_toretdevicenumber(system_device)
        obj = New OleDb.OleDbCommand("select * from from_matchconditions_temp where dev_num=" & dev_num, con)
        reader = obj.ExecuteReader()
        Do While reader.Read
            obj = New OleDb.OleDbCommand("select * from then_actions_temp where dev_num=" & dev_num & " and policy_name=?", con)
            obj.Parameters.AddWithValue("?", reader.Item(1))
            reader1 = obj.ExecuteReader()
            ' Cleared on every pass so that a policy without a then action does not reuse the
            ' previous policy's block.
            strtofile_thenact = ""
            If reader1.HasRows Then
                ' Only the first matching action row is used, and its column 3 text goes into the
                ' block as it is.
                reader1.Read()
                strtofile_thenact = Space(20) & "then{" & vbCrLf & Space(25) & reader1.Item(3) & vbCrLf & Space(20) & "}"
            End If
            reader1.Close()
            strtofile = strtofile & vbCrLf & Space(10) & "Policy-statement " & reader.Item(1) & "{" & vbCrLf & _
            Space(15) & "term " & reader.Item(2) & "{" & vbCrLf & Space(20) & "from{" & vbCrLf & Space(25) & "protocol " & reader.Item(3) _
            & vbCrLf & Space(20) & "}" & vbCrLf & strtofile_thenact & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
        Loop
        reader.Close()
        ' With no match rows the file still gets the wrapper, holding just an empty line.
        strtofile = Space(5) & "policy-options {" & vbCrLf & strtofile & vbCrLf & Space(5) & "}"
        ' OpenMode.Output replaces the whole file each time, so it holds only the policies now in
        ' the table.
        FileOpen(filename, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(filename, strtofile)
        FileClose(filename)
    End Sub
    ''' <summary>
    ''' Accepts 0 or a multiple of 16 from 16 up to 240. For example "32" matches at i=2, "20" never
    ''' matches, and "256" fails because the loop stops at 16*15=240.
    ''' </summary>
    Private Function stpinterface_priority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim nvalue As Long
        stpinterface_priority_checking = False
        If number_check(identifier_value) Then
            ' With Option Strict Off the string is compared to the number as a number.
            If identifier_value = 0 Then
                stpinterface_priority_checking = True
            ElseIf identifier_value > 0 Then
                For i = 1 To 15
                    nvalue = 16 * i
                    nvalue = nvalue & ""
                    If identifier_value = nvalue Then
                        stpinterface_priority_checking = True
                        Exit For
                    End If
                Next i
            End If
        End If

    End Function
    Private Function subnetanding(ByVal ip As String, ByVal maskip As String) As String
        Dim ipbits() As String
        Dim maskbits() As String
        Dim returnval As String
        Dim count As Integer

        ipbits = Split(ip, ".", -1, CompareMethod.Binary)

        maskbits = Split(maskip, ".", -1, CompareMethod.Binary)
        ' The Long result is turned into a string implicitly, and the later octets are appended to
        ' it.
        returnval = CType(ipbits(0), Long) And CType(maskbits(0), Long)
        For count = 1 To 3
            returnval = returnval & "." & (CType(ipbits(count), Long) And CType(maskbits(count), Long))
        Next count
        subnetanding = returnval
    End Function
#End Region
    ''' <summary>
    ''' A lone token resets the banner to "[edit]". With more tokens, a leading word is dropped when
    ''' the second is "edit" or "set", so "top edit protocols stp" becomes "edit protocols stp".
    ''' That text is then checked as a statement path.
    ''' </summary>
    Private Sub top_check(ByVal cmd_typed As String)
        Dim temp As String
        Dim tempcommands() As String
        Dim currcommand As String
        Dim cmnds() As String
        Dim cmdcount As Integer
        cmnds = Split(cmd_typed, " ", -1, CompareMethod.Binary)
        If UBound(cmnds) = 0 Then
            cmd_banner = "[edit]"
            not_bkspace = True
        Else
            cmd_response = ""
            ' Dropping the first and last characters strips the brackets, so "[edit protocols]"
            ' becomes "edit protocols".
            temp = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
            temp = Microsoft.VisualBasic.Right(temp, Len(temp) - 1)
            tempcommands = Split(temp)
            If UBound(tempcommands) > 0 Then
                currcommand = tempcommands(1)
                For i = 2 To UBound(tempcommands)
                    currcommand = currcommand & " " & tempcommands(i)
                Next i
            End If
            If UBound(cmnds) > 0 Then
                If UBound(cmnds) > 1 Then
                    If cmnds(1) = "edit" Or cmnds(1) = "set" Then
                        cmd_typed = cmnds(1)
                        For i = 2 To UBound(cmnds)
                            cmd_typed = cmd_typed & " " & cmnds(i)
                        Next i

                    End If
                End If
            End If

            mode = "cm"
            ' VB's And does not short-circuit, so statementpath_check runs even when the second
            ' token is not "edit". The banner changes only when both checks pass.
            If statementpath_check(cmd_typed) And cmnds(1) = "edit" Then
                cmd_banner = "[edit"
                ' The banner is rebuilt from the non-empty entries among the first ten slots of
                ' commands, as they stand after statementpath_check.
                For cmdcount = 0 To 9
                    If commands(cmdcount) <> "" Then
                        cmd_banner = cmd_banner & " " & commands(cmdcount)
                    End If
                Next
                cmd_banner = cmd_banner & "]"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collapses tabs and runs of spaces into single spaces. It first joins the non-empty
    ''' tab-separated pieces with spaces, then drops the empty pieces left by repeated spaces. For
    ''' example "set&lt;tab&gt;&lt;tab&gt;protocols  stp" gives "set protocols stp". Leading
    ''' whitespace shrinks to one space rather than vanishing, and an empty query returns Nothing
    ''' because the result is never assigned.
    ''' </summary>
    Private Function Trim_spaces(ByVal query As String) As String
        Dim str, newstr As String
        Dim strarray() As String
        Dim cnt As Integer
        If query <> "" Then
            strarray = Split(query, vbTab)
            str = strarray(0)
            For cnt = 1 To UBound(strarray)
                If strarray(cnt) <> "" Then
                    If Asc(strarray(cnt)) <> 9 Then
                        str = str & " " & strarray(cnt)
                    End If
                End If
            Next cnt
            If str <> "" Then
                strarray = Split(str, " ")
                str = strarray(0)
                For cnt = 1 To UBound(strarray)
                    If strarray(cnt) <> "" Then
                        If Asc(strarray(cnt)) <> 9 Then
                            str = str & " " & strarray(cnt)
                        End If
                    End If
                Next cnt
            End If
            newstr = str
            Trim_spaces = newstr
        End If
    End Function
    Private Function up_check(ByVal cmd_typed As String) As Boolean
        ' The failure message is set up front and cleared only when a level is found. A multi-word
        ' command leaves it set and changes nothing else.
        cmd_status = "Cannot move to the required level"
        Dim temp As String
        Dim tempcommands() As String
        Dim cmnds() As String
        Dim cmdcount1 As Integer
        ' The function returns True on every path, so callers learn the outcome only through
        ' cmd_status and cmd_banner.
        up_check = True
        cmnds = Split(cmd_typed, " ")
        If UBound(cmnds) = 0 Then
            temp = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
            temp = Microsoft.VisualBasic.Right(temp, Len(temp) - 1)
            ' Each pass drops the last word of the path and tests the shorter path, until
            ' statementpath_check accepts it or only "edit" is left. For example "[edit protocols
            ' stp interface]" tries "edit protocols stp" first. At "[edit]" the loop finds no
            ' words to copy, so it still ends at "[edit]".
            While True
                tempcommands = Split(temp, " ")
                ' Index 0 always holds "edit" and is rebuilt here, so the loop copies only indices
                ' 1 to UBound-1.
                temp = "edit"
                For cmdcount1 = 1 To UBound(tempcommands) - 1
                    temp = temp & " " & tempcommands(cmdcount1)
                Next cmdcount1
                mode = "cm"
                'Made a function call to be sure that it is an edit path.Dont move beyond the edit path.
                If temp = "edit" Then
                    cmd_banner = temp
                    cmd_banner = "[" & cmd_banner & "]"
                    cmd_status = ""
                    Exit While
                ElseIf statementpath_check(temp) Then
                    cmd_banner = temp
                    cmd_banner = "[" & cmd_banner & "]"
                    cmd_status = ""
                    Exit While
                End If
            End While
            not_bkspace = True
        Else

        End If
    End Function
    ''' <summary>
    ''' Always inserts a new hold-time row and never updates one, taking the up value from
    ''' commands(4) and the down value from commands(6). The config file is written right after.
    ''' </summary>
    Private Sub update_interface_details_table(ByVal strinface As String)
        Dim obj As OleDb.OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_num As Integer

        ' LIKE on the device name assumes system_device has a row in dev_names. Only the first
        ' match's dev_num is used, and every table write below is keyed on it.
        obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        obj.Parameters.AddWithValue("?", system_device)
        reader = obj.ExecuteReader
        reader.Read()
        dev_num = reader.Item(0)
        reader.Close()
        obj = New OleDb.OleDbCommand("Insert into interface_holdtime_temp(int_name,up_holdtime,down_holdtime,dev_num) values(?,?,?," & dev_num & ")", con)
        obj.Parameters.AddWithValue("?", strinface & "")
        obj.Parameters.AddWithValue("?", commands(4))
        obj.Parameters.AddWithValue("?", commands(6))
        obj.ExecuteNonQuery()
        save_holdtimeto_conffile(strinface)
    End Sub
    ''' <summary>
    ''' commands(2) is either "all" or an interface name, commands(3) picks the PoE column and
    ''' commands(4) gives its value. The guard-band and management checks on commands(1) run
    ''' separately afterwards, and the PoE config file is always rewritten.
    ''' </summary>
    Private Sub update_poetable()
        Dim obj As OleDb.OleDbCommand
        Dim reader As OleDbDataReader
        Dim strclass As String
        Dim dev_num As Integer
        strclass = "class"
        obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        obj.Parameters.AddWithValue("?", system_device)
        reader = obj.ExecuteReader
        reader.Read()
        dev_num = reader.Item(0)
        reader.Close()
        ' "all" updates every poe_intdetails_temp row of the device. The other branch limits the
        ' update to the interface named in commands(2).
        If commands(2) = "all" Then
            If commands(3) = "maximum-power" Then
                obj = New OleDb.OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & dev_num, con)
                obj.Parameters.AddWithValue("?", commands(4))
                obj.ExecuteNonQuery()
            ElseIf commands(3) = "priority" Then
                obj = New OleDb.OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & dev_num, con)
                obj.Parameters.AddWithValue("?", commands(4) & "")
                obj.ExecuteNonQuery()
            ElseIf commands(3) = "disable" Then
                obj = New OleDb.OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & dev_num, con)
                obj.ExecuteNonQuery()
            End If
        Else
            If commands(3) = "maximum-power" Then
                obj = New OleDb.OleDbCommand("update poe_intdetails_temp set max_power=?" & _
                " where dev_num=" & dev_num & " and int_name=?", con)
                obj.Parameters.AddWithValue("?", commands(4))
                obj.Parameters.AddWithValue("?", commands(2) & "")
                obj.ExecuteNonQuery()

            ElseIf commands(3) = "priority" Then
                obj = New OleDb.OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & dev_num & " and int_name=?", con)
                obj.Parameters.AddWithValue("?", commands(4) & "")
                obj.Parameters.AddWithValue("?", commands(2) & "")
                obj.ExecuteNonQuery()


            ElseIf commands(3) = "disable" Then
                obj = New OleDb.OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & dev_num & " and int_name=?", con)
                obj.Parameters.AddWithValue("?", commands(2) & "")
                obj.ExecuteNonQuery()


            End If
        End If

        ' guard_band and poemanage keep the last value typed. The device row in poe_details_temp
        ' is updated when it exists and inserted otherwise.
        If commands(1) = "guard-band" Then
            guard_band = commands(2)
            obj = New OleDb.OleDbCommand("select * from poe_details_temp where dev_ref=" & dev_num, con)
            reader = obj.ExecuteReader
            If reader.HasRows Then
                obj = New OleDb.OleDbCommand("update poe_details_temp set poe_guardband=? where dev_ref=" & dev_num, con)
                obj.Parameters.AddWithValue("?", commands(2))
                obj.ExecuteNonQuery()
            Else
                ' A new guard-band row gets "class" as its management value, so poe_management is
                ' never left empty on insert.
                obj = New OleDb.OleDbCommand("insert into poe_details_temp(poe_guardband,poe_management,dev_ref) values(?,'" & strclass & "'," & dev_num & ")", con)
                obj.Parameters.AddWithValue("?", commands(2))
                obj.ExecuteNonQuery()
            End If
            reader.Close()

        ElseIf commands(1) = "management" Then
            poemanage = commands(2)
            obj = New OleDb.OleDbCommand("select * from poe_details_temp where dev_ref=" & dev_num, con)
            reader = obj.ExecuteReader
            If reader.HasRows Then
                obj = New OleDb.OleDbCommand("update poe_details_temp set poe_management=? where dev_ref=" & dev_num, con)
                obj.Parameters.AddWithValue("?", commands(2) & "")
                obj.ExecuteNonQuery()
            Else
                obj = New OleDb.OleDbCommand("insert into poe_details_temp(poe_management,dev_ref) values(?," & dev_num & ")", con)
                obj.Parameters.AddWithValue("?", commands(2) & "")
                obj.ExecuteNonQuery()
            End If
            reader.Close()

        End If
        save_poedetailsto_conffile()

    End Sub
    ''' <summary>
    ''' Device-wide STP settings take their value from commands(3) and match rows by dev_name.
    ''' Per-interface settings match by dev_num and interface name, and an interface row is inserted
    ''' when checkfor_intname reports none exists. The STP config file is rewritten at the end.
    ''' </summary>
    Private Sub update_stptable()
        Dim obj As OleDb.OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_num As Integer
        obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        obj.Parameters.AddWithValue("?", system_device)
        reader = obj.ExecuteReader
        reader.Read()
        dev_num = reader.Item(0)
        reader.Close()
        If commands(2) = "bridge-priority" Then
            obj = New OleDb.OleDbCommand("update stp_details_temp set bridge_priority=?" _
            & " where dev_name=?", con)
            obj.Parameters.AddWithValue("?", commands(3))
            obj.Parameters.AddWithValue("?", system_device)
            obj.ExecuteNonQuery()
        ElseIf commands(2) = "forward-delay" Then

            obj = New OleDb.OleDbCommand("update stp_details_temp set forward_delay=?" _
            & " where dev_name=?", con)
            obj.Parameters.AddWithValue("?", commands(3))
            obj.Parameters.AddWithValue("?", system_device)
            obj.ExecuteNonQuery()

        ElseIf commands(2) = "hello-time" Then

            obj = New OleDb.OleDbCommand("update stp_details_temp set hello_time=?" _
            & " where dev_name=?", con)
            obj.Parameters.AddWithValue("?", commands(3))
            obj.Parameters.AddWithValue("?", system_device)
            obj.ExecuteNonQuery()

        ElseIf commands(2) = "max-age" Then

            obj = New OleDb.OleDbCommand("update stp_details_temp set max_age=?" _
            & " where dev_name=?", con)
            obj.Parameters.AddWithValue("?", commands(3))
            obj.Parameters.AddWithValue("?", system_device)
            obj.ExecuteNonQuery()

        ElseIf commands(2) = "disable" Then

            ' Disabling stores 1 in stp_status, and no branch here sets it back.
            obj = New OleDb.OleDbCommand("update stp_details_temp set stp_status = 1 " _
            & " where dev_name=?", con)
            obj.Parameters.AddWithValue("?", system_device)
            obj.ExecuteNonQuery()


        ElseIf commands(2) = "interface" And commands(3) <> "all" Then


            ' The edge column stores the keyword "edge" itself rather than a flag.
            If commands(4) = "edge" Then

                If checkfor_intname(commands(3)) Then
                    obj = New OleDb.OleDbCommand("update stp_interfacedet_temp set edge=?" _
                      & " where int_name=? and dev_num=" & dev_num, con)
                    obj.Parameters.AddWithValue("?", commands(4) & "")
                    obj.Parameters.AddWithValue("?", commands(3) & "")
                Else
                    obj = New OleDb.OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & dev_num & ",?)", con)
                    obj.Parameters.AddWithValue("?", commands(3) & "")
                    obj.Parameters.AddWithValue("?", commands(4) & "")
                    obj.Parameters.AddWithValue("?", system_device)
                End If
                obj.ExecuteNonQuery()


            ElseIf commands(4) = "no-root-port" Then
                ' no-root-port stores a fixed 1 and takes no value token.
                If checkfor_intname(commands(3)) Then
                    obj = New OleDb.OleDbCommand("update stp_interfacedet_temp set norootport= 1" _
                      & " where int_name=? and dev_num=" & dev_num, con)
                    obj.Parameters.AddWithValue("?", commands(3) & "")


                Else
                    obj = New OleDb.OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & "," & dev_num & ",?)", con)
                    obj.Parameters.AddWithValue("?", commands(3) & "")
                    obj.Parameters.AddWithValue("?", system_device)
                End If
                obj.ExecuteNonQuery()

            ElseIf commands(4) = "mode" Then
                ' mode and priority read their value from commands(5), one token after the keyword
                ' in commands(4).
                If checkfor_intname(commands(3)) Then
                    obj = New OleDb.OleDbCommand("update stp_interfacedet_temp set mode=?" _
                     & " where int_name=? and dev_num=" & dev_num, con)
                    obj.Parameters.AddWithValue("?", commands(5) & "")
                    obj.Parameters.AddWithValue("?", commands(3) & "")

                Else
                    obj = New OleDb.OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & dev_num & ",?)", con)
                    obj.Parameters.AddWithValue("?", commands(3) & "")
                    obj.Parameters.AddWithValue("?", commands(5) & "")
                    obj.Parameters.AddWithValue("?", system_device)


                End If
                obj.ExecuteNonQuery()


            ElseIf commands(4) = "priority" Then
                If checkfor_intname(commands(3)) Then
                    obj = New OleDb.OleDbCommand("update stp_interfacedet_temp set port_priority=?" _
                    & " where int_name=? and dev_num=" & dev_num, con)
                    obj.Parameters.AddWithValue("?", commands(5))
                    obj.Parameters.AddWithValue("?", commands(3) & "")


                Else
                    obj = New OleDb.OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & dev_num & ",?)", con)
                    obj.Parameters.AddWithValue("?", commands(3) & "")
                    obj.Parameters.AddWithValue("?", commands(5))
                    obj.Parameters.AddWithValue("?", system_device)


                End If
                obj.ExecuteNonQuery()
            End If
        ElseIf commands(2) = "interface" And commands(3) = "all" Then
            ' Applying a setting to all interfaces is left to updateallstp_interfaces with this
            ' device's number.
            updateallstp_interfaces(dev_num)
        End If
        save_stptable_dettoconffile()
    End Sub
End Class
