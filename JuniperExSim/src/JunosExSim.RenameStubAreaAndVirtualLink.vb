' Provides helpers for a device configuration command line: reading a saved text configuration,
' validating typed commands against an OLE DB command table, writing a brace-nested statement
' file, and updating area rows for stub areas and virtual links. The methods share class state:
' `system_device` names the current device, `gstrpath` is the folder for the work files, `con` is
' the open database connection, and `cmd_status` and `commands` carry results back to callers.
' `CreateVirtualLink` keeps pending links in `gstrVLinkPair` between calls, so a link takes effect
' only after both of its ends have been configured.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    '****Function for config rename a interface,ospf area,bgp or ospfv3 sham-link without specifying the content to be renamed*****

    Private Function config_rename_check(router_vbles() As String, search_string As String, Optional router_vble_value As String = "") As Boolean
        ' Scans `jconfig_tmp.jcf` for the device block, follows nested Begin/End blocks down to
        ' the path in `search_string`, then checks the variable's value there. The first non-empty
        ' entry of `router_vbles` whose block is found decides the result, because `GoTo 10`
        ' leaves every loop at once.
        Dim config_file As Integer, i As Integer, j As Integer, ing_instructions() As String, lin As String
        Dim searched_line As String = "", cnt As Integer, star_encount As Boolean, bb As String, xx As Integer
        config_file = FreeFile()
        ' Starts as True, so a `router_vbles` with no non-empty entry gives True.
        star_encount = True
        Dim pie() As String, config_tmp() As String
        config_tmp = Split(search_string, " ")
        Dim search_cli As String
        search_cli = system_device
        ' The device section opens with a line that equals exactly "Begin <system_device>".
        search_cli = "Begin " & search_cli
        For j = 0 To UBound(router_vbles)
            If router_vbles(j) <> "" Then
                star_encount = False
                FileOpen(config_file, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
                Do Until EOF(config_file)
                    lin = LineInput(config_file)

                    If lin = search_cli Then

                        Do Until EOF(config_file)
                            lin = LineInput(config_file)

                            If InStr(lin, "Begin") <> 0 Then
                                ing_instructions = Split(Trim(lin))
                                ' `bb` is the full path of the block just opened. At the first
                                ' level the word "Begin" is dropped; deeper levels append their
                                ' words to the path already matched. For example, "Begin
                                ' protocols" gives "protocols", and then "Begin ospf" gives
                                ' "protocols ospf".
                                If searched_line = "" Then
                                    bb = ing_instructions(1)
                                    For i = 2 To UBound(ing_instructions)
                                        bb = bb & " " & ing_instructions(i)
                                    Next
                                Else
                                    bb = searched_line
                                    For i = 1 To UBound(ing_instructions)
                                        bb = bb & " " & ing_instructions(i)
                                    Next i
                                End If
                                ' The trailing spaces make this a whole-word prefix test, so "area
                                ' 1" does not match inside "area 10". `cnt = 0` ensures no skipped
                                ' block is still open.
                                If InStr(search_string & " ", bb & " ") = 1 And cnt = 0 Then

                                    searched_line = bb
                                    ' Compare mode 1 is text comparison, so this exact match
                                    ' ignores case, while the InStr prefix test above
                                    ' does not.
                                    If StrComp(search_string, bb, 1) = 0 Then
                                        ' Reads the key=value lines directly under the matched
                                        ' block. The first Begin or End line ends the search with
                                        ' False, so values in child blocks are never read.
                                        Do
                                            lin = LineInput(config_file)
                                            If InStr(lin, "Begin") = 0 And InStr(lin, "End") = 0 Then
                                                pie = Split(lin, "=")
                                                pie(0) = Trim(pie(0))
                                                xx = InStr(lin, pie(0))
                                                ' The first line whose trimmed key equals the
                                                ' variable decides the result, by comparing its
                                                ' trimmed value with `router_vble_value`.
                                                If pie(0) = router_vbles(j) Then
                                                    pie(1) = Trim(pie(1))
                                                    If pie(1) = router_vble_value Then
                                                        star_encount = True
                                                    End If
                                                    FileClose(config_file)
                                                    GoTo 10
                                                End If
                                            Else
                                                star_encount = False
                                                FileClose(config_file)
                                                GoTo 10
                                            End If
                                        Loop
                                    End If
                                Else
                                    ' A block that is not on the search path raises the depth, so
                                    ' Begin lines nested inside it are ignored until its End line
                                    ' lowers the depth again.
                                    cnt = cnt + 1
                                End If
                            Else
                                If InStr(lin, "End") <> 0 Then
                                    cnt = cnt - 1
                                End If
                            End If
                        Loop
                    End If
                Loop
                ' Reached when the block is not found. The result stays False and the next
                ' variable is tried.
                FileClose(config_file)
            End If
        Next
10:
        config_rename_check = star_encount
    End Function


    '****************************************************************************************************
    'Function name    :configmode_topcheck
    'Input parameters :1
    'Description      :This function checks whether a command typed at the Top Level is valid.
    '****************************************************************************************************
    Private Function configmode_topcheck(ByVal top_cmd As String) As Boolean
        ' Returns True for an empty command or a command that matches exactly one table row. In
        ' every other case the value stays False and `cmd_status` explains why ("yes", "no",
        ' "Ambigious Command" or empty).
        Dim valid_command As Boolean, strvalid As String, ascii_value As Integer
        Dim flag_alpha As Boolean, i As Integer, cmd2 As OleDbCommand, rd2 As OleDbDataReader
        Dim top_cmd_check As String, j As Integer, no_of_rows As Integer
        cmd_status = ""
        If top_cmd = "" Then
            'If an empty command is typed, the function will return "True".
            configmode_topcheck = True
        ElseIf top_cmd = "yes" Then
            ' Yes/no answers return False. The caller reads the answer from `cmd_status` instead.
            cmd_status = "yes"
        ElseIf top_cmd = "no" Then
            cmd_status = "no"
        Else
            'This function mainly checks whether the top_cmd is from A-Z,a-z or 0-9.If not an error message
            'will be displayed 

            flag_alpha = False
            strvalid = top_cmd
            ' On each pass, tests the leftmost remaining character and then strips it. The first
            ' character that is not an ASCII letter or digit stops the loop with False; for
            ' example, "set-x" fails at "-".
            For i = 1 To Len(top_cmd)
                ascii_value = Asc(Microsoft.VisualBasic.Left(strvalid, 1))
                If (ascii_value >= Asc("0") And ascii_value <= Asc("9")) Or (ascii_value >= Asc("A") And ascii_value <= Asc("Z")) Or (ascii_value >= Asc("a") And ascii_value <= Asc("z")) Then
                    flag_alpha = True
                Else
                    flag_alpha = False
                    Exit For
                End If
                strvalid = Microsoft.VisualBasic.Right(strvalid, Len(strvalid) - 1)
            Next i

            If flag_alpha = False Then
                configmode_topcheck = False
            Else
                'This part of the function mainly checks whether correct command is being entered.
                'The FOR LOOP is used for this purpose.

                flag_alpha = False
                ' The trailing % turns the LIKE into a prefix match, so an abbreviation finds the
                ' full command.
                top_cmd = top_cmd + "%"
                cmd2 = New OleDbCommand("SELECT * From configmode_cmds1 " & _
                                        "WHERE command like ? ", con)
                cmd2.Parameters.AddWithValue("?", top_cmd)
                rd2 = cmd2.ExecuteReader
                no_of_rows = 0
                ' The reader is forward-only, so the rows are counted first. The query is then run
                ' again to read the single match.
                Do While rd2.Read
                    no_of_rows = no_of_rows + 1
                Loop
                rd2.Close()
                ' Several prefix matches are reported as ambiguous. No match leaves `cmd_status`
                ' empty and returns False.
                If no_of_rows > 1 Then
                    cmd_status = "Ambigious Command"
                ElseIf no_of_rows = 1 Then
                    cmd2 = New OleDbCommand("SELECT * From configmode_cmds1 " & _
                                           "WHERE command like ? ", con)
                    cmd2.Parameters.AddWithValue("?", top_cmd)

                    rd2 = cmd2.ExecuteReader
                    rd2.Read()
                    ' Passes the full command name to the caller through `commands(0)`.
                    commands(0) = rd2.Item("command")
                    configmode_topcheck = True
                End If
                rd2.Close()
            End If
        End If

    End Function

    '****************************************************************************************************
    'Function name    : create_current_config
    'Input parameters : none
    'Description      :This function creates the current configuration file
    '****************************************************************************************************
    Private Sub create_current_config()
        ' Builds one nested statement from `cmds_show` and writes it to `config_stmt.txt`,
        ' replacing that file's contents.
        Dim i As Integer, cnt As Integer, config_statement As String, config_opened As Integer, j As Integer
        config_opened = FreeFile()
        Dim inst() As String, exist As Boolean
        exist = False

        ReDim inst(0)
        ' Index 0 is skipped, and element 1 must exist. Every "Begin" or "End" is removed in any
        ' letter case, even inside a word.
        For i = 1 To UBound(cmds_show)
            cmds_show(i) = Replace(cmds_show(i), "Begin", "", 1, -1, CompareMethod.Text)
            cmds_show(i) = Replace(cmds_show(i), "End", "", 1, -1, CompareMethod.Text)
            cmds_show(i) = Trim(cmds_show(i))
        Next i

        inst(UBound(inst)) = cmds_show(1)

        ' `inst` always keeps one empty slot at its end. That is why the loops below stop at
        ' `UBound(inst) - 1`.
        ReDim Preserve inst(UBound(inst) + 1)

        ' Adds each statement only once, in the order it is first seen. `cmds_show(1)` is already
        ' in `inst`, so it is skipped here.
        For i = 1 To UBound(cmds_show)
            exist = False
            For j = 0 To UBound(inst) - 1

                If cmds_show(i) = inst(j) Then

                    exist = True
                    Exit For
                End If
            Next


            If exist = False Then
                inst(UBound(inst)) = cmds_show(i)
                ReDim Preserve inst(UBound(inst) + 1)
            End If
        Next
        config_statement = inst(0)
        cnt = 0
        ' Each later statement opens a brace and is indented 4 spaces per level. For example,
        ' "a","b","c" give "a {", "    b {", "        c;", then "    }" and "}".
        For i = 1 To UBound(inst) - 1
            config_statement = config_statement & " {" & vbCrLf _
                 & Space(i * 4) & inst(i)
            cnt = cnt + 1
        Next
        config_statement = config_statement & ";"
        ' Closes `cnt` braces, with indentation shrinking from `(cnt-1)*4` spaces down to 0.
        For i = 1 To cnt
            config_statement = config_statement & vbCrLf _
                & Space((cnt - i) * 4) & "}"
        Next
        FileOpen(config_opened, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(config_opened, config_statement)
        FileClose(config_opened)
    End Sub

    '************************************************************************************************
    'Function name    : CreateStubArea,CreateNssa
    'Input parameters : two(intAreaId, strAreaType or area_num,inter_ip)
    'Description      : This function creates stub area and NSSA(not-so-stubby-area) and also checks 
    '                   whether the backbone area 0 is been declared as stub area. Checks whether 
    '                   transit or stub area are not creating a virtual link through stub or NSSA area.
    '                   Modified on nov 7 2006 - Covers VR-aware virtual-link creation
    '                   Checks whether for the router id self if vlink is given to that router
    '                   if given reports an error
    '************************************************************************************************
    Private Function CreateStubArea(ByVal intAreaId As Integer, ByVal strAreaType As String) As String
        ' Area 0 is rejected with a message. On success the result is Nothing, because the
        ' function value is never assigned.
        Dim cmd2 As OleDbCommand, rd2 As OleDbDataReader, dev_num As Integer
        If intAreaId = 0 Then
            CreateStubArea = "Backbone area(Area 0) cannot be set as stub type"
        Else
            ' The pattern has no wildcard, so this finds the device name as given. If no row is
            ' found, `dev_num` stays 0.
            cmd2 = New OleDbCommand("select dev_num from dev_names where dev_name like ? ", con)
            cmd2.Parameters.AddWithValue("?", system_device)
            rd2 = cmd2.ExecuteReader
            If rd2.HasRows = True Then
                rd2.Read()
                dev_num = CInt(rd2.Item(0))
            End If
            rd2.Close()
            ' Sets the type only on the row for this area and the current device.
            cmd2 = New OleDbCommand("UPDATE area_temp SET area_type  = ? where area_num = " & intAreaId & _
                                    " and dev_num = " & dev_num, con)
            cmd2.Parameters.AddWithValue("?", strAreaType)
            cmd2.ExecuteNonQuery()
        End If
    End Function

    ''' <summary>
    ''' A link needs two calls. The first call, from one end, records the pair "local&amp;peer" in
    ''' `gstrVLinkPair`. The matching call from the peer finds the reverse pair, marks areas as
    ''' connected to the backbone, and removes that pair. Only the stub rejection returns a message;
    ''' otherwise the result is Nothing.
    ''' </summary>
    Private Function CreateVirtualLink(ByVal intAreaId As Integer, ByVal strDevId As String) As String
        Dim cmd2 As OleDbCommand, rd2 As OleDbDataReader, check As Boolean
        Dim dev_name As String = "", tm As String = "", temp() As String, i As Integer, j As Integer, ddname As String = ""
        ' Finds which device owns the interface address `strDevId`. `dev_name` stays "" if no
        ' device owns it.
        cmd2 = New OleDbCommand("SELECT dev_names.dev_name FROM interface_details_temp INNER JOIN dev_names " & _
                                "ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip = ? ", con)
        cmd2.Parameters.AddWithValue("?", strDevId)
        rd2 = cmd2.ExecuteReader
        If rd2.HasRows = True Then
            rd2.Read()
            dev_name = rd2.Item(0)
        End If
        rd2.Close()
        check = True
        ' A row for this area number with type "T" or "S", on any device, rejects the link.
        cmd2 = New OleDbCommand("SELECT area_type FROM area_temp where area_num = " & intAreaId & " ", con)
        rd2 = cmd2.ExecuteReader
        Do While rd2.Read
            If rd2.Item(0) = "T" Or rd2.Item(0) = "S" Then
                check = False
                CreateVirtualLink = "Stub areas cannot act as transit areas"
                rd2.Close()
                Exit Function
            End If
        Loop
        rd2.Close()
        If check = True Then
            'To check whether this device belongs to the transit area
            check = False
            ' The local device must itself have the transit area.
            cmd2 = New OleDbCommand("SELECT area_temp.area_num FROM area_temp INNER JOIN dev_names " & _
                                    "ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
            cmd2.Parameters.AddWithValue("?", system_device)
            rd2 = cmd2.ExecuteReader
            Do While rd2.Read
                If rd2.Item(0) = intAreaId Then
                    check = True
                    Exit Do
                End If
            Loop
            rd2.Close()
        End If
        If check = True Then
            check = False 'Absolute condition is that the match should be on same VR
            ' Either the local device or the peer must have an area 0 row. `ddname` records which
            ' device that first row belongs to.
            cmd2 = New OleDbCommand("SELECT area_temp.area_num,dev_names.dev_name FROM area_temp INNER JOIN dev_names " & _
                                  "ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? " & _
                                  "or dev_names.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
            cmd2.Parameters.AddWithValue("?", system_device)
            cmd2.Parameters.AddWithValue("?", strDevId)

            rd2 = cmd2.ExecuteReader
            Do While rd2.Read
                If rd2.Item(0) = 0 Then
                    ddname = rd2.Item(1)
                    check = True
                    Exit Do
                End If
            Loop
            rd2.Close()
        End If
        If check = True Then 'checking whether connecting router is in same VR
            ' A stored "peer&local" pair means the peer configured its end first, so this call
            ' completes the link.
            For i = 0 To UBound(gstrVLinkPair)
                If gstrVLinkPair(i) = dev_name & system_device Then
                    check = False 'vlink to other virtual router created
                    Dim tp As String = system_device
                    ' Chooses the end whose name differs from the area 0 row found: the peer if
                    ' that row was the local device's, otherwise the local device.
                    If ddname = system_device Then tp = dev_name
                    ' Marks every area row of the chosen device as connected to the backbone.
                    cmd2 = New OleDbCommand("UPDATE area_temp SET  con_to_backbone  = true where dev_num = (SELECT dev_num FROM dev_names where dev_name = ?)", con)
                    cmd2.Parameters.AddWithValue("?", tp)
                    cmd2.ExecuteNonQuery()
                    cmd2 = New OleDbCommand("SELECT area_temp.area_num FROM area_temp INNER JOIN dev_names " & _
                                            "ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
                    cmd2.Parameters.AddWithValue("?", tp)
                    rd2 = cmd2.ExecuteReader
                    ' Then marks every row, on any device, that shares one of that device's area
                    ' numbers.
                    Do While rd2.Read
                        cmd2 = New OleDbCommand("UPDATE area_temp SET con_to_backbone = true where area_num = ?", con)
                        cmd2.Parameters.AddWithValue("?", rd2.Item(0))
                        cmd2.ExecuteNonQuery()
                    Loop
                    rd2.Close()
                    ' Removes the completed pair by shifting later entries down and shrinking the
                    ' array.
                    For j = i To UBound(gstrVLinkPair) - 1
                        gstrVLinkPair(j) = gstrVLinkPair(j + 1)
                    Next j
                    If UBound(gstrVLinkPair) > 0 Then
                        ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) - 1)
                    End If
                    GoTo 30
                End If
            Next i
        End If
30:
        ' Reached only when no reverse pair was found. Records this end's pair, reusing the last
        ' slot if it is empty. `gstrVLinkPair` must already be allocated.
        If check = True Then
            If gstrVLinkPair(UBound(gstrVLinkPair)) <> "" Then
                ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) + 1)
                gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & dev_name
            Else
                gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & dev_name
            End If
        End If
    End Function

    '****************************************************************************************************
    'Function name    : delete_check
    'Input parameters : cmd_typed as string
    'Description      : This function checks whether the correct command is typed for before deleting
    '                   all the subcommands under a command.
    '**************************************************************************************************** 
    Private Sub delete_check(ByVal cmd_typed As String)
        ' Sets only `cmd_status`: a single word gets the confirmation prompt, while more than one
        ' word is reported as not found.
        Dim cmd_str() As String
        cmd_str = Split(cmd_typed)
        If UBound(cmd_str) > 0 Then
            cmd_status = "Command not found"
        Else
            cmd_status = "Delete everything under this level? [yes/no] (no) "
        End If
    End Sub
End Class
