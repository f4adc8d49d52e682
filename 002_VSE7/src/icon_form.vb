' Draws a 64 by 64 tile whose picture follows the hover flags kept on menu_form, and opens the
' User Accounts applet when clicked. Paint copies a strip of menu_form's background behind a skin
' backdrop. It then draws either the user's account picture inside a frame or, for each hover flag
' that is set, that item's skin image. Load and VisibleChanged refresh the form's BackgroundImage
' through ICapture.Window and BitmapFilter.GaussianBlur. Paint, MouseClick and GetUserImage all
' read menu_form.skinpath and menu_form's flags, so that state must be set before this form is
' shown or painted.
Imports System.Drawing.Drawing2D
Imports CSharpFilters
Imports System.Runtime.InteropServices



Public Class icon_form


    Dim f As New BitmapFilter
    Public firstrun As Boolean = True

    ''' <summary>
    ''' Tries three sources in order, and each failure falls through to the next. For example, if
    ''' the system folder is "C:\Windows\system32", Substring(0, 3) gives "C:\" for the first path.
    ''' If the skin fallback also fails, the exception reaches the caller, which is Paint. The
    ''' caller disposes the result, which releases the file lock that Image.FromFile holds.
    ''' </summary>
    Public Function GetUserImage() As Image
        Dim userimage As Image

        Try
            Dim user_sys As String = Environment.GetFolderPath(Environment.SpecialFolder.System).Substring(0, 3)
            Dim user_img_path As String = user_sys & "Documents and settings\All users\Application Data\Microsoft\User Account Pictures\" & Environment.UserName & ".bmp"
            userimage = Image.FromFile(user_img_path)
        Catch ex As Exception
            Try
                userimage = Image.FromFile(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Environment.UserName & ".bmp")
            Catch ex2 As Exception
                userimage = Image.FromFile(menu_form.skinpath & "\usertitle.bmp")
            End Try
        End Try

        Return userimage
    End Function

    Private Sub icon_form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Paint scales its overlays to Me.Width and Me.Height, so with 64 by 64 the user picture
        ' lands at 54 by 54, inset 5 pixels on every side.
        Me.Size = New Size(64, 64)

        Dim capture As Image = ICapture.Window(Me.Handle)

       

        Me.BackgroundImage = ICapture.Window(Me.Handle)

        ' GaussianBlur is called nine times on capture with weight 4. Invalidate runs only when
        ' a call reports success, and capture is the final background.
        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

        If BitmapFilter.GaussianBlur(capture, 4) Then Me.Invalidate()
        Me.BackgroundImage = capture

    End Sub

    Private Sub icon_form_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' This is the same all-flags-false test Paint uses, so a click only acts while the user
        ' picture is on show.
        If menu_form.user_hovered = False And menu_form.doc_hovered = False And menu_form.pictures_hovered = False And _
            menu_form.music_hovered = False And menu_form.games_hovered = False And menu_form.rec_hovered = False And _
            menu_form.comp_hovered = False And menu_form.net_hovered = False And menu_form.connect_hovered = False And _
            menu_form.ctrl_hovered = False And menu_form.printers_hovered = False And menu_form.help_hovered = False And _
            menu_form.run_hovered = False Then
            ' Passing False for Wait makes Shell return at once instead of blocking the click
            ' handler until the applet closes.
            Shell("rundll32.exe shell32.dll,Control_RunDLL nusrmgr.cpl", vbNormalFocus, False)
        End If
      
    End Sub

    Private Sub icon_form_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The image belongs to menu_form and is only read here, so it is not disposed.
        Dim myImage As Drawing.Image = menu_form.BackgroundImage

        ' The source is 64 by 39 but the bitmap is 64 by 40, so its bottom row stays transparent.
        ' Drawn at (0, 25) with size 64 by 40, the strip covers rows 25 to 64 without scaling.
        Dim area As New Rectangle(301, 2, 64, 39)
        Dim sized As New Size(64, 40)
        Dim bm As New System.Drawing.Bitmap(sized.Width, sized.Height)
        Dim g As Graphics

        g = System.Drawing.Graphics.FromImage(bm)
        g.DrawImage(myImage, 0, 0, area, GraphicsUnit.Pixel)
        g.Dispose()

        e.Graphics.DrawImage(bm, 0, 25, 64, 40)
        bm.Dispose()

        ' Starting at y 24 with height 41, the backdrop covers rows 24 to 64, one row above the
        ' copied strip.
        Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\iconbg.png")
            e.Graphics.DrawImage(skinimg, 0, 24, Me.Width, 41)
        End Using

        If menu_form.user_hovered = False And menu_form.doc_hovered = False And menu_form.pictures_hovered = False And _
            menu_form.music_hovered = False And menu_form.games_hovered = False And menu_form.rec_hovered = False And _
            menu_form.comp_hovered = False And menu_form.net_hovered = False And menu_form.connect_hovered = False And _
            menu_form.ctrl_hovered = False And menu_form.printers_hovered = False And menu_form.help_hovered = False And _
            menu_form.run_hovered = False Then

            ' GetUserImage opens a file on every paint, and this Using disposes it again before
            ' the frame is drawn on top.
            Using userimage As Image = GetUserImage()
                e.Graphics.DrawImage(userimage, 5, 5, Me.Width - 10, Me.Height - 10)
            End Using

            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\userframe.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If

       
        ' The checks are independent, so several flags can be true at once. Each true flag draws a
        ' full-size image, and a later check in this list covers an earlier one.
        If menu_form.user_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\userfolder.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.doc_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\my_documents.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.pictures_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\my_pictures.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.music_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\my_music.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.games_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\games.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.rec_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\recent_items.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.comp_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\my_computer.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.net_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\network.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.connect_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\connectto.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.ctrl_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\controlpanel.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.printers_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\printers.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.help_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\help.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        If menu_form.run_hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\run.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If

      

    End Sub
 
    ''' <summary>
    ''' Only the hide transition rebuilds the background. Showing the form just repaints with the
    ''' image it already has.
    ''' </summary>
    Private Sub icon_form_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then
            ' Focus and activation go back to menu_form before the capture, because this form is
            ' hidden by then.
            menu_form.Focus()
            menu_form.Activate()
            Me.Invalidate()
            ' Opacity stays at 0 only for the ICapture.Window call and is set back to 1 right
            ' after it.
            Me.Opacity = 0
            Dim capture As Image = ICapture.Window(Me.Handle)
            Me.Opacity = 1
            ' The old background is disposed before it is replaced, so repeated hide cycles do not
            ' pile up images.
            If Me.BackgroundImage IsNot Nothing Then Me.BackgroundImage.Dispose()
            Me.BackgroundImage = capture
        Else
            Me.Invalidate()
        End If

    End Sub

End Class
