' Stand-in for the outside programs the launcher starts, none of which exists here: an exam's
' Registration.exe, uninst.exe and exam program, a downloaded installer, the Windows shell
' (explorer.exe) and Windows Installer (msiexec.exe). Copied under each of those names, it prints
' what it was started as and with which arguments, and ends. When the variable STANDIN_LOG names
' a file, the same line is also added to that file.
Imports System.IO

Module StandInProgram
    Function Main(args As String()) As Integer
        Dim line As String = "started as " & Environment.GetCommandLineArgs()(0) & " with arguments [" & String.Join(" ", args) & "]"
        Console.WriteLine(line)
        Dim log As String = Environment.GetEnvironmentVariable("STANDIN_LOG")
        If Not String.IsNullOrEmpty(log) Then File.AppendAllText(log, line & Environment.NewLine)
        Return 0
    End Function
End Module
