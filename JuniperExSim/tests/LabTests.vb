Imports System.IO

''' <summary>Labs, the network diagram and the host's calls, as the example host joins them.</summary>
Public Class LabTests

    Private Shared Function Find(form As Form, name As String) As Control
        ' Searches nested controls too and takes the first of that name; when none has it,
        ' indexing the empty array throws IndexOutOfRangeException.
        Return form.Controls.Find(name, True)(0)
    End Function

    ' Raises a control's event as Windows Forms does when the user acts on it.
    Private Shared Sub Raise(target As Control, handler As String, args As EventArgs)
        ' The protected handler is found by its name and by the runtime type of args, inherited
        ' ones included; with no match GetMethod gives Nothing and the Invoke call fails.
        target.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    <Fact>
    Public Sub LoadingALabBringsItsDevicesAndTables()
        ' OnLab loads lab1.jcf and presses Enter, so the console starts at R1's prompt; "~" in
        ' Type stands for Enter.
        Using c = SimConsole.OnLab()
            Assert.EndsWith("user@R1>", c.Text)
            c.Type("show interfaces terse~")
            Assert.Matches("ge-0/0/0 .* 10\.0\.12\.1 ", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DiagramShowsTheLabAndSelectAndExitSwitchesTheDevice()
        Using c = SimConsole.OnLab()
            Dim picture As Image = Nothing, description As String = "", devices As String = "", details As String = ""
            ' The values are copied into locals here and asserted only after Diagram returns.
            c.Diagram(Sub(diagram)
                               picture = CType(Find(diagram, "picnetdgm"), PictureBox).Image
                               description = Find(diagram, "txtNetDesc").Text
                               Dim list As ComboBox = Find(diagram, "CboDevicelist")
                               devices = String.Join(",", list.Items.Cast(Of String))
                               list.SelectedIndex = 1
                               ' Index 1 picks SW1 of R1,SW1,R2; after DropDownClosed is raised as
                               ' a closing list raises it, lstdevconfdet is expected to list SW1's
                               ' interfaces.
                               Raise(list, "OnDropDownClosed", EventArgs.Empty)
                               details = String.Join(",", CType(Find(diagram, "lstdevconfdet"), ListBox).Items.Cast(Of String))
                               CType(Find(diagram, "butselexit"), Button).PerformClick()
                           End Sub)
            Assert.Equal(New Size(480, 220), picture.Size)
            Assert.StartsWith("Lab 1: R1 (M10i)", description)
            Assert.Equal("R1,SW1,R2", devices)
            Assert.Equal("SW1,Interface: ge-0/0/0,IP Address: 10.0.12.2,Mask Address: 24,Interface: ge-0/0/1,IP Address: 10.0.23.2,Mask Address: 24,Interface: ge-0/0/2,IP Address: UA,Mask Address: UA", details)
            ' butselexit made SW1 the current device: its prompt follows R1's on a new line.
            Assert.EndsWith("user@R1>" & vbCrLf & "user@SW1>", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClickOnADevicePanelSelectsItAndCloseChangesNothing()
        Using c = SimConsole.OnLab()
            ' A left press at 380,90 on the picture is expected to select R2, as the next prompt
            ' shows.
            c.Diagram(Sub(diagram) Raise(Find(diagram, "picnetdgm"), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 380, 90, 0)))
            Assert.EndsWith("user@R1>" & vbCrLf & "user@R2>", c.Text)
            Dim before As String = c.Text
            c.Diagram(Sub(diagram) CType(Find(diagram, "butclose"), Button).PerformClick())
            Assert.Equal(before, c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExportedFileWrittenBySaveLoadsBack()
        Using c = SimConsole.OnLab()
            ' save exp1 writes exp1.jcf and exp1.tbl to the working directory; they are copied
            ' into userconf_files beside the lab files, overwriting any left by an earlier run.
            c.Type("configure~set system host-name RX~commit~save exp1~")
            For Each ext As String In {".jcf", ".tbl"}
                File.Copy("exp1" & ext, Path.Combine("userconf_files", "exp1" & ext), True)
            Next
            ' Resetting first brings back the start screen, so the name RX and the lo0 address
            ' below can only come from the loaded file.
            c.Sim.initialize_controls_variables()
            c.Sim.load_expfile("exp1.jcf")
            c.Type("~show interfaces terse~show configuration~")
            Assert.Matches("lo0 .* 1\.1\.1\.1 ", c.Text)
            Assert.Contains("hostname = RX", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HostCallsShowTheAnswerAndReplaceAndReadTheConsole()
        Using c = SimConsole.OnLab()
            c.Type("show version~")
            ' copytofile1 gives only the last command line with its leading CRLF, not the answer
            ' that followed it.
            Assert.Equal(vbCrLf & "user@R1>show version", c.Sim.copytofile1())
            c.Sim.Dispshans("Answer")
            ' After Dispshans the text begins with the given answer, then a prompt already holding
            ' the next command.
            Assert.StartsWith("Answer" & vbCrLf & "user@R1> show interfaces terse" & vbCrLf, c.Text)
            Assert.Contains("ge-0/0/0                up    up   inet     10.0.12.1/24", c.Sim.copytofile())
            c.Sim.DispSimufcont("replaced")
            Assert.Equal("replaced", c.Text)
            c.Sim.cleartextcontent()
            Assert.Equal("Press ""Enter"" to start", c.Text)
        End Using
    End Sub

    ' The loader takes only tables that exist (modsim.quote_tablename).
    <Fact>
    Public Sub LabNamingAnUnknownTableIsRefused()
        Using c As New SimConsole
            ' Only the table file is bad, since bad.jcf is a copy of lab1.jcf, so the refusal
            ' comes from the unknown table name alone.
            File.Copy(Path.Combine("userconf_files", "lab1.jcf"), Path.Combine("userconf_files", "bad.jcf"), True)
            File.WriteAllText(Path.Combine("userconf_files", "bad.tbl"), "<no_such_table>" & vbCrLf & "x : 1" & vbCrLf & "[EOR]" & vbCrLf)
            Dim refused = Assert.Throws(Of InvalidDataException)(Sub() c.Sim.load_configfile("bad.jcf"))
            Assert.Equal("Unknown table: no_such_table", refused.Message)
        End Using
    End Sub
End Class
