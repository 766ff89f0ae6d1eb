''' <summary>
''' Player ship sprite, placed bottom-centre of the play area with edge clamping and 3 HP. Damage
''' removes one HP. Unless HP drops to zero or below, it starts 60 frames of invincibility, and
''' during that time DrawEx draws only on even counts so the ship blinks.
''' </summary>
Public Class P6
    Inherits Sprite
    Private vHP As Integer
    Private vBlinkCnt As Integer

    Sub New()
        MyBase.Handle = HndP6()
        MyBase.X = SCREEN_X + SCREEN_W / 2 - MyBase.Width / 2
        MyBase.Y = SCREEN_Y + SCREEN_H - MyBase.Height
        vHP = 3
        vBlinkCnt = 0
        MyBase.Revise = DTRUE
    End Sub

    Public Sub DrawEx()
        If vBlinkCnt > 0 Then
            If (vBlinkCnt Mod 2) = 0 Then
                MyBase.Draw()
            End If
            vBlinkCnt = vBlinkCnt - 1
        Else
            MyBase.Draw()
        End If
    End Sub

    Public Function Damage() As Boolean
        vHP = vHP - 1
        If vHP <= 0 Then
            Return DTRUE
        Else
            vBlinkCnt = 60 * 1
            Return DFALSE
        End If
    End Function

    Public Function IsInvincible() As Boolean
        If vBlinkCnt > 0 Then
            IsInvincible = DTRUE
        Else
            IsInvincible = DFALSE
        End If
    End Function

    Public Function HP() As Integer
        Return vHP
    End Function
End Class
