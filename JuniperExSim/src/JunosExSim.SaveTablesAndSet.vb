' Writes simulator state to disk. save_tables opens one output file, then calls section writers in
' a fixed order that all share its file number, and ends with the network description and path.
' The table dumps shown here each write a tagged section with one "column : value" line per field
' and "[EOR]" after each row. Other routines overwrite config_stmt.txt under gstrpath with a
' single brace-indented Junos-style block. Each block is built from the current device's static
' routes, from the parsed commands array, or from a VLAN unit address. set_check rebuilds a full
' "set" statement from the hierarchy shown in cmd_banner, then passes it to statementpath_check.
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.ComponentModel
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl
#Region "save functions"
    ''' <summary>
    ''' Dumps static_routes_pmt to the already-open file if1. The section tag is written even when
    ''' the table is empty, in which case no rows or "[EOR]" markers follow.
    ''' </summary>
    Private Sub save_static_routes_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim fld_count, m As Integer
        Dim strout As String
        ' The first query is used only to learn FieldCount and the result of Read is ignored.
        cmd = New OleDbCommand("select * from static_routes_pmt", con)
        rdr = cmd.ExecuteReader
        rdr.Read()
        PrintLine(if1, "<static_routes_pmt>")
        fld_count = rdr.FieldCount
        rdr.Close()

        m = 0
        ' The query is reissued because the first reader already consumed a row. This pass starts
        ' at the first row, so no record is skipped.
        cmd = New OleDbCommand("select * from static_routes_pmt", con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            For m = 0 To fld_count - 1
                ' For a row with three columns this emits three "name : value" lines, then one
                ' "[EOR]" line.
                strout = rdr.GetName(m) & " : " & rdr(m)
                PrintLine(if1, strout)
            Next
            PrintLine(if1, "[EOR]")
        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds config_stmt.txt from the static routes of the current device.
    ''' </summary>
    Private Sub save_staticroutedettofile()
        Dim stx As String = ""
        Dim f As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim dest, mask, nxhop As String
        Dim abc As String
        f = FreeFile()
        Dim d As Integer
        ' Only routes whose dev_num matches the device number derived from system_device are
        ' included.
        d = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from static_routes_temp where dev_num=" & d, con)
        rdr = cmd.ExecuteReader
        ' With no matching rows stx stays empty, so routing-options is written with a blank inner
        ' line.
        If rdr.HasRows Then
            stx = "static{"
            While rdr.Read()
                dest = rdr(0)
                mask = rdr(1)
                nxhop = rdr(2)
                stx = stx & vbCrLf & Space(15) & "route " & dest & "/" & mask & " next-hop " & nxhop
            End While
            stx = stx & vbCrLf & Space(10) & "}"
        Else
            stx = ""
        End If
        rdr.Close()
        abc = "     routing-options{" & vbCrLf & Space(10) & stx & vbCrLf & Space(5) & "}"


        ' OpenMode.Output truncates the file, so config_stmt.txt ends up holding only this
        ' routing-options block.
        FileOpen(f, gstrpath & "\config_stmt.txt", OpenMode.Output)

        PrintLine(f, abc)
        FileClose(f)
    End Sub
    ''' <summary>
    ''' Writes a protocols/stp block to config_stmt.txt from the tokens in commands. commands(2)
    ''' picks the option and commands(3) gives its value or an interface name. For interfaces,
    ''' commands(4) picks the sub-option and commands(5) supplies its value. For example hello-time
    ''' with 2 writes "hello-time = 2" inside stp.
    ''' </summary>
    Private Sub save_stptable_dettoconffile()
        Dim f As Integer = FreeFile()
        Dim d As Integer
        d = function_toretdevicenumber(system_device)
        Dim x As String = Space(5) & "protocols {" & vbCrLf & Space(10) & "stp {" & vbCrLf
        If commands(2) = "bridge-priority" Then
            x = x & Space(15) & "bridge-priority = " & commands(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ElseIf commands(2) = "forward-delay" Then
            x = x & Space(15) & "forward-delay = " & commands(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ElseIf commands(2) = "hello-time" Then
            x = x & Space(15) & "hello-time = " & commands(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ElseIf commands(2) = "max-age" Then
            x = x & Space(15) & "max-age = " & commands(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ElseIf commands(2) = "disable" Then
            ' For disable the keyword itself, taken from commands(2), is written as the stp-status
            ' value.
            x = x & Space(15) & " stp-status = " & commands(2) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ElseIf commands(2) = "interface" And commands(3) <> "all" Then
            If commands(4) = "edge" Then
                x = x & Space(15) & "interface " & commands(3) & "{" & vbCrLf & Space(20) & "edge;" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            ElseIf commands(4) = "no-root-port" Then
                x = x & Space(15) & "interface " & commands(3) & "{" & vbCrLf & Space(20) & "no-root-port;" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            ElseIf commands(4) = "mode" Then
                x = x & Space(15) & "interface " & commands(3) & "{" & vbCrLf & Space(20) & "mode = " & commands(5) & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            ElseIf commands(4) = "priority" Then
                x = x & Space(15) & "interface " & commands(3) & "{" & vbCrLf & Space(20) & "priority = " & commands(5) & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            End If
        ElseIf commands(2) = "interface" And commands(3) = "all" Then
            If commands(4) = "edge" Then
                x = x & Space(15) & "interface all{" & vbCrLf & Space(20) & "edge;" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            ElseIf commands(4) = "no-root-port" Then
                x = x & Space(15) & "interface all{" & vbCrLf & Space(20) & "no-root-port;" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            ElseIf commands(4) = "mode" Then
                x = x & Space(15) & "interface all{" & vbCrLf & Space(20) & "mode = " & commands(5) & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

            ElseIf commands(4) = "priority" Then
                x = x & Space(15) & "interface all{" & vbCrLf & Space(20) & "priority = " & commands(5) & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            End If
        End If

        ' Truncates config_stmt.txt, replacing any block a previous save wrote there.
        FileOpen(f, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(f, x)
        FileClose(f)
    End Sub
    ''' <summary>
    ''' Creates or truncates strFileName and writes every section to it through one file number.
    ''' Sections appear in call order, and the file closes only after the description and netpath
    ''' trailers.
    ''' </summary>
    Private Sub save_tables(ByVal strFileName As String)
        Dim intFileNumber As Integer
        intFileNumber = FreeFile()

        FileOpen(intFileNumber, strFileName, OpenMode.Output)
        save_devnames_tofile(intFileNumber)
        save_dev_modelinfotofile(intFileNumber)
        save_static_routes_pmt_tofile(intFileNumber)
        save_interface_details_pmt_tofile(intFileNumber)
        save_from_matchconditions_pmt_tofile(intFileNumber)
        save_to_matchconditions_pmt_tofile(intFileNumber)
        save_then_actions_pmt_tofile(intFileNumber)
        save_groups_pmt_tofile(intFileNumber)
        save_neighbors_pmt_tofile(intFileNumber)
        save_area_pmt_tofile(intFileNumber)
        save_vlan_details_tofile(intFileNumber)
        save_vlan_interfacedetails_tofile(intFileNumber)
        save_ospf_interfaces_pmt_tofile(intFileNumber)
        save_ospf_neighbors_pmt_tofile(intFileNumber)
        save_poe_intdetails_tofile(intFileNumber)
        save_poe_details_tofile(intFileNumber)
        save_bgp_details_tofile(intFileNumber)
        save_BGP_negdetails_tofile(intFileNumber)
        save_mpls_details_tofile(intFileNumber)
        save_device_coordinatesto_file(intFileNumber)
        save_holdtime_tofile(intFileNumber)
        ' Each trailer is a tag line followed by one value line: net_des after <description> and
        ' ndgmpath after <netpath>.
        PrintLine(intFileNumber, "<description>")
        PrintLine(intFileNumber, net_des)
        PrintLine(intFileNumber, "<netpath>")
        PrintLine(intFileNumber, ndgmpath)

        FileClose(intFileNumber)
    End Sub
    ''' <summary>
    ''' Same two-pass dump as the static routes section, here for then_actions_pmt.
    ''' </summary>
    Private Sub save_then_actions_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim fld_count, m As Integer
        Dim strout As String
        cmd = New OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        rdr = cmd.ExecuteReader
        rdr.Read()
        PrintLine(if1, "<then_actions_pmt>")
        fld_count = rdr.FieldCount
        rdr.Close()
        m = 0
        cmd = New OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            For m = 0 To fld_count - 1
                strout = rdr.GetName(m) & " : " & rdr(m)
                PrintLine(if1, strout)
            Next
            PrintLine(if1, "[EOR]")
        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Same two-pass dump for to_matchconditions_pmt.
    ''' </summary>
    Private Sub save_to_matchconditions_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim fld_count, m As Integer
        Dim strout As String
        cmd = New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        rdr = cmd.ExecuteReader
        rdr.Read()
        PrintLine(if1, "<to_matchconditions_pmt>")
        fld_count = rdr.FieldCount
        rdr.Close()
        m = 0
        cmd = New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            For m = 0 To fld_count - 1
                strout = rdr.GetName(m) & " : " & rdr(m)
                PrintLine(if1, strout)
            Next
            PrintLine(if1, "[EOR]")
        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Same two-pass dump for vlan_details_pmt.
    ''' </summary>
    Private Sub save_vlan_details_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim fld_count, m As Integer
        Dim strout As String
        cmd = New OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
        rdr = cmd.ExecuteReader
        rdr.Read()
        PrintLine(if1, "<vlan_details_pmt>")
        fld_count = rdr.FieldCount
        rdr.Close()
        m = 0
        cmd = New OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            For m = 0 To fld_count - 1
                strout = rdr.GetName(m) & " : " & rdr(m)
                PrintLine(if1, strout)
            Next
            PrintLine(if1, "[EOR]")
        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Same two-pass dump for vlan_interfacedet_pmt.
    ''' </summary>
    Private Sub save_vlan_interfacedetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim fld_count, m As Integer
        Dim strout As String

        cmd = New OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
        rdr = cmd.ExecuteReader
        rdr.Read()
        PrintLine(if1, "<vlan_interfacedet_pmt>")
        fld_count = rdr.FieldCount
        rdr.Close()
        m = 0
        cmd = New OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            For m = 0 To fld_count - 1
                strout = rdr.GetName(m) & " : " & rdr(m)
                PrintLine(if1, strout)
            Next
            PrintLine(if1, "[EOR]")
        End While
        rdr.Close()
    End Sub
    Private Sub save_vlans_logicalinterfacenumber_tofile(ByVal straddr As String)
        Dim ifile As Integer
        Dim rec As String = ""
        Dim devno As Integer
        ifile = FreeFile()
        devno = function_toretdevicenumber(system_device)
        rec = Space(5) & "vlan {" & vbCrLf & Space(10) & "unit " & commands(3) & "{" & vbCrLf & Space(15) & "family inet {" & vbCrLf & Space(20) & "address = " & straddr & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

        FileOpen(ifile, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(ifile, rec)
        FileClose(ifile)

    End Sub
    ''' <summary>
    ''' Builds a full set statement by joining the hierarchy from cmd_banner with the typed words.
    ''' For example, cmd_banner "[edit protocols stp]" with "set bridge-priority 4k" becomes "set
    ''' protocols stp bridge-priority 4k".
    ''' </summary>
    Private Sub set_check(ByVal cmd_typed As String)

        Dim temp As String
        Dim completestr As String
        Dim st() As String
        Dim stx() As String
        Dim i As Integer
        completestr = ""
        cmd_response = ""

        ' Drops the banner's last and then first character. cmd_banner must be non-empty, because
        ' Left with a negative length raises an ArgumentException.
        temp = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)

        temp = Microsoft.VisualBasic.Right(temp, Len(temp) - 1)

        ' The first banner word is skipped and the rest are rejoined with single spaces. A
        ' one-word banner leaves completestr empty.
        st = Split(temp, " ")
        If UBound(st) > 0 Then
            completestr = st(1)
            For i = 2 To UBound(st)
                completestr = completestr & " " & st(i)
            Next
        End If
        ' The typed first word is dropped and the remaining words are appended to the banner path.
        ' A single typed word has UBound 0 and is left unchanged.
        stx = Split(cmd_typed, " ")
        If UBound(stx) > 0 Then
            If completestr <> "" Then
                cmd_typed = completestr
                For i = 1 To UBound(stx)
                    cmd_typed = cmd_typed & " " & stx(i)
                Next
            Else
                cmd_typed = stx(1)
                For i = 2 To UBound(stx)
                    cmd_typed = cmd_typed & " " & stx(i)
                Next
            End If
        End If
        cmd_typed = "set " & cmd_typed
        ' mode is set to "cm" before statementpath_check runs on the assembled statement.
        mode = "cm"
        If statementpath_check(cmd_typed) = True Then
        End If
        ' When up_config is True after the check, cmd_banner is restored from cmd_banner_backup
        ' and the flag is cleared. The next call then builds its path from the restored banner.
        If up_config = True Then
            cmd_banner = cmd_banner_backup
            up_config = False
        End If
    End Sub

#End Region
End Class
