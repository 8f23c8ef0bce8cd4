' Searches the interface table for a chain of linked interfaces that runs from the simulated
' device's own interfaces to des_ip, and calls calculate_path as soon as des_ip is reached as an
' up interface. It first gathers the addresses of system_device's assigned interfaces into
' src_ipaddress. For each one it follows next_interface_ip to a neighbour, then runs a depth-first
' search that uses IpAddress as a stack, with curr_ip as the top index. The class-level arrays
' carry the state: path holds the hop list at the moment calculate_path is called, and used_ip is
' the visited set, kept across all source interfaces. Each hop is taken only when
' interfaceup_check and route_subnetcal both return True.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Public Class JunosExSim
	Inherits System.Windows.Forms.UserControl
#Region "Global Var Section"
#End Region

    ''' <summary>
    ''' Every query selects the same six columns from the dev_names/interface_details_pmt join, so
    ''' the ordinals are fixed: 0 dev_name, 1 interface_ip, 2 next_interface_ip, 3 next_dev, 4
    ''' next_interface_name, 5 int_status. The method ends either by calling calculate_path and
    ''' exiting, or by falling out of the source loop without that call when no chain is found.
    ''' </summary>
    Private Sub path_find()
        Dim src_name As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim found As Boolean
        Dim src_router As String
        Dim next_dev As String
        Dim check_ip As String

        Dim cr_la As String
        Dim next_la As String

        ' Both start empty so that, for the first source, a lookup that returns no row leaves a
        ' value the "" checks reject; they are not cleared again for each source, so a later empty
        ' lookup reuses the previous value.
        next_la = ""
        cr_la = ""
        ' Resetting both arrays keeps hops and visited addresses from an earlier search out of
        ' this one.
        ReDim path(0)
        ReDim used_ip(0)
        ' This is the first of two passes over the same join, count then fill, because
        ' src_ipaddress must be sized before it is filled; only system_device rows whose address
        ' is neither empty nor "UA" are counted.
        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
        rs = cmd.ExecuteReader
        Dim device_count As Integer = 0
        Dim m As Integer
        While rs.Read
            ' With Option Strict Off the reader fields are compared late-bound, and And evaluates
            ' every operand rather than short-circuiting.
            If rs(0) = system_device And (rs(1) <> "" And rs(1) <> "UA") Then
                device_count = device_count + 1
            End If
        End While
        rs.Close()
        ' If the device has no usable interface, src_ipaddress keeps its previous size and the
        ' check at 53 skips the whole search.
        If device_count > 0 Then
            ReDim src_ipaddress(device_count - 1)
        End If
        ' The second pass uses the same filter and fills slots in reader order, so three
        ' qualifying rows give src_ipaddress(0) to (2).
        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
        rs = cmd.ExecuteReader
        device_count = 0
        While rs.Read
            If rs(0) = system_device And (rs(1) <> "" And rs(1) <> "UA") Then
                src_ipaddress(device_count) = rs(1)
                device_count = device_count + 1
            End If
        End While
        rs.Close()
        If device_count > 0 Then

            Dim k As Integer
            Dim route_cal As Boolean
            Dim pathcount, used_count As Integer
            Dim curr_ip As Integer
            Dim no_device, next_fl As Boolean
            ' Each source starts a fresh path but shares used_ip, so an address reached from an
            ' earlier source is not walked again from a later one.
            For m = 0 To UBound(src_ipaddress)
                src_name = src_ipaddress(m)
                pathcount = 0
                found = False
                ' used_count is the slot the source address goes into; it advances only when the
                ' source passes the check at 96 or after a full search at 344, otherwise the next
                ' source writes into the same slot.
                ReDim Preserve used_ip(used_count)
                ReDim path(pathcount)
                ' A source already in used_ip, for example one reached as a hop from an earlier
                ' source, is skipped.
                For k = 0 To UBound(used_ip)
                    If src_name = used_ip(k) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    used_ip(used_count) = src_name
                    path(pathcount) = src_name
                    ' The parameterised lookup reads only the first row for the source address,
                    ' taking next_dev and the address of the linked interface.
                    cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", con) 'not optimized query.
                    cmd.Parameters.AddWithValue("@interface_ip", If(src_name, ""))
                    rs = cmd.ExecuteReader
                    If rs.HasRows Then
                        rs.Read()
                        src_router = rs(3)
                        next_la = rs(2)
                    End If
                    rs.Close()
                    no_device = False
                    ' "UA", "" and "NA" all mean there is no linked interface; route_cal keeps its
                    ' previous value in that case, but 96 rejects the same three values, so the
                    ' stale value does not matter there.
                    If next_la <> "UA" And next_la <> "" And next_la <> "NA" Then
                        no_device = interfaceup_check(next_la)
                        route_cal = route_subnetcal(next_la)
                    End If
                    next_fl = False
                    ' next_fl marks a link that points back to one of the device's own interfaces,
                    ' and such a hop is not followed.
                    For c = 0 To UBound(src_ipaddress)
                        If next_la = src_ipaddress(c) Then
                            next_fl = True
                            Exit For
                        End If
                    Next
                    ' All six conditions must hold to take the first hop; otherwise this source
                    ' adds nothing and the loop moves on to the next source.
                    If next_la <> "UA" And next_la <> "" And next_la <> "NA" And next_fl = False And route_cal = True And no_device = True Then
                        used_count = used_count + 1
                        pathcount = pathcount + 1
                        ReDim Preserve used_ip(used_count)
                        ReDim Preserve path(pathcount)
                        used_ip(used_count) = next_la
                        path(pathcount) = next_la
                        ' When the direct neighbour is the destination, path is just [source,
                        ' des_ip].
                        If next_la = des_ip Then
                            Call calculate_path()
                            Exit Sub
                        Else
                            ' Scans every interface. If des_ip exists and is up, the search stops
                            ' at once with path [source, next_la]. no_device is not reset per row,
                            ' but a row equal to next_la was already handled at 103, so the des_ip
                            ' row is tested with its own result unless des_ip is empty or "UA".
                            cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
                            rs = cmd.ExecuteReader
                            While rs.Read()
                                If rs(1) <> "" And rs(1) <> "UA" And rs(1) <> next_la Then
                                    check_ip = rs(1)
                                    no_device = interfaceup_check(check_ip)
                                End If
                                ' The reader is closed here because exiting skips the Close at
                                ' 120.
                                If rs(1) = des_ip And no_device = True Then
                                    rs.Close()
                                    Call calculate_path()
                                    Exit Sub
                                End If
                            End While
                            rs.Close()
                            ' A second count-then-fill builds the first candidate stack from every
                            ' up interface that has a real address, is not next_la and is not
                            ' "Unassigned" in any letter case; used_ip is not checked here, so
                            ' visited entries are dropped later, when they are popped at 165.
                            cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
                            rs = cmd.ExecuteReader
                            device_count = 0
                            While rs.Read()
                                ' no_device is reset for each row so a row with no address cannot
                                ' inherit the previous row's result.
                                no_device = False
                                If rs(1) <> "" And rs(1) <> "UA" Then
                                    check_ip = rs(1)
                                    no_device = interfaceup_check(check_ip)
                                End If
                                If rs(1) <> next_la And (rs(1) <> "UA" And rs(1) <> "") And StrComp(rs(1), "Unassigned", vbTextCompare) <> 0 And no_device = True Then
                                    device_count = device_count + 1
                                End If
                            End While
                            rs.Close()
                            If device_count > 0 Then
                                cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
                                rs = cmd.ExecuteReader
                                ' IpAddress is sized to exactly the count; 5 candidates give
                                ' indices 0 to 4 and curr_ip 4, so the last row read is tried
                                ' first.
                                ReDim Preserve IpAddress(device_count - 1)
                                Dim IpAddress_count As Integer = 0
                                While rs.Read
                                    no_device = False
                                    If rs(1) <> "" And rs(1) <> "UA" Then
                                        check_ip = rs(1)
                                        no_device = interfaceup_check(check_ip)
                                    End If
                                    If rs(1) <> next_la And (rs(1) <> "UA" And rs(1) <> "") And StrComp(rs(1), "Unassigned", vbTextCompare) <> 0 And no_device = True Then
                                        IpAddress(IpAddress_count) = rs(1)
                                        IpAddress_count = IpAddress_count + 1
                                    End If
                                End While
                                curr_ip = IpAddress_count - 1
                                rs.Close()
                            Else
                                ' With no candidates, curr_ip -1 skips the loop at 160, and path
                                ' is reset to one empty element.
                                curr_ip = -1
                                ReDim path(0)
                                pathcount = 0
                            End If
                            Dim next_devip As String
                            Dim existfl As Boolean
                            ' Each pass is one step of the depth-first search: a push appends
                            ' above the current top, and a pop only lowers curr_ip.
                            While curr_ip >= 0
                                next_devip = IpAddress(curr_ip)
                                existfl = False
                                ' The inner loop pops visited candidates until it reaches an
                                ' unvisited one or the stack runs out.
                                While curr_ip >= 0
                                    next_devip = IpAddress(curr_ip)
                                    For c = 0 To UBound(used_ip)
                                        If next_devip = used_ip(c) Then
                                            existfl = True
                                            Exit For
                                        End If
                                    Next
                                    ' For a visited candidate, path is cut to just before that
                                    ' address; for example [A,B,C,D] with candidate C becomes
                                    ' [A,B]. If the address is not in path, path is left as it is.
                                    If existfl = True Then
                                        existfl = False
                                        If path(0) = next_devip Then
                                            ReDim path(0)
                                        Else
                                            ' The case where the address sits at index 0 is
                                            ' handled at 173, so idx - 1 here is at least 0.
                                            For idx = 0 To UBound(path)
                                                If path(idx) = next_devip Then
                                                    ReDim Preserve path(idx - 1)
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        curr_ip = curr_ip - 1
                                    Else
                                        ' An unvisited candidate is marked visited and appended to
                                        ' path, and the inner loop ends so it can be expanded.
                                        used_count = used_count + 1
                                        Dim pathcount2 As Integer
                                        ' A last element that is empty, left by a ReDim path(0)
                                        ' reset, is overwritten rather than followed: [""] puts
                                        ' the candidate at index 0, while [A,B] puts it at index
                                        ' 2.
                                        If path(UBound(path)) <> "" Then
                                            pathcount2 = UBound(path) + 1
                                        Else
                                            pathcount2 = UBound(path)
                                        End If
                                        ReDim Preserve used_ip(used_count)
                                        ReDim Preserve path(pathcount2)
                                        used_ip(used_count) = next_devip
                                        path(pathcount2) = next_devip
                                        Exit While
                                    End If
                                End While
                                ' An empty stack ends the search for this source.
                                If curr_ip < 0 Then
                                    Exit While
                                End If
                                ' Looks up the chosen candidate's own row; cr_la becomes its
                                ' linked interface, and no_device records whether that link is up.
                                ' If no row comes back, cr_la keeps the previous step's value.
                                cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? ", con) 'not optimized query.
                                cmd.Parameters.AddWithValue("@interface_ip", If(next_devip, ""))
                                rs = cmd.ExecuteReader
                                If rs.HasRows Then
                                    rs.Read()
                                    no_device = False
                                    next_dev = rs(3)
                                    cr_la = rs(2)
                                    If cr_la <> "" And cr_la <> "UA" Then
                                        check_ip = cr_la
                                        no_device = interfaceup_check(check_ip)
                                    End If
                                End If
                                rs.Close()
                                next_fl = False
                                ' This is the same guard against linking back to the device's own
                                ' interfaces as at 90.
                                For c = 0 To UBound(src_ipaddress)
                                    If cr_la = src_ipaddress(c) Then
                                        next_fl = True
                                        Exit For
                                    End If
                                Next
                                ' Here route_subnetcal is given the candidate address next_devip,
                                ' whereas at 87 it is given the linked address.
                                If cr_la <> "UA" And cr_la <> "" And cr_la <> "NA" Then
                                    route_cal = route_subnetcal(next_devip)
                                End If
                                ' When the link is accepted, cr_la is pushed onto path and
                                ' used_ip, then the code checks for des_ip and expands cr_la's
                                ' candidates.
                                If cr_la <> "UA" And cr_la <> "" And cr_la <> "NA" And next_fl = False And route_cal = True And no_device = True Then
                                    used_count = used_count + 1
                                    Dim pathcount2 As Integer
                                    If path(UBound(path)) <> "" Then
                                        pathcount2 = UBound(path) + 1
                                    Else
                                        pathcount2 = UBound(path)
                                    End If
                                    ReDim Preserve used_ip(used_count)
                                    ReDim Preserve path(pathcount2)
                                    used_ip(used_count) = cr_la
                                    path(pathcount2) = cr_la
                                    ' This is the same des_ip scan as at 107, but no_device is
                                    ' reset for each row.
                                    cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
                                    rs = cmd.ExecuteReader
                                    While rs.Read()
                                        no_device = False
                                        If rs(1) <> "" And rs(1) <> "UA" Then
                                            check_ip = rs(1)
                                            no_device = interfaceup_check(check_ip)
                                        End If
                                        If rs(1) = des_ip And no_device = True Then
                                            rs.Close()
                                            Call calculate_path()
                                            Exit Sub
                                        End If
                                    End While
                                    rs.Close()
                                    ' The count pass for new candidates uses the earlier filter
                                    ' with cr_la excluded, and it also skips anything already in
                                    ' used_ip so visited addresses are not pushed again.
                                    cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
                                    rs = cmd.ExecuteReader
                                    device_count = 0
                                    While rs.Read()
                                        no_device = False
                                        If rs(1) <> "" And rs(1) <> "UA" Then
                                            check_ip = rs(1)
                                            no_device = interfaceup_check(check_ip)
                                        End If
                                        If rs(1) <> cr_la And (rs(1) <> "UA" And rs(1) <> "") And StrComp(rs(1), "Unassigned", vbTextCompare) <> 0 And no_device = True Then
                                            existfl = False
                                            For k = 0 To UBound(used_ip)
                                                If rs(1) = used_ip(k) Then
                                                    existfl = True
                                                    Exit For
                                                End If
                                            Next
                                            If existfl = False Then
                                                device_count = device_count + 1
                                            End If
                                        End If
                                    End While
                                    rs.Close()
                                    If device_count > 0 Then
                                        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con) 'not optimized query.
                                        rs = cmd.ExecuteReader
                                        ' New candidates go above the existing stack. If IpAddress
                                        ' has UBound 2 and there are 2 new candidates, it grows to
                                        ' UBound 4, slots 3 and 4 are filled and curr_ip becomes
                                        ' 4, so the newest neighbour is explored next.
                                        Dim c1 As Integer = device_count + UBound(IpAddress)
                                        Dim IpAddress_count As Integer = UBound(IpAddress) + 1
                                        ReDim Preserve IpAddress(c1)
                                        While rs.Read
                                            no_device = False
                                            If rs(1) <> "" And rs(1) <> "UA" Then
                                                check_ip = rs(1)
                                                no_device = interfaceup_check(check_ip)
                                            End If
                                            If rs(1) <> cr_la And (rs(1) <> "UA" And rs(1) <> "") And StrComp(rs(1), "Unassigned", vbTextCompare) <> 0 And no_device = True Then
                                                existfl = False
                                                For k = 0 To UBound(used_ip)
                                                    If rs(1) = used_ip(k) Then
                                                        existfl = True
                                                        Exit For
                                                    End If
                                                Next
                                                If existfl = False Then
                                                    IpAddress(IpAddress_count) = rs(1)
                                                    IpAddress_count = IpAddress_count + 1
                                                End If
                                            End If
                                        End While
                                        rs.Close()
                                        curr_ip = IpAddress_count - 1
                                    Else
                                        ' When cr_la adds no new candidates, it is a dead end
                                        ' unless cr_la itself is the destination and is up.
                                        If device_count = 0 Then
                                            no_device = False
                                            check_ip = cr_la
                                            If check_ip <> "" And check_ip <> "UA" Then
                                                no_device = interfaceup_check(check_ip)
                                            End If
                                            If cr_la = des_ip And no_device = True Then
                                                Call calculate_path()
                                                Exit Sub
                                            Else
                                                ' Backtracks by popping the candidate just taken and
                                                ' cutting path to before it, which also drops the
                                                ' cr_la after it; [S,N,X,Y], with X at
                                                ' IpAddress(curr_ip) and Y as cr_la, becomes [S,N].
                                                Dim delete_ip As String
                                                delete_ip = IpAddress(curr_ip)
                                                curr_ip = curr_ip - 1
                                                For j = 0 To UBound(path)
                                                    If path(j) = delete_ip Then
                                                        ' At j = 0, j - 1 would be -1, so path is reset to
                                                        ' one empty slot instead.
                                                        If j = 0 Then
                                                            ReDim path(0)
                                                        Else
                                                            ReDim Preserve path(j - 1)
                                                        End If
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                Else
                                    ' When the link is rejected, the candidate is popped and the
                                    ' last path entry, which is that candidate, is dropped. If
                                    ' cr_la is empty, "UA" or "NA", nothing changes, so the next
                                    ' pass picks the same candidate, finds it in used_ip and
                                    ' removes it through 171.
                                    If cr_la <> "UA" And cr_la <> "" And cr_la <> "NA" Then
                                        curr_ip = curr_ip - 1
                                        Dim pathcount2 As Integer = UBound(path) - 1
                                        If pathcount2 < 0 Then
                                            ReDim path(0)
                                        Else
                                            ReDim Preserve path(pathcount2)
                                        End If
                                    End If
                                End If
                            End While
                            ' After a search that did not reach des_ip, the stack is cleared and
                            ' used_count moves to a fresh slot for the next source's address.
                            ReDim IpAddress(0)
                            used_count = used_count + 1
                        End If
                    End If
                End If
            Next
        End If
    End Sub
End Class
