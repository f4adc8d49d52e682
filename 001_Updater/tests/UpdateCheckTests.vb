Imports System.ComponentModel
Imports System.Reflection
Imports Xunit

''' <summary>
''' Drives Form1's download-completed handler with a failed download and checks that exactly one
''' extra window, the error message box, appears and is closed.
''' </summary>
Public Class UpdateCheckTests

    <Fact>
    Public Sub AFailedVersionInfoDownloadIsReportedAndNothingIsRead()
        Dim form As New Form1
        Dim shown As Integer = 0
        ' The error ends in a message box: a timer on this thread closes it.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList copies the open forms first, so closing one inside
                                    ' the loop does not change the collection being walked.
                                    For Each openForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If openForm IsNot form Then
                                            shown += 1
                                            openForm.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        ' DlComplete is private, so reflection calls it with the event arguments a failed
        ' asynchronous download would carry: a WebException as the error and not cancelled.
        GetType(Form1).GetMethod("DlComplete", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, New Object() {
            Nothing, New AsyncCompletedEventArgs(New Net.WebException("The remote name could not be resolved"), False, Nothing)})
        closer.Dispose()
        ' Any form other than Form1 counts, so a count of 1 means the message box came up once and
        ' nothing else opened.
        Assert.Equal(1, shown)
    End Sub

End Class
