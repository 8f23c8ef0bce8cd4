' Checks user-typed values against the rule for each command placeholder, and reads or updates the
' OLE DB database behind the simulated switch. identfier_syntax_validate picks a rule by the
' placeholder token: a literal match, a numeric range check after number_check, or a helper
' checker given both token and value. Two VLAN cases also set the shared cmd_status message.
' import_check follows a neighbor's import policies through their terms, match protocols and
' then-actions, while insert_area_number adds an area row for the device. Both database methods
' first turn system_device into a device number through dev_names, using the shared connection
' con.
Imports System.Net.Sockets
Imports System
Imports System.Convert
Imports System.String
Imports System.Char
Imports System.Data.Odbc
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Returns True only when the value meets the rule for the given token; a token that no Case
    ''' lists falls through with status still False. In the numeric cases the String value is
    ''' compared straight against numeric bounds, so the bound check runs only after number_check
    ''' accepts it. For example, "&lt;bgp-holdtime&gt;" with "10" passes number_check but fails 10
    ''' &gt;= 20 and returns False.
    ''' </summary>
    Private Function identfier_syntax_validate(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim status As Boolean = False
        Dim bv As Boolean
        Select Case identifier
            ' All six name tokens share one checker, which is passed the token as well as the
            ' value.
            Case "<host-name>", "<domain-name>", "<policy-name>", "<term-name>", "<group-name>", "<prefixlist-name>"
                bv = check_hostname_format(identifier, identifier_value)
                If bv Then status = True
            Case "<interface-name>", "<neighbor-name>"
                bv = check_intandneighname(identifier, identifier_value)
                If bv Then status = True
            Case "<protocol-family>"
                ' CompareMethod.Text ignores case, so "INET" or "Inet" is accepted just like
                ' "inet".
                bv = (StrComp(identifier_value, "inet", CompareMethod.Text) = 0)
                If bv Then status = True
            Case "<type-name>"
                bv = (StrComp(identifier_value, "internal", CompareMethod.Text) = 0) Or StrComp(identifier_value, "external", CompareMethod.Text) = 0
                If bv Then status = True
            Case "<Aut_Sysnum>"
                bv = number_check(identifier_value)
                If bv Then
                    ' Accepted range is 0 through 65546 inclusive: "65546" passes and "65547"
                    ' fails.
                    bv = identifier_value >= 0 And identifier_value <= 65546
                    If bv Then status = True
                End If
            Case "<preference>"
                bv = number_check(identifier_value)
                If bv Then
                    ' The upper bound is the largest unsigned 32-bit value, so "4294967295" passes
                    ' and "4294967296" is rejected.
                    bv = identifier_value >= 0 And identifier_value <= 4294967295
                    If bv Then status = True
                End If
            Case "<bgp-holdtime>"
                bv = number_check(identifier_value)
                If bv Then
                    ' Hold time must be 20 through 65535; "19" and "65536" both fail.
                    bv = identifier_value >= 20 And identifier_value <= 65535
                    If bv Then status = True
                End If
            Case "<text>"
                ' Only the length is checked, so an empty string or any text of up to 50
                ' characters passes.
                bv = Len(identifier_value) <= 50
                If bv Then status = True
            Case "<address>", "<destination-prefix>", "<nexthop_address>", "<name-server-address>", "<area-id>", "<neighbor_addr>"
                bv = checkfor_ipaddress_format(identifier, identifier_value)
                If bv Then status = True
            Case "<encrypted-password>"
                ' Needs 1 to 10 characters: an empty value fails, and so does an 11-character one.
                bv = Len(identifier_value) > 0 And Len(identifier_value) <= 10
                If bv Then status = True
            Case "<type>"
                ' Plain = compares case-sensitively here, unlike the StrComp Text cases, so "PPP"
                ' is rejected.
                bv = (identifier_value = "ppp")
                If bv Then status = True
            Case "<speed>"
                bv = interface_speed_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<rate>"
                bv = interface_bandwidth_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<holdtime_milliseconds>"
                bv = number_check(identifier_value)
                If bv Then
                    bv = identifier_value >= 0 And identifier_value <= 65534
                    If bv Then status = True
                End If
            Case "<interval>"
                bv = interface_keepaliveinterval_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<logical_unit_number>"
                bv = number_check(identifier_value)
                If bv Then
                    bv = identifier_value >= 0 And identifier_value <= 16384
                    If bv Then status = True
                End If
            Case "<vlan_id>"
                bv = vlanid_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<vlan_id_number>"
                bv = vlanidnumber_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<cost>"
                bv = number_check(identifier_value)
                If bv Then
                    bv = identifier_value >= 1 And identifier_value <= 65535
                    If bv Then status = True
                End If
            Case "<vlanid-name-all>"
                bv = vlanidnameall_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<port_mode>"
                ' "access" is matched ignoring case but "trunk" uses CompareMethod.Binary, so
                ' "ACCESS" is accepted while "TRUNK" is rejected.
                bv = (StrComp(identifier_value, "access", CompareMethod.Text) = 0) Or (StrComp(identifier_value, "trunk", CompareMethod.Binary) = 0)
                If bv Then status = True
            Case "<link_mode>"
                bv = (StrComp(identifier_value, "automatic", CompareMethod.Text) = 0) Or (StrComp(identifier_value, "full-duplex", CompareMethod.Text) = 0) Or (StrComp(identifier_value, "half-duplex", CompareMethod.Text) = 0)
                If bv Then status = True
            Case "<family_name>"
                bv = (StrComp(identifier_value, "ethernet-switching", CompareMethod.Text) = 0)
                If bv Then status = True
            Case "<management>"
                bv = (StrComp(identifier_value, "static", CompareMethod.Text) = 0)
                If bv Then status = True
            Case "<poe_priority>"
                bv = (StrComp(identifier_value, "low", CompareMethod.Text) = 0) Or (StrComp(identifier_value, "high", CompareMethod.Text) = 0)
                If bv Then status = True
            Case "<stp-mode>"
                bv = (StrComp(identifier_value, "point-to-point", CompareMethod.Text) = 0) Or (StrComp(identifier_value, "shared", CompareMethod.Text) = 0)
                If bv Then status = True
            Case "<vlan-name>"
                bv = vlanname_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<vlan.logical-interface-number>"
                bv = vlanlogicalinterface_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<logical_unit_vlanid>"
                ' bv holds the negated lookup, so it is True when the VLAN is missing; that path
                ' fails the value and leaves a message in cmd_status for the caller to show.
                bv = checkforvlanexists(identifier_value) = False
                If bv Then
                    status = False
                    cmd_status = "This vlan number doesn't exist"
                Else
                    status = True
                End If
            Case "<vlan-id-low-vlan-id-high>"
                bv = vlanidlowhigh_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<vlan_members>"
                ' Same inverted pattern as the logical-unit VLAN check, but looks the value up as
                ' a VLAN name.
                bv = check_vlanname_exists(identifier_value) = False
                If bv Then
                    status = False
                    cmd_status = "This vlan member doesn't exist"
                Else
                    status = True
                End If
            Case "<watts>"
                bv = number_check(identifier_value)
                If bv Then
                    ' Watts must be 0 through 19 inclusive.
                    bv = identifier_value >= 0 And identifier_value <= 19
                    If bv Then status = True
                End If
            Case "<maxpower_watts>"
                bv = maxpowerwatt_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<aging_time_seconds>"
                bv = number_check(identifier_value)
                If bv Then
                    ' Aging time accepts 60 through 1000000 seconds; "59" fails.
                    bv = identifier_value >= 60 And identifier_value <= 1000000
                    If bv Then status = True
                End If
            Case "<hello_time>"
                bv = hellotime_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<max_age>"
                bv = maxage_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<forward_delay>"
                bv = number_check(identifier_value)
                If bv Then
                    ' Forward delay accepts 4 through 30 inclusive.
                    bv = identifier_value >= 4 And identifier_value <= 30
                    If bv Then status = True
                End If
            Case "<bridge_priority>"
                bv = bridgepriority_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<stpinterface_priority>"
                bv = stpinterface_priority_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<down-count>", "<up-count>", "<seconds>", "<deadinterval_sec>"
                bv = downupsecdeadinterval_checking(identifier, identifier_value)
                If bv Then status = True
            Case "<clock-rate>"
                ' The value must be one of eight fixed clock rates, compared without case, so
                ' "2.048MHz" matches "2.048mhz"; Or evaluates every comparison even after a match.
                bv = StrComp(identifier_value, "2.048mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "2.341mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "2.731mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "3.277mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "4.096mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "5.461mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "8.192mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "16.384mhz", CompareMethod.Text) = 0
                If bv Then status = True
            Case "<host>"
                bv = ipaddress_format_checking_forhost(identifier, identifier_value)
                If bv Then status = True
            Case "<protocol>"
                ' Only these four routing protocol names are accepted, in any letter case.
                bv = StrComp(identifier_value, "rip", CompareMethod.Text) = 0 Or StrComp(identifier_value, "ospf", CompareMethod.Text) = 0 Or StrComp(identifier_value, "bgp", CompareMethod.Text) = 0 Or StrComp(identifier_value, "ripng", CompareMethod.Text) = 0
                If bv Then status = True
            Case "<policy-names>"
                bv = policyname_checking_forhost(identifier, identifier_value)
                If bv Then status = True
            Case "<router-id>"
                bv = routerid_checking_forhost(identifier, identifier_value)
                If bv Then status = True
            Case "<local_router-id>"
                bv = localrouterid_checking(identifier, identifier_value)
                If bv Then status = True
        End Select
        ' Every branch except the two VLAN lookups only ever raises status to True, so the
        ' starting False is the result for any failed or unknown case.
        Return status
    End Function
    ''' <summary>
    ''' Returns True when the neighbor has no import policy, or when a policy has no terms; in both
    ''' cases the check ends there. Otherwise the first term whose protocols are all "rip" (or that
    ''' has none) decides: first action "accept" or no action gives True, "reject" gives False. If
    ''' no term qualifies, or the action is something else, the function's result is never assigned
    ''' and stays False.
    ''' </summary>
    Private Function import_check(ByVal strNeighName As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dev_bgp As Boolean
        Dim dr, drpolicy, drterm As OleDbDataReader
        Dim devnum As Integer
        ' A matching dev_names row is expected; if Read finds none, the following Item access
        ' raises an exception.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dr = cmd.ExecuteReader
        dr.Read()
        devnum = dr.Item("dev_num")
        dr.Close()
        ' OleDb binds ? placeholders by position, so the single parameter feeds neighbor_name;
        ' devnum is an Integer, so it is concatenated into the SQL text.
        cmd = New OleDbCommand("SELECT import_policy from neighbors_pmt where neighbor_name = ? AND dev_num =  " & devnum & " order by neigh_index ", con)
        cmd.Parameters.AddWithValue("@neighbor_name", strNeighName)


        dr = cmd.ExecuteReader
        ' With no import policy for this neighbor, the import is allowed outright.
        If dr.HasRows = False Then
            import_check = True
            dr.Close()
            Exit Function
        End If
        While dr.Read()

            ' dr.Item(0) is the current policy name; its terms are fetched in match_index order.
            cmd = New OleDbCommand("SELECT term_name from from_matchconditions_pmt where policy_name = ? AND dev_num = " & devnum & " order by match_index ", con)
            cmd.Parameters.AddWithValue("@policy_name", dr.Item(0))
            drterm = cmd.ExecuteReader
            ' A policy without terms ends the whole check as True, without looking at any later
            ' policies.
            If drterm.HasRows = False Then
                import_check = True
                drterm.Close()
                dr.Close()
                Exit Function
            End If
            While drterm.Read()

                ' The two AddWithValue calls must stay in this order, because OleDb matches them
                ' to policy_name then term_name by position, not by name.
                cmd = New OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & devnum & " order by match_index ", con)
                cmd.Parameters.AddWithValue("@policy_name", dr.Item(0))
                cmd.Parameters.AddWithValue("@term_name", drterm.Item(0))
                drpolicy = cmd.ExecuteReader
                ' The flag starts True and drops at the first protocol other than "rip". For
                ' example, protocols rip then ospf give False and the term is skipped; a term with
                ' no protocol rows stays True.
                dev_bgp = True
                While drpolicy.Read
                    If drpolicy.Item(0) <> "rip" Then dev_bgp = False : Exit While
                End While
                drpolicy.Close()
                If dev_bgp = True Then
                    cmd = New OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & devnum & " order by actions_index ", con)
                    cmd.Parameters.AddWithValue("@policy_name", dr.Item(0))
                    cmd.Parameters.AddWithValue("@term_name", drterm.Item(0))
                    drpolicy = cmd.ExecuteReader
                    ' Only the first action row by actions_index counts; a term with no action row
                    ' allows the import.
                    If drpolicy.HasRows Then
                        drpolicy.Read()
                        If drpolicy.Item(0) = "accept" Then
                            import_check = True
                        ElseIf drpolicy.Item(0) = "reject" Then
                            import_check = False
                        End If
                    Else
                        import_check = True
                    End If
                    drpolicy.Close()
                    ' Leaves the term loop at once so drterm is closed below; dev_bgp is True on
                    ' this path, so the policy loop also exits and this term decides the result.
                    GoTo handling_accept_reject
                End If
            End While
