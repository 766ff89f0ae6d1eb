''' <summary>
''' Holds the single player instance, which is Nothing before createP6 and after the fatal hit.
''' moveP6 moves the ship 3 pixels per pressed direction, so diagonals move on both axes. While
''' trigger 0 is held it fires only when the counter is a multiple of 20. The counter advances every
''' call and wraps at 1000, giving at most one shot per 20 frames. Getters return -999 with no
''' player, and HP returns 0. A fatal hit plays the bomb sound, starts the player explosion at the
''' ship and drops the instance.
''' </summary>
Module P6Module
    Private Const SPEED As Integer = 3
    Private oP6 As P6
    Private vShotCnt As Integer

    Public Sub createP6()
        oP6 = New P6
    End Sub

    Public Sub drawP6()
        If P6Exists() Then
            oP6.DrawEx()
        End If
    End Sub

    Public Sub moveP6()
        Dim JOY As JoyPadInfo
        If P6Exists() Then
            JOY = Stick()
            If JOY.Up = DTRUE Then oP6.Move(0, -SPEED)
            If JOY.Down = DTRUE Then oP6.Move(0, SPEED)
            If JOY.Left = DTRUE Then oP6.Move(-SPEED, 0)
            If JOY.Right = DTRUE Then oP6.Move(SPEED, 0)
            If JOY.GetTrig(0) = DTRUE Then
                If vShotCnt Mod 20 = 0 Then
                    PlaySE(SE_SHOT)
                    createShot()
                End If
            End If
            vShotCnt = (vShotCnt + 1) Mod 1000
        End If
    End Sub

    Public Function P6Exists() As Boolean
        If oP6 IsNot Nothing Then
            P6Exists = DTRUE
        Else
            P6Exists = DFALSE
        End If
    End Function

    Public Function P6X() As Integer
        If P6Exists() Then
            P6X = oP6.X
        Else
            P6X = -999
        End If
    End Function

    Public Function P6Y() As Integer
        If P6Exists() Then
            P6Y = oP6.Y
        Else
            P6Y = -999
        End If
    End Function

    Public Function P6Width() As Integer
        If P6Exists() Then
            P6Width = oP6.Width
        Else
            P6Width = -999
        End If
    End Function

    Public Function P6Height() As Integer
        If P6Exists() Then
            P6Height = oP6.Height
        Else
            P6Height = -999
        End If
    End Function

    Public Sub P6Damage()
        If P6Exists() Then
            If oP6.Damage() Then
                PlaySE(SE_BOMB)
                MyVanishMake()
                oP6 = Nothing
            Else
                PlaySE(SE_DAMAGE)
            End If
        End If
    End Sub

    Public Function P6IsInvincible() As Boolean
        P6IsInvincible = oP6.IsInvincible()
    End Function

    Public Function P6HP() As Integer
        If P6Exists() Then
            Return oP6.HP()
        Else
            Return 0
        End If
    End Function
End Module
