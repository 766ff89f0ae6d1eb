''' <summary>
''' Tracks the loop (1 or 2) and the stage (1 to 3), plus a scroll distance that drives spawns. Each
''' Scroll call while scrolling is on adds one. Below 2100 a small enemy spawns every 100 steps, and
''' mid-bosses spawn at 700 and 1400. On stages 2 and 3 a boss appears at 2100 and halts scrolling
''' until the big explosion ends. At 2800 the music and scrolling stop and the clear fade starts,
''' unless another fade is already running.
''' </summary>
Module StageModule
    Private vLoop As Integer
    Private vStage As Integer
    Private vStageY As Integer
    Private vScrollFlag As Integer

    Public Sub InitStage()
        vLoop = 1
        vStage = 1
    End Sub

    Public Sub NextStage()
        vStage += 1
        If vStage > 3 Then
            vLoop = 2
            vStage = 1
        End If
    End Sub

    Public Function GameLoop()
        Return vLoop
    End Function

    Public Function Stage()
        Return vStage
    End Function

    Public Sub InitYPos()
        vStageY = 0
    End Sub

    Public Sub Scroll()
        If vScrollFlag <> DFALSE Then
            vStageY += 1
            If vStageY < 2800 - 700 And vStageY Mod 100 = 0 Then
                createZako()
            End If
            If vStageY = 700 Or vStageY = 1400 Then
                createMidBoss()
            End If
            If vStageY = 2800 - 700 And (vStage = 2 Or vStage = 3) Then
                createBoss()
                SetScrollFlag(DFALSE)
            End If
            If vStageY = 2800 Then
                StopBGM()
                SetScrollFlag(DFALSE)
                If FadeMode() = FADE_NONE Then
                    SetFade(FADE_CLEAR)
                End If
            End If
        End If
    End Sub

    Public Sub SetScrollFlag(pFlag As Integer)
        vScrollFlag = pFlag
    End Sub

    Public Function StageY()
        Return vStageY
    End Function
End Module
