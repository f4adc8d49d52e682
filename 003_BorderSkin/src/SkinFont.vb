' Reads the CAPTION section into everything needed to draw the title text: the font, the colours
' for normal and maximized windows, the alignment and the right margins. ForeColor and RightMargin
' return the maximized or the normal value, depending on the caller's window state.
Option Compare Text
Public Class SkinFont
    Inherits SkinItem
    Public Font As Font
    Public NormalBrush As SolidBrush
    Private MaxBrush As SolidBrush
    Public Format As StringFormat
    Private _RightMargin As Integer
    Private _MaxRightMargin As Integer
    Public Sub New(ByVal ThemeFile As IniFile)
        MyBase.New(ThemeFile, "CAPTION")
        ' A missing FontSize reads as 0, which the Font constructor rejects.
        Font = New Font(ThemeFile.GetString("CAPTION", "FontName", ""), ThemeFile.GetInteger("CAPTION", "FontSize", 0), FontStyle.Regular, GraphicsUnit.Point)
        ' Colours are written red,green,blue,alpha, and the fourth value becomes the alpha
        ' argument of FromArgb; the default is opaque white.
        Dim Values As String() = ThemeFile.GetString("CAPTION", "Color", "255,255,255,255").Split(",")
        NormalBrush = New SolidBrush(Color.FromArgb(Values(3), Values(0), Values(1), Values(2)))
        ' Titles stay on one line and are cut with an ellipsis when they exceed the layout
        ' rectangle.
        Format = New StringFormat(StringFormatFlags.NoWrap)
        Format.Alignment = Globals.GetFontAlign(ThemeFile, "CAPTION", "HorizontalAlignment")
        Format.LineAlignment = Globals.GetFontAlign(ThemeFile, "CAPTION", "VerticalAlignment")
        Format.Trimming = StringTrimming.EllipsisCharacter
        Values = ThemeFile.GetString("CAPTION", "MaximizedColor", "255,255,255,255").Split(",")
        _RightMargin = ThemeFile.GetInteger("CAPTION", "RightMargin", 0)
        _MaxRightMargin = ThemeFile.GetInteger("CAPTION", "MaximizedRightMargin", 0)
        MaxBrush = New SolidBrush(Color.FromArgb(Values(3), Values(0), Values(1), Values(2)))
    End Sub

    Public ReadOnly Property ForeColor(ByVal Maximized As Boolean) As SolidBrush
        Get
            If Maximized Then
                Return MaxBrush
            Else
                Return NormalBrush
            End If
        End Get
    End Property

    Public ReadOnly Property RightMargin(ByVal Maximized As Boolean) As Integer
        Get
            If Maximized Then
                Return _MaxRightMargin
            Else
                Return _RightMargin
            End If
        End Get
    End Property
End Class
