''' <summary>
''' The Properties window that menu_form's Properties item opens. No setting is read from it yet.
''' </summary>
Public Class settings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "Properties"
    End Sub

End Class
