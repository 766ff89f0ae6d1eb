' Small explosion: DrawEx shows each of images 0 to 6 for three calls and sets BeErase on the 21st
' call, when the index passes 6.
Imports DxLibDLL

Public Class Vanish
    Inherits Sprite

    Private fErase As Integer
    Private vIndex As Integer
    Private vCnt As Integer

    Sub New(pX As Integer, pY As Integer)
        MyBase.X() = pX
        MyBase.Y() = pY
        vIndex = 0
        vCnt = 0
        fErase = DFALSE
    End Sub

    Public Sub DrawEx()
        DX.DrawGraph(MyBase.X, MyBase.Y, HndVanish(vIndex), DTRUE)
        vCnt += 1
        If vCnt > 2 Then
            vIndex += 1
            vCnt = 0
        End If
        If vIndex > 6 Then
            fErase = DTRUE
        End If
    End Sub

    Public ReadOnly Property BeErase() As Integer
        Get
            Return fErase
        End Get
    End Property
End Class
