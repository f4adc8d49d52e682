' Holds the helpers that read and write Skin.ini values, plus the enums and the button-state
' structure shared by the skin drawing code. The readers supply defaults, so a missing key or
' section yields zero, left alignment or False rather than an error. Text matching in the Select
' Case blocks is case-insensitive because of Option Compare Text.
Option Compare Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Public Module Globals
#Region " Get/SetMargin  "
    ''' <summary>
    ''' Each side is read as an integer defaulting to 0, so a missing section yields zero margins;
    ''' SetMargins writes the same four keys back.
    ''' </summary>
    Public Function GetMargins(ByVal ThemeFile As IniFile, ByVal Section As String) As WinAPI.Rect
        Dim Ret As WinAPI.Rect
        Ret.Left = ThemeFile.GetInteger(Section, "Left", 0)
        Ret.Top = ThemeFile.GetInteger(Section, "Top", 0)
        Ret.Bottom = ThemeFile.GetInteger(Section, "Bottom", 0)
        Ret.Right = ThemeFile.GetInteger(Section, "Right", 0)
        Return Ret
    End Function
    Public Sub SetMargins(ByVal ThemeFile As IniFile, ByVal Section As String, ByVal Margins As WinAPI.Rect)
        ThemeFile.WriteValue(Section, "Left", Margins.Left)
        ThemeFile.WriteValue(Section, "Top", Margins.Top)
        ThemeFile.WriteValue(Section, "Bottom", Margins.Bottom)
        ThemeFile.WriteValue(Section, "Right", Margins.Right)
    End Sub
#End Region
#Region " Get/SetPosition "
    ''' <summary>
    ''' An absent key counts as "Left". Text other than the three listed leaves Ret at 0, which is
    ''' no Alignment member.
    ''' </summary>
    Public Function GetPosition(ByVal ThemeFile As IniFile, ByVal Section As String) As Alignment
        Dim Ret As Alignment
        Select Case ThemeFile.GetString(Section, "Position", "Left")
            Case "Left" : Ret = Alignment.Left
            Case "Center" : Ret = Alignment.Center
            Case "Right" : Ret = Alignment.Right
        End Select
        Return Ret
    End Function

    ''' <summary>
    ''' Type names the key to read. Horizontal and vertical words share mappings, so "Top" equals
    ''' "Left" (Near) and "Bottom" equals "Right" (Far). Unknown text gives Near, the zero value.
    ''' </summary>
    Public Function GetFontAlign(ByVal ThemeFile As IniFile, ByVal Section As String, ByVal Type As String) As StringAlignment
        Dim Ret As StringAlignment
        Select Case ThemeFile.GetString(Section, Type, "Left")
            Case "Left", "Top" : Ret = StringAlignment.Near
            Case "Center" : Ret = StringAlignment.Center
            Case "Right", "Bottom" : Ret = StringAlignment.Far
        End Select
        Return Ret
    End Function
#End Region
#Region " Get/SetPressedState "
    ''' <summary>
    ''' Only "Yes" in the 3State key returns True; an absent key or any other text returns False.
    ''' </summary>
    Public Function GetPressedState(ByVal ThemeFile As IniFile, ByVal Section As String) As Boolean
        Dim Ret As Boolean
        Select Case ThemeFile.GetString(Section, "3State", "No")
            Case "Yes" : Ret = True
            Case "No" : Ret = False
        End Select
        Return Ret
    End Function
#End Region
#Region " Enums "

    ''' <summary>
    ''' HitTest results; TopBorder is returned when nothing more specific is under the mouse.
    ''' </summary>
    Public Enum BtnTest As Integer
        Min = 1
        Max = 2
        Close = 3
        Res = 4
        Help = 5
        TopBorder = 6
        Icon = 7
        NavBack = 8
        NavFore = 9
    End Enum
    Public Enum Alignment As Integer
        Left = 1
        Center = 2
        Right = 3
    End Enum
    Public Enum BtnState As Integer
        Normal = 0
        Hover = 1
        Pressed = 2
    End Enum
    Public Enum BlurAlign As Integer
        Vertical = 1
        Horizontal = 2
    End Enum
    Public Enum BorderID As Integer
        Top = 1
        Left = 2
        Right = 3
        Bottom = 4
        MaximizedTop = 5
    End Enum
    Public Enum ImgState As Integer
        Activate = 0
        DeActivate = 1
    End Enum

#End Region

    ''' <summary>
    ''' Reads PosX and PosY with 0 defaults; SetMaxPoint writes the MaximizedPosX and MaximizedPosY
    ''' keys, which this function does not read.
    ''' </summary>
    Public Function GetPoint(ByVal ThemeFile As IniFile, ByVal Section As String) As Point
        Dim Ret As Point
        Ret.X = ThemeFile.GetInteger(Section, "PosX", 0)
        Ret.Y = ThemeFile.GetInteger(Section, "PosY", 0)
        Return Ret
    End Function
    Public Sub SetPoint(ByVal ThemeFile As IniFile, ByVal Section As String, ByVal Pos As Point)
        ThemeFile.WriteValue(Section, "PosX", Pos.X)
        ThemeFile.WriteValue(Section, "PosY", Pos.Y)
    End Sub
    Public Sub SetMaxPoint(ByVal ThemeFile As IniFile, ByVal Section As String, ByVal Pos As Point)
        ThemeFile.WriteValue(Section, "MaximizedPosX", Pos.X)
        ThemeFile.WriteValue(Section, "MaximizedPosY", Pos.Y)
    End Sub

#Region " Mouse Over HitTest "

    ''' <summary>
    ''' Which frame buttons a window shows, plus the currently hovered target and its state; these
    ''' are read by BSSkin's hit-test and drawing methods.
    ''' </summary>
    Public Structure BorderBtns
        Dim MinBox As Boolean
        Dim MaxBox As Boolean
        Dim HelpBox As Boolean
        Dim ResBox As Boolean
        Dim MouseOver As BtnTest
        Dim OverState As BtnState
    End Structure


#End Region
End Module
