' Helpers for the simulated switch console. They edit the text configuration, keep VLAN and device
' tables in an OLE DB database, and put canned show output into cmd_status. The two comment
' inserters stream jconfig_tmp.jcf line by line into jconfig_tmp1.jcf, tracking Begin/End blocks
' so that a comment lands just above a chosen statement inside the current device's block. The two
' text-file routines copy the working configuration to jconfig_buf.jcf and back, so a snapshot can
' be restored into both working files. The table routines share the open connection con and the
' parsed command words in commands.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Returns True only when every character of cmd_typed is an ASCII digit or letter. An empty
    ''' string never enters the loop and gives False. The first other character, such as the hyphen
    ''' in "set-x", stops the scan with False.
    ''' </summary>
    Private Function procto_fillfirstlevelcommand(ByVal cmd_typed As String) As Boolean
        Dim first_letter As Integer
        Dim cmd As String
        procto_fillfirstlevelcommand = False

        cmd = cmd_typed

        For l = 1 To Len(cmd_typed)
            first_letter = Asc(Microsoft.VisualBasic.Left(cmd, 1))
            ' 48-57, 65-90 and 97-122 are the ASCII codes of 0-9, A-Z and a-z.
            If (first_letter >= 48 And first_letter <= 57) Or (first_letter >= 65 And first_letter <= 90) Or (first_letter >= 97 And first_letter <= 122) Then
                procto_fillfirstlevelcommand = True
            Else
                procto_fillfirstlevelcommand = False
                Exit For
            End If
            ' Drops the character just checked, so each pass looks at the next one through
            ' Left(cmd, 1).
            cmd = Microsoft.VisualBasic.Right(cmd, Len(cmd) - 1)
        Next l
    End Function
    ''' <summary>
    ''' Rewrites jconfig_tmp.jcf into jconfig_tmp1.jcf with comment placed on its own line just
    ''' above a statement inside the block named by cmd_hirarchy, within the current device's block.
    ''' cmd_status is left holding an error text unless that statement is found.
    ''' </summary>
    Private Sub procto_insert_comment(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim infile, outfile As Integer
        Dim inputline As String
        Dim addend, incvar As Integer
        Dim inner_addend As Integer
        Dim parsedbuf() As String
        Dim last_hirarchy, pres_hirarchy, search_string1 As String
        Dim searchbufr() As String
        Dim inscommentline As String = ""
        last_hirarchy = ""
        pres_hirarchy = ""
        addend = 0
        ' Drops the first word of cmd_hirarchy and rejoins the rest, so "edit vlans v10" becomes
        ' "vlans v10", the same form in which block paths are rebuilt from Begin lines below.
        ' cmd_hirarchy needs at least two words, or parsedbuf(1) is out of range.
        parsedbuf = Split(cmd_hirarchy, " ")
        cmd_hirarchy = parsedbuf(1)
        For l = 2 To UBound(parsedbuf)
            cmd_hirarchy = cmd_hirarchy & " " & parsedbuf(l)
        Next
        searchbufr = Split(search_string, " ")
        ' A two-word search string is matched in its key = value form, so "vlan-id 10" is looked
        ' for as "vlan-id = 10". A single word is matched as is and also as "Begin word". Words
        ' beyond the second are ignored.
        If UBound(searchbufr) > 0 Then
            search_string1 = searchbufr(0) & " = " & searchbufr(1)
        Else
            search_string1 = searchbufr(0)
        End If
        ' FreeFile is called again only after the first file is open, so the two files get
        ' distinct numbers.
        infile = FreeFile()
        ' Input is always jconfig_tmp.jcf. Output is jconfig_tmp1.jcf, opened for output so that
        ' any previous content is replaced.
        FileOpen(infile, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        outfile = FreeFile()
        FileOpen(outfile, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
        Do While Not (EOF(infile))
            inputline = LineInput(infile)
            ' Lines before the exact line "Begin <system_device>" are copied unchanged. From that
            ' line on, the inner loop takes over and runs to end of file.
            If inputline = "Begin " & system_device Then
                PrintLine(outfile, inputline)
                Do While Not EOF(infile)
                    inputline = LineInput(infile)
                    ' Any line containing "Begin" opens a block. Its path is the words after
                    ' "Begin", appended to the path of the last block descended into, so "Begin
                    ' vlans" then "Begin v10" give "vlans" and then "vlans v10".
                    If Not InStr(inputline, "Begin") = 0 Then
                        parsedbuf = Split(Trim(inputline), " ")
                        If last_hirarchy = "" Then
                            pres_hirarchy = parsedbuf(1)
                            For incvar = 2 To UBound(parsedbuf)
                                pres_hirarchy = pres_hirarchy & " " & parsedbuf(incvar)
                            Next
                        Else
                            pres_hirarchy = last_hirarchy
                            For incvar = 1 To UBound(parsedbuf)
                                pres_hirarchy = pres_hirarchy & " " & parsedbuf(incvar)
                            Next
                        End If
                        ' Descends only while the new path is a whole-word prefix of the target path
                        ' and no unrelated block is open (addend = 0).
                        If InStr(cmd_hirarchy & " ", pres_hirarchy & " ") = 1 And addend = 0 Then
                            ' Remembered so that the next nested Begin extends this path instead
                            ' of starting a new one.
                            last_hirarchy = pres_hirarchy
                            ' A case-insensitive exact match means the target block is now open.
                            ' The error text is set first and cleared only if the statement turns
                            ' up before end of file.
                            If StrComp(cmd_hirarchy, pres_hirarchy, CompareMethod.Text) = 0 Then
                                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
                                PrintLine(outfile, inputline)
                                Do While Not (EOF(infile))
                                    inputline = LineInput(infile)
                                    Dim str_inputline As String
                                    str_inputline = Trim(inputline)
                                    ' Compares trimmed text, so indentation does not affect the
                                    ' match, but the statement must otherwise be exactly equal,
                                    ' with no extra words or punctuation.
                                    If str_inputline = ("Begin " & search_string) Or str_inputline = search_string1 Then
                                        cmd_status = ""
                                        Dim strbuf11 As Integer
                                        ' The position of the trimmed text gives the indentation.
                                        ' For "    vlan-id = 10", InStr returns 5, so four spaces
                                        ' prefix both the comment and the re-emitted statement.
                                        strbuf11 = InStr(inputline, str_inputline)
                                        inputline = Space(strbuf11 - 1)
                                        ' The comment and the original statement go out as one
                                        ' PrintLine joined by CRLF, so the statement is written
                                        ' here instead of being copied separately.
                                        inscommentline = Space(strbuf11 - 1) & comment & vbCrLf & Space(strbuf11 - 1) & str_inputline
                                        PrintLine(outfile, inscommentline)
                                        ' After the insert, the rest of the file is copied
                                        ' verbatim and the search loop is left, so only the first
                                        ' match gets the comment.
                                        Do While Not EOF(infile)
                                            inputline = LineInput(infile)
                                            PrintLine(outfile, inputline)
                                        Loop
                                        Exit Do
                                    Else
                                        ' A nested block inside the target is skipped whole, with
                                        ' inner_addend counting Begin and End lines until it is
                                        ' back at zero. A statement with the same text in a child
                                        ' block is therefore never matched.
                                        If Not InStr(str_inputline, "Begin") = 0 Then
                                            inner_addend = inner_addend + 1
                                            PrintLine(outfile, inputline)
                                            Do While True
                                                ' This loop reads without an EOF check, so it
                                                ' depends on every Begin having a matching End line.
                                                inputline = LineInput(infile)
                                                ' End is tested before Begin, so a line containing
                                                ' both words counts as a close.
                                                If Not InStr(inputline, "End") = 0 Then
                                                    inner_addend = inner_addend - 1
                                                    PrintLine(outfile, inputline)
                                                    If inner_addend = 0 Then Exit Do
                                                ElseIf Not InStr(inputline, "Begin") = 0 Then
                                                    inner_addend = inner_addend + 1
                                                    PrintLine(outfile, inputline)
                                                    If inner_addend = 0 Then Exit Do
                                                Else
                                                    PrintLine(outfile, inputline)
                                                End If
                                            Loop
                                        Else
                                            PrintLine(outfile, inputline)
                                        End If
                                    End If
                                Loop
                            Else
                                PrintLine(outfile, inputline)
                            End If
                        Else
                            ' A block off the target path is copied and addend is raised. While
                            ' addend is above zero, later Begin lines are not descended into. Each
                            ' line containing "End" lowers it again.
                            PrintLine(outfile, inputline)
                            addend = addend + 1
                        End If
                    ElseIf Not InStr(inputline, "End") = 0 Then
                        addend = addend - 1
                        PrintLine(outfile, inputline)
                    Else
                        PrintLine(outfile, inputline)
                    End If
                Loop
            Else
                PrintLine(outfile, inputline)
            End If
        Loop
        FileClose(infile)
        FileClose(outfile)
    End Sub
    ''' <summary>
    ''' Same rewrite as procto_insert_comment, except that the search is only among the direct
    ''' children of the device block. It looks for a line equal to "Begin search_string" (no key =
    ''' value form) and sets config_modified when the comment is inserted.
    ''' </summary>
    Private Sub procto_insert_commentatthetop(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim infile, outfile As Integer
        Dim inputline As String
        Dim addend As Integer
        Dim str_inputline As String
        Dim strbuf11 As Integer
        Dim inscommentline As String
        Dim cmd_hirarchy1 As String
        inscommentline = ""
        ' The device's opening line is compared exactly, leading spaces included, to find where
        ' the search starts.
        cmd_hirarchy1 = system_device
        cmd_hirarchy1 = "Begin " & cmd_hirarchy1

        addend = 0
        infile = FreeFile()

        FileOpen(infile, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        outfile = FreeFile()
        FileOpen(outfile, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
        Do While Not (EOF(infile))
            inputline = LineInput(infile)
            If inputline = cmd_hirarchy1 Then
                PrintLine(outfile, inputline)
                ' Set before the search and cleared only on a match, so reaching end of file
                ' leaves this error in cmd_status.
                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
                Do While Not (EOF(infile))
                    inputline = LineInput(infile)
                    str_inputline = Trim(inputline)
                    If str_inputline = ("Begin " & search_string) Then
                        cmd_status = ""
                        ' Indentation is taken from the matched line in the same way as in
                        ' procto_insert_comment.
                        strbuf11 = InStr(inputline, str_inputline)
                        inputline = Space(strbuf11 - 1)
                        inscommentline = Space(strbuf11 - 1) & comment & vbCrLf & Space(strbuf11 - 1) & str_inputline
                        config_modified = True
                        PrintLine(outfile, inscommentline)
                        Do While Not EOF(infile)
                            inputline = LineInput(infile)
                            PrintLine(outfile, inputline)
                        Loop
                        Exit Do
                    Else
                        ' Child blocks of the device are skipped whole, so only top-level blocks
                        ' are candidates. With search_string "vlans", a "Begin vlans" nested under
                        ' another block is passed over.
                        If Not InStr(str_inputline, "Begin") = 0 Then
                            addend = addend + 1
                            PrintLine(outfile, inputline)
                            Do While True
                                inputline = LineInput(infile)
                                If Not InStr(inputline, "End") = 0 Then
                                    addend = addend - 1
                                    PrintLine(outfile, inputline)
                                    If addend = 0 Then Exit Do
                                ElseIf Not InStr(inputline, "Begin") = 0 Then
                                    addend = addend + 1
                                    PrintLine(outfile, inputline)
                                    If addend = 0 Then Exit Do
                                Else
                                    PrintLine(outfile, inputline)
                                End If
                            Loop
                        Else
                            PrintLine(outfile, inputline)
                        End If
                    End If
                Loop
            Else
                PrintLine(outfile, inputline)
            End If
        Loop
        FileClose(infile)
        FileClose(outfile)
    End Sub
    ''' <summary>
    ''' Stores one VLAN attribute from the parsed command in vlan_details_temp for the current
    ''' device, then has the VLAN details saved to file. commands(1) is the VLAN name, commands(2)
    ''' the attribute keyword and commands(3) its value. For example, v10 / vlan-id / 10 inserts
    ''' (v10, 10, dev_num) for a new name, or updates vlan_id on the existing v10 row.
    ''' </summary>
    Private Sub procto_insert_vlandet()
        Dim dev_num As Integer
        Dim con1 As OleDbCommand

        ' Looks up the device number by name and uses the first row read, so the device must
        ' already have a row in dev_names.
        con1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        con1.Parameters.AddWithValue("@dev_name", system_device)
        Dim res1 As OleDbDataReader = con1.ExecuteReader()
        res1.Read()
        dev_num = res1.Item(0)
        res1.Close()
        ' Each branch inserts a row when check_vlanname_exists reports the name absent, and
        ' otherwise updates one column of the row keyed by name and device. OLE DB parameters bind
        ' by position, not by name, so the AddWithValue calls must follow the order of the ?
        ' marks. In the updates the new value comes first.
        If commands(1) <> "" And commands(2) = "vlan-id" Then
            If check_vlanname_exists(commands(1)) = False Then
                con1 = New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_id,dev_ref)values(?,?,?)", con)
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@vlan_id", commands(3))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            Else
                con1 = New OleDbCommand("update vlan_details_temp set vlan_id=? where vlan_name=? and dev_ref=?", con)
                con1.Parameters.AddWithValue("@vlan_id", commands(3))
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            End If
            ' Only a vlan-id change is passed on to insertvlandet_tovstptable.
            insertvlandet_tovstptable()
        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            If check_vlanname_exists(commands(1)) = False Then
                con1 = New OleDbCommand("insert into vlan_details_temp(vlan_name,primary_vlanname,dev_ref)values(?,?,?)", con)
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@primary_vlanname", commands(3))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            Else
                con1 = New OleDbCommand("update vlan_details_temp set primary_vlanname=? where vlan_name=? and dev_ref=?", con)
                con1.Parameters.AddWithValue("@primary_vlanname", commands(3))
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "description" Then
            If check_vlanname_exists(commands(1)) = False Then
                con1 = New OleDbCommand("insert into vlan_details_temp(vlan_name,description,dev_ref)values(?,?,?)", con)
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@description", commands(3))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            Else
                con1 = New OleDbCommand("update vlan_details_temp set description=? where vlan_name=? and dev_ref=?", con)
                con1.Parameters.AddWithValue("@description", commands(3))
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            If check_vlanname_exists(commands(1)) = False Then
                con1 = New OleDbCommand("insert into vlan_details_temp(vlan_name,mac_table_aging,dev_ref)values(?,?,?)", con)
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@mac_table_aging", commands(3))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            Else
                con1 = New OleDbCommand("update vlan_details_temp set mac_table_aging=? where vlan_name=? and dev_ref=?", con)
                con1.Parameters.AddWithValue("@mac_table_aging", commands(3))
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            If check_vlanname_exists(commands(1)) = False Then
                con1 = New OleDbCommand("insert into vlan_details_temp(vlan_name,l3interface,dev_ref)values(?,?,?)", con)
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@l3_interface", commands(3))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            Else
                con1 = New OleDbCommand("update vlan_details_temp set l3interface=? where vlan_name=? and dev_ref=?", con)
                con1.Parameters.AddWithValue("@l3interface", commands(3))
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            If check_vlanname_exists(commands(1)) = False Then
                con1 = New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_range,dev_ref)values(?,?,?)", con)
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@vlan_range", commands(3))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            Else
                con1 = New OleDbCommand("update vlan_details_temp set vlan_range=? where vlan_name=? and dev_ref=?", con)
                con1.Parameters.AddWithValue("@vlan_range", commands(3))
                con1.Parameters.AddWithValue("@vlan_name", commands(1))
                con1.Parameters.AddWithValue("@dev_ref", dev_num)
                con1.ExecuteNonQuery()
            End If
        End If
        ' Runs on every call, including when commands(1) is empty or commands(2) matches none of
        ' the keywords.
        proctosave_vlandet_tofile()
    End Sub
    ''' <summary>
    ''' Resets the device and interface tables to their default copies and clears hostnames, then
    ''' reloads user_System_devices_map from the reset dev_names.
    ''' </summary>
    Private Sub procto_loaddevnametableswith_defvalue()
        Dim con1 As OleDbCommand
        Dim cnt As Integer

        ' Each table is emptied before it is refilled from its default, so repeated calls do not
        ' pile up duplicate rows.
        con1 = New OleDbCommand("DELETE * from dev_names", con)
        con1.ExecuteNonQuery()
        con1 = New OleDbCommand("INSERT INTO dev_names SELECT * FROM dev_names_def ", con)
        con1.ExecuteNonQuery()


        con1 = New OleDbCommand("delete * from hostnames", con)
        con1.ExecuteNonQuery()

        con1 = New OleDbCommand("DELETE * from interface_details_temp", con)
        con1.ExecuteNonQuery()
        con1 = New OleDbCommand("DELETE * from interface_details_pmt", con)
        con1.ExecuteNonQuery()
        ' interface_details_temp and interface_details_pmt both start from the same default rows.
        con1 = New OleDbCommand("INSERT INTO interface_details_temp SELECT * FROM interface_details_def", con)
        con1.ExecuteNonQuery()
        con1 = New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_def", con)
        con1.ExecuteNonQuery()

        con1 = New OleDbCommand("select * from dev_names", con)
        Dim res As OleDbDataReader = con1.ExecuteReader()
        cnt = 0
        ' Both entries of each map row get the second column of dev_names, so they start out
        ' equal. The map must have at least as many rows as dev_names.
        Do While res.Read
            user_System_devices_map(cnt, 0) = res.Item(1)
            user_System_devices_map(cnt, 1) = res.Item(1)
            cnt = cnt + 1
        Loop
        res.Close()

    End Sub
    ''' <summary>
    ''' Snapshots jconfig_tmp.jcf into jconfig_buf.jcf. Lines are read one by one and rejoined with
    ''' CRLF, so the copy ends with CRLF after every line even if the source lacked a final newline.
    ''' </summary>
    Private Sub procto_readwrite_totextfile()
        Dim filetoread As String
        Dim buftostore As String = ""
        Dim filetowrite As String
        filetoread = gstrpath & "\jconfig_tmp.jcf"
        If System.IO.File.Exists(filetoread) = True Then
            Dim objReader As New System.IO.StreamReader(filetoread)
            Do While objReader.Peek() <> -1
                buftostore = buftostore & objReader.ReadLine() & ControlChars.CrLf
            Loop
            objReader.Close()
        End If
        filetowrite = gstrpath & "\jconfig_buf.jcf"
        ' Checks the source again, not the target, so jconfig_buf.jcf is created or overwritten
        ' whenever jconfig_tmp.jcf exists and is left alone otherwise.
        If System.IO.File.Exists(filetoread) = True Then
            Dim objWriter As New System.IO.StreamWriter(filetowrite)
            objWriter.Write(buftostore)
            objWriter.Close()
        End If
    End Sub
    ''' <summary>
    ''' Restores the snapshot into both jconfig_tmp.jcf and jconfig_tmp1.jcf, with lines rejoined
    ''' with CRLF as in procto_readwrite_totextfile.
    ''' </summary>
    Private Sub procto_readwrite_totextfile1()
        Dim filetoread, filetowrite, filetowrite1 As String
        Dim buftostore As String = ""
        filetoread = gstrpath & "\jconfig_buf.jcf"
        If System.IO.File.Exists(filetoread) = True Then
            Dim objReader As New System.IO.StreamReader(filetoread)
            Do While objReader.Peek() <> -1
                buftostore = buftostore & objReader.ReadLine() & ControlChars.CrLf
            Loop
            objReader.Close()
        End If
        filetowrite = gstrpath & "\jconfig_tmp.jcf"
        ' Only files that already exist are overwritten, and neither is created here. If
        ' jconfig_buf.jcf is missing, buftostore stays empty and each existing target is truncated
        ' to nothing.
        If System.IO.File.Exists(filetowrite) = True Then
            Dim objWriter As New System.IO.StreamWriter(filetowrite)
            objWriter.Write(buftostore)
            objWriter.Close()
        End If
        filetowrite1 = gstrpath & "\jconfig_tmp1.jcf"
        If System.IO.File.Exists(filetowrite1) = True Then
            Dim objWriter As New System.IO.StreamWriter(filetowrite1)
            objWriter.Write(buftostore)
            objWriter.Close()
        End If
    End Sub
    Private Sub procto_showversion_brief()
        ' Fixed version text in which only the device name and device_cat vary.
        cmd_status = "System " & system_device & vbCrLf & "model: " & device_cat & vbCrLf & "JUNOS Base OS boot [5.5R2.3]" & vbCrLf & _
            "JUNOS Base OS Software Suite [5.5R2.3]" & vbCrLf & "JUNOS Kernel Software Suite  [5.5R2.3]" & vbCrLf & _
            "JUNOS Packet Forwarding Engine Support [5.5R2.3]" & vbCrLf & "JUNOS Routing Software Suite [5.5R2.3]" & vbCrLf & _
            "JUNOS Online Documentation   [5.5R2.3]" & vbCrLf & "JUNOS Crypto Software Suite  [5.5R2.3]"

    End Sub
    Private Sub procto_showcli_history()

        ' Lists history entries from index 0 up to UBound(cmdhis), one per line as "time --
        ' command". cmdhis_time must have at least as many entries as cmdhis.
        cmd_status = cmdhis_time(0) & " -- " & cmdhis(0)
        For l = 1 To UBound(cmdhis)
            cmd_status = cmd_status & vbCrLf & cmdhis_time(l) & " -- " & cmdhis(l)
        Next
    End Sub
    Private Sub procto_showcli_foswitch()
        ' Fixed text, so nothing here depends on the simulator's state.
        cmd_status = "CLI idle-timeout disabled" & vbCrLf & "CLI restart-on-upgrade set to on" & vbCrLf & "CLI screen-length set to 47" & vbCrLf & _
            "CLI screen-width set to 132" & vbCrLf & "CLI terminal is 'vt100'" & vbCrLf & "CLI is operating in enhanced mode" & vbCrLf & _
            "CLI timestamp disabled" & vbCrLf & "CLI working directory is '/var/home/regress'"
    End Sub
End Class
