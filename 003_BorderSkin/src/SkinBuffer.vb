' Owns the off-screen surface the skinned border is composed on: a memory DC holding a bitmap the
' size of the primary screen. Skin images, buttons and blurred copies of the screen behind the
' border are all drawn into that one DC through DrawPart, DrawButton and DrawBlur. DrawBlur copies
' screen pixels, shrinks them and stretches them back, using one of two BlurBuffers sized for the
' top edge and the left side.
Option Compare Text
Public Class SkinBuffer
    Public DC As IntPtr
    Private HBitmap As IntPtr
    Public VBuffer As BlurBuffer
    Public HBuffer As BlurBuffer
    Public pBlend As WinAPI.BlendFunction
    ''' <summary>
    ''' A memory DC with a screen-sized bitmap, made the way BSSkin makes its reflection surface,
    ''' and the blur buffers of the top's height and the left side's width.
    ''' </summary>
    Public Sub New(ByVal TopHeight As Integer, ByVal LeftWidth As Integer)
        ' The screen DC is only needed to make the bitmap and memory DC compatible with the
        ' display, and it is released once the bitmap is selected into DC.
        Dim hDC As IntPtr = WinAPI.GetDC(IntPtr.Zero)
        HBitmap = WinAPI.CreateCompatibleBitmap(hDC, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
        DC = WinAPI.CreateCompatibleDC(hDC)
        WinAPI.SelectObject(DC, HBitmap)
        WinAPI.ReleaseDC(IntPtr.Zero, hDC)
        pBlend = New WinAPI.BlendFunction(0, 0, 255, WinAPI.AlphaFormatFlags.Alpha)
        ' Each buffer has its own Graphics on the shared DC, so blurred strips land on the
        ' composed surface.
        VBuffer = New BlurBuffer(DC, Screen.PrimaryScreen.Bounds.Width, TopHeight)
        HBuffer = New BlurBuffer(DC, LeftWidth, Screen.PrimaryScreen.Bounds.Height)
    End Sub
    Public Sub DrawPart(ByRef Img As SkinImg, ByVal State As ImgState, ByRef Block As Size)
        DrawPart(Img, Img.GetState(State), New Rectangle(0, 0, Block.Width, Block.Height))
    End Sub
	Public Sub DrawPart(ByRef Img As SkinImg, ByVal State As ImgState, ByRef Rect As Rectangle)
		DrawPart(Img, Img.GetState(State), Rect)
	End Sub
    Public Sub DrawButton(ByRef Btn As SkinBtn, ByVal State As ImgState, ByVal BtState As BtnState, ByVal TotalWidth As Integer, Optional ByVal Maximized As Boolean = False, Optional ByVal Opacity As Byte = 255)
        Dim X As Integer = Btn.X(TotalWidth, Maximized)
        Dim Y As Integer = Btn.Y(Maximized)
        DrawPart(Btn, Btn(State, BtState), New Rectangle(X, Y, Btn.Width, Btn.Height), Opacity)
	End Sub
	Public Sub DrawPart(ByVal Img As SkinImg, ByVal State As Integer, ByRef Rect As Rectangle, Optional ByVal Opacity As Byte = 255)
		' Copies one frame, Img.Width by Img.Height pixels starting at row State of the image's
		' strip, and stretches it to Rect. Opacity is applied as constant alpha on top of each
		' pixel's own alpha.
		WinAPI.AlphaBlend(DC, Rect.X, Rect.Y, Rect.Width, Rect.Height, Img.DC, 0, State, Img.Width, Img.Height, New WinAPI.BlendFunction(0, 0, Opacity, WinAPI.AlphaFormatFlags.Alpha))
    End Sub
    Public Sub DrawBlur(ByVal Type As BlurAlign, ByVal Src As Rectangle, ByVal DestPos As Point)
        Dim BlurBuffer As BlurBuffer = HBuffer
        If Type = BlurAlign.Vertical Then BlurBuffer = VBuffer
        Dim Size As Rectangle = New Rectangle(0, 0, Src.Width, Src.Height)
        ' VB's / divides as floating point, and the result is rounded to Integer when the
        ' rectangle is built, so half values round to the nearest even number.
        Dim CloneSize As Rectangle = New Rectangle(0, 0, Size.Width / BlurValue, Size.Height / BlurValue)
        ' Src is copied to the buffer's origin, so it must fit that buffer's fixed size: screen
        ' width by TopHeight for vertical, LeftWidth by screen height otherwise.
        BlurBuffer.MainGraphics.CopyFromScreen(Src.Location, Point.Empty, Src.Size)
        BlurBuffer.CloneGraphics.DrawImage(BlurBuffer.MainImg, CloneSize, Size, GraphicsUnit.Pixel)
        BlurBuffer.DCGraphics.DrawImage(BlurBuffer.CloneImg, New Rectangle(DestPos, Size.Size), CloneSize, GraphicsUnit.Pixel)
	End Sub
	Public Class BlurBuffer
		Public MainGraphics As Graphics
		Public CloneImg As Bitmap
		Public CloneGraphics As Graphics
		Public DCGraphics As Graphics
		Public MainImg As Bitmap
		Public Sub New(ByVal DC As IntPtr, ByVal Width As Integer, ByVal Height As Integer)
			MainImg = New Bitmap(Width, Height)
			MainGraphics = Graphics.FromImage(MainImg)
			CloneImg = New Bitmap(Width, Height)
			CloneGraphics = Graphics.FromImage(CloneImg)
			DCGraphics = Graphics.FromHdc(DC)
			MainGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
			CloneGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
			DCGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
			MainGraphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
			CloneGraphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
			DCGraphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        End Sub
    End Class
End Class
