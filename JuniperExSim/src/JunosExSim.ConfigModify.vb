' Edits a simulated device configuration kept as indented text in jconfig_tmp.jcf under gstrpath,
' where each block opens with a "Begin <name>" line and closes with an "End" line, and counts
' candidate next-hop interfaces from the database. The two edit routines stream jconfig_tmp.jcf
' into jconfig_tmp1.jcf while tracking the block path below the "Begin <system_device>" line, and
' either rewrite a "name = value" line or insert one, then copy the result back into
' jconfig_tmp.jcf. Both append matched Begin lines and changed lines to the shared cmds_show array
' and set the shared configured and config_modified flags. The two counting functions query con
' for a device's interface rows, filter them, and call interfaceup_check and, for protocol "o",
' ospf_area_cond_check.
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.Math

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl


#Region "Config ModifySubroutine"
    ''' <summary>
    ''' Sets each name in router_vbles to router_vble_value inside the block whose path equals
    ''' search_string. A path is the words after each nested Begin, joined by spaces. Each name gets
    ''' its own full read-and-rewrite pass of the file. For example, search_string "protocols ospf"
    ''' selects a "Begin ospf" block nested directly under "Begin protocols".
    ''' </summary>
    Private Sub config_modify(ByVal router_vbles() As String, ByVal search_string As String, Optional ByVal router_vble_value As String = "")
        Dim ele() As String
        Dim levelss As Integer
        Dim blank_pointer, lvl, configured_already, hold_up_down_index As Integer
        Dim space_num() As String
        Dim ff_jconfig_tmp, ff_jconfig_tmp1, free_file_no As Integer
        Dim fix_str, nextLine, vble_line As String
        Dim nextLine_arr() As String
        Dim added_cmdstr As String
        Dim router_vble_arr() As String
        Dim cmd_typed As String
        Dim blanks_len0, blanks_len1, blankk, ii, ii_tobe_enterd, intt, value_in_built, tobe_upd_value As Integer

        ' A value containing the marker SPACE becomes a bracketed list. For example, "1SPACE2"
        ' turns into "[1 2]".
        If InStr(router_vble_value, "SPACE") <> 0 Then 'mod { }by replace instead of "
            router_vble_value = Replace(router_vble_value, "SPACE", " ")
            router_vble_value = "[" & router_vble_value & "]"
        End If

        If search_string <> "" Then
            router_vble_arr = Split(search_string, " ")
        Else
            ' Splitting a lone space gives two empty entries, so router_vble_arr is never empty.
            ' search_string is then reset to empty, and InStr on an empty string returns 0. As a
            ' result no block path matches and every line is copied unchanged.
            search_string = " "
            router_vble_arr = Split(search_string, " ")
            search_string = ""
        End If

        ' proper system device name
        fix_str = system_device

        'add "Begin " for system device
        fix_str = "Begin " & fix_str

        ' Every pass reads jconfig_tmp.jcf and rewrites jconfig_tmp1.jcf from the start; each pass
        ' then copies jconfig_tmp1.jcf back to jconfig_tmp.jcf so the next pass sees its edits.
        For ii_tobe_enterd = 0 To UBound(router_vbles)

            ' Empty names are skipped and neither file is touched. added_cmdstr holds the matched
            ' path so far, and configured_already counts unmatched blocks that are open. Both
            ' restart for each name.
            If router_vbles(ii_tobe_enterd) <> "" Then
                added_cmdstr = ""
                configured_already = 0
                'temprorary filw 
                ff_jconfig_tmp = FreeFile()
                FileOpen(ff_jconfig_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)

                ff_jconfig_tmp1 = FreeFile()
                FileOpen(ff_jconfig_tmp1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

                While Not EOF(ff_jconfig_tmp) ' Try reading the first line of text.

                    nextLine = LineInput(ff_jconfig_tmp)

                    ' Only the block opened by exactly "Begin <system_device>" is searched.
                    If nextLine = fix_str Then

                        PrintLine(ff_jconfig_tmp1, nextLine)

                        While Not EOF(ff_jconfig_tmp)

                            nextLine = LineInput(ff_jconfig_tmp)

                            If InStr(nextLine, "Begin") <> 0 Then
                                ' Trim and Split drop the indent, so element 0 is the word Begin.
                                ' Before any match, the path is the remaining words. After a
                                ' match, they are appended to added_cmdstr, so "Begin ospf" under
                                ' a matched "protocols" yields "protocols ospf".
                                nextLine_arr = Split(Trim(nextLine), " ")

                                If added_cmdstr = "" Then
                                    cmd_typed = nextLine_arr(1)
                                    For ii = 2 To UBound(nextLine_arr)
                                        cmd_typed = cmd_typed & " " & nextLine_arr(ii)
                                    Next

                                Else
                                    cmd_typed = added_cmdstr
                                    For ii = 1 To UBound(nextLine_arr)
                                        cmd_typed = cmd_typed & " " & nextLine_arr(ii)
                                    Next
                                End If

                                space_num = Split(cmd_typed)

                                ' A block is followed only if its path occurs in search_string and
                                ' no unmatched block is open. A substring cannot contain more
                                ' spaces than search_string, so UBound(space_num) never exceeds
                                ' UBound(router_vble_arr) here.
                                If InStr(search_string, cmd_typed) <> 0 And configured_already = 0 Then

                                    ' The last word of the path must equal the search word at the
                                    ' same depth. For example, with search "protocols ospf3", the
                                    ' path "protocols ospf" passes InStr but fails here, because
                                    ' "ospf" differs from "ospf3".
                                    If router_vble_arr(UBound(space_num)) = space_num(UBound(space_num)) Then

                                        added_cmdstr = cmd_typed
                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                        cmds_show(UBound(cmds_show)) = nextLine

                                        ' StrComp with CompareMethod.Text ignores letter case when
                                        ' deciding that this block is the target.
                                        If StrComp(search_string, cmd_typed, CompareMethod.Text) = 0 Then
                                            PrintLine(ff_jconfig_tmp1, nextLine)
                                            ' Scans the target block's body. The loop ends only
                                            ' through one of the Exit While branches below, and
                                            ' each of them first copies the rest of the file.
                                            While True

                                                nextLine = LineInput(ff_jconfig_tmp)

                                                If InStr(nextLine, "Begin") = 0 And InStr(nextLine, "End") = 0 Then
                                                    ele = Split(nextLine, "=")
                                                    ele(0) = Trim(ele(0))
                                                    ' The key is the text before the first "=", trimmed.
                                                    ' levelss is its 1-based column, so Space(levelss -
                                                    ' 1) restores the original indent when the line is
                                                    ' rebuilt.
                                                    levelss = InStr(nextLine, ele(0))

                                                    ' An existing setting is rebuilt as "name = value"
                                                    ' at its old indent, and the rest of the file is
                                                    ' copied. Only the first matching line in the block
                                                    ' changes.
                                                    If ele(0) = router_vbles(ii_tobe_enterd) Then
                                                        nextLine = Space(levelss - 1) & ele(0) & " = " & router_vble_value
                                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                                        cmds_show(UBound(cmds_show)) = nextLine

                                                        configured = True
                                                        config_modified = True
                                                        PrintLine(ff_jconfig_tmp1, nextLine)
                                                        While Not EOF(ff_jconfig_tmp)
                                                            nextLine = LineInput(ff_jconfig_tmp)
                                                            PrintLine(ff_jconfig_tmp1, nextLine)
                                                        End While
                                                        Exit While
                                                    End If

                                                    PrintLine(ff_jconfig_tmp1, nextLine)
                                                Else
                                                    ' Reaching a nested Begin or an End before finding
                                                    ' the name means it is absent, so a new line is
                                                    ' inserted before that line. The new line takes the
                                                    ' Begin line's indent, or five spaces more than an
                                                    ' End line's indent: End at column 5 gives levelss
                                                    ' 10 and nine spaces.
                                                    If InStr(nextLine, "Begin") <> 0 Then
                                                        levelss = InStr(nextLine, "Begin")
                                                    ElseIf InStr(nextLine, "End") <> 0 Then
                                                        levelss = InStr(nextLine, "End")
                                                        levelss = levelss + 5
                                                    End If

                                                    ' This inserted line is not added to cmds_show, and
                                                    ' configured and config_modified are left unchanged.
                                                    vble_line = Space(levelss - 1) & router_vbles(ii_tobe_enterd) & " = " & router_vble_value

                                                    PrintLine(ff_jconfig_tmp1, vble_line)
                                                    PrintLine(ff_jconfig_tmp1, nextLine)

                                                    While Not EOF(ff_jconfig_tmp)
                                                        nextLine = LineInput(ff_jconfig_tmp)
                                                        PrintLine(ff_jconfig_tmp1, nextLine)
                                                    End While
                                                    Exit While
                                                End If

                                            End While
                                        Else
                                            PrintLine(ff_jconfig_tmp1, nextLine)
                                        End If

                                    Else
                                        ' A path that occurs in search_string but differs at its
                                        ' last word is treated as an unmatched block.
                                        PrintLine(ff_jconfig_tmp1, nextLine)
                                        configured_already = configured_already + 1
                                    End If
                                Else
                                    ' Entering an unmatched block raises configured_already, so
                                    ' Begin lines nested inside it are not tested until its End
                                    ' brings the count back to 0.
                                    PrintLine(ff_jconfig_tmp1, nextLine)
                                    configured_already = configured_already + 1
                                End If

                            Else
                                ' InStr finds End anywhere in the line and lowers the count of
                                ' open unmatched blocks.
                                If InStr(nextLine, "End") <> 0 Then
                                    configured_already = configured_already - 1
                                    PrintLine(ff_jconfig_tmp1, nextLine)

                                Else
                                    PrintLine(ff_jconfig_tmp1, nextLine)
                                End If
                            End If

                        End While
                    Else
                        ' Lines outside the device block are copied as they are.
                        PrintLine(ff_jconfig_tmp1, nextLine)

                    End If

                End While

                FileClose(ff_jconfig_tmp)

                FileClose(ff_jconfig_tmp1)
                FileCopy(gstrpath & "\jconfig_tmp1.jcf", gstrpath & "\jconfig_tmp.jcf")
            End If

        Next
        'copy & paste iow tmp1 to tmp
        ff_jconfig_tmp = FreeFile()
        ' Output mode empties jconfig_tmp.jcf, and it is then refilled line by line from
        ' jconfig_tmp1.jcf.
        FileOpen(ff_jconfig_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)

        ff_jconfig_tmp1 = FreeFile()
        FileOpen(ff_jconfig_tmp1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Input)

        While Not EOF(ff_jconfig_tmp1)

            nextLine = LineInput(ff_jconfig_tmp1)
            PrintLine(ff_jconfig_tmp, nextLine)

        End While

        FileClose(ff_jconfig_tmp)

        FileClose(ff_jconfig_tmp1)

    End Sub
#End Region


#Region "Config Modify subroutine only excption cmds"

    ''' <summary>
    ''' Single-pass edit used for hold-time. In the block whose path equals search_string, a line
    ''' keyed router_vble is rewritten as "hold-time = up X, down Y" when router_vble is hold-time.
    ''' If the block has no such line, a hold-time line is added before the block's End. X and Y are
    ''' taken from the words of cmd_typed.
    ''' </summary>
    Private Sub config_modify_exception_cmds(ByVal cmd_typed As String, ByVal search_string As String, ByVal router_vble As String)

        Dim ele() As String
        Dim levelss, hold_up_down_index, configured_already As Integer
        Dim ff_jconfig_tmp, ff_jconfig_tmp1, i As Integer
        Dim fix_str, nextLine, vble_line As String
        Dim nextLine_arr() As String
        Dim cmd_typed_arr() As String
        Dim added_cmdstr As String
        Dim blanks_len0, blanks_len1, blankk, tobe_upd_value, int_no As Integer

        ff_jconfig_tmp = FreeFile()
        FileOpen(ff_jconfig_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)

        ff_jconfig_tmp1 = FreeFile()
        FileOpen(ff_jconfig_tmp1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        ' cmd_typed is split here, before the loop below reuses the same variable for block paths.
        ' The hold-time values are read from this array.
        cmd_typed_arr = Split(cmd_typed, " ")

        ' proper system device name
        fix_str = system_device

        'add "Begin " for system device
        fix_str = "Begin " & fix_str

        While Not EOF(ff_jconfig_tmp)
            nextLine = LineInput(ff_jconfig_tmp)

            If nextLine = fix_str Then

                PrintLine(ff_jconfig_tmp1, nextLine)

                While Not EOF(ff_jconfig_tmp)
                    nextLine = LineInput(ff_jconfig_tmp)

                    If InStr(nextLine, "Begin") <> 0 Then
                        nextLine_arr = Split(Trim(nextLine), " ")

                        ' added_cmdstr starts as Nothing, which VB's = treats as equal to "". The
                        ' first matched path is therefore built from the Begin line alone.
                        If added_cmdstr = "" Then
                            cmd_typed = nextLine_arr(1)
                            For i = 2 To UBound(nextLine_arr)
                                cmd_typed = cmd_typed & " " & nextLine_arr(i)
                            Next

                        Else
                            cmd_typed = added_cmdstr
                            For i = 1 To UBound(nextLine_arr)
                                cmd_typed = cmd_typed & " " & nextLine_arr(i)
                            Next
                        End If

                        ' A whole-word prefix test, so ge-0/0/1 is not taken as part of the
                        ' path to ge-0/0/10.
                        If InStr(search_string & " ", cmd_typed & " ") = 1 And configured_already = 0 Then
                            ' A path must be a whole-word prefix of search_string, so no last-word
                            ' check like the one in config_modify is needed.
                            added_cmdstr = cmd_typed
                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                            cmds_show(UBound(cmds_show)) = nextLine

                            If StrComp(search_string, cmd_typed, CompareMethod.Text) = 0 Then
                                PrintLine(ff_jconfig_tmp1, nextLine)
                                ' Inside the target block, int_no counts nested blocks that have
                                ' been entered. Only an End seen at int_no 0 closes the target
                                ' block itself. Key lines inside nested blocks are still tested
                                ' against router_vble.
                                While True

                                    nextLine = LineInput(ff_jconfig_tmp)

                                    If InStr(nextLine, "Begin") <> 0 Then
                                        int_no = int_no + 1
                                        PrintLine(ff_jconfig_tmp1, nextLine)

                                    ElseIf InStr(nextLine, "End") <> 0 And int_no <> 0 Then
                                        int_no = int_no - 1
                                        PrintLine(ff_jconfig_tmp1, nextLine)

                                    ElseIf InStr(nextLine, "Begin") = 0 And InStr(nextLine, "End") = 0 Then
                                        ele = Split(nextLine, "=")
                                        ele(0) = Trim(ele(0))
                                        ' levelss is the column of the key, used to keep the
                                        ' rewritten line at its original indent.
                                        levelss = InStr(nextLine, ele(0))

                                        If ele(0) = router_vble Then 'hold-time up 210, down 200 down can be eq or grt than up
                                            config_modified = True
                                            If router_vble = "hold-time" Then
                                                ' The up value is the third-to-last word of the
                                                ' typed command, and down is the last word. Words
                                                ' ending "up 210 down 200" give "up 210, down 200".
                                                ' Any other router_vble keeps its line text, but the
                                                ' line is still recorded and the flags are still
                                                ' set.
                                                nextLine = Space(levelss - 1) & ele(0) & " = up " & cmd_typed_arr(UBound(cmd_typed_arr) - 2) & ", down " & cmd_typed_arr(UBound(cmd_typed_arr))

                                            End If
                                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                            cmds_show(UBound(cmds_show)) = nextLine
                                            configured = True

                                            PrintLine(ff_jconfig_tmp1, nextLine)
                                            While Not EOF(ff_jconfig_tmp)
                                                nextLine = LineInput(ff_jconfig_tmp)
                                                PrintLine(ff_jconfig_tmp1, nextLine)
                                            End While
                                            Exit While

                                        End If

                                        PrintLine(ff_jconfig_tmp1, nextLine)

                                    ElseIf InStr(nextLine, "End") <> 0 And int_no = 0 Then
                                        ' The target block has no matching line, so a hold-time
                                        ' line is inserted before its End. It is indented five
                                        ' spaces deeper than the End: End at column 3 gives
                                        ' Space(7). This branch always writes hold-time, whatever
                                        ' router_vble is, and adds nothing to cmds_show.
                                        levelss = InStr(nextLine, "End") 'hold-time up 210, down 200 down can be eq or grt than up
                                        config_modified = True
                                        vble_line = Space(levelss + 4) & "hold-time = up " & cmd_typed_arr(UBound(cmd_typed_arr) - 2) & ", down " & cmd_typed_arr(UBound(cmd_typed_arr))
                                        configured = True

                                        PrintLine(ff_jconfig_tmp1, vble_line)
                                        PrintLine(ff_jconfig_tmp1, nextLine)
                                        While Not EOF(ff_jconfig_tmp)
                                            nextLine = LineInput(ff_jconfig_tmp)
                                            PrintLine(ff_jconfig_tmp1, nextLine)
                                        End While
                                        Exit While
                                    End If

                                End While
                            Else
                                PrintLine(ff_jconfig_tmp1, nextLine)
                            End If

                        Else
                            PrintLine(ff_jconfig_tmp1, nextLine)
                            ' Any Begin that fails the prefix test opens an unmatched block, and
                            ' path tests stay off until its End.
                            configured_already = configured_already + 1
                        End If

                    Else
                        If InStr(nextLine, "End") <> 0 Then
                            configured_already = configured_already - 1
                            PrintLine(ff_jconfig_tmp1, nextLine)

                        Else
                            PrintLine(ff_jconfig_tmp1, nextLine)
                        End If
                    End If
                End While
            Else
                ' Lines outside the device block pass through unchanged.
                PrintLine(ff_jconfig_tmp1, nextLine)

            End If
        End While

        FileClose(ff_jconfig_tmp)

        FileClose(ff_jconfig_tmp1)


        'copy modifyed jconfig_tmp1.jcf into jconfig_tmp.jcf
        FileOpen(ff_jconfig_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
        ' The file numbers released by the FileClose calls above are reused here without another
        ' FreeFile call.
        FileOpen(ff_jconfig_tmp1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Input)

        While Not EOF(ff_jconfig_tmp1)
            nextLine = LineInput(ff_jconfig_tmp1)
            PrintLine(ff_jconfig_tmp, nextLine)
        End While

        FileClose(ff_jconfig_tmp)

        FileClose(ff_jconfig_tmp1)


    End Sub

#End Region

    ''' <summary>
    ''' Counts rows of device nexthop_dev that qualify as further next hops. Column 1 must not be
    ''' empty, "UA", "Unassigned" in any letter case, or nexthop_ip. interfaceup_check must accept
    ''' the row and, when strSrcIFaceProt is "o", so must ospf_area_cond_check. For example, rows
    ''' holding nexthop_ip, Unassigned and one other address that is up give 1.
    ''' </summary>
    Private Function condtocheckfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String) As Integer
        Dim cmd_modesim3 As OleDbCommand
        Dim rdr_modesim3 As OleDbDataReader
        Dim cond_res3, cond_res1 As Boolean
        Dim interface_name3, interface_status3 As String
        Dim cntr As Integer = 0

        ' Columns by index are 0 dev_name, 1 interface_ip, 2 int_status and 3 interface_name.
        ' OleDb binds the ? placeholder by position, and a Nothing device name is sent as an empty
        ' string.
        cmd_modesim3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                                        "interface_details_pmt.int_status,interface_details_pmt.interface_name " & _
                                       "FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                                       "interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
        cmd_modesim3.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))

        rdr_modesim3 = cmd_modesim3.ExecuteReader
        While rdr_modesim3.Read()
            ' cond_res3 is cleared for each row. cond_res1 is set whenever cond_res3 can become
            ' True, so a row the If skips is never counted on the previous row's results.
            cond_res3 = False
            If rdr_modesim3.Item(1) <> "" And rdr_modesim3.Item(1) <> "UA" Then
                ' interface_name3 receives column 1 (interface_ip) and interface_status3 receives
                ' column 3 (interface_name). These are the values passed to the two check
                ' functions.
                interface_name3 = rdr_modesim3.Item(1)
                interface_status3 = rdr_modesim3.Item(3)
                cond_res3 = interfaceup_check(interface_name3)
                cond_res1 = True
                If strSrcIFaceProt = "o" Then
                    cond_res1 = False
                    cond_res1 = ospf_area_cond_check(nexthop_ip, interface_name3, strNxtIFaceName, interface_status3)
                End If

            End If
            ' VB's And does not short-circuit, so every comparison runs for each row. The count
            ' rises only when all of them hold.
            If rdr_modesim3.Item(1) <> nexthop_ip And (rdr_modesim3.Item(1) <> "UA" And rdr_modesim3.Item(1) <> "") And _
              StrComp(rdr_modesim3.Item(1), "Unassigned", CompareMethod.Text) <> 0 And cond_res3 = True And _
             cond_res1 = True Then
                cntr = cntr + 1
            End If

        End While
        rdr_modesim3.Close()

        Return cntr
    End Function

    ''' <summary>
    ''' Same count as condtocheckfor_l, except that addresses already listed in used_ip are
    ''' excluded. In this signature the protocol is the second argument and the next-hop IP the
    ''' third.
    ''' </summary>
    Private Function condtocheckfor_l1(ByVal nexthop_dev1 As String, ByVal strSrcIFaceProt As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String) As Integer
        Dim cmd_modesim3 As OleDbCommand
        Dim rdr_modesim3 As OleDbDataReader
        Dim cond_res3, cond_res1, cond_res2 As Boolean
        Dim interface_name3, interface_status3 As String
        Dim cntr As Integer = 0
        Dim uip As Integer


        cmd_modesim3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                                        "interface_details_pmt.int_status,interface_details_pmt.interface_name " & _
                                       "FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                                       "interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
        cmd_modesim3.Parameters.AddWithValue("@dev_name", If(nexthop_dev1, ""))

        rdr_modesim3 = cmd_modesim3.ExecuteReader
        While rdr_modesim3.Read()
            cond_res3 = False
            If rdr_modesim3.Item(1) <> "" And rdr_modesim3.Item(1) <> "UA" Then
                interface_name3 = rdr_modesim3.Item(1)
                interface_status3 = rdr_modesim3.Item(3)
                cond_res3 = interfaceup_check(interface_name3)
                cond_res1 = True
                If strSrcIFaceProt = "o" Then
                    cond_res1 = False
                    cond_res1 = ospf_area_cond_check(nexthop_ip1, interface_name3, strNxtIFaceName, interface_status3)
                End If

            End If
            If rdr_modesim3.Item(1) <> nexthop_ip1 And (rdr_modesim3.Item(1) <> "UA" And rdr_modesim3.Item(1) <> "") And _
              StrComp(rdr_modesim3.Item(1), "Unassigned", CompareMethod.Text) <> 0 And cond_res3 = True And cond_res1 = True Then

                cond_res2 = False
                ' Linear search of used_ip; a hit sets cond_res2 and the row is not counted.
                ' used_ip must be allocated before this call, because UBound on an unallocated
                ' array raises an error.
                For uip = 0 To UBound(used_ip)
                    If rdr_modesim3.Item(1) = used_ip(uip) Then
                        cond_res2 = True
                        Exit For
                    End If

                Next
                If cond_res2 = False Then
                    cntr = cntr + 1
                End If
            End If

        End While
        rdr_modesim3.Close()

        Return cntr
    End Function

End Class
