' Loads one title-bar button: a vertical strip of frames from an image file, plus its position,
' alignment and hit rectangle from the theme INI section named after that file.
' SkinBuffer.DrawButton asks X and Y where to draw and the default property which frame to copy.
' IsHover tests the mouse against that same position, offset by HitRect. PressedState sets both
' how many frames the strip is cut into and the stride used to pick one.
Option Compare Text
Public Class SkinBtn
    Inherits SkinImg
    Public Info As SkinItem
    Public BtnHeight As Integer
    Public HitRect As Rectangle
	Public PressedState As Boolean
	''' <summary>
	''' The image's INI section is its file name without extension, e.g. MIN-BUTTON for
	''' Min-Button.png. The file holds both window states of two frames each, or of three with
	''' 3State.
	''' </summary>
	Public Sub New(ByVal ImageFile As String, ByVal ThemeFile As IniFile)
		MyBase.New(ImageFile, If(Globals.GetPressedState(ThemeFile, IO.Path.GetFileNameWithoutExtension(ImageFile).ToUpper), 6, 4))
		Dim Section As String = IO.Path.GetFileNameWithoutExtension(ImageFile).ToUpper
		Info = New SkinItem(ThemeFile, Section)
		PressedState = Globals.GetPressedState(ThemeFile, Section)
		Dim Values As String() = ThemeFile.GetString(Section, "Rect", "0,0,0,0").Split(",")
		' Rect is read as x,y,width,height relative to the drawn position; the default 0,0,0,0
		' gives a one-pixel hit area because IsHover's edges are inclusive.
		HitRect = New Rectangle(Values(0), Values(1), Values(2), Values(3))
	End Sub
	Default Public ReadOnly Property BtnState(ByVal ImageState As ImgState, ByVal ButtonState As BtnState) As Integer
		Get
			' Returns the source Y offset: each window state is a block of three (or two) frames,
			' and ButtonState picks one inside it. For example, Height 20, ImageState 1 and
			' ButtonState 2 with PressedState give 20*1*3 + 20*2 = 100.
			If PressedState Then
				Return Me.GetState(ImageState) * 3 + Me.Height * ButtonState
			Else
				Return Me.GetState(ImageState) * 2 + Me.Height * ButtonState
			End If
		End Get
	End Property
    Public ReadOnly Property X(ByVal TotalWidth As Integer, Optional ByVal Maximized As Boolean = False) As Integer
        Get
            Return Info.X(TotalWidth, Me.Width, Maximized)
        End Get
    End Property
    Public ReadOnly Property Y(Optional ByVal Maximized As Boolean = False) As Integer
        Get
            Return Info.Y(Maximized)
        End Get
    End Property
    Public ReadOnly Property IsHover(ByVal MousePos As Point, ByVal Block As Size, Optional ByVal Maximized As Boolean = False) As Boolean
        Get
            If MousePos.X >= Me.X(Block.Width, Maximized) + HitRect.X And MousePos.X <= Me.X(Block.Width, Maximized) + HitRect.Right And MousePos.Y >= Me.Y(Maximized) + HitRect.Y And MousePos.Y <= Me.Y(Maximized) + HitRect.Bottom Then Return True
            Return False
        End Get
    End Property
End Class
