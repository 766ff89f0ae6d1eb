' Draws the title and game-over images, the scrolling stage background, and the score and HP panel
' at x 485. It also owns the fade. SetFade arms the fade, GameMain steps it with Fade once per
' frame, and CancelFade restores full brightness.
Imports DxLibDLL

Module ScreenModule
    Private vFade As Integer
    Private vFadeMode As Integer
    Private vScrnHnd(1) As Integer
    Private vBackHnd(2) As Integer

    Public Sub LoadScreen()
        vScrnHnd(SCREEN_TITLE) = DX.LoadGraph("m\title.bmp")
        vScrnHnd(SCREEN_GAMEOVER) = DX.LoadGraph("m\over.bmp")
    End Sub

    Public Sub LoadBack()
        vBackHnd(0) = DX.LoadGraph("m\back_s1.bmp")
        vBackHnd(1) = DX.LoadGraph("m\back_s2.bmp")
        vBackHnd(2) = DX.LoadGraph("m\back_s3.bmp")
    End Sub

    Public Sub SetFade(pMode As Integer)
        vFade = 0
        vFadeMode = pMode
    End Sub

    Public Function Fade() As Boolean
        Dim rtn As Boolean = False

        ' Brightness starts at 255 on the first call and reaches 1 on the 255th call, which is the
        ' call that returns True.
        DX.SetDrawBright(255 - vFade, 255 - vFade, 255 - vFade)
        vFade += 1
        If vFade >= 255 Then rtn = True

        Return rtn
    End Function

    Public Function FadeMode() As Integer
        Return vFadeMode
    End Function

    Public Function isFading() As Integer
        ' True only once Fade has run after the last SetFade or CancelFade; SetFade alone leaves
        ' it False.
        If vFade > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub CancelFade()
        DX.SetDrawBright(255, 255, 255)
        vFade = 0
        vFadeMode = FADE_NONE
    End Sub

    Public Sub DrawBack()
        Dim lStage As Integer
        Dim lStageY As Integer

        ' Stage is 1-based, so one is subtracted to index the background array.
        lStage = Stage() - 1
        lStageY = StageY()

        ' Two copies 700 pixels apart are offset by StageY mod 700 so the image scrolls down and
        ' wraps; for example, StageY 750 draws them at y 50 and y -650.
        DX.DrawGraph(SCREEN_X, SCREEN_Y + lStageY Mod (2800 \ 4), vBackHnd(lStage), DFALSE)
        DX.DrawGraph(SCREEN_X, SCREEN_Y + lStageY Mod (2800 \ 4) - (2800 \ 4), vBackHnd(lStage), DFALSE)
    End Sub

    Public Sub DrawScreen(pScr As Integer)
        DX.DrawGraph(SCREEN_X, SCREEN_Y, vScrnHnd(pScr), DTRUE)
    End Sub

    Public Sub DrawScoreInfo()
        Dim lColR As Long
        Dim lColW As Long

        lColR = DX.GetColor(255, 0, 0)
        lColW = DX.GetColor(255, 255, 255)

        DX.DrawString(485, 0, "SCORE", lColR)
        DX.DrawString(485, 24, Format(Score(), "000000"), lColW)
        DX.DrawString(485, 48, "HI-SCORE", lColR)
        DX.DrawString(485, 72, Format(HiScore(), "000000"), lColW)
    End Sub

    Public Sub DrawHPInfo()
        Dim lColR As Long
        Dim lColW As Long

        lColR = DX.GetColor(255, 0, 0)
        lColW = DX.GetColor(255, 255, 255)

        DX.DrawString(485, 120, "HP", lColR)
        DX.DrawString(485, 144, Format(P6HP(), "0"), lColW)
    End Sub
End Module
