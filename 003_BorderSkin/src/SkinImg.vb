' Loads an image as a vertical strip of equal frames and selects it into a memory DC for
' AlphaBlend to read. GetState turns a frame index into its Y offset: a 60-pixel file with
' ImageCount 4 gives Height 15, and state 2 starts at row 30.
Option Compare Text
Public Class SkinImg
    Public DC As IntPtr
    Public HBitmap As IntPtr
    Public Bitmap As Bitmap
    Public Width As Integer
    Public Height As Integer
    Public Sub New(ByVal ImageFile As String, Optional ByVal ImageCount As Integer = 2)
        ' A missing file yields a 1x1 bitmap, so the DC and sizes still exist.
        If Not IO.File.Exists(ImageFile) Then
            Bitmap = New Bitmap(1, 1, Imaging.PixelFormat.Format48bppRgb) 
		End If
        If IO.File.Exists(ImageFile) Then
            Bitmap = New Bitmap(ImageFile, True)
		End If
        HBitmap = Bitmap.GetHbitmap(Color.Black)
        Width = Bitmap.Width
        Height = Bitmap.Height / ImageCount
        DC = CreateDC(HBitmap)
    End Sub
    Public Function GetState(ByVal State As ImgState) As Integer
        Return Height * State
    End Function
	Private Function CreateDC(ByVal Bitmap As IntPtr) As IntPtr
		Dim hDC As IntPtr
		hDC = WinAPI.CreateCompatibleDC(IntPtr.Zero)
		WinAPI.SelectObject(hDC, Bitmap)
		Return hDC
	End Function
End Class
