Imports System.IO

''' <summary>
''' A short example host for the JunosExSim control: the control fills the window, and the menu
''' offers the host's calls. The simulator's data sits beside this program's exe.
''' </summary>
Public Class frmExample
    Inherits Form

    Private ReadOnly simulator As New JuniperExSim.JunosExSim

    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New frmExample)
    End Sub

    Public Sub New()
        Dim menu As New MenuStrip
        Dim labmenu As New ToolStripMenuItem("&Lab")
        Dim loadlab As New ToolStripMenuItem("&Load lab")
        Dim loadexp As New ToolStripMenuItem("Load &exported file")
        Text = "JunosExSim example"
        ClientSize = New Size(800, 560)
        ' Labs and exported files are both read from userconf_files beside the exe.
        For Each jcf As String In Directory.GetFiles(Path.Combine(Application.StartupPath, "userconf_files"), "*.jcf")
            Dim name As String = Path.GetFileName(jcf)
            loadlab.DropDownItems.Add(name, Nothing, Sub() simulator.load_configfile(name))
            loadexp.DropDownItems.Add(name, Nothing, Sub() simulator.load_expfile(name))
        Next
        labmenu.DropDownItems.Add(loadlab)
        labmenu.DropDownItems.Add(loadexp)
        labmenu.DropDownItems.Add("&Network diagram", Nothing, Sub() simulator.load_exhibit())
        labmenu.DropDownItems.Add("Show &answer", Nothing, Sub() simulator.Dispshans("Answer"))
        labmenu.DropDownItems.Add("&Clear", Nothing, Sub() simulator.cleartextcontent())
        menu.Items.Add(labmenu)
        simulator.Dock = DockStyle.Fill
        Controls.Add(simulator)
        Controls.Add(menu)
        MainMenuStrip = menu
        simulator.get_applicationpath = Application.StartupPath
        simulator.initialize_controls_variables()
    End Sub
End Class
