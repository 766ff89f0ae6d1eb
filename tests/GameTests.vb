Imports System.Reflection
Imports System.Windows.Forms
Imports DxLibDLL

' The game keeps its state in Modules, so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts on a new game, as MainModule does from the title: stage 1, 3 HP, score 0.
''' </summary>
Public Class GameTests
    Public Sub New()
        ' Assets are loaded from m\ relative to the current directory, so the directory is set to
        ' the test output folder before anything loads.
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        ' Held is shared by the whole process, so keys left by an earlier test would otherwise
        ' steer this one.
        DX.Held.Clear()
        ImageLoad()
        GameInit()
        PlayInit()
        StageInit()
        VanishClear()
        CancelFade()
        Func = FUNC_MAIN
    End Sub

    ''' <summary>
    ''' Slots run from 0 to pMax inclusive, so pMax + 1 entries are checked; with BalletsMax() at
    ''' 499 that is 500.
    ''' </summary>
    Private Shared Function Count(pMax As Integer, pExists As Func(Of Integer, Boolean)) As Integer
        Return Enumerable.Range(0, pMax + 1).Count(pExists)
    End Function

    Private Shared Function Enemies(pClass As Integer) As Integer
        Return Count(EnemiesMax(), Function(i) EnemyClass(i) = pClass)
    End Function

    ''' <summary>
    ''' CheckSoundMem answers 1 while playing, 0 once stopped and -1 for a bad handle, so a sound
    ''' that failed to load reads as not playing.
    ''' </summary>
    Private Shared Function Playing(pHandle As Integer) As Boolean
        Return DX.CheckSoundMem(pHandle) = 1
    End Function

    ''' <summary>
    ''' Reads a private Shared field of SoundModule by reflection; if the field is renamed, GetField
    ''' returns Nothing and GetValue throws.
    ''' </summary>
    Private Shared Function SoundHandle(pField As String) As Object
        Return GetType(SoundModule).GetField(pField, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Private Shared Function SE(pId As Integer) As Boolean
        ' The field comes back as Object, so indexing it by pId is late-bound.
        Return Playing(SoundHandle("vHndSE")(pId))
    End Function

    Private Shared Function BGM() As Boolean
        Return Playing(SoundHandle("vHndBGM"))
    End Function

    ''' <summary>
    ''' Holds the arrows until the ship stands within a step of pX, pY.
    ''' </summary>
    Private Shared Sub FlyTo(pX As Integer, pY As Integer)
        ' The keys are rebuilt from the current position each frame, so an axis stops being
        ' pressed once it is within 2 pixels; 200 frames is only a cap.
        For I As Integer = 1 To 200
            DX.Held.Clear()
            If P6X() < pX - 2 Then DX.Held.Add(Keys.Right)
            If P6X() > pX + 2 Then DX.Held.Add(Keys.Left)
            If P6Y() < pY - 2 Then DX.Held.Add(Keys.Down)
            If P6Y() > pY + 2 Then DX.Held.Add(Keys.Up)
            moveP6()
        Next
        ' Released so the next moveP6 in the test does not keep flying.
        DX.Held.Clear()
    End Sub

    <Fact>
    Public Sub TitleShowsTheHighScoreAndSpaceStartsAGame()
        Func = FUNC_TITLE
        ' With nothing held the title stays put; only Space moves on to FUNC_PLAYINIT.
        Title()
        Assert.Equal(FUNC_TITLE, Func)
        Assert.Equal(10000, HiScore())
        DX.Held.Add(Keys.Space)
        Title()
        Assert.Equal(FUNC_PLAYINIT, Func)
    End Sub

    <Fact>
    Public Sub ArrowsMoveTheShipAndZFiresRisingShots()
        Dim lX As Integer = P6X()
        DX.Held.UnionWith({Keys.Left, Keys.Z})
        For I As Integer = 1 To 20
            moveP6()
        Next
        ' Twenty frames holding Left move the ship 60 pixels, 3 per frame, and still leave exactly
        ' one shot.
        Assert.Equal(lX - 60, P6X())
        Assert.Equal(1, Count(ShotsMax(), AddressOf ShotExists))
        Assert.True(SE(SE_SHOT))
        Dim lY As Integer = ShotY(0)
        moveShot()
        ' A shot rises 5 pixels per move, so 100 more moves carry it 500 pixels up, past the top
        ' from any start on the 480-high screen.
        Assert.Equal(lY - 5, ShotY(0))
        For I As Integer = 1 To 100
            moveShot()
        Next
        Assert.False(ShotExists(0))
    End Sub

    <Fact>
    Public Sub ScrollBringsWavesMidBossesAndTheBossesOfStagesTwoAndThree()
        For I As Integer = 1 To 99
            Scroll()
        Next
        ' The first 99 scrolls bring no class 0 enemy; the 100th brings a wave of three.
        Assert.Equal(0, Enemies(0))
        Scroll()
        Assert.Equal(3, Enemies(0))
        While StageY() < 700
            Scroll()
        End While
        Assert.Equal(1, Enemies(1))

        For lStage As Integer = 2 To 3
            NextStage()
            InitYPos()
            SetScrollFlag(DTRUE)
            While StageY() < 2100
                ' Enemies are cleared every frame so the waves cannot fill the table before the
                ' class 2 boss appears at 2100.
                ClearEnemy()
                Scroll()
            End While
            Assert.Equal(1, Enemies(2))
            Scroll()
            ' Once the boss is out the scroll holds, so one more Scroll leaves StageY at 2100.
            Assert.Equal(2100, StageY())
        Next
    End Sub

    <Fact>
    Public Sub EnemiesFireAimedBulletsAndFansThatLeaveAtTheEdge()
        Dim lEnemy As New Enemy(0, 4, 300, 100, 0, 0)
        BalletMake(lEnemy, AIMING_SNIPE, 0)
        ' The offsets 16 and 4 are half the ship and bullet sizes, so this is the distance between
        ' centres.
        Dim lDistance As Func(Of Double) = Function() Math.Sqrt((P6X() + 16 - BalX(0) - 4) ^ 2 + (P6Y() + 16 - BalY(0) - 4) ^ 2)
        Dim lFar As Double = lDistance()
        BalletMain()
        ' One BalletMain moves the bullet 4 pixels, SPEED, toward the ship; positions are whole
        ' pixels, so the gap shrinks by 3 to 5 rather than exactly 4.
        Assert.InRange(lFar - lDistance(), 3.0, 5.0)
        lEnemy.Fire_nWay(3)
        lEnemy.Fire_nWay(5)
        ' One aimed bullet plus fans of 3 and 5 gives 9.
        Assert.Equal(9, Count(BalletsMax(), AddressOf BalletExists))
        ' Two hundred frames at 4 pixels each is 800 pixels, more than any bullet needs to leave
        ' the play area and be erased.
        For I As Integer = 1 To 200
            BalletMain()
        Next
        Assert.Equal(0, Count(BalletsMax(), AddressOf BalletExists))

        ' Stage 1 waves never fire back when destroyed; on the second loop, only some kinds do.
        createZako()
        DamageEnemy(0)
        Assert.Equal(0, Count(BalletsMax(), AddressOf BalletExists))
        ' Three NextStage calls from stage 1 wrap past stage 3 into the second loop.
        NextStage()
        NextStage()
        NextStage()
        Dim lFiredBack As New HashSet(Of Integer)
        ' Waves are random, so 60 rounds are drawn; the set must come out as exactly {0, 3},
        ' meaning a destroyed wave fires either nothing or three bullets in all.
        For I As Integer = 1 To 60
            ClearEnemy()
            BalletClear()
            createZako()
            For lId As Integer = 0 To 2
                DamageEnemy(lId)
            Next
            lFiredBack.Add(Count(BalletsMax(), AddressOf BalletExists))
        Next
        Assert.Equal({0, 3}, lFiredBack.OrderBy(Function(c) c))
    End Sub

    <Fact>
    Public Sub AShotThatHitsIsSpentAndTheEnemyScores()
        createZako()
        ' Placing the ship under the first enemy, 40 pixels from the top, makes the new shot
        ' overlap it at once.
        FlyTo(EnemyX(0) - 5, 40)
        createShot()
        HitCheckShotToEnemy()
        Assert.False(EnemyExists(0))
        Assert.False(ShotExists(0))
        Assert.InRange(Score(), 10, 30)
        Assert.True(SE(SE_BOMB))
        Assert.Equal(10000, HiScore())
        ' Raising the score past the starting high score of 10000 makes the high score follow it.
        GainScore(10000)
        Assert.Equal(Score(), HiScore())
    End Sub

    <Fact>
    Public Sub TheBossTakesTwentyHitsAndItsExplosionResumesTheScroll()
        NextStage()
        createBoss()
        SetScrollFlag(DFALSE)
        ' Nineteen hits leave the stage 2 boss alive, the twentieth destroys it and scores 3000.
        For I As Integer = 1 To 19
            DamageEnemy(0)
        Next
        Assert.True(EnemyExists(0))
        DamageEnemy(0)
        Assert.False(EnemyExists(0))
        Assert.Equal(3000, Score())
        ' After 27 explosion frames the scroll is still held at 0; the 28th lets the next Scroll
        ' advance StageY to 1.
        For I As Integer = 1 To 27
            VanishMain()
        Next
        Scroll()
        Assert.Equal(0, StageY())
        VanishMain()
        Scroll()
        Assert.Equal(1, StageY())
    End Sub

    <Fact>
    Public Sub ATouchCostsOneHpThenSixtyFramesPassWithoutHits()
        ' A bullet made at the ship's centre overlaps it, so one check costs 1 HP, from 3 to 2,
        ' and erases the bullet.
        BalletMake2(P6X() + 16, P6Y() + 16, AIMING_SNIPE, 0)
        HitCheckMain()
        Assert.Equal(2, P6HP())
        Assert.False(BalletExists(0))
        Assert.True(SE(SE_DAMAGE))

        createZako()
        EraseEnemy(1)
        EraseEnemy(2)
        FlyTo(EnemyX(0), 0)
        ' For 60 frames the ship touches the enemy without losing HP; the 61st check costs 1 HP
        ' and destroys that enemy.
        For I As Integer = 1 To 60
            HitCheckMain()
            drawP6()
        Next
        Assert.Equal(2, P6HP())
        Assert.True(EnemyExists(0))
        HitCheckMain()
        Assert.Equal(1, P6HP())
        Assert.False(EnemyExists(0))
    End Sub

    <Fact>
    Public Sub ContactLeavesAMidBossWithItsHitPoints()
        createMidBoss()
        FlyTo(EnemyX(0), 0)
        ' Contact costs the ship 1 HP, yet the mid-boss survives both the contact and four shots.
        HitCheckP6toEnemy()
        Assert.Equal(2, P6HP())
        For I As Integer = 1 To 4
            DamageEnemy(0)
        Next
        Assert.True(EnemyExists(0))
    End Sub

    <Fact>
    Public Sub AtZeroHpTheGameFadesOutAndReturnsToTheTitleKeepingTheHighScore()
        GainScore(12000)
        P6Damage()
        P6Damage()
        P6Damage()
        Assert.False(P6Exists())
        ' After P6 dies, 275 frames pass in FUNC_MAIN and the 276th switches to FUNC_GAMEOVER,
        ' with the BGM stopped.
        For I As Integer = 1 To 21 + 254
            GameMain()
        Next
        Assert.Equal(FUNC_MAIN, Func)
        GameMain()
        Assert.Equal(FUNC_GAMEOVER, Func)
        Assert.False(BGM())
        Assert.True(SE(SE_OVER))
        ' The game-over screen lasts 300 frames before returning to the title.
        For I As Integer = 1 To 299
            GameOver()
        Next
        Assert.Equal(FUNC_GAMEOVER, Func)
        GameOver()
        Assert.Equal(FUNC_TITLE, Func)
        PlayInit()
        ' PlayInit keeps the 12000 reached above the starting high score.
        Assert.Equal(12000, HiScore())
    End Sub

    <Fact>
    Public Sub TheStageEndFadesIntoTheNextStageAndStageThreeLoops()
        ' Reaching StageY 2800 stops the BGM and starts FADE_CLEAR; 255 frames later Func becomes
        ' FUNC_CLEAR.
        While StageY() < 2800
            Scroll()
        End While
        Assert.False(BGM())
        Assert.Equal(FADE_CLEAR, FadeMode())
        For I As Integer = 1 To 254
            GameMain()
        Next
        Assert.Equal(FUNC_MAIN, Func)
        GameMain()
        Assert.Equal(FUNC_CLEAR, Func)
        Clear()
        StageInit()
        Assert.Equal(2, Stage())
        Assert.Equal(FADE_NONE, FadeMode())
        Assert.True(BGM())

        NextStage()
        NextStage()
        ' Two more stages after stage 2 wrap to stage 1 of loop 2; three further stages keep the
        ' loop at 2.
        Assert.Equal(1, Stage())
        Assert.Equal(2, GameLoop())
        NextStage()
        NextStage()
        NextStage()
        Assert.Equal(2, GameLoop())
    End Sub

    <Fact>
    Public Sub SoundsLoadFromMAndPlayAndStopThroughDxLib()
        ' The BGM is already playing after the constructor's setup, and each sound effect plays
        ' only once PlaySE starts it.
        Assert.True(BGM())
        StopBGM()
        Assert.False(BGM())
        For lId As Integer = SE_SHOT To SE_OVER
            Assert.False(SE(lId))
            PlaySE(lId)
            Assert.True(SE(lId))
        Next
    End Sub

    <Fact>
    Public Sub EscapeOrClosingTheWindowQuits()
        WindowMode = 1
        DxInit()
        Assert.Equal(DFALSE, CheckQuit())
        DX.Held.Add(Keys.Escape)
        Assert.Equal(DTRUE, CheckQuit())
        DX.Held.Clear()
        ' OpenForms(0) is the window made by DxInit; closing it makes ProcessMessage report the
        ' window as closed.
        Application.OpenForms(0).Close()
        Assert.Equal(DTRUE, CheckQuit())
        DX.DxLib_End()
    End Sub

    <Fact>
    Public Sub IsHitCountsTouchingEdgesOnBothAxes()
        Dim lA As New HitCheckInfo With {.X = 100, .Y = 100, .W = 16, .H = 16}
        ' For these sizes an offset of 24 on either axis still counts as a hit and 25 does not.
        Assert.True(IsHit(lA, New HitCheckInfo With {.X = 124, .Y = 76, .W = 32, .H = 32}))
        Assert.False(IsHit(lA, New HitCheckInfo With {.X = 125, .Y = 100, .W = 32, .H = 32}))
        Assert.False(IsHit(lA, New HitCheckInfo With {.X = 100, .Y = 75, .W = 32, .H = 32}))
    End Sub

    <Fact>
    Public Sub MoveClampsWithReviseAndSetsOutWithout()
        Dim lSprite As New Sprite With {.Handle = HndP6(), .X = 460, .Y = 470, .Revise = DTRUE}
        ' With Revise on, 460 + 10 and 470 + 10 are both clamped to 448, and Out stays off.
        lSprite.Move(10, 10)
        Assert.Equal(448.0, CDbl(lSprite.X))
        Assert.Equal(448.0, CDbl(lSprite.Y))
        Assert.Equal(DFALSE, CInt(lSprite.Out))
        lSprite.Revise = DFALSE
        ' With Revise off nothing is clamped: 448 - 300 gives 148, and Out is set.
        lSprite.Move(-300, 0)
        Assert.Equal(148.0, CDbl(lSprite.X))
        Assert.Equal(DTRUE, CInt(lSprite.Out))
    End Sub

    <Fact>
    Public Sub FullTablesAnswerMinusOneAndDropTheNewcomer()
        ' Each loop makes one more call than the table has slots, so the last one is dropped and
        ' the ID query answers -1.
        For I As Integer = 0 To ShotsMax() + 1
            createShot()
        Next
        Assert.Equal(-1, ShotID())
        For I As Integer = 0 To BalletsMax() + 1
            BalletMake2(300, 200, AIMING_ANGLE, 90)
        Next
        Assert.Equal(-1, BalletID())
        For I As Integer = 0 To EnemiesMax() + 1
            createMidBoss()
        Next
        createZako()
        Assert.Equal(-1, EnemyID())
        For I As Integer = 0 To 100
            ' The 101 explosions made here are enough to fill the vanish table.
            VanishMake(200, 200)
        Next
        Assert.Equal(-1, VanishID())
    End Sub
End Class
