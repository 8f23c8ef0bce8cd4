Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports IntegratedTestEnvironment
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The sample layout of a run, made once by sample-layout.sh beside the launcher (this folder is the
' launcher's: it scans it for exams), and the update server's stand-in served on 127.0.0.1:8765.
' The stand-in program writes a line to StandInLog each time one of its copies is started.
Public Class SampleLayout
    Implements IDisposable
    Public Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Setup As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "QuadeRen.com/ITESetup")
    Public Shared ReadOnly StandInLog As String = Path.Combine(Path.GetTempPath(), "ite-tests-standin.log")
    Private ReadOnly server As Process

    Public Sub New()
        Dim script As String = Path.GetFullPath(Path.Combine(Folder, "../../../../sample-layout.sh"))
        Using layout As Process = Bash("""" & script & """ """ & Folder & """")
            layout.WaitForExit()
            If layout.ExitCode <> 0 Then Throw New InvalidOperationException("sample-layout.sh failed")
        End Using
        Environment.SetEnvironmentVariable("STANDIN_LOG", StandInLog)
        server = Bash("exec python3 -m http.server 8765 --bind 127.0.0.1 --directory ../update-server >/dev/null 2>&1")
        Launcher.WaitUntil(Function() Fetch("http://127.0.0.1:8765/CE-Updates/ITE.xml"))
        ' The launcher runs in this domain, where Mono's settings provider reads no config file of
        ' ours (it takes the entry assembly's, and there is none): its update addresses are pointed
        ' at the local server here, as the config that sample-layout.sh writes does in a run.
        Settings("ExamUpdatesUrl") = "http://127.0.0.1:8765/CE-Updates/SE/productinfo2.xml"
        Settings("ITEUpdateUrl") = "http://127.0.0.1:8765/CE-Updates/ITE.xml"
    End Sub

    Public Shared ReadOnly Property Settings As Configuration.ApplicationSettingsBase
        Get
            Return GetType(frmITE).Assembly.GetType("IntegratedTestEnvironment.My.MySettings").GetProperty("Default").GetValue(Nothing)
        End Get
    End Property

    Public Shared Function Bash(command As String) As Process
        Return Process.Start(New ProcessStartInfo("bash", "-c '" & command.Replace("'", "'\''") & "'") With {.UseShellExecute = False, .WorkingDirectory = Folder})
    End Function

    Private Shared Function Fetch(url As String) As Boolean
        Using client As New Net.WebClient
            client.DownloadString(url)
        End Using
        Return True
    End Function

    ' The line the stand-in program writes when it is started as program (a path under the exe's folder).
    Public Shared Function Started(program As String, arguments As String) As String
        Return "started as " & Path.Combine(Folder, program) & " with arguments [" & arguments & "]"
    End Function

    ' The launcher's database, opened directly to read or prepare what a test needs.
    Public Shared Function Database() As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & Path.Combine(Setup, "ExamDetails.mdb"))
        conn.Open()
        Return conn
    End Function

    ' The lines the stand-in program wrote since the last call.
    Public Shared Function StartedPrograms() As String()
        If Not File.Exists(StandInLog) Then Return New String() {}
        Dim lines As String() = File.ReadAllLines(StandInLog)
        File.Delete(StandInLog)
        Return lines
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub
End Class

<CollectionDefinition("Launcher")>
Public Class LauncherCollection
    Implements ICollectionFixture(Of SampleLayout)
End Class

