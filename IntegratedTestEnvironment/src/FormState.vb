Imports Microsoft.Win32

' Remembers a window's position, size and state from one run to the next, in the current
' user's registry under Software\QuadeRen.com\<key>.
Public Class FormState
    ''' <summary>
    ''' The window whose Move, Resize and FormClosing events the constructor hooks; Restore also
    ''' writes its bounds and state.
    ''' </summary>
    Private ReadOnly form As Form
    Private ReadOnly keyName As String
    ''' <summary>
    ''' These hold the last bounds seen while the window was Normal, and FormClosing writes them
    ''' back.
    ''' </summary>
    Private Lastlocation As Point
    Private Lastsize As Size
    ''' <summary>
    ''' Set only after all five values are written, so any later FormClosing on the same form writes
    ''' nothing more.
    ''' </summary>
    Private saved As Boolean = False

    Public Sub New(ByVal form As Form, ByVal key As String)
        Me.form = form
        keyName = "Software\QuadeRen.com\" & key
        ' Restore runs before the handlers are attached, so its changes skip Form_MoveResize; the
        ' next two lines then seed the fields with the restored bounds or the designer's.
        Restore()
        Lastlocation = form.Location
        Lastsize = form.Size
        AddHandler form.Move, AddressOf Form_MoveResize
        AddHandler form.Resize, AddressOf Form_MoveResize
        AddHandler form.FormClosing, AddressOf Form_FormClosing
    End Sub

    ' Puts back what the last run saved; with nothing saved, or bad values, the designer's values stay.
    Private Sub Restore()
        Try
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(keyName)
                If regKey Is Nothing Then Exit Sub
                ' A missing value reads as Nothing, which CInt turns into 0, so a key without
                ' Width or Height fails the size test below.
                Dim bounds As New Rectangle(CInt(regKey.GetValue("Left")), CInt(regKey.GetValue("Top")), _
                                            CInt(regKey.GetValue("Width")), CInt(regKey.GetValue("Height")))
                Dim state As FormWindowState = CType(CInt(regKey.GetValue("WindowState")), FormWindowState)
                If bounds.Width <= 0 Or bounds.Height <= 0 Then Exit Sub
                ' Saved bounds that touch no screen's working area are ignored: at Left 5000 with
                ' one 1920-wide screen, nothing intersects and the designer's place is kept.
                If Not Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(bounds)) Then Exit Sub
                ' Without Manual, the form's start position would override the Location set next.
                form.StartPosition = FormStartPosition.Manual
                form.Location = bounds.Location
                ' Each side is raised to at least the MinimumSize: a saved Width of 300 with a
                ' minimum of 400 gives 400.
                form.Size = New Size(Math.Max(bounds.Width, form.MinimumSize.Width), Math.Max(bounds.Height, form.MinimumSize.Height))
                If state = FormWindowState.Maximized Then form.WindowState = FormWindowState.Maximized
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ' Only the normal bounds are kept, so that a window closed maximized comes back with them.
    Private Sub Form_MoveResize(ByVal sender As Object, ByVal e As EventArgs)
        If form.WindowState = FormWindowState.Normal Then
            Lastlocation = form.Location
            Lastsize = form.Size
        End If
    End Sub

    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If saved Then Exit Sub
        Try
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(keyName)
                regKey.SetValue("Left", Lastlocation.X)
                regKey.SetValue("Top", Lastlocation.Y)
                regKey.SetValue("Width", Lastsize.Width)
                regKey.SetValue("Height", Lastsize.Height)
                ' A minimized window is written as Normal, so the window never reopens minimized.
                regKey.SetValue("WindowState", CInt(If(form.WindowState = FormWindowState.Maximized, FormWindowState.Maximized, FormWindowState.Normal)))
            End Using
            saved = True
        Catch ex As Exception
        End Try
    End Sub
End Class
