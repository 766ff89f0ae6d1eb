''' <summary>
''' Enemy bullet. It flies straight at a fixed speed, and Revise is off, so leaving the play area
''' sets Out.
''' </summary>
Public Class Ballet
    Inherits Sprite

    Private Const SPEED As Integer = 4
    Private vVX As Double
    Private vVY As Double

    ''' <summary>
    ''' Centred on pX, pY and heading pRad radians, positive downward.
    ''' </summary>
    Sub New(pX As Integer, pY As Integer, pRad As Double)
        MyBase.Handle = HndBallet()
        MyBase.X = pX - MyBase.Width / 2
        MyBase.Y = pY - MyBase.Height / 2
        MyBase.Revise = DFALSE
        vVX = Math.Cos(pRad) * SPEED
        vVY = Math.Sin(pRad) * SPEED
    End Sub

    Public Sub MoveEx()
        MyBase.Move(vVX, vVY)
    End Sub
End Class
