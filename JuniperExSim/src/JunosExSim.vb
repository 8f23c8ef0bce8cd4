' A Windows Forms user control whose multiline text box serves as a simulated switch console,
' backed by text files under gstrpath and an OleDb database reached through the shared connection
' con. initialize_controls_variables starts a fresh session: it clears the database tables,
' empties config_stmt.txt, resolves each device's display name from jconfig_pmt.jcf, and builds
' the prompt. load_configfile and load_expfile restore saved work, copying or reading files and
' then loading table data and device names. The prompt (user_host, prompt, cli_prompt), mode,
' system_device and user_device are shared state that these routines write and other console code
' reads. Any routine that runs an OleDbCommand depends on con already being open, and the
' initialize routine calls procto_accdatabase before its table work.
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the designer components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtconsole = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.txtconsole, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(485, 195)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'txtconsole
        '
        Me.txtconsole.AcceptsTab = True
        Me.txtconsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtconsole.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtconsole.Location = New System.Drawing.Point(3, 3)
        Me.txtconsole.Multiline = True
        Me.txtconsole.Name = "txtconsole"
        Me.txtconsole.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtconsole.Size = New System.Drawing.Size(479, 189)
        Me.txtconsole.TabIndex = 0
        Me.txtconsole.WordWrap = False
        '
        'JunosExSim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "JunosExSim"
        Me.Size = New System.Drawing.Size(485, 195)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtconsole As System.Windows.Forms.TextBox

    Dim cmd_response As String
    Dim cmd_status As String
    Dim commands(9) As String
    Dim cmdindex(9) As Integer
    Dim cmd_typed_split() As String 'Command typed in complete form into words.
    Dim cmd_typed_words As Integer  'Number of words in a hierarchy command typed at a time
    Dim cmd_edit As String ' To save the command currently being edited '
    Dim ping_host As Boolean
    Dim cmd_smae_hier(9) As Boolean ' Set when all the commands in the array are belonging to same hierarchy 
    Dim blnLeafStmt(9) As Boolean 'True if a typed command is a leaf command of a hierarchy ,otherwise false
    Dim routvbles(3) As String
    Dim intHierMinInd As Integer
    Dim statementpathcheck As Boolean
    Dim ping_res_display As Boolean
    Dim telnet_res_display As Boolean
    Dim des_ip As String
    Dim tel_dot_num As Integer
    Dim tel_dot_max As Integer
    Dim configured As Boolean
    Dim cmds_show() As String
    Dim Hlp_CmdMid As Boolean
    Dim cmd_help As String
    ''' <summary>
    ''' cmdhis and cmdhis_time are cut back to one empty slot at each session start by
    ''' initialize_controls_variables.
    ''' </summary>
    Dim cmdhis_time() As String
    Dim cmdhis() As String
    Dim blnCommited As Boolean
    Dim config_load As Boolean
    Dim up_config As Boolean
    Dim cmd_banner_backup As String
    Dim from_up As Boolean
    Dim from_down As Boolean
    Dim del_response As Boolean
    Dim src_dev As String
    Dim ip_next As String
    Dim ip_prev As String
    Dim ip_current As String
    Dim currentip_index As Integer
    Dim path_intiindex As Integer
    Dim all_paths() As String
    Dim all_paths_ind() As String
    Dim src_ipaddress() As String
    Dim path() As String
    Dim used_ip() As String
    Dim temp_path() As String
    Dim path_exists As Boolean
    Private IpAddress() As String
    Dim leaset_path_end As Integer
    Dim top_levelcmds(4) As String
    Dim stripaddarr() As String
    Dim deviceinfoarr() As String
    ''' <summary>
    ''' Reset to an empty string when a session starts.
    ''' </summary>
    Dim strconsoleres1 As String

    ''' <summary>
    ''' Every file path in this control is built from gstrpath, so this property has to be set
    ''' before initialize_controls_variables or either load routine runs.
    ''' </summary>
    Public Property get_applicationpath() As String
        Get
            get_applicationpath = gstrpath
        End Get
        Set(value As String)
            gstrpath = value
        End Set
    End Property
    Public Sub initialize_controls_variables()
        Dim file_no As Integer
        Dim strstartmsg As String
        ' The number comes from FreeFile before any file is open here, and it is reused for
        ' config_stmt.txt below.
        file_no = FreeFile()
        ' Called first because the table-reset routines that follow run commands on con.
        Call procto_accdatabase()
        net_des = ""
        'delete the previous data from the tables
        Call procto_copydeftotempandpermanent()
        Call procto_loaddevnametableswith_defvalue()
        Call delete_table_entry()
        ' Opening for Output creates or truncates the file, so closing it at once leaves
        ' config_stmt.txt empty for the new session.
        FileOpen(file_no, gstrpath & "\config_stmt.txt", OpenMode.Output)
        FileClose(file_no)
        Call user_devicenames_find()
        'Fixes the VLAN names conflict between different sessions
        ReDim Preserve gstrVLinkPair(0)
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)
        Call fetch_devicedet()
        ' ChrW(34) is a double quote, so the text reads: Press "Enter" to start.
        strstartmsg = "Press " & ChrW(34) & "Enter" & ChrW(34) & " to start"
        user_host = "user@" & user_device
        prompt = ">"
        cli_prompt = user_host & prompt
        ' With the text cleared, the selection is empty at position 0, and assigning SelectedText
        ' inserts the start message as the only content.
        txtconsole.Text = ""
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = strstartmsg
        txtconsole.TabIndex = 1
        txtconsole.Focus()

        mode = "om"
        telnet_session = False
        config_modified = False
        config_load = False
        blnCommited = False
        guard_band = 0
        poemanage = ""
        cmd_banner = ""
        gblnopenexp = False
        strconsoleres1 = ""
        ' Each history array restarts with a single element, index 0.
        ReDim cmdhis_time(0)
        ReDim cmdhis(0)
    End Sub
    ''' <summary>
    ''' Empties both the _temp and _pmt copy of each configuration table, plus the login and
    ''' device-model tables. "DELETE * from" is Access/Jet syntax. An exception from any statement
    ''' stops the routine and leaves the later tables untouched.
    ''' </summary>
    Private Sub delete_table_entry()

        Dim mycommand As OleDbCommand
        mycommand = New OleDbCommand("DELETE * from static_routes_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from static_routes_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from from_matchconditions_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from from_matchconditions_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from to_matchconditions_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from to_matchconditions_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from then_actions_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from then_actions_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from gropus_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from gropus_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from neighbors_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from neighbors_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from area_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from area_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from ospf_interfaces_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from ospf_interfaces_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from ospf_neighbors_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("DELETE * from ospf_neighbors_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from userlogin_info", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from devmodel_info", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vlan_details_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vlan_details_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vlan_interfacedet_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from poe_intdetails_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from poe_intdetails_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from poe_details_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from poe_details_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from stp_details_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from stp_details_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from stp_interfacedet_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from stp_interfacedet_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vstp_details_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vstp_details_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vstp_interfacedet_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from BGP_details_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from BGP_details_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from BGP_negdetails_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from BGP_negdetails_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from interface_holdtime_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from interface_holdtime_pmt", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from MPLS_det_temp", con)
        mycommand.ExecuteNonQuery()

        mycommand = New OleDbCommand("delete * from MPLS_det_pmt", con)
        mycommand.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' For each row of user_System_devices_map, searches jconfig_pmt.jcf for the line "Begin
    ''' &lt;system name&gt;". Inside that section it looks for a nested "system" block and copies
    ''' that block's hostname value into column 1. For example, "Begin dev1", "Begin system",
    ''' "hostname = sw1", "End" sets the row's column 1 to "sw1". If no matching Begin line is
    ''' found, column 1 is left unchanged.
    ''' </summary>
    Public Sub user_devicenames_find()
        Dim file_no As Integer
        Dim strsystemdev As String
        Dim str_response As String
        Dim strUserDev As String
        Dim temp_userdev As String
        Dim cnt As Integer
        Dim cnt1 As Integer
        Dim strcrit As String
        Dim strline() As String
        Dim brcknum As Integer
        ' One file number serves every pass, because the Finally closes the file before the next
        ' row reopens it from the top.
        file_no = FreeFile()
        For cnt = 0 To UBound(user_System_devices_map)
            strsystemdev = "system"
            strUserDev = ""
            str_response = ""
            temp_userdev = ""
            cnt1 = 0
            brcknum = 0
            ' The match is exact against the whole line, so a line with extra spaces does not
            ' start the section.
            strcrit = "Begin " & user_System_devices_map(cnt, 0)
            FileOpen(file_no, gstrpath & "\jconfig_pmt.jcf", OpenMode.Input)
            Try
            Do While Not EOF(file_no)
                str_response = LineInput(file_no)
                If str_response = strcrit Then
                    Do While Not EOF(file_no)
                        str_response = LineInput(file_no)
                        ' Any line containing "Begin" opens a block. Words after the first one
                        ' form the block name, and temp_userdev prefixes it once a partial match
                        ' of "system" has been seen.
                        If InStr(str_response, "Begin") <> 0 Then
                            strline = Split(Trim(str_response), " ")
                            If temp_userdev = "" Then
                                strUserDev = strline(1)
                                For cnt1 = 2 To UBound(strline)
                                    strUserDev = strUserDev & " " & strline(cnt1)
                                Next
                            Else
                                strUserDev = temp_userdev
                                For cnt1 = 1 To UBound(strline)
                                    strUserDev = strUserDev & " " & strline(cnt1)
                                Next
                            End If
                            ' The name is tested as a substring of "system", and only at nesting
                            ' depth 0. Blocks that do not match raise brcknum, so a "system" block
                            ' nested inside another block is ignored.
                            If InStr(strsystemdev, strUserDev) <> 0 And brcknum = 0 Then
                                temp_userdev = strUserDev
                                If StrComp(strsystemdev, strUserDev, CompareMethod.Text) = 0 Then
                                    ' Reads lines of the system block until it finds a hostname or
                                    ' reaches the next Begin/End line.
                                    Do
                                        str_response = LineInput(file_no)
                                        If InStr(str_response, "Begin") = 0 And InStr(str_response, "End") = 0 Then
                                            ' The appended "=" makes Split return at least two
                                            ' elements, so strline(1) exists even for a line
                                            ' without "=". For "hostname = sw1", strline(0) and
                                            ' strline(1) trim to "hostname" and "sw1".
                                            strline = Split(str_response & "=", "=")
                                            strline(0) = Trim(strline(0))
                                            strline(1) = Trim(strline(1))
                                            If strline(0) = "hostname" Then
                                                user_System_devices_map(cnt, 1) = strline(1)
                                                ' Draining to EOF ends every enclosing EOF-driven
                                                ' loop, so the scan stops after the first hostname.
                                                Do While Not EOF(file_no)
                                                    str_response = LineInput(file_no)
                                                Loop
                                                Exit Do
                                            End If
                                        Else
                                            ' If a Begin or End line comes before any hostname,
                                            ' the system name itself becomes the user name.
                                            user_System_devices_map(cnt, 1) = user_System_devices_map(cnt, 0)
                                            Do While Not EOF(file_no)
                                                str_response = LineInput(file_no)
                                            Loop
                                            Exit Do
                                        End If

                                    Loop
                                End If
                            Else
                                brcknum = brcknum + 1
                            End If
                        Else
                            ' Each End closes one block that was not on the path to "system" and
                            ' restores the depth.
                            If InStr(str_response, "End") <> 0 Then
                                brcknum = brcknum - 1
                            End If
                        End If
                    Loop
                End If
            Loop
            Finally
                ' The file is closed even if LineInput throws partway through the scan.
                FileClose(file_no)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Restores a saved configuration from userconf_files\&lt;expconf&gt;. The file is copied line
    ''' by line into jconfig_pmt.jcf, jconfig_tmp.jcf and jconfig_tmp1.jcf, overwriting all three,
    ''' and the table data is then loaded from a sibling .tbl file.
    ''' </summary>
    Public Sub load_configfile(ByVal expconf As String)
        Dim temp_path As String
        Dim numfile As Integer
        Dim numfile1 As Integer
        Dim numfile2 As Integer
        Dim numfile3 As Integer
        Dim rs As Integer
        Dim str_response As String
        Dim strtbl As String
        Dim strexppath As String
        Dim cnt As Integer
        Dim strarr() As String
        Dim strfname As String
        temp_path = "\" & expconf
        net_des = ""
        temp_path = gstrpath & "\userconf_files" & temp_path
        'loading from config file
        If temp_path <> "" Then
            numfile = FreeFile()
            FileOpen(numfile, temp_path, OpenMode.Input)
            numfile1 = FreeFile()
            FileOpen(numfile1, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
            numfile2 = FreeFile()
            FileOpen(numfile2, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
            numfile3 = FreeFile()
            FileOpen(numfile3, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
            Do While Not EOF(numfile)
                str_response = LineInput(numfile)

                PrintLine(numfile1, str_response)
                PrintLine(numfile2, str_response)
                PrintLine(numfile3, str_response)
            Loop
            FileClose(numfile)
            FileClose(numfile1)
            FileClose(numfile2)
            FileClose(numfile3)

            'load from tables
            net_des = ""
            ' Splits the path at the last backslash into folder and file name.
            rs = InStrRev(temp_path, "\")
            strexppath = Microsoft.VisualBasic.Left(temp_path, rs)
            strfname = Microsoft.VisualBasic.Right(temp_path, Len(temp_path) - rs)
            strarr = Split(strfname, ".")
            strfname = strarr(0)
            'keep every part of the file name but the extension
            For cnt = 1 To UBound(strarr) - 1
                strfname = strfname & "." & strarr(cnt)
            Next cnt
            strfname = strfname & "."
            strtbl = strexppath & strfname & "tbl"
            ' Stored in the shared strjfilepath as well as passed to load_tables1.
            strjfilepath = strtbl
            Call fetch_netdgmpath_fromfile(temp_path)
            Call load_tables1(strtbl)
            Call fetch_devicenames()

            ' These are set from row 0 before fetch_deviceused_index runs, then read again from
            ' row 0 afterwards so the prompt is built from row 0's names.
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            Call fetch_deviceused_index()
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            user_host = "user@" & user_device
            prompt = ">"
            cli_prompt = user_host & prompt
        End If
        txtconsole.Focus()

    End Sub

    '    *Cmd : load exported configuration.
    Public Sub load_expfile(ByVal strfname As String)
        Dim strfilepath As String 'full path of the exported file
        Dim strexptbl As String

        strfilepath = gstrpath & "\userconf_files\" & strfname
        net_des = ""
        readfrom_exportedfile(strfilepath)
        Call fetch_netdgmpath_fromfile(strfilepath)
        strexptbl = fetch_tableentriesfrom_file(strfilepath)
        procto_delete_interface_holdtimetable()
        load_tables1(strexptbl)
        fetch_devicenames()
        ' The device index is resolved before the table clean-up and the STP device-info insert
        ' that follow.
        fetch_deviceused_index()
        delete_tableentry()
        insert_deviceinfo_tostptable()
        ' user_device is not set here. The prompt uses whatever value the preceding calls left.
        user_host = "user@" & user_device
        prompt = ">"
        cli_prompt = user_host & prompt
        mode = "om"
        strfilepath = ""
        txtconsole.Focus()
    End Sub
    ''' <summary>
    ''' Clears only interface_holdtime_pmt, so rows from a previous configuration do not remain once
    ''' load_tables1 adds the exported ones.
    ''' </summary>
    Private Sub procto_delete_interface_holdtimetable()
        Dim mycommand As OleDbCommand
        mycommand = New OleDbCommand("delete * from interface_holdtime_pmt", con)
        mycommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the diagram form closes.
    ''' </summary>
    Public Sub load_exhibit()

        Dim objexhibit As New frmnetdgm
        objexhibit.ShowDialog()
        ' The shared gblnnetdgmclose flag picks the follow-up. When it is False, a new line and
        ' the prompt are appended to the console. When it is True, the flag is reset to False for
        ' the next call and the console only regains focus.
        If gblnnetdgmclose = False Then
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            ' Replacing the whole selection with Text & vbCrLf & cli_prompt appends the prompt on
            ' a new line and leaves the caret after it.
            txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
            txtconsole.Focus()
        ElseIf gblnnetdgmclose = True Then
            gblnnetdgmclose = False
            txtconsole.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Replaces the export policies of group strGrpName on the current device in gropus_temp. The
    ''' device number is looked up, any existing rows for that group and device are deleted, and one
    ''' row is inserted per policy name, each with its own consecutive groups_index.
    ''' </summary>
    Private Sub add_export_policy(ByVal strGrpName As String, ByVal strPolicy As String)
        Dim strcmd As String
        Dim mycommand As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim int_devnum As Integer
        Dim int_i As Integer
        Dim int_groupnum As Integer
        Dim strarray() As String
        ' OleDb binds ? parameters by position, not by name, so the AddWithValue calls must follow
        ' the order of the placeholders.
        mycommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' If() passes Nothing as an empty string instead of a null parameter value.
        mycommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        myreader = mycommand.ExecuteReader()
        myreader.Read()
        int_devnum = myreader(0)
        myreader.Close()
        strcmd = "select group_name from gropus_temp where group_name = ? and dev_num = ?  "
        mycommand = New OleDbCommand(strcmd, con)
        mycommand.Parameters.AddWithValue("@group_name", If(strGrpName, ""))
        mycommand.Parameters.AddWithValue("@dev_num", int_devnum)
        myreader = mycommand.ExecuteReader()
        If myreader.HasRows Then
            myreader.Read()
            ' Deleting the group's old rows first means setting a group again replaces its policy
            ' list rather than adding to it.
            mycommand = New OleDbCommand("DELETE * from gropus_temp where group_name = ? and dev_num = ?", con)
            mycommand.Parameters.AddWithValue("@group_name", If(strGrpName, ""))
            mycommand.Parameters.AddWithValue("@dev_num", int_devnum)
            mycommand.ExecuteNonQuery()
        End If
        myreader.Close()
        mycommand = New OleDbCommand("select max(groups_index) from gropus_temp ", con)
        myreader = mycommand.ExecuteReader()
        If myreader.HasRows Then
            myreader.Read()
            ' MAX over an empty table returns DBNull, which is treated as 0, so the first inserted
            ' row gets groups_index 1.
            int_groupnum = IIf(IsDBNull(myreader(0)), 0, myreader(0))
        End If
        myreader.Close()
        int_groupnum = int_groupnum + 1
        ' Brackets are removed and "SPACE" acts as the separator. "[p1SPACEp2]" becomes
        ' "p1SPACEp2SPACE", which splits into "p1", "p2" and a trailing empty element that the
        ' loop skips through UBound − 1. If strPolicy is empty, the result is one row with an
        ' empty export_policy.
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy & "SPACE"
        strarray = Split(strPolicy, "SPACE")
        For int_i = 0 To UBound(strarray) - 1
            strcmd = "INSERT INTO gropus_temp (groups_index,group_name,export_policy,dev_num) VALUES (?, ?, ?, ?)"
            mycommand = New OleDbCommand(strcmd, con)
            mycommand.Parameters.AddWithValue("@groups_index", int_groupnum)
            mycommand.Parameters.AddWithValue("@group_name", If(strGrpName, ""))
            mycommand.Parameters.AddWithValue("@export_policy", strarray(int_i))
            mycommand.Parameters.AddWithValue("@dev_num", int_devnum)
            mycommand.ExecuteNonQuery()
            ' Every policy row takes the next index. With a previous maximum of 4, p1 and p2 get 5
            ' and 6.
            int_groupnum = int_groupnum + 1
        Next
        ' Sets the shared config_modified flag after the rows are written.
        config_modified = True
    End Sub
End Class
