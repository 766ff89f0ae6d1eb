''' <summary>
''' Manages a pool of small explosions, one player explosion and one big explosion, which VanishMain
''' draws and ages each frame. VanishMake uses the lowest free slot from 0 to 99 and does nothing
''' when all are busy. VanishBigMake places the explosion at the box centre minus 48 on each axis,
''' replacing any big one in progress. When the player explosion ends, the game-over fade starts.
''' When the big one ends, scrolling resumes. VanishClear leaves the player explosion untouched.
''' </summary>
Module VanishModule
    Private Const VANISHES_MAX As Integer = 100

    Private oMyVanish As Vanish
    Private oVanishBig As VanishBig
    Private oVanish(VANISHES_MAX) As Vanish

    Public Sub MyVanishMake()
        oMyVanish = New Vanish(P6X(), P6Y())
    End Sub

    Public Sub VanishMake(pX As Integer, pY As Integer)
        Dim lId As Integer

        lId = VanishID()
        If lId <> -1 Then oVanish(lId) = New Vanish(pX, pY)
    End Sub

    Public Sub VanishBigMake(pX As Integer, pY As Integer, pW As Integer, pH As Integer)
        Dim lCX As Integer
        Dim lCY As Integer

        lCX = pX + pW / 2 - 96 / 2
        lCY = pY + pH / 2 - 96 / 2

        oVanishBig = New VanishBig(lCX, lCY)
    End Sub

    Public Sub VanishMain()
        Dim I As Integer

        For I = 0 To VANISHES_MAX - 1
            If VanishExists(I) = DTRUE Then
                oVanish(I).DrawEx()
                If oVanish(I).BeErase = DTRUE Then VanishErase(I)
            End If
        Next

        If oMyVanish IsNot Nothing Then
            oMyVanish.DrawEx()
            If oMyVanish.BeErase = DTRUE Then
                oMyVanish = Nothing
                SetFade(FADE_GAMEOVER)
            End If
        End If

        If oVanishBig IsNot Nothing Then
            oVanishBig.DrawEx()
            If oVanishBig.BeErase = DTRUE Then
                VanishBigErase()
                SetScrollFlag(DTRUE)
            End If
        End If
    End Sub

    Public Sub VanishErase(pId As Integer)
        oVanish(pId) = Nothing
    End Sub

    Public Sub VanishBigErase()
        oVanishBig = Nothing
    End Sub

    Public Sub VanishClear()
        Dim I As Integer

        VanishBigErase()
        For I = 0 To VANISHES_MAX - 1
            VanishErase(I)
        Next
    End Sub

    Public Function VanishID() As Integer
        Dim I As Integer

        VanishID = -1
        For I = 0 To VANISHES_MAX - 1
            If VanishExists(I) = DFALSE Then
                VanishID = I
                Exit For
            End If
        Next
    End Function

    Public Function VanishExists(pId As Integer) As Integer
        If oVanish(pId) IsNot Nothing Then
            VanishExists = DTRUE
        Else
            VanishExists = DFALSE
        End If
    End Function
End Module
