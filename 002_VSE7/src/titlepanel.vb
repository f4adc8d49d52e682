''' <summary>
''' Paints a title string, with the searchhover.png skin under it while hovered, followed by a
''' horizontal separator line. MouseHover and MouseLeave set hovered and invalidate, so Paint
''' redraws the panel with or without the skin. Callers set txt, xloc and lwidth before it paints.
''' </summary>
Public Class titlepanel
    Dim hovered As Boolean
    Public txt As String
    Public xloc As Integer
    ''' <summary>
    ''' xloc and lwidth are the start and end x of the separator at y 10, so lwidth is an end
    ''' coordinate, not a length. For example, xloc 80 and lwidth 200 draw a line from x 80 to x
    ''' 200.
    ''' </summary>
    Public lwidth As Integer

    Private Sub titlepanel_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
        Me.hovered = True
        Me.Invalidate()
    End Sub

    Private Sub titlepanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Me.hovered = False
        Me.Invalidate()
    End Sub

    Private Sub titlepanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim cline As Color = Color.FromArgb(255, 216, 224, 239)
        Dim cfont As Color = Color.FromArgb(255, 2, 21, 113)
        If Me.hovered Then
            ' The skin is read from disk on every hovered paint, stretched to the panel's full
            ' size and disposed straight after drawing.
            Using skinimg As Image = System.Drawing.Image.FromFile(menu_form.skinpath & "\searchhover.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If

        Dim mBrush As New SolidBrush(cfont)

        e.Graphics.DrawString(txt, Me.Font, mBrush, 2, 2)
        mBrush.Dispose()

        Dim p1 As New Pen(cline, 1)
        e.Graphics.DrawLine(p1, xloc, 10, lwidth, 10)
        p1.Dispose()
    End Sub

    Private Sub titlepanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
