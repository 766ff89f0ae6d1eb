' Runs the game as a per-frame state machine on the shared Func value. Each pass clears the back
' buffer, runs the handler for the current state, flips the buffer and checks for quit. The states
' go init, title, play init, stage init and main play. From main play the game goes either to
' stage clear, which returns to stage init, or to game over, which returns to the title.
Imports DxLibDLL

Module MainModule
    ''' <summary>
    ''' Frames left on the game-over screen; OverTimeSet sets it to 300 and each GameOver call
    ''' counts it down.
    ''' </summary>
    Private vOverTime As Integer
    Public Sub Main()
        Form1.Hide()
        DxInit()
        Func = FUNC_INIT
        While True
            DX.ClearDrawScreen()
            Select Case Func
                Case FUNC_QUIT
                    Exit While
                Case FUNC_INIT
                    ImageLoad()
                    GameInit()
                    Func = FUNC_TITLE
                Case FUNC_TITLE
                    Title()
                Case FUNC_PLAYINIT
                    PlayInit()
                    Func = FUNC_STAGEINIT
                Case FUNC_STAGEINIT
                    StageInit()
                    Func = FUNC_MAIN
                Case FUNC_MAIN
                    GameMain()
                Case FUNC_CLEAR
                    Clear()
                Case FUNC_GAMEOVER
                    GameOver()
            End Select
            DX.ScreenFlip()
            If CheckQuit() = DTRUE Then Exit While
        End While
        DX.DxLib_End()
        End
    End Sub

    Public Sub DxInit()
        ' The window mode is set before DxLib_Init, and drawing goes to the back buffer so that
        ' each frame appears only at ScreenFlip.
        DX.ChangeWindowMode(WindowMode)
        DX.DxLib_Init()
        DX.SetWindowText(sTitle)
        DX.SetDrawScreen(DX.DX_SCREEN_BACK)
    End Sub

    Public Sub ImageLoad()
        LoadScreen()
        LoadBack()
        LoadChara()
        LoadSoundMaterial()
    End Sub

    Public Sub GameInit()
        ResetScoreAll()
    End Sub

    Public Sub Title()
        DrawScreen(SCREEN_TITLE)
        DrawScoreInfo()
        ' Any nonzero result of the bit test counts as pressed, so play starts on the first frame
        ' the button is held.
        If (DX.GetJoypadInputState(DX.DX_INPUT_KEY_PAD1) And DX.PAD_INPUT_10) Then Func = FUNC_PLAYINIT
    End Sub

    Public Sub PlayInit()
        ResetScore()
        InitStage()
        createP6()
    End Sub

    Public Sub StageInit()
        InitYPos()
        clearShot()
        ClearEnemy()
        BalletClear()
        SetScrollFlag(DTRUE)
        PlayBGM()
    End Sub

    Public Sub GameMain()
        ' A nonzero fade mode means a stage clear or a player death has started a fade. Fade
        ' darkens one step per call and returns True on its 255th call, and only then does the
        ' state change.
        If FadeMode() Then
            If Fade() Then
                If FadeMode() = FADE_CLEAR Then
                    Func = FUNC_CLEAR
                Else
                    StopBGM()
                    PlaySE(SE_OVER)
                    OverTimeSet()
                    Func = FUNC_GAMEOVER
                End If
            End If
        End If

        DrawBack()
        DrawScoreInfo()
        DrawHPInfo()
        ' Once a fade has taken its first step, player movement, shots and hit checks freeze,
        ' while enemies, bullets and explosions keep running.
        If Not isFading() Then
            moveP6()
        End If
        drawP6()
        If Not isFading() Then
            moveShot()
            drawShot()
        End If
        moveEnemy()
        drawEnemy()
        BalletMain()
        VanishMain()
        If Not isFading() Then
            HitCheckMain()
        End If
        Scroll()
    End Sub

    Public Sub Clear()
        CancelFade()
        NextStage()
        Func = FUNC_STAGEINIT
    End Sub

    Public Sub GameOver()
        CancelFade()
        DrawScreen(SCREEN_GAMEOVER)
        ' CancelFade runs on every call here so brightness is full again; after OverTimeSet this
        ' screen stays for 300 frames before the title.
        vOverTime = vOverTime - 1
        If vOverTime <= 0 Then
            Func = FUNC_TITLE
        End If
    End Sub

    Public Function CheckQuit() As Integer
        If DX.ProcessMessage() = -1 Or DX.CheckHitKey(DX.KEY_INPUT_ESCAPE) = DTRUE Then
            CheckQuit = DTRUE
        Else
            CheckQuit = DFALSE
        End If
    End Function

    Public Function ShotAtan2(pSX As Double, pSY As Double, pTX As Double, pTY As Double) As Double
        Return Math.Atan2(pTY - pSY, pTX - pSX)
    End Function

    Public Function ShotAtan2P6(pSX As Double, pSY As Double) As Double
        Dim X As Double
        Dim Y As Double

        X = P6X() + P6Width() / 2
        Y = P6Y() + P6Height() / 2
        ' With no player the getters return -999, so the aim point becomes (-1498.5, -1498.5),
        ' above and left of the play area.
        Return Math.Atan2(Y - pSY, X - pSX)
    End Function

    Public Function AngleToRadian(pAng As Double) As Double
        ' Example: 180 gives Math.PI.
        Return pAng * Math.PI / 180
    End Function

    Public Function RadianToAngle(pRad As Double) As Double
        Return pRad * 180 / Math.PI
    End Function

    Public Sub OverTimeSet()
        vOverTime = 60 * 5
    End Sub
End Module
