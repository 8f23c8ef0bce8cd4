' Builds the text replies for interface detail, switch interface detail, LDP neighbor, local AS,
' MPLS interface, OSPF database and PoE queries for the device named by system_device. Each
' function turns that name into a dev_num through dev_names, reads rows over the shared OleDb
' connection con, and merges them with fixed text into fixed-width output. The interface functions
' take the interface name from commands(2), and the PoE function also reads and writes the class
' fields guard_band and poemanage and checks device_cat. Each reader is closed before the next
' command runs on con, and con must already be open. Option Strict Off permits the late-bound
' conversions of reader values to String, Boolean and Integer used throughout.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class JunosExSim
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns a multi-line interface status block whose layout depends on the interface prefix;
    ''' only the state, link status, speed and addresses come from the database, and the rest is
    ''' fixed text.
    ''' </summary>
    Private Function functoret_interfaces_det() As String
        'Function to display the detailed status of the interface
        Dim interface_ip As String = ""
        Dim interface_state As String = ""
        Dim dest_addr As String = ""
        Dim local_addr As String = ""
        Dim int_status As String = "'"
        Dim display_string As String = ""

        Dim speed As String = ""
        Dim model As String = ""
        Dim interfacename As String
        Dim interface_type() As String

        ' The prefix before the first hyphen selects the layout, so "fe-0/0/1" gives "fe"; a name
        ' without a hyphen keeps the whole name as element 0, untrimmed.
        interfacename = commands(2)
        interface_type = Split(interfacename, "-")
        If UBound(interface_type) > 0 Then interface_type(0) = Trim(interface_type(0))

        ' The "so" layout already places the speed in its own sentence, so only other prefixes
        ' with an assigned speed get "bps" appended.
        speed = fndspeedofinterfacetype(interfacename)

        If speed <> "unassigned" And interface_type(0) <> "so" Then speed = speed & "bps"
        model = ""
        Dim dms_cmd As OleDbCommand
        ' The model name is read only so that "ge" interfaces can be limited to two models; if the
        ' device has no model row, model stays empty and the "ge" branch cannot match.
        dms_cmd = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name = ?", con)
        dms_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        Dim dms_reader As OleDbDataReader = dms_cmd.ExecuteReader()
        If (dms_reader.HasRows = True) Then

            dms_reader.Read()
            model = dms_reader(2)
        End If
        dms_reader.Close()


        ' One row gives the local address, the up/down flag and the peer address; with no matching
        ' row, the state text and both addresses stay empty in the output.
        dms_cmd = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name = ? and interface_details_pmt.interface_name = ?", con)
        dms_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dms_cmd.Parameters.AddWithValue("@interface_name", interfacename)
        dms_reader = dms_cmd.ExecuteReader()
        If (dms_reader.HasRows = True) Then
            dms_reader.Read()

            interface_ip = dms_reader(0)
            dest_addr = dms_reader(2)

            ' The stored Boolean drives both the administrative text ("Enabled"/"Disabled") and
            ' the physical link text ("up"/"down"), so the two always agree.
            If dms_reader(1) = True Then
                interface_state = "Enabled"

                int_status = "up"
            ElseIf dms_reader(1) = False Then
                interface_state = "Disabled"
                int_status = "down"
            End If


        End If
        dms_reader.Close()
        ' Any prefix not handled below, including "ge" on other models, leaves display_string
        ' empty, and the caller receives "".
        If interface_type(0) = "fe" Then
            display_string = "Physical interface: " & interfacename & ", " & interface_state & ", Physical link is " & int_status & vbCrLf & _
                "Interface index: 128, SNMP ifIndex: 22" & vbCrLf & _
                "Link-level type: Ethernet, MTU: 1514, Speed: " & speed & ", Loopback: Disabled, Source filtering: Disabled, Flow control: Enabled" & vbCrLf & _
                "Device flags   : Present Running" & vbCrLf & _
                "Interface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & _
                "CoS queues     : 4 supported, 4 maximum usable queues" & vbCrLf & _
                "Current address: 00:05:85:02:38:00, Hardware address: 00:05:85:02:38:00" & vbCrLf & _
                "Last flapped   : 2006-01-20 14:50:58 PST (2w4d 00:44 ago)" & vbCrLf & _
                "Input rate     : 0 bps (0 pps)" & vbCrLf & _
                "Output rate    : 0 bps (0 pps)" & vbCrLf & _
                "Active alarms  : None" & vbCrLf & _
                "Active defects : None" & vbCrLf & _
                "Logical interface " & interfacename & ".0 (Index 66) (SNMP ifIndex 198)" & vbCrLf & _
                "Flags: SNMP-Traps Encapsulation: ENET2" & vbCrLf & _
                "Protocol inet, MTU: 1500" & vbCrLf & _
                "Flags: None" & vbCrLf & _
                "Addresses, Flags: Is-Preferred Is-Primary" & vbCrLf & _
                "Destination: " & dest_addr & " , Local: " & interface_ip & " , Broadcast: 10.10.10.255"

        ElseIf interface_type(0) = "ge" And (model = "M7i" Or model = "M10i") Then
            ' The "ge" text reports no IP addresses, so interface_ip and dest_addr are read but
            ' not shown for this layout.
            display_string = "Physical interface:" & interfacename & ", " & interface_state & ", Physical link is " & int_status & vbCrLf & _
                             "Interface index : 167, SNMP ifIndex: 35" & vbCrLf & _
                             "Link-level type : 52, MTU: 1522, Speed: " & speed & ", Loopback: Disabled," & vbCrLf & _
                             "Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & _
                             "Remote fault    : Online" & vbCrLf & _
                             "Device flags    : Present RunningInterface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & _
                             "CoS queues      : 4 supported, 4 maximum usable queues" & vbCrLf & _
                             "Current address : 00:05:85:4a:e9:7c, Hardware address : 00:05:85:4a:e9:7c" & vbCrLf & _
                             "Last flapped    : 2006-08-10 17:25:10 PDT (00:01:08 ago)" & vbCrLf & _
                             "Input rate      : 0 bps (0 pps)" & vbCrLf & _
                             "Output rate     : 0 bps (0 pps" & vbCrLf & _
                             "Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & _
                             "Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & _
                             "Active alarms  : None" & vbCrLf & _
                             "Active defects : None" & vbCrLf & _
                             "Logical interface " & interfacename & ".0 (Index 72) (SNMP ifIndex 69) " & vbCrLf & _
                             "  Flags: SNMP-Traps 0x4000VLAN-Tag [ 0x8100.512 0x8100.513 ] In(pop-swap 0x8100.530) Out(swap-push 0x8100.512 0x8100.513)" & vbCrLf & _
                             "Encapsulation : VLAN-CCC" & vbCrLf & _
                             "Input packets : 0 " & vbCrLf & _
                             "Output packets: 0 Protocol ccc, MTU: 1522 Flags: Is-Primary "
        ElseIf interface_type(0) = "so" Then
            ' The SONET layout contains the speed without the "bps" suffix, because of the
            ' exclusion above.
            display_string = "Physical interface:" & interfacename & ", " & interface_state & ", Physical link is " & int_status & vbCrLf & _
                   "  Interface index: xxx, SNMP ifIndex: xx" & vbCrLf & _
                   "  Link-level type: PPP, MTU: 4474, Clocking: Internal, SDH mode, Speed: " & speed & "," & vbCrLf & _
                   "  Loopback: None, FCS: 16, Payload scrambler: Enabled" & vbCrLf & _
                   "  Device flags   : Present Running" & vbCrLf & _
                   "  Interface flags: Point-To-Point " & vbCrLf & _
                   "  Logical interface " & interfacename & ".0 (Index xx) (SNMP ifIndex xx) " & _
                   " Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & _
                   "    Protocol inet, MTU: 4470" & vbCrLf & _
                   "      Destination: " & dest_addr & ", Local: " & interface_ip & ", Broadcast: 10.0.12.3" & vbCrLf & _
                   "    Protocol iso, MTU: 4470" & vbCrLf & _
                   Space(6) & "Flags: Protocol-Down" & vbCrLf & _
                   "    Protocol mpls, MTU: 4458" & vbCrLf & _
                   Space(6) & "Flags: Protocol-Down, Is-Primary" & vbCrLf & vbCrLf & _
                   "Output omitted for brevity"
        ElseIf interface_type(0) = "se" Then
            ' Only the serial layout labels the value "Maximum speed".
            display_string = "Physical interface: " & interfacename & ", " & interface_state & ", Physical link is " & int_status & vbCrLf & _
                                "  Interface index: 144, SNMP ifIndex: 41  Type: Serial, Link-level type: PPP, MTU: 1504, Maximum speed: " & speed & vbCrLf & _
                                "  Device flags   : Present Running" & vbCrLf & _
                                "  Interface flags: Point-To-Point Internal: 0x4000" & vbCrLf & _
                                "  Link flags     : Keepalives" & vbCrLf & _
                                "  Logical interface " & interfacename & ".0 (Index 71) (SNMP ifIndex 45) " & vbCrLf & _
                                "    Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & _
                                "    Protocol inet, MTU: 1500" & vbCrLf & _
                                "        Destination: " & dest_addr & ", Local: " & interface_ip & ", Broadcast: 12.0.0.3" & vbCrLf & vbCrLf & _
                                "Output omitted for brevity"
        ElseIf interface_type(0) = "t1" Then
            ' T1 and E1 layouts print a fixed speed word and ignore the looked-up speed.
            display_string = "Physical interface:" & interfacename & ", " & interface_state & ", Physical link is " & int_status & vbCrLf & _
                             "  Interface index: 149, SNMP ifIndex: 45" & vbCrLf & _
                             "  Link-level type: PPP, MTU: 1504, Clocking: Internal, Speed: T1," & vbCrLf & _
                             "  Loopback: None, FCS: 16, Framing: ESF" & vbCrLf & _
                             "  Device flags   : Present Running  Interface flags: Point-To-Point " & vbCrLf & _
                             "  Logical interface " & interfacename & ".0 (Index 66) (SNMP ifIndex 51)" & vbCrLf & _
                             "    Flags: Hardware-Down Point-To-Point SNMP-Traps Encapsulation: PPP" & vbCrLf & _
                             "  Protocol inet, MTU: 1500" & vbCrLf & _
                             "    Destination: " & dest_addr & ", Local: " & interface_ip & ", Broadcast: 1.1.1.255" & vbCrLf & vbCrLf & _
                             "Output omitted for brevity"
        ElseIf interface_type(0) = "e1" Then
            ' The E1 layout shows Frame-Relay as its link-level type.
            display_string = "Physical interface:" & interfacename & ", " & interface_state & ", Physical link is " & int_status & vbCrLf & _
                "  Interface index: 146, SNMP ifIndex: 37" & vbCrLf & _
                "  Link-level type: Frame-Relay, MTU: 1504, Clocking: Internal, Speed: E1," & vbCrLf & _
                "  Loopback: None, FCS: 16, Framing: G704" & vbCrLf & _
                "  Device flags   : Present Running" & vbCrLf & _
                "  Interface flags: Link-Layer-Down Point-To-Point SNMP-Traps 16384" & vbCrLf & _
                "  Logical interface " & interfacename & ".0 (Index 72) (SNMP ifIndex 32) " & vbCrLf & _
                "  Protocol inet, MTU: 1500" & vbCrLf & _
                "    Destination: " & dest_addr & ", Local: " & interface_ip & ", Broadcast: 10.1.3.255" & vbCrLf & vbCrLf & _
                "Output omitted for brevity"
        End If

        ' Assigning to the function name sets the return value, so an unmatched prefix returns the
        ' empty string set at the start.
        functoret_interfaces_det = display_string
    End Function
    ''' <summary>
    ''' Collects the interface address and the switch MAC and hands both to functodisp_intdet, which
    ''' produces the final text; a missing interface or MAC row passes an empty string.
    ''' </summary>
    Private Function functoret_interfaces_det_forswitch() As String
        'Function to display the detailed status of the interface
        Dim interface_ip As String = ""
        Dim dms_cmd As OleDbCommand
        Dim dms_reader As OleDbDataReader
        Dim device_num As Integer
        Dim device_mac_addr As String = ""
        ' LIKE with a parameter matches the name exactly unless it contains wildcard characters;
        ' the first matching row supplies the device number, so the device must exist in
        ' dev_names.
        dms_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dms_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dms_reader = dms_cmd.ExecuteReader
        dms_reader.Read()
        device_num = dms_reader("dev_num")
        dms_reader.Close()

        ' device_num is an Integer, so joining it into the SQL text adds only digits; the
        ' interface name is still passed as a parameter.
        dms_cmd = New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & device_num & " and interface_name = ?", con)
        dms_cmd.Parameters.AddWithValue("@interface_name", If(commands(2), ""))
        dms_reader = dms_cmd.ExecuteReader()
        If dms_reader.HasRows = True Then

            dms_reader.Read()
            interface_ip = dms_reader(0)
        End If
        dms_reader.Close()
        ' The MAC table is keyed by device name rather than dev_num.
        dms_cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name = ?", con)
        dms_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dms_reader = dms_cmd.ExecuteReader()
        If dms_reader.HasRows = True Then
            dms_reader.Read()
            device_mac_addr = dms_reader(0)
        End If
        dms_reader.Close()
        Dim ret_string As String
        ret_string = functodisp_intdet(interface_ip, device_mac_addr)
        Return ret_string
    End Function
    ''' <summary>
    ''' Lists LDP neighbors as fixed-width rows: an interface qualifies only when MPLS is enabled on
    ''' both the local interface and the neighbor's interface at the other end.
    ''' </summary>
    Private Function functoret_ldpneighbordet() As String
        ' The Function used to fetch the parametrs for ldp neighbor details
        Dim dms_cmd As OleDbCommand
        Dim dms_reader As OleDbDataReader
        Dim active_interface As String
        Dim neighbor_device As String
        Dim neighbor_address As String
        Dim neighbor_interface As String
        Dim neigh_loop_back_addr As String = ""
        Dim devicenumber_cd As Integer
        Dim output_string As String = ""
        Dim local_string As String = ""
        Dim neigh_dev_num As Integer
        Dim device_table As String = ""
        ' Returns the dev_num used both to select the local interfaces and for the local MPLS
        ' check.
        devicenumber_cd = function_toretdevicenumber(system_device)
        ' The header is kept only if at least one neighbor row is produced.
        device_table = "Address           Interface   Label space ID    Hold time" & vbCrLf

        ' Columns are read by position (0 interface, 4 neighbor device, 5 neighbor interface, 6
        ' neighbor address), so the select * depends on the table's column order.
        dms_cmd = New OleDbCommand("select * from interface_details_pmt where dev_num=" & devicenumber_cd, con)
        dms_reader = dms_cmd.ExecuteReader()
        While dms_reader.Read()
            active_interface = dms_reader(0)
            ' The local MPLS check comes first, so neighbor columns and the loopback lookup are
            ' read only for MPLS interfaces.
            If (checkmplsenabledonthedevice(devicenumber_cd, active_interface)) Then
                neighbor_device = dms_reader(4)
                neigh_loop_back_addr = fetch_loopbackaddressofthe_negdevice(neighbor_device)
                ' A neighbor without a loopback address shows "UA" padded to the 18-character
                ' column, so the hold-time dash stays aligned.
                If neigh_loop_back_addr = "" Then neigh_loop_back_addr = "UA                "

                neighbor_interface = dms_reader(5)
                neighbor_address = dms_reader(6)
                neigh_dev_num = function_toretdevicenumber(neighbor_device)
                ' Requiring MPLS on the neighbor's interface as well means a one-sided
                ' configuration produces no row.
                If (checkmplsenabledonthedevice(neigh_dev_num, neighbor_interface)) Then
                    local_string = output_string & neighbor_address & Space(18 - Len(neighbor_address)) & active_interface & Space(12 - Len(active_interface)) & neigh_loop_back_addr & Space(18 - Len(neigh_loop_back_addr)) & "-" & vbCrLf
                    output_string = local_string
                End If
            End If
        End While
        dms_reader.Close()
        ' With no qualifying neighbor, the header is dropped too and the function returns "", not
        ' a header-only table.
        If output_string <> "" Then
            device_table = device_table & output_string
        Else
            device_table = ""
        End If
        Return device_table
    End Function
    ''' <summary>
    ''' Returns the device's AS number from the first BGP_details_pmt row, or 0 when the device has
    ''' no row, because localas keeps its default.
    ''' </summary>
    Private Function functoret_localas(ByVal dev_num As Integer) As Int64
        Dim localas As Int64
        Dim numb_cmd As OleDbCommand
        Dim numb_reader As OleDbDataReader
        numb_cmd = New OleDbCommand("select as_number from BGP_details_pmt where dev_num=" & dev_num, con)
        numb_reader = numb_cmd.ExecuteReader()
        If numb_reader.HasRows = True Then
            numb_reader.Read()
            ' The Object value is converted to Int64 at run time under Option Strict Off.
            localas = numb_reader("as_number")
        End If
        numb_reader.Close()
        Return localas
    End Function
    ''' <summary>
    ''' Builds the MPLS interface table: each row whose columns 2 and 3 are both True is listed as
    ''' "up" with no administrative groups.
    ''' </summary>
    Private Function functoret_mplsintdet() As String
        'This function is used to fetch the mpls interface details
        Dim RetValue As String
        Dim interfacename As String = ""
        Dim state As Boolean
        Dim mpls_state As Boolean
        Dim dev_num As Integer
        Dim dev_cmd As OleDbCommand
        Dim dev_reader As OleDbDataReader
        dev_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dev_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dev_reader = dev_cmd.ExecuteReader
        ' If the device name is not found, dev_num stays 0 and the next query looks for rows under
        ' dev_num 0.
        If dev_reader.HasRows = True Then
            dev_reader.Read()
            dev_num = dev_reader(0)
        End If
        dev_reader.Close()
        ' Rows are read by position: column 0 is the interface name, 2 the interface state and 3
        ' the MPLS state.
        dev_cmd = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & dev_num, con)
        dev_reader = dev_cmd.ExecuteReader()
        If dev_reader.HasRows = True Then
            RetValue = "Interface      State  Administrative groups"
            While dev_reader.Read
                interfacename = dev_reader(0)
                state = dev_reader(2)
                mpls_state = dev_reader(3)
                ' Rows with either flag False are skipped, so a device with MPLS rows but none
                ' active returns only the header line.
                If state = True And mpls_state = True Then
                    RetValue = RetValue & vbCrLf & interfacename & Space(15 - Len(interfacename)) & "up" & Space(5) & "<none>"
                End If
            End While
        Else
            ' This text appears only when the device has no MPLS_det_pmt rows at all.
            RetValue = "MPLS not configured"
        End If
        dev_reader.Close()
        Return RetValue
    End Function
    ''' <summary>
    ''' Builds the OSPF link-state database text, starting a new area header each time an
    ''' interface's assigned area differs from the one before it.
    ''' </summary>
    Private Function functoret_ospfdatabase_det() As String
        ' function to fetch ospf databse details
        Dim output_string As String = ""
        Dim interface_ip As String = "0.0.0.0"
        Dim dms_cmd As OleDbCommand
        Dim dms_reader As OleDbDataReader
        Dim i As Integer
        Dim j As Integer
        Dim old_area As Integer = -1
        dms_cmd = New OleDbCommand("select distinct area_num from area_pmt inner join dev_names on dev_names.dev_num =area_pmt.dev_num where dev_names.dev_name = ?", con)
        dms_cmd.Parameters.AddWithValue("@dev_name", system_device)
        dms_reader = dms_cmd.ExecuteReader
        i = 0
        ' The array grows by one after each read, so it always ends with one unused zero slot;
        ' areas 0 and 1 give {0, 1, 0}.
        Dim Area(0) As Integer
        While dms_reader.Read
            Area(i) = dms_reader(0)
            i = i + 1
            ReDim Preserve Area(UBound(Area) + 1)
        End While
        dms_reader.Close()
        ' Only interfaces marked with protocol 'o' and with an address other than 'UA' are listed.
        dms_cmd = New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? and interface_details_pmt.interface_protocol = 'o' and interface_details_pmt.interface_ip<> 'UA' ", con)
        dms_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))

        dms_reader = dms_cmd.ExecuteReader
        i = 0
        While dms_reader.Read
            interface_ip = dms_reader(0)
            ' The i-th OSPF interface row is shown under the i-th distinct area, so query order
            ' pairs interfaces with areas. Interfaces beyond the areas found get slots holding 0
            ' and print as area 0.0.0.0.
            If i > UBound(Area) Then ReDim Preserve Area(i)
            ' old_area starts at -1, so the first interface always opens an area header; following
            ' interfaces in the same area are appended under it.
            If Area(i) <> old_area Then
                output_string = output_string & vbCrLf & "OSPF link state database, Area 0.0.0." & Area(i) & vbCrLf & "Type      ID                    Adv Rtr               Seq            Age   Opt   Cksum   Len" & vbCrLf & "Router    *" & interface_ip & Space(22 - Len(interface_ip) - 1) & interface_ip & Space(22 - Len(interface_ip)) & "0x80000002     215   0x20  0xfeec  28" & vbCrLf
            Else
                output_string = output_string & "Router    *" & interface_ip & Space(22 - Len(interface_ip) - 1) & interface_ip & Space(22 - Len(interface_ip)) & "0x80000002     215   0x20  0xfeec  28"
            End If
            old_area = Area(i)
            i = i + 1
        End While
        dms_reader.Close()
        Return output_string
    End Function
    ''' <summary>
    ''' Builds the PoE configuration block from per-interface rows and a device-wide
    ''' guard-band/management row, and returns it only for the three listed device categories.
    ''' </summary>
    Private Function functoret_poedet() As String
        'Function used  to display the details of the poer
        Dim poeinterface As String = ""
        Dim poemaxpow As String = ""
        Dim poeret_string As String = ""
        Dim gb As Integer
        Dim dev_cmd As OleDbCommand
        Dim dev_reader As OleDbDataReader
        Dim dev_num As Integer

        Dim local_string As String
        Dim gbandmanag As Object
        Dim int_stat As String
        Dim ret_string As String
        dev_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dev_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dev_reader = dev_cmd.ExecuteReader()
        dev_reader.Read()
        ' The first row matching the name gives dev_num, so the device must be present in
        ' dev_names.
        dev_num = dev_reader("dev_num")
        dev_reader.Close()
        dev_cmd = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & dev_num, con)
        dev_reader = dev_cmd.ExecuteReader()
        While dev_reader.Read()
            ' Columns by position: 0 interface name, 1 enabled flag, 2 maximum power, 3 priority;
            ' a stored priority of "UA" is shown as "low".
            poeinterface = dev_reader(3)
            If poeinterface = "UA" Then
                poeinterface = "low"
            End If


            If dev_reader(1) = True Then
                int_stat = "enable"
            Else
                int_stat = "disable"
            End If 'status print
            ' Each interface adds a brace block indented 10 spaces, with its three settings
            ' indented 15.
            poeret_string = poeret_string & Space(10) & " interface " & dev_reader(0) & "{" & vbCrLf & Space(15) & "int_status = " & int_stat & vbCrLf & Space(15) & "maximum-power = " & dev_reader(2) & vbCrLf & Space(15) & "priority = " & poeinterface & vbCrLf & Space(10) & "}" & vbCrLf
        End While
        dev_reader.Close()
        ' This table is keyed by dev_ref rather than dev_num.
        dev_cmd = New OleDbCommand("select * from poe_details_pmt where dev_ref=" & dev_num, con)
        dev_reader = dev_cmd.ExecuteReader()
        If dev_reader.HasRows Then
            dev_reader.Read()
            ' The values go into class-level fields, so when the device has no row, the values
            ' from an earlier call remain and are used below.
            guard_band = dev_reader(0)
            poemanage = dev_reader(1)

        End If
        dev_reader.Close()
        gb = guard_band
        gbandmanag = poemanage

        ' An empty management value is shown as "class".
        If gbandmanag = "" Then gbandmanag = "class"

        ' A guard band of 0 is shown as "unassigned"; any other value is shown as the number.
        If gb = 0 Then
            poemaxpow = "unassigned"
        Else
            poemaxpow = gb
        End If
        ' Only these three category strings produce output; the interface blocks go after the
        ' guard-band and management lines inside the outer "poe{ }" block.
        If (device_cat = "EX2200-24P-4G" Or device_cat = "EX3200-24P" Or device_cat = "EX3200-24T") Then

            ret_string = "      poe{" & vbCrLf & Space(10) & "guard-band = " & poemaxpow & vbCrLf & Space(10) & "management = " & gbandmanag & vbCrLf & poeret_string & vbCrLf & Space(5) & "}"
            functoret_poedet = ret_string
            Exit Function
        End If
    End Function

End Class
