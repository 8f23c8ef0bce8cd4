''' <summary>
''' Operational-mode commands typed at the prompt of the sample lab's devices (lab1: R1 M10i and
''' R2 M7i routers, SW1 EX3200-24T switch), each answer checked for the lab's values.
''' </summary>
Public Class OperationalTests

    <Fact>
    Public Sub RouterSystemInterfacesChassisAndConfiguration()
        Using c = SimConsole.OnLab()
            ' Run returns only the text the console added for this line, so each assertion sees
            ' that command's answer alone and not earlier output.
            Dim a = c.Run("show version brief")
            Assert.Contains("System R1", a) : Assert.Contains("model: M10i", a)
            Assert.Contains("CLI screen length set to 60", c.Run("show cli"))
            ' R1 shows 0 users before any telnet; after telnet R2, R2 shows 1 user.
            Assert.Contains("0 users", c.Run("show system users"))
            a = c.Run("show interfaces terse")
            Assert.Contains("ge-0/0/1     up      up     inet    10.0.13.1", a) : Assert.Contains("lo0          up      up     inet    1.1.1.1", a)
            Assert.Contains("Physical interface: ge-0/0/1, Enabled, Physical link is up" & vbCrLf & "Link-level type: PPP, MTU: 4474, Clocking: Internal, GIGABIT ETHERNET mode, Speed: 100mbps", c.Run("show interfaces brief"))
            ' The single-interface answer writes "Physical interface:" with no space, unlike the
            ' brief answer above, so each check matches its own format.
            a = c.Run("show interfaces ge-0/0/1")
            Assert.Contains("Physical interface:ge-0/0/1, Enabled, Physical link is up", a) : Assert.Contains("Speed: 100mbps", a)
            Assert.Contains("Power Supply 0         OK", c.Run("show chassis environment"))
            Assert.Contains("19152           M10i", c.Run("show chassis hardware"))
            a = c.Run("show configuration")
            Assert.Contains("address = 10.0.13.1/24", a) : Assert.Contains("autonomous-system 65001", a) : Assert.Contains("neighbor 10.0.13.3", a)
        End Using
    End Sub

    <Fact>
    Public Sub RouterOspfRipStaticForwardingMplsAndLdp()
        Using c = SimConsole.OnLab()
            Assert.Contains("lo0         PtToPt    0.0.0.0", c.Run("show ospf interface"))
            ' The neighbour ID is SW1's highest address.
            Assert.Contains("10.0.12.2         ge-0/0/0    Full   10.0.23.2", c.Run("show ospf neighbor"))
            Dim a = c.Run("show ospf database")
            Assert.Contains("Area 0.0.0.0", a) : Assert.Contains("Router    *1.1.1.1", a)
            Assert.Contains("ge-0/0/1    Up     10.0.13.1         10.0.13.3             bcast", c.Run("show rip neighbor"))
            Assert.Contains("10.0.23.0         255.255.255.0     10.0.12.2         static  ge-0/0/0", c.Run("show routing-options static route"))
            a = c.Run("show route forwarding-table")
            ' A regular expression is used because one column is matched with \d+ and the spacing
            ' with " +", so that number and the widths are not pinned.
            Assert.Matches("3\.3\.3\.3 +user  - +10\.0\.13\.3 +ucast  \d+ +- +ge-0/0/1", a)
            Assert.Contains("ge-0/0/1       up     <none>", c.Run("show mpls interface"))
            Assert.Contains("10.0.13.3         ge-0/0/1    3.3.3.3", c.Run("show ldp neighbor"))
        End Using
    End Sub

    <Fact>
    Public Sub RouterBgpAndClearBgp()
        Using c = SimConsole.OnLab()
            Dim a = c.Run("show bgp group")
            Assert.Contains("Group Type: external Local AS: 65001", a) : Assert.Contains("Name: ext", a)
            Assert.Contains("10.0.13.3         65002", c.Run("show bgp summary"))
            a = c.Run("show bgp neighbor")
            Assert.Contains("Peer: 10.0.13.3 AS 65002 Local: 10.0.13.1 AS 65001", a) : Assert.Contains("Local Interface: ge-0/0/1.0", a)
            ' The two clears act in order on the same session: clearing the table keeps the group
            ' but sets its local AS to 0, and clearing the neighbour then leaves no groups or
            ' peers.
            c.Run("clear bgp table")
            Assert.Contains("Local AS: 0", c.Run("show bgp group"))
            c.Run("clear bgp neighbor")
            Assert.Contains("Groups: 0 Peers: 0", c.Run("show bgp summary"))
        End Using
    End Sub

    <Fact>
    Public Sub ConsoleStaysTypeableAfterLongAnswers()
        Using c = SimConsole.OnLab()
            For i As Integer = 1 To 4
                ' Four configuration listings in a row, after which the next command must still be
                ' typed and answered normally.
                c.Run("show configuration")
            Next
            Assert.Contains("model: M10i", c.Run("show version"))
        End Using
    End Sub

    <Fact>
    Public Sub PingRunsUntilCtrlCAndFailsWhereNoPathLeads()
        Using c = SimConsole.OnLab()
            ' Ping keeps answering until Ctrl+C; Run returns once the keys are handled, so the
            ' answer so far ends with the first reply, seq 0.
            Assert.EndsWith("64 bytes from 10.0.12.2 :  icmp_seq=0 ttl=253 time=1.028 ms" & vbCrLf, c.Run("ping 10.0.12.2"))
            ' "^c" is Ctrl+C in SendKeys notation: it stops the ping and a fresh R1 prompt
            ' follows.
            c.Type("^c")
            Assert.EndsWith(vbCrLf & "user@R1>", c.Text)
            ' By name the first address of R2 that a path reaches answers.
            Assert.Contains("64 bytes from 10.0.13.3", c.Run("ping R2"))
            c.Type("^c")
            ' An address no path leads to fails at once and the prompt comes back, so no Ctrl+C is
            ' needed; an unknown name such as R9 fails the same way.
            Assert.EndsWith("Trying 10.9.9.9" & vbCrLf & "% Destination unreachable; gateway or host down" & vbCrLf & "user@R1>", c.Run("ping 10.9.9.9"))
            Assert.Contains("Trying R9" & vbCrLf & "% Destination unreachable", c.Run("ping R9"))
            ' A malformed address is refused as a syntax error.
            Assert.Contains("syntax error, expecting <identifier>.", c.Run("ping 10..1.1"))
        End Using
    End Sub

    <Fact>
    Public Sub TracerouteListsTheHopsThroughSW1()
        Using c = SimConsole.OnLab()
            Assert.Contains("Tracing route to  3.3.3.3, 30 hops max, 40 byte packets" & vbCrLf &
                            "1 10.0.12.1 0.500 ms 0.500 ms 0.500 ms " & vbCrLf & "2 10.0.12.2 0.500 ms 0.500 ms 0.500 ms " & vbCrLf &
                            "3 10.0.23.2 0.500 ms 0.500 ms 0.500 ms " & vbCrLf & "4 10.0.23.3 0.500 ms 0.500 ms 0.500 ms " & vbCrLf &
                            "5 3.3.3.3 0.500 ms 0.500 ms 0.500 ms ", c.Run("traceroute 3.3.3.3"))
        End Using
    End Sub

    <Fact>
    Public Sub TelnetToR2AndQuitBack()
        Using c = SimConsole.OnLab()
            Assert.EndsWith("Connected to R2." & vbCrLf & "user@R2>", c.Run("telnet R2"))
            ' Commands answer for R2 until quit; the final show version proves R1 answers again.
            Assert.Contains("1 users", c.Run("show system users"))
            ' R2 has no static route: R1's route is not listed under R2.
            Assert.DoesNotContain("10.0.23.0", c.Run("show routing-options static route"))
            ' The remote device's model answers: the PIC report exists only for the M7i.
            Assert.Contains("PIC fpc slot 1 pic slot 3 information:", c.Run("show chassis pic pic-slot 3 fpc-slot 1"))
            Assert.EndsWith("Connection closed." & vbCrLf & "user@R1>", c.Run("quit"))
            Assert.Contains("model: M10i", c.Run("show version"))
        End Using
    End Sub

    <Fact>
    Public Sub TelnetLoginIsRemovedOnQuitAfterAHostNameChange()
        Using c = SimConsole.OnLab()
            ' R1 is renamed RA and committed before the first telnet; after quit and a second
            ' telnet, R2 must list one login only.
            For Each l In {"configure", "set system host-name RA", "commit", "exit", "telnet R2", "quit", "telnet R2"}
                c.Run(l)
            Next
            Dim a = c.Run("show system users")
            ' The single login is still shown as R1, with its address on the link to R2.
            Assert.Contains(" 1 users", a) : Assert.Contains("R1        10.0.13.1", a)
        End Using
    End Sub

    <Fact>
    Public Sub SwitchSystemInterfacesVlansPoeAndConfiguration()
        Using c = SimConsole.OnLab()
            ' Everything below answers for SW1, reached by telnet from R1.
            c.Run("telnet SW1")
            Assert.Contains("model: EX3200-24T", c.Run("show version"))
            Assert.Contains("CLI screen-width set to 132", c.Run("show cli"))
            Assert.Contains("R1        10.0.12.1", c.Run("show system users"))
            Assert.Contains("ge-0/0/1     up      up     inet    10.0.23.2", c.Run("show interfaces terse"))
            Assert.Contains("Physical interface: ge-0/0/2, Enabled, Physical link is up", c.Run("show interfaces brief"))
            Assert.Contains("Current address: 10.0.12.2, Hardware address: 00:1f:12:00:00:02", c.Run("show interfaces ge-0/0/0"))
            ' VLAN v10, id 10, is on ge-0/0/2, and the VLAN, switching and PoE answers all report
            ' that port.
            Assert.Contains("v10                 10        ge-0/0/2.0", c.Run("show vlans"))
            Assert.Contains("ge-0/0/2.0        up     v10", c.Run("show ethernet-switching interfaces"))
            Assert.Contains("ge-0/0/2    Enabled        ON           15w", c.Run("show poe interface"))
            Dim a = c.Run("show configuration")
            Assert.Contains("vlan-id = 10", a) : Assert.Contains("bridge-priority = 4096", a)
        End Using
    End Sub

    <Fact>
    Public Sub SwitchSpanningTreeInterfaces()
        Using c = SimConsole.OnLab()
            c.Run("telnet SW1")
            ' SW1 is the lab's root bridge: its ports are designated; ge-0/0/1 has priority 64.
            Dim brief = "ge-0/0/0.0   128      128                 00:1f:12:00:00:02     19         FWD    DESG" & vbCrLf &
                        "ge-0/0/1.0   64       64                  00:1f:12:00:00:02     19         FWD    DESG"
            Assert.Contains(brief, c.Run("show spanning-tree interface"))
            ' The plain and brief forms give the same table.
            Assert.Contains(brief, c.Run("show spanning-tree interface brief"))
            Dim a = c.Run("show spanning-tree interface detail")
            Assert.Contains("Interface Name           : ge-0/0/1.0" & vbCrLf & "Port Identifier          : 64", a) : Assert.Contains("Port role                : Designated Port", a)
            a = c.Run("show spanning-tree interface ge-0/0/1")
            ' Naming an interface limits the table to that port.
            Assert.Contains("ge-0/0/1.0   64", a) : Assert.DoesNotContain("ge-0/0/0.0", a)
            Assert.Contains("Spanning tree interface parameters for VLAN 1" & vbCrLf & "Interface", c.Run("show spanning-tree interface vlan-id 1"))
            ' v10 runs no VSTP on a second switch, so its ports are listed blocked.
            Assert.Contains("ge-0/0/1.0   64       64                  00:1f:12:00:00:02     19         BLK    DIS", c.Run("show spanning-tree interface vlan-id 10"))
        End Using
    End Sub
End Class
