Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Shows the lab's network diagram and the interface details of a chosen device. The user picks a
''' device from the combo box or by clicking its panel on the diagram. The pick sets the module's
''' session globals, and gblnnetdgmclose tells the caller whether the form closed without a pick.
''' </summary>
Public Class frmnetdgm
    ''' <summary>
    ''' blncloseclk and blnselcloseclk record which path closed the form, so FormClosing can tell a
    ''' plain close from a device selection. Each path sets one flag before Me.Close, and
    ''' FormClosing clears it again.
    ''' </summary>
    Dim blncloseclk As Boolean = False
    Dim blnselcloseclk As Boolean = False
    Dim strnetdes As String
    ''' <summary>
    ''' curhand caches the hand cursor built from resources on the first hover, so MouseMove reuses
    ''' it instead of rebuilding it on every move.
    ''' </summary>
    Dim curhand As Cursor
    ''' <summary>
    ''' Rebuilds the detail list for the device now shown in the combo. The first line is the
    ''' display name, followed by three lines for each interface row.
    ''' </summary>
    Private Sub CboDevicelist_DropDownClosed(sender As Object, e As EventArgs) Handles CboDevicelist.DropDownClosed
        Dim cmd1 As OleDbCommand
        Dim strselection As String
        Dim rs1 As OleDbDataReader
        Dim strint_name As String
        Dim strint_ip As String
        Dim strint_netmask As String
        Dim strseldev As String = ""
        Dim strseldevsysname As String

        lstdevconfdet.Items.Clear()
        ' The combo text stays as the heading when no map row matches. strseldev then stays "", so
        ' the queries below return no rows.
        strseldevsysname = CboDevicelist.Text  'selected device using display name 
        For intctr As Integer = 0 To UBound(user_System_devices_map) - 1
            ' Column 1 of the map holds the display name and column 0 holds the system name that
            ' dev_names stores. fetch_devicenames fills both with the same value.
            If user_System_devices_map(intctr, 1) = CboDevicelist.Text Then
                strseldev = user_System_devices_map(intctr, 0)
                strseldevsysname = user_System_devices_map(intctr, 1)
                Exit For
            End If
        Next

        'To fetch device name,interface name,ip address,network mask from database
        cmd1 = New OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        ' OLE DB binds "?" parameters by position, so only the order of AddWithValue calls
        ' matters, not the name.
        cmd1.Parameters.AddWithValue("?", strseldev)

        rs1 = cmd1.ExecuteReader
        ' The heading line is added only when the device has at least one interface row, so a
        ' device with none leaves the list empty.
        If rs1.HasRows = True Then
            rs1.Read()
            strselection = rs1(0)
            lstdevconfdet.Items.Add(strseldevsysname)
        End If
        rs1.Close()

        ' The same query runs again on a new reader because the first reader already used up its
        ' first row. This loop then lists every interface. For example, two interface rows give 1
        ' + 6 = 7 list items.
        cmd1 = New OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd1.Parameters.AddWithValue("?", strseldev)
        rs1 = cmd1.ExecuteReader
        While (rs1.Read())
            strint_name = rs1(1)
            strint_ip = rs1(2)
            strint_netmask = rs1(3)
            lstdevconfdet.Items.Add("Interface: " & strint_name)
            lstdevconfdet.Items.Add("IP Address: " & strint_ip)
            lstdevconfdet.Items.Add("Mask Address: " & strint_netmask)
        End While
        rs1.Close()
    End Sub
    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        ' True here tells the caller the form closed without a device being picked.
        gblnnetdgmclose = True
        blnselcloseclk = False
        blncloseclk = True
        Me.Close()
    End Sub

    Private Sub butselexit_Click(sender As Object, e As EventArgs) Handles butselexit.Click
        ' An empty combo text does nothing, and the form stays open.
        If CboDevicelist.Text = "" Then
        Else
            Dim sel_dev As String
            sel_dev = CboDevicelist.Text
            Call procto_seldev_andexit(sel_dev)

        End If
    End Sub

    ''' <summary>
    ''' Used by both the Select button and a diagram click. If Device has a matching row,
    ''' dev_used_ind and device_cat are taken from it; otherwise they keep their earlier values. The
    ''' CLI session is then reset, so device "R1" gives cli_prompt "user@R1&gt;" in mode "om" with
    ''' no telnet session.
    ''' </summary>
    Private Sub procto_seldev_andexit(sel_dev As String)
        Dim cmd1 As OleDbCommand
        Dim rs1 As OleDbDataReader

        user_device = sel_dev 'display name of device
        cmd1 = New OleDbCommand("select * from Device where Device_Name = ?", con)
        cmd1.Parameters.AddWithValue("?", user_device)
        rs1 = cmd1.ExecuteReader
        If rs1.HasRows = True Then
            rs1.Read()
            dev_used_ind = rs1(0)
            device_cat = rs1(1)
        End If
        rs1.Close()
        ' If no map row matches, system_device keeps its previous value.
        For intctr As Integer = 0 To UBound(user_System_devices_map) - 1
            If user_System_devices_map(intctr, 1) = user_device Then
                system_device = user_System_devices_map(intctr, 0)
                Exit For
            End If
        Next

        user_host = "user@" & user_device
        prompt = ">"
        mode = "om"
        cmd_banner = ""
        telnet_session = False
        cli_prompt = user_host + prompt

        ' Setting this flag before Close makes FormClosing set gblnnetdgmclose to False, which
        ' marks that a device was picked.
        blnselcloseclk = True
        blncloseclk = False
        Me.Close()

    End Sub


    ''' <summary>
    ''' A close from the window's own control leaves both flags False and counts as closing without
    ''' a pick. The select path reports False and the Close button reports True, and each branch
    ''' clears its flag for the next showing.
    ''' </summary>
    Private Sub frmnetdgm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If blnselcloseclk = False And blncloseclk = False Then
            gblnnetdgmclose = True
        ElseIf blnselcloseclk = True And blncloseclk = False Then
            blnselcloseclk = False
            gblnnetdgmclose = False
        ElseIf blnselcloseclk = False And blncloseclk = True Then
            blncloseclk = False
            gblnnetdgmclose = True

        End If
    End Sub


    ''' <summary>
    ''' Runs in this order: clear the close flag, show the image, refresh the coordinate table if a
    ''' .tbl file is set, fill the combo, then list the first device's interfaces.
    ''' </summary>
    Private Sub frmnetdgm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cmd1 As OleDbCommand
        Dim strselection As String
        Dim rs1 As OleDbDataReader
        Dim strint_name As String
        Dim strint_ip As String
        Dim strint_netmask As String
        Dim strseldev As String = ""
        Dim strint As String = ""
        Dim strseldevsysname As String = ""

        ' Cleared here so each new showing starts as not closed.
        gblnnetdgmclose = False ' flag whether netdgm window is closed
        'load the network diagram from its file path (the image loader does not map "\" to "/" under Mono)
        picnetdgm.Load(ndgmpath.Replace("\"c, Path.DirectorySeparatorChar))

        ' This must run before any mouse event, since MouseDown and MouseMove read the panel
        ' rectangles from netdgm_devcoord.
        If strjfilepath <> "" Then 'Make an entry and save to table only when juniper test file is loaded
            fetchdevcoord_savetotable()
        End If
        txtNetDesc.Text = net_des

        For intctr As Integer = 0 To UBound(user_System_devices_map) - 1

            ' Blank display names belong to map rows that fetch_devicenames cleared, so only named
            ' devices are added.
            If user_System_devices_map(intctr, 1) <> "" Then
                CboDevicelist.Items.Add(user_System_devices_map(intctr, 1))  'display name is added in control
            End If
        Next
        ' Picking the first entry makes the combo text the device whose details are listed below.
        CboDevicelist.SelectedIndex = 0

        For intctr As Integer = 0 To UBound(user_System_devices_map) - 1
            If user_System_devices_map(intctr, 1) = CboDevicelist.Text Then
                strint = user_System_devices_map(intctr, 0)
                strseldevsysname = user_System_devices_map(intctr, 1)
                Exit For
            End If
        Next

        'To fetch device name,interface name,ip address,network mask from database
        cmd1 = New OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd1.Parameters.AddWithValue("?", strint)

        rs1 = cmd1.ExecuteReader
        If rs1.HasRows = True Then
            rs1.Read()
            strselection = rs1(0)
        End If
        rs1.Close()
        ' Unlike the combo handler, this adds the heading line even when the device has no
        ' interface rows.
        lstdevconfdet.Items.Add(strseldevsysname)

        cmd1 = New OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd1.Parameters.AddWithValue("?", strint)
        rs1 = cmd1.ExecuteReader
        While (rs1.Read())
            strint_name = rs1(1)
            strint_ip = rs1(2)
            strint_netmask = rs1(3)
            lstdevconfdet.Items.Add("Interface: " & strint_name)
            lstdevconfdet.Items.Add("IP Address: " & strint_ip)
            lstdevconfdet.Items.Add("Mask Address: " & strint_netmask)
        End While
        rs1.Close()
        strnetdes = net_des
        txtNetDesc.Text = ""
        txtNetDesc.Text = strnetdes
    End Sub
    ''' <summary>
    ''' Reads the strjfilepath file from the "&lt;dev_coordinates&gt;" line onward. Each line holds
    ''' one value in the table's column order, and a line starting with "EOR" ends a record. Reading
    ''' stops at a blank line or "&lt;showcmd&gt;", and all old rows of netdgm_devcoord are
    ''' replaced.
    ''' </summary>
    Private Sub fetchdevcoord_savetotable()
        Dim cmd1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim str_netd_colname As String = ""
        Dim strarray() As String
        Dim lngfcount As Integer
        Dim lngctr As Integer
        Dim strLine As String
        Dim strvalues As String = ""
        Dim strfilepath As String
        Dim str As String

        strfilepath = strjfilepath 'This file path is updated whenever show command is clicked and getting executed
        ' When the file does not exist, the table keeps its old rows.
        If File.Exists(strfilepath) Then
            Using fs As FileStream = New FileStream(strfilepath, FileMode.Open, FileAccess.Read)
            Using sw As StreamReader = New StreamReader(fs)
            'Find the start of netdgm configuration lines
            While sw.Peek <> -1      'Find the starting address in the file
                strLine = sw.ReadLine
                strLine = Trim(strLine)
                If strLine = "<dev_coordinates>" Then
                    Exit While
                End If
            End While
            'Fetching the column names and data types of the table into arrays
            cmd1 = New OleDbCommand("select * from netdgm_devcoord", con)
            cmd1.ExecuteNonQuery()
            rs1 = cmd1.ExecuteReader
            rs1.Read()
            ' lngfcount is the last index, so an N-column table gives an N-entry type array.
            lngfcount = rs1.FieldCount - 1
            ReDim strarray(lngfcount)
            For intctr As Integer = 0 To lngfcount
                str_netd_colname = str_netd_colname + rs1.GetName(intctr) + ","
                strarray(intctr) = rs1.GetFieldType(intctr).ToString
            Next
            ' Drops the trailing comma, so "a,b,c," becomes "a,b,c".
            str_netd_colname = Strings.Left(str_netd_colname, Len(str_netd_colname) - 1)
            rs1.Close()

            'Delete the records in the table
            lngctr = 0
            ' The delete runs only after the schema has been read, because the Read above needs no
            ' rows to get names and types.
            cmd1 = New OleDbCommand("delete * from netdgm_devcoord", con)
            cmd1.ExecuteNonQuery()

            'Process the entries from file into table
            While sw.Peek <> -1
                strLine = sw.ReadLine
                strLine = Trim(strLine)
                If strLine = "" Or strLine = "<showcmd>" Then
                    Exit While
                End If
                ' InStr is 1-based, so 1 means the line starts with "EOR"; a value containing
                ' "EOR" later on is still treated as data.
                Dim fcount As Integer = InStr(strLine, "EOR") ' "end of record"
                If fcount = 1 Then
                    ' For example, the values Panel and 10 build "'Panel',10,", and the trailing
                    ' comma is dropped before the insert.
                    strvalues = Strings.Left(strvalues, Len(strvalues) - 1)
                    cmd1 = New OleDbCommand("insert into netdgm_devcoord(" & str_netd_colname & ") values(" & strvalues & ")", con)
                    cmd1.ExecuteNonQuery()   'values are added in to table
                    strvalues = ""
                    lngctr = 0
                Else
                    ' lngctr picks the column type by position, so the nth line of a record goes
                    ' to the nth column and is quoted or converted by configstr.
                    str = configstr(strLine, strarray(lngctr))
                    strvalues = strvalues & str & ","
                    lngctr = lngctr + 1
                End If
            End While
            sw.Close()
            End Using
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Clicking inside a device panel's rectangle selects that device and closes the form. Column 6
    ''' holds the system name, which is mapped to its display name.
    ''' </summary>
    Private Sub picnetdgm_MouseDown(sender As Object, e As MouseEventArgs) Handles picnetdgm.MouseDown

        Dim MousePointX As Single = e.X
        Dim MousePointY As Single = e.Y
        'to fetch indiviual device panel coordinates from table
        'flow is same as compare and go
        Dim strdev As String
        Dim cmd1 As OleDbCommand = New OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", con)
        Dim rs1 As OleDbDataReader = cmd1.ExecuteReader
        While (rs1.Read())
            Dim sngleft As Single = CType(rs1("CtlLeft"), Single)
            Dim sngtop As Single = CType(rs1("CtlTop"), Single)
            Dim sngheight As Single = CType(rs1("CtlHeight"), Single)
            Dim sngwidth As Single = CType(rs1("CtlWidth"), Single)
            ' The bounds are inclusive, so a panel with left 10 and width 50 accepts X from 10 to
            ' 60.
            If (MousePointX >= sngleft) And (MousePointX <= (sngleft + sngwidth)) And (MousePointY >= sngtop) And (MousePointY <= (sngtop + sngheight)) Then
                strdev = CType(rs1(6), String)
                'fetch the display name for the correponding system name
                For intctr As Integer = 0 To UBound(user_System_devices_map) - 1
                    If user_System_devices_map(intctr, 0) = strdev Then
                        strdev = user_System_devices_map(intctr, 1)
                        Exit For
                    End If
                Next
                ' The form is closed from inside the loop, and Exit While then stops reading
                ' before the reader is closed.
                Call procto_seldev_andexit(strdev)
                Exit While
            Else
                Me.picnetdgm.Cursor = Cursors.Default
            End If
        End While
        rs1.Close()
    End Sub
    ''' <summary>
    ''' Shows the hand cursor over any device panel, using the same rectangle test as MouseDown; the
    ''' first panel that contains the point wins.
    ''' </summary>
    Private Sub picnetdgm_MouseMove(sender As Object, e As MouseEventArgs) Handles picnetdgm.MouseMove
        Dim MousePointX As Single = e.X
        Dim MousePointY As Single = e.Y
        'to fetch indiviual device panel coordinates from table
        'flow is same as compare and go
        Dim cmd1 As OleDbCommand = New OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", con)
        Dim rs1 As OleDbDataReader = cmd1.ExecuteReader
        While (rs1.Read())
            Dim sngleft As Single = CType(rs1("CtlLeft"), Single)
            Dim sngtop As Single = CType(rs1("CtlTop"), Single)
            Dim sngheight As Single = CType(rs1("CtlHeight"), Single)
            Dim sngwidth As Single = CType(rs1("CtlWidth"), Single)
            If (MousePointX >= sngleft) And (MousePointX <= (sngleft + sngwidth)) And (MousePointY >= sngtop) And (MousePointY <= (sngtop + sngheight)) Then
                If curhand Is Nothing Then
                    ' The resource bytes become a cursor only once; later moves reuse curhand.
                    Using myStream As New MemoryStream(My.Resources.Hand)
                        curhand = New Cursor(myStream)
                    End Using
                End If
                Me.picnetdgm.Cursor = curhand
                Exit While
            Else
                ' Rows checked before a match reset the cursor, so it ends as the hand only if
                ' some panel contains the point.
                Me.picnetdgm.Cursor = Cursors.Default
            End If
        End While
        rs1.Close()
    End Sub

    Private Sub panelnetdgm_MouseEnter(sender As Object, e As EventArgs) Handles panelnetdgm.MouseEnter
        ' Focus is given on entry so the panel receives MouseWheel events.
        panelnetdgm.Focus()
    End Sub

    ''' <summary>
    ''' Each wheel event scrolls by 2 whatever the size of Delta, clamped to the scroll range. For
    ''' example, Value 1 scrolled up gives 1 - 2 = -1, which is below Minimum 0, so the value is set
    ''' to 0.
    ''' </summary>
    Private Sub panelnetdgm_MouseWheel(sender As Object, e As MouseEventArgs) Handles panelnetdgm.MouseWheel
        If (e.Delta > 0) Then
            If (panelnetdgm.VerticalScroll.Value - 2 >= panelnetdgm.VerticalScroll.Minimum) Then
                panelnetdgm.VerticalScroll.Value -= 2
            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Minimum
            End If
        Else
            If (panelnetdgm.VerticalScroll.Value + 2 <= panelnetdgm.VerticalScroll.Maximum) Then
                panelnetdgm.VerticalScroll.Value += 2
            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Maximum
            End If
        End If
    End Sub

End Class
