''' <summary>
''' A search result row whose target is kept in Tag. Clicking it clears menu_form.keepopen and
''' starts that target. While hovered, Paint lays the search hover skin behind the text and
''' underlines txt, and the 16 by 16 icon is drawn in both states.
''' </summary>
Public Class resultpanel
    Private hovered As Boolean
    Public ico As Icon
    Public txt As String

    Private Sub resultpanel_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' A row with no Tag ignores clicks.
        If Me.Tag <> Nothing Then
            menu_form.keepopen = False
            Process.Start(Me.Tag)
        End If
    End Sub
    Private Sub resultpanel_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
        hovered = True
        Me.Invalidate()
    End Sub
    Private Sub resultpanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        hovered = False
        Me.Invalidate()
    End Sub
    Private Sub resultpanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\searchhover.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
            ' The underlined font is built on each paint from the control's font and disposed
            ' right after drawing.
            Dim hfont As Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Underline, Me.Font.Unit)
            e.Graphics.DrawString(txt, hfont, Brushes.Black, 24, 2)
            hfont.Dispose()
        Else
            e.Graphics.DrawString(txt, Me.Font, Brushes.Black, 24, 2)
        End If
        Using icobmp As Bitmap = ico.ToBitmap
            e.Graphics.DrawImage(icobmp, 2, 2, 16, 16)
        End Using
    End Sub
End Class
