Imports System.IO
Imports System.Management
Imports System
Imports System.Net
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Xml
Imports System.Diagnostics
Imports System.Diagnostics.FileVersionInfo
Imports System.Text

''' <summary>
''' Launcher window with two tabs whose rows are built at run time. StartApp scans the executable's
''' subfolders for installed exams, rebuilds the ExamInfo table of ExamDetails.mdb from what it
''' finds, and lays out one row per exam in dynamicTable. StartApp1 then lays out the AvailExams
''' rows in dynamicTableTab2. Each button handler finds its row from the "prefix.index" control
''' name, looks the exam up in the database, and launches an installer, uninstaller or web page.
''' While the child process runs, the handler blocks in ShellandWait.
''' </summary>
Public Class frmITE
    ''' <summary>
    ''' Tab-one controls. rdoExam, LblExam, ButtonInstall, ButtonUnInstall and ButtonUpdate share
    ''' one index per row, which is the value of NumOfExams when that row was created.
    ''' </summary>
    Private rdoExam() As RadioButton
    Private LblExam() As Label
    Private lblGrop As Label
    Private GrpBoxExam() As GroupBox
    Private LinkLabel() As LinkLabel
    ''' <summary>
    ''' Number of rows on tab one. The Create* helpers size their arrays to index NumOfExams, so it
    ''' must be raised only after every control of a row exists.
    ''' </summary>
    Private NumOfExams As Integer = 0
    Private ButtonInstall() As Button
    Private ButtonUnInstall() As Button
    Private ButtonUpdate() As Button
    ''' <summary>
    ''' Tab-two counterparts, together with lblExamArr1 and buttonDwnld. They are indexed by
    ''' NumOfAvlExams in the same way.
    ''' </summary>
    Private rdoExam1() As RadioButton
    Private lblExamArr1() As Label
    Private buttonDwnld() As Button
    ''' <summary>
    ''' Number of rows on tab two. It follows the same rule as NumOfExams and is raised by StartApp1
    ''' after each row's four controls are made.
    ''' </summary>
    Private NumOfAvlExams As Integer = 0
    ''' <summary>
    ''' ShellandWait sets this when the last process could not be started. Button_UnInstall_Click
    ''' reads it right after its call.
    ''' </summary>
    Private ShellStartFailed As Boolean = False
    ''' <summary>
    ''' Download address of a newer launcher. ITECheckUpdate fills it, and Label1_Click passes it to
    ''' frmDownload.
    ''' </summary>
    Private DwLinkForITE As String = ""
    ''' <summary>
    ''' Path handed to ShellandWait after frmDownload closes, both for exam downloads and for the
    ''' launcher update.
    ''' </summary>
    Public SLink As String = ""
    Public dynamicTable As New TableLayoutPanel
    Public dynamicTableTab2 As New TableLayoutPanel
    ''' <summary>
    ''' Field initializers run before the constructor body, so App_Path is already called while the
    ''' form is being built.
    ''' </summary>
    Dim helpfile As String = App_Path() & "\ITE-help.chm"
    Private WithEvents showIndex As System.Windows.Forms.Button
    Private WithEvents showHelp As System.Windows.Forms.Button
    Private Lastlocation As Point
    Private Lastsize As Size
    Dim lblTop As Integer = 10
    Dim lblLeft As Integer = 10

    ''' <summary>
    ''' Handles a "/u=&lt;product code&gt;" argument before any UI exists. It starts msiexec with
    ''' that code and ends the process, so the form is never shown. The argument must contain "=",
    ''' because element 1 of the split is read without a check.
    ''' </summary>
    Public Sub New()
        Dim arguments As String() = Environment.GetCommandLineArgs()
        Dim argument As String
        Dim propertyState As FormState
        For Each argument In arguments
            ' Only the text before the first "=" is compared, and in lower case, so "/U=x" matches
            ' as well.
            If argument.Split("="c)(0).ToLower() = "/u" Then
                Dim productCode As String = argument.Split("="c)(1)
                Dim systemPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
                ' msiexec is taken from the system folder, and "/i" followed by the product code
                ' is its whole argument string.
                Dim startInfo As New ProcessStartInfo(systemPath & "\msiexec.exe", "/i " & productCode)
                Process.Start(startInfo)
                ' Close and Application.Exit only queue shutdown work. The End statement that
                ' follows stops the process at once, so InitializeComponent is never reached.
                Close()
                Application.Exit()
                End
            End If
        Next
        ' This call is required by the designer.
        InitializeComponent()
        propertyState = New FormState(Me, "ITEApp")
    End Sub

    ''' <summary>
    ''' Machine-wide data folder under CommonApplicationData. It holds ExamDetails.mdb, the
    ''' User\DataFile.txt listing and the downloaded XML files. No return type is declared, so the
    ''' result is an Object that callers concatenate as text.
    ''' </summary>
    Private Function App_path1()
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\QuadeRen.com\ITESetup"
    End Function
    ''' <summary>
    ''' Looks up the Code column of FolderInfo for one exam number and returns it trimmed. With
    ''' several matches the last row read wins; with none the result is an empty string.
    ''' </summary>
    Function GetProdIDMain(ByVal strExam As String) As String
        Dim code As String = ""
        Dim Id As String = ""
        Dim processorID As String = ""
        ' Every database helper in the form opens its own connection to this Jet 4.0 .mdb and
        ' closes it before returning. The OLE DB provider binds "?" parameters by position, not by
        ' name.
        Dim conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        conn.Open()
        Dim sql1 As String = "Select Code from FolderInfo where ExamNumber = ?"
        Dim cmd1 As New OleDbCommand(sql1, conn)
        cmd1.Parameters.AddWithValue("?", Trim(strExam))
        Dim myReader1 As OleDbDataReader = cmd1.ExecuteReader()
        While myReader1.Read()
            code = myReader1.Item(0)
        End While
        conn.Close()
        Return Trim(code)
    End Function
    ''' <summary>
    ''' Builds a machine-bound identifier from three parts in order: the exam's FolderInfo Code, the
    ''' volume serial of the drive holding the executable, and the last four characters of a disk
    ''' serial. For example, code "X1", volume "123456" and disk tail "2345" give "X11234562345".
    ''' </summary>
    Function GetProdID(ByVal strExam As String) As String
        Dim code As String = ""
        Dim Id As String = ""
        Dim processorID As String = ""
        Dim conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        conn.Open()
        Dim sql1 As String
        Dim Gethdd As String = ""
        sql1 = "Select Code from FolderInfo where ExamNumber = ?"
        Dim cmd1 As New OleDbCommand(sql1, conn)
        cmd1.Parameters.AddWithValue("?", Trim(strExam))
        Dim myReader1 As OleDbDataReader = cmd1.ExecuteReader()
        While myReader1.Read()
            code = myReader1.Item(0)
        End While
        conn.Close()

        Id = GetDriveVolumeNumber()
        Gethdd = Me.GetHDD("Win32_DiskDrive", "SerialNumber")

        processorID = Trim(code) & Trim(Id) & Trim(Gethdd)
        Return Trim(processorID)
    End Function
    ''' <summary>
    ''' Returns at most the last four characters of the given WMI property. It reads the first
    ''' instance of the given class, falls back to Win32_PhysicalMedia, and finally to "AAAA".
    ''' </summary>
    Private Function GetHDD(ByVal wmiclass As String, ByVal wmiproperty As String) As String
        Dim hddcode As String = ""
        Dim result As String = ""
        Dim stValue As String = ""
        Dim mc As ManagementClass = New ManagementClass(wmiclass)
        Dim moc As ManagementObjectCollection = mc.GetInstances
        Dim mo As ManagementObject
        For Each mo In moc
            ' Only the first instance is examined, because both branches leave the loop. A missing
            ' or null property makes ToString throw; that is caught and leaves result empty, so
            ' the fallback below runs.
            If result = "" Then
                Try
                    result = mo.Item(wmiproperty).ToString()
                    Exit For
                Catch ex As Exception
                    result = ""
                    Exit For
                End Try
            End If
        Next

        ' Fallback serial source, used when the requested class yielded nothing.
        If result = "" Then
            Dim mc1 As ManagementClass = New ManagementClass("win32_physicalmedia")
            Dim moc1 As ManagementObjectCollection = mc1.GetInstances
            Dim mo1 As ManagementObject
            For Each mo1 In moc1
                Try
                    stValue = mo1.Item("SerialNumber").ToString()
                    Exit For
                Catch ex As Exception
                    stValue = ""
                    Exit For
                End Try
            Next

            ' Example: "WD-ABC12345" (11 characters) becomes "2345". A value of four characters or
            ' fewer, such as "9F", is kept whole, and an empty value becomes "AAAA".
            If stValue = "" Then
                hddcode = "AAAA"
            Else
                Select Case stValue.Length
                    Case Is > 4
                        hddcode = stValue.Substring(stValue.Length - 4)
                    Case Else
                        hddcode = stValue
                End Select
            End If
        Else
            Select Case result.Length
                Case Is > 4
                    hddcode = result.Substring(result.Length - 4)
                Case Else
                    hddcode = result
            End Select
        End If

        Return hddcode
    End Function
    ''' <summary>
    ''' Reads the volume serial number through the late-bound Scripting.FileSystemObject COM object.
    ''' Without an argument, the drive is the one holding the running executable.
    ''' </summary>
    Function GetDriveVolumeNumber(Optional ByVal DriveLetter As String = "") As String
        Dim objfso As Object, d As Object
        objfso = CreateObject("Scripting.FileSystemObject")
        If DriveLetter <> "" Then
            d = objfso.GetDrive(DriveLetter)
        Else
            ' GetDriveName reduces a full path such as "C:\Apps\ite.exe" to "C:".
            d = objfso.GetDrive(objfso.GetDriveName(Application.ExecutablePath))
        End If
        With d
            ' A drive that is not ready yields -1, which the String return type turns into "-1".
            ' Otherwise the absolute value is taken, so a serial read as negative comes back
            ' without its sign.
            If .IsReady Then
                GetDriveVolumeNumber = Math.Abs(.SerialNumber)
            Else
                GetDriveVolumeNumber = -1
            End If
        End With
        d = Nothing
        objfso = Nothing
    End Function
    ''' <summary>
    ''' Removes every space character, so "A B  C" becomes "ABC". Tabs and other white space are
    ''' kept.
    ''' </summary>
    Public Function RemoveAllSpaces(ByVal InputString As String) As String
        Dim ResultString As String
        ResultString = Replace(InputString, " ", Nothing)
        'code for removing the spaces
        RemoveAllSpaces = ResultString
    End Function
    ''' <summary>
    ''' The Boolean passed to StreamWriter is its append flag, so contents go to the end of an
    ''' existing file. The text is written in the system ANSI code page with no trailing line break,
    ''' and the function always returns 0.
    ''' </summary>
    Function writefileE(ByVal filename As String, ByVal contents As String)
        Dim charset As Boolean = True
        Dim writer As New StreamWriter(filename, charset, System.Text.Encoding.Default)
        writer.Write(contents)
        writer.Close()
        Return 0
    End Function
    ''' <summary>
    ''' Inserts one ExamInfo row. The seven values are bound by position, so their order must match
    ''' the table's columns: serial, exam number, title, installer path, uninstaller path, home
    ''' shortcut path, group.
    ''' </summary>
    Private Sub CreateDB(ByVal Sr As Integer, ByVal ExNum As String, ByVal ExTitle As String, _
                         ByVal Ins As String, ByVal UnIns As String, ByVal hm As String, ByVal grp As String)
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim sql As String = "Insert Into ExamInfo Values(?,?,?,?,?,?,?)"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", CStr(Sr))
        cmd.Parameters.AddWithValue("?", ExNum)
        cmd.Parameters.AddWithValue("?", ExTitle)
        cmd.Parameters.AddWithValue("?", Ins)
        cmd.Parameters.AddWithValue("?", UnIns)
        cmd.Parameters.AddWithValue("?", hm)
        cmd.Parameters.AddWithValue("?", grp)
        cmd.ExecuteNonQuery()
        Conn.Close()
    End Sub
    ''' <summary>
    ''' Empties ExamInfo. StartApp calls it on every load, so the table only ever reflects the exams
    ''' found on disk in that run.
    ''' </summary>
    Private Sub DeleteDB()
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim sql As String = "Delete from ExamInfo"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.ExecuteNonQuery()
        Conn.Close()
    End Sub
    ''' <summary>
    ''' Opens the vendor site by passing it to explorer.exe. On failure it shows the exception text
    ''' and then a connection hint.
    ''' </summary>
    Private Sub lblLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLink.LinkClicked
        Try
            Shell("explorer.exe http://www.quaderen.com", AppWinStyle.MinimizedFocus)
        Catch ex As Exception
            MsgBox(ex.Message)
            MsgBox("Could not open the webpage.please check your internet settings", MsgBoxStyle.Critical, "Internet Connection Error")
        End Try
    End Sub
    ''' <summary>
    ''' Folder of the running executable. List scans its subfolders for installed exams, and the
    ''' help file is read from here.
    ''' </summary>
    Function App_Path() As String
        Return My.Application.Info.DirectoryPath
    End Function
    ''' <summary>
    ''' Same as writefileE, but appends in UTF-16 and ends the text with CR LF.
    ''' </summary>
    Function writefile(ByVal filename As String, ByVal contents As String)
        Dim charset As Boolean = True
        Dim writer As New StreamWriter(filename, charset, System.Text.Encoding.Unicode)
        writer.Write(contents)
        writer.Write(vbCrLf)
        writer.Close()
        writer.Dispose()
        Return 0
    End Function
    ''' <summary>
    ''' Downloads a URL into newFile and reports success. TLS 1.2 is first set for the whole
    ''' process. The response is read into a single buffer of 1,000,001 bytes (VB array bounds are
    ''' inclusive), so at most that many bytes are saved. Any exception returns False, including the
    ''' error-status exceptions thrown by GetResponse.
    ''' </summary>
    Function GetFile(ByVal filename As String, ByVal newFile As String) As Boolean
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Dim retVal As Boolean
        Dim HttpWRequest As System.Net.HttpWebRequest = Nothing
        HttpWRequest = WebRequest.Create(filename)
        Try
            Dim HttpWResponse As System.Net.HttpWebResponse = Nothing
            HttpWResponse = HttpWRequest.GetResponse()
            Dim Str As System.IO.Stream = HttpWResponse.GetResponseStream()
            Dim data(1000000) As Byte
            Dim byteSize As Integer = data.Length
            Dim downBytes As Integer = 0
            Dim downloded As Integer
            ' byteSize is the room left in the buffer. Read may return fewer bytes than asked, so
            ' the offset advances by what arrived until Read returns 0 or the buffer is full.
            Do While (byteSize > 0)
                downloded = Str.Read(data, downBytes, byteSize)
                If downloded = 0 Then Exit Do
                downBytes = downBytes + downloded
                byteSize = byteSize - downloded
            Loop
            Dim fstr1 As New FileStream(newFile, FileMode.Create, FileAccess.Write)
            fstr1.Write(data, 0, downBytes)
            Str.Close()
            fstr1.Close()
            retVal = True
        Catch ex As Exception
            retVal = False
        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Writes a tagged listing of installed exams to User\DataFile.txt in the data folder and
    ''' returns the number of subfolders examined. Only a subfolder holding at least one .exe and
    ''' one .url is written. It gets an "Exam Name#" line with the folder name, then "Un#" for
    ''' uninst.exe or "Installer#" for any other .exe, then one "Link#" line per .url, each with a
    ''' space after "#".
    ''' </summary>
    Private Function List() As Integer
        Dim dInfo As New IO.DirectoryInfo(App_Path())
        Dim dFiles() As IO.FileInfo
        dFiles = dInfo.GetFiles("*.exe")
        Dim dChildDirectories() As IO.DirectoryInfo
        Dim indir As IO.DirectoryInfo
        dChildDirectories = dInfo.GetDirectories("*.*")
        Dim IsInstall As Boolean
        Dim SpcFile As IO.FileInfo
        Dim SpcURL As IO.FileInfo
        Dim count As Integer = 0
        ' Opened for append. StartApp recreates the file empty just before calling here, so each
        ' load starts from a blank listing.
        Dim Fs As New FileStream(App_path1() & "\User" & "\DataFile.txt", FileMode.Append, FileAccess.Write)
        Dim Sw As New StreamWriter(Fs)
        For Each indir In dChildDirectories
            If indir.FullName = App_Path() & "\User" Or indir.FullName = App_Path() & "\download" Then
            Else
                ' count is raised before the file check, so folders lacking the required files
                ' still add to the row count passed to CreateTable.
                count = count + 1
                Try
                    Dim dFolder As New IO.DirectoryInfo(indir.FullName)
                    Dim Dfiles1() As IO.FileInfo = dFolder.GetFiles("*.exe")
                    Dim DurlFiles() As IO.FileInfo = dFolder.GetFiles("*.url")
                    If Dfiles1.Length = 0 Or DurlFiles.Length = 0 Then
                        Continue For
                    End If
                    Sw.WriteLine("Exam Name#" & " " & indir.Name)
                    For Each SpcFile In Dfiles1
                        If SpcFile.Name = "uninst.exe" Then
                            Sw.WriteLine("Un#" & " " & SpcFile.FullName)
                        Else
                            Sw.WriteLine("Installer#" & " " & SpcFile.FullName)
                        End If


                    Next
                    For Each SpcURL In DurlFiles
                        Sw.WriteLine("Link#" & " " & SpcURL.FullName)

                    Next
                Catch ex As Exception
                    ' An unreadable folder is logged to the console and skipped. Lines already
                    ' written for it stay in the file.
                    Console.WriteLine("Error accessing")
                End Try
            End If
        Next
        Sw.Close()
        Return count

    End Function
    ''' <summary>
    ''' Returns the tag before the first "#", for example "Installer" from "Installer#
    ''' C:\X\setup.exe".
    ''' </summary>
    Private Function ProcessLine(ByVal line As String) As String
        Dim arr() As String = line.Split("#")
        Return arr(0)
    End Function
    ''' <summary>
    ''' Drops the last 16 characters, which is the length of "Registration.exe". So
    ''' "C:\App\NUM(Title)\Registration.exe" becomes "C:\App\NUM(Title)\". Strings shorter than 16
    ''' characters throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Function ProceesFullVer(ByVal line As String) As String
        Dim i As String = line.Substring(0, line.Length - 16)
        Return i
    End Function
    ''' <summary>
    ''' Returns the text between the first and second "#", keeping the leading space that List
    ''' writes. A line without "#" throws IndexOutOfRangeException.
    ''' </summary>
    Private Function Process1(ByVal line As String) As String
        Dim arr() As String = line.Split("#")
        Return arr(1)
    End Function
    ''' <summary>
    ''' Takes the exam number from an "Exam Name" line: " NUM(Title)" is cut at the first "(" to "
    ''' NUM", leading space included.
    ''' </summary>
    Private Function ForExamNumber(ByVal line As String) As String
        Dim arr() As String = line.Split("#")
        Dim arr1() As String = arr(1).Split("(")
        Return arr1(0)
    End Function
    ''' <summary>
    ''' Returns the title inside the last parentheses. For " ABC(Title)" the "(" is at index 4, so
    ''' Pos = 6 (Mid is 1-based and starts just after it) and Len = 11 - 6 = 5. That gives "Title"
    ''' without the closing ")", and the trims then strip outer spaces.
    ''' </summary>
    Private Function ForExamName(ByVal line As String) As String
        Dim arr() As String = line.Split("#")
        Dim Ename As String = ""
        Dim Pos As Integer = arr(1).LastIndexOf("(") + 2
        Dim Len As Integer = arr(1).Length - (Pos)
        Ename = Mid(arr(1), Pos, Len)
        Ename = LTrim(Ename)
        Ename = RTrim(Ename)
        Return Ename
    End Function
    ''' <summary>
    ''' Builds the display caption. Two fixed titles, or their short codes, map to fixed captions.
    ''' Otherwise " Exam Simulator" is appended, unless the result would exceed 35 characters, in
    ''' which case " Exam Sim" is used instead. A 20-character name gives exactly 35 and keeps the
    ''' long suffix; a 21-character name gets the short one.
    ''' </summary>
    Private Function CheckSpc(ByVal str As String) As String
        Dim st As String = ""
        Dim NWSim As String = " Exam Sim"
        Dim Exc1 As String = " Exam Simulator"
        Dim TStr As String = str & Exc1
        Dim NewStr As String = ""
        If Trim(str) = Trim("CCNA Exam Sim W/ Network Sim") Or Trim(str) = "CBTCCNA" Then
            NewStr = "CCNA Exam Sim W/Network Sim"
        ElseIf Trim(str) = Trim("JNCIA-Junos Exam Sim W/ Network Sim") Or Trim(str) = "JNCIA" Then
            NewStr = "JNCIA Exam Sim W/ Network Sim"
        ElseIf TStr.Length > 35 Then
            NewStr = str & NWSim
        Else
            NewStr = str & Exc1
        End If
        Return NewStr
    End Function
    ''' <summary>
    ''' Group heading on tab two: an underlined label in column 0 of row i, spanning all four
    ''' columns.
    ''' </summary>
    Private Sub CreateLabelGrp(ByVal s As String, ByVal i As Integer)
        Dim label1 As New Label
        label1.Size = New Size(100, 40)
        label1.Name = "label1" & s
        label1.Text = s
        label1.AutoSize = False
        label1.TextAlign = ContentAlignment.BottomLeft
        label1.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Underline, GraphicsUnit.Point, 0)
        dynamicTableTab2.SetColumn(label1, 0)
        dynamicTableTab2.SetRow(label1, i)
        dynamicTableTab2.SetColumnSpan(label1, 4)
        dynamicTableTab2.Controls.Add(label1)

    End Sub
    ''' <summary>
    ''' Starts a file through the shell and blocks the UI thread until that process exits, so a
    ''' hidden form stays hidden until the child closes. ShellStartFailed is cleared first, so it
    ''' describes only this call. A start failure sets the flag and shows a message instead of
    ''' throwing.
    ''' </summary>
    Public Sub ShellandWait(ByVal ProcessPath As String)
        ShellStartFailed = False
        Try
            Dim myProcess As Process = New Process
            myProcess.StartInfo.FileName = ProcessPath
            ' With UseShellExecute, the path may be any file the shell can open, not only an
            ' executable.
            myProcess.StartInfo.UseShellExecute = True

            myProcess.Start()
            myProcess.WaitForExit()
            myProcess.Close()
        Catch exception As Exception
            ShellStartFailed = True
            MessageBox.Show("Could not start process ", "Error")
        End Try
    End Sub
    ''' <summary>
    ''' Start Exam handler. The sender's name "In.N" gives the row index N. Checking that radio
    ''' button unchecks the others in the same table, so the loop below lands on row N and reads its
    ''' exam number.
    ''' </summary>
    Private Sub Button_Install_Click(sender As Object, e As EventArgs)
        Dim radio As Integer
        Dim ExamNum As String = ""
        Dim filename As String = ""
        Dim pos As String = ""
        Dim SelType As String = ""
        Dim strip As String = ""
        strip = sender.name
        Dim strArr() = Split(Trim(strip), ".")
        SelType = strArr(1)
        ' SelType is a string that VB converts to an Integer index here. A name without a number
        ' after the dot would throw.
        rdoExam(SelType).Checked = True
        For radio = 0 To NumOfExams - 1
            If rdoExam(radio).Checked = True Then
                ExamNum = rdoExam(radio).Text
                pos = radio
            End If
        Next

        ' ExamInfo supplies the installer path, exam number and title. FolderInfo then supplies
        ' the folder and executable that start the exam.
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim val As String = ""
        Dim ExamTitle As String = ""
        Dim sql As String = "Select Installer,ExamNum,ExamTitle from ExamInfo where ExamNum = ?"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", ExamNum)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            filename = myReader.Item(0)
            val = myReader.Item(1)
            ExamTitle = myReader.Item(2)
        End While
        Conn.Close()

        filename = Trim(filename)
        Dim folder As String = ""
        Dim fullfolder As String = ""
        Dim StartExe As String = ""
        Dim Conn1 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn1.Open()
        Dim sql1 As String = "Select FolderName,ExeName from FolderInfo where ExamNumber = ?"
        Dim cmd1 As New OleDbCommand(sql1, Conn1)
        cmd1.Parameters.AddWithValue("?", Trim(ExamNum))
        Dim myReader1 As OleDbDataReader = cmd1.ExecuteReader()
        While myReader1.Read()
            folder = myReader1.Item(0)
            StartExe = myReader1.Item(1)
        End While
        Conn1.Close()
        ' The exam executable sits beside the installer: the installer's folder, then FolderName,
        ' then ExeName. For example, installer "C:\App\NUM(Title)\Registration.exe" with folder
        ' "Exam" and exe "run.exe" gives "C:\App\NUM(Title)\Exam\run.exe".
        fullfolder = ProceesFullVer(filename)
        StartExe = Trim(fullfolder & folder & "\" & StartExe)
        ' Activation data lives in the data folder under "<exam number>(<title>)\<folder>". A
        ' PassFile.enc in its user subfolder selects the activated path.
        Dim ActivateFile As String = Trim(App_path1() & "\" & Trim(val) & "(" & Trim(ExamTitle) & ")" & "\" & folder)
        ' When the file exists, clsReg.IsMainValid receives the FolderInfo code, the activation
        ' folder, and the first character of the executable's directory. The exam starts only if
        ' it returns True.
        If (IO.File.Exists(ActivateFile & "\user" & "\PassFile.enc")) Then
            Dim obj1 As New clsRegMain.clsReg
            Dim userRespMain As Boolean
            Dim ProRegerID As String = GetProdIDMain(ExamNum).ToString
            Dim driveletter1 As String = My.Application.Info.DirectoryPath
            Dim driveMain As String = driveletter1.Substring(0, 1)
            userRespMain = obj1.IsMainValid(ProRegerID, ActivateFile, driveMain)

            If userRespMain Then
                Me.Hide()
                ShellandWait(StartExe)
                Me.Show()
                Exit Sub
            Else

                MsgBox("Activation key error")
                Exit Sub
            End If
        Else
            ' When no PassFile.enc exists, the stored installer runs instead. If it is the
            ' registration program, the launcher reappears afterward; any other installer is
            ' followed by Application.Exit.
            If filename.Contains("Registration.exe") Then
                Me.Hide()
                ShellandWait(filename)
                Me.Show()
                Exit Sub
            Else
                Me.Hide()
                ShellandWait(filename)
                Application.Exit()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uninstall handler. It finds the row the same way as the Start Exam handler, then runs the
    ''' stored uninstaller after a Yes answer.
    ''' </summary>
    Private Sub Button_UnInstall_Click(sender As Object, e As EventArgs)
        Dim Uninstchk As Boolean = False
        Dim radio As Integer
        Dim ExamNum As String = ""
        Dim filename As String = ""
        Dim pos As String = ""
        Dim strip As String = ""
        Dim strArr() As String
        Dim SelType As String = ""
        Dim ExamString As String = ""
        strip = sender.name
        strArr = Split(Trim(strip), ".")
        SelType = strArr(1)
        rdoExam(SelType).Checked = True

        For radio = 0 To NumOfExams - 1
            If rdoExam(radio).Checked = True Then
                ExamNum = rdoExam(radio).Text
                pos = radio
                ExamString = rdoExam(radio).Text & "(" & LblExam(radio).Text & ")"
            End If
        Next

        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim uninst As String = ""
        Dim sql As String = "Select Uninstaller,ExamTitle from ExamInfo where ExamNum = ?"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", ExamNum)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            filename = myReader.Item(0)
            uninst = myReader.Item(1)
        End While
        Conn.Close()
        filename = Trim(filename)

        If MsgBox("Do you want to uninstall this exam from your computer?", MsgBoxStyle.YesNo, "Uninstall Exam") = MsgBoxResult.Yes Then
            Me.Hide()
            ShellandWait(filename)
            ' Only a failure to start is checked. Once the uninstaller has been launched,
            ' AvailExams is set back to Installed='NO' regardless of its outcome.
            If Not ShellStartFailed Then updateDB1(ExamNum)

        End If
        ' Runs for both answers. After a No the form is still visible, and Show then has no
        ' effect.
        Me.Show()

    End Sub
    ''' <summary>
    ''' Check Updates handler. It compares the FileVersion of the exam's installer with the latest
    ''' version listed in the feed named by My.Settings.ExamUpdatesUrl.
    ''' </summary>
    Private Sub ButtonUpdate_Click(sender As Object, e As EventArgs)
        Dim radio As Integer
        Dim val1 As String = ""
        Dim ExamNum As String = ""
        Dim filename As String = ""
        Dim strip As String = ""
        Dim strArr() As String
        Dim SelType As String = ""

        strip = sender.name
        strArr = Split(Trim(strip), ".")
        SelType = strArr(1)
        rdoExam(SelType).Checked = True
        For radio = 0 To NumOfExams - 1
            If rdoExam(radio).Checked = True Then
                ExamNum = rdoExam(radio).Text
                val1 = radio
            End If
        Next
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()

        Dim val As String = ""
        Dim sql As String = "Select Installer from ExamInfo where ExamNum = ?"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", ExamNum)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()

            val = myReader.Item(0)
        End While
        Conn.Close()
        Dim LatestVER As String = ""
        Dim CurVER As String = ""
        Dim url As String = ""
        Dim fileN As String = ""
        Dim XmlUrl As String = My.Settings.ExamUpdatesUrl
        fileN = App_path1() & "\productinfo2.xml"
        Dim product1 As String = ExamNum
        ' GetVersionInfo needs an existing file and throws FileNotFoundException when the stored
        ' path is gone.
        Dim FileTitile As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Trim(val))
        Dim CurrVer As String = FileTitile.FileVersion
        If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
            Dim retVal As Boolean = GetFile(XmlUrl, fileN)
            If retVal = True Then
                Dim xml As New XmlDocument
                ' With no resolver set, the loaded document cannot pull in external DTDs or
                ' entities.
                xml.XmlResolver = Nothing
                xml.Load(fileN)
                ' Each product/productinfo node is matched on its first child against the exam
                ' number. Children 1 and 4 hold the version and the download address, so matching
                ' depends on the feed's element order. If several nodes match, the last one wins.
                Dim xn As XmlNodeList = xml.SelectNodes("product/productinfo")
                For Each sp As XmlNode In xn
                    Dim Product As String = sp.ChildNodes.Item(0).InnerText
                    If Trim(Product) = Trim(ExamNum) Then
                        LatestVER = sp.ChildNodes.Item(1).InnerText
                        url = sp.ChildNodes.Item(4).InnerText
                    End If
                Next
                If LatestVER = "" Or url = "" Then
                    MsgBox("No updates available", MsgBoxStyle.Exclamation, "No Updates")
                    Exit Sub
                End If
            Else
                MsgBox("No updates available", MsgBoxStyle.Exclamation, "No Updates")
                Exit Sub
            End If
        Else
            MsgBox("Please check your internet connection", MsgBoxStyle.Exclamation, "No Internet Connection")
            Exit Sub
        End If

        Dim strArrLatestver() As String = Split(Trim(LatestVER), ".")
        Dim strArrCurver() As String = Split(Trim(CurrVer), ".")
        If New Version(CInt(Trim(strArrLatestver(0))), CInt(Trim(strArrLatestver(1))), CInt(Trim(strArrLatestver(2))), 0) > New Version(CInt(Trim(strArrCurver(0))), CInt(Trim(strArrCurver(1))), CInt(Trim(strArrCurver(2))), CInt(Trim(strArrCurver(3)))) Then
            MsgBox("Updates available", MsgBoxStyle.OkOnly, "Updates Available")

        Else
            MsgBox("No updates available", MsgBoxStyle.Exclamation, "No Updates Available")
        End If
    End Sub
    ''' <summary>
    ''' Home link handler on tab one. It opens the exam's stored Home path, the .url shortcut found
    ''' by List, through explorer.exe when a network interface is up.
    ''' </summary>
    Private Sub LinkLabel_linkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim radio As Integer
        Dim ExamNum As String = ""
        Dim filename As String = ""
        Dim pos As String = ""
        Dim strip As String = ""
        Dim SelType As String = ""
        strip = sender.name
        Dim strArr() = Split(Trim(strip), ".")
        SelType = strArr(1)
        rdoExam(SelType).Checked = True
        For radio = 0 To NumOfExams - 1
            If rdoExam(radio).Checked = True Then
                ExamNum = rdoExam(radio).Text
                pos = radio
            End If
        Next

        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()

        Dim sql As String = "Select Home from ExamInfo where ExamNum = ?"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", ExamNum)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            filename = myReader.Item(0)

        End While
        Conn.Close()

        Try
            ' GetIsNetworkAvailable only reports that some interface is up. It does not show that
            ' the page is reachable.
            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
                Try
                    MsgBox("You will be now directed to the home page for selected practice test", MsgBoxStyle.OkOnly, "Home")
                    Dim strPath As String = "explorer.exe " & Trim(filename)
                    Shell(strPath, AppWinStyle.MinimizedFocus)

                Catch exception As Exception
                    MsgBox("Could not start the process", MsgBoxStyle.Exclamation, "Error")

                End Try
            Else
                MsgBox("Please check your internet connection", MsgBoxStyle.Exclamation, "No Internet Connection")
            End If

        Catch ex As Exception
            MsgBox("Could not open the webpage.Please check your internet settings", MsgBoxStyle.Critical, "Internet Connection Error")
        End Try

    End Sub
    ''' <summary>
    ''' Fills tab two from AvailExams. It counts visible rows and distinct groups to size the table,
    ''' then for each group adds a heading followed by every visible exam of that group, ordered by
    ''' ExamName. Row numbers run on continuously: group A with two exams and group B with one use
    ''' heading 0, exams 1–2, heading 3, exam 4. That is five rows for three exams and two groups.
    ''' </summary>
    Private Sub StartApp1()
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim sql As String
        Dim QueryResult As Integer = 0
        Dim Vchk As String = "yes"
        ' Visible is compared with the fixed literal 'yes'. The group query below ignores Visible,
        ' so a group holding only hidden exams still gets a heading.
        sql = "Select count(*) from AvailExams Where Visible='" & Vchk & "'"
        Dim cmd As New OleDbCommand(sql, Conn)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            QueryResult = myReader.Item(0)
        End While
        Dim QryResult1 As New List(Of String)
        Dim sql1 As String = "Select DISTINCT Group from AvailExams"
        Dim cmd1 As New OleDbCommand(sql1, Conn)
        Dim myReader1 As OleDbDataReader = cmd1.ExecuteReader()
        While myReader1.Read()

            QryResult1.Add(myReader1.Item(0))
        End While

        Dim i As Integer = 0
        CreateTableFortab2(QueryResult + QryResult1.Count)
        For r As Integer = 0 To QryResult1.Count - 1
            CreateLabelGrp(QryResult1.Item(r), i)
            ' The whole visible list is read again for every group and filtered in code on column
            ' 6.
            Dim sql2 As String = "Select * from AvailExams Where Visible='" & Vchk & "'order by ExamName"
            Dim Titles As Integer
            Dim Productname As String = ""
            Dim Link As String = ""
            Dim Ins As String = ""
            Dim UnInst As String = ""
            Dim Home As String = ""
            Dim GetGroup As String = ""
            Dim cmd2 As New OleDbCommand(sql2, Conn)
            Dim myReader2 As OleDbDataReader = cmd2.ExecuteReader()
            While myReader2.Read()
                ' Columns are read by position. Column 1 is the exam number shown on the radio
                ' button and used by the handlers' queries, column 2 is the caption text, column 5
                ' disables the row when it trims to "Yes", and column 6 is the group.
                Titles = myReader2.Item(0)
                Productname = myReader2.Item(1)
                Link = myReader2.Item(2)
                Ins = myReader2.Item(3)
                Home = myReader2.Item(4)
                UnInst = myReader2.Item(5)
                GetGroup = myReader2.Item(6)
                If GetGroup = QryResult1.Item(r) Then
                    i = i + 1
                    CreateOptButton(Productname, UnInst, i)
                    CreateLabelP1(Link, UnInst, i)
                    CreateButtonP1(Ins, UnInst, i)
                    CreateHomeLink(Home, UnInst, i)
                    ' Raised only after the four Create* calls, because all of them index their
                    ' arrays with the current NumOfAvlExams.
                    NumOfAvlExams = NumOfAvlExams + 1
                End If
            End While
            myReader2.Close()

            ' Moves i to the next free row, where the following group's heading goes.
            i = i + 1
        Next

        Conn.Close()
    End Sub

    ''' <summary>
    ''' Tab-two home link handler. It finds the row the same way as the others, but through rdoExam1
    ''' and NumOfAvlExams, and reads the HomeLink column of AvailExams.
    ''' </summary>
    Private Sub LinkLabel_HomeClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim radio As Integer
        Dim ExamNum As String = ""
        Dim filename As String = ""
        Dim pos As String = ""
        Dim strip As String = ""
        Dim SelType As String = ""
        strip = sender.name
        Dim strArr() = Split(Trim(strip), ".")
        SelType = strArr(1)
        rdoExam1(SelType).Checked = True
        For radio = 0 To NumOfAvlExams - 1
            If rdoExam1(radio).Checked = True Then
                ExamNum = rdoExam1(radio).Text
                pos = radio
            End If
        Next

        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()

        Dim sql As String = "Select HomeLink from AvailExams where ExamNo = ?"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", ExamNum)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            filename = myReader.Item(0)

        End While
        Conn.Close()

        Try
            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
                Try
                    MsgBox("You will be now directed to the home page for selected practice test", MsgBoxStyle.OkOnly, "Home")
                    Dim strPath As String = "explorer.exe " & Trim(filename)
                    Shell(strPath, AppWinStyle.MinimizedFocus)

                Catch exception As Exception
                    MsgBox("Could not start the process", MsgBoxStyle.Exclamation, "Error")

                End Try
            Else
                MsgBox("Please check your internet connection", MsgBoxStyle.Exclamation, "No Internet Connection")
            End If

        Catch ex As Exception
            MsgBox("Could not open the webpage.Please check your internet settings", MsgBoxStyle.Critical, "Internet Connection Error")
        End Try

    End Sub
    ''' <summary>
    ''' Tab-two download handler. It hands the exam's Link to frmDownload as a modal dialog. If the
    ''' dialog leaves usrresp True, the download is reported as cancelled. Otherwise the path in
    ''' SLink is run and waited for, and the launcher then exits.
    ''' </summary>
    Private Sub Button_dwnl_Click(sender As Object, e As EventArgs)
        Dim radio As Integer
        Dim SLinkToD As String = ""
        Dim ExamNum As String = ""
        Dim Pos As String = ""
        Dim strip As String = ""
        strip = sender.name
        Dim strArr() = Split(Trim(strip), ".")
        Dim SelType As String = strArr(1)

        rdoExam1(SelType).Checked = True

        For radio = 0 To NumOfAvlExams - 1
            If rdoExam1(radio).Checked = True Then
                ExamNum = rdoExam1(radio).Text
                Pos = radio
            End If
        Next
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim sql As String = "Select Link from AvailExams where ExamNo = ?"
        Dim cmd As New OleDbCommand(sql, Conn)
        cmd.Parameters.AddWithValue("?", ExamNum)
        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            SLinkToD = myReader.Item(0)
        End While
        Conn.Close()
        SLinkToD = Trim(SLinkToD)
        If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
            ' frmDownload is the default form instance, so its fields keep their values between
            ' dialogs and are reset before each show.
            frmDownload.usrresp = False
            frmDownload.DwCancel = False
            frmDownload.url = SLinkToD
            frmDownload.ShowDialog()
            If frmDownload.usrresp = True Then
                MsgBox("Download Cancelled by user", MsgBoxStyle.Critical, "Download Cancelled")
            Else
                MsgBox("Application will restart after installation", MsgBoxStyle.Information, "Closing Application")
                ShellandWait(Trim(SLink))
                Application.Exit()
            End If
        Else
            MsgBox("No internet connection", MsgBoxStyle.Information, "No Internet Connection")
        End If
    End Sub

    ''' <summary>
    ''' GetBytes never emits the UTF-8 preamble, so an empty string writes zero bytes. File.Create
    ''' has already left the file empty.
    ''' </summary>
    Private Shared Sub AddText(ByVal fs As FileStream, ByVal value As String)
        Dim info As Byte() = New UTF8Encoding(True).GetBytes(value)
        fs.Write(info, 0, info.Length)
    End Sub
    ''' <summary>
    ''' Startup sequence for tab one. It empties ExamInfo, recreates an empty DataFile.txt, lets
    ''' List fill it, then parses it into ExamInfo rows while marking each exam found as installed
    ''' in AvailExams. The rows are then grouped and laid out in dynamicTable, and StartApp1 builds
    ''' tab two last.
    ''' </summary>
    Private Sub StartApp()
        Dim GrpCount As Integer
        Dim Productnm As String = ""
        Dim Link As String = ""
        Dim Exe As String = ""
        Dim Rep As Integer = 0
        Dim Ins As String = ""
        Dim UnIns As String = ""
        Dim Home As String = ""
        Dim grp As String = ""
        Dim LineCount As Integer = 0

        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        Conn.Open()
        Dim line As String
        DeleteDB()
        Dim Duser As Integer = 0

        Dim filePath As String = App_path1() & "\User" & "\DataFile.txt"

        Dim fs As FileStream = File.Create(filePath)
        AddText(fs, "")
        fs.Close()
        Dim ExamCount As Integer = List()
        CreateTable(ExamCount)

        Dim reader As StreamReader = New StreamReader(filePath, System.Text.Encoding.Default)
        reader.BaseStream.Seek(0, SeekOrigin.Begin)
        ' Each line is classified by its tag. "Exam Name" gives the title and exam number,
        ' "Installer" the installer path, "Un" the uninstaller, and "Link" the .url shortcut. Rep
        ' counts tagged lines, and the fourth since the last record writes an ExamInfo row. A
        ' folder with uninst.exe, one other .exe and one .url therefore yields exactly one row.
        While reader.Peek() <> -1
            line = reader.ReadLine()
            LineCount = LineCount + 1
            Dim temp As String = ProcessLine(line)
            If InStr(temp, "Exam Name") Then
                Productnm = ForExamName(line)
                Exe = ForExamNumber(line)
                ' One exam number has its group fixed here. All others take the Group of the
                ' matching AvailExams row; without a match, grp keeps the previous exam's value.
                If Trim(Exe) = Trim("SY0-301") Then
                    grp = "CompTIA"
                Else
                    Dim sql1 As String = "Select Group from AvailExams where ExamNo=?"
                    Dim cmd1 As New OleDbCommand(sql1, Conn)
                    cmd1.Parameters.AddWithValue("?", Trim(Exe))
                    Dim myReader1 As OleDbDataReader = cmd1.ExecuteReader()
                    While myReader1.Read()
                        grp = Trim(myReader1.Item(0))
                    End While
                    myReader1.Close()
                End If

                Rep = Rep + 1
            End If
            If InStr(temp, "Installer") Then
                ' The variable names cross over. The Installer path is kept in Link, the
                ' uninstaller in Ins and the shortcut in Home, and CreateDB receives them in that
                ' order as installer, uninstaller and home.
                Link = Process1(line)
                Rep = Rep + 1
            End If
            If InStr(temp, "Un") Then
                Ins = Process1(line)
                Rep = Rep + 1
            End If
            If InStr(temp, "Link") Then
                Home = Process1(line)
                Rep = Rep + 1
            End If
            If Rep = 4 Then
                CreateDB(Duser, Exe, Productnm, Link, Ins, Home, grp)
                ' Marks the exam installed in AvailExams, so StartApp1 later disables its download
                ' row on tab two.
                updateDB(Exe)
                Duser = Duser + 1
                Rep = 0
            End If

        End While
        reader.Close()
        Dim examGroups As New List(Of String)
        Dim sql As String = "Select DISTINCT Group from ExamInfo"
        Dim cmd As New OleDbCommand(sql, Conn)

        Dim myReader As OleDbDataReader = cmd.ExecuteReader()
        While myReader.Read()
            examGroups.Add(myReader.Item(0))
        End While
        myReader.Close()
        Dim myRWCount As Integer = 0
        ' CreateTable runs a second time here. It clears the column and row styles before adding
        ' them again.
        CreateTable(NumOfExams + examGroups.Count)
        ' Uses the same heading-then-rows layout as StartApp1, but over ExamInfo. Column 1 (the
        ' exam number) becomes the radio text that the handlers query by, and column 2 (the title)
        ' becomes the label.
        For LineCount = 0 To examGroups.Count - 1
            CreateLabelGrp1(examGroups.Item(LineCount), myRWCount)
            Dim sql1 As String = "Select * from ExamInfo"
            Dim Titles As Integer
            Dim Productnm1 As String = ""
            Dim Link1 As String = ""
            Dim Ins1 As String = ""
            Dim UnIns1 As String = ""
            Dim Home1 As String = ""
            Dim grp1 As String = ""
            Dim cmd1 As New OleDbCommand(sql1, Conn)
            Dim myReader1 As OleDbDataReader = cmd1.ExecuteReader()
            While myReader1.Read()
                Titles = myReader1.Item(0)
                Productnm1 = myReader1.Item(1)
                Link1 = myReader1.Item(2)
                Ins1 = myReader1.Item(3)
                UnIns1 = myReader1.Item(4)
                Home1 = myReader1.Item(5)
                grp1 = myReader1.Item(6)
                If grp1 = examGroups.Item(LineCount) Then
                    myRWCount = myRWCount + 1
                    CreateRadioButton(Productnm1, myRWCount)
                    CreateLabel(Link1, myRWCount)
                    CreateButton(Ins1, myRWCount)
                    ' NumOfExams is raised only after all six controls of the row exist. Each
                    ' Create* call uses it as the array index and as the "X.N" name suffix.
                    CreateButton1(myRWCount)
                    CreateButtonUn(UnIns1, myRWCount)
                    CreateLinkLabel(Home, myRWCount)
                    NumOfExams = NumOfExams + 1
                End If
            End While
            myReader1.Close()
            myRWCount = myRWCount + 1
        Next
        ' Runs after tab one is built, so AvailExams already carries the Installed flags set
        ' above.
        StartApp1()

    End Sub
    ''' <summary>
    ''' Six-column layout for tab one with ExNum + 1 fixed rows of 40 pixels, because the loop bound
    ''' is inclusive. ExNum arrives as a String and is converted implicitly.
    ''' </summary>
    Private Sub CreateTable(ByVal ExNum As String)

        dynamicTable.Location = New Point(30, 150)
        dynamicTable.Name = "TableControls"
        dynamicTable.AutoScroll = True
        dynamicTable.ColumnCount = 6
        dynamicTable.RowCount = ExNum
        dynamicTable.Dock = DockStyle.Fill
        dynamicTable.ColumnStyles.Clear()
        dynamicTable.RowStyles.Clear()
        dynamicTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40))
        dynamicTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 65))
        dynamicTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 28))
        dynamicTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 28))
        dynamicTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 38))
        dynamicTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 14))

        Dim rowPercent As Double

        If ExNum = 0 Then
            rowPercent = 1
        Else
            rowPercent = 100 / ExNum
        End If
        Dim j As Integer = 0
        For j = 0 To ExNum
            dynamicTable.RowStyles.Add(New RowStyle(SizeType.Absolute, 40))
        Next
        Panel1.Controls.Add(dynamicTable)
        AddHandler dynamicTable.MouseEnter, AddressOf Table_Mouse_Enter_2
    End Sub
    ''' <summary>
    ''' Gives the table focus when the pointer enters it, so mouse-wheel input scrolls it.
    ''' </summary>
    Private Sub Table_Mouse_Enter_2(sender As Object, e As EventArgs)
        sender.focus()
    End Sub
    ''' <summary>
    ''' Four-column layout for tab two: ExNum fixed 40-pixel rows plus a final 100% row that takes
    ''' the leftover height. Unlike CreateTable, it adds column styles without clearing the existing
    ''' ones first.
    ''' </summary>
    Private Sub CreateTableFortab2(ByVal ExNum As String)

        dynamicTableTab2.Location = New Point(30, 150)
        dynamicTableTab2.Name = "TableControls1"
        dynamicTableTab2.AutoScroll = True
        dynamicTableTab2.ColumnCount = 4
        dynamicTableTab2.RowCount = ExNum
        dynamicTableTab2.Dock = DockStyle.Fill
        dynamicTableTab2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40))
        dynamicTableTab2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        dynamicTableTab2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        dynamicTableTab2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20))

        Dim rowPercent As Double

        If ExNum = 0 Then
            rowPercent = 1
        Else
            rowPercent = 100 / ExNum
        End If
        Dim j As Integer = 0
        For j = 0 To ExNum - 1
            dynamicTableTab2.RowStyles.Add(New RowStyle(SizeType.Absolute, 40))
        Next
        dynamicTableTab2.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        Tab2MainPanel.Controls.Add(dynamicTableTab2)
        AddHandler dynamicTableTab2.MouseEnter, AddressOf Table_Mouse_Enter
    End Sub
    Private Sub Table_Mouse_Enter(sender As Object, e As EventArgs)
        sender.focus()
    End Sub
    ''' <summary>
    ''' Marks an exam not installed in AvailExams after its uninstaller has run.
    ''' </summary>
    Private Sub updateDB1(ByVal ExNum As String)
        Dim conn1 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        conn1.Open()
        Dim sql As String = "Update AvailExams Set Installed='NO' Where ExamNo=?"
        Dim cmd As New OleDbCommand(sql, conn1)
        cmd.Parameters.AddWithValue("?", Trim(ExNum))
        cmd.ExecuteNonQuery()
        conn1.Close()
    End Sub
    ''' <summary>
    ''' Marks an exam installed in AvailExams. StartApp calls it for each exam found on disk.
    ''' </summary>
    Private Sub updateDB(ByVal ExNum As String)
        Dim conn1 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & App_path1() & "\ExamDetails.mdb;Persist Security Info=True;Jet OLEDB:Database Password=ExamPassword")
        conn1.Open()
        Dim sql As String = "Update AvailExams Set Installed='Yes' Where ExamNo=?"
        Dim cmd As New OleDbCommand(sql, conn1)
        cmd.Parameters.AddWithValue("?", Trim(ExNum))
        cmd.ExecuteNonQuery()
        conn1.Close()
    End Sub
    ''' <summary>
    ''' Both tabs are built before the launcher update check runs, and that check swallows its own
    ''' errors.
    ''' </summary>
    Private Sub frmITE_Load(sender As Object, e As EventArgs) Handles Me.Load
        StartApp()
        ITECheckUpdate()

    End Sub
    Private Sub ITECheckUpdate()

        Dim path As String = App_path1() & "\ITE.xml"
        Dim url1 As String = My.Settings.ITEUpdateUrl
        Dim vProduct As String = ""
        Dim vVersion As String = ""
        Dim vUrl As String = ""
        Dim strCurrVer As String
        strCurrVer = My.Application.Info.Version.ToString
        Try

            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
                If GetFile(url1, path) Then
                    Dim xml As New XmlDocument
                    xml.XmlResolver = Nothing
                    xml.Load(path)
                    Dim xn As XmlNodeList = xml.SelectNodes("product")
                    For Each sp As XmlNode In xn
                        vProduct = sp.ChildNodes.Item(0).InnerText
                        vVersion = sp.ChildNodes.Item(1).InnerText
                        vUrl = sp.ChildNodes.Item(2).InnerText
                    Next

                    File.Delete(path)
                End If

                Dim strArrLatestver() As String = Split(Trim(vVersion), ".")
                Dim strArrCurver() As String = Split(Trim(strCurrVer), ".")
                If New Version(CInt(Trim(strArrLatestver(0))), CInt(Trim(strArrLatestver(1))), CInt(Trim(strArrLatestver(2))), CInt(Trim(strArrLatestver(3)))) > New Version(CInt(Trim(strArrCurver(0))), CInt(Trim(strArrCurver(1))), CInt(Trim(strArrCurver(2))), CInt(Trim(strArrCurver(3)))) Then
                    Label1.Visible = True
                    DwLinkForITE = Trim(vUrl)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Asks for confirmation, downloads the launcher through frmDownload, runs SLink, then ends the
    ''' process with End. End skips the normal closing events. The MsgBox result is cast to
    ''' DialogResult, and both enumerations give Yes the value 6.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        Try
            Dim result As DialogResult = CType(MsgBox("New Integrated Test Environment is available.Do you want to update now?", MsgBoxStyle.YesNo, "Updates Available"), DialogResult)
            If result = DialogResult.Yes Then
                frmDownload.url = Trim(DwLinkForITE)
                frmDownload.ShowDialog()
                Me.Hide()
                MsgBox("Closing the Integrated Test Environment for updation", MsgBoxStyle.Information, "Closing Application")
                ShellandWait(Trim(SLink))
                End
            End If
        Catch ex As Exception
            MsgBox("An error occured while download...Please try after some time..", MsgBoxStyle.Information, "Download")
        End Try
    End Sub
    ''' <summary>
    ''' Removes the temporary listing before exiting. File.Delete raises no error when the file is
    ''' already gone.
    ''' </summary>
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Dim filePath As String = App_path1() & "\User" & "\DataFile.txt"
        IO.File.Delete(filePath)
        Application.Exit()

    End Sub

    ''' <summary>
    ''' Same steps as cmdExit_Click, for the menu entry.
    ''' </summary>
    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Dim filePath As String = App_path1() & "\User" & "\DataFile.txt"
        IO.File.Delete(filePath)
        Application.Exit()

    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        frmAbout.ShowDialog()
    End Sub
    ''' <summary>
    ''' Opens the index of ITE-help.chm from the executable's folder.
    ''' </summary>
    Private Sub mnuViewHelp_Click(sender As Object, e As EventArgs) Handles mnuViewHelp.Click
        Help.ShowHelpIndex(Me, helpfile)
    End Sub

    ''' <summary>
    ''' Selects the panel that holds tab one when the pointer enters it, as the table handlers do,
    ''' so it takes wheel input.
    ''' </summary>
    Private Sub Panel1_MouseEnter(sender As Object, e As EventArgs) Handles Panel1.MouseEnter
        Panel1.Select()
    End Sub
    ''' <summary>
    ''' Adds the tab-two radio button for row rownum. ReDim Preserve grows rdoExam1 to index
    ''' NumOfAvlExams while keeping the earlier buttons, and the name "Rd.N" carries that index. The
    ''' first button is checked so that a selection exists. An installed exam (Ins is "Yes") is
    ''' disabled.
    ''' </summary>
    Private Sub CreateOptButton(ByVal str As String, ByVal Ins As String, ByVal rownum As Integer)
        ReDim Preserve rdoExam1(NumOfAvlExams)
        rdoExam1(NumOfAvlExams) = New RadioButton()
        rdoExam1(NumOfAvlExams).Size = New Size(200, 30)
        rdoExam1(NumOfAvlExams).Text = str
        rdoExam1(NumOfAvlExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        rdoExam1(NumOfAvlExams).Name = "Rd." & NumOfAvlExams
        rdoExam1(NumOfAvlExams).TextAlign = ContentAlignment.MiddleLeft
        rdoExam1(NumOfAvlExams).Anchor = AnchorStyles.None
        If Trim(Ins) = "Yes" Then
            rdoExam1(NumOfAvlExams).Enabled = False

        End If

        If NumOfAvlExams = 0 Then
            rdoExam1(NumOfAvlExams).Checked = True
        End If
        rdoExam1(NumOfAvlExams).Left = 15
        dynamicTableTab2.Controls.Add(rdoExam1(NumOfAvlExams), 0, rownum)
    End Sub
    ''' <summary>
    ''' Caption label in column 1, with text passed through CheckSpc. Installed exams are shown in
    ''' brown.
    ''' </summary>
    Private Sub CreateLabelP1(ByVal str As String, ByVal Ins As String, ByVal rownum As Integer)
        ReDim Preserve lblExamArr1(NumOfAvlExams)
        lblExamArr1(NumOfAvlExams) = New Label
        lblExamArr1(NumOfAvlExams).Size = New Size(500, 30)
        Dim expname As String = ""
        expname = str
        Dim spc As String = CheckSpc(Trim(expname))
        lblExamArr1(NumOfAvlExams).Text = spc
        If Trim(Ins) = "Yes" Then
            lblExamArr1(NumOfAvlExams).ForeColor = Color.Brown
        End If
        lblExamArr1(NumOfAvlExams).Name = "Lb." & NumOfAvlExams
        lblExamArr1(NumOfAvlExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        lblExamArr1(NumOfAvlExams).TextAlign = ContentAlignment.BottomLeft
        dynamicTableTab2.Controls.Add(lblExamArr1(NumOfAvlExams), 1, rownum)
    End Sub
    ''' <summary>
    ''' Download button in column 2. Its name "In.N" is how Button_dwnl_Click finds the row. It is
    ''' disabled and greyed for installed exams, and a new ToolTip component is created for each
    ''' button.
    ''' </summary>
    Private Sub CreateButtonP1(ByVal str As String, ByVal Ins As String, ByVal rownum As Integer)
        ReDim Preserve buttonDwnld(NumOfAvlExams)
        buttonDwnld(NumOfAvlExams) = New Button
        buttonDwnld(NumOfAvlExams).AutoSize = True
        buttonDwnld(NumOfAvlExams).ImageAlign = ContentAlignment.MiddleRight
        buttonDwnld(NumOfAvlExams).Text = "Download And Install Practice Exam"
        buttonDwnld(NumOfAvlExams).TextAlign = ContentAlignment.TopCenter
        buttonDwnld(NumOfAvlExams).Name = "In." & NumOfAvlExams
        buttonDwnld(NumOfAvlExams).BackColor = SystemColors.Control
        buttonDwnld(NumOfAvlExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        If Trim(Ins) = "Yes" Then
            buttonDwnld(NumOfAvlExams).Enabled = False
            buttonDwnld(NumOfAvlExams).BackColor = Color.WhiteSmoke
        End If
        dynamicTableTab2.Controls.Add(buttonDwnld(NumOfAvlExams), 2, rownum)
        AddHandler buttonDwnld(NumOfAvlExams).Click, AddressOf Button_dwnl_Click
        Dim toolTip4 As New ToolTip
        toolTip4.UseFading = True
        toolTip4.UseAnimation = True
        toolTip4.IsBalloon = True
        toolTip4.ShowAlways = True
        ' The balloon appears after half a second and stays up for five seconds.
        toolTip4.AutoPopDelay = 5000
        toolTip4.InitialDelay = 500
        toolTip4.ReshowDelay = 500
        toolTip4.IsBalloon = True
        toolTip4.SetToolTip(buttonDwnld(NumOfAvlExams), "Click to start download of practice exam")
    End Sub
    ''' <summary>
    ''' Home link in column 3 of tab two. It is wired to LinkLabel_HomeClicked and disabled for
    ''' installed exams. It shares the LinkLabel array with tab one's links, indexed here by
    ''' NumOfAvlExams.
    ''' </summary>
    Private Sub CreateHomeLink(ByVal str As String, ByVal Ins As String, ByVal rownum As Integer)
        ReDim Preserve LinkLabel(NumOfAvlExams)
        LinkLabel(NumOfAvlExams) = New LinkLabel()
        LinkLabel(NumOfAvlExams).Size = New Size(60, 30)
        LinkLabel(NumOfAvlExams).AutoSize = False
        LinkLabel(NumOfAvlExams).TextAlign = ContentAlignment.MiddleLeft
        LinkLabel(NumOfAvlExams).Text = "Home"
        LinkLabel(NumOfAvlExams).Name = "Lnk." & NumOfAvlExams
        LinkLabel(NumOfAvlExams).Dock = DockStyle.None
        LinkLabel(NumOfAvlExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        LinkLabel(NumOfAvlExams).Anchor = AnchorStyles.Top Or AnchorStyles.Left
        If Trim(Ins) = "Yes" Then
            LinkLabel(NumOfAvlExams).Enabled = False
        End If

        dynamicTableTab2.Controls.Add(LinkLabel(NumOfAvlExams), 3, rownum)
        AddHandler LinkLabel(NumOfAvlExams).LinkClicked, AddressOf LinkLabel_HomeClicked
        Dim toolTip6 As New ToolTip
        toolTip6.UseFading = True
        toolTip6.UseAnimation = True
        toolTip6.IsBalloon = True
        toolTip6.ShowAlways = True
        toolTip6.AutoPopDelay = 5000
        toolTip6.InitialDelay = 500
        toolTip6.ReshowDelay = 500
        toolTip6.IsBalloon = True
        toolTip6.SetToolTip(LinkLabel(NumOfAvlExams), "Visit product homepage")
    End Sub
    ''' <summary>
    ''' Tab-one group heading, spanning all six columns of dynamicTable.
    ''' </summary>
    Private Sub CreateLabelGrp1(ByVal s As String, ByVal i As Integer)
        Dim label4 As New Label
        label4.Size = New Size(100, 40)
        label4.Name = "label5" & s
        label4.Text = s
        label4.AutoSize = False
        label4.TextAlign = ContentAlignment.BottomLeft
        label4.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Underline, GraphicsUnit.Point, 0)
        dynamicTable.SetColumn(label4, 0)
        dynamicTable.SetRow(label4, i)
        dynamicTable.SetColumnSpan(label4, 6)
        dynamicTable.Controls.Add(label4)
    End Sub
    ''' <summary>
    ''' Tab-one radio button holding the exam number. Its index and "Rd.N" name come from
    ''' NumOfExams, and the first button is checked.
    ''' </summary>
    Private Sub CreateRadioButton(ByVal str As String, ByVal rownum As Integer)
        ReDim Preserve rdoExam(NumOfExams)
        rdoExam(NumOfExams) = New RadioButton()
        rdoExam(NumOfExams).Size = New Size(200, 30)
        rdoExam(NumOfExams).TextAlign = ContentAlignment.MiddleLeft
        rdoExam(NumOfExams).Text = str
        rdoExam(NumOfExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        rdoExam(NumOfExams).Name = "Rd." & NumOfExams
        rdoExam(NumOfExams).Anchor = AnchorStyles.Top
        If NumOfExams = 0 Then
            rdoExam(NumOfExams).Checked = True
        End If
        dynamicTable.Controls.Add(rdoExam(NumOfExams), 0, rownum)
    End Sub
    ''' <summary>
    ''' Title label in column 1 of tab one, with text passed through CheckSpc.
    ''' </summary>
    Private Sub CreateLabel(ByVal str As String, ByVal rownum As Integer)
        ReDim Preserve LblExam(NumOfExams)
        LblExam(NumOfExams) = New Label
        LblExam(NumOfExams).Size = New Size(300, 30)
        LblExam(NumOfExams).AutoSize = False
        LblExam(NumOfExams).TextAlign = ContentAlignment.BottomLeft
        Dim expname As String = ""
        expname = str
        Dim spc As String = CheckSpc(Trim(expname))
        LblExam(NumOfExams).Text = spc
        LblExam(NumOfExams).Name = "Lb." & NumOfExams
        LblExam(NumOfExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        dynamicTable.Controls.Add(LblExam(NumOfExams), 1, rownum)
    End Sub
    ''' <summary>
    ''' Start Exam button in column 2, named "In.N" so that Button_Install_Click can find its row.
    ''' </summary>
    Private Sub CreateButton(ByVal str As String, ByVal rownum As Integer)
        ReDim Preserve ButtonInstall(NumOfExams)
        ButtonInstall(NumOfExams) = New Button
        ButtonInstall(NumOfExams).Size = New Size(200, 30)
        ButtonInstall(NumOfExams).BackColor = SystemColors.Control
        ButtonInstall(NumOfExams).ImageAlign = ContentAlignment.MiddleRight
        ButtonInstall(NumOfExams).Text = "Start Exam"
        ButtonInstall(NumOfExams).TextAlign = ContentAlignment.MiddleCenter
        ButtonInstall(NumOfExams).Name = "In." & NumOfExams
        ButtonInstall(NumOfExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        ButtonInstall(NumOfExams).Anchor = AnchorStyles.Top Or AnchorStyles.Left
        dynamicTable.Controls.Add(ButtonInstall(NumOfExams), 2, rownum)
        AddHandler ButtonInstall(NumOfExams).Click, AddressOf Button_Install_Click
        Dim toolTip1 As New ToolTip
        toolTip1.UseFading = True
        toolTip1.UseAnimation = True
        toolTip1.IsBalloon = True
        toolTip1.ShowAlways = True
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 500
        toolTip1.ReshowDelay = 500
        toolTip1.IsBalloon = True
        toolTip1.SetToolTip(ButtonInstall(NumOfExams), "Click to start the selected exam")
    End Sub
    ''' <summary>
    ''' Check Updates button in column 4, named "Up.N" for ButtonUpdate_Click.
    ''' </summary>
    Private Sub CreateButton1(ByVal rownum As Integer)
        ReDim Preserve ButtonUpdate(NumOfExams)
        ButtonUpdate(NumOfExams) = New Button
        ButtonUpdate(NumOfExams).Size = New Size(200, 30)
        ButtonUpdate(NumOfExams).ImageAlign = ContentAlignment.MiddleRight
        ButtonUpdate(NumOfExams).BackColor = SystemColors.Control
        ButtonUpdate(NumOfExams).Text = "Check Updates"
        ButtonUpdate(NumOfExams).TextAlign = ContentAlignment.MiddleCenter
        ButtonUpdate(NumOfExams).Name = "Up." & NumOfExams
        ButtonUpdate(NumOfExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        ButtonUpdate(NumOfExams).Anchor = AnchorStyles.Top Or AnchorStyles.Left
        dynamicTable.Controls.Add(ButtonUpdate(NumOfExams), 4, rownum)
        AddHandler ButtonUpdate(NumOfExams).Click, AddressOf ButtonUpdate_Click
        Dim toolTip2 As New ToolTip
        toolTip2.UseFading = True
        toolTip2.UseAnimation = True
        toolTip2.IsBalloon = True
        toolTip2.ShowAlways = True
        toolTip2.AutoPopDelay = 5000
        toolTip2.InitialDelay = 500
        toolTip2.ReshowDelay = 500
        toolTip2.IsBalloon = True
        toolTip2.SetToolTip(ButtonUpdate(NumOfExams), "Click to check updates for the selected exam")
    End Sub
    ''' <summary>
    ''' UnInstall button in column 3, named "Un.N" for Button_UnInstall_Click.
    ''' </summary>
    Private Sub CreateButtonUn(ByVal str As String, ByVal rownum As Integer)
        ReDim Preserve ButtonUnInstall(NumOfExams)
        ButtonUnInstall(NumOfExams) = New Button
        ButtonUnInstall(NumOfExams).Size = New Size(200, 30)
        ButtonUnInstall(NumOfExams).ImageAlign = ContentAlignment.MiddleRight
        ButtonUnInstall(NumOfExams).TextAlign = ContentAlignment.MiddleCenter
        ButtonUnInstall(NumOfExams).Text = "UnInstall"
        ButtonUnInstall(NumOfExams).BackColor = SystemColors.Control
        ButtonUnInstall(NumOfExams).Name = "Un." & NumOfExams
        ButtonUnInstall(NumOfExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        ButtonUnInstall(NumOfExams).Anchor = AnchorStyles.Top Or AnchorStyles.Left
        dynamicTable.Controls.Add(ButtonUnInstall(NumOfExams), 3, rownum)
        AddHandler ButtonUnInstall(NumOfExams).Click, AddressOf Button_UnInstall_Click
        Dim toolTip3 As New ToolTip
        toolTip3.UseFading = True
        toolTip3.UseAnimation = True
        toolTip3.IsBalloon = True
        toolTip3.ShowAlways = True
        toolTip3.AutoPopDelay = 5000
        toolTip3.InitialDelay = 500
        toolTip3.ReshowDelay = 500
        toolTip3.IsBalloon = True
        toolTip3.SetToolTip(ButtonUnInstall(NumOfExams), "Click to permanently remove selected exam from your computer ")
    End Sub
    ''' <summary>
    ''' Home link in column 5 of tab one, named "Lnk.N" for LinkLabel_linkClicked.
    ''' </summary>
    Private Sub CreateLinkLabel(ByVal str As String, ByVal rownum As Integer)
        ReDim Preserve LinkLabel(NumOfExams)

        LinkLabel(NumOfExams) = New LinkLabel()
        LinkLabel(NumOfExams).Size = New Size(200, 30)
        LinkLabel(NumOfExams).AutoSize = False
        LinkLabel(NumOfExams).TextAlign = ContentAlignment.MiddleLeft
        LinkLabel(NumOfExams).Text = "Home"
        LinkLabel(NumOfExams).Name = "Lnk." & NumOfExams
        LinkLabel(NumOfExams).Dock = DockStyle.None
        LinkLabel(NumOfExams).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
        LinkLabel(NumOfExams).Anchor = AnchorStyles.Top Or AnchorStyles.Left
        dynamicTable.Controls.Add(LinkLabel(NumOfExams), 5, rownum)
        AddHandler LinkLabel(NumOfExams).LinkClicked, AddressOf LinkLabel_linkClicked
        Dim toolTip5 As New ToolTip
        toolTip5.UseFading = True
        toolTip5.UseAnimation = True
        toolTip5.IsBalloon = True
        toolTip5.ShowAlways = True
        toolTip5.AutoPopDelay = 5000
        toolTip5.InitialDelay = 500
        toolTip5.ReshowDelay = 500
        toolTip5.IsBalloon = True
        toolTip5.SetToolTip(LinkLabel(NumOfExams), "Visit product homepage")
    End Sub

    ''' <summary>
    ''' Deletes the listing file. Unless the close came from Application.Exit, it calls
    ''' Application.Exit so that closing the window ends the program. The check stops the call from
    ''' repeating when Application.Exit closes this form again.
    ''' </summary>
    Private Sub frmITE_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim filePath As String = App_path1() & "\User" & "\DataFile.txt"
        IO.File.Delete(filePath)
        If e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub
End Class
