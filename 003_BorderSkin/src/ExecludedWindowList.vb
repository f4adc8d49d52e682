Option Compare Text
''' <summary>
''' The windows that are left unskinned or given their own skin (Settings.ExcludeList).
''' </summary>
Public Class ExecludedWindowList
    Inherits List(Of ExecludedWindow)

    ''' <summary>
    ''' The entry of that program name, or ExecludedWindow.Empty when none matches.
    ''' </summary>
    Public Overloads ReadOnly Property Item(ByVal ProgramName As String) As ExecludedWindow
        Get
            For Each Win As ExecludedWindow In Me
                If Win.ProgramName = ProgramName Then Return Win
            Next
            Return ExecludedWindow.Empty
        End Get
    End Property

    ''' <summary>
    ''' The entry whose process name and classes match the window, or ExecludedWindow.Empty.
    ''' </summary>
    Public Overloads ReadOnly Property Item(ByVal hWnd As IntPtr) As ExecludedWindow
        Get
            Dim ProcessName As String = GlobalFunc.WinGetProcessName(hWnd)
            Dim ClassName As String = GlobalFunc.WinGetClassName(hWnd)
            For Each Win As ExecludedWindow In Me
                If Win.ProcessName = ProcessName AndAlso Win.ClassContains(ClassName) Then Return Win
            Next
            Return ExecludedWindow.Empty
        End Get
    End Property
End Class
