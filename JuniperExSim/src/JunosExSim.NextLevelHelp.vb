' Builds the help listing for the next word of a simulated device command line by reading one
' level table of an OleDb database, and checks whether a VLAN name is already stored for the
' current device. Each level function reads its whole commandsN table sorted by command and keeps
' rows whose ref equals the cmdindex entry for the parent level. It appends each kept row as a
' padded name-and-description line to the shared cmd_help field and returns that field. The caller
' needs con open and cmd_typed_split and cmdindex filled beforehand, and whatever cmd_help already
' held stays at the front of the result.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Lists commands6 rows whose ref equals cmdindex(5); across these functions, table
    ''' commands(k+1) is always paired with cmdindex(k). Under edit, rows flagged leaf_stmt are
    ''' dropped, so only statements that open a further hierarchy are offered; outside edit every
    ''' matching row is shown.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfifthlevel(cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        'now add the commands from the commands6 table which are having the parent command from the commands5 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands6 order by commands6.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        ' InStr returns the position of the first space, and mixed with Booleans the And works
        ' bitwise, so any nonzero position counts as true. The extra carriage return line is
        ' offered only for edit with at least one argument typed, when the typed word is not a
        ' leaf and nxtcmdhrchy is false.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(5) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                ' The end_cmd row marks that the command may be ended at this point, so it is
                ' shown as carriage return instead of its raw name.
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                ' Padding is measured from the start of the name so descriptions line up at column
                ' 40; for interfaces (10 characters) 30 spaces follow. Space rejects a negative
                ' count, so a name longer than 40 characters raises an error here.
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        ' Closing the reader before returning lets the next query on con open its own reader.
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Same pattern one level up: commands5 rows filtered by cmdindex(4), with leaf rows hidden
    ''' under edit.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfourthlevel(cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        'now add the commands from the commands5 table which are having the parent command from the commands4 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands5 order by commands5.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(4) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Same pattern over commands10, filtered by cmdindex(9), the deepest table read in this file.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forninethlevel(cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        'now add the commands from the commands10 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands10 order by commands10.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(9) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Second-level variant over commands3 and cmdindex(2) that uses three separate admission rules
    ''' instead of the single leaf test; identifier_value only feeds the third rule.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel(cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhrchy As Boolean, ByVal identifier_value As String) As String
        'add the commands from the commands3 table
        Dim cmdchkstr As String
        Dim cmdtxtstr() As String
        Dim tmp_cmdstr As String = ""
        cmdchkstr = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands3 order by commands3.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            ' The text before the first hyphen, trimmed, becomes cmdchkstr; for example "se - x"
            ' gives "se". With no hyphen UBound is 0 and cmdchkstr stays empty, so the third
            ' branch cannot match.
            cmdtxtstr = Split(identifier_value, "-")
            If UBound(cmdtxtstr) > 0 Then
                cmdchkstr = Trim(cmdtxtstr(0))
            End If
            ' Leaf rows are listed only outside edit.
            If re.Item("ref") = cmdindex(2) And re.Item("leaf_stmt") = True And cmd_typed_split(0) <> "edit" Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                ' A null command_desc is shown as nothing after the padding.
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & IIf(IsDBNull(re.Item("command_desc")) = True, "", re.Item("command_desc"))
            ElseIf re.Item("ref") = cmdindex(2) And re.Item("leaf_stmt") = False And re.Item("nextcmd_same_hierarchy") = True Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & IIf(IsDBNull(re.Item("command_desc")) = True, "", re.Item("command_desc"))
            ElseIf re.Item("ref") = cmdindex(2) And re.Item("leaf_stmt") = False And cmdchkstr = "se" Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Takes Object parameters, so the comparisons are late-bound at run time; apart from that it
    ''' applies the same single leaf rule as the other levels to commands3 and cmdindex(2).
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel1(ByVal cmd_typed As Object, ByVal leaf_stmt As Object, ByVal nxtcmdhrchy As Object) As String
        'add the commands from the commands3 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands3 order by commands3.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(2) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Same pattern over commands8, filtered by cmdindex(7).
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseventhlevel(cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        'now add the commands from the commands8 table which are having the parent command from the commands7 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands8 order by commands8.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(7) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Same pattern over commands7, filtered by cmdindex(6).
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forsixthlevel(cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        'now add the commands from the commands7 table which are having the parent command from the commands6 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands7 order by commands7.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(6) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Declares no return type, so the cmd_help string comes back as Object; it reads commands4
    ''' filtered by cmdindex(3).
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forthirdlevel(cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean)
        'now add the commands from the commands4 table
        Dim tmp_cmdstr As String = ""
        Dim recordPtr As OleDbCommand = _
        New OleDbCommand("SELECT * From commands4 order by commands4.command ", con)

        Dim re As OleDbDataReader = recordPtr.ExecuteReader
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & tmp_cmdstr
        End If
        Do While re.Read
            If re.Item("ref") = cmdindex(3) And (re.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If re.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & re.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(re.Item("command"))) & re.Item("command_desc")
            End If
        Loop
        re.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Runs two queries in order: the first finds the device number for system_device in dev_names,
    ''' and the second looks in vlan_details_temp for that dev_ref together with the given VLAN
    ''' name. It returns True when at least one such row exists.
    ''' </summary>
    Private Function check_vlanname_exists(ByVal idvalue) As Boolean
        Dim varcheck As Boolean = False
        Dim cmdPtr As OleDbCommand = _
        New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' OleDb binds ? placeholders by position, so the parameter name is only a label.
        ' Concatenating with an empty string turns a Nothing value into empty text. LIKE without
        ' added wildcards matches only the same text unless system_device itself holds wildcard
        ' characters.
        cmdPtr.Parameters.AddWithValue("@dev_name", "" & system_device)
        Dim re As OleDbDataReader = cmdPtr.ExecuteReader

        ' Only the first matching row is used; if no device matches, reading dev_num fails, so
        ' system_device must name a stored device.
        re.Read()

        Dim dev_ref As Integer = re.Item("dev_num")
        re.Close()
        'check whether idvalue exists in vlan_details_temp table

        cmdPtr = _
        New OleDbCommand("select * from vlan_details_temp where vlan_name=? and dev_ref=" & dev_ref, con)
        cmdPtr.Parameters.AddWithValue("@vlan_name", "" & idvalue)

        re = cmdPtr.ExecuteReader
        ' HasRows answers existence without reading any row, and duplicate VLAN rows still give
        ' True.
        If re.HasRows = True Then
            varcheck = True
        Else
            varcheck = False
        End If
        re.Close()
        Return varcheck
    End Function
End Class
