''' <summary>
''' A list entry that starts the program at path when clicked and highlights while hovered. Paint
''' draws the skin background while hovered, then the icon at 36 by 36 and txt as the title. Beneath
''' the title it draws the file description from the version info of path, in a regular gray font.
''' </summary>
Public Class progbutton

    Private hovered As Boolean
    Public path As String
    Public ico As Icon
    Public txt As String

    Private Sub progbutton_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        System.Diagnostics.Process.Start(path)
    End Sub
    Private Sub progbutton_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
        hovered = True
        Me.Invalidate()
    End Sub
    Private Sub progbutton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        hovered = False
        Me.Invalidate()
    End Sub
    Private Sub progbutton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\progbackground.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        Dim fversion As FileVersionInfo = FileVersionInfo.GetVersionInfo(path)
        ' A regular-style copy of the control's font is made on each paint for the description
        ' line. It is disposed once drawing ends.
        Dim descfont As Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Regular, Me.Font.Unit)
        Using icobmp As Bitmap = ico.ToBitmap
            e.Graphics.DrawImage(icobmp, 2, 2, 36, 36)
        End Using
        e.Graphics.DrawString(txt, Me.Font, Brushes.Black, 42, 3)
        Dim description As String = fversion.FileDescription
        e.Graphics.DrawString(description, descfont, Brushes.Gray, 42, 18)
        descfont.Dispose()
    End Sub

    Private Sub progbutton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
