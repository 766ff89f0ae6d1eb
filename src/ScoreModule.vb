''' <summary>
''' Keeps the score and high score; GainScore raises the high score once the score passes it, and a
''' full reset sets it to 10000.
''' </summary>
Module ScoreModule
    Private vScore As Integer
    Private vHiscore As Integer

    Public Sub ResetScore()
        vScore = 0
    End Sub

    Public Sub ResetScoreAll()
        ResetScore()
        vHiscore = 10000
    End Sub

    Public Sub GainScore(pPts As Integer)
        vScore = vScore + pPts
        If vScore > vHiscore Then vHiscore = vScore
    End Sub

    Public Function Score() As Integer
        Return vScore
    End Function

    Public Function HiScore() As Integer
        Return vHiscore
    End Function
End Module
