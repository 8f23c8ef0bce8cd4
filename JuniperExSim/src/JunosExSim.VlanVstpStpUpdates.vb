Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Records VLAN membership or port mode for an interface of the current device, or hands
    ''' hold-time commands to update_interface_details_table.
    ''' </summary>
    Private Sub update_vlan_detailstable()
        Dim cmd1 As OleDbCommand
        Dim dr1 As OleDbDataReader
        ' Precondition: system_device must match a dev_names row. LIKE treats % and _ in the name
        ' as a pattern, and only the first matching row is read. If nothing matches, Read returns
        ' False and dr1(0) throws.
        cmd1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", con)
        ' If(system_device, "") binds an empty string when system_device is Nothing, so the
        ' parameter always holds a String. Every dev_name parameter in this file uses the same
        ' guard.
        cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        ' con is a shared field that none of the methods here opens or closes, so it must already
        ' be open when any of them is called.
        dr1 = cmd1.ExecuteReader()
        dr1.Read()
        ' dr1(0) returns Object and is converted implicitly to Integer. A DBNull dev_num would
        ' raise an InvalidCastException at this point.
        Dim i As Integer = dr1(0)
        ' The reader is closed before con runs the next command.
        dr1.Close()

        ' VB's And evaluates both operands, so commands(8) is read even when commands(6) is not
        ' "vlan". The array must reach index 8 before this method runs, or an
        ' IndexOutOfRangeException is raised. In this branch index 1 holds the interface name and
        ' index 8 the VLAN name.
        If commands(6) = "vlan" And commands(8) <> "" Then
            ' The existence check and the update below are both limited to dev_ref = i. An
            ' interface name stored only for another device therefore takes the insert branch,
            ' and a row is inserted for this device.
            cmd1 = New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=?", con)
            ' Worked example: for device dev_num 3 with no row yet, commands(1) = "ge-0/0/2" and
            ' commands(8) = "v100" insert (ge-0/0/2, v100, 3). A later call with "v200" takes the
            ' update branch and replaces v100.
            cmd1.Parameters.AddWithValue("@int_name", commands(1))
            ' dev_ref takes the dev_num found above, so rows in vlan_interfacedet_temp are tied to
            ' a device by number, not by name.
            cmd1.Parameters.AddWithValue("@dev_ref", i)
            dr1 = cmd1.ExecuteReader()
            ' HasRows is tested without a prior Read. The choice between insert and update needs
            ' only whether some row exists.
            If Not dr1.HasRows Then
                dr1.Read()
                ' The insert and the update both run while dr1 from the existence check is still
                ' open. That reader is closed only after the If block.
                cmd1 = New OleDbCommand("insert into vlan_interfacedet_temp(int_name,vlan_name,dev_ref) values(?,?,?)", con)
                ' These parameters follow the column list int_name, vlan_name, dev_ref, which is
                ' also the order of the markers.
                cmd1.Parameters.AddWithValue("@int_name", commands(1))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(8))
                cmd1.Parameters.AddWithValue("@dev_ref", i)
                cmd1.ExecuteNonQuery()
            Else
                ' OLE DB binds ? markers by position, not by parameter name. The parameters here
                ' are added in the order vlan_name, int_name, dev_ref, which differs from the
                ' insert above. Reordering these lines silently swaps the values.
                cmd1 = New OleDbCommand("update vlan_interfacedet_temp set vlan_name=? where int_name=? and dev_ref=?", con)
                cmd1.Parameters.AddWithValue("@vlan_name", commands(8))
                cmd1.Parameters.AddWithValue("@int_name", commands(1))
                cmd1.Parameters.AddWithValue("@dev_ref", i)
                cmd1.ExecuteNonQuery()
            End If
            ' This closes the existence-check reader. The Close at the end of the method then acts
            ' on the same reader again.
            dr1.Close()
        ElseIf commands(6) = "port-mode" Then
            ' Port mode is written to every vlan_details_temp row of this device. No interface or
            ' VLAN filter is applied.
            cmd1 = New OleDbCommand("update vlan_details_temp set port_mode=? where dev_ref=?", con)
            ' commands(7) is the token after the port-mode keyword at index 6. It is stored as
            ' given, with no check of its value.
            cmd1.Parameters.AddWithValue("@port_mode", commands(7))
            cmd1.Parameters.AddWithValue("@dev_ref", i)
            cmd1.ExecuteNonQuery()
        ElseIf commands(2) = "hold-time" And commands(3) = "up" And commands(5) = "down" Then
            ' Only the interface name at index 1 is passed on. This method itself writes nothing
            ' for hold-time.
            update_interface_details_table(commands(1))
        End If
        ' In the port-mode and hold-time branches, and when no branch matches, dr1 still refers to
        ' the dev_num reader closed after the lookup.
        dr1.Close()
    End Sub

    ''' <summary>
    ''' Handles interface settings applied to all VSTP VLANs (commands(3) = "all").
    ''' </summary>
    Private Sub update_vstpallinterfacetable()
        ' No VLAN filter appears in any statement here. Each branch binds int_name from
        ' commands(5) first, then a value if the SQL has a marker for it, then dev_name, matching
        ' the markers from left to right.
        Dim cmd1 As OleDbCommand
        ' Only commands(6) and commands(7) are tested. An attribute other than the seven handled
        ' here leaves vstp_interfacedet_temp unchanged.
        If commands(6) = "bpdu-timeout-action" Then
            If commands(7) = "block" Then
                ' The filter is by device only, so every vstp_interfacedet_temp row of this device
                ' gets the same int_name and setting. Only "block" and "log" are acted on; any
                ' other timeout action changes nothing.
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where dev_name=?", con)
                ' Worked example: commands(5) = "ge-0/0/1" and commands(7) = "block" on a device
                ' with three vstp_interfacedet_temp rows set all three rows to int_name ge-0/0/1
                ' and block = "block".
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@block", commands(7))
                ' dev_name is compared with =. Unlike the LIKE lookup in dev_names, % and _ in the
                ' device name are therefore matched literally.
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            ElseIf commands(7) = "log" Then
                ' The log branch differs from block only in the column written. The stored value
                ' is the word "log" taken from commands(7).
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@log", commands(7))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "cost" Then
            ' cost is the token at index 7 after the attribute. No numeric or range check is made
            ' before it is written.
            cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where dev_name=?", con)
            cmd1.Parameters.AddWithValue("@int_name", commands(5))
            cmd1.Parameters.AddWithValue("@cost", commands(7))
            cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd1.ExecuteNonQuery()
        ElseIf commands(6) = "disable" Then
            ' disable is written as int_status = 1 in the SQL text, so only two parameters are
            ' bound.
            cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where dev_name=?", con)
            cmd1.Parameters.AddWithValue("@int_name", commands(5))
            cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd1.ExecuteNonQuery()
        ElseIf commands(6) = "edge" Then
            cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where dev_name=?", con)
            cmd1.Parameters.AddWithValue("@int_name", commands(5))
            ' The stored value is the keyword "edge" taken from commands(6), not a following
            ' token. no-root-port below does the same with its own keyword.
            cmd1.Parameters.AddWithValue("@edge", commands(6))
            cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd1.ExecuteNonQuery()
        ElseIf commands(6) = "mode" Then
            ' mode likewise takes the token at index 7 unchecked.
            cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where dev_name=?", con)
            cmd1.Parameters.AddWithValue("@int_name", commands(5))
            cmd1.Parameters.AddWithValue("@mode", commands(7))
            cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd1.ExecuteNonQuery()
        ElseIf commands(6) = "no-root-port" Then
            ' Like edge, no-root-port has no value token, so index 7 is not read in this branch.
            cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where dev_name=?", con)
            cmd1.Parameters.AddWithValue("@int_name", commands(5))
            cmd1.Parameters.AddWithValue("@norootport", commands(6))
            cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd1.ExecuteNonQuery()
        ElseIf commands(6) = "priority" Then
            ' The interface priority goes to port_priority in vstp_interfacedet_temp. The
            ' bridge-wide priority is written to vstp_details_temp by update_vstptable instead.
            cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where dev_name=?", con)
            cmd1.Parameters.AddWithValue("@int_name", commands(5))
            cmd1.Parameters.AddWithValue("@port_priority", commands(7))
            cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd1.ExecuteNonQuery()
        End If
    End Sub


    ''' <summary>
    ''' Per-VLAN variant of update_vstpallinterfacetable. When number_check accepts commands(3), it
    ''' is matched against vlan_id; otherwise it is matched against vlan_name. Index 5 is the
    ''' interface name, 6 the attribute and 7 its value. Rows are matched by dev_name, not dev_num.
    ''' </summary>
    Private Sub update_vstpinterfacetable()
        ' Every statement here binds the set values first, then the VLAN key, then dev_name, which
        ' follows the order of the ? markers.
        Dim cmd1 As OleDbCommand
        If commands(6) = "bpdu-timeout-action" Then
            If commands(7) = "block" Then
                ' Worked example: if number_check accepts "10", the update matches vlan_id 10 for
                ' this device. A name such as "sales" that it rejects is matched against vlan_name
                ' instead.
                If number_check(commands(3)) = True Then
                    cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_id=? and dev_name=?", con)
                    cmd1.Parameters.AddWithValue("@int_name", commands(5))
                    cmd1.Parameters.AddWithValue("@block", commands(7))
                    ' No conversion is done in code: commands(3) is passed as a String even for
                    ' the vlan_id marker.
                    cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                    cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                    cmd1.ExecuteNonQuery()
                Else
                    ' A VLAN name with no row for this device updates nothing, and no row is
                    ' inserted. This method only ever updates.
                    cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_name=? and dev_name=?", con)
                    cmd1.Parameters.AddWithValue("@int_name", commands(5))
                    cmd1.Parameters.AddWithValue("@block", commands(7))
                    cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                    cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                    cmd1.ExecuteNonQuery()
                End If
            ElseIf commands(7) = "log" Then
                If number_check(commands(3)) = True Then
                    cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_id=? and dev_name=?", con)
                    cmd1.Parameters.AddWithValue("@int_name", commands(5))
                    cmd1.Parameters.AddWithValue("@log", commands(7))
                    cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                    cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                    cmd1.ExecuteNonQuery()
                Else
                    cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_name=? and dev_name=?", con)
                    cmd1.Parameters.AddWithValue("@int_name", commands(5))
                    cmd1.Parameters.AddWithValue("@log", commands(7))
                    cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                    cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                    cmd1.ExecuteNonQuery()
                End If
            End If
        ElseIf commands(6) = "cost" Then
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_id=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@cost", commands(7))
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_name=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@cost", commands(7))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "disable" Then
            If number_check(commands(3)) = True Then
                ' Because int_status is fixed at 1 in the SQL, three markers remain: int_name,
                ' vlan_id and dev_name.
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_id=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_name=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "edge" Then
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_id=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@edge", commands(6))
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_name=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@edge", commands(6))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "mode" Then
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_id=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@mode", commands(7))
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_name=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@mode", commands(7))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "no-root-port" Then
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_id=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@norootport", commands(6))
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_name=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@norootport", commands(6))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "priority" Then
            If number_check(commands(3)) = True Then
                ' This is the same port_priority column as in the all-VLAN method. Only the VLAN
                ' filter differs.
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_id=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@port_priority", commands(7))
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_name=? and dev_name=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(5))
                cmd1.Parameters.AddWithValue("@port_priority", commands(7))
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies a VSTP timer, priority or interface setting for the current device. It uses the same
    ''' dev_num lookup and precondition as update_vlan_detailstable.
    ''' </summary>
    Private Sub update_vstptable()
        ' i is used only by this method's vstp_details_temp statements. Neither interface helper
        ' called at the end receives it.
        Dim cmd1 As OleDbCommand
        Dim dr1 As OleDbDataReader
        cmd1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr1 = cmd1.ExecuteReader()
        dr1.Read()
        Dim i As Integer = dr1(0)
        dr1.Close()

        ' commands(3) is a VLAN id, a VLAN name or "all"; commands(4) is the setting and
        ' commands(5) its value. "all" drops the VLAN filter and updates every vstp_details_temp
        ' row with dev_num = i. Because "all" is tested in the branch conditions, it is never
        ' looked up as a VLAN name.
        If commands(4) = "bridge-priority" And commands(3) <> "all" Then
            ' Each setting has two branches: one for a single VLAN given by id or name, and one
            ' for "all". A setting not listed leaves both tables unchanged.
            If number_check(commands(3)) = True Then
                ' The markers run value, dev_num, VLAN key, and the parameters are added in that
                ' order.
                cmd1 = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=? and vlan_id=?", con)
                cmd1.Parameters.AddWithValue("@bridge_priority", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.ExecuteNonQuery()
            Else
                ' A VLAN name with no row for dev_num i leaves the table unchanged.
                ' update_vstptable never inserts rows.
                cmd1 = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=? and vlan_name=?", con)
                cmd1.Parameters.AddWithValue("@bridge_priority", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.ExecuteNonQuery()
            End If


        ElseIf commands(4) = "bridge-priority" And commands(3) = "all" Then
            ' Worked example: with two VLAN rows for dev_num i, commands(5) = "4096" sets
            ' bridge_priority to "4096" in both rows.
            cmd1 = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=?", con)
            cmd1.Parameters.AddWithValue("@bridge_priority", commands(5))
            cmd1.Parameters.AddWithValue("@dev_num", i)
            cmd1.ExecuteNonQuery()

        ElseIf commands(4) = "hello-time" And commands(3) <> "all" Then
            ' Worked example: commands(3) = "20", commands(4) = "hello-time" and commands(5) = "2"
            ' reach this branch. If number_check accepts "20", hello_time becomes "2" on the row
            ' with dev_num = i and vlan_id = 20.
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=? and vlan_id=?", con)
                cmd1.Parameters.AddWithValue("@hello_time", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=? and vlan_name=?", con)
                cmd1.Parameters.AddWithValue("@hello_time", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "hello-time" And commands(3) = "all" Then
            cmd1 = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=?", con)
            cmd1.Parameters.AddWithValue("@hello_time", commands(5))
            cmd1.Parameters.AddWithValue("@dev_num", i)
            cmd1.ExecuteNonQuery()
        ElseIf commands(4) = "forward-delay" And commands(3) <> "all" Then
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=? and vlan_id=?", con)
                cmd1.Parameters.AddWithValue("@forward_delay", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=? and vlan_name=?", con)
                cmd1.Parameters.AddWithValue("@forward_delay", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "forward-delay" And commands(3) = "all" Then
            cmd1 = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=?", con)
            cmd1.Parameters.AddWithValue("@forward_delay", commands(5))
            cmd1.Parameters.AddWithValue("@dev_num", i)
            cmd1.ExecuteNonQuery()
        ElseIf commands(4) = "max-age" And commands(3) <> "all" Then
            ' As with the other timers, the value is written alone. No relation among hello_time,
            ' forward_delay and max_age is checked here.
            If number_check(commands(3)) = True Then
                cmd1 = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=? and vlan_id=?", con)
                cmd1.Parameters.AddWithValue("@max_age", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_id", commands(3))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=? and vlan_name=?", con)
                cmd1.Parameters.AddWithValue("@max_age", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", i)
                cmd1.Parameters.AddWithValue("@vlan_name", commands(3))
                cmd1.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "max-age" And commands(3) = "all" Then
            cmd1 = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=?", con)
            cmd1.Parameters.AddWithValue("@max_age", commands(5))
            cmd1.Parameters.AddWithValue("@dev_num", i)
            cmd1.ExecuteNonQuery()
        ElseIf commands(4) = "interface" And commands(3) <> "all" Then
            ' The interface helpers read commands(5) to commands(7) themselves and match rows by
            ' dev_name, so nothing is passed to them.
            update_vstpinterfacetable()
        ElseIf commands(4) = "interface" And commands(3) = "all" Then
            update_vstpallinterfacetable()
        End If

    End Sub

    ''' <summary>
    ''' Sets one STP attribute for the interface named in commands(3), with commands(4) as the
    ''' attribute and commands(5) as its value. When checkfor_intname accepts the name, the row for
    ''' device intdevnum is updated. Otherwise a new row is inserted with both dev_num and dev_name
    ''' filled.
    ''' </summary>
    Private Sub updateallstp_interfaces(ByVal intdevnum As Integer)
        ' intdevnum comes from the caller and is not looked up here. It filters every update and
        ' fills dev_num on every insert.
        Dim cmd1 As OleDbCommand
        ' Only four attributes are handled. Any other commands(4) leaves stp_interfacedet_temp
        ' unchanged.
        If commands(4) = "edge" Then
            ' The update also requires dev_num = intdevnum. If checkfor_intname accepts a name
            ' that has no row for this device number, nothing changes and no insert follows.
            If checkfor_intname(commands(3)) Then
                cmd1 = New OleDbCommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=?", con)
                ' The keyword "edge" itself is stored as the value.
                cmd1.Parameters.AddWithValue("@edge", commands(4))
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.ExecuteNonQuery()
            Else
                ' dev_num comes from intdevnum and dev_name from system_device, so a new row pairs
                ' the two values as given. Only int_name, edge, dev_num and dev_name are supplied.
                cmd1 = New OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?,?,?)", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@edge", commands(4))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "no-root-port" Then
            ' no-root-port takes no value token, so commands(5) is not read in either branch.
            If checkfor_intname(commands(3)) Then
                ' The flag is fixed at 1 in the SQL text, so no value parameter is added.
                cmd1 = New OleDbCommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=?", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.ExecuteNonQuery()
            Else
                ' Only the 1 is built into the SQL text: "values(?," & 1 & ",?,?)" becomes
                ' "values(?,1,?,?)". That leaves three markers, so three parameters are added in
                ' the order int_name, dev_num, dev_name.
                cmd1 = New OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & ",?,?)", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "mode" Then
            If checkfor_intname(commands(3)) Then
                cmd1 = New OleDbCommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=?", con)
                ' mode reads its value from commands(5), two places after the interface name at
                ' index 3.
                cmd1.Parameters.AddWithValue("@mode", commands(5))
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.ExecuteNonQuery()
            Else
                ' Among the attribute columns, this insert supplies only mode. edge, norootport
                ' and port_priority are not given values.
                cmd1 = New OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?,?,?)", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@mode", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "priority" Then
            ' Worked example: commands(3) = "ge-0/0/4", commands(4) = "priority" and commands(5) =
            ' "64". If checkfor_intname accepts the name, port_priority becomes "64" on the row
            ' for intdevnum. Otherwise the row (ge-0/0/4, 64, intdevnum, system_device) is
            ' inserted.
            If checkfor_intname(commands(3)) Then
                cmd1 = New OleDbCommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=?", con)
                cmd1.Parameters.AddWithValue("@port_priority", commands(5))
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?,?,?)", con)
                cmd1.Parameters.AddWithValue("@int_name", commands(3))
                cmd1.Parameters.AddWithValue("@port_priority", commands(5))
                cmd1.Parameters.AddWithValue("@dev_num", intdevnum)
                cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd1.ExecuteNonQuery()
            End If
        End If


    End Sub

End Class
