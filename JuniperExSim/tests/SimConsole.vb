<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Hosts the simulator as the example program does and types into its console the way a user
''' does: each key goes through the console text box's own key handling, Enter included.
''' </summary>
Public Class SimConsole
    Implements IDisposable

    Public ReadOnly Host As New Form
    Public ReadOnly Sim As New JuniperExSim.JunosExSim

    Public Sub New()
        Sim.Dock = DockStyle.Fill
        Host.Controls.Add(Sim)
        Host.Show()
        ' SendKeys types into the window that has the X input focus, as it does for a user.
        Process.Start("xdotool", "windowfocus --sync " & Host.Handle.ToInt64()).WaitForExit()
        Sim.get_applicationpath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        Sim.initialize_controls_variables()
        Pump()
    End Sub

    ''' <summary>Types the text; "~" in it is Enter, and keys such as {TAB} are written as SendKeys writes them.</summary>
    Public Sub Type(keys As String)
        ' One key at a time, as a user types: the simulator queues keys of its own after some keys.
        ' Under Mono, SendKeys types "?" without Shift.
        For Each key As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(keys.Replace("?", "+/"), "[+^%]?({[^}]+}|.)")
            SendKeys.SendWait(key.Value)
            Pump()
        Next
    End Sub

    ''' <summary>The example's session after Lab > Load lab > lab1.jcf and Enter: the prompt of R1.</summary>
    Public Shared Function OnLab(Optional lab As String = "lab1.jcf") As SimConsole
        Dim c As New SimConsole
        c.Sim.load_configfile(lab)
        c.Type("~")
        Return c
    End Function

    ''' <summary>Types one command line and Enter; returns what the console added.</summary>
    Public Function Run(line As String) As String
        Dim before As Integer = Text.Length
        Type(line & "~")
        Return Text.Substring(before)
    End Function

    ''' <summary>Opens the network diagram as the host does and lets a user act on it once it is shown.</summary>
    Public Sub Diagram(user As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim shown As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmnetdgm" And f.Visible)
                                   If shown Is Nothing Then Exit Sub
                                   timer.Stop()
                                   user(shown)
                               End Sub
        timer.Start()
        Sim.load_exhibit()
        timer.Dispose()
        Process.Start("xdotool", "windowfocus --sync " & Host.Handle.ToInt64()).WaitForExit()
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return Sim.copytofile()
        End Get
    End Property

    ' Lets the console handle the keys that the simulator queues itself (it sends {BACKSPACE} and {END}).
    Public Sub Pump()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(2)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
    End Sub
End Class
