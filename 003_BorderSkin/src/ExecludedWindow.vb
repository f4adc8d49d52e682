' Describes a per-program rule: the program and process names, a comma-separated list of window
' class names, a skin name, and whether the window is skinned. When Skinned is True, the
' constructor immediately loads the named skin from the Themes folder beside the application. The
' equality operators compare the five descriptive fields only, not the loaded Skin.
Option Compare Text
Public Class ExecludedWindow : Implements IDisposable
    ''' <summary>
    ''' A shared blank rule with Skinned set to False, so no skin is loaded for it.
    ''' </summary>
    Public Shared Empty As New ExecludedWindow(String.Empty, String.Empty, String.Empty, String.Empty, False)
    Public ProgramName As String
    Public ProcessName As String
    Public ClassNames As String
    Public SkinName As String
    Public Skinned As Boolean
    Public Skin As BSSkin
    Public Sub New(ByVal ProgramName As String, _
                   ByVal ProcessName As String, _
                   ByVal ClassNames As String, _
                   ByVal SkinName As String, _
                   ByVal Skinned As Boolean)
        Me.ProgramName = ProgramName
        Me.ProcessName = ProcessName
        Me.ClassNames = ClassNames
        Me.SkinName = SkinName
        Me.Skinned = Skinned
        ' SkinName "Blue" loads <app folder>\Themes\Blue. A missing required image in that folder
        ' ends the application inside BSSkin.
        If Skinned = True Then Skin = New BSSkin(IO.Path.Combine(My.Application.Info.DirectoryPath, "Themes\" & SkinName))
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only records that disposal happened; no fields are released here.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Function ClassContains(ByVal hWndClassName As String) As Boolean
        ' Splits on commas without trimming, so " B" does not match "B". An empty entry, from an
        ' empty list or a trailing comma, matches every class. Comparisons are case-insensitive
        ' under Option Compare Text.
        For Each ClassName As String In Me.ClassNames.Split(",")
            If ClassName = String.Empty Or ClassName = hWndClassName Then Return True
        Next
        Return False
    End Function

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Case-insensitive match on all five descriptive fields; the Skin object is not compared.
    ''' </summary>
    Public Shared Operator =(ByVal ExecludedWindow1 As ExecludedWindow, ByVal ExecludedWindow2 As ExecludedWindow) As Boolean
        If ExecludedWindow1.ProgramName = ExecludedWindow2.ProgramName And _
            ExecludedWindow1.ProcessName = ExecludedWindow2.ProcessName And _
            ExecludedWindow1.ClassNames = ExecludedWindow2.ClassNames And _
            ExecludedWindow1.SkinName = ExecludedWindow2.SkinName And _
            ExecludedWindow1.Skinned = ExecludedWindow2.Skinned _
            Then Return True Else Return False
    End Operator
    Public Shared Operator <>(ByVal ExecludedWindow1 As ExecludedWindow, ByVal ExecludedWindow2 As ExecludedWindow) As Boolean
        If ExecludedWindow1 = ExecludedWindow2 Then Return False Else Return True
    End Operator
End Class
