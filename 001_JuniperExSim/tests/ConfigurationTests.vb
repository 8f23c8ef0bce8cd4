Imports System.IO

''' <summary>
''' Configuration mode on the sample lab: each test types as a user does into the console that the
''' example hosts, and checks what a following show command or the written file holds.
''' </summary>
Public Class ConfigurationTests

    ' The session of the example after Lab > Load lab > lab1.jcf; another device is chosen as in
    ' Network diagram > select and exit. Then "configure".
    Private Shared Function Open(Optional device As String = "R1") As SimConsole
        Dim c As New SimConsole
        c.Sim.load_configfile("lab1.jcf")
        If device <> "R1" Then
            c.Diagram(Sub(diagram)
                          diagram.Controls.Find("CboDevicelist", True)(0).Text = device
                          CType(diagram.Controls.Find("butselexit", True)(0), Button).PerformClick()
                      End Sub)
        End If
        c.Type("~")
        c.Type("configure~")
        Return c
    End Function

    ' Types a line and Enter; returns the console from that line on.
    Private Shared Function Enter(c As SimConsole, line As String) As String
        Dim start As Integer = c.Text.Length
        c.Type(line & "~")
        Return c.Text.Substring(start)
    End Function

    ' Under Mono SendKeys types no '"' and no '[': such text goes through the X server as keys.
    Private Shared Function XEnter(c As SimConsole, line As String, xtext As String) As String
        Dim start As Integer = c.Text.Length
        c.Type(line)
        Process.Start("xdotool", "type '" & xtext & "'").WaitForExit()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
        c.Type("~")
        Return c.Text.Substring(start)
    End Function

    Private Shared Function WorkingFile() As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "jconfig_tmp.jcf"))
    End Function

    <Fact>
    Public Sub SetSystemHostNameRenamesTheDevice()
        Using c = Open()
            Assert.EndsWith("user@RX#", Enter(c, "set system host-name RX"))
            Enter(c, "commit")
            Assert.EndsWith("user@RX>", Enter(c, "exit"))
            Assert.Contains("hostname = RX", Enter(c, "show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SetInterfacesOnARouter()
        Using c = Open()
            Enter(c, "set interfaces ge-0/0/1 unit 0 family inet address 10.0.13.1/24")
            Enter(c, "set interfaces ge-0/0/1 speed 10m")
            Assert.Contains("hold-time = up 10, down 20", Enter(c, "set interfaces ge-0/0/1 hold-time up 10 down 20") & Enter(c, "show"))
            Enter(c, "commit")
            Assert.Contains("ge-0/0/1     up      up     inet    10.0.13.1", Enter(c, "run show interfaces terse"))
            Dim conf As String = Enter(c, "run show configuration")
            Assert.Contains("speed = 10m", conf)
            Assert.Contains("hold-time = up 10, down 20", conf)
            Assert.Contains("address = 10.0.13.1/24", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetInterfacesOnASwitch()
        Using c = Open("SW1")
            Enter(c, "set vlans v20 vlan-id 20")
            Enter(c, "set interfaces ge-0/0/1 unit 0 family ethernet-switching port-mode trunk")
            Enter(c, "set interfaces ge-0/0/1 unit 0 family ethernet-switching vlan members v20")
            Enter(c, "set interfaces vlan unit 20 family inet address 10.0.20.1/24")
            Enter(c, "commit")
            Assert.Contains("ge-0/0/1.0        up     v20", Enter(c, "run show ethernet-switching interfaces"))
            Dim conf As String = Enter(c, "run show configuration")
            Assert.Contains("port-mode = trunk", conf)
            Assert.Contains("members = v20", conf)
            Assert.Matches("unit 20\{\s+family inet\{\s+address = 10\.0\.20\.1", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetVlans()
        Using c = Open("SW1")
            Assert.Contains("vlan-id = 20", Enter(c, "set vlans v20 vlan-id 20") & Enter(c, "show"))
            Enter(c, "set vlans v20 description sales")
            Enter(c, "set vlans v20 mac-table-aging-time 300")
            Enter(c, "set vlans v20 primary-vlan v10")
            Enter(c, "set vlans v30 vlan-range 100-200")
            Enter(c, "set interfaces vlan unit 20 family inet address 10.0.20.1/24")
            ' v40 is new: its row is inserted with the l3-interface value.
            Enter(c, "set vlans v40 l3-interface vlan.20")
            Enter(c, "commit")
            Assert.Matches("v20 +20 ", Enter(c, "run show vlans"))
            Dim conf As String = Enter(c, "run show configuration")
            Assert.Contains("description = sales", conf)
            Assert.Contains("mac-table-aging-time = 300", conf)
            Assert.Contains("primary-vlan = v10", conf)
            Assert.Contains("vlan-range = 100-200", conf)
            Assert.Matches("v40\{\s+description = UA\s+l3-interface = vlan\.20", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetPoe()
        Using c = Open("SW1")
            Assert.Contains("maximum-power = 10", Enter(c, "set poe interface all maximum-power 10") & Enter(c, "show"))
            Enter(c, "set poe interface all priority high")
            Enter(c, "set poe interface ge-0/0/2 maximum-power 12")
            Enter(c, "set poe interface ge-0/0/2 disable")
            Enter(c, "set poe guard-band 5")
            Enter(c, "set poe management static")
            Enter(c, "commit")
            Assert.Matches("ge-0/0/2 +Disabled +ON +12w +high", Enter(c, "run show poe interface"))
            Dim conf As String = Enter(c, "run show configuration")
            Assert.Contains("guard-band = 5", conf)
            Assert.Contains("management = static", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsStp()
        Using c = Open("SW1")
            Assert.Contains("bridge-priority = 4096", Enter(c, "set protocols stp bridge-priority 4096") & Enter(c, "show"))
            Assert.Contains("hello-time = 3", Enter(c, "set protocols stp hello-time 3") & Enter(c, "show"))
            Enter(c, "set protocols stp interface all mode shared")
            Enter(c, "set protocols stp interface ge-0/0/1 edge")
            Enter(c, "set protocols stp interface ge-0/0/1 priority 32")
            Enter(c, "commit")
            Assert.Matches("ge-0/0/1\.0 +32 +32 ", Enter(c, "run show spanning-tree interface"))
            Dim conf As String = Enter(c, "run show configuration")
            Assert.Matches("interface ge-0/0/0\{\s+edge = unassigned\s+mode = shared", conf)
            Assert.Matches("interface ge-0/0/1\{\s+edge = edge\s+mode = unassigned\s+no-root-port = unassigned\s+priority = 32", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsVstp()
        Using c = Open("SW1")
            Enter(c, "set vlans v20 vlan-id 20")
            Enter(c, "set protocols vstp vlan v20 bridge-priority 8192")
            Enter(c, "set protocols vstp vlan 20 hello-time 4")
            Enter(c, "set protocols vstp vlan all max-age 22")
            Enter(c, "set protocols vstp vlan v20 interface ge-0/0/1 cost 100")
            Enter(c, "commit")
            Dim conf As String = Enter(c, "run show configuration")
            Assert.Matches("vlan v20\{\s+bridge-priority = 8192\s+forward-delay = 15\s+hello-time = 4\s+max-age = 22", conf)
            Assert.Matches("interface ge-0/0/1\{\s+bpdu-timeout-action\{[^}]+\}\s+cost =100", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsOspf()
        Using c = Open()
            Assert.Contains("interface ge-0/0/0", Enter(c, "set protocols ospf area 0 interface ge-0/0/0") & Enter(c, "show"))
            Enter(c, "set protocols ospf area 1 stub")
            Assert.Contains("Stub areas cannot act as transit areas", Enter(c, "set protocols ospf area 1 virtual-link neighbor-id 3.3.3.3 transit-area 1"))
            Enter(c, "set protocols ospf area 2 stub no-summaries")
            Assert.Contains("Stub areas cannot act as transit areas", Enter(c, "set protocols ospf area 2 virtual-link neighbor-id 3.3.3.3 transit-area 2"))
            Enter(c, "set protocols ospf area 3 interface ge-0/0/1")
            Assert.Matches("^[^\r\n]+\r\n\[edit\]\r\nuser@R1#$", Enter(c, "set protocols ospf area 3 virtual-link neighbor-id 3.3.3.3 transit-area 3"))
            Enter(c, "commit")
            Assert.Matches("ge-0/0/0 +PtToPt +0\.0\.0\.0 ", Enter(c, "run show ospf interface"))
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsRip()
        Using c = Open()
            XEnter(c, "set protocols rip group G1 export ", "[p1 p2]")
            Dim shown As String = Enter(c, "set protocols rip group G1 neighbor ge-0/0/0 import p3") & Enter(c, "show")
            Assert.Contains("export p1", shown)
            Assert.Contains("export p2", shown)
            Assert.Contains("import p3", shown)
            Enter(c, "commit")
            Assert.Matches("ge-0/0/0 +Up +10\.0\.12\.1 +10\.0\.12\.2 ", Enter(c, "run show rip neighbor"))
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsBgp()
        Using c = Open()
            Enter(c, "set protocols bgp group B1 type external")
            Enter(c, "set protocols bgp group B1 peer-as 65002")
            Enter(c, "set protocols bgp group B1 hold-time 60")
            Enter(c, "set protocols bgp group B1 neighbor 10.0.12.2")
            Enter(c, "set protocols bgp group B1 neighbor 10.0.12.2 peer-as 65003")
            Enter(c, "commit")
            Dim groups As String = Enter(c, "run show bgp group")
            Assert.Contains("Group Type: external Local AS: 65001", groups)
            Assert.Contains("Holdtime: 60", groups)
            Assert.Contains("Peer: 10.0.12.2 AS 65003", Enter(c, "run show bgp neighbor"))
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsMplsAndLdp()
        Using c = Open()
            Enter(c, "set interfaces ge-0/0/0 unit 0 family mpls")
            Assert.Contains("interface ge-0/0/0", Enter(c, "set protocols mpls interface ge-0/0/0") & Enter(c, "show"))
            Assert.Contains("interface all;", Enter(c, "set protocols ldp interface all") & Enter(c, "show"))
            Enter(c, "commit")
            Assert.Matches("ge-0/0/0 +up +<none>", Enter(c, "run show mpls interface"))
            Assert.Contains("family mpls;", Enter(c, "run show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SetRoutingOptions()
        Using c = Open()
            Enter(c, "set routing-options static route 10.0.50.0/24 next-hop 10.0.12.2")
            ' The router id must be the device's highest address as the code orders them.
            Assert.Contains("router-id1.1.1.1", Enter(c, "set routing-options router-id 1.1.1.1") & Enter(c, "show"))
            Enter(c, "set routing-options autonomous-system 65010")
            Enter(c, "commit")
            Assert.Matches("10\.0\.50\.0 +255\.255\.255\.0 +10\.0\.12\.2 +static", Enter(c, "run show routing-options static route"))
            Assert.Contains("autonomous-system 65010", Enter(c, "run show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SetPolicyOptions()
        Using c = Open()
            Enter(c, "set policy-options policy-statement P1 term T1 from protocol rip")
            Enter(c, "set policy-options policy-statement P1 term T1 from prefix-list PL1")
            Enter(c, "set policy-options policy-statement P1 term T1 to protocol ospf")
            Dim shown As String = Enter(c, "set policy-options policy-statement P1 term T1 then accept") & Enter(c, "show")
            Assert.Matches("Policy-statement P1\{\s+term T1\{\s+from\{\s+protocol rip\s+\}\s+then\{\s+accept", shown)
            Assert.DoesNotContain("error", shown)
        End Using
    End Sub

    <Fact>
    Public Sub EditUpTopExitAndQuitMoveTheBanner()
        Using c = Open()
            Assert.EndsWith("[edit interfaces ge-0/0/1]" & vbCrLf & "user@R1#", Enter(c, "edit interfaces ge-0/0/1"))
            Assert.EndsWith("[edit interfaces ge-0/0/1 unit 0]" & vbCrLf & "user@R1#", Enter(c, "edit unit 0"))
            Assert.EndsWith("[edit interfaces ge-0/0/1]" & vbCrLf & "user@R1#", Enter(c, "up"))
            ' A set after up keeps the banner.
            Assert.EndsWith("[edit interfaces ge-0/0/1]" & vbCrLf & "user@R1#", Enter(c, "set speed 10m"))
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#", Enter(c, "top"))
            Assert.EndsWith("[edit protocols ospf]" & vbCrLf & "user@R1#", Enter(c, "top edit protocols ospf"))
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#", Enter(c, "exit"))
            Enter(c, "edit system")
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#", Enter(c, "quit"))
            Assert.EndsWith("user@R1>", Enter(c, "quit"))
        End Using
    End Sub

    <Fact>
    Public Sub ShowAtTheTopAndInsideAnEditLevel()
        Using c = Open()
            Assert.Matches("system \{\r\n +domain-name = lab\.local;\r\n\}", Enter(c, "set system domain-name lab.local") & Enter(c, "show"))
            Enter(c, "edit interfaces ge-0/0/1")
            Assert.Contains("speed = 10m;" & vbCrLf & "[edit interfaces ge-0/0/1]", Enter(c, "set speed 10m") & Enter(c, "show"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteResetsTheLevelToTheDefaults()
        Using c = Open()
            Enter(c, "set system domain-name lab.local")
            Enter(c, "edit interfaces ge-0/0/1")
            Enter(c, "set speed 10m")
            Assert.Contains("Delete everything under this level? [yes/no]", Enter(c, "delete"))
            Enter(c, "yes")
            Dim conf As String = WorkingFile()
            Assert.Matches("Begin ge-0/0/1\r\n +speed = unassigned", conf)
            Assert.Contains("domain-name = lab.local", conf)
        End Using
    End Sub

    <Fact>
    Public Sub RenameReplacesTheValueAtTheTopAndInsideALevel()
        Using c = Open()
            Enter(c, "set system domain-name lab.local")
            Assert.Contains("domain-name = new.org;", Enter(c, "rename system domain-name lab.local to domain-name new.org") & Enter(c, "show"))
            Enter(c, "edit system")
            Enter(c, "rename domain-name new.org to domain-name b.org")
            Assert.Contains("          domain-name = b.org" & vbCrLf, WorkingFile())
        End Using
    End Sub

    <Fact>
    Public Sub AnnotateWritesTheCommentAboveTheBlock()
        Using c = Open()
            XEnter(c, "annotate system ", """top""")
            Enter(c, "edit system")
            XEnter(c, "annotate root-authentication ", """inner""")
            Dim conf As String = WorkingFile()
            Assert.Contains("Begin R1" & vbCrLf & "     ""top""" & vbCrLf & "     Begin system", conf)
            Assert.Contains("          ""inner""" & vbCrLf & "          Begin root-authentication", conf)
            Assert.Contains("Begin R2", conf)
        End Using
    End Sub

    <Fact>
    Public Sub RunGivesTheOperationalAnswerAndStaysInConfigurationMode()
        Using c = Open()
            Assert.Matches("ge-0/0/0 +up +up +inet +10\.0\.12\.1 .*\r\n(.*\r\n)*\[edit\]\r\nuser@R1#$", Enter(c, "run show interfaces terse"))
        End Using
    End Sub

    <Fact>
    Public Sub CommitMakesTheCandidateActive()
        Using c = Open()
            Enter(c, "set interfaces ge-0/0/1 unit 0 family inet address 10.0.14.1/24")
            Assert.DoesNotContain("10.0.14.1", Enter(c, "run show interfaces terse"))
            Assert.Contains("commit complete", Enter(c, "commit"))
            Assert.Contains("10.0.14.1", Enter(c, "run show interfaces terse"))
        End Using
    End Sub

    <Fact>
    Public Sub RollbackReturnsToTheConfigurationBeforeTheLastCommit()
        Using c = Open()
            Assert.Contains("The configuration has not been yet comitted to rollback", Enter(c, "rollback"))
            Enter(c, "set system domain-name first.org")
            Enter(c, "commit")
            Enter(c, "set system domain-name second.org")
            Enter(c, "commit")
            Assert.Contains("rollback complete", Enter(c, "rollback"))
            Enter(c, "commit")
            Assert.Contains("domain-name = first.org", Enter(c, "run show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheFilesAndLoadReadsThemBack()
        Dim saved As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cmsave")
        Try
            Using c = Open()
                Enter(c, "set system domain-name saved.org")
                Enter(c, "save cmsave")
                Assert.Contains("domain-name = saved.org", File.ReadAllText(saved & ".jcf"))
                Assert.Contains("<interface_details_pmt>", File.ReadAllText(saved & ".tbl"))
                Enter(c, "set system domain-name later.org")
                Assert.Contains("load complete", Enter(c, "load override cmsave"))
                Enter(c, "commit")
                Assert.Contains("domain-name = saved.org", Enter(c, "run show configuration"))
            End Using
        Finally
            File.Delete(saved & ".jcf")
            File.Delete(saved & ".tbl")
        End Try
    End Sub

    <Fact>
    Public Sub ExitWithUncommittedChangesWarns()
        Using c = Open()
            Enter(c, "set system domain-name lab.local")
            Assert.EndsWith("The configuration has been changed but not committed" & vbCrLf & "Exiting Configuration Mode" & vbCrLf & "user@R1>", Enter(c, "exit"))
        End Using
    End Sub

    <Fact>
    Public Sub ARefusedValueChangesNothing()
        Using c = Open()
            Dim before As String = WorkingFile()
            Assert.Contains("syntax error, expecting <identifier>.", Enter(c, "set interfaces ge-0/0/1 unit 0 family inet address 10.0.300.1/24"))
            Assert.Equal(before, WorkingFile())
            Enter(c, "commit")
            Assert.Matches("ge-0/0/1 +up +up +inet +10\.0\.13\.1 ", Enter(c, "run show interfaces terse"))
        End Using
    End Sub
End Class
