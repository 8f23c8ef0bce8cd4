' Runs the console of a simulated switch and checks the values typed into its commands. Key
' handlers on txtconsole do three things: they recall earlier commands from cmdhis with the arrow
' keys, they send Enter, Tab, space, ?, Backspace and Ctrl+C to their own procedures, and they
' ignore input while ping, telnet or delete output is on screen. The checking functions test VLAN
' ids, id ranges, names and logical interfaces against device_cat and the database. They return a
' Boolean and sometimes leave a message in cmd_status. The display helpers reset or replace the
' console text; Dispshans also adds a show-command section read from the lab file at strjfilepath.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Finds this device's number, then stores the VLAN address for the VLAN named in commands(3)
    ''' in vlan_details_temp. It uses the tokens already split into commands and the open connection
    ''' con.
    ''' </summary>
    Private sub updatevlan_dettable()
        Dim objcmd As OleDbCommand
        Dim vlaniparray(0) As string


        objcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", con)
        objcmd.Parameters.AddWithValue("@dev_name", system_device)
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        ' Only the first row returned by the LIKE match is used as the device number.
        objdr.Read()
        Dim devnum As Integer = objdr(0)
        objdr.Close()

        If commands(6) = "address" Then
            vlaniparray = Split(commands(7), "/")
            objcmd = New oleDbCommand("update vlan_details_temp set logical_interface_number = ?, address=? where dev_ref=? and vlan_id=?", con)
            ' OleDb binds "?" markers by position, not by name, so these AddWithValue calls must
            ' stay in the same order as the markers in the SQL. Token 3 fills both
            ' logical_interface_number and vlan_id.
            objcmd.Parameters.AddWithValue("@logical_interface_number", commands(3))
            objcmd.Parameters.AddWithValue("@address", vlaniparray(0))
            objcmd.Parameters.AddWithValue("@dev_ref", devnum)
            objcmd.Parameters.AddWithValue("@vlan_id", commands(3))
            objcmd.ExecuteNonQuery()
        End If
        ' Runs even when no address was given; in that case vlaniparray(0) is still the unset
        ' element from its declaration.
        Call save_vlans_logicalinterfacenumber_tofile(vlaniparray(0))
    End sub

    'devices "ex2200-24t-4g"
    'devices "ex2200-24p-4g"
    ' device "ex3200-24t"
    ' devices "ex3200-24p"
    ' devices "ex8200-48t"
    'devices "ex8200-48t-es"
    'devices "ex8200-48f"
    'devices "ex8200-48f-es"
    'devices "ex8200-48pl"
    'devices "ex8200-48tl"
    private function vlanid_checking(identifier as string, identifier_value as string) as boolean

        ' Under "show", an id from 0 to 4095 passes if it is 1 or already exists. Anywhere else,
        ' the id must be new and not 1, and its upper limit depends on the model. Numbers are
        ' compared to the string by implicit conversion.
        vlanid_checking = False
        If commands(0) = "show" Then
            If number_check(identifier_value) = True Then
                If identifier_value >= 0 And identifier_value <= 4095 Then
                    If identifier_value = 1 Then
                        vlanid_checking = True
                    Else
                        If checkforvlanexists(identifier_value) = False Then
                            vlanid_checking = False
                            cmd_status = "This vlan number doesn't exist in vlan database"
                        Else
                            vlanid_checking = True
                        End If
                    End If
                End If
            End If
            Exit function
        End If

        ' Example: on EX2200-24T-4G, "2000" is above 1024 and returns False with no cmd_status. A
        ' device_cat outside both lists also returns False silently.
        If number_check(identifier_value) = True Then
            If device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
                If identifier_value >= 0 And identifier_value <= 1024 Then
                    vlanid_checking = True
                    If identifier_value = 1 Then
                        cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                        vlanid_checking = False
                    ElseIf checkforvlanexists(identifier_value) = True Then
                        cmd_status = "This Vlan number already exists,give a different number"
                        vlanid_checking = False
                    End If
                End If
            ElseIf device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                If identifier_value >= 0 And identifier_value <= 4096 Then
                    vlanid_checking = True
                    If identifier_value = 1 Then
                        cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                        vlanid_checking = False
                    ElseIf checkforvlanexists(identifier_value) = True Then
                        cmd_status = "This Vlan number already exists,give a different number"
                        vlanid_checking = False
                    End If
                End If
            End If
        End If
    End function

    private function vlanidlowhigh_checking(identifier as string, identifier_value as string) as boolean
        Dim statusArray() As String

        vlanidlowhigh_checking = False
        ' "10-20" passes; "20-10" fails because the high end is below the low end; "10" has no
        ' dash, so UBound is 0 and the result is False. Only the first two parts are checked, so
        ' "10-20-30" is read as 10-20.
        statusArray = Split(identifier_value, "-")
        If UBound(statusArray) > 0 Then
            If IsNumeric(statusArray(0)) = True Then
                If statusArray(0) >= 0 And statusArray(0) <= 4096 Then
                    If IsNumeric(statusArray(1)) = True Then
                        If statusArray(1) >= 0 And statusArray(1) <= 4096 Then
                            ' CDbl makes this comparison numeric, so "9-10" passes even though "9"
                            ' sorts after "10" as text.
                            If CDbl(statusArray(1)) < CDbl(statusArray(0)) Then
                                vlanidlowhigh_checking = False
                            Else
                                vlanidlowhigh_checking = True
                            End If
                        End If
                    End If
                End If
            End If
        Else
            vlanidlowhigh_checking = False
        End If
    End function

    private function vlanidnameall_checking(identifier as string, identifier_value as string) as boolean
        vlanidnameall_checking = False
        ' "all" is matched case-insensitively and needs at least one VLAN entry. Any other numeric
        ' value must be an existing id; anything else is looked up as a name. Only the name branch
        ' writes cmd_status.
        If StrComp(identifier_value, "all", vbTextCompare) = 0 Then
            If checkforvlanentry() = True Then
                vlanidnameall_checking = True
            End If
        ElseIf number_check(identifier_value) = True Then
            If checkforvlanexists(identifier_value) = True Then
                vlanidnameall_checking = True
            End If
        Else
            If check_vlanname_exists(identifier_value) = True Then
                vlanidnameall_checking = True
            Else
                cmd_status = "vlan name or vlan id doesn't exist or there is no entry in the vlan database"
                vlanidnameall_checking = False
            End If
        End If
    End function

    private function vlanidnumber_checking(identifier as string, identifier_value as string) as boolean
        vlanidnumber_checking = False
        ' A non-numeric value returns False without setting cmd_status.
        If number_check(identifier_value) = True Then
            If checkforvlanexists(identifier_value) = True Then
                vlanidnumber_checking = True
            Else
                cmd_status = "Vlan number doesn't exist"
                vlanidnumber_checking = False
            End If
        End If
    End function

    private function vlanlogicalinterface_checking(identifier as string, identifier_value as string) as Boolean
        Dim statusArray() As String

        vlanlogicalinterface_checking = False

        ' Expects a value like "vlan.5". The unit after the dot must already be configured, and
        ' the part before it must be exactly "vlan". A wrong prefix fails with no message, and a
        ' value with no dot fails at once.
        statusArray = Split(identifier_value, ".")

        If UBound(statusArray) > 0 Then
            If checkforlogicaintnumber(statusArray(1)) = False Then
                vlanlogicalinterface_checking = False
                cmd_status = "This logical interface number doesnt exist, first configure it"
            Else
                If statusArray(0) = "vlan" Then
                    vlanlogicalinterface_checking = True
                End If
            End If
        End If
    End Function

    private function vlanname_checking(identifier as string, identifier_value as string) as boolean

        Dim asciN As Integer
        Dim ICH As Integer
        Dim IFLG As Boolean
        Dim tempN As String

        vlanname_checking = False

        Dim TempV As String = identifier_value

        ' Walks the name one character at a time by cutting off its first character on each pass.
        ' Only 0-9, A-Z, a-z, "-" and "." are allowed, and the loop stops at the first other
        ' character.
        For ICH = 1 To Len(identifier_value)
            tempN = Microsoft.VisualBasic.Left(TempV, 1)
            asciN = Asc(tempN)
            If (asciN >= 48 And asciN <= 57) Or (asciN >= 65 And asciN <= 90) Or (asciN >= 97 And asciN <= 122) Then
                IFLG = True
            ElseIf (asciN = 45 Or asciN = 46) Then
                IFLG = True
            Else
                IFLG = False
                Exit For
            End If
            TempV = Microsoft.VisualBasic.Right(TempV, Len(TempV) - 1)
        Next
        vlanname_checking = False

        ' An empty name skips the loop, so IFLG stays False and the name is rejected. For example,
        ' "v-10.a" passes and "v_10" fails at "_".
        If Len(identifier_value) > 0 And Len(identifier_value) <= 255 And IFLG = True Then
            vlanname_checking = True
        End If

    End function

    Private Sub txtconsole_KeyDown(sender As Object, e As KeyEventArgs) Handles txtconsole.KeyDown
        Dim strconsoleres As String
        Dim CmdStrs As String
        Dim stat() As String
        txtconsole.ReadOnly = False


        ' History recall is off while command output is shown, and before any line break exists in
        ' the console.
        If del_response = True Or ping_res_display = True Or telnet_res_display = True Then
            Exit Sub
        End If

        If InStr(txtconsole.Text, vbCrLf) = 0 Then
            Exit Sub
        End If

        ' The command line is the last line of text, or the one before it when the text ends in a
        ' line break.
        stat = Split(txtconsole.Text, vbCrLf)
        If stat(UBound(stat)) <> "" Then
            CmdStrs = stat(UBound(stat))
        Else
            CmdStrs = stat(UBound(stat) - 1)
        End If

        ' Each Up press moves one entry back in cmdhis. It rewrites the console as all earlier
        ' output plus the prompt and that entry, so the line being edited is replaced.
        If e.KeyCode = Keys.Up And not_first_cmd = True Then
            If from_down = True Then
                from_down = False
                Exit Sub
            End If
            ' Clamps the index first. Example: with three entries (UBound 2) and uparrow_cmd at 5,
            ' it becomes 3, then 2, and cmdhis(2) is shown. At 0 the next press goes to -1 and
            ' shows nothing.
            If uparrow_cmd > UBound(cmdhis) Then
                uparrow_cmd = UBound(cmdhis) + 1
            End If
            uparrow_cmd = uparrow_cmd - 1
            If uparrow_cmd >= 0 Then
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text) - Len(CmdStrs)
                strconsoleres = txtconsole.SelectedText()
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = strconsoleres + cli_prompt + cmdhis(uparrow_cmd)
            End If
            ' The synthetic Down keystroke reaches the Down branch below, where from_up makes it
            ' exit without moving through the history.
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{END}")
            from_up = True
            Exit Sub
        End If

        If e.KeyCode = Keys.Down And not_first_cmd = True Then
            If from_up = True Then
                from_up = False
                Exit Sub
            End If
            ' Down moves forward through the history. Past the last entry nothing is rewritten;
            ' the caret still moves to the end.
            If uparrow_cmd < 0 Then
                uparrow_cmd = 0
            End If
            uparrow_cmd = uparrow_cmd + 1
            If uparrow_cmd <= UBound(cmdhis) Then
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text) - Len(CmdStrs)
                strconsoleres = txtconsole.SelectedText()
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = strconsoleres + cli_prompt + cmdhis(uparrow_cmd)
            End If
            SendKeys.Send("{END}")
            Exit Sub
        End If
    End Sub

    Private Sub txtconsole_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtconsole.KeyPress
        Dim KeyAscii As Integer

        ' The top-level command list is refilled on every keypress before dispatch.
        top_levelcmds(0) = "edit"
        top_levelcmds(1) = "set"
        top_levelcmds(2) = "top"
        top_levelcmds(3) = "run"
        top_levelcmds(4) = "run"
        KeyAscii = Convert.ToInt32(e.KeyChar)
        ' Key codes: 13 Enter, 9 Tab, 32 space, 63 "?", 8 Backspace. They act only while no ping
        ' or telnet output is showing. Code 3 (Ctrl+C) acts only while ping output is showing.
        If KeyAscii = 13 And ping_res_display = False And telnet_res_display = False Then
            procfor_keyascii13()
        ElseIf (KeyAscii = 9 Or KeyAscii = 32) And ping_res_display = False And telnet_res_display = False Then
            procfor_keyascii9and32(KeyAscii)
        ElseIf KeyAscii = 63 And ping_res_display = False And telnet_res_display = False Then
            procfor_keyascii63()
        ElseIf KeyAscii = 8 And not_bkspace = False And ping_res_display = False And telnet_res_display = False Then
            procfor_keyascii8()
        ElseIf KeyAscii = 8 And not_bkspace = True And ping_res_display = False And telnet_res_display = False Then
            not_bkspace = False
        ElseIf KeyAscii = 3 And ping_res_display = True Then
            procfor_keyascii3()
        End If

    End Sub

    ''' <summary>
    ''' Puts the console back in its starting state: prompt "&gt;", operational mode "om", an empty
    ''' banner and the start message.
    ''' </summary>
    Public Sub cleartextcontent()
        Dim strinttxtbox As String = "Press " & Chr(34) & "Enter" & Chr(34) & " to start"
        prompt = ">"
        cli_prompt = user_host + prompt

        txtconsole.Text = ""
        cmd_banner = ""
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = strinttxtbox
        mode = "om"
        SendKeys.Send("{END}")
    End Sub


    ''' <summary>
    ''' Replaces the whole console text with strcont.
    ''' </summary>
    Public Sub DispSimufcont(ByVal strcont As String)

        txtconsole.Text = ""
        txtconsole.SelectionStart = 0
        txtconsole.SelectedText = strcont
    End Sub

    Public Function copytofile() As String
        Return txtconsole.Text
    End Function

    ''' <summary>
    ''' Returns the strconsoleres1 field, not the console text.
    ''' </summary>
    Public Function copytofile1() As String
        Return strconsoleres1
    End Function

    ''' <summary>
    ''' Shows strcmd on its own line, followed by the show-command section of the lab file.
    ''' </summary>
    Public Sub Dispshans(ByVal strcmd As String)
        Dim strshow As String = ""
        Dim strlabpath As String
        strlabpath = strjfilepath
        strshow = fetch_showcmdcont(strlabpath)
        txtconsole.Text = ""
        txtconsole.SelectionStart = 0
        txtconsole.SelectedText = strcmd + vbCrLf + strshow
        SendKeys.Send("{END}")
    End Sub

    ''' <summary>
    ''' Returns an empty string when the file is missing. It also returns empty when no trimmed line
    ''' equals "&lt;showcmd&gt;", because the first loop then reads to the end of the file.
    ''' </summary>
    Private Function fetch_showcmdcont(ByVal lab_path As String) As String
        Dim strrow As String = ""
        Dim stext As String = ""
        Dim tempstrrow As String = ""

        fetch_showcmdcont = ""

        If File.Exists(lab_path) Then
            Dim fileStream As New FileStream(lab_path, FileMode.Open, FileAccess.Read)

            Dim File As New StreamReader(fileStream)
            Do While File.Peek <> -1
                strrow = File.ReadLine
                strrow = Trim(strrow)
                If strrow = "<showcmd>" Then
                    Exit Do
                End If
            Loop
            ' Collects trimmed lines, each followed by a CRLF, up to and including the first blank
            ' line. Indentation from the file is lost.
            Do While File.Peek <> -1
                strrow = File.ReadLine
                strrow = Trim(strrow)
                fetch_showcmdcont = fetch_showcmdcont + strrow + vbCrLf
                If strrow = "" Then
                    Exit Do
                End If
            Loop
            File.Close()

        End If

    End Function

End Class
