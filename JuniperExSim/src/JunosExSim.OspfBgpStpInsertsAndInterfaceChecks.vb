' Records simulated switch configuration into temporary database tables over the shared OleDb
' connection `con`, and validates interface settings typed in interface mode. The OSPF, BGP, VLAN
' and interface writers first turn the device name in `system_device` into its dev_num from
' dev_names, then filter their reads and writes by that number. The OSPF writers number each new
' row one past the table's current maximum. The spanning-tree writers compare the bridge
' priorities of the two ends of a link and record the winning end's ports as designated. Values
' from the parsed command words in `commands` feed the BGP, VLAN and speed procedures, and several
' writers set `config_modified` after changing data.
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    'Procedure for inserting into table ospf_interfaces_temp
    Private Sub insert_ospf_interfaces(ByVal intAreaId As Integer, ByVal strIFace As String)

        ' Stays at its default of 0 when this device has no area_temp row for the area, and that 0
        ' is then written as the new row's ref.
        Dim intArIndx As Integer
        Dim intOSPFIFIndx As Integer
        Dim intRefOfOSPFIF As Integer
        ' Gets the current device's dev_num by matching its name with LIKE. Only the first row
        ' read is used.
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)

        Dim dtr29 As OleDbDataReader = cmd.ExecuteReader
        dtr29.Read()
        Dim intSDevInd As Integer = dtr29.Item(0)
        dtr29.Close()

        ' The area_index of the row that links this area number to this device becomes the ref of
        ' the interface row inserted below.
        cmd = New OleDbCommand("select area_index from area_temp where area_num = " & intAreaId & _
        " and dev_num  = " & intSDevInd, con)

        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Read()
            intArIndx = dtr29.Item(0)
        End If
        dtr29.Close()

        ' If the interface is already listed under this area, nothing is changed and the procedure
        ' returns, so repeating the same command has no further effect.
        cmd = New OleDbCommand("select * from ospf_interfaces_temp where interface_name = ? and ref  = " & intArIndx, con)
        cmd.Parameters.AddWithValue("?", strIFace)

        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Close()
            Exit Sub
        End If
        dtr29.Close()
        ' Looks for the interface under any area of this device. If it is found, its row is
        ' deleted and its old area index is kept, which moves the interface into the new area
        ' rather than listing it twice.
        cmd = New OleDbCommand("SELECT ospf_interfaces_temp.ospf_index ,ospf_interfaces_temp.ref FROM area_temp INNER JOIN ospf_interfaces_temp ON " + _
                               "area_temp.area_index = ospf_interfaces_temp.ref where ospf_interfaces_temp.interface_name = ? and area_temp.dev_num = " + intSDevInd.ToString, con)
        cmd.Parameters.AddWithValue("?", strIFace)

        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Read()
            intRefOfOSPFIF = dtr29.Item(1)
            cmd = New OleDbCommand("DELETE * from ospf_interfaces_temp where ospf_index = " & dtr29.Item(0), con)
            cmd.ExecuteNonQuery()
        End If
        dtr29.Close()
        ' An area left with no interfaces after the move has its area_temp row removed. When no
        ' earlier row was found, the check runs against ref 0.
        cmd = New OleDbCommand("SELECT * FROM ospf_interfaces_temp where ref =  " & intRefOfOSPFIF, con)
        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows = False Then
            cmd = New OleDbCommand("DELETE * from area_temp where area_index = " & intRefOfOSPFIF, con)
            cmd.ExecuteNonQuery()
        End If
        dtr29.Close()

        ' The new index is the current maximum plus one. On an empty table MAX returns DBNull,
        ' which is mapped to 0, so the first row gets 1. Existing indexes 1, 2 and 5 give 6.
        cmd = New OleDbCommand("select max(ospf_index) from ospf_interfaces_temp", con)
        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Read()
            intOSPFIFIndx = IIf(IsDBNull(dtr29.Item(0)), 0, dtr29.Item(0))
        End If
        dtr29.Close()
        intOSPFIFIndx = intOSPFIFIndx + 1

        Dim tmp() As String
        ReDim tmp(6)
        ' The numbers are concatenated into the text and only the interface name is bound. OleDb
        ' binds "?" by position, so parameters must be added in placeholder order.
        tmp(0) = "INSERT INTO ospf_interfaces_temp (ospf_index,interface_name,ref) VALUES ("
        tmp(1) = intOSPFIFIndx
        tmp(2) = ", "
        tmp(3) = "?"
        tmp(4) = ","
        tmp(5) = intArIndx
        tmp(6) = ")"

        cmd = New OleDbCommand(String.Concat(tmp), con)
        cmd.Parameters.AddWithValue("?", strIFace)
        cmd.ExecuteNonQuery()

        ' Marks the interface as running OSPF by setting its protocol code to 'o' for this device.
        cmd = New OleDbCommand("UPDATE interface_details_temp SET interface_protocol = 'o' where interface_name = ? and dev_num = " & intSDevInd, con)
        cmd.Parameters.AddWithValue("?", strIFace)
        cmd.ExecuteNonQuery()

        ' The backbone flag depends on whether this device has an area 0 row. If it does, every
        ' area number the device uses is flagged as connected; otherwise all of its areas are
        ' flagged as not connected.
        cmd = New OleDbCommand("select area_index from area_temp where dev_num = " & intSDevInd & " and area_num = 0  ", con)
        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then                       ' Area Zero is being used by this device
            dtr29.Close()
            cmd = New OleDbCommand("select area_num from area_temp where dev_num = " & intSDevInd & " ", con)
            dtr29 = cmd.ExecuteReader()
            While dtr29.Read()
                'to check whether area is connected to backbone.
                cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = true where area_num = " & dtr29.Item(0), con)
                cmd.ExecuteNonQuery()
            End While

            dtr29.Close()
        Else
            dtr29.Close()

            cmd = New OleDbCommand("select area_num from area_temp where dev_num = " & intSDevInd, con)
            dtr29 = cmd.ExecuteReader()
            While dtr29.Read()
                'to check whether area is connected to backbone.
                cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = false where area_num = " & dtr29.Item(0) & " and dev_num = " & intSDevInd, con)
                cmd.ExecuteNonQuery()
            End While
            dtr29.Close()

            ' Sets the flag to false across every area row of this device, covering the same rows
            ' as the loop above.
            cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = false where dev_num = " & intSDevInd, con)
            cmd.ExecuteNonQuery()
        End If
        dtr29.Close()
        ' Marks the running configuration as changed.
        config_modified = True
    End Sub

    'Procedure for inserting into table ospf_neighbors_temp
    Private Sub insert_ospf_neighbors(ByVal intAreaId As Integer, ByVal strIFace As String, ByVal strNeighbor As String)
        Dim intOSPFNbrIndex As Integer
        Dim intRecOfOSPFIF As Integer

        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)

        Dim dtr29 As OleDbDataReader = cmd.ExecuteReader
        dtr29.Read()
        Dim intSDevInd As Integer = dtr29.Item(0)
        dtr29.Close()

        ' Gets the ospf_index of the interface within this area on this device, and uses it as the
        ' ref of the neighbor row. If the interface is not configured under that area,
        ' intRecOfOSPFIF stays 0.
        cmd = New OleDbCommand("SELECT ospf_interfaces_temp.ospf_index FROM area_temp INNER JOIN ospf_interfaces_temp ON" & _
                               " area_temp.area_index = ospf_interfaces_temp.ref where area_temp.area_num = " & intAreaId & _
                               " and area_temp.dev_num  = " & intSDevInd & _
                               " and ospf_interfaces_temp.interface_name = ? ", con)
        cmd.Parameters.AddWithValue("?", strIFace)
        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Read()
            intRecOfOSPFIF = dtr29.Item(0)
        End If
        dtr29.Close()
        ' A neighbor already recorded under the same interface entry is not added again.
        cmd = New OleDbCommand("select * from ospf_neighbors_temp where neighbor = ? and ref  = " & intRecOfOSPFIF, con)
        cmd.Parameters.AddWithValue("?", strNeighbor)

        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Close()
            Exit Sub
        End If
        dtr29.Close()
        ' Neighbor rows use their own max-plus-one sequence, independent of the interface indexes.
        cmd = New OleDbCommand("select max(ospf_index) from ospf_neighbors_temp", con)
        dtr29 = cmd.ExecuteReader
        If dtr29.HasRows Then
            dtr29.Read()
            intOSPFNbrIndex = IIf(IsDBNull(dtr29.Item(0)), 0, dtr29.Item(0))
        End If
        dtr29.Close()
        intOSPFNbrIndex = intOSPFNbrIndex + 1


        Dim tmp() As String
        ReDim tmp(6)
        ' Only the neighbor text is bound as a parameter. The index and the interface ref are
        ' concatenated into the text.
        tmp(0) = "INSERT INTO ospf_neighbors_temp (ospf_index,neighbor,ref) VALUES ("
        tmp(1) = intOSPFNbrIndex
        tmp(2) = ", "
        tmp(3) = "?"
        tmp(4) = ","
        tmp(5) = intRecOfOSPFIF
        tmp(6) = ")"

        cmd = New OleDbCommand(String.Concat(tmp), con)
        cmd.Parameters.AddWithValue("?", strNeighbor)
        cmd.ExecuteNonQuery()
        config_modified = True
    End Sub

    'Updating into bgp details table
    Private Sub insert_peerasto_bgptable(ByVal local_asnum As Long)

        Dim intDevRef As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)


        Dim dtr29 As OleDbDataReader = cmd.ExecuteReader
        dtr29.Read()
        intDevRef = dtr29.Item(0)
        dtr29.Close()
        Dim s As String = functo_ret_typename(intDevRef)
        Dim tmp As Integer
        Dim tmp1() As String
        ' Converts the peer AS word to Integer. A non-numeric value throws here, before any row is
        ' written.
        tmp = commands(5)
        ' commands(3) is the group name and commands(5) is the peer AS. A group not yet recorded
        ' for this device gets a new row; otherwise only its peer_as is overwritten, so each group
        ' name has one row per device.
        If checkfor_groupnameexists(commands(3), intDevRef) = False Then
            ReDim tmp1(6)
            tmp1(0) = "insert into BGP_negdetails_temp(group_name,peer_as,dev_num) values("
            tmp1(1) = "?"
            tmp1(2) = ","
            tmp1(3) = "?"
            tmp1(4) = ","
            tmp1(5) = intDevRef
            tmp1(6) = ")"
            cmd = New OleDbCommand(String.Concat(tmp1), con)
            cmd.Parameters.AddWithValue("?", commands(3))
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.ExecuteNonQuery()
        Else
            ReDim tmp1(5)
            tmp1(0) = "update BGP_negdetails_temp set peer_as="
            tmp1(1) = "?"
            tmp1(2) = " where group_name="
            tmp1(3) = "?"
            tmp1(4) = " and dev_num="
            tmp1(5) = intDevRef
            cmd = New OleDbCommand(String.Concat(tmp1), con)
            ' Bound in placeholder order, peer_as first and group_name second, which is the
            ' reverse of the insert above.
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.Parameters.AddWithValue("?", commands(3))
            cmd.ExecuteNonQuery()
        End If

    End Sub
    'Updating STP Blocking ports
    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)

        ' Each argument has the form "device#ports" and describes one end of a link. The end with
        ' the lower bridge priority wins, and its ports are recorded in tempstp as designated.
        ' Priorities 32768 and 4096 make the second end win.
        Dim temparr() As String = Split(s1, "#")
        Dim temparr1() As String = Split(s2, "#")
        Dim dname1 As String
        Dim ports1 As String
        Dim dname2 As String
        Dim ports2 As String
        Dim cmd As OleDbCommand
        Dim dtr29 As OleDbDataReader
        Dim priority1 As Long
        Dim priority2 As Long
        dname1 = temparr(0)
        ports1 = temparr(1)
        dname2 = temparr1(0)
        ports2 = temparr1(1)

        ' A device with no stp_details_pmt row keeps a priority of 0, which is the lowest possible
        ' value and wins the comparison.
        cmd = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", dname1)
        dtr29 = cmd.ExecuteReader()
        If dtr29.HasRows Then
            dtr29.Read()
            priority1 = CLng(dtr29.Item(0))
        End If
        dtr29.Close()


        cmd = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", dname2)
        dtr29 = cmd.ExecuteReader()
        If dtr29.HasRows Then
            dtr29.Read()
            priority2 = CLng(dtr29.Item(0))
        End If
        dtr29.Close()

        If priority1 < priority2 Then
            Dim tmp(3) As String
            ' Deleting any existing row for this device and ports before the insert keeps a single
            ' row for each pair, however often the link is evaluated.
            tmp(0) = "delete from tempstp where devname="
            tmp(1) = "?"
            tmp(2) = " and ports="
            tmp(3) = "?"
            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname1)
            cmd.Parameters.AddWithValue("?", ports1)
            cmd.ExecuteNonQuery()
            ReDim tmp(6)
            tmp(0) = "insert into tempstp(devname,ports,desport) values("
            tmp(1) = "?"
            tmp(2) = ","
            tmp(3) = "?"
            tmp(4) = ","
            ' Assigning True to a String element stores the text "True", which becomes a literal
            ' in the SQL.
            tmp(5) = True
            tmp(6) = ")"

            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname1)
            cmd.Parameters.AddWithValue("?", ports1)
            cmd.ExecuteNonQuery()

        ElseIf priority1 > priority2 Then
            Dim tmp(3) As String
            tmp(0) = "delete from tempstp where devname="
            tmp(1) = "?"
            tmp(2) = " and ports="
            tmp(3) = "?"
            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname2)
            cmd.Parameters.AddWithValue("?", ports2)
            cmd.ExecuteNonQuery()
            ReDim tmp(6)
            tmp(0) = "insert into tempstp(devname,ports,desport) values("
            tmp(1) = "?"
            tmp(2) = ","
            tmp(3) = "?"
            tmp(4) = ","
            tmp(5) = True
            tmp(6) = ")"

            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname2)
            cmd.Parameters.AddWithValue("?", ports2)
            cmd.ExecuteNonQuery()

        ElseIf priority1 = priority2 Then
            Dim num1 As String
            Dim num2 As String
            ' On equal priorities the two values from functofndmacadd are compared as strings,
            ' character by character. The smaller wins, and an exact match falls to the Else
            ' branch, the second device.
            num1 = functofndmacadd(dname1)
            num2 = functofndmacadd(dname2)
            If num1 < num2 Then
                Dim tmp(3) As String
                tmp(0) = "delete from tempstp where devname="
                tmp(1) = "?"
                tmp(2) = " and ports="
                tmp(3) = "?"
                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname1)
                cmd.Parameters.AddWithValue("?", ports1)
                cmd.ExecuteNonQuery()
                ReDim tmp(6)
                tmp(0) = "insert into tempstp(devname,ports,desport) values("
                tmp(1) = "?"
                tmp(2) = ","
                tmp(3) = "?"
                tmp(4) = ","
                tmp(5) = True
                tmp(6) = ")"

                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname1)
                cmd.Parameters.AddWithValue("?", ports1)
                cmd.ExecuteNonQuery()
            Else
                Dim tmp(3) As String
                tmp(0) = "delete from tempstp where devname="
                tmp(1) = "?"
                tmp(2) = " and ports="
                tmp(3) = "?"
                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname2)
                cmd.Parameters.AddWithValue("?", ports2)
                cmd.ExecuteNonQuery()
                ReDim tmp(6)
                tmp(0) = "insert into tempstp(devname,ports,desport) values("
                tmp(1) = "?"
                tmp(2) = ","
                tmp(3) = "?"
                tmp(4) = ","
                tmp(5) = True
                tmp(6) = ")"

                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname2)
                cmd.Parameters.AddWithValue("?", ports2)
                cmd.ExecuteNonQuery()

            End If
        End If
    End Sub
    'updating STP Blocking ports for vstp
    Private Sub insertupdatestptblforpvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)

        ' Works like the plain spanning-tree version but for one VLAN. It uses vstp_details_pmt
        ' and tempvstp, and vlannum filters every lookup, delete and insert.
        Dim temparr() As String = Split(s1, "#")
        Dim temparr1() As String = Split(s2, "#")
        Dim dname1 As String
        Dim ports1 As String
        Dim dname2 As String
        Dim ports2 As String
        Dim cmd As OleDbCommand
        Dim dtr29 As OleDbDataReader
        Dim priority1 As Long
        Dim priority2 As Long
        dname1 = temparr(0)
        ports1 = temparr(1)
        dname2 = temparr1(0)
        ports2 = temparr1(1)

        ' Each device's priority is read for this VLAN only, so a device can win on one VLAN and
        ' lose on another.
        cmd = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=?" & " and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", dname1)
        dtr29 = cmd.ExecuteReader()
        If dtr29.HasRows Then
            dtr29.Read()
            priority1 = CLng(dtr29.Item(0))
        End If
        dtr29.Close()


        cmd = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=?" & " and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", dname2)
        dtr29 = cmd.ExecuteReader()
        If dtr29.HasRows Then
            dtr29.Read()
            priority2 = CLng(dtr29.Item(0))
        End If
        dtr29.Close()

        If priority1 < priority2 Then
            Dim tmp(5) As String
            tmp(0) = "delete from tempvstp where devname="
            tmp(1) = "?"
            tmp(2) = " and ports="
            tmp(3) = "?"
            tmp(4) = " and vlannum="
            ' The delete is limited to this VLAN, so rows for the same device and ports on other
            ' VLANs remain.
            tmp(5) = vlannum
            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname1)
            cmd.Parameters.AddWithValue("?", ports1)
            cmd.ExecuteNonQuery()
            ReDim tmp(8)
            tmp(0) = "insert into tempvstp(devname,ports,desport,vlannum) values("
            tmp(1) = "?"
            tmp(2) = ","
            tmp(3) = "?"
            tmp(4) = ","
            tmp(5) = True
            tmp(6) = ","
            ' The VLAN number is concatenated into the VALUES list after the Boolean literal,
            ' matching the column order of the insert.
            tmp(7) = vlannum
            tmp(8) = ")"

            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname1)
            cmd.Parameters.AddWithValue("?", ports1)
            cmd.ExecuteNonQuery()

        ElseIf priority1 > priority2 Then
            Dim tmp(5) As String
            tmp(0) = "delete from tempvstp where devname="
            tmp(1) = "?"
            tmp(2) = " and ports="
            tmp(3) = "?"
            tmp(4) = " and vlannum="
            tmp(5) = vlannum
            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname2)
            cmd.Parameters.AddWithValue("?", ports2)
            cmd.ExecuteNonQuery()
            ReDim tmp(8)
            tmp(0) = "insert into tempvstp(devname,ports,desport,vlannum) values("
            tmp(1) = "?"
            tmp(2) = ","
            tmp(3) = "?"
            tmp(4) = ","
            tmp(5) = True
            tmp(6) = ","
            tmp(7) = vlannum
            tmp(8) = ")"

            cmd = New OleDbCommand(String.Concat(tmp), con)
            cmd.Parameters.AddWithValue("?", dname2)
            cmd.Parameters.AddWithValue("?", ports2)
            cmd.ExecuteNonQuery()

        ElseIf priority1 = priority2 Then
            Dim num1 As String
            Dim num2 As String
            num1 = functofndmacadd(dname1)
            num2 = functofndmacadd(dname2)
            ' The tie-break is the same as in the non-VLAN procedure: string comparison of the
            ' functofndmacadd values, with an exact match going to the second device.
            If num1 < num2 Then
                Dim tmp(5) As String
                tmp(0) = "delete from tempvstp where devname="
                tmp(1) = "?"
                tmp(2) = " and ports="
                tmp(3) = "?"
                tmp(4) = " and vlannum = "
                tmp(5) = vlannum
                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname1)
                cmd.Parameters.AddWithValue("?", ports1)
                cmd.ExecuteNonQuery()
                ReDim tmp(8)
                tmp(0) = "insert into tempvstp(devname,ports,desport,vlannum) values("
                tmp(1) = "?"
                tmp(2) = ","
                tmp(3) = "?"
                tmp(4) = ","
                tmp(5) = True
                tmp(6) = ","
                tmp(7) = vlannum
                tmp(8) = ")"

                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname1)
                cmd.Parameters.AddWithValue("?", ports1)
                cmd.ExecuteNonQuery()
            Else
                Dim tmp(5) As String
                tmp(0) = "delete from tempvstp where devname="
                tmp(1) = "?"
                tmp(2) = " and ports="
                tmp(3) = "?"
                tmp(4) = " and vlannum="
                tmp(5) = vlannum
                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname2)
                cmd.Parameters.AddWithValue("?", ports2)
                cmd.ExecuteNonQuery()
                ReDim tmp(8)
                tmp(0) = "insert into tempvstp(devname,ports,desport,vlannum) values("
                tmp(1) = "?"
                tmp(2) = ","
                tmp(3) = "?"
                tmp(4) = ","
                tmp(5) = True
                tmp(6) = ","
                tmp(7) = vlannum
                tmp(8) = ")"

                cmd = New OleDbCommand(String.Concat(tmp), con)
                cmd.Parameters.AddWithValue("?", dname2)
                cmd.Parameters.AddWithValue("?", ports2)
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    'Copying vlan details into the vstp tables
    Private Sub insertvlandet_tovstptable()
        Dim intDevRef As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim dtr29 As OleDbDataReader = cmd.ExecuteReader
        dtr29.Read()
        intDevRef = dtr29.Item(0)
        dtr29.Close()
        ' commands(3) is converted to Double to match vlan_id. This reads the id and name of that
        ' VLAN as defined for this device.
        Dim cmd1 As OleDbCommand = New OleDbCommand("select vlan_id,vlan_name from vlan_details_temp where dev_ref=" & intDevRef & " and vlan_id=?", con)
        cmd1.Parameters.AddWithValue("?", CDbl(commands(3)))
        Dim data As OleDbDataReader = cmd1.ExecuteReader
        data.Read()
        ' The same VLAN is copied into both vstp_details_temp and vstp_interfacedet_temp, each
        ' with this device's number and name. The reader stays open until both inserts are done
        ' because both take their values from it.
        cmd1 = New OleDbCommand("insert into vstp_details_temp(dev_num,dev_name,vlan_id,vlan_name)" & _
                                " values(" & intDevRef & ",?," & data.Item(0) & ",?)", con)
        cmd1.Parameters.AddWithValue("?", system_device)
        cmd1.Parameters.AddWithValue("?", data.Item(1))
        cmd1.ExecuteNonQuery()
        cmd1 = New OleDbCommand("insert into vstp_interfacedet_temp(dev_num,dev_name,vlan_id,vlan_name)" & _
                               " values(" & intDevRef & ",?," & data.Item(0) & ",?)", con)
        cmd1.Parameters.AddWithValue("?", system_device)
        cmd1.Parameters.AddWithValue("?", data.Item(1))
        cmd1.ExecuteNonQuery()
        data.Close()
    End Sub

    'Procedure for Interface Details Modification
    Private Sub int_det_mod(ByVal complete_cmd As String)

        Dim cmd As OleDbCommand
        Dim temparr() As String
        ' The command is split on single spaces. Word 1 is the interface name and word 2 the
        ' action, as in "interfaces ge-0/0/1 disable". Only "disable" is acted on.
        temparr = Split(complete_cmd, " ")

        ' Set before the action word is checked, so any command passed here counts as a change.
        config_modified = True

        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim dtr29 As OleDbDataReader = cmd.ExecuteReader
        dtr29.Read()
        Dim intSDevInd As Integer = dtr29.Item(0)
        dtr29.Close()
        If temparr(2) = "disable" Then
            ' An int_status of 0 marks the interface as disabled for this device.
            cmd = New OleDbCommand("UPDATE interface_details_temp SET  int_status  = 0 where interface_name = ? and dev_num = " & intSDevInd, con)
            cmd.Parameters.AddWithValue("?", temparr(1))
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Accepts a value made of an optional unit letter after a number, where number_check decides
    ''' what counts as a number. "100m" is checked as "100", and a value with no unit is checked
    ''' whole.
    ''' </summary>
    Private Function interface_bandwidth_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim temp_str2 As String
        Dim bl_returnval As Boolean = False
        ' Strips the last character only when it is a lowercase k, m or g at the very end,
        ' compared by InStrRev's default binary comparison.
        If InStrRev(identifier_value, "k") = Len(identifier_value) Or InStrRev(identifier_value, "m") = Len(identifier_value) Or InStrRev(identifier_value, "g") = Len(identifier_value) Then
            temp_str2 = Strings.Left(identifier_value, Len(identifier_value) - 1)
        Else
            temp_str2 = identifier_value

        End If
        If (number_check(temp_str2)) Then
            bl_returnval = True
        End If
        Return bl_returnval
    End Function

    Private Function interface_keepaliveinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim bl_returnval As Boolean = False

        If number_check(identifier_value) Then

            ' After number_check passes, the string is compared numerically, so values from 1 to
            ' 32767 inclusive are accepted. "10" passes, while "0" and "40000" fail.
            If identifier_value >= 1 And identifier_value <= 32767 Then
                bl_returnval = True
            End If
        End If
        Return bl_returnval
    End Function

    'For checking the Speed in Interface Mode
    Private Function interface_speed_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim temp_arr() As String
        Dim bl_returnval As Boolean = False


        ' commands(1) holds the interface name, such as "ge-0/0/0". The text before the first "-"
        ' selects which speeds are valid.
        temp_arr = Split(commands(1), "-")
        If UBound(temp_arr) > 0 Then
            temp_arr(0) = temp_arr(0)
        End If
        Dim temp_str2 As String
        ' Drops the last character, the expected unit letter, for the numeric check in the
        ' Ethernet branch.
        temp_str2 = Strings.Left(identifier_value, Len(identifier_value) - 1)


        If temp_arr(0) = "so" Then
            ' SONET interfaces accept only OC3, OC12 or OC48, in any letter case.
            If StrComp(identifier_value, "OC3", CompareMethod.Text) = 0 Or StrComp(identifier_value, "OC12", CompareMethod.Text) = 0 Or StrComp(identifier_value, "OC48", CompareMethod.Text) = 0 Then
                bl_returnval = True
            End If
        ElseIf temp_arr(0) = "fe" Or temp_arr(0) = "ge" Or temp_arr(0) = "se" Or temp_arr(0) = "fxp0" Then
            ' Ethernet-style and fxp0 interfaces accept only 10 or 100 followed by "m". "100m"
            ' passes, while "1g" and "100k" fail.
            If number_check(temp_str2) Then
                bl_returnval = False
                If Strings.Left(identifier_value, Len(identifier_value) - 1) = 10 Or Strings.Left(identifier_value, Len(identifier_value) - 1) = 100 Then
                    If Strings.Right(identifier_value, 1) = "m" Then
                        bl_returnval = True
                    End If
                End If
            End If
        End If

        Return bl_returnval
    End Function

    '' This Function checks Whether the Ethernet-interface is used or not
    Private Function interfaceup_check(ByVal ip_add As String) As Boolean
        Dim ret_var As Boolean

        Dim cmd As OleDbCommand = New OleDbCommand("SELECT int_status from interface_details_pmt where interface_ip = ? ", con)
        cmd.Parameters.AddWithValue("?", ip_add)
        Dim dtr As OleDbDataReader = cmd.ExecuteReader
        dtr.Read()
        ret_var = dtr.Item(0)

        dtr.Close()

        Return ret_var

    End Function

End Class
