' These routines write the simulator's state to text files using Visual Basic's numbered-file I/O.
' There are two groups. The routines that take `if1` dump a whole table into a file the caller has
' already opened; they never open or close it, so the caller owns the handle and the order of the
' sections. The other routines build a brace-nested configuration snippet for the current device,
' whose number comes from `function_toretdevicenumber(modsim.system_device)`. Each of those
' overwrites `config_stmt.txt` under `gstrpath`, so a call replaces the snippet the previous call
' left. All queries share one connection, and each reader is closed before the next command runs
' on it.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Looks up the up and down hold times stored for this interface on the current device and
    ''' writes them as an `interfaces` block. A DBNull column counts as 0. When no row matches, both
    ''' times stay at their default of 0, so the file gets an empty line.
    ''' </summary>
    Private Sub save_holdtimeto_conffile(ByVal strinface As String)
        ' `FreeFile` hands out an unused file number. It is taken here, but the file is opened
        ' only after the reader is closed.
        Dim iFile As Integer = FreeFile()
        Dim up_holdtime As Integer
        Dim down_holdtime As Integer
        Dim strline As String = ""
        Dim devnumber As Integer = function_toretdevicenumber(modsim.system_device)
        ' OleDb binds `?` placeholders by position, so the parameter name added next does not
        ' matter. The device number is concatenated straight into the SQL because it is an
        ' Integer.
        Dim holdcmd As New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_temp where int_name=? and dev_num=" & devnumber & "", con)
        holdcmd.Parameters.AddWithValue("@int_name", strinface)
        Dim holdreader As OleDbDataReader = holdcmd.ExecuteReader()
        If holdreader.HasRows Then
            holdreader.Read()
            ' `IIf` evaluates both branches. That is harmless here, because reading a null column
            ' returns `DBNull.Value` rather than throwing.
            up_holdtime = IIf((IsDBNull(holdreader(0))), 0, holdreader(0))
            down_holdtime = IIf((IsDBNull(holdreader(1))), 0, holdreader(1))

        End If
        holdreader.Close()
        ' Only the up time decides whether anything is written. For example, up 0 with down 500
        ' still produces a blank line.
        If up_holdtime = 0 Then
            strline = ""
        Else
            ' With up 200, down 300 and `ge-0/0/1`, this gives an `interfaces {` line, then
            ' `ge-0/0/1{`, then `hold-time = up 200, down 300`, then two closing braces indented 5
            ' and 0 spaces.
            strline = "interfaces {" + vbNewLine + Space(5) + strinface + "{" + vbNewLine + Space(10) + "hold-time = up " & up_holdtime & ", down " & down_holdtime & vbNewLine + Space(5) + "}" + vbNewLine + "}"
        End If

        ' `OpenMode.Output` creates the file or truncates it, so earlier content is lost.
        FileOpen(iFile, gstrpath + "\config_stmt.txt", OpenMode.Output)
        PrintLine(iFile, strline)
        FileClose(iFile)

    End Sub

    ''' <summary>
    ''' Dumps every row of `interface_details_pmt` in two passes. The first reader only supplies the
    ''' column count and gates the header; the second reader walks the rows.
    ''' </summary>
    Private Sub save_interface_details_pmt_tofile(ByVal if1 As Integer)

        Dim display_interface_det_pmtcmd As New System.Data.OleDb.OleDbCommand("select * from interface_details_pmt", modsim.con)

        Dim display_interface_det_pmtreader As System.Data.OleDb.OleDbDataReader = display_interface_det_pmtcmd.ExecuteReader()

        Dim strline As String
        ' The result of `Read` is ignored. `FieldCount` comes from the result schema, so the
        ' header and count are produced even when the table has no rows.
        display_interface_det_pmtreader.Read()

        PrintLine(if1, "<interface_details_pmt>")
        'else write row values
        Dim FCount As Integer = display_interface_det_pmtreader.FieldCount
        display_interface_det_pmtreader.Close()

        Dim k As Integer = 0

        display_interface_det_pmtcmd = New System.Data.OleDb.OleDbCommand("select * from interface_details_pmt", modsim.con)
        display_interface_det_pmtreader = display_interface_det_pmtcmd.ExecuteReader()

        While (display_interface_det_pmtreader.Read() = True)


            ' For columns `a`,`b` and one row (1,"x"), the output is `<interface_details_pmt>`, `a
            ' : 1`, `b : x`, `[EOR]`. Each extra row repeats the field lines and the `[EOR]`
            ' marker.
            For k = 0 To FCount - 1

                strline = display_interface_det_pmtreader.GetName(k) & " : " & display_interface_det_pmtreader(k)
                PrintLine(if1, strline)

            Next

            ' `[EOR]` closes each row, so a reader of the file can split records without knowing
            ' the column count.
            PrintLine(if1, "[EOR]")

        End While

        display_interface_det_pmtreader.Close()

    End Sub


    ''' <summary>
    ''' Same two-pass dump as the interface table, applied to `MPLS_det_pmt`. The header tag repeats
    ''' the table name exactly as written in the query.
    ''' </summary>
    Private Sub save_mpls_details_tofile(ByVal if1 As Integer)

        Dim display_mpls_det_pmtcmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM  MPLS_det_pmt", modsim.con)

        Dim display_mpls_det_pmtreader As System.Data.OleDb.OleDbDataReader = display_mpls_det_pmtcmd.ExecuteReader()

        Dim strline As String
        display_mpls_det_pmtreader.Read()

        PrintLine(if1, "<MPLS_det_pmt>")
        'else write row values
        Dim FCount As Integer = display_mpls_det_pmtreader.FieldCount
        display_mpls_det_pmtreader.Close()

        Dim k As Integer = 0

        ' Reopening the same query gives a fresh reader positioned before the first row; the first
        ' reader has already consumed one row.
        display_mpls_det_pmtcmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM MPLS_det_pmt ", modsim.con)
        display_mpls_det_pmtreader = display_mpls_det_pmtcmd.ExecuteReader()

        While (display_mpls_det_pmtreader.Read() = True)


            For k = 0 To FCount - 1

                strline = display_mpls_det_pmtreader.GetName(k) & " : " & display_mpls_det_pmtreader(k)
                PrintLine(if1, strline)

            Next

            PrintLine(if1, "[EOR]")

        End While
        display_mpls_det_pmtreader.Close()

    End Sub

    ''' <summary>
    ''' Two-pass dump of `neighbors_pmt`, with a `&lt;neighbors_pmt&gt;` header and `[EOR]` after
    ''' each row.
    ''' </summary>
    Private Sub save_neighbors_pmt_tofile(ByVal if1 As Integer)

        Dim display_neighbors_pmtcmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM neighbors_pmt ", modsim.con)

        Dim display_neighbors_pmtreader As System.Data.OleDb.OleDbDataReader = display_neighbors_pmtcmd.ExecuteReader()

        Dim strline As String
        display_neighbors_pmtreader.Read()

        PrintLine(if1, "<neighbors_pmt>")
        'else write row values
        Dim FCount As Integer = display_neighbors_pmtreader.FieldCount
        display_neighbors_pmtreader.Close()

        Dim k As Integer = 0

        display_neighbors_pmtcmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM neighbors_pmt ", modsim.con)
        display_neighbors_pmtreader = display_neighbors_pmtcmd.ExecuteReader()

        While (display_neighbors_pmtreader.Read() = True)


            For k = 0 To FCount - 1

                strline = display_neighbors_pmtreader.GetName(k) & " : " & display_neighbors_pmtreader(k)
                PrintLine(if1, strline)

            Next

            PrintLine(if1, "[EOR]")
        End While
        display_neighbors_pmtreader.Close()
    End Sub


    ''' <summary>
    ''' Two-pass dump of `ospf_interfaces_pmt`. The column order in the file follows the table's
    ''' ordinal order, because `GetName(k)` and the value use the same index.
    ''' </summary>
    Private Sub save_ospf_interfaces_pmt_tofile(ByVal if1 As Integer)

        Dim display_ospf_interfaces_pmtcmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", modsim.con)

        Dim display_ospf_interfaces_pmtreader As System.Data.OleDb.OleDbDataReader = display_ospf_interfaces_pmtcmd.ExecuteReader()

        Dim strline As String
        display_ospf_interfaces_pmtreader.Read()

        PrintLine(if1, "<ospf_interfaces_pmt>")
        'else write row values
        Dim FCount As Integer = display_ospf_interfaces_pmtreader.FieldCount
        display_ospf_interfaces_pmtreader.Close()

        Dim k As Integer = 0

        display_ospf_interfaces_pmtcmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", modsim.con)
        display_ospf_interfaces_pmtreader = display_ospf_interfaces_pmtcmd.ExecuteReader()

        While (display_ospf_interfaces_pmtreader.Read() = True)


            For k = 0 To FCount - 1

                strline = display_ospf_interfaces_pmtreader.GetName(k) & " : " & display_ospf_interfaces_pmtreader(k)
                PrintLine(if1, strline)

            Next


            PrintLine(if1, "[EOR]")
        End While
        display_ospf_interfaces_pmtreader.Close()
    End Sub


    ''' <summary>
    ''' Two-pass dump of `ospf_neighbors_pmt` into the caller's open file.
    ''' </summary>
    Private Sub save_ospf_neighbors_pmt_tofile(ByVal if1 As Integer)

        Dim display_ospf_neighbors_pmtcmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", modsim.con)

        Dim display_ospf_neighbors_pmtreader As System.Data.OleDb.OleDbDataReader = display_ospf_neighbors_pmtcmd.ExecuteReader()

        Dim strline As String
        display_ospf_neighbors_pmtreader.Read()

        PrintLine(if1, "<ospf_neighbors_pmt>")
        'else write row values
        Dim FCount As Integer = display_ospf_neighbors_pmtreader.FieldCount
        display_ospf_neighbors_pmtreader.Close()

        Dim k As Integer = 0

        display_ospf_neighbors_pmtcmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", modsim.con)
        display_ospf_neighbors_pmtreader = display_ospf_neighbors_pmtcmd.ExecuteReader()

        While (display_ospf_neighbors_pmtreader.Read() = True)


            For k = 0 To FCount - 1

                strline = display_ospf_neighbors_pmtreader.GetName(k) & " : " & display_ospf_neighbors_pmtreader(k)
                PrintLine(if1, strline)

            Next


            PrintLine(if1, "[EOR]")
        End While
        display_ospf_neighbors_pmtreader.Close()
    End Sub

    ''' <summary>
    ''' Two-pass dump of `poe_details_pmt`. The header tag matches the table name.
    ''' </summary>
    Private Sub save_poe_details_tofile(ByVal if1 As Integer)

        Dim display_poe_details_pmtcmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM poe_details_pmt ", modsim.con)

        Dim display_poe_details_pmtreader As System.Data.OleDb.OleDbDataReader = display_poe_details_pmtcmd.ExecuteReader()

        Dim strline As String
        display_poe_details_pmtreader.Read()

        PrintLine(if1, "<poe_details_pmt>")
        'else write row values
        Dim FCount As Integer = display_poe_details_pmtreader.FieldCount
        display_poe_details_pmtreader.Close()

        Dim k As Integer = 0

        display_poe_details_pmtcmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM poe_details_pmt ", modsim.con)
        display_poe_details_pmtreader = display_poe_details_pmtcmd.ExecuteReader()

        While (display_poe_details_pmtreader.Read() = True)


            For k = 0 To FCount - 1

                strline = display_poe_details_pmtreader.GetName(k) & " : " & display_poe_details_pmtreader(k)
                PrintLine(if1, strline)

            Next


            PrintLine(if1, "[EOR]")
        End While
        display_poe_details_pmtreader.Close()
    End Sub
    ''' <summary>
    ''' Two-pass dump of `poe_intdetails_pmt`. Note that this method's name drops the `_pmt` suffix
    ''' that the table and the header keep.
    ''' </summary>
    Private Sub save_poe_intdetails_tofile(ByVal if1 As Integer)

        Dim display_poe_intdetails_pmtcmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM poe_intdetails_pmt ", modsim.con)

        Dim display_poe_intdetails_pmtreader As System.Data.OleDb.OleDbDataReader = display_poe_intdetails_pmtcmd.ExecuteReader()

        Dim strline As String
        display_poe_intdetails_pmtreader.Read()

        PrintLine(if1, "<poe_intdetails_pmt>")
        'else write row values
        Dim FCount As Integer = display_poe_intdetails_pmtreader.FieldCount
        display_poe_intdetails_pmtreader.Close()

        Dim k As Integer = 0

        display_poe_intdetails_pmtcmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM poe_intdetails_pmt ", modsim.con)
        display_poe_intdetails_pmtreader = display_poe_intdetails_pmtcmd.ExecuteReader()

        While (display_poe_intdetails_pmtreader.Read() = True)


            For k = 0 To FCount - 1

                strline = display_poe_intdetails_pmtreader.GetName(k) & " : " & display_poe_intdetails_pmtreader(k)
                PrintLine(if1, strline)

            Next


            PrintLine(if1, "[EOR]")
        End While
        display_poe_intdetails_pmtreader.Close()
    End Sub

    ''' <summary>
    ''' Turns the tokenized command in the shared `commands` array into a `poe` block. `commands(1)`
    ''' chooses the branch, and for the interface branches `commands(3)` chooses the setting.
    ''' </summary>
    Private Sub save_poedetailsto_conffile()
        Dim iFile As Integer = FreeFile()
        Dim devnumber As Integer = function_toretdevicenumber(modsim.system_device)
        Dim srtline As String = Space(5) & "poe {" & vbNewLine

        ' The branches index up to `commands(4)`, so the array must reach that element for
        ' interface commands. Because `And` in VB does not short-circuit, `commands(2)` is read
        ' even when `commands(1)` is not "interface".
        If commands(1) = "guard-band" Then
            ' Besides building the text, the guard-band and management branches also store the
            ' value in the shared fields `guard_band` and `poemanage`.
            guard_band = commands(2)

            srtline = srtline + Space(10) + "guard-band = " + commands(2) + vbNewLine + Space(5) + "}"
        ElseIf commands(1) = "management" Then
            poemanage = commands(2)
            srtline = srtline + Space(10) + "management = " + commands(2) + vbNewLine + Space(5) + "}"
        ElseIf commands(1) = "interface" And commands(2) = "all" Then
            ' Interface "all" example: maximum-power 15 gives `interface all{`, then
            ' `maximum-power = 15`, then closing braces indented 10 and 5.
            If commands(3) = "maximum-power" Then
                srtline = srtline + Space(10) + "interface all{" + vbNewLine + Space(15) + "maximum-power = " + commands(4) + vbNewLine + Space(10) + "}" + vbNewLine + Space(5) + "}"
            ElseIf commands(3) = "priority" Then
                srtline = srtline + Space(10) + "interface all{" + vbNewLine + Space(15) + "priority = " + commands(4) + vbNewLine + Space(10) + "}" + vbNewLine + Space(5) + "}"
            ElseIf commands(3) = "disable" Then
                ' For "disable" the written value is the keyword itself, `int_status = disable`,
                ' since `commands(3)` is used rather than `commands(4)`.
                srtline = srtline + Space(10) + "interface all{" + vbNewLine + Space(15) + "int_status = " + commands(3) + vbNewLine + Space(10) + "}" + vbNewLine + Space(5) + "}"
            End If
        ElseIf commands(1) = "interface" And commands(2) <> "all" Then
            If commands(3) = "maximum-power" Then
                ' Named interface example: `ge-0/0/3` with priority high gives `interface
                ' ge-0/0/3{` and then `priority = high`.
                srtline = srtline + Space(10) + "interface " + commands(2) + "{" + vbNewLine + Space(15) + "maximum-power = " + commands(4) + vbNewLine + Space(10) + "}" + vbNewLine + Space(5) + "}"
            ElseIf commands(3) = "priority" Then
                srtline = srtline + Space(10) + "interface " + commands(2) + "{" + vbNewLine + Space(15) + "priority = " + commands(4) + vbNewLine + Space(10) + "}" + vbNewLine + Space(5) + "}"
            ElseIf commands(3) = "disable" Then
                srtline = srtline + Space(10) + "interface " + commands(2) + "{" + vbNewLine + Space(15) + "int_status = " + commands(3) + vbNewLine + Space(10) + "}" + vbNewLine + Space(5) + "}"
            End If
        End If

        ' When no branch matches, only the opening `poe {` line and its newline reach the file.
        FileOpen(iFile, gstrpath + "\config_stmt.txt", OpenMode.Output)
        PrintLine(iFile, srtline)
        FileClose(iFile)

    End Sub

    ''' <summary>
    ''' Builds a `protocols{ rip{` block for the current device from two tables. `gropus_temp`
    ''' supplies groups and `neighbors_temp` supplies neighbors, and both are read by column
    ''' ordinals 1 and 2.
    ''' </summary>
    Private Sub save_ripdettofile()
        Dim iFile As Integer = FreeFile()
        Dim devnumber As Integer
        Dim gname, gexport As String
        gname = ""
        gexport = ""
        Dim groupcmd As OleDbCommand
        Dim readergroup As OleDbDataReader
        Dim neighborname As String = ""
        Dim strline As String = ""

        devnumber = function_toretdevicenumber(modsim.system_device)

        strline = Space(5) + "protocols{" + vbNewLine + Space(10) + "rip{" + vbNewLine
        groupcmd = New OleDbCommand("select * from gropus_temp where dev_num=" & devnumber & "", modsim.con)
        readergroup = groupcmd.ExecuteReader()
        While readergroup.Read()
            ' Ordinal 1 is taken as the name and ordinal 2 as the policy, so the column order of
            ' both tables must stay fixed.
            gname = readergroup(1)
            gexport = readergroup(2)
            ' Each group row appends `group name{` and an `export` line without closing it. The
            ' closing brace is added once, after the neighbors.
            strline = strline + Space(15) + "group " + gname + "{" + vbNewLine + Space(20) + "export " + gexport
        End While
        readergroup.Close()

        groupcmd = New OleDbCommand("select * from neighbors_temp where dev_num=" & devnumber & "", modsim.con)
        readergroup = groupcmd.ExecuteReader()
        While readergroup.Read()
            gname = readergroup(1)
            gexport = readergroup(2)

            ' The neighbor lines collect in a separate string so they can be placed after every
            ' group line. Each neighbor carries its own closing brace, indented 20.
            neighborname = neighborname + vbNewLine + Space(20) + "neighbor " + gname + "{" + vbNewLine + Space(25) + "import " + gexport + vbNewLine + Space(20) + "}"
        End While
        readergroup.Close()
        ' `strline` is never empty here because it is seeded with the protocols header. So the
        ' first branch applies when neighbors exist, and the third applies when `neighbors_temp`
        ' has no rows for this device.
        If strline <> "" And neighborname <> "" Then
            ' With group g1 exporting p1 and neighbor n1 importing p2, the text reads `group g1{`,
            ' `export p1`, a blank line, `neighbor n1{`, `import p2`, and then closing braces
            ' indented 20 and 15.
            strline = strline + vbNewLine + neighborname + vbNewLine + Space(15) + "}"
        ElseIf strline = "" And neighborname <> "" Then
            strline = neighborname & vbNewLine & Space(15) & "}"
        ElseIf strline <> "" And neighborname = "" Then
            strline = strline & vbNewLine & Space(15) & "}"
        End If

        ' The final 5-space brace is appended after any of the branches, then the whole block
        ' overwrites the config file.
        strline = strline + vbNewLine + Space(5) + "}"
        FileOpen(iFile, gstrpath + "\config_stmt.txt", OpenMode.Output)
        PrintLine(iFile, strline)
        FileClose(iFile)
    End Sub

    ''' <summary>
    ''' Writes a `routing-options` block from the first `BGP_details_temp` row for the device.
    ''' Column 0 is read as the AS number and column 1 as the router id.
    ''' </summary>
    Private Sub save_routingoption_asnumtofile()
        Dim as_number As Integer
        Dim iFile As Integer = FreeFile()
        Dim routing_options As String = ""
        Dim router_id As String = ""
        Dim devnumber As Integer

        devnumber = function_toretdevicenumber(modsim.system_device)
        Dim bgpcmd As New OleDbCommand("select * from BGP_details_temp where dev_num=" & devnumber & "", con)
        Dim bgpreader As OleDbDataReader = bgpcmd.ExecuteReader()
        If bgpreader.HasRows Then
            bgpreader.Read()
            ' Only the first matching row is used; any further rows are ignored. A DBNull in
            ' either column would fail the conversion here.
            as_number = bgpreader(0)
            router_id = bgpreader(1)
        End If
        bgpreader.Close()
        ' With no matching row the number stays 0 and router_id stays "", which is not "UA". When the
        ' number is 0 and router_id is "UA", routing_options stays empty and a blank line is written.
        If as_number <> 0 And router_id = "UA" Then
            ' For example, AS 100 with router id "UA" gives just `autonomous-system 100` inside
            ' the block. The router-id line appears only when the id differs from "UA".
            routing_options = "     " + "routing-options{" + vbNewLine + Space(10) + "autonomous-system " & as_number & vbNewLine + Space(5) + "}"
        ElseIf as_number <> 0 And router_id <> "UA" Then
            routing_options = "     " + "routing-options{" + vbNewLine + Space(10) + "autonomous-system " & as_number & vbNewLine + Space(10) + "router-id " + router_id + vbNewLine + Space(5) + "}"
        ElseIf as_number = 0 And router_id <> "UA" Then
            routing_options = "     " + "routing-options{" + vbNewLine + Space(10) + "router-id " + router_id + vbNewLine + Space(5) + "}"
        End If
        FileOpen(iFile, gstrpath + "\config_stmt.txt", OpenMode.Output)
        PrintLine(iFile, routing_options)
        FileClose(iFile)
    End Sub


End Class