' Starts the launcher as the program starts: the entry point of its exe (the application framework's
' Sub Main) on a thread of its own. The tests act on its windows through that thread, as a user would.
Public Class Launcher
    Implements IDisposable
    Private ReadOnly thread As Thread
    Public ReadOnly Form As frmITE

    Public Sub New(ParamArray args As String())
        SampleLayout.StartedPrograms()
        thread = New Thread(Sub() GetType(frmITE).Assembly.EntryPoint.Invoke(Nothing, New Object() {args}))
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        ' Shown: the form has loaded (Mono's flag; its Visible comes before Load).
        Dim shown As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.Instance Or BindingFlags.NonPublic)
        Form = WaitFor(Function() Application.OpenForms.OfType(Of frmITE)().FirstOrDefault(Function(f) CBool(shown.GetValue(f))))
    End Sub

    Public Shared Function WaitFor(Of T As Class)(probe As Func(Of T), Optional seconds As Integer = 20) As T
        Dim found As T = Nothing
        WaitUntil(Function()
                      found = probe()
                      Return found IsNot Nothing
                  End Function, seconds)
        Return found
    End Function

    Public Shared Sub WaitUntil(probe As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            Try
                If probe() Then Exit Sub
            Catch ex As Exception
                If DateTime.Now > deadline Then Throw
            End Try
            If DateTime.Now > deadline Then Throw New TimeoutException("waited " & seconds & " s")
            System.Threading.Thread.Sleep(100)
        Loop
    End Sub

    ' Runs on the launcher's thread and waits for the result.
    Public Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub OnUi(a As Action)
        Form.Invoke(a)
    End Sub

    ' Runs on the launcher's thread without waiting, as a click that opens a modal window.
    Public Sub Act(a As Action)
        Form.BeginInvoke(a)
    End Sub

    Public Function Find(name As String) As Control
        Return OnUi(Function() Form.Controls.Find(name, True).First())
    End Function

    Public Sub Click(name As String)
        Dim button As Button = Find(name)
        Act(Sub() button.PerformClick())
    End Sub

    ' Brings a tab to the front, as a click on it does: a button is clicked only when it shows.
    Public Sub ShowTab(index As Integer)
        Dim tabs As TabControl = Find("TabControl1")
        OnUi(Sub() tabs.SelectedIndex = index)
    End Sub

    Public Sub ClickMenu(name As String)
        Dim item As ToolStripItem = OnUi(Function() Form.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)() _
                                             .SelectMany(Function(m) m.DropDownItems.Cast(Of ToolStripItem)()).First(Function(i) i.Name = name))
        Act(Sub() item.PerformClick())
    End Sub

    ' The texts of one row of a tab's table, column by column.
    Public Function Row(table As TableLayoutPanel, rowIndex As Integer) As String()
        Return OnUi(Function() table.Controls.Cast(Of Control)().Where(Function(c) table.GetRow(c) = rowIndex) _
                        .OrderBy(Function(c) table.GetColumn(c)).Select(Function(c) c.Text.Trim()).ToArray())
    End Function

    Public Function RowOf(table As TableLayoutPanel, text As String) As Integer
        Return OnUi(Function() table.GetRow(table.Controls.Cast(Of Control)().First(Function(c) c.Text.Trim() = text)))
    End Function

    ' A control of an exam's row; its name is prefix.<index of the row's radio button>.
    Public Function InRow(table As TableLayoutPanel, examNo As String, prefix As String) As Control
        Return OnUi(Function()
                        Dim radio As RadioButton = table.Controls.OfType(Of RadioButton)().First(Function(r) r.Text.Trim() = examNo)
                        Return table.Controls.Cast(Of Control)().First(Function(c) c.Name = prefix & "." & radio.Name.Split("."c)(1))
                    End Function)
    End Function

    Public Sub ClickInRow(table As TableLayoutPanel, examNo As String, prefix As String)
        Dim control As Control = InRow(table, examNo, prefix)
        If TypeOf control Is LinkLabel Then
            ClickLink(control)
        Else
            Act(Sub() CType(control, Button).PerformClick())
        End If
    End Sub

    Public Sub ClickLink(link As LinkLabel)
        Dim onLinkClicked As MethodInfo = GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic)
        Act(Sub() onLinkClicked.Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(link.Links(0))}))
    End Sub

    Public Function OpenForm(typeName As String) As Form
        Return WaitFor(Function() OnUi(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)))
    End Function

    ' Waits for a message box, answers it with the button, and returns "caption: text".
    Public Function Answer(button As String) As String
        Dim box As Form = OpenForm("MessageBoxForm")
        Dim text As String = OnUi(Function() box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
        Act(Sub() box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick())
        WaitUntil(Function() Not box.Visible)
        Return text
    End Function

    Public Function Ended(Optional seconds As Integer = 20) As Boolean
        Return thread.Join(seconds * 1000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If thread.IsAlive Then
            Try
                Act(Sub() Application.Exit())
            Catch ex As Exception
            End Try
            thread.Join(20000)
        End If
    End Sub
End Class
