Module BalletModule
    Private Const BALLET_MAX As Integer = 499

    ''' <summary>
    ''' Loops cover slots 0 to BALLET_MAX, so at most 500 bullets.
    ''' </summary>
    Private oBallet(BALLET_MAX) As Ballet

    ''' <summary>
    ''' Fires from the enemy's centre. pAim is AIMING_SNIPE (at the player, pAngle unused),
    ''' AIMING_ANGLE (pAngle in degrees) or AIMING_RADIAN (pAngle in radians).
    ''' </summary>
    Public Sub BalletMake(pEnemy As Enemy, pAim As Integer, pAngle As Double)
        BalletMake2(CInt(pEnemy.X + pEnemy.Width / 2), CInt(pEnemy.Y + pEnemy.Height / 2), pAim, pAngle)
    End Sub

    ''' <summary>
    ''' Fires from pX, pY, aimed as in BalletMake.
    ''' </summary>
    Public Sub BalletMake2(pX As Integer, pY As Integer, pAim As Integer, pAngle As Double)
        Dim Id As Integer
        Dim lRad As Double

        Select Case pAim
            Case AIMING_SNIPE
                lRad = ShotAtan2P6(pX, pY)
            Case AIMING_ANGLE
                lRad = AngleToRadian(pAngle)
            Case AIMING_RADIAN
                lRad = pAngle
        End Select
        Id = BalletID()
        ' When every slot is taken, the bullet is dropped.
        If Id <> -1 Then oBallet(Id) = New Ballet(pX, pY, lRad)
    End Sub

    Public Sub BalletErase(pId As Integer)
        oBallet(pId) = Nothing
    End Sub

    Public Sub BalletClear()
        Dim I As Integer

        For I = 0 To BALLET_MAX
            BalletErase(I)
        Next
    End Sub

    ''' <summary>
    ''' Moves every bullet, erases those that left the play area and draws the rest.
    ''' </summary>
    Public Sub BalletMain()
        Dim I As Integer

        For I = 0 To BALLET_MAX
            If BalletExists(I) Then
                oBallet(I).MoveEx()
                If oBallet(I).Out = DTRUE Then
                    BalletErase(I)
                Else
                    oBallet(I).Draw()
                End If
            End If
        Next
    End Sub

    Public Function BalletExists(pId As Integer) As Boolean
        If oBallet(pId) IsNot Nothing Then
            BalletExists = DTRUE
        Else
            BalletExists = DFALSE
        End If
    End Function

    ''' <summary>
    ''' Returns the first free slot, or -1 when full.
    ''' </summary>
    Public Function BalletID() As Integer
        Dim I As Integer

        BalletID = -1
        For I = 0 To BALLET_MAX
            If Not BalletExists(I) Then
                BalletID = I
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the last valid index, which callers use inclusively.
    ''' </summary>
    Public Function BalletsMax() As Integer
        Return BALLET_MAX
    End Function

    ''' <summary>
    ''' These getters return -999 for an empty slot.
    ''' </summary>
    Public Function BalX(pId As Integer) As Integer
        If BalletExists(pId) Then
            BalX = oBallet(pId).X
        Else
            BalX = -999
        End If
    End Function

    Public Function BalY(pId As Integer) As Integer
        If BalletExists(pId) Then
            BalY = oBallet(pId).Y
        Else
            BalY = -999
        End If
    End Function

    Public Function BalW(pId As Integer) As Integer
        If BalletExists(pId) Then
            BalW = oBallet(pId).Width
        Else
            BalW = -999
        End If
    End Function

    Public Function BalH(pId As Integer) As Integer
        If BalletExists(pId) Then
            BalH = oBallet(pId).Height
        Else
            BalH = -999
        End If
    End Function
End Module
