Imports System.IO
Imports Mono.Data.Sqlite

' The launcher's jobs, each from the program's start on the sample layout.
<Collection("Launcher")>
Public Class LauncherTests

    <Fact>
    Public Sub InstalledExamsAreListedUnderTheirGroupsWithTheirButtons()
        Using app As New Launcher()
            Dim table As TableLayoutPanel = app.Form.dynamicTable
            ' Row returns a row's trimmed texts in column order; an installed exam is expected in
            ' the row just under its group's heading.
            Assert.Equal({"JN0-102", "JNCIA Exam Sim W/ Network Sim", "Start Exam", "UnInstall", "Check Updates", "Home"}, app.Row(table, app.RowOf(table, "Juniper") + 1))
            Assert.Equal({"SY0-301", "Security+ Exam Simulator", "Start Exam", "UnInstall", "Check Updates", "Home"}, app.Row(table, app.RowOf(table, "CompTIA") + 1))
        End Using
    End Sub

    <Fact>
    Public Sub AvailableExamsAreListedWithTheInstalledOnesDisabledAndBrown()
        Using app As New Launcher()
            Dim table As TableLayoutPanel = app.Form.dynamicTableTab2
            ' Both available exams of this group are expected in consecutive rows under the
            ' heading.
            Dim cisco As Integer = app.RowOf(table, "Cisco")
            Assert.Equal({"TST-401", "Advanced Network Troubleshooting Exam Sim", "Download And Install Practice Exam", "Home"}, app.Row(table, cisco + 1))
            Assert.Equal({"200-301", "CCNA Exam Sim W/Network Sim", "Download And Install Practice Exam", "Home"}, app.Row(table, cisco + 2))
            Assert.Equal({"JN0-102", "JNCIA Exam Sim W/ Network Sim", "Download And Install Practice Exam", "Home"}, app.Row(table, app.RowOf(table, "Juniper") + 1))
            ' An exam that is already installed can't be installed again; its button is disabled
            ' and its label is brown.
            Assert.False(app.InRow(table, "JN0-102", "In").Enabled)
            Assert.Equal(Color.Brown, app.InRow(table, "JN0-102", "Lb").ForeColor)
            Assert.True(app.InRow(table, "200-301", "In").Enabled)
            ' TST-900 must not show up in the second table at all.
            Assert.Equal(0, app.OnUi(Function() table.Controls.Cast(Of Control)().Count(Function(c) c.Text.Trim() = "TST-900")))
        End Using
    End Sub

    <Fact>
    Public Sub StartExamRefusesAnActivatedExamAndRunsTheRegistrationOfAnotherWhileHidden()
        Using app As New Launcher()
            ' On the first tab, "In" is the Start Exam button; an activated exam shows the error
            ' and starts no program.
            app.ClickInRow(app.Form.dynamicTable, "JN0-102", "In")
            Assert.Equal("IntegratedTestEnvironment: Activation key error", app.Answer("OK"))
            Assert.Empty(SampleLayout.StartedPrograms())

            app.ClickInRow(app.Form.dynamicTable, "SY0-301", "In")
            ' The order matters: first the log appears, then the window comes back from hiding,
            ' and only then is the log read and deleted.
            Launcher.WaitUntil(Function() File.Exists(SampleLayout.StandInLog))
            Launcher.WaitUntil(Function() app.OnUi(Function() app.Form.Visible))
            Assert.Equal({SampleLayout.Started("SY0-301(Security+)/Registration.exe", "")}, SampleLayout.StartedPrograms())
        End Using
    End Sub

    <Fact>
    Public Sub UnInstallAsksThenRunsTheUninstallerAndMarksTheExamNotInstalled()
        Using app As New Launcher()
            app.ClickInRow(app.Form.dynamicTable, "SY0-301", "Un")
            Assert.Equal("Uninstall Exam: Do you want to uninstall this exam from your computer?", app.Answer("Yes"))
            ' Both conditions are polled until the window is visible again and the database marks
            ' the exam "NO".
            Launcher.WaitUntil(Function() app.OnUi(Function() app.Form.Visible) And Installed("SY0-301") = "NO")
            Assert.Equal({SampleLayout.Started("SY0-301(Security+)/uninst.exe", "")}, SampleLayout.StartedPrograms())
            ' The other installed exam keeps its "Yes".
            Assert.Equal("Yes", Installed("JN0-102"))
        End Using
    End Sub

    ''' <summary>
    ''' This reads an exam's Installed column straight from the launcher's database file.
    ''' </summary>
    Private Shared Function Installed(examNo As String) As String
        Using conn As SqliteConnection = SampleLayout.Database()
            Using cmd As New SqliteCommand("select Installed from AvailExams where ExamNo = @no", conn)
                cmd.Parameters.AddWithValue("@no", examNo)
                Return CStr(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    <Fact>
    Public Sub AboutShowsTheProductAndItsVersion()
        Using app As New Launcher()
            ' ClickMenu looks for the item among the drop-down items of the top-level menus.
            app.ClickMenu("mnuAbout")
            Dim about As Form = app.OpenForm("frmAbout")
            Assert.Equal({"Integrated Test Environment", "Version 8.4.6.0"}, app.OnUi(Function() {about.Controls("lblProductName").Text, about.Controls("lblVersion").Text}))
            app.Act(Sub() CType(about.Controls("OKButton"), Button).PerformClick())
            Launcher.WaitUntil(Function() Not about.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExitFileExitAndTheCloseBoxEndTheProgramAndDeleteTheDataFile()
        Dim dataFile As String = Path.Combine(SampleLayout.Setup, "User/DataFile.txt")
        ' The three ways tried are the Exit button, the File menu's Exit and closing the form as
        ' the close box would; each one gets a fresh launcher.
        For Each way As Action(Of Launcher) In {Sub(a As Launcher) a.Click("cmdExit"), Sub(a As Launcher) a.ClickMenu("mnuExit"), Sub(a As Launcher) a.Act(Sub() a.Form.Close())}
            Using app As New Launcher()
                ' The data file exists while the launcher runs; every way of exiting must delete
                ' it.
                Assert.True(File.Exists(dataFile))
                way(app)
                Assert.True(app.Ended())
                Assert.False(File.Exists(dataFile))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TheWindowComesBackWherePlacedAndAsLargeAsItWasWhenClosed()
        ' These bounds differ from the default ones, so a restored window can be told apart from a
        ' new one.
        Dim bounds As New Rectangle(70, 40, 1111, 777)
        Using app As New Launcher()
            ' The window is in the Normal state, so FormState records these bounds, and closing
            ' writes them to the registry.
            app.OnUi(Sub() app.Form.Bounds = bounds)
            app.Act(Sub() app.Form.Close())
            Assert.True(app.Ended())
        End Using
        Using app As New Launcher()
            ' The rectangle comes back unchanged only if it touches a screen's working area and is
            ' no smaller than the form's MinimumSize, as FormState.Restore requires.
            Assert.Equal(bounds, app.OnUi(Function() app.Form.Bounds))
        End Using
    End Sub
End Class
