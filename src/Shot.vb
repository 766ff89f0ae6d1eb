''' <summary>
''' Player bullet, centred just above the ship and not clamped.
''' </summary>
Public Class Shot
    Inherits Sprite

    Sub New()
        MyBase.Handle = HndShot()
        MyBase.X = P6X() + P6Width() / 2 - ShotW() / 2
        MyBase.Y = P6Y() - ShotH()
        MyBase.Revise = DFALSE
    End Sub
End Class
