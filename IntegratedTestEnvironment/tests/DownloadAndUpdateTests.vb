Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports Mono.Data.Sqlite

' The jobs that reach outside programs and the update server, against the local
' server stand-in and the stand-in program.
<Collection("Launcher")>
Public Class DownloadAndUpdateTests

    <Fact>
    Public Sub CheckUpdatesComparesTheServersVersionWithTheInstallers_NoUpdatesWhenTheServerIsAway()
        Using app As New Launcher()
            ' The "Up" prefix picks the Check Updates button of the exam's row; the two answers
            ' show that one exam has an update on the local server and the other does not.
            app.ClickInRow(app.Form.dynamicTable, "JN0-102", "Up")
            Assert.Equal("Updates Available: Updates available", app.Answer("OK"))
            app.ClickInRow(app.Form.dynamicTable, "SY0-301", "Up")
            Assert.Equal("No Updates Available: No updates available", app.Answer("OK"))
            ' Settings is the same object the launcher in this domain reads, so the change takes
            ' effect at once; Finally puts the address back for the later tests in the collection.
            Dim address As String = SampleLayout.Settings("ExamUpdatesUrl")
            Try
                ' Nothing is expected to listen on port 1, so the check fails to connect and a
                ' different caption is shown.
                SampleLayout.Settings("ExamUpdatesUrl") = "http://127.0.0.1:1/CE-Updates/SE/productinfo2.xml"
                app.ClickInRow(app.Form.dynamicTable, "JN0-102", "Up")
                Assert.Equal("No Updates: No updates available", app.Answer("OK"))
            Finally
                SampleLayout.Settings("ExamUpdatesUrl") = address
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HomeLinksAndTheWebsiteLinkOpenThePageThroughTheShell()
        Using app As New Launcher()
            ' ClickInRow sends LinkLabels through ClickLink, which raises the link's click
            ' directly.
            app.ClickInRow(app.Form.dynamicTable, "JN0-102", "Lnk")
            Assert.Equal("Home: You will be now directed to the home page for selected practice test", app.Answer("OK"))
            app.ShowTab(1)
            app.ClickInRow(app.Form.dynamicTableTab2, "200-301", "Lnk")
            app.Answer("OK")
            app.ClickLink(app.Find("lblLink"))
            ' The three starts may land after the clicks return, and StartedPrograms deletes the
            ' log as it reads, so the test waits until all three lines are there.
            Launcher.WaitUntil(Function() File.Exists(SampleLayout.StandInLog) AndAlso File.ReadAllLines(SampleLayout.StandInLog).Length = 3)
            ' An installed exam opens the .url file in its own folder, an available exam opens its
            ' page on the local server, and lblLink opens the web site, in the order clicked.
            Assert.Equal({SampleLayout.Started("explorer.exe", Path.Combine(SampleLayout.Folder, "JN0-102(JNCIA)/JNCIA.url")),
                          SampleLayout.Started("explorer.exe", "http://127.0.0.1:8765/home/200-301.html"),
                          SampleLayout.Started("explorer.exe", "http://www.quaderen.com")}, SampleLayout.StartedPrograms())
        End Using
    End Sub

    <Fact>
    Public Sub DownloadAndInstallRunsTheDownloadedInstallerAndCloses()
        Using app As New Launcher()
            ' The available exams' table is on the second tab.
            app.ShowTab(1)
            app.ClickInRow(app.Form.dynamicTableTab2, "200-301", "In")
            Assert.Equal("Closing Application: Application will restart after installation", app.Answer("OK"))
            ' Ended is True when the launcher's entry point returns within 20 seconds.
            Assert.True(app.Ended())
            Assert.Equal({SampleLayout.Started("download/200-301.exe", "")}, SampleLayout.StartedPrograms())
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheDownloadAndRemovesThePartFetched()
        ' A server that sends the start of a long file and then nothing: the download waits until Cancel.
        Dim slow As New TcpListener(IPAddress.Loopback, 0)
        Dim release As New Threading.ManualResetEventSlim()
        ' Port 0 lets the system choose a free port, which is read back from LocalEndpoint for the
        ' link.
        slow.Start()
        Dim serve As Task = Task.Run(Sub()
                                         Using client As TcpClient = slow.AcceptTcpClient()
                                             ' The header promises 1,000,000 bytes but only 1000
                                             ' follow, so the download's next Read blocks until
                                             ' the connection is released.
                                             Dim start As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: 1000000" & vbCrLf & vbCrLf & New String("x"c, 1000))
                                             client.GetStream().Write(start, 0, start.Length)
                                             release.Wait(30000)
                                         End Using
                                     End Sub)
        ' The dialog saves the file in the download folder under the file name taken from the URL
        ' path.
        Dim part As String = Path.Combine(SampleLayout.Folder, "download/TST-401.exe")
        Try
            Using app As New Launcher()
                ' The exam's database link is pointed at the slow server; Finally restores the
                ' local server's address.
                SetLink("TST-401", "http://127.0.0.1:" & CType(slow.LocalEndpoint, IPEndPoint).Port & "/dl/TST-401.exe")
                app.ShowTab(1)
                app.ClickInRow(app.Form.dynamicTableTab2, "TST-401", "In")
                Dim download As Form = app.OpenForm("frmDownload")
                ' The file is created only after the response headers arrive, so Cancel lands
                ' while the transfer is waiting.
                Launcher.WaitUntil(Function() File.Exists(part))
                ' Act does not wait, because the cancel is followed by a modal message box.
                app.Act(Sub() CType(download.Controls("cmdCancel"), Button).PerformClick())
                Assert.Equal("Download Cancelled: Download Cancelled by user", app.Answer("OK"))
                ' Closing the dialog while the download runs deletes the part already fetched.
                Assert.False(File.Exists(part))
                Assert.Empty(SampleLayout.StartedPrograms())
            End Using
        Finally
            ' Releasing the event lets the server task close its connection before the listener
            ' stops.
            SetLink("TST-401", "http://127.0.0.1:8765/dl/TST-401.exe")
            release.Set()
            slow.Stop()
        End Try
    End Sub

    Private Shared Sub SetLink(examNo As String, link As String)
        Using conn As SqliteConnection = SampleLayout.Database()
            Using cmd As New SqliteCommand("update AvailExams set Link = @link where ExamNo = @no", conn)
                cmd.Parameters.AddWithValue("@link", link)
                cmd.Parameters.AddWithValue("@no", examNo)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' The launcher's own update ends with End, which ends the whole process: so the program runs
    ' on its own here, and xdotool clicks its windows (each control is an X window under Mono).
    <Fact>
    Public Sub NewVersionAvailableDownloadsAndRunsTheNewInstaller()
        Using launcher As Process = SampleLayout.Bash("exec mono IntegratedTestEnvironment.exe")
            For Each window As String In {"New Version Available!", "Yes", "OK"}
                ' The three windows are found by exact title in turn, the update prompt, its Yes
                ' button and the last OK; --sync waits up to the 20-second timeout for each
                ' window, then clicks 4 pixels inside it.
                Using click As Process = SampleLayout.Bash("timeout 20 xdotool search --sync --onlyvisible --name '^" & window & "$' mousemove --window %1 4 4 click 1")
                    click.WaitForExit()
                End Using
            Next
            Assert.True(launcher.WaitForExit(20000))
            ' The new installer is started from the download folder with no arguments.
            Assert.Equal({SampleLayout.Started("download/ITESetup.exe", "")}, SampleLayout.StartedPrograms())
        End Using
    End Sub

    <Fact>
    Public Sub UninstallEntryHandsTheCodeToWindowsInstallerWithoutAWindow()
        ' This clears lines left by earlier tests, since no Launcher object is made here.
        SampleLayout.StartedPrograms()
        Using launcher As Process = SampleLayout.Bash("exec mono IntegratedTestEnvironment.exe /u={1B2C3D4E-0000-1111-2222-333344445555}")
            Assert.True(launcher.WaitForExit(20000))
            Assert.Equal(0, launcher.ExitCode)
        End Using
        Dim started As String() = SampleLayout.StartedPrograms()
        ' EndsWith checks only the program name and its arguments, not the folder it is started
        ' from.
        Assert.Single(started)
        Assert.EndsWith("msiexec.exe with arguments [/i {1B2C3D4E-0000-1111-2222-333344445555}]", started(0))
    End Sub
End Class
