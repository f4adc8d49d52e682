''' <summary>
''' A list entry that starts the program at path and lets the user pin or unpin it through a
''' 27-pixel strip on its right edge. The mouse handlers set the hover flags and invalidate the
''' control. Paint reads those flags to draw the skin background, the icon, the description and the
''' pin or unpin glyph. Pinning and unpinning move the entry within menu_form.FlowLayoutPanel1 and
''' update menu_form.PinnedProgs. They then rewrite pinnedprog.conf from that list.
''' </summary>
Public Class pinnedbutton1
    ''' <summary>
    ''' Set on hover or when the pointer enters the pin strip, and cleared on leave. It decides
    ''' whether the background skin is drawn.
    ''' </summary>
    Private hovered As Boolean
    Public path As String
    Public ico As Icon
    Public txt As String
    ''' <summary>
    ''' pinhovered and unpin choose which glyph is drawn over the strip: pinhovered while unpinned,
    ''' unpin while pinned.
    ''' </summary>
    Dim pinhovered As Boolean
    Public pinned As Boolean
    Dim unpin As Boolean

    Private Sub pinnedbutton1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' A left click left of the last 27 pixels starts path. Any other click toggles pinning,
        ' including a right click anywhere or a left click on the strip. For example, with a width
        ' of 300, a left click at X 272 starts the program, while X 273 or more toggles.
        If e.Button = Windows.Forms.MouseButtons.Left And e.X < Me.Width - 27 Then
            System.Diagnostics.Process.Start(path)
        Else
            If pinned = False Then
                Dim pb As pinnedbutton1 = DirectCast(sender, pinnedbutton1)
                menu_form.FlowLayoutPanel1.Controls.SetChildIndex(pb, 2)
                pinned = True
                ' The path is placed before position 1, so the newest pin heads the list and the
                ' file.
                menu_form.PinnedProgs.Add(path, , 1)
                ' The file is deleted and then appended to one path at a time, so it ends up
                ' holding exactly the entries of PinnedProgs, one per line, in list order.
                If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\pinnedprog.conf") Then
                    My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath & "\pinnedprog.conf")
                End If
                For Each sx As String In menu_form.PinnedProgs
                    My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\pinnedprog.conf", sx & vbNewLine, True)
                Next
                ' Once seven paths are pinned, the control at index 9 of the panel is removed.
                If menu_form.PinnedProgs.Count = 7 Then
                    With menu_form.FlowLayoutPanel1.Controls
                        .RemoveAt(9)
                    End With
                End If
            Else
                Dim pnb As pinnedbutton1 = DirectCast(sender, pinnedbutton1)
                menu_form.FlowLayoutPanel1.Controls.SetChildIndex(pnb, 9)
                pinned = False
                ' j follows the 1-based position of sx, so Remove(j) drops the entry whose path
                ' matches, ignoring case and surrounding spaces.
                Dim j As Integer = 1
                For Each sx As String In menu_form.PinnedProgs
                    If sx.Trim.ToLower = path.Trim.ToLower Then
                        menu_form.PinnedProgs.Remove(j)
                    End If
                    j += 1
                Next
                If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\pinnedprog.conf") Then
                    My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath & "\pinnedprog.conf")
                End If
                For Each sx As String In menu_form.PinnedProgs
                    My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\pinnedprog.conf", sx & vbNewLine, True)
                Next
            End If
        End If
    End Sub
    Private Sub pinnedbutton1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
        hovered = True
        Me.Invalidate()
    End Sub
    Private Sub pinnedbutton1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        hovered = False
        pinhovered = False
        unpin = False
        Me.Invalidate()
    End Sub
    Private Sub pinnedbutton1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If pinned = False Then
            ' The strip is the rightmost 27 pixels, tested with strict bounds, so the outermost
            ' pixel row and column count as outside.
            If e.X > Me.Width - 27 And e.X < Me.Width And e.Y > 0 And e.Y < Me.Height Then
                pinhovered = True
                hovered = True
                Me.Invalidate()
                Me.Invalidate(New Rectangle(Me.Width - 27, 0, 27, Me.Height))
            Else
                pinhovered = False
                Me.Invalidate(New Rectangle(Me.Width - 27, 0, 27, Me.Height))
            End If
        Else
            If e.X > Me.Width - 27 And e.X < Me.Width And e.Y > 0 And e.Y < Me.Height Then
                unpin = True
                hovered = True
                Me.Invalidate()
                Me.Invalidate(New Rectangle(Me.Width - 27, 0, 27, Me.Height))
            Else
                unpin = False
                Me.Invalidate(New Rectangle(Me.Width - 27, 0, 27, Me.Height))
            End If
        End If
    End Sub
    Private Sub pinnedbutton1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If hovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\progbackground.png")
                e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
            End Using
        End If
        ' On each paint, the version info of path is read and the skin images are loaded from
        ' disk.
        Dim fversion As FileVersionInfo = FileVersionInfo.GetVersionInfo(path)
        Using icobmp As Bitmap = ico.ToBitmap
            e.Graphics.DrawImage(icobmp, 2, 2, 36, 36)
        End Using
        Dim description As String = fversion.FileDescription
        ' When the file has no description, its name without the extension is shown, so
        ' notepad.exe is drawn as notepad.
        If description = Nothing Then
            Dim finfo As New IO.FileInfo(path)
            description = Replace(finfo.Name, finfo.Extension, "")
        End If
        e.Graphics.DrawString(description, Me.Font, Brushes.Black, 42, 12)
        If pinhovered = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\pin.png")
                e.Graphics.DrawImage(skinimg, Me.Width - 27, 0, 27, Me.Height)
            End Using
        End If
        If unpin = True Then
            Using skinimg As Image = Image.FromFile(menu_form.skinpath & "\unpin.png")
                e.Graphics.DrawImage(skinimg, Me.Width - 27, 0, 27, Me.Height)
            End Using
        End If
    End Sub

End Class
