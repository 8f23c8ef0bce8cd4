' Holds the simulator's shared state as public module fields, together with the data routines that
' work on one Jet OLE DB connection to junos_cmds.mdb. procto_accdatabase has to run first,
' because every other routine builds its commands on the connection it opens. load_tables1 loads a
' lab: it reads a .tbl text file, empties and refills each table the file names, copies each
' listed _pmt table into its _temp table, rebuilds Device from devmodel_info and sets gblnopenexp.
' The path helpers turn a chosen file name into its .jpg or .tbl path, and the device routines
' fill the device map and look up the current device's row.
#Region " SIMULATOR MODULE IMPORTS "
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb.OleDbTransaction
Imports System.Data.OleDb
Imports System.IO
Imports System.Math

#End Region

#Region " SIMULATOR MODULE CLASS GLOBAL VARIABLES "
Module modsim

    Public mode As String
    ''' <summary>
    ''' Set by fetch_deviceused_index from column 0 of the Device row that matches user_device.
    ''' </summary>
    Public dev_used_ind As Integer
    ''' <summary>
    ''' Set by fetch_deviceused_index from column 1 of the same Device row.
    ''' </summary>
    Public device_cat As String
    ''' <summary>
    ''' fetch_devicenames sets this from row 0 of user_System_devices_map.
    ''' </summary>
    Public system_device As String
    ''' <summary>
    ''' fetch_devicenames sets this from row 0 of user_System_devices_map, and
    ''' fetch_deviceused_index looks it up by name.
    ''' </summary>
    Public user_device As String
    Public telnet_session As Boolean
    Public cli_prompt As String
    Public prompt As String
    Public user_host As String
    Public config_modified As Boolean
    ''' <summary>
    ''' delete_tableentry resets this to 0.
    ''' </summary>
    Public guard_band As Integer
    ''' <summary>
    ''' delete_tableentry resets this to an empty string.
    ''' </summary>
    Public poemanage As String
    Public mnulabmanual As Boolean = False
    ''' <summary>
    ''' Six rows (0 to 5) by two columns, filled by fetch_devicenames.
    ''' </summary>
    Public user_System_devices_map(5, 1) As String
    Public gstrVLinkPair() As String
    Public frm_load_labs As Boolean = False
    ' This string will be used to save the parent node key. AS .NET treeview is to be refreshed twice and parent key will be lost
    Public strparentnode As String = ""

    ' It holds a line of command report file retrieved from access database and will be displayed on the screen for the command issued
    Public cmd_banner As String
    ''' <summary>
    ''' True when the hostnames table has at least one row, as set by checkdevcoordinates.
    ''' </summary>
    Public gblnopenexp As Boolean
    ''' <summary>
    ''' Diagram image path built by fetch_netdgmpath_fromfile.
    ''' </summary>
    Public ndgmpath As String
    ''' <summary>
    ''' Table file path built by fetch_tableentriesfrom_file.
    ''' </summary>
    Public strjfilepath As String
    ''' <summary>
    ''' load_tables1 appends the lab description to this and never clears it first.
    ''' </summary>
    Public net_des As String
    Public not_bkspace As Boolean
    Public from_exlabs As Boolean
    Public lab_name As String
    Public not_first_cmd As Boolean
    Public uparrow_cmd As Integer
    Public tel_from_sys_dev As String
    Public tel_from_use_dev As String
    Public gblnnetdgmclose As Boolean
    Public gblnnetdes As Boolean
    ''' <summary>
    ''' Folder that holds junos_cmds.mdb, read when the connection is opened.
    ''' </summary>
    Public gstrpath As String

    'Declaration of connection
    Public con As OleDbConnection

    ''' <summary>
    ''' Opens the shared connection that every other routine in this module uses, so it must run
    ''' before any of them.
    ''' </summary>
    Public Sub procto_accdatabase()
        'Create connection to data access database
        con = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & gstrpath & "\junos_cmds.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
        con.Open()
    End Sub

    ''' <summary>
    ''' Empties twelve tables, the temp and pmt forms of the stp, vstp and vlan details and
    ''' interface-detail tables, then resets the guard band and PoE fields.
    ''' </summary>
    Public Sub delete_tableentry()
        ' Thuis subroutine  is called to delete all entries from table which senn stp, sstp, vlan, int details, int details sstp, vstp int details
        Dim con_delet As OleDbCommand
        ' "delete * from" is Access/Jet SQL and removes every row in the table.
        con_delet = New OleDbCommand("delete * from stp_details_temp", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from stp_details_pmt", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from stp_interfacedet_temp", con)
        con_delet.ExecuteNonQuery()

        con_delet = New OleDbCommand("delete * from stp_interfacedet_pmt", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vstp_details_temp", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vstp_details_pmt", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vstp_interfacedet_temp", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vlan_details_temp", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vlan_details_pmt", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vlan_interfacedet_temp", con)
        con_delet.ExecuteNonQuery()
        con_delet = New OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        con_delet.ExecuteNonQuery()
        guard_band = 0
        poemanage = ""

    End Sub
    ''' <summary>
    ''' Swaps the last extension of the file name for "jpg" and keeps the folder. For example
    ''' "C:\labs\net.v1.tbl" gives strpath "C:\labs\" and the parts "net", "v1", "tbl", so ndgmpath
    ''' becomes "C:\labs\net.v1.jpg". A name with no dot just gets ".jpg" added.
    ''' </summary>
    Public Sub fetch_netdgmpath_fromfile(ByVal strfname As String)

        Dim intrposition As String
        Dim strpath As String
        Dim strname As String
        Dim name As String
        Dim myfname() As String
        Dim i As Integer
        ' With no backslash InStrRev returns 0, so strpath is empty and the whole string is
        ' treated as the file name.
        intrposition = InStrRev(strfname, "\")
        strpath = Left(strfname, intrposition)
        strname = Right(strfname, Len(strfname) - intrposition)
        myfname = Split(strname, ".")
        name = myfname(0)
        ' Joins every part except the last again, which keeps dots inside the base name.
        For i = 1 To UBound(myfname) - 1
            name = name & "." & myfname(i)
        Next i
        name = name + "."
        ndgmpath = strpath + name + "jpg"

    End Sub

    ''' <summary>
    ''' Swaps the last extension for "tbl", stores the result in strjfilepath and returns it. The
    ''' split runs on the full path, so the folder stays in the first part: "C:\labs\net.jpg" splits
    ''' into "C:\labs\net" and "jpg" and gives "C:\labs\net.tbl".
    ''' </summary>
    Public Function fetch_tableentriesfrom_file(ByVal strfname As String) As String
        Dim strpath As String
        Dim intrposition As Integer
        Dim strname As String
        Dim myfname() As String
        Dim i As Integer
        intrposition = InStrRev(strfname, "\")
        strpath = Left(strfname, intrposition)
        strname = Right(strfname, Len(strfname) - intrposition)
        myfname = Split(strfname, ".")
        strname = myfname(0)
        For i = 1 To UBound(myfname) - 1
            strname = strname & "." & myfname(i)
        Next i
        strname = strname & "."
        strname = strname & "tbl"
        fetch_tableentriesfrom_file = strname
        strjfilepath = strname
    End Function

    ''' <summary>
    ''' Parses a .tbl file line by line. A line with "&lt;" names a table, for example
    ''' "&lt;vlan_details_pmt&gt;". Lines of the form "field : value" give values in the table's
    ''' column order, and "[EOR]" ends one record and inserts it. Reading "&lt;description&gt;"
    ''' collects text into net_des until "&lt;netpath&gt;" or "&lt;dev_coordinates&gt;" and then
    ''' ends the parse, so nothing after the description is loaded as table data.
    ''' </summary>
    Public Sub load_tables1(ByVal strFileName As String)
        Dim intCount As Integer
        Dim strExField As String
        Dim cmdExecSql As OleDbCommand
        Dim rdrExecsql As OleDbDataReader
        Dim intLoop, intFileNum As Integer
        Dim strTableName As String
        strTableName = ""
        Dim strExSqlStatement As String
        Dim strTemp As String
        Dim varExTypes() As String
        strExField = ""
        strExSqlStatement = ""
        Dim srval As String
        Dim volt() As String
        intFileNum = FreeFile()
        ReDim varExTypes(0)

        FileOpen(intFileNum, strFileName, OpenMode.Input)
        Try
        Do While Not EOF(intFileNum)
            srval = LineInput(intFileNum)
            If srval = "<description>" Then

                Do While Not EOF(intFileNum)
                    srval = LineInput(intFileNum)
                    If srval = "<netpath>" Then
                        Exit Do
                    End If
                    If srval = "<dev_coordinates>" Then
                        Exit Do
                    End If
                    net_des = net_des & srval
                Loop

                ' Leaves the outer loop as well, so the description has to be the last section the
                ' parser needs.
                Exit Do
            End If

            If (InStr(srval, "<") = 0) Then
                If (StrComp(srval, "[EOR]") = 0) Then
                    ' Drops the trailing comma and then inserts the record. The columns come from
                    ' strExField and the literals from the values collected so far.
                    strExSqlStatement = Left(strExSqlStatement, Len(strExSqlStatement) - 1)
                    cmdExecSql = New OleDbCommand("insert into " & strTableName & "(" & strExField & ") values(" & strExSqlStatement & ")", con)
                    cmdExecSql.ExecuteNonQuery()
                    strExSqlStatement = ""
                    intCount = 0
                Else
                    ' The value is the text after the first colon, up to any second colon. A line
                    ' with no colon leaves volt(1) out of range and throws.
                    volt = Split(srval, ":")
                    volt(0) = Trim(volt(0))
                    volt(1) = Trim(volt(1))
                    ' Values are matched to column types by position, so the value lines must
                    ' follow the table's column order and not the field names written in the file.
                    strTemp = configstr(volt(1), varExTypes(intCount))
                    strExSqlStatement = strExSqlStatement & strTemp & ","
                    intCount = intCount + 1
                End If
            Else

                ' Strips the first and last characters, so "<area_pmt>" becomes "area_pmt".
                strTableName = Left(srval, Len(srval) - 1)
                strTableName = Right(strTableName, Len(strTableName) - 1)
                ' Only names found in the database schema reach the SQL text, and an unknown name
                ' throws.
                strTableName = quote_tablename(strTableName)

                'Open table and read fields into exfield string
                cmdExecSql = New OleDbCommand("select * from " & strTableName, con)
                rdrExecsql = cmdExecSql.ExecuteReader
                rdrExecsql.Read()
                strExField = ""
                ' The column names and .NET type names of the table are collected here so
                ' configstr can format each value.
                ReDim varExTypes(rdrExecsql.FieldCount - 1)
                For intLoop = 0 To rdrExecsql.FieldCount - 1

                    strExField = strExField & rdrExecsql.GetName(intLoop) & ","
                    varExTypes(intLoop) = rdrExecsql.GetFieldType(intLoop).ToString

                Next intLoop

                strExField = Left(strExField, Len(strExField) - 1)
                intCount = 0

                ' The table is emptied before its records arrive, so the file replaces the table's
                ' contents and does not add to them.
                cmdExecSql = New OleDbCommand("delete *  from " & strTableName, con)
                cmdExecSql.ExecuteNonQuery()
                rdrExecsql.Close()

            End If

        Loop
        Finally
        ' The file is closed even if parsing throws. The copies below run only when parsing
        ' succeeds.
        Dim fh(0) As Integer
        fh(0) = intFileNum
        FileClose(fh)
        End Try
        ' Each listed _temp table is replaced by a full copy of its _pmt table.
        cmdExecSql = New OleDbCommand("delete * from static_routes_temp ", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into static_routes_temp select * from static_routes_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from interface_details_temp ", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into interface_details_temp select * from interface_details_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from from_matchconditions_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into from_matchconditions_temp select * from from_matchconditions_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from to_matchconditions_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into to_matchconditions_temp select * from to_matchconditions_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete  from then_actions_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into then_actions_temp select * from then_actions_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from gropus_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into gropus_temp select * from gropus_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from neighbors_temp ", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into neighbors_temp select * from neighbors_pmt", con)
        cmdExecSql.ExecuteNonQuery()

        cmdExecSql = New OleDbCommand("delete * from area_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into area_temp select * from area_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from OSPF_interfaces_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into OSPF_interfaces_temp select * from OSPF_interfaces_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from OSPF_neighbors_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into OSPF_neighbors_temp select * from OSPF_neighbors_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from poe_details_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into poe_details_temp select * from poe_details_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from poe_intdetails_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into poe_intdetails_temp select * from poe_intdetails_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from BGP_details_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into BGP_details_temp select * from BGP_details_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from BGP_negdetails_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into BGP_negdetails_temp select * from BGP_negdetails_pmt", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("delete * from MPLS_det_temp", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into MPLS_det_temp select * from MPLS_det_pmt", con)
        cmdExecSql.ExecuteNonQuery()

        cmdExecSql = New OleDbCommand("delete * from interface_holdtime_temp ", con)
        cmdExecSql.ExecuteNonQuery()
        cmdExecSql = New OleDbCommand("insert into interface_holdtime_temp select * from interface_holdtime_pmt", con)
        cmdExecSql.ExecuteNonQuery()

        ' Device is emptied before fetchdevmodel_det rebuilds it, otherwise each load would
        ' duplicate its rows.
        cmdExecSql = New OleDbCommand("delete * from Device", con)
        cmdExecSql.ExecuteNonQuery()
        fetchdevmodel_det()
        checkdevcoordinates()

    End Sub

    ''' <summary>
    ''' Compares the name with the user tables in the schema (the "TABLE" restriction leaves out
    ''' system tables and views), ignoring case, and returns the stored spelling in brackets. For
    ''' example "Area_PMT" gives "[area_pmt]" if that is how the table is stored. An unmatched name
    ''' throws InvalidDataException.
    ''' </summary>
    Private Function quote_tablename(ByVal strname As String) As String
        ' Returns the bracketed name of an existing table in the device database
        Dim schema As System.Data.DataTable = con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        For Each row As System.Data.DataRow In schema.Rows
            Dim tname As String = CStr(row("TABLE_NAME"))
            If String.Equals(tname, strname, StringComparison.OrdinalIgnoreCase) Then
                Return "[" & tname & "]"
            End If
        Next
        Throw New InvalidDataException("Unknown table: " & strname)
    End Function

    ''' <summary>
    ''' Cuts the path at its last dot and adds ".tbl", so "C:\labs\net.jpg" becomes
    ''' "C:\labs\net.tbl". A path with no dot gives Mid a length of -1, which throws.
    ''' </summary>
    Private Function functo_rettablefilepath(ByVal netdgmpath As String) As String
        Dim intpos As Integer
        Dim strtablefilepath As String
        intpos = InStrRev(netdgmpath, ".")
        strtablefilepath = Mid(netdgmpath, 1, intpos - 1)

        strtablefilepath = strtablefilepath & ".tbl"
        functo_rettablefilepath = strtablefilepath
    End Function

    ''' <summary>
    ''' Turns a text value into an SQL literal, using the .NET type name reported for the column.
    ''' "O'Neil" becomes 'O''Neil'. Val turns "12abc" into 12 and "" into 0. CBool and CDec throw on
    ''' text they cannot convert, and CStr of a decimal follows the current culture. Any other type
    ''' name matches no case and returns Nothing, which adds as an empty string.
    ''' </summary>
    Public Function configstr(ByVal fldval As String, ByVal fldtype As String) As String

        Select Case fldtype
            Case "System.String"
                configstr = "'" & Replace(fldval, "'", "''") & "'"
            Case "System.Int32"
                configstr = CStr(Val(fldval))
            Case "System.Boolean"
                configstr = CStr(CBool(fldval))
            Case "System.Decimal"
                configstr = CStr(CDec(fldval))

        End Select

    End Function

    ''' <summary>
    ''' Sets gblnopenexp to True only when hostnames returns at least one row.
    ''' </summary>
    Private Sub checkdevcoordinates()


        Dim fq As OleDbCommand
        Dim rdr_devcor As OleDbDataReader

        fq = New OleDbCommand("select * from hostnames", con)
        rdr_devcor = fq.ExecuteReader

        If rdr_devcor.HasRows = False Then
            gblnopenexp = False
        Else
            gblnopenexp = True
        End If
        rdr_devcor.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds Device from devmodel_info, taking the name from column 1 and the model from column
    ''' 2. Six J and M models get category 1, "PC" gets 3, ten EX models get 2, and any other model
    ''' gets 0. For example a row with model "EX3200-24P" is inserted with Dev_Index 2.
    ''' </summary>
    Public Sub fetchdevmodel_det()
        Dim fq As OleDbCommand
        Dim rdr_dname As OleDbDataReader
        Dim devname As String
        Dim cmd_stg As String
        Dim instvalues As String
        Dim devcat As Integer

        fq = New OleDbCommand("select * from devmodel_info", con)
        rdr_dname = fq.ExecuteReader

        Do While rdr_dname.Read()
            devcat = 0
            ' CStr throws on a database null, so both columns need values.
            devname = CStr(rdr_dname(1))
            cmd_stg = CStr(rdr_dname(2))
            If cmd_stg = "J2320" Or cmd_stg = "J2350" Or cmd_stg = "J4350" _
             Or cmd_stg = "J6350" Or cmd_stg = "M7i" Or cmd_stg = "M10i" Then
                devcat = 1
            ElseIf cmd_stg = "PC" Then
                devcat = 3
            ElseIf cmd_stg = "EX2200-24T-4G" Or cmd_stg = "EX2200-24P-4G" _
                   Or cmd_stg = "EX3200-24T" Or cmd_stg = "EX3200-24P" _
                   Or cmd_stg = "EX8200-48T" Or cmd_stg = "EX8200-48T-ES" _
                   Or cmd_stg = "EX8200-48F" Or cmd_stg = "EX8200-48F-ES" _
                   Or cmd_stg = "EX8200-48PL" Or cmd_stg = "EX8200-48TL" Then
                devcat = 2
            End If
            ' OLE DB matches "?" placeholders by position, so the parameters must be added in
            ' column order. The names given are labels only.
            instvalues = "insert into Device(Dev_Index,Dev_Cat,Device_Name) values(?,?,?)"
            fq = New OleDbCommand(instvalues, con)
            fq.Parameters.AddWithValue("@Dev_Index", devcat)
            fq.Parameters.AddWithValue("@Dev_Cat", If(cmd_stg, ""))
            fq.Parameters.AddWithValue("@Device_Name", If(devname, ""))
            fq.ExecuteNonQuery()
        Loop
        rdr_dname.Close()

    End Sub
    ''' <summary>
    ''' Copies columns 0 and 1 of each dev_names row into the dev_num and dev_name columns of
    ''' stp_details_temp.
    ''' </summary>
    Public Sub insert_deviceinfo_tostptable()
        Dim fr As OleDbCommand
        Dim rdr_dinda As OleDbDataReader
        Dim strinsert As String
        fr = New OleDbCommand("select * from dev_names", con)
        rdr_dinda = fr.ExecuteReader
        Do While rdr_dinda.Read()
            strinsert = "insert into stp_details_temp(dev_num,dev_name)" & "values(?,?)"
            fr = New OleDbCommand(strinsert, con)
            fr.Parameters.AddWithValue("@dev_num", rdr_dinda(0))
            fr.Parameters.AddWithValue("@dev_name", rdr_dinda(1))
            fr.ExecuteNonQuery()
        Loop

        rdr_dinda.Close()

    End Sub

    ''' <summary>
    ''' Reads only the first Device row whose name equals user_device. If no row matches,
    ''' dev_used_ind and device_cat keep their earlier values.
    ''' </summary>
    Public Sub fetch_deviceused_index()
        Dim fq As OleDbCommand
        Dim rdr_dname As OleDbDataReader
        fq = New OleDbCommand("select * from Device where Device_Name = ?", con)
        fq.Parameters.AddWithValue("@Device_Name", If(user_device, ""))
        rdr_dname = fq.ExecuteReader
        If (rdr_dname.HasRows) Then
            rdr_dname.Read()
            dev_used_ind = rdr_dname(0)
            device_cat = rdr_dname(1)
        End If

        rdr_dname.Close()

    End Sub

    ''' <summary>
    ''' Blanks the map, then puts column 1 of each dev_names row into both columns of the next map
    ''' row. A seventh row would go past the upper bound of 5 and throw. An empty table leaves
    ''' system_device and user_device as empty strings.
    ''' </summary>
    Public Sub fetch_devicenames()
        'This subroutine will be used to fetch user and system devices which
        'will be then displayed on a form for selection of them
        Dim frlabe As OleDbCommand
        Dim rdr_d_n As OleDbDataReader
        Dim intrcount As Integer
        For intrcount = 0 To UBound(user_System_devices_map)
            user_System_devices_map(intrcount, 0) = ""
            user_System_devices_map(intrcount, 1) = ""
        Next intrcount
        ' The device allocated is 6
        frlabe = New OleDbCommand("select * from dev_names", con)
        rdr_d_n = frlabe.ExecuteReader
        intrcount = 0
        Do While rdr_d_n.Read()
            user_System_devices_map(intrcount, 0) = CStr(rdr_d_n(1))
            user_System_devices_map(intrcount, 1) = CStr(rdr_d_n(1))
            intrcount = intrcount + 1
        Loop
        rdr_d_n.Close()
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)
    End Sub


End Module
#End Region
