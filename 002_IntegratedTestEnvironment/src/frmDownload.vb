Imports System.IO
Imports System.Net
Imports System.ComponentModel

' Downloads url into the download folder beside the program when shown, with progress and Cancel.
' After ShowDialog: usrresp = True when the download was cancelled or failed; otherwise
' frmITE.SLink holds the path of the downloaded file.
Public Class frmDownload
    Public url As String = ""
    Public usrresp As Boolean = False
    Public DwCancel As Boolean = False
    Private WithEvents client As WebClient
    Private target As String = ""

    ' The default instance is shown again for each download, so each showing starts one.
    Private Sub frmDownload_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        frmITE.SLink = ""
        DwCancel = False
        ProgressBar1.Value = 0
        lblStatus.Text = "Downloading " & url
        Try
            Dim folder As String = Path.Combine(My.Application.Info.DirectoryPath, "download")
            Directory.CreateDirectory(folder)
            Dim address As New Uri(Trim(url))
            target = Path.Combine(folder, Path.GetFileName(address.LocalPath))
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
            client = New WebClient
            client.DownloadFileAsync(address, target)
        Catch ex As Exception
            Me.BeginInvoke(New Action(Sub() Finish(False, ex.Message)))
        End Try
    End Sub

    Private Sub client_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ProgressBar1.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage))
        lblStatus.Text = "Downloaded " & (e.BytesReceived \ 1024) & " KB of " & (e.TotalBytesToReceive \ 1024) & " KB"
    End Sub

    Private Sub client_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        If e.Cancelled Or DwCancel Then
            Finish(False, "")
        ElseIf e.Error IsNot Nothing Then
            Finish(False, e.Error.Message)
        Else
            Finish(True, "")
        End If
    End Sub

    Private Sub Finish(ByVal done As Boolean, ByVal errorText As String)
        client = Nothing
        If done Then
            frmITE.SLink = target
        Else
            If target <> "" And File.Exists(target) Then File.Delete(target)
            If errorText <> "" Then MsgBox("Download failed: " & errorText, MsgBoxStyle.Critical, "Download")
        End If
        usrresp = Not done
        If Me.Visible And Not DwCancel Then Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ' Closing the dialog while the file is on its way cancels the download.
    Private Sub frmDownload_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If client IsNot Nothing Then
            DwCancel = True
            usrresp = True
            client.CancelAsync()
        End If
    End Sub
End Class