handling_accept_reject:
            drterm.Close()
            ' When no term of this policy qualified, dev_bgp is False and the next policy is
            ' examined.
            If dev_bgp = True Then Exit While
        End While
        dr.Close()
    End Function
    ''' <summary>
    ''' Adds the area to area_temp for the current device unless that device already has it. The new
    ''' area_index is one above the largest index across the whole table, not just this device's
    ''' rows.
    ''' </summary>
    Private Sub insert_area_number(ByVal intAreaId As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim devnum, areaindex As Integer
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        dr = cmd.ExecuteReader
        dr.Read()
        devnum = dr.Item(0)
        dr.Close()
        ' intAreaId and devnum are both Integers, so they are concatenated into the SQL.
        cmd = New OleDbCommand("select * from area_temp where area_num = " & intAreaId & " and dev_num  = " & devnum, con)
        dr = cmd.ExecuteReader
        ' An existing area leaves the table and config_modified untouched.
        If dr.HasRows = True Then dr.Close() : Exit Sub
        dr.Close()
        ' max over an empty table returns one row holding NULL, so areaindex becomes 0 and the
        ' first insert uses 1; with a current maximum of 7 the new index is 8.
        cmd = New OleDbCommand("select max(area_index) from area_temp", con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ' IIf evaluates both branches, which works here because reading dr(0) is valid whether
            ' or not it is NULL.
            areaindex = IIf(IsDBNull(dr(0)) = True, 0, dr(0))
        End If
        dr.Close()
        areaindex = areaindex + 1
        cmd = New OleDbCommand("INSERT INTO area_temp (area_index,area_num,dev_num) VALUES (" & areaindex & ", " & intAreaId & "," & devnum & ")", con)
        cmd.ExecuteNonQuery()
        ' Marks the configuration as changed, but only after a row has really been inserted.
        config_modified = True
        Exit Sub
    End Sub

End Class
