' Paints the skin's separator image stretched across the control on each repaint.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Image
Public Class diver

    Private Sub diver_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Reloaded from the menu form's skin folder every paint, then disposed.
        Using skinimg As Image = Bitmap.FromFile(My.Forms.menu_form.skinpath & "\separator.png")
            ' Inset 10 pixels; a 200-wide control draws it 160 wide.
            e.Graphics.DrawImage(skinimg, 10, 0, Me.Width - 40, Me.Height)
        End Using
    End Sub
End Class
