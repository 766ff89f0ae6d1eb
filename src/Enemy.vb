''' <summary>
''' Drives one enemy sprite from spawn to death. The constructor picks the image from the movement
''' pattern, the hit points from the type, and the starting velocity, timers and score from the
''' pattern. MoveMain is called once per frame and dispatches on the pattern to one of the MoveSub
''' routines. Each routine compares the shared frame counter vTime with vMoveTime, vStayTime and
''' vAttackTime to decide when to stop, turn, leave or fire. Bullets are spawned through
''' BalletModule, either as single aimed shots or as fans built by Fire_nWay, and Damage counts hit
''' points down and reports the kill to its caller.
''' </summary>
Public Class Enemy
    Inherits Sprite

    ''' <summary>
    ''' Base step per MoveMain call. Diagonal patterns use SPEED - 1, so their horizontal step is 2
    ''' against a vertical step of 3.
    ''' </summary>
    Private Const SPEED As Integer = 3
    Private vType As Integer
    Private vPattern As Integer
    Private vHp As Integer
    Private vMoveTime As Integer
    Private vStayTime As Integer
    ''' <summary>
    ''' Frames since spawn. MoveMain counts it after the pattern logic runs, so the first call sees
    ''' 0, and every timing test below compares against it.
    ''' </summary>
    Private vTime As Integer
    ''' <summary>
    ''' When 1, patterns 0, 1 and 4 fire an aimed shot at their timed moment. Patterns 2 and 3 fire
    ''' on arrival whatever this holds.
    ''' </summary>
    Private vAttack As Integer
    Private vAttackTime As Integer
    Private vAtkPtn As Integer
    ''' <summary>
    ''' When 1, the enemy fires one aimed shot at the moment Damage kills it.
    ''' </summary>
    Private vCntAtk As Integer
    Private vVX As Integer
    Private vVY As Integer

    Private vPts As Integer

    Public Sub New(ByVal pType As Integer, ByVal pPat As Integer, ByVal pX As Integer, ByVal pY As Integer, ByVal pAttack As Integer, ByVal pCntr As Integer)
        vType = pType
        vPattern = pPat
        vAttack = pAttack
        vCntAtk = pCntr

        ' Patterns 0 to 5 share images in pairs. A pattern outside 0 to 8 leaves Handle unchanged.
        Select Case vPattern
            Case 0, 1
                Handle = CharaModule.HndEnemy(0)
            Case 2, 3
                Handle = CharaModule.HndEnemy(1)
            Case 4, 5
                Handle = CharaModule.HndEnemy(2)
            Case 6
                Handle = CharaModule.HndEnemy(3)
            Case 7
                Handle = CharaModule.HndEnemy(4)
            Case 8
                Handle = CharaModule.HndEnemy(5)
        End Select
        ' The type sets hit points: 0 gives 1, 1 gives 5 and 2 gives 20. Any other type leaves vHp
        ' at 0, so the first Damage call kills it.
        Select Case vType
            Case 0
                vHp = 1
            Case 1
                vHp = 5
            Case 2
                vHp = 20
        End Select
        X = pX
        Y = pY
        Select Case vPattern
            Case 0
                ' GetRand(n) returns 0 to n, so the turn comes after 40 to 60 frames, and the
                ' velocity (-2, 3) moves left while descending.
                vMoveTime = 40 + DxLibDLL.DX.GetRand(20)
                vStayTime = 0
                vVX = -SPEED + 1
                vVY = SPEED
                vPts = 10
            Case 1
                vMoveTime = 40 + DxLibDLL.DX.GetRand(20)
                vStayTime = 0
                vVX = SPEED - 1
                vVY = SPEED
                vPts = 10
            Case 2
                ' Picks a random stop point with x from 192 to 448 and y from 230 to 250 and heads
                ' there from the sprite centre. At 45 degrees, 3 times 0.707 rounds by CInt to 2
                ' on each axis, so the heading only approximates the target.
                Dim tx As Integer = 192 + DxLibDLL.DX.GetRand(256)
                Dim ty As Integer = 230 + DxLibDLL.DX.GetRand(20)
                vMoveTime = 80 + DxLibDLL.DX.GetRand(40)
                vStayTime = 30
                Dim pAngle As Double = ShotAtan2(X + Width / 2, Y + Height / 2, tx, ty)
                vVX = CInt(Math.Cos(pAngle) * SPEED)
                vVY = CInt(Math.Sin(pAngle) * SPEED)
                vPts = 30
            ' Follows the same approach as pattern 2 but with a higher stop band and no stay, so
            ' MoveSub_2 turns it away in the same frame it stops.
            Case 3
                vMoveTime = 80 + DxLibDLL.DX.GetRand(40)
                vStayTime = 0
                Dim tx As Integer = 192 + DxLibDLL.DX.GetRand(256)
                Dim ty As Integer = 150 + DxLibDLL.DX.GetRand(20)
                Dim pAngle As Double = ShotAtan2(X + Width / 2, Y + Height / 2, tx, ty)
                vVX = CInt(Math.Cos(pAngle) * SPEED)
                vVY = CInt(Math.Sin(pAngle) * SPEED)
                vPts = 70
            Case 4
                ' Falls straight down at (0, 3). vAttackTime, from 30 to 50, is the frame of its
                ' single aimed shot when vAttack is 1.
                vVX = 0
                vVY = SPEED
                vMoveTime = 0
                vStayTime = 0
                vAttackTime = 30 + DxLibDLL.DX.GetRand(20)
                vPts = 20
            Case 5
                vMoveTime = 0
                vStayTime = 0
                ' Takes the angle ShotAtan2P6 gives from the centre at spawn and keeps that
                ' velocity for life.
                Dim pAngle As Double = ShotAtan2P6(X + Width / 2, Y + Height / 2)
                vVX = CInt(Math.Cos(pAngle) * SPEED)
                vVY = CInt(Math.Sin(pAngle) * SPEED)
                vPts = 50
            Case 6
                ' Approaches like pattern 2, then stays 60 frames while MoveSub_2 fires a 3-way
                ' fan every 20 frames.
                Dim tx As Integer = 192 + DxLibDLL.DX.GetRand(256)
                Dim ty As Integer = 230 + DxLibDLL.DX.GetRand(20)
                vMoveTime = 50 + DxLibDLL.DX.GetRand(20)
                vStayTime = 60
                Dim pAngle As Double = ShotAtan2(X + Width / 2, Y + Height / 2, tx, ty)
                vVX = CInt(Math.Cos(pAngle) * SPEED)
                vVY = CInt(Math.Sin(pAngle) * SPEED)
                vAttackTime = 20
                vPts = 500
            Case 7, 8
                ' Bosses slide horizontally only, starting in a random direction. Pattern 8 fires
                ' every 30 frames against 40 for pattern 7.
                If DxLibDLL.DX.GetRand(1) = 0 Then vVX = -SPEED + 1 Else vVX = SPEED - 1
                If vPattern = 7 Then vAttackTime = 40 Else vAttackTime = 30
                vPts = 3000
                vVY = 0
        End Select

        vTime = 0
        Revise = DFALSE
    End Sub

    ''' <summary>
    ''' Each call removes one hit point, and True tells the caller the enemy is dead; a type 1 enemy
    ''' returns True on its fifth call. A dying enemy with vCntAtk 1 fires a last aimed shot.
    ''' </summary>
    Function Damage() As Boolean
        vHp -= 1
        If vHp <= 0 Then
            If vCntAtk = 1 Then BalletModule.BalletMake(Me, AIMING_SNIPE, 0)
            Return True
        End If
        Return False
    End Function

    Sub MoveMain()
        Select Case vPattern
            Case 0, 1
                MoveSub_1()
            Case 2, 3, 6
                MoveSub_2()
            Case 4, 5
                Move(vVX, vVY)
                If (vPattern = 4 And vAttack = 1) AndAlso vTime = vAttackTime Then BalletModule.BalletMake(Me, AIMING_SNIPE, 0)
            Case 7, 8
                MoveSub_Boss()
        End Select
        vTime += 1
    End Sub

    ''' <summary>
    ''' Zigzag: at vTime = vMoveTime the horizontal direction flips once, with an aimed shot when
    ''' vAttack is 1. The vertical step never changes.
    ''' </summary>
    Sub MoveSub_1()
        If vTime = vMoveTime Then
            If vAttack = 1 Then BalletModule.BalletMake(Me, AIMING_SNIPE, 0)
            vVX = -1 * vVX
        End If
        Move(vVX, vVY)
    End Sub

    ''' <summary>
    ''' Runs three phases keyed on vTime: approach until vMoveTime, halt for vStayTime frames, then
    ''' head toward a random x from 192 to 448 at y 0.
    ''' </summary>
    Sub MoveSub_2()
        If vTime = vMoveTime Then
            ' Patterns 2 and 3 fire one aimed shot on arrival, while pattern 6 fires fans during
            ' its stay instead.
            If vPattern <> 6 Then BalletModule.BalletMake(Me, AIMING_SNIPE, 0)
            vVX = 0
            vVY = 0
        End If
        ' With vStayTime 60 and vAttackTime 20, fans fire at stay offsets 0, 20 and 40, three
        ' volleys in all.
        If (vTime >= vMoveTime And vTime < vMoveTime + vStayTime) AndAlso vPattern = 6 AndAlso (vTime - vMoveTime) Mod vAttackTime = 0 Then
            Fire_nWay(3)
        End If

        ' When vStayTime is 0 (pattern 3), this runs in the same frame as the halt above, so the
        ' enemy never stands still.
        If vTime = vMoveTime + vStayTime Then
            Dim cx As Integer = CInt(X + Width / 2)
            Dim cy As Integer = CInt(Y + Height / 2)
            Dim tx As Integer = 192 + DxLibDLL.DX.GetRand(256)
            Dim ty As Integer = 0
            Dim pAngle As Double = ShotAtan2(cx, cy, tx, ty)
            vVX = CInt(Math.Cos(pAngle) * SPEED)
            vVY = CInt(Math.Sin(pAngle) * SPEED)
        End If
        Move(vVX, vVY)
    End Sub

    ''' <summary>
    ''' Moves first, then clamps X and reverses direction at the bounds. With Width 128, the right
    ''' test trips once X exceeds 342 and resets X to 480 - 128 - 10 = 342.
    ''' </summary>
    Sub MoveSub_Boss()
        Move(vVX, vVY)
        If X < 170 Then
            X = 170
            vVX = -1 * vVX
        End If
        If (X + Width) > 470 Then
            X = (480 - Width) - 10
            vVX = -1 * vVX
        End If
        If vPattern = 7 Then
            ' vTime starts at 0, so the boss also fires on its very first frame.
            If vTime Mod vAttackTime = 0 Then
                Fire_nWay(5)
            End If
        Else
            If vTime Mod vAttackTime = 0 Then
                BalletModule.BalletMake2(CInt(X), CInt(Y), AIMING_SNIPE, 0)
                BalletModule.BalletMake2(CInt(X + 128), CInt(Y), AIMING_SNIPE, 0)
                Fire_nWay(5)
                vAtkPtn = 1 - vAtkPtn
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fans pWay shots around the aim from ShotAtan2P6, converted by RadianToAngle, adding offsets
    ''' in the order 0, +20, -20, +40 and so on. A value of 3 gives 0 and ±20, and 5 adds ±40. pWay
    ''' must not exceed 7, the size of the offset table.
    ''' </summary>
    Sub Fire_nWay(ByVal pWay As Integer)
        Dim AnglePts As Double() = New Double(6) {0, 20, -20, 40, -40, 60, -60}
        Dim Angle As Double
        Dim Angle2 As Double
        Dim cx As Integer = CInt(X + Width / 2)
        Dim cy As Integer = CInt(Y + Height / 2)
        Angle = RadianToAngle(ShotAtan2P6(cx, cy))

        For Loop1 As Integer = 0 To pWay - 1
            Angle2 = Angle + AnglePts(Loop1)
            BalletMake(Me, AIMING_ANGLE, Angle2)
        Next
    End Sub

    'nWay拡張
    Sub Fire_nWay_A(ByVal pX As Integer, ByVal pY As Integer, ByVal pWay As Integer)
        Dim AnglePts As Double() = New Double(6) {0, 20, -20, 40, -40, 60, -60}
        Dim Angle As Double
        Dim Angle2 As Double
        ' Aims from a point offset by (pX, pY) from the sprite's X and Y rather than from its
        ' centre.
        Dim cx As Integer = CInt(X + pX)
        Dim cy As Integer = CInt(Y + pY)
        Angle = RadianToAngle(ShotAtan2P6(cx, cy))

        For Loop1 As Integer = 0 To pWay - 1
            Angle2 = Angle + AnglePts(Loop1)
            BalletMake(Me, AIMING_ANGLE, Angle2)
        Next
    End Sub

    Sub Fire_nWayPoint_A(ByVal pX As Integer, ByVal pY As Integer, ByVal pWay As Integer, ByVal pAnglePts As Double)
        ' a1 is the first angle: the aim plus pWay/2 steps, minus half a step. With pWay 6 and
        ' pAnglePts 10, a1 is the aim + 25, and the six shots go out at +25, +15, +5, -5, -15 and
        ' -25.
        Dim a1 As Double = RadianToAngle(ShotAtan2P6(pX, pY)) + pWay / 2 * pAnglePts - pAnglePts / 2
        Dim Angle As Double

        For Loop1 As Integer = 0 To 5
            Angle = a1 - pAnglePts * Loop1
            BalletMake2(pX, pY, AIMING_ANGLE, Angle)
        Next
    End Sub

    ''' <summary>
    ''' Returns the type passed to New, which callers use to decide on removal, contact and
    ''' explosion size.
    ''' </summary>
    Function EClass() As Integer
        Return vType
    End Function

    Public Function Pts() As Integer
        Return vPts
    End Function

End Class
