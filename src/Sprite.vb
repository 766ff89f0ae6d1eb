' Base for every on-screen object: it holds an image handle, a position and the image size. Move
' shifts the sprite, then checks each edge. If Revise is on, the sprite is clamped inside the play
' area; otherwise it is marked Out.
Imports DxLibDLL

Public Class Sprite
    Private fHandle As Integer
    Private fX As Double
    Private fY As Double
    Private fW As Double
    Private fH As Double
    Private fRevise As Integer
    ''' <summary>
    ''' Once set to DTRUE, Out is never cleared here.
    ''' </summary>
    Private fOut As Integer

    Sub New()
    End Sub

    Public Sub Draw()
        DX.DrawGraph(fX, fY, fHandle, DTRUE)
    End Sub

    ''' <summary>
    ''' Example: a clamped sprite 32 wide at x 460 moving +5 reaches 465, its right side passes 480,
    ''' and it is pulled back to 448.
    ''' </summary>
    Public Sub Move(pVX As Double, pVY As Double)
        fX = fX + pVX
        fY = fY + pVY
        If fX < SCREEN_X Then
            If fRevise = DTRUE Then
                fX = SCREEN_X
            Else
                fOut = DTRUE
            End If
        End If
        If fX + fW > SCREEN_X + SCREEN_W Then
            If fRevise = DTRUE Then
                fX = SCREEN_X + SCREEN_W - fW
            Else
                fOut = DTRUE
            End If
        End If
        If fY < SCREEN_Y Then
            If fRevise = DTRUE Then
                fY = SCREEN_Y
            Else
                fOut = DTRUE
            End If
        End If
        If fY + fH > SCREEN_Y + SCREEN_H Then
            If fRevise = DTRUE Then
                fY = SCREEN_Y + SCREEN_H - fH
            Else
                fOut = DTRUE
            End If
        End If
    End Sub

    Public Property Handle()
        Get
            Return fHandle
        End Get
        Set(value)
            fHandle = value
            ' Setting the handle also reads the image size, so Handle must be set before Width or
            ' Height are used for placement.
            DX.GetGraphSize(fHandle, fW, fH)
        End Set
    End Property

    Public Property X()
        Get
            Return fX
        End Get
        Set(value)
            fX = value
        End Set
    End Property

    Public Property Y()
        Get
            Return fY
        End Get
        Set(value)
            fY = value
        End Set
    End Property

    Public ReadOnly Property Width()
        Get
            Return fW
        End Get
    End Property

    Public ReadOnly Property Height()
        Get
            Return fH
        End Get
    End Property

    Public Property Revise()
        Get
            Return fRevise
        End Get
        Set(value)
            fRevise = value
        End Set
    End Property

    Public ReadOnly Property Out()
        Get
            Return fOut
        End Get
    End Property
End Class
