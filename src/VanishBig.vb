' Large explosion, like the small one but four calls per image: BeErase is set on the 28th DrawEx
' call, once the index passes 6.
Imports DxLibDLL

Public Class VanishBig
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
        DX.DrawGraph(MyBase.X, MyBase.Y, HndBigVanish(vIndex), DTRUE)
        vCnt += 1
        If vCnt > 3 Then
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
