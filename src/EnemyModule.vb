''' <summary>
''' Holds every live enemy in a fixed table of slots, where Nothing marks a free slot. The create
''' routines claim the lowest free slot through EnemyID and construct an Enemy there. moveEnemy and
''' drawEnemy run over all occupied slots each frame. EraseEnemy frees a slot when an enemy is
''' flagged Out, is killed in DamageEnemy or is cleared. The accessor functions let other modules
''' read position, size and class by slot index, and return -1 for an empty slot.
''' </summary>
Module EnemyModule

    ''' <summary>
    ''' Highest slot index, not a count. The array and every loop run from 0 To 49, which gives 50
    ''' slots.
    ''' </summary>
    Private Const ENEMY_MAX As Integer = 49
    Private oEnemy(ENEMY_MAX) As Enemy

    Sub createZako()
        Dim tID As Integer
        Dim PatternID As Integer
        Dim X As Integer
        Dim Rand As Integer
        Dim RandMax As Integer
        Dim Attack As Integer
        Dim Ctr As Integer
        Dim Cnt As Integer

        ' In the first loop the pattern pool grows with the stage and enemies do not fire on their
        ' timers. Later loops use the full pool of 0 to 6 and set Attack to 1. A stage outside 1
        ' to 3 in loop 1 leaves RandMax at 0, so only case 0 spawns.
        If StageModule.GameLoop = 1 Then
            Select Case StageModule.Stage
                Case 1
                    RandMax = 2
                Case 2
                    RandMax = 4
                Case 3
                    RandMax = 5
            End Select
            Attack = 0
        Else
            RandMax = 6
            Attack = 1
        End If

        ' One formation is rolled for all three spawns, but each spawn rolls its own side and x. A
        ' spawn is skipped when the table is full.
        Rand = DxLibDLL.DX.GetRand(RandMax)
        For Cnt = 1 To 3
            tID = EnemyID()
            If tID = -1 Then
            Else

                ' Cases 5 and 6 repeat cases 0 and 2 with Ctr 1, so those enemies shoot back when
                ' killed. Cases 2 to 4 never set Ctr and keep its initial 0.
                Select Case Rand
                    Case 0
                        If DxLibDLL.DX.GetRand(1) = 0 Then
                            PatternID = 0
                            ' Pattern 0 moves left, so it spawns in the band from 320 to 440.
                            ' Pattern 1 moves right from 160 to 320.
                            X = 320 + DxLibDLL.DX.GetRand(120)
                        Else
                            PatternID = 1
                            X = 160 + DxLibDLL.DX.GetRand(160)
                        End If
                        Ctr = 0
                    Case 1
                        DxLibDLL.DX.GetRand(1)
                        PatternID = 2
                        X = 160 + DxLibDLL.DX.GetRand(280)
                        Ctr = 0

                    Case 2
                        PatternID = 4
                        X = 160 + DxLibDLL.DX.GetRand(280)
                    Case 3
                        PatternID = 3
                        X = 160 + DxLibDLL.DX.GetRand(280)
                    Case 4
                        PatternID = 5
                        X = 160 + DxLibDLL.DX.GetRand(280)
                    Case 5
                        If DxLibDLL.DX.GetRand(1) = 0 Then
                            PatternID = 0
                            X = 320 + DxLibDLL.DX.GetRand(120)
                        Else
                            PatternID = 1
                            X = 160 + DxLibDLL.DX.GetRand(160)
                        End If
                        Ctr = 1
                    Case 6
                        PatternID = 4
                        X = 160 + DxLibDLL.DX.GetRand(280)
                        Ctr = 1

                End Select

                oEnemy(tID) = New Enemy(0, PatternID, X, 0, Attack, Ctr)


            End If
        Next
    End Sub



    ''' <summary>
    ''' Spawns one type 1 enemy with 5 hit points and pattern 6, at an x from 160 to 400. Nothing is
    ''' spawned when the table is full.
    ''' </summary>
    Sub createMidBoss()
        Dim X As Integer = 160 + DxLibDLL.DX.GetRand(240)
        Dim tID As Integer = EnemyID()
        If tID = -1 Then Exit Sub
        oEnemy(tID) = New Enemy(1, 6, X, 0, 0, 0)
    End Sub

    Sub createBoss()
        Dim X As Integer = 320

        Dim tID As Integer = EnemyID()
        If tID = -1 Then Exit Sub
        ' Only stages 2 and 3 have a boss; any other stage adds none.
        If StageModule.Stage = 2 Then
            oEnemy(tID) = New Enemy(2, 7, X, 0, 0, 0)
        ElseIf StageModule.Stage = 3 Then
            oEnemy(tID) = New Enemy(2, 8, X, 0, 0, 0)
        End If
    End Sub

    Sub EraseEnemy(ByVal pId As Integer)
        oEnemy(pId) = Nothing
    End Sub

    Sub ClearEnemy()
        For Loop1 As Integer = 0 To ENEMY_MAX
            EraseEnemy(Loop1)
        Next
    End Sub

    Sub moveEnemy()
        For Loop1 As Integer = 0 To ENEMY_MAX
            If EnemyExists(Loop1) Then
                oEnemy(Loop1).MoveMain()
                ' Type 2 enemies are kept even when flagged Out, so only DamageEnemy or ClearEnemy
                ' removes them.
                If oEnemy(Loop1).Out = DTRUE AndAlso oEnemy(Loop1).EClass <> 2 Then EraseEnemy(Loop1)
            End If
        Next
    End Sub

    Sub drawEnemy()
        For Loop1 As Integer = 0 To ENEMY_MAX
            If EnemyExists(Loop1) Then
                oEnemy(Loop1).Draw()
            End If
        Next
    End Sub

    Function EnemyExists(ByVal pId As Integer) As Boolean
        If oEnemy(pId) Is Nothing Then Return False Else Return True
    End Function

    ''' <summary>
    ''' Scans for the lowest empty slot and returns -1 when all 50 are in use. Every caller must
    ''' check for -1 before indexing.
    ''' </summary>
    Function EnemyID() As Integer
        Dim Tid As Integer = -1
        For Loop1 As Integer = 0 To ENEMY_MAX
            If EnemyExists(Loop1) = False Then
                Tid = Loop1
                Exit For
            End If
        Next
        Return Tid
    End Function

    Function EnemyX(ByVal pId As Integer) As Integer
        If EnemyExists(pId) Then Return CInt(oEnemy(pId).X) Else Return -1
    End Function

    Function EnemyY(ByVal pId As Integer) As Integer
        If EnemyExists(pId) Then Return CInt(oEnemy(pId).Y) Else Return -1
    End Function

    Function EnemyW(ByVal pId As Integer) As Integer
        If EnemyExists(pId) Then Return CInt(oEnemy(pId).Width) Else Return -1
    End Function

    Function EnemyH(ByVal pId As Integer) As Integer
        If EnemyExists(pId) Then Return CInt(oEnemy(pId).Height) Else Return -1
    End Function

    ''' <summary>
    ''' On a killing hit, the sound, score and explosion are produced while the slot is still
    ''' filled, because EnemyPts and EnemyX/EnemyY read it. The slot is erased last. Type 2 gets a
    ''' 96 by 96 explosion.
    ''' </summary>
    Sub DamageEnemy(ByVal pId As Integer)
        If EnemyExists(pId) Then
            If oEnemy(pId).Damage Then
                SoundModule.PlaySE(SE_BOMB)
                ScoreModule.GainScore(EnemyPts(pId))
                If oEnemy(pId).EClass() = 2 Then
                    VanishModule.VanishBigMake(EnemyX(pId), EnemyY(pId), 96, 96)
                Else
                    VanishModule.VanishMake(EnemyX(pId), EnemyY(pId))
                End If
                EraseEnemy(pId)
            End If
        End If
    End Sub

    Function EnemyClass(ByVal pId As Integer) As Integer
        If EnemyExists(pId) Then Return oEnemy(pId).EClass Else Return -1
    End Function

    ''' <summary>
    ''' Returns the highest index (49), for inclusive For loops.
    ''' </summary>
    Function EnemiesMax() As Integer
        Return ENEMY_MAX
    End Function

    ''' <summary>
    ''' Reads the slot without checking it, so pId must hold a live enemy.
    ''' </summary>
    Public Function EnemyPts(pId As Integer) As Integer
        Return oEnemy(pId).Pts
    End Function

End Module
