Imports System.IO

''' <summary>
''' Configuration mode on the sample lab: each test types as a user does into the console that the
''' example hosts, and checks what a following show command or the written file holds.
''' </summary>
Public Class ConfigurationTests

    ' The session of the example after Lab > Load lab > lab1.jcf; another device is chosen as in
    ' Network diagram > select and exit. Then "configure".
    Private Shared Function Open(Optional device As String = "R1", Optional lab As String = "lab1.jcf") As SimConsole
        ' The example's own lab loader; R1 is the device it selects, so for R1 no diagram step is
        ' needed.
        Dim c = SimConsole.OnLab(lab)
        If device <> "R1" Then
            c.Diagram(Sub(diagram)
                          ' Find searches nested controls too, and (0) takes the first match;
                          ' setting the list's text chooses the device before the select-and-exit
                          ' button is clicked.
                          diagram.Controls.Find("CboDevicelist", True)(0).Text = device
                          CType(diagram.Controls.Find("butselexit", True)(0), Button).PerformClick()
                      End Sub)
        End If
        ' Every test then starts at the [edit] banner with the "#" prompt of the chosen device.
        c.Type("configure~")
        Return c
    End Function

    ' Under Mono SendKeys types no '"' and no '[': such text goes through the X server as keys.
    Private Shared Function XEnter(c As SimConsole, line As String, xtext As String) As String
        ' The output length is recorded here so that only the text produced by this call is
        ' returned.
        Dim start As Integer = c.Text.Length
        c.Type(line)
        ' xdotool types the text as real keys through the X server; WaitForExit makes sure all the
        ' keys are queued before the form reads them.
        Process.Start("xdotool", "type '" & xtext & "'").WaitForExit()
        ' Lets the form handle the keys that came from X, so they reach the line before Enter is
        ' sent.
        c.Pump()
        c.Type("~")
        ' Returns the echoed line and its answer, up to the new prompt.
        Return c.Text.Substring(start)
    End Function

    Private Shared Function WorkingFile() As String
        ' Reads the configuration file that the tests treat as the written one; set, delete,
        ' rename and annotate show up here without a commit, and the refused-value test relies on
        ' it not changing.
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "jconfig_tmp.jcf"))
    End Function

    <Fact>
    Public Sub SetSystemHostNameRenamesTheDevice()
        Using c = Open()
            ' Run types one line with Enter and returns what followed; the prompt takes the new
            ' name at once, before the commit.
            Assert.EndsWith("user@RX#", c.Run("set system host-name RX"))
            c.Run("commit")
            ' After commit and exit, the operational prompt keeps the new name too.
            Assert.EndsWith("user@RX>", c.Run("exit"))
            Assert.Contains("hostname = RX", c.Run("show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SetInterfacesOnARouter()
        Using c = Open()
            c.Run("set interfaces ge-0/0/1 unit 0 family inet address 10.0.13.1/24")
            c.Run("set interfaces ge-0/0/1 speed 10m")
            ' The set's output is joined with the following show, so the assertion sees the
            ' candidate as shown in configuration mode.
            Assert.Contains("hold-time = up 10, down 20", c.Run("set interfaces ge-0/0/1 hold-time up 10 down 20") & c.Run("show"))
            c.Run("commit")
            ' The address appears in the operational view only after commit.
            Assert.Contains("ge-0/0/1     up      up     inet    10.0.13.1", c.Run("run show interfaces terse"))
            Dim conf As String = c.Run("run show configuration")
            Assert.Contains("speed = 10m", conf)
            Assert.Contains("hold-time = up 10, down 20", conf)
            Assert.Contains("address = 10.0.13.1/24", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetInterfacesOnASwitch()
        Using c = Open("SW1")
            ' The VLAN is created first, so that the later "vlan members v20" names a VLAN that
            ' exists.
            c.Run("set vlans v20 vlan-id 20")
            c.Run("set interfaces ge-0/0/1 unit 0 family ethernet-switching port-mode trunk")
            c.Run("set interfaces ge-0/0/1 unit 0 family ethernet-switching vlan members v20")
            ' On a switch, unit 20 of the vlan interface takes the layer-3 address for VLAN 20.
            c.Run("set interfaces vlan unit 20 family inet address 10.0.20.1/24")
            c.Run("commit")
            Assert.Contains("ge-0/0/1.0        up     v20", c.Run("run show ethernet-switching interfaces"))
            Dim conf As String = c.Run("run show configuration")
            Assert.Contains("port-mode = trunk", conf)
            Assert.Contains("members = v20", conf)
            ' \s+ spans the line breaks and indentation between the nested braces of unit 20 and
            ' family inet.
            Assert.Matches("unit 20\{\s+family inet\{\s+address = 10\.0\.20\.1", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetVlans()
        Using c = Open("SW1")
            ' Joins the set's answer with show, so the new vlan-id is checked in the candidate
            ' before commit.
            Assert.Contains("vlan-id = 20", c.Run("set vlans v20 vlan-id 20") & c.Run("show"))
            c.Run("set vlans v20 description sales")
            c.Run("set vlans v20 mac-table-aging-time 300")
            c.Run("set vlans v20 primary-vlan v10")
            c.Run("set vlans v30 vlan-range 100-200")
            c.Run("set interfaces vlan unit 20 family inet address 10.0.20.1/24")
            ' v40 is new: its row is inserted with the l3-interface value.
            c.Run("set vlans v40 l3-interface vlan.20")
            ' A name longer than the Name column is shown in full, not refused.
            c.Run("set vlans engineering-floor-3-lab vlan-id 30")
            c.Run("commit")
            Dim vlans As String = c.Run("run show vlans")
            ' " +" allows for the column padding between the name and the id.
            Assert.Matches("v20 +20 ", vlans)
            ' The long name fills its column, so the id follows it with no space between them.
            Assert.Contains("engineering-floor-3-lab30", vlans)
            Dim conf As String = c.Run("run show configuration")
            Assert.Contains("description = sales", conf)
            Assert.Contains("mac-table-aging-time = 300", conf)
            Assert.Contains("primary-vlan = v10", conf)
            Assert.Contains("vlan-range = 100-200", conf)
            ' The row created by the l3-interface set shows a description of UA, ahead of the
            ' l3-interface value.
            Assert.Matches("v40\{\s+description = UA\s+l3-interface = vlan\.20", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetPoe()
        Using c = Open("SW1")
            ' maximum-power takes only a number, so "abc" is refused with the placeholder message.
            Assert.Contains("syntax error, expecting <identifier>.", c.Run("set poe interface all maximum-power abc"))
            Assert.Contains("maximum-power = 10", c.Run("set poe interface all maximum-power 10") & c.Run("show"))
            c.Run("set poe interface all priority high")
            c.Run("set poe interface ge-0/0/2 maximum-power 12")
            c.Run("set poe interface ge-0/0/2 disable")
            c.Run("set poe guard-band 5")
            c.Run("set poe management static")
            c.Run("commit")
            ' ge-0/0/2 shows its own 12w and disable, and also "high", which came from the
            ' priority set on "all".
            Assert.Matches("ge-0/0/2 +Disabled +ON +12w +high", c.Run("run show poe interface"))
            Dim conf As String = c.Run("run show configuration")
            Assert.Contains("guard-band = 5", conf)
            Assert.Contains("management = static", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsStp()
        Using c = Open("SW1")
            ' Each set is checked in the candidate by joining its answer with the show that
            ' follows.
            Assert.Contains("bridge-priority = 4096", c.Run("set protocols stp bridge-priority 4096") & c.Run("show"))
            Assert.Contains("hello-time = 3", c.Run("set protocols stp hello-time 3") & c.Run("show"))
            c.Run("set protocols stp interface all mode shared")
            c.Run("set protocols stp interface ge-0/0/1 edge")
            c.Run("set protocols stp interface ge-0/0/1 priority 32")
            c.Run("commit")
            ' The priority of 32 set on ge-0/0/1 appears in the operational spanning-tree view.
            Assert.Matches("ge-0/0/1\.0 +32 +32 ", c.Run("run show spanning-tree interface"))
            Dim conf As String = c.Run("run show configuration")
            ' The "all" mode of shared shows on ge-0/0/0, while ge-0/0/1, which has its own
            ' settings, shows mode = unassigned.
            Assert.Matches("interface ge-0/0/0\{\s+edge = unassigned\s+mode = shared", conf)
            Assert.Matches("interface ge-0/0/1\{\s+edge = edge\s+mode = unassigned\s+no-root-port = unassigned\s+priority = 32", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsVstp()
        Using c = Open("SW1")
            c.Run("set vlans v20 vlan-id 20")
            c.Run("set protocols vstp vlan v20 bridge-priority 8192")
            ' Naming the VLAN by its id (20) reaches the same block as naming it v20: the
            ' hello-time of 4 appears under vlan v20.
            c.Run("set protocols vstp vlan 20 hello-time 4")
            c.Run("set protocols vstp vlan all max-age 22")
            c.Run("set protocols vstp vlan v20 interface ge-0/0/1 cost 100")
            c.Run("commit")
            Dim conf As String = c.Run("run show configuration")
            ' forward-delay stays at 15 because no set changed it; max-age 22 came from the "all"
            ' line.
            Assert.Matches("vlan v20\{\s+bridge-priority = 8192\s+forward-delay = 15\s+hello-time = 4\s+max-age = 22", conf)
            ' The text "cost =100", without a space after "=", is what the configuration display
            ' prints.
            Assert.Matches("interface ge-0/0/1\{\s+bpdu-timeout-action\{[^}]+\}\s+cost =100", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsOspf()
        Using c = Open()
            ' More OSPF interfaces than areas: the extra ones are listed under area 0.
            c.Run("set protocols ospf area 0 interface ge-0/0/1")
            c.Run("commit")
            Assert.Contains("Router    *10.0.13.1", c.Run("run show ospf database"))
            Assert.Contains("interface ge-0/0/0", c.Run("set protocols ospf area 0 interface ge-0/0/0") & c.Run("show"))
            c.Run("set protocols ospf area 1 stub")
            ' Area 1 was made a stub, so a virtual link through it is refused.
            Assert.Contains("Stub areas cannot act as transit areas", c.Run("set protocols ospf area 1 virtual-link neighbor-id 10.0.23.3 transit-area 1"))
            c.Run("set protocols ospf area 2 stub no-summaries")
            ' A stub with no-summaries is refused in the same way.
            Assert.Contains("Stub areas cannot act as transit areas", c.Run("set protocols ospf area 2 virtual-link neighbor-id 10.0.23.3 transit-area 2"))
            c.Run("set protocols ospf area 3 interface ge-0/0/1")
            ' Area 3 is not a stub, so only the echoed command line comes before the banner and no
            ' message is printed.
            Assert.Matches("^[^\r\n]+\r\n\[edit\]\r\nuser@R1#$", c.Run("set protocols ospf area 3 virtual-link neighbor-id 10.0.23.3 transit-area 3"))
            c.Run("commit")
            ' The interface added to area 0 shows as point-to-point in area 0.0.0.0.
            Assert.Matches("ge-0/0/0 +PtToPt +0\.0\.0\.0 ", c.Run("run show ospf interface"))
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsRip()
        Using c = Open()
            ' The brackets cannot be sent by SendKeys, so XEnter types them; the list gives two
            ' export entries, p1 and p2.
            XEnter(c, "set protocols rip group G1 export ", "[p1 p2]")
            Dim shown As String = c.Run("set protocols rip group G1 neighbor ge-0/0/0 import p3") & c.Run("show")
            Assert.Contains("export p1", shown)
            Assert.Contains("export p2", shown)
            Assert.Contains("import p3", shown)
            c.Run("commit")
            ' After commit, the neighbor on ge-0/0/0 is up and shows the local and remote
            ' addresses of that link.
            Assert.Matches("ge-0/0/0 +Up +10\.0\.12\.1 +10\.0\.12\.2 ", c.Run("run show rip neighbor"))
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsBgp()
        Using c = Open()
            c.Run("set protocols bgp group B1 type external")
            c.Run("set protocols bgp group B1 peer-as 65002")
            c.Run("set protocols bgp group B1 hold-time 60")
            c.Run("set protocols bgp group B1 neighbor 10.0.12.2")
            ' The peer-as on this neighbor (65003) differs from the group's 65002, and show bgp
            ' neighbor reports 65003 for it.
            c.Run("set protocols bgp group B1 neighbor 10.0.12.2 peer-as 65003")
            c.Run("commit")
            Dim groups As String = c.Run("run show bgp group")
            ' The local AS of 65001 is not set here, so it comes from the lab's configuration.
            Assert.Contains("Group Type: external Local AS: 65001", groups)
            Assert.Contains("Holdtime: 60", groups)
            Assert.Contains("Peer: 10.0.12.2 AS 65003", c.Run("run show bgp neighbor"))
        End Using
    End Sub

    <Fact>
    Public Sub SetProtocolsMplsAndLdp()
        Using c = Open()
            ' MPLS is enabled on the interface family before the protocol refers to the interface.
            c.Run("set interfaces ge-0/0/0 unit 0 family mpls")
            Assert.Contains("interface ge-0/0/0", c.Run("set protocols mpls interface ge-0/0/0") & c.Run("show"))
            ' The ldp "all" entry is shown ending with a semicolon.
            Assert.Contains("interface all;", c.Run("set protocols ldp interface all") & c.Run("show"))
            c.Run("commit")
            Assert.Matches("ge-0/0/0 +up +<none>", c.Run("run show mpls interface"))
            Assert.Contains("family mpls;", c.Run("run show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SetRoutingOptions()
        Using c = Open()
            c.Run("set routing-options static route 10.0.50.0/24 next-hop 10.0.12.2")
            ' The router id must be the device's highest address.
            c.Run("set routing-options router-id 10.0.13.1")
            Assert.Contains("router-id 10.0.13.1", c.Run("show"))
            c.Run("set routing-options autonomous-system 65010")
            c.Run("commit")
            Assert.Matches("10\.0\.50\.0 +255\.255\.255\.0 +10\.0\.12\.2 +static", c.Run("run show routing-options static route"))
            Dim conf As String = c.Run("run show configuration")
            Assert.Contains("autonomous-system 65010", conf)
            ' Every static route is shown, not only the lab's first.
            Assert.Contains("route 10.0.50.0/24 next-hop 10.0.12.2", conf)
        End Using
    End Sub

    <Fact>
    Public Sub SetPolicyOptions()
        Using c = Open()
            c.Run("set policy-options policy-statement P1 term T1 from protocol rip")
            c.Run("set policy-options policy-statement P1 term T1 from prefix-list PL1")
            c.Run("set policy-options policy-statement P1 term T1 to protocol ospf")
            Dim shown As String = c.Run("set policy-options policy-statement P1 term T1 then accept") & c.Run("show")
            ' The display shows protocol rip inside from, and then accept inside then.
            Assert.Matches("Policy-statement P1\{\s+term T1\{\s+from\{\s+protocol rip\s+\}\s+then\{\s+accept", shown)
            ' None of the four set lines nor the show printed an error.
            Assert.DoesNotContain("error", shown)
        End Using
    End Sub

    <Fact>
    Public Sub EditUpTopExitAndQuitMoveTheBanner()
        Using c = Open()
            Assert.EndsWith("[edit interfaces ge-0/0/1]" & vbCrLf & "user@R1#", c.Run("edit interfaces ge-0/0/1"))
            ' An edit path is relative to the current level, so "unit 0" is added after interfaces
            ' ge-0/0/1.
            Assert.EndsWith("[edit interfaces ge-0/0/1 unit 0]" & vbCrLf & "user@R1#", c.Run("edit unit 0"))
            ' up moves one level higher, from unit 0 back to the interface.
            Assert.EndsWith("[edit interfaces ge-0/0/1]" & vbCrLf & "user@R1#", c.Run("up"))
            ' A set after up keeps the banner.
            Assert.EndsWith("[edit interfaces ge-0/0/1]" & vbCrLf & "user@R1#", c.Run("set speed 10m"))
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#", c.Run("top"))
            ' top followed by edit moves to the given path from the top in one line.
            Assert.EndsWith("[edit protocols ospf]" & vbCrLf & "user@R1#", c.Run("top edit protocols ospf"))
            ' exit from a nested level goes straight to [edit], not one level up.
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#", c.Run("exit"))
            c.Run("edit system")
            ' quit from [edit system] returns to [edit]; the quit after it leaves configuration
            ' mode.
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#", c.Run("quit"))
            Assert.EndsWith("user@R1>", c.Run("quit"))
        End Using
    End Sub

    <Fact>
    Public Sub ShowAtTheTopAndInsideAnEditLevel()
        Using c = Open()
            ' At the top, show prints the block with braces, an indented value and a closing
            ' semicolon.
            Assert.Matches("system \{\r\n +domain-name = lab\.local;\r\n\}", c.Run("set system domain-name lab.local") & c.Run("show"))
            c.Run("edit interfaces ge-0/0/1")
            ' Inside a level, show prints only that level's values, followed by its banner.
            Assert.Contains("speed = 10m;" & vbCrLf & "[edit interfaces ge-0/0/1]", c.Run("set speed 10m") & c.Run("show"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteResetsTheLevelToTheDefaults()
        Using c = Open()
            c.Run("set system domain-name lab.local")
            c.Run("edit interfaces ge-0/0/1")
            c.Run("set speed 10m")
            ' A delete with no path applies to the current level and asks for confirmation first.
            Assert.Contains("Delete everything under this level? [yes/no]", c.Run("delete"))
            c.Run("yes")
            Dim conf As String = WorkingFile()
            ' After "yes", only ge-0/0/1 goes back to defaults (speed becomes unassigned), while
            ' domain-name, outside that level, is kept.
            Assert.Matches("Begin ge-0/0/1\r\n +speed = unassigned", conf)
            Assert.Contains("domain-name = lab.local", conf)
        End Using
    End Sub

    <Fact>
    Public Sub RenameReplacesTheValueAtTheTopAndInsideALevel()
        Using c = Open()
            c.Run("set system domain-name lab.local")
            ' At the top, rename takes the full path of the value.
            Assert.Contains("domain-name = new.org;", c.Run("rename system domain-name lab.local to domain-name new.org") & c.Run("show"))
            c.Run("edit system")
            ' Inside a level, the path is relative to it.
            c.Run("rename domain-name new.org to domain-name b.org")
            ' In the file each nesting adds five spaces: the R1 block, then system, then the value
            ' at ten spaces.
            Assert.Contains("          domain-name = b.org" & vbCrLf, WorkingFile())
        End Using
    End Sub

    <Fact>
    Public Sub AnnotateWritesTheCommentAboveTheBlock()
        Using c = Open()
            ' The double quotes cannot be sent by SendKeys, so XEnter types them.
            XEnter(c, "annotate system ", """top""")
            c.Run("edit system")
            XEnter(c, "annotate root-authentication ", """inner""")
            Dim conf As String = WorkingFile()
            ' The comment goes on its own line just above Begin system, with the same five-space
            ' indent.
            Assert.Contains("Begin R1" & vbCrLf & "     ""top""" & vbCrLf & "     Begin system", conf)
            Assert.Contains("          ""inner""" & vbCrLf & "          Begin root-authentication", conf)
            ' The other devices' blocks are still in the file after it is rewritten.
            Assert.Contains("Begin R2", conf)
        End Using
        ' A lab whose switch block opens with a blank line and has ge-0/0/10 after ge-0/0/1: the
        ' comments go above system and into ge-0/0/10.
        For Each ext As String In {".jcf", ".tbl"}
            ' Both the .jcf and .tbl files of the new lab are written from lab1 with the two
            ' changes.
            File.WriteAllText(Path.Combine("userconf_files", "lab10" & ext), File.ReadAllText(Path.Combine("userconf_files", "lab1" & ext)).Replace("ge-0/0/2", "ge-0/0/10").Replace("Begin SW1" & vbCrLf, "Begin SW1" & vbCrLf & vbCrLf))
        Next
        ' The lab's image is copied as well; True lets the copy overwrite a file from an earlier
        ' run.
        File.Copy(Path.Combine("userconf_files", "lab1.jpg"), Path.Combine("userconf_files", "lab10.jpg"), True)
        Using c = Open("SW1", "lab10.jcf")
            XEnter(c, "annotate system ", """top""")
            ' The blank line after Begin SW1 is kept, and the comment goes after it, above system.
            Assert.Contains("Begin SW1" & vbCrLf & vbCrLf & "     ""top""" & vbCrLf & "     Begin system", WorkingFile())
            c.Run("edit interfaces ge-0/0/10")
            XEnter(c, "annotate unit 0 ", """ten""")
            ' The comment lands inside ge-0/0/10, whose name starts with "ge-0/0/1", after that
            ' block's value lines and above Begin unit 0.
            Assert.Matches("Begin ge-0/0/10(\r\n +[a-z-]+ = \w+)*\r\n +""ten""\r\n +Begin unit 0", WorkingFile())
        End Using
    End Sub

    <Fact>
    Public Sub RunGivesTheOperationalAnswerAndStaysInConfigurationMode()
        Using c = Open()
            ' run prints the operational answer, then the [edit] banner and the "#" prompt, so the
            ' session stays in configuration mode.
            Assert.Matches("ge-0/0/0 +up +up +inet +10\.0\.12\.1 .*\r\n(.*\r\n)*\[edit\]\r\nuser@R1#$", c.Run("run show interfaces terse"))
        End Using
    End Sub

    <Fact>
    Public Sub CommitMakesTheCandidateActive()
        Using c = Open()
            c.Run("set interfaces ge-0/0/1 unit 0 family inet address 10.0.14.1/24")
            ' Before commit, the new address is only in the candidate and not in the operational
            ' view.
            Assert.DoesNotContain("10.0.14.1", c.Run("run show interfaces terse"))
            Assert.Contains("commit complete", c.Run("commit"))
            Assert.Contains("10.0.14.1", c.Run("run show interfaces terse"))
        End Using
    End Sub

    <Fact>
    Public Sub RollbackReturnsToTheConfigurationBeforeTheLastCommit()
        Using c = Open()
            ' With no earlier commit, rollback has nothing to return to and says so.
            Assert.Contains("The configuration has not been yet comitted to rollback", c.Run("rollback"))
            c.Run("set system domain-name first.org")
            c.Run("commit")
            c.Run("set system domain-name second.org")
            c.Run("commit")
            ' Rollback returns the candidate to first.org, and the commit after it makes that the
            ' active configuration.
            Assert.Contains("rollback complete", c.Run("rollback"))
            c.Run("commit")
            Assert.Contains("domain-name = first.org", c.Run("run show configuration"))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheFilesAndLoadReadsThemBack()
        ' save and load take this base name; the configuration is written to .jcf and the tables
        ' to .tbl.
        Dim saved As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cmsave")
        ' The Finally block removes both files even when an assertion fails.
        Try
            Using c = Open()
                c.Run("set system domain-name saved.org")
                c.Run("save cmsave")
                Assert.Contains("domain-name = saved.org", File.ReadAllText(saved & ".jcf"))
                Assert.Contains("<interface_details_pmt>", File.ReadAllText(saved & ".tbl"))
                c.Run("set system domain-name later.org")
                ' load override replaces the candidate, dropping later.org, and the commit makes
                ' saved.org active.
                Assert.Contains("load complete", c.Run("load override cmsave"))
                c.Run("commit")
                Assert.Contains("domain-name = saved.org", c.Run("run show configuration"))
            End Using
        Finally
            File.Delete(saved & ".jcf")
            File.Delete(saved & ".tbl")
        End Try
    End Sub

    <Fact>
    Public Sub ExitWithUncommittedChangesWarns()
        Using c = Open()
            c.Run("set system domain-name lab.local")
            ' Exit warns about the uncommitted change but still leaves configuration mode.
            Assert.EndsWith("The configuration has been changed but not committed" & vbCrLf & "Exiting Configuration Mode" & vbCrLf & "user@R1>", c.Run("exit"))
        End Using
    End Sub

    <Fact>
    Public Sub ARefusedValueChangesNothing()
        Using c = Open()
            ' A snapshot of the file before the two refused sets, to compare against afterwards.
            Dim before As String = WorkingFile()
            ' 300 is more than 255, so this octet is refused.
            Assert.Contains("syntax error, expecting <identifier>.", c.Run("set interfaces ge-0/0/1 unit 0 family inet address 10.0.300.1/24"))
            ' A letter in an octet is refused too.
            Assert.Contains("syntax error, expecting <identifier>.", c.Run("set interfaces ge-0/0/1 unit 0 family inet address 10.0.a.1/24"))
            Assert.Equal(before, WorkingFile())
            c.Run("commit")
            ' After commit, ge-0/0/1 still has the lab's address of 10.0.13.1.
            Assert.Matches("ge-0/0/1 +up +up +inet +10\.0\.13\.1 ", c.Run("run show interfaces terse"))
        End Using
    End Sub
End Class
