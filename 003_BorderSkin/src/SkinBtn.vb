Option Compare Text
Public Class SkinBtn
    Inherits SkinImg
    Public Info As SkinItem
    Public BtnHeight As Integer
    Public HitRect As Rectangle
	Public PressedState As Boolean
	''' <summary>
	''' Each window state holds two button frames, or three when PressedState is set, so offset =
	''' GetState * count + Height * ButtonState. For example, Height 20, state 1, button 1 and two
	''' frames give 60.
	''' </summary>
	Default Public ReadOnly Property BtnState(ByVal ImageState As ImgState, ByVal ButtonState As BtnState) As Integer
		Get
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
    ''' <summary>
    ''' HitRect is relative to the button's top-left, and both edges count as inside.
    ''' </summary>
    Public ReadOnly Property IsHover(ByVal MousePos As Point, ByVal Block As Size, Optional ByVal Maximized As Boolean = False) As Boolean
        Get
            If MousePos.X >= Me.X(Block.Width, Maximized) + HitRect.X And MousePos.X <= Me.X(Block.Width, Maximized) + HitRect.Right And MousePos.Y >= Me.Y(Maximized) + HitRect.Y And MousePos.Y <= Me.Y(Maximized) + HitRect.Bottom Then Return True
            Return False
        End Get
    End Property
End Class
