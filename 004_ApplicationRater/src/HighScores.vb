Public Class HighScores

	''' <summary>
	''' Starts at Int32.MaxValue so the first score added always becomes the minimum. ClearList
	''' restores this value.
	''' </summary>
	Dim m_iMinScore As Integer = Int32.MaxValue
	Dim m_iMaxScores As Integer = 30
	Dim m_iSequence As Integer = 0
	Dim m_alHighScores As New ArrayList

	Public Sub New()

	End Sub

	Public Sub New(ByVal MaxScores As Integer)
		m_iMaxScores = MaxScores
	End Sub

	Public Function AddScore(ByVal Player As String, ByVal Score As Integer) As Boolean
		'If we add at the end will it bring us below the maximum number of scores
		' allowed then add after incrementing the sequence number.
		' If we are adding beyond the maximum number of scores then check to see if
		' we are moving a score out of the highscone list. If not then return false,
		' otherwise, delete the last score, make sure the minimum score is set and then insert
		' the new score.
		If m_alHighScores.Count < m_iMaxScores Then
			m_iSequence += 1
			m_alHighScores.Add(New HighScore(Player, Score, m_iSequence))

			If Score < m_iMinScore Then
				m_iMinScore = Score
			End If
		Else
			' A tie with the lowest score is rejected, so the older entry keeps its place.
			' With a capacity of zero or less, every score is rejected here.
			If Score <= m_iMinScore Then
				Return False
			End If

			' The list stays in insertion order until it is full, so it must be sorted before
			' the lowest entry can be found.
			Dim comparer As New HighScore("", 0, 0)
			Dim hs As HighScore

			'Sort the High List so we can be sure which element to remove
			m_alHighScores.Sort(comparer)

			'Remove the last element since we are bumping it
			m_alHighScores.RemoveAt(m_alHighScores.Count - 1)

			' For example, with 50, 40 and 30 and a new 35, the 30 is dropped and the minimum
			' becomes 35, because 35 is below 40.
			If m_alHighScores.Count > 0 Then
				'Now read the last score and get it's score.
				hs = CType(m_alHighScores.Item(m_alHighScores.Count - 1), HighScore)

				'If the last score is more than the score we are inserting then
				' the last score becomes the current minimum score. Otherwise,
				' this score becomes the minimum score we should have
				If hs.Score < Score Then
					m_iMinScore = hs.Score
				Else
					m_iMinScore = Score
				End If
			Else
				m_iMinScore = Score
			End If

			m_iSequence += 1
			m_alHighScores.Add(New HighScore(Player, Score, m_iSequence))
		End If

		Return True
	End Function

	Public Function GetScores() As ArrayList
		' Sorting a copy leaves the stored order unchanged, but the entries are the same
		' objects.
		Dim scoreList As New ArrayList(m_alHighScores)
		Dim comparer As HighScore

		'Use the HighScore class as the IComparer to sort this collection
		comparer = New HighScore("", 0, 0)
		scoreList.Sort(comparer)

		Return scoreList
	End Function

	Public Function IncreaseScore(ByVal Player As String) As Integer
		'Look through the high score list and increase each Score of the player by one.
		' Return a count for the number of scores updated
		Dim iPlayerCount As Integer = 0
		Dim hs As HighScore

		For Each hs In m_alHighScores
			If hs.Player = Player Then
				hs.Score += 1
				iPlayerCount += 1
			End If
		Next
		If iPlayerCount > 0 Then m_iMinScore = CType(GetScores()(m_alHighScores.Count - 1), HighScore).Score

		Return iPlayerCount
	End Function

	Public Sub ClearList()
		m_alHighScores.Clear()
		m_iMinScore = Int32.MaxValue
	End Sub

	Public Class HighScore
		Implements IComparer

		Dim m_sPlayer As String
		Dim m_iScore As Integer
		Dim m_iSequence As Integer

		Public ReadOnly Property Player() As String
			Get
				Player = m_sPlayer
			End Get
		End Property

		Public Property Score() As Integer
			Get
				Score = m_iScore
			End Get
			Set(ByVal Value As Integer)
				m_iScore = Value
			End Set
		End Property

		Public ReadOnly Property Sequence() As Integer
			Get
				Sequence = m_iSequence
			End Get
		End Property

		Public Sub New(ByVal Player As String, ByVal Score As Integer, ByVal Sequence As Integer)
			m_sPlayer = Player
			m_iScore = Score
			m_iSequence = Sequence
		End Sub

		''' <summary>
		''' Higher scores come first, and equal scores are ordered by sequence, so the last
		''' element is the newest of the lowest scores.
		''' </summary>
		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
			Dim hs1 As HighScore
			Dim hs2 As HighScore

			hs1 = CType(x, HighScore)
			hs2 = CType(y, HighScore)

			If hs1.Score > hs2.Score Then
				Compare = -1		'hs1 has the higher score so it comes first
			ElseIf hs1.Score < hs2.Score Then
				Compare = 1			'hs2 has the higher score so it comes first
			Else
				If hs1.Sequence < hs2.Sequence Then
					Compare = -1	'hs1 precedes hs2 because it was inserted first
				ElseIf hs1.Sequence > hs2.Sequence Then
					Compare = 1		'hs2 precedes hs1 because it was inserted first
				Else
					Compare = 0		'shouldn't ever compare the same score with the same sequence...
				End If
			End If
		End Function
	End Class

End Class
