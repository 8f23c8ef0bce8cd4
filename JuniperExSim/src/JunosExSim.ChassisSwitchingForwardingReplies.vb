' Builds the text replies for simulated chassis environment, chassis hardware, Ethernet switching,
' forwarding table and interface brief output for the device named by system_device, reading
' tables through the shared OleDb connection con. The two chassis replies look up the device's
' model through devmodel_info and dev_names and return fixed text for known models, or an empty
' string otherwise. The switching and interface replies walk the device's interface_details_pmt
' rows, giving one line or block per interface. The forwarding reply gathers routes for
' MPLS-enabled neighbour interfaces. It then fills the class-level stripaddarr with the device's
' own network addresses before calling fetchotheripsofthe_nexthopdev, and that order must be kept.
Imports System.Data.OleDb

Partial Public Class JunosExSim
    Inherits UserControl

    ''' <summary>
    ''' Looks up the model of system_device and returns a fixed environment table for it. J2320 and
    ''' J2350 share a short table, M10i gets the full power, temperature and fan listing, and any
    ''' other model gets an empty string. A device with no model row is treated as M10i.
    ''' </summary>
    Private Function functoret_chassisenvdet() As String
        Dim strtoret, strmodelname As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        strtoret = ""
        ' The join maps the device name to its model row through dev_names.dev_num, and column 2
        ' of the result is devmodel_name.
        cmd = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        rs = cmd.ExecuteReader()
        ' Only the first matching row is used. If none matches, the reply falls back to the M10i
        ' table.
        If rs.HasRows Then
            rs.Read()
            strmodelname = rs.Item(2)
        Else
            strmodelname = "M10i"
        End If
        rs.Close()
        ' The short table ends with the Fan row's status, with no measurement and no trailing line
        ' break.
        If strmodelname = "J2320" Or strmodelname = "J2350" Then
            strtoret = vbCrLf & "Class    Item              Status  Measurement" & vbCrLf &
                "Temp     Routing Engine    OK      40 degrees C / 104 degrees F" & vbCrLf &
                "Fan      Fan               OK      "
        ElseIf strmodelname = "M10i" Then
            ' Continuation rows are indented by the width of the class column, nine characters, so
            ' each item lines up under Item.
            strtoret = vbCrLf & "Class    Item                   Status  Measurement" & vbCrLf &
                "Power    Power Supply 0         OK      " & vbCrLf &
                Space(Len("Power    ")) & "Power Supply 1         OK      " & vbCrLf &
                Space(Len("Power    ")) & "Power Supply 2         Absent   " & vbCrLf &
                 Space(Len("Power    ")) & "Power Supply 3         Absent   " & vbCrLf &
                 "Temp     Intake                 OK      26 degrees C / 78 degrees F" & vbCrLf &
                 Space(9) & "FPC 0                  OK      27 degrees C / 80 degrees F" & vbCrLf &
                 Space(9) & "FPC 1                  OK      28 degrees C / 82 degrees F" & vbCrLf &
                 Space(9) & "Lower Power Supplies   OK      29 degrees C / 84 degrees F" & vbCrLf &
                 Space(9) & "Upper Power Supplies   OK      28 degrees C / 82 degrees F" & vbCrLf &
                 Space(9) & "CFEB Intake            OK      27 degrees C / 80 degrees F" & vbCrLf &
                 Space(9) & "CFEB Exhaust           OK      36 degrees C / 96 degrees F" & vbCrLf &
                 Space(9) & "Routing Engine 0       OK      31 degrees C / 87 degrees F" & vbCrLf &
                 Space(9) & "Routing Engine 1       OK      27 degrees C / 80 degrees F" & vbCrLf &
                 "Fans     Fan Tray 0 Fan 1       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 2       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 3       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 4       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 5       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 6       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 7       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 0 Fan 8       OK      Spinning at normal speed" & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 1       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 2       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 3       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 4       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 5       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 6       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 7       Absent   " & vbCrLf &
                 Space(9) & "Fan Tray 1 Fan 8       Absent   "

        End If
        Return strtoret
    End Function

    ''' <summary>
    ''' Returns a fixed hardware inventory for the device's model. The model comes from the same
    ''' lookup as the environment reply, with the same M10i default. Only J6350 and M10i have an
    ''' inventory, and any other model gives an empty string.
    ''' </summary>
    Private Function functoret_chassishardware() As String
        Dim strtoret, strmodel As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        strtoret = ""
        strmodel = ""
        cmd = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            strmodel = rs.Item(2)
        Else
            strmodel = "M10i"
        End If
        rs.Close()
        If strmodel = "J6350" Then
            strtoret = vbCrLf & "Hardware inventory:" & vbCrLf &
                "Item                     Version  Part number  Serial number         Description" & vbCrLf &
                "Chassis                  " & Space(22) & "JN1090E07ADB          JSR6350" & vbCrLf &
                "Midplane                 REV 03   710-014593   NP1265                " & vbCrLf &
                "System IO                REV 01   710-016210   NN9950                JX350 System IO " & vbCrLf &
                "Crypto Module            " & Space(44) & "Crypto Acceleration" & vbCrLf &
                "Routing Engine           REV 08   710-015273   NM6509                RE-J6350-3400" & vbCrLf &
                " ad0 248 MB  256MB CKS   " & Space(22) & "00102006C24A00000039  Compact" & vbCrLf &
                 "Flash" & vbCrLf &
                 "FPC0" & Space(65) & "FPC" & vbCrLf &
                 "   PIC 0                 " & Space(44) & " 4x GE Base PIC" & vbCrLf &
                 "FPC 1                    " & Space(44) & "FPC" & vbCrLf &
                 "   PIC 0                  " & Space(44) & " 2x T1" & vbCrLf &
                 "FPC 3                    " & Space(44) & "FPC" & vbCrLf &
                 "   PIC 0                  " & Space(44) & " 2x E1" & vbCrLf &
                 "FPC 6" & Space(64) & "FPC" & vbCrLf &
                 "   PIC 0" & Space(61) & " 4x FE" & vbCrLf &
                "Power Supply 0"
        ElseIf strmodel = "M10i" Then
            strtoret = vbCrLf & "Hardware inventory:" & vbCrLf &
                "Item              Version  Part number    Serial number   Description" & vbCrLf &
                "Chassis" & Space(18 - Len("Chassis")) & Space(24) & "19152           M10i" & vbCrLf &
                "Midplane" & vbCrLf &
                "Power Supply 0" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10738         DC" & vbCrLf &
                "Power Supply 1" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10745         DC" & vbCrLf &
                "HCM slot 0" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0374" & vbCrLf &
                "HCM slot 1" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0364" & vbCrLf &
                "Routing Engine 0  REV 01   740-008846" & Space(5) & "1000413124      RE-5.0" & vbCrLf &
                "Routing Engine 1  REV 01   740-008846" & Space(5) & "1000413128      RE-5.0" & vbCrLf &
                "CFEB slot 0" & Space(7) & "REV 05   710-008599" & Space(5) & "CA0153          Internet Processor IIv1" & vbCrLf &
                "CFEB slot 1       N/A      N/A            N/A             backup" & vbCrLf &
                "FPC 0" & Space(53) & "E-FPC" & vbCrLf &
                "  PIC 0" & Space(11) & "REV 03   750-005726" & Space(5) & "HK8844" & Space(10) & "1x OC-12 ATM-II, MM" & vbCrLf &
                "  PIC 1" & Space(11) & "REV 03   750-000611" & Space(5) & "AB8861          4x OC-3 SONET, MM" & vbCrLf &
                "  PIC 2" & Space(11) & "REV 02   750-002987" & Space(5) & "HB3841" & Space(10) & "1x OC-12 SONET, SMIR" & vbCrLf &
                "  PIC 3" & Space(11) & "REV 02   750-003037" & Space(5) & "HD4550" & Space(10) & "4x T1, RJ48" & vbCrLf &
                "FPC 1" & Space(53) & "E-FPC" & vbCrLf &
                "  PIC 0" & Space(11) & "REV 04   750-003343" & Space(5) & "HA7349" & Space(10) & "4x T3 ATM" & vbCrLf &
                "  PIC 1" & Space(11) & "REV 04   750-003036" & Space(5) & "HD0124" & Space(10) & "4x E1, RJ48" & vbCrLf &
                "  PIC 2" & Space(11) & "REV 01   750-002982" & Space(5) & "HC7606" & Space(10) & "1x Tunnel" & vbCrLf &
                "  PIC 3" & Space(11) & "REV 05   750-003845" & Space(5) & "HF7007" & Space(10) & "1x 800M Crypto"
        End If
        Return strtoret
    End Function

    ''' <summary>
    ''' Builds one switching line per interface of system_device. Each line holds the interface name
    ''' plus ".0", up or down from int_status, the first VLAN recorded for the interface or
    ''' "Default", and always "unblocked".
    ''' </summary>
    Private Function functoret_ethernetswitchdet() As String
        Dim strinterface, strstat, strvlanname, strtoret As String
        Dim intdevnum As Integer
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim boolintstat As Boolean
        ' The device number is needed because vlan_interfacedet_pmt is keyed by dev_ref rather
        ' than by device name. The LIKE pattern is system_device itself, and only the first row is
        ' read.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        rs = cmd.ExecuteReader()
        rs.Read()
        intdevnum = rs.Item("dev_num")
        rs.Close()
        strtoret = "Interface         State  VLAN members      Blocking" & vbCrLf
        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        rs = cmd.ExecuteReader()
        While rs.Read
            ' int_status is read as a Boolean: True shows "up" and False shows "down".
            boolintstat = rs.Item(1)
            strinterface = rs.Item(0) & ".0"
            If boolintstat = True Then
                strstat = "up"
            Else
                strstat = "down"
            End If

            ' cmd is reused for the per-interface VLAN query while rs goes on reading interface
            ' rows. The device number is written into the SQL text, and only the interface name is
            ' passed as a parameter.
            cmd = New OleDbCommand("select * from vlan_interfacedet_pmt where dev_ref=" + CStr(intdevnum) + " and int_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", rs.Item(0))
            Dim strocket As OleDbDataReader
            strocket = cmd.ExecuteReader()
            If strocket.HasRows Then
                strocket.Read()
                ' Column 1 of the first VLAN row is taken as the VLAN name, so further VLANs for
                ' the same interface are not listed.
                strvlanname = strocket.Item(1)
            Else
                strvlanname = "Default"
            End If
            strocket.Close()
            ' Interface and VLAN names of 18 characters or more get no padding. For example,
            ' "ge-0/0/1.0" has 10 characters and gets 8 spaces.
            ' "up" gets 5 spaces, keeping State 7 wide.
            strtoret = strtoret & strinterface & Space(Math.Max(0, 18 - Len(strinterface))) & strstat & Space(7 - Len(strstat)) & strvlanname & Space(Math.Max(0, 18 - Len(strvlanname))) & "unblocked" & vbCrLf
        End While
        rs.Close()
        Return strtoret
    End Function

    ''' <summary>
    ''' Builds the forwarding table. For each interface that has a neighbour and MPLS enabled, it
    ''' appends the rows returned by fetch_negipnetworkaddrdet. It then records the device's own
    ''' network addresses in stripaddarr and appends the text from fetchotheripsofthe_nexthopdev.
    ''' </summary>
    Private Function functoret_forwarding_table_det() As String
        Dim devinfo1, strdestroute, structaddofnext, structnextdev, structnextint, strtoret As String
        Dim structbtipaddstriped As String
        Dim strmaskprefix As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intdevnum As Integer
        strtoret = ""
        strdestroute = ""
        devinfo1 = ""
        ' stripaddarr and deviceinfoarr are class-level arrays. Resetting each to one empty slot
        ' keeps entries from an earlier call out of this reply.
        ReDim stripaddarr(0)
        ReDim deviceinfoarr(0)
        intdevnum = function_toretdevicenumber(system_device)
        strtoret = "Destination           Type  RtRef   Next hop              Type   Index  NhRef   Netif" & vbCrLf
        ' Rows whose next_dev is 'UA' are left out, so only interfaces with a neighbour are
        ' walked. The device number is concatenated into the SQL text.
        cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name,next_interface_ip from interface_details_pmt where dev_num=" & intdevnum & " and next_dev<>'UA'", con)
        Dim anympls As Boolean = False
        Dim anyplain As Boolean = False
        rs = cmd.ExecuteReader()
        While rs.Read
            strdestroute = rs.Item(0)
            structnextdev = rs.Item(1)
            structnextint = rs.Item(2)
            structaddofnext = rs.Item(3)
            ' MPLS is checked per local interface name on this device. The next device, its
            ' interface address and the local interface are then passed on to build the route
            ' text.
            If checkmplsenabledonthedevice(intdevnum, strdestroute) = True Then
                strtoret = strtoret & fetch_negipnetworkaddrdet(structnextdev, structaddofnext, strdestroute)
                anympls = True
            Else
                ' A row without MPLS is skipped, and earlier rows are kept.
                anyplain = True
            End If
        End While
        rs.Close()
        ' Neighbour rows none of which has MPLS give an empty reply.
        If anyplain And Not anympls Then strtoret = ""
        ' The header alone is not empty, so with no neighbour rows the address pass still runs.
        If strtoret <> "" Then
            ' The same 'UA' rule applies to addresses: only interfaces with an IP add a network
            ' address.
            cmd = New OleDbCommand("select interface_ip,interface_mask from interface_details_pmt where dev_num=" & intdevnum & " and interface_ip<>'UA'", con)
            rs = cmd.ExecuteReader()
            While rs.Read
                structbtipaddstriped = rs.Item(0)
                strmaskprefix = rs.Item(1)

                ' The stored mask is turned into a prefix, and subnetanding combines it with the
                ' interface address to give the network address kept in stripaddarr.
                strmaskprefix = destntion_prefix_calculation(strmaskprefix)
                structbtipaddstriped = subnetanding(structbtipaddstriped, strmaskprefix)
                ' Each address goes into the current last slot, and the array then grows by one,
                ' so the last slot is always empty. With two addresses, slots 0 and 1 hold them
                ' and UBound is 2.
                stripaddarr(UBound(stripaddarr)) = structbtipaddstriped
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
            End While
            rs.Close()
            ' Called only after stripaddarr has been filled for this device. When strtoret is
            ' empty this step is skipped, and devinfo1 stays empty.
            devinfo1 = fetchotheripsofthe_nexthopdev()
        End If
        Return strtoret & devinfo1
    End Function

    ''' <summary>
    ''' Builds a two-line block per interface of system_device. The first line gives the name, the
    ''' enabled state and the link state. The second is a link-level line: PPP, MTU 4474 and
    ''' Internal clocking are the same for every interface, while the mode comes from the name
    ''' prefix and the speed from fndspeedofinterfacetype.
    ''' </summary>
    Private Function functoret_interfacebrief_det() As String
        Dim strtoret, strintstat, strlinkstat, stradintname, strintencap, strintnametostore As String
        Dim strarr() As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        strtoret = ""
        strintstat = ""
        strlinkstat = ""
        strintnametostore = ""
        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        rs = cmd.ExecuteReader()
        While rs.Read
            stradintname = rs.Item(0)
            strintnametostore = ""
            strintencap = fndspeedofinterfacetype(stradintname)
            ' Unless the speed is "unassigned", "bps" is appended. The prefix branches below may
            ' strip or replace it.
            If strintencap <> "unassigned" Then strintencap = strintencap & "bps"
            ' Names without "-" skip the type mapping, and only "Ethernet0" gets a type of its
            ' own. strintnametostore is reset per row, so an unmatched name or prefix shows no
            ' type.
            strarr = Split(stradintname, "-")
            If UBound(strarr) > 0 Then
                strarr(0) = Trim(strarr(0))
                If strarr(0) = "so" Then
                    strintnametostore = "SONET"
                    ' Removes the three characters of the "bps" just added, so SONET speeds show
                    ' without the unit.
                    If strintencap <> "unassigned" Then strintencap = Microsoft.VisualBasic.Left(strintencap, Len(strintencap) - 3)
                ElseIf strarr(0) = "se" Then
                    strintnametostore = "SERIAL"
                ElseIf strarr(0) = "t1" Then
                    strintnametostore = "T1"
                    ' T1 and E1 interfaces show the line type in place of any speed.
                    strintencap = "T1"
                ElseIf strarr(0) = "e1" Then
                    strintnametostore = "E1"
                    strintencap = "E1"
                ElseIf strarr(0) = "t3" Then
                    strintnametostore = "T3"
                ElseIf strarr(0) = "fe" Then
                    strintnametostore = "FAST ETHERNET"
                ElseIf strarr(0) = "ge" Then
                    strintnametostore = "GIGABIT ETHERNET"
                End If
            ElseIf stradintname = "Ethernet0" Then
                strintnametostore = "ETHERNET"
            End If
            ' rs.Item(1) is int_status. The state words are set only in these branches and are not
            ' reset for each row.
            If rs.Item(1) = True Then
                strintstat = "Enabled"
                strlinkstat = "up"
            ElseIf rs.Item(1) = False Then
                strintstat = "Disabled"
                strlinkstat = "down"
            End If
            ' Each block starts with two line breaks. The reply therefore opens with two empty
            ' lines, and consecutive blocks are separated by one blank line.
            strtoret = strtoret & vbCrLf & vbCrLf & "Physical interface: " & stradintname & ", " & strintstat & ", Physical link is " & strlinkstat & vbCrLf & "Link-level type: PPP, MTU: 4474, Clocking: Internal, " & strintnametostore & " mode, Speed: " & strintencap
        End While
        rs.Close()
        Return strtoret
    End Function

End Class
