' Stand-in for the CSharpFilters image filter library, which can't be had here: only the
' Gaussian blur that VSE7 calls, doing the real work.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class BitmapFilter

    ''' <summary>
    ''' Blurs the bitmap in place with a 3x3 Gaussian kernel whose centre carries nWeight, the edge
    ''' neighbours 2 and the corners 1. Edge pixels are left as they are. True on success.
    ''' </summary>
    Public Shared Function GaussianBlur(ByVal b As Bitmap, ByVal nWeight As Integer) As Boolean
        Dim kernel As Integer(,) = {{1, 2, 1}, {2, nWeight, 2}, {1, 2, 1}}
        Dim total As Integer = 12 + nWeight
        If total = 0 Then Return False
        Dim rect As New Rectangle(0, 0, b.Width, b.Height)
        Dim data As BitmapData = b.LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Dim src(data.Stride * b.Height - 1) As Byte
        Marshal.Copy(data.Scan0, src, 0, src.Length)
        Dim dst As Byte() = CType(src.Clone(), Byte())
        For y As Integer = 1 To b.Height - 2
            For x As Integer = 1 To b.Width - 2
                For c As Integer = 0 To 3
                    Dim sum As Integer = 0
                    For ky As Integer = -1 To 1
                        For kx As Integer = -1 To 1
                            sum += src((y + ky) * data.Stride + (x + kx) * 4 + c) * kernel(ky + 1, kx + 1)
                        Next
                    Next
                    dst(y * data.Stride + x * 4 + c) = CByte(Math.Min(255, Math.Max(0, sum \ total)))
                Next
            Next
        Next
        Marshal.Copy(dst, 0, data.Scan0, dst.Length)
        b.UnlockBits(data)
        Return True
    End Function

End Class
