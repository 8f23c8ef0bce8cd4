Imports System.IO
Imports System.Net
Imports System.Threading

' Downloads url into the download folder beside the program when shown, with progress and Cancel.
' After ShowDialog: usrresp = True when the download was cancelled or failed; otherwise
' frmITE.SLink holds the path of the downloaded file.
Public Class frmDownload
    Public url As String = ""
    Public usrresp As Boolean = False
    Public DwCancel As Boolean = False
    Private request As WebRequest
    Private worker As Thread
    Private target As String = ""

    ' The default instance is shown again for each download, so each showing starts one.
    Private Sub frmDownload_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        frmITE.SLink = ""
        DwCancel = False
        ProgressBar1.Value = 0
        lblStatus.Text = "Downloading " & url
        Try
            Dim address As New Uri(Trim(url))
            Dim folder As String = Path.Combine(My.Application.Info.DirectoryPath, "download")
            Directory.CreateDirectory(folder)
            target = Path.Combine(folder, Path.GetFileName(address.LocalPath))
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
            request = WebRequest.Create(address)
            worker = New Thread(AddressOf Transfer)
            worker.IsBackground = True
            worker.Start()
        Catch ex As Exception
            Me.BeginInvoke(New Action(Of String)(AddressOf Finish), ex.Message)
        End Try
    End Sub

    ' Runs off the window's thread; stops when DwCancel is set, and hands the outcome to the window.
    Private Sub Transfer()
        Dim errorText As String = ""
        Try
            Using response As WebResponse = request.GetResponse(), body As Stream = response.GetResponseStream(), _
                  file As New FileStream(target, FileMode.Create, FileAccess.Write)
                Dim total As Long = response.ContentLength
                Dim done As Long = 0
                Dim buffer(65535) As Byte
                Dim count As Integer = body.Read(buffer, 0, buffer.Length)
                Do While count > 0 And Not DwCancel
                    file.Write(buffer, 0, count)
                    done = done + count
                    Me.BeginInvoke(New Action(Of Long, Long)(AddressOf ShowProgress), done, total)
                    count = body.Read(buffer, 0, buffer.Length)
                Loop
            End Using
        Catch ex As Exception
            errorText = ex.Message
        End Try
        If Not DwCancel Then Me.BeginInvoke(New Action(Of String)(AddressOf Finish), errorText)
    End Sub

    Private Sub ShowProgress(ByVal done As Long, ByVal total As Long)
        If total > 0 Then ProgressBar1.Value = CInt(Math.Min(100, done * 100 \ total))
        lblStatus.Text = "Downloaded " & (done \ 1024) & " KB" & If(total > 0, " of " & (total \ 1024) & " KB", "")
    End Sub

    Private Sub Finish(ByVal errorText As String)
        If DwCancel Then Exit Sub
        worker = Nothing
        If errorText = "" Then
            frmITE.SLink = target
            usrresp = False
        Else
            If target <> "" AndAlso File.Exists(target) Then File.Delete(target)
            MsgBox("Download failed: " & errorText, MsgBoxStyle.Critical, "Download")
            usrresp = True
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ' Closing the dialog while the file is on its way cancels the download and removes the part fetched.
    Private Sub frmDownload_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If worker Is Nothing Then Exit Sub
        DwCancel = True
        usrresp = True
        request.Abort()
        worker.Join()
        worker = Nothing
        If File.Exists(target) Then File.Delete(target)
    End Sub
End Class
