''' <summary>
''' Runs the frame's collision tests between shots, enemies, enemy bullets and P6, with every pair
''' checked by the same box comparison in IsHit. HitCheckMain fixes the order: shots against enemies
''' come first, so an enemy destroyed there is already gone before the P6 contact test. Bullets and
''' then enemies are tested against P6 after that. Each test reads positions and sizes through the
''' other modules' accessors and reacts through their damage and erase calls.
''' </summary>
Module HitCheckModule

    ''' <summary>
    ''' Holds the position and size of one box. IsHit only compares coordinate differences with
    ''' average sizes.
    ''' </summary>
    Structure HitCheckInfo
        Dim X As Double
        Dim Y As Double
        Dim W As Double
        Dim H As Double
    End Structure


    Sub HitCheckMain()
        HitCheckShotToEnemy()
        HitCheckP6ToBallet()
        HitCheckP6toEnemy()
    End Sub

    Sub HitCheckP6ToBallet()
        ' Invincibility is checked once before the loop, so several overlapping bullets in one
        ' frame each call P6Damage and are all erased.
        If P6Exists() AndAlso P6IsInvincible() = False Then
            Dim HitCheckInfo1 As New HitCheckInfo
            With HitCheckInfo1
                .X = P6X
                .Y = P6Y
                .W = P6Width
                .H = P6Height
            End With
            Dim HitCheckInfo2 As New HitCheckInfo
            For Loop1 As Integer = 0 To BalletsMax()
                If BalletExists(Loop1) Then
                    With HitCheckInfo2
                        .X = BalX(Loop1)
                        .Y = BalY(Loop1)
                        .W = BalW(Loop1)
                        .H = BalH(Loop1)
                        If IsHit(HitCheckInfo1, HitCheckInfo2) Then
                            P6Damage()
                            BalletErase(Loop1)
                        End If
                    End With
                End If
            Next
        End If

    End Sub

    Sub HitCheckP6toEnemy()
        If P6Exists() AndAlso P6IsInvincible() = False Then
            Dim HitCheckInfo1 As New HitCheckInfo
            With HitCheckInfo1
                .X = P6X
                .Y = P6Y
                .W = P6Width
                .H = P6Height
            End With

            For Loop1 As Integer = 0 To EnemiesMax()
                If EnemyExists(Loop1) Then
                    Dim HitCheckInfo2 As HitCheckInfo = New HitCheckInfo
                    With HitCheckInfo2
                        .X = EnemyX(Loop1)
                        .Y = EnemyY(Loop1)
                        .W = EnemyW(Loop1)
                        .H = EnemyH(Loop1)
                    End With
                    If IsHit(HitCheckInfo1, HitCheckInfo2) Then
                        P6Damage()
                        ' Only type 0 enemies are erased on contact. Types 1 and 2 remain and take
                        ' no damage.
                        If EnemyClass(Loop1) = 0 Then EraseEnemy(Loop1)
                    End If
                End If
            Next
        End If
    End Sub

    Sub HitCheckShotToEnemy()
        Dim HitCheckInfo1 As New HitCheckInfo
        Dim HitCheckInfo2 As New HitCheckInfo

        For Loop1 As Integer = 0 To ShotsMax()
            If ShotExists(Loop1) Then
                With HitCheckInfo1
                    .X = ShotX(Loop1)
                    .Y = ShotY(Loop1)
                    .W = ShotW()
                    .H = ShotH()

                    For Loop2 As Integer = 0 To EnemiesMax()
                        If EnemyExists(Loop2) Then
                            With HitCheckInfo2
                                .X = EnemyX(Loop2)
                                .Y = EnemyY(Loop2)
                                .W = EnemyW(Loop2)
                                .H = EnemyH(Loop2)

                                If IsHit(HitCheckInfo1, HitCheckInfo2) Then
                                    eraseShot(Loop1)
                                    DamageEnemy(Loop2)
                                    ' A shot is used up on its first hit, so it damages at most
                                    ' one enemy, the one in the lowest slot.
                                    Exit For
                                End If
                            End With
                        End If
                    Next

                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reports a hit when, on both axes, the coordinate difference is at most the mean of the two
    ''' sizes. Widths 32 and 16 give a limit of 24, so X values 100 and 120, a difference of 20,
    ''' overlap horizontally. A difference exactly at the limit counts as a hit.
    ''' </summary>
    Function IsHit(pInfo1 As HitCheckInfo, pInfo2 As HitCheckInfo) As Boolean

        Dim HitCheck As New HitCheckInfo

        HitCheck.X = Math.Abs(pInfo1.X - pInfo2.X)
        HitCheck.Y = Math.Abs(pInfo1.Y - pInfo2.Y)
        HitCheck.W = (pInfo1.W + pInfo2.W) / 2
        HitCheck.H = (pInfo1.H + pInfo2.H) / 2

        If HitCheck.X <= HitCheck.W And HitCheck.Y <= HitCheck.H Then
            Return True
        Else
            Return False
        End If

    End Function

End Module
