' Holds a theme element's normal and maximized positions and its alignment, read from one INI
' section. The first X property turns these into a left coordinate within a given total width; the
' other X and Y return the raw stored values.
Option Compare Text
Public Class SkinItem
    Public Pos As Point
    Public MaxPos As Point
    Public Align As Globals.Alignment
    Public Sub New(ByVal ThemeFile As IniFile, ByVal Section As String)
        Pos.X = ThemeFile.GetInteger(Section, "PosX", 0)
        Pos.Y = ThemeFile.GetInteger(Section, "PosY", 0)
        MaxPos.X = ThemeFile.GetInteger(Section, "MaximizedPosX", 0)
        MaxPos.Y = ThemeFile.GetInteger(Section, "MaximizedPosY", 0)
        Align = Globals.GetPosition(ThemeFile, Section)
    End Sub
    Default Public ReadOnly Property X(ByVal TotalWidth As Integer, ByVal ObjectWidth As Integer, Optional ByVal Maximized As Boolean = False) As Integer
        Get
            Dim Position As Point = Pos
            If Maximized = True Then Position = MaxPos
            Select Case Align
                Case Globals.Alignment.Left
                    X = Position.X
                Case Globals.Alignment.Center
                    ' Center ignores the stored X. Because / is floating point, 800/2 - 31/2 =
                    ' 384.5, which rounds to 384.
                    X = TotalWidth / 2 - ObjectWidth / 2
                Case Globals.Alignment.Right
                    ' Right measures PosX from the right edge: width 800, object 30 and PosX 10
                    ' give 760. Any other Align leaves X at 0.
                    X = TotalWidth - (ObjectWidth + Position.X)
            End Select
            Return X
        End Get
	End Property
	Default Public ReadOnly Property X(ByVal Maximized As Boolean) As Integer
		Get
			If Maximized Then
				Return MaxPos.X
			Else
				Return Pos.X
			End If
		End Get
	End Property
	Public ReadOnly Property Y(Optional ByVal Maximized As Boolean = False) As Integer
		Get
			If Maximized Then
				Return MaxPos.Y
			Else
				Return Pos.Y
			End If
		End Get
	End Property
End Class
