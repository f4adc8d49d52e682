' Turns a skin folder split into Normal and Maximized subfolders into one flat folder. All of
' Normal is copied across, the maximized top and max-button images are copied under new names, and
' the Skin.ini that came over from Normal is then rewritten in place. Button, caption and icon
' positions are read from the Maximized Skin.ini and shifted by the size difference between the
' maximized and normal button images. Those positions are written back as maximized points,
' selected button keys are reset to Normal values, and unused sections and keys are deleted. Any
' missing source file makes a copy or Image.FromFile throw before the success message.
Imports System.IO

Public Class TTSkinConvertor

    Public Shared Sub Convert(ByVal SrcPath As String, ByVal DistPath As String)
        ' Make Destination folder
        Directory.CreateDirectory(DistPath)

        ' Move Buttons
        My.Computer.FileSystem.CopyDirectory(Path.Combine(SrcPath, "Normal"), DistPath, True)
        ' Add Maximized Top
        File.Copy(Path.Combine(SrcPath, "Maximized\Top.png"), Path.Combine(DistPath, "MaximizedTop.png"), True)
        ' Add Maximized Button
        File.Copy(Path.Combine(SrcPath, "Maximized\Max-Button.png"), Path.Combine(DistPath, "Res-Button.png"), True)

        ' Rewrite Skin.ini
        ' Remove Attributes
        For Each TmpStr As String In Directory.GetFiles(DistPath)
            ' Sets every copied file's attributes to Normal, which clears read-only before the INI
            ' writes below.
            File.SetAttributes(TmpStr, FileAttributes.Normal)
        Next

        Dim IniMaxSkin As New IniFile(SrcPath & "\Maximized\Skin.ini")
        Dim IniNormalSkin As New IniFile(SrcPath & "\Normal\Skin.ini")
        Dim IniFileDist As New IniFile(DistPath & "\Skin.ini")

        ' Firstly Get All Points Before I Edit The Skin.ini
        Dim ResPoint As Point = Globals.GetPoint(IniMaxSkin, "MAX-BUTTON")
        Dim MinPoint As Point = Globals.GetPoint(IniMaxSkin, "MIN-BUTTON")
        Dim ClosePoint As Point = Globals.GetPoint(IniMaxSkin, "CLOSE-BUTTON")
        Dim CaptionPoint As Point = Globals.GetPoint(IniMaxSkin, "CAPTION")
        Dim IconPoint As Point = Globals.GetPoint(IniMaxSkin, "ICON")

        ' WindowRect , MaxWindowRect
        Dim tmpWindowRect As New WinAPI.Rect(0, 0, 0, 0)
        Dim tmpMaxWindowRect As New WinAPI.Rect(0, 0, 0, 0)

        ' RES-BUTTON takes the maximized MAX-BUTTON's Position and 3State, defaulting to "Right"
        ' and "No".
        IniFileDist.WriteValue("RES-BUTTON", "Position", IniMaxSkin.GetString("MAX-BUTTON", "Position", "Right"))
        IniFileDist.WriteValue("RES-BUTTON", "3State", IniMaxSkin.GetString("MAX-BUTTON", "3State", "No"))
        Using MaxMinImg As Image = Image.FromFile(Path.Combine(SrcPath, "Maximized\Min-Button.png")), NormalMinImg As Image = Image.FromFile(Path.Combine(SrcPath, "Normal\Min-Button.png")),
              MaxCloseImg As Image = Image.FromFile(Path.Combine(SrcPath, "Maximized\Close-Button.png")), NormalCloseImg As Image = Image.FromFile(Path.Combine(SrcPath, "Normal\Close-Button.png"))
            ' Worked example: maximized and normal min images 120 and 108 high give 20 - 18 = 2,
            ' so Y moves down 2; the division is floating-point, and the sum is rounded back to
            ' Integer.
            MinPoint.Y = Globals.GetPoint(IniMaxSkin, "MIN-BUTTON").Y + (MaxMinImg.Height / 6 - NormalMinImg.Height / 6)
            ClosePoint.Y = Globals.GetPoint(IniMaxSkin, "CLOSE-BUTTON").Y + (MaxCloseImg.Height / 6 - NormalCloseImg.Height / 6)

            ' X shifts by the full width difference, e.g. widths 30 and 26 give X + 4.
            MinPoint.X = Globals.GetPoint(IniMaxSkin, "MIN-BUTTON").X + (MaxMinImg.Width - NormalMinImg.Width)
            ClosePoint.X = Globals.GetPoint(IniMaxSkin, "CLOSE-BUTTON").X + (MaxCloseImg.Width - NormalCloseImg.Width)
        End Using


        ' Handle Caption
        IniFileDist.WriteValue("CAPTION", "PosY", IniNormalSkin.GetInteger("CAPTION", "PosY", 0) + 5)
        IniFileDist.WriteValue("CAPTION", "MaximizedBrush", IniMaxSkin.GetString("CAPTION", "Brush", "0,0,0,0"))
        ' Handling Xmb,Ymb,..
        Globals.SetMargins(IniFileDist, "WindowRect", tmpWindowRect)
        Globals.SetMargins(IniFileDist, "MaxWindowRect", tmpMaxWindowRect)

        ' Set All The Data We Collected Back To Dist Skin.ini
        Globals.SetMaxPoint(IniFileDist, "MIN-BUTTON", MinPoint)
        Globals.SetMaxPoint(IniFileDist, "CLOSE-BUTTON", ClosePoint)
        Globals.SetMaxPoint(IniFileDist, "CAPTION", CaptionPoint)
        Globals.SetMaxPoint(IniFileDist, "ICON", IconPoint)
        Globals.SetMaxPoint(IniFileDist, "RES-BUTTON", ResPoint)

        ' Remove Bad Data
        IniFileDist.WriteValue("MIN-BUTTON", "3State", IniNormalSkin.GetString("MIN-BUTTON", "3State", "No"))
        IniFileDist.WriteValue("MAX-BUTTON", "3State", IniNormalSkin.GetString("MAX-BUTTON", "3State", "No"))
        IniFileDist.WriteValue("CLOSE-BUTTON", "3State", IniNormalSkin.GetString("CLOSE-BUTTON", "3State", "No"))
        IniFileDist.WriteValue("CLOSE2-BUTTON", "3State", IniNormalSkin.GetString("CLOSE2-BUTTON", "3State", "No"))
        IniFileDist.WriteValue("HELP-BUTTON", "3State", IniNormalSkin.GetString("HELP-BUTTON", "3State", "No"))

        IniFileDist.WriteValue("MIN-BUTTON", "Rect", IniNormalSkin.GetString("MIN-BUTTON", "Rect", "0,0,0,0"))
        IniFileDist.WriteValue("MAX-BUTTON", "Rect", IniNormalSkin.GetString("MAX-BUTTON", "Rect", "0,0,0,0"))
        IniFileDist.WriteValue("CLOSE-BUTTON", "Rect", IniNormalSkin.GetString("CLOSE-BUTTON", "Rect", "0,0,0,0"))
        IniFileDist.WriteValue("CLOSE2-BUTTON", "Rect", IniNormalSkin.GetString("CLOSE2-BUTTON", "Rect", "0,0,0,0"))
        IniFileDist.WriteValue("HELP-BUTTON", "Rect", IniNormalSkin.GetString("HELP-BUTTON", "Rect", "0,0,0,0"))

        ' Remove Useless Sections
        IniFileDist.DeleteSection("TOP")
        IniFileDist.DeleteSection("RIGHT")
        IniFileDist.DeleteSection("LEFT")
        IniFileDist.DeleteSection("BOTTOM")
        IniFileDist.DeleteSection("GENERAL")

        ' Remove Keys
        IniFileDist.DeleteValue("CAPTION", "GlowColor")
        IniFileDist.DeleteValue("CAPTION", "OutlineColor")
        IniFileDist.DeleteValue("MaxWindowRect", "Bottom")

        ' Reached only if every copy, image load and INI step before it has returned without
        ' throwing.
        MessageBox.Show("Skin Converted Successfully , It is found in the skin menu")
    End Sub
    Public Sub BatchConvert(ByVal Paths As String())


    End Sub
End Class
