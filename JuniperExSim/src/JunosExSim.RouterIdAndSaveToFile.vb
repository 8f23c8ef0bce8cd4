' Checks router-id ownership, forwards run commands, and saves simulator state to disk through the
' shared connection con. save_check copies the working configuration into a named .jcf file and
' derives a matching .tbl path for save_tables. The save_*_tofile routines each write one database
' table to an already-open file number in a tagged, record-delimited text layout.
' save_bgptabledettofile renders the current device's BGP groups and peers as an indented
' protocols block in config_stmt.txt. The routines read and set shared fields such as
' system_device, cmd_status, mode, config_modified and gstrpath.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

#Region "FUNCTION -  edit >> display   "
    ''' <summary>
    ''' Returns True only when identifier_value is the numerically highest non-'UA' interface
    ''' address on the device that owns it, excluding a device named system_device; otherwise
    ''' appends a router-id message to cmd_status. With no matching rows host_ip_address stays
    ''' empty, so the result is False unless identifier_value is also empty.
    ''' </summary>
    Private Function routerid_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        routerid_checking_forhost = False
        Dim cmd_search As OleDbCommand
        Dim dataread_search As OleDbDataReader
        Dim host_ip_address As String = ""
        ' The subquery finds the device owning identifier_value, and the outer query lists every
        ' assigned address on that device. OleDb parameters are positional, so the AddWithValue
        ' order must match the two ? markers; the names do not matter.
        cmd_search = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd_search.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmd_search.Parameters.AddWithValue("@interface_ip", If(identifier_value, ""))
        dataread_search = cmd_search.ExecuteReader
        If dataread_search.HasRows = True Then
            ' The first row seeds the running maximum so the comparison loop below has a starting
            ' address.
            dataread_search.Read()
            host_ip_address = dataread_search("interface_ip")
        End If

        dataread_search.Close()
        Dim ip_split As String()
        Dim ip_conct As String
        ' The same query runs again because the first reader was used only to seed the maximum.
        cmd_search = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd_search.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmd_search.Parameters.AddWithValue("@interface_ip", If(identifier_value, ""))

        dataread_search = cmd_search.ExecuteReader
        While dataread_search.Read
            ip_split = Split(host_ip_address, ".", , vbBinaryCompare)
            Dim df_ip_split As String() = Split(dataread_search("interface_ip"), ".", , vbBinaryCompare)
            ' Only values that split into four parts on both sides are compared; anything else is
            ' skipped and leaves the current maximum unchanged.
            If UBound(ip_split) = 3 And UBound(df_ip_split) = 3 Then
                ip_conct = Microsoft.VisualBasic.Right("00" & ip_split(0), 3)
                Dim h As Integer
                Dim df_ip_conct As String = Microsoft.VisualBasic.Right("00" & df_ip_split(0), 3)
                For h = 1 To 3
                    ip_conct = ip_conct & Microsoft.VisualBasic.Right("00" & ip_split(h), 3)
                    df_ip_conct = df_ip_conct & Microsoft.VisualBasic.Right("00" & df_ip_split(h), 3)
                Next
                ' The stored address is replaced whenever a larger key is found. After the loop,
                ' host_ip_address therefore holds the highest address on the device.
                If ip_conct < df_ip_conct Then
                    host_ip_address = dataread_search("interface_ip")
                End If

            End If


        End While
        dataread_search.Close()

        If host_ip_address = identifier_value Then
            routerid_checking_forhost = True
        Else
            ' The message is appended rather than assigned, so earlier status text from the same
            ' command is kept.
            cmd_status = cmd_status & "/router-id is not found"

        End If

    End Function
    ''' <summary>
    ''' Drops the leading word and re-joins the rest with single spaces, so "run show route" becomes
    ''' "show route"; a one-word command is passed on unchanged. mode is "om" while
    ''' statementpath_check runs and is set back to "cm" when it returns.
    ''' </summary>
    Private Sub run_check(ByVal cmd_typed As String)
        mode = "om"
        Dim ConvertString_split() As String = Split(cmd_typed, " ", , vbBinaryCompare)
        If UBound(ConvertString_split) > 0 Then
            cmd_typed = ConvertString_split(1)
            For i As Integer = 2 To UBound(ConvertString_split)
                cmd_typed = cmd_typed & " " & ConvertString_split(i)
            Next
        End If
        statementpath_check(cmd_typed)
        mode = "cm"
    End Sub
    ''' <summary>
    ''' Writes area_pmt to the open file number if1 as a "&lt;area_pmt&gt;" tag, then one "column :
    ''' value" line per field and an "[EOR]" line after each row. An empty table produces only the
    ''' tag.
    ''' </summary>
    Private Sub save_area_pmt_tofile(ByVal if1 As Integer)
        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM area_pmt ", con)
        data_save = cmd_save.ExecuteReader
        ' The first reader only supplies the column count; the Read result is ignored, and
        ' FieldCount does not depend on a row being present.
        data_save.Read()
        PrintLine(if1, "<area_pmt>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        ' A second reader is needed because the first one was closed after taking the count.
        cmd_save = New OleDbCommand("SELECT * FROM area_pmt ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub
    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to BGP_details_pmt.
    ''' </summary>
    Private Sub save_bgp_details_tofile(ByVal if1 As Integer)
        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM BGP_details_pmt ", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<BGP_details_pmt>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM BGP_details_pmt ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub
    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to BGP_negdetails_pmt.
    ''' </summary>
    Private Sub save_BGP_negdetails_tofile(ByVal if1 As Integer)
        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<BGP_negdetails_pmt>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub

    ''' <summary>
    ''' Builds a protocols { bgp { ... } } block for the device named system_device from
    ''' BGP_negdetails_temp and writes it to config_stmt.txt under gstrpath. Each distinct
    ''' group/type pair that is not 'UA' opens a "group NAME{ type TYPE" section with its peers
    ''' nested inside. Indentation grows by five spaces per level.
    ''' </summary>
    Private Sub save_bgptabledettofile()
        Dim ser_hlpos As Integer = FreeFile()
        Dim dev_num As Integer
        Dim stmt1, stmt2, stmt3, r_string, value1, value2, value3, value4, r_string1 As String
        r_string = ""
        value3 = ""
        value2 = ""
        value1 = ""
        value4 = ""
        r_string1 = ""

        dev_num = function_toretdevicenumber(system_device)
        r_string = Space(5) + "protocols{" + vbCrLf
        r_string = r_string & Space(10) & "bgp{"
        Dim cmd_bgp As OleDbCommand
        Dim data_bgp1 As OleDbDataReader
        ' dev_num is concatenated into the SQL text, while the group name in the inner query is
        ' bound as a parameter.
        cmd_bgp = New OleDbCommand("select distinct group_name,type_name from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name<>'UA' and type_name<>'UA'", con)
        data_bgp1 = cmd_bgp.ExecuteReader()
        While data_bgp1.Read()
            r_string = r_string & vbCrLf & Space(15) & "group " & data_bgp1(0) & "{" & vbCrLf & Space(20) & "type " & data_bgp1(1)
            ' This query is filtered by group, so each group lists only its own peers.
            cmd_bgp = New OleDbCommand("select peer_address,peer_as from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", con)
            cmd_bgp.Parameters.AddWithValue("@group_name", data_bgp1(0))
            Dim data_bgp2 As OleDbDataReader
            data_bgp2 = cmd_bgp.ExecuteReader()
            ' temp starts at 0 for each group and holds the group-level peer_as. A
            ' peer_as of 0 is treated as "no previous peer".
            Dim temp As Long = 0
            While data_bgp2.Read()
                ' Peers with the same AS as the group's first peer share one group-level peer-as. For example,
                ' AS 100, 100, 200 gives "peer-as 100", "neighbor A", "neighbor B", then "neighbor
                ' C { peer-as 200 }".
                If temp = 0 Then
                    r_string = r_string & vbCrLf & Space(20) & "peer-as " & data_bgp2(1) & vbCrLf & Space(20) & "neighbor " & data_bgp2(0)
                    ' The first peer's AS becomes the group-level value, and later peers are
                    ' compared against it rather than against the previous peer.
                    temp = data_bgp2(1)
                ElseIf temp <> 0 Then
                    If data_bgp2(1) = temp Then
                        r_string = r_string & vbCrLf & Space(20) & "neighbor " & data_bgp2(0)
                    Else
                        ' A peer whose AS differs gets its own nested neighbor block carrying its
                        ' peer-as, which overrides the group-level value for that peer.
                        r_string = r_string & vbCrLf & Space(20) & "neighbor " & data_bgp2(0) & " {" & vbCrLf & Space(25) & "peer-as " & data_bgp2(1) & vbCrLf & Space(20) & "}"
                    End If
                End If
            End While
            data_bgp2.Close()
            ' Closes the group brace after all its peers; the two closes after the outer loop end
            ' the bgp and protocols levels.
            r_string = r_string & vbCrLf & Space(15) & "}"
        End While
        data_bgp1.Close()
        r_string = r_string & vbCrLf & Space(10) & "}"
        r_string = r_string & vbCrLf & Space(5) & "}"
        ' OpenMode.Output truncates the file, so config_stmt.txt holds only the block built by
        ' this call.
        FileOpen(ser_hlpos, gstrpath & "\" & "config_stmt.txt", OpenMode.Output)
        PrintLine(ser_hlpos, r_string)
        FileClose(ser_hlpos)
    End Sub


    ''' <summary>
    ''' Handles "save NAME" at the top [edit] level; any other banner or word count sets cmd_status
    ''' to "Command not found". It copies jconfig_tmp.jcf line by line into gstrpath\NAME.jcf,
    ''' replacing earlier content, then passes the matching .tbl path to save_tables.
    ''' </summary>
    Private Sub save_check(ByVal cmd_typed As String)

        If cmd_banner <> "[edit]" Then
            cmd_status = "Command not found"

            Exit Sub
        End If
        Dim ConvertString_split() As String
        Dim max_length As Integer
        Dim i As Integer
        Dim checkStm, r_string, s_string, file_name, startA, endA, table_full1, table_full11 As String()
        Dim fileToCreate, checkstr1 As String
        ConvertString_split = Split(cmd_typed, " ", , vbBinaryCompare)
        If UBound(ConvertString_split) <> 1 Then
            cmd_status = "Command not found"

            Exit Sub
        End If
        checkstr1 = ConvertString_split(1)
        Dim ser_hlpos, ser_hlpos1, ser_hlpos2, ser_hlpos3, slen, aa As Integer
        Dim currentConfig As String = ""


        Dim sfilename As String
        sfilename = gstrpath & "\" & checkstr1 & ".jcf"
        Dim file As String = sfilename
        Dim fStream As System.IO.FileStream = Nothing
        If Not System.IO.File.Exists(file) Then
            fStream = System.IO.File.Create(file)
            fStream.Close()
        End If
        Dim file_dir, file_nmae, header, footer, checkStm0, table_full, sprefix As String

        Try
            ser_hlpos = FreeFile()

            FileOpen(ser_hlpos, gstrpath & "\" & "jconfig_tmp.jcf", OpenMode.Input)

            ser_hlpos1 = FreeFile()

            FileOpen(ser_hlpos1, gstrpath & "\" & checkstr1 & ".jcf", OpenMode.Output)


            ' config_modified is set before the copy starts, so it stays True even if the copy
            ' then fails into the Catch.
            config_modified = True
            While Not EOF(ser_hlpos)
                ' checkstr1 is reused as the line buffer; the file name was already built into
                ' sfilename.
                checkstr1 = LineInput(ser_hlpos)
                PrintLine(ser_hlpos1, checkstr1)
            End While
            FileClose(ser_hlpos)

            FileClose(ser_hlpos1)

            ' Only the last extension is replaced with tbl. For gstrpath\lab1.jcf, the name after
            ' the last backslash splits into lab1 and jcf, is rebuilt as "lab1." and becomes
            ' gstrpath\lab1.tbl; a name such as a.b.jcf keeps its inner dot and gives a.b.tbl.
            slen = InStrRev(sfilename, "\")
            sprefix = Microsoft.VisualBasic.Left(sfilename, slen)
            header = Microsoft.VisualBasic.Right(sfilename, Len(sfilename) - slen)
            startA = Split(header, ".", , vbBinaryCompare)
            header = startA(0)
            For aa = 1 To UBound(startA) - 1
                header = header + "." + startA(aa)
            Next
            header = header + "."
            table_full = sprefix & header & "tbl"
            save_tables(table_full)
        Catch
            cmd_status = "File Not Found"

        End Try

    End Sub


    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to devmodel_info.
    ''' </summary>
    Private Sub save_dev_modelinfotofile(ByVal if1 As Integer)

        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("select * from devmodel_info", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<devmodel_info>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("select * from devmodel_info", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub


    ''' <summary>
    ''' Writes the "&lt;hostnames&gt;" tag, then the hostnames rows in the shared layout only when
    ''' gblnopenexp is True. In that case strjfilepath is also cleared; otherwise only the tag is
    ''' written. The tag is printed after the count reader closes, which gives the same output order
    ''' as the other routines.
    ''' </summary>
    Private Sub save_device_coordinatesto_file(ByVal if1 As Integer)

        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM hostnames", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        PrintLine(if1, "<hostnames>")
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM hostnames", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        If gblnopenexp = True Then
            Do While (data_save.Read())
                For i0 = 0 To const_f_count - 1
                    s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                    PrintLine(if1, s_insert)
                Next
                PrintLine(if1, "[EOR]")
            Loop
            strjfilepath = ""
        End If
        data_save.Close()
    End Sub
    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to dev_names.
    ''' </summary>
    Private Sub save_devnames_tofile(ByVal if1 As Integer)

        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM dev_names ", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<dev_names>")
        Dim const_f_count As Integer = data_save.FieldCount

        data_save.Close()
        cmd_save = New OleDbCommand("SELECT * FROM dev_names ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()

    End Sub

    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to from_matchconditions_pmt.
    ''' </summary>
    Private Sub save_from_matchconditions_pmt_tofile(ByVal if1 As Integer)
        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<from_matchconditions_pmt>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub

    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to gropus_pmt; the tag text uses that
    ''' table name exactly.
    ''' </summary>
    Private Sub save_groups_pmt_tofile(ByVal if1 As Integer)

        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM gropus_pmt ", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<gropus_pmt>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM gropus_pmt ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub

    ''' <summary>
    ''' Same tagged layout as save_area_pmt_tofile, applied to interface_holdtime_pmt.
    ''' </summary>
    Private Sub save_holdtime_tofile(ByVal if1 As Integer)

        Dim cmd_save As OleDbCommand
        Dim data_save As OleDbDataReader
        cmd_save = New OleDbCommand("SELECT * FROM interface_holdtime_pmt ", con)
        data_save = cmd_save.ExecuteReader
        data_save.Read()
        PrintLine(if1, "<interface_holdtime_pmt>")
        Dim const_f_count As Integer = data_save.FieldCount
        data_save.Close()
        Dim i2 As Integer = 0
        cmd_save = New OleDbCommand("SELECT * FROM interface_holdtime_pmt ", con)
        data_save = cmd_save.ExecuteReader
        Dim i0 As Integer
        Dim s_insert As String
        While data_save.Read
            For i0 = 0 To const_f_count - 1
                s_insert = data_save.GetName(i0) & " : " & data_save(i0)
                PrintLine(if1, s_insert)
            Next
            PrintLine(if1, "[EOR]")
        End While
        data_save.Close()
    End Sub
#End Region

End Class
