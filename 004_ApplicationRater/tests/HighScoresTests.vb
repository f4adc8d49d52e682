Imports Xunit

Public Class HighScoresTests

    ''' <summary>
    ''' Lists the scores as player=score, comma-joined, in GetScores order, so each assertion checks
    ''' both contents and order.
    ''' </summary>
    Private Shared Function Names(ByVal scores As HighScores) As String
        Dim list As New List(Of String)
        For Each hs As HighScores.HighScore In scores.GetScores()
            list.Add(hs.Player & "=" & hs.Score)
        Next
        Return String.Join(",", list)
    End Function

    <Fact>
    Public Sub FullListDropsTheLowestAndRejectsATieWithIt()
        Dim scores As New HighScores(3)
        Assert.True(scores.AddScore("a", 50))
        Assert.True(scores.AddScore("b", 30))
        Assert.True(scores.AddScore("c", 40))
        ' The list of three is full with a minimum of 30: a tie at 30 and a lower 10 are rejected,
        ' while 35 gets in and drops b=30.
        Assert.False(scores.AddScore("d", 30))
        Assert.False(scores.AddScore("e", 10))
        Assert.True(scores.AddScore("f", 35))
        Assert.Equal("a=50,c=40,f=35", Names(scores))
        ' The minimum is now 35: a tie with it is rejected, anything above is taken.
        Assert.False(scores.AddScore("g", 35))
        Assert.True(scores.AddScore("h", 36))
        Assert.Equal("a=50,c=40,h=36", Names(scores))
    End Sub

    <Fact>
    Public Sub GetScoresOrdersByScoreThenBySequence()
        Dim scores As New HighScores()
        scores.AddScore("first", 5)
        scores.AddScore("top", 9)
        scores.AddScore("second", 5)
        ' Equal scores keep the order they were added, below any higher score.
        Assert.Equal("top=9,first=5,second=5", Names(scores))
    End Sub

    <Fact>
    Public Sub IncreaseScoreCountsEveryEntryOfThePlayer()
        Dim scores As New HighScores()
        scores.AddScore("x", 1)
        scores.AddScore("y", 4)
        scores.AddScore("x", 3)
        ' Each of x's two entries gains 1 (1 to 2, 3 to 4) and the count 2 is returned; an unknown
        ' player gives 0.
        Assert.Equal(2, scores.IncreaseScore("x"))
        Assert.Equal(0, scores.IncreaseScore("nobody"))
        ' y=4 comes before x=4 because y's entry was added first.
        Assert.Equal("y=4,x=4,x=2", Names(scores))
    End Sub

    <Fact>
    Public Sub FullListComparesWithTheLowestScoreAfterAnIncrease()
        Dim scores As New HighScores(3)
        scores.AddScore("a", 10)
        scores.AddScore("b", 20)
        scores.AddScore("c", 30)
        For i As Integer = 1 To 5
            scores.IncreaseScore("a")
        Next
        Assert.False(scores.AddScore("d", 12))
        ' Five increases raise a from 10 to 15, so the full list's minimum is now 15 and 12 is
        ' rejected.
        Assert.Equal("c=30,b=20,a=15", Names(scores))
    End Sub

    <Fact>
    Public Sub ClearListEmptiesAndResetsTheMinimum()
        Dim scores As New HighScores(1)
        scores.AddScore("a", 10)
        Assert.False(scores.AddScore("b", 5))
        scores.ClearList()
        Assert.Empty(scores.GetScores())
        ' After ClearList the minimum is reset, so a score of 5, rejected before, gets in.
        Assert.True(scores.AddScore("b", 5))
        Assert.Equal("b=5", Names(scores))
    End Sub

End Class
