' Places the window icon from the ICON section as a square of Size pixels, and X passes that width
' so Right and Center alignment account for it.
Option Compare Text
Public Class SkinIcon
    Inherits SkinItem
    Public Width As Integer
    Public Height As Integer
    Public Sub New(ByVal ThemeFile As IniFile)
        MyBase.New(ThemeFile, "ICON")
        Width = ThemeFile.GetInteger("ICON", "Size", 0)
        Height = ThemeFile.GetInteger("ICON", "Size", 0)
    End Sub
    Default Public Overloads ReadOnly Property X(ByVal TotalWidth As Integer, ByVal Maximized As Boolean) As Integer
        Get
            Return MyBase.X(TotalWidth, Width, Maximized)
        End Get
    End Property
End Class
