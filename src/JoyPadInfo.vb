''' <summary>
''' Holds one snapshot of input: four direction flags, eight trigger buttons and Start, each 0 or 1
''' as filled by JoyPadModule.Stick. A new instance starts with every flag at 0.
''' </summary>
Public Class JoyPadInfo

    Private fUp As Integer
    Private fDown As Integer
    Private fRight As Integer
    Private fLeft As Integer

    ''' <summary>
    ''' Eight triggers at indices 0 to 7. GetTrig and SetTrig index the array directly, so a button
    ''' number outside that range throws.
    ''' </summary>
    Private fTrigger() As Integer = New Integer(7) {}
    Private fStart As Integer

    Public Sub New()

        fUp = 0
        fDown = 0
        fRight = 0
        fLeft = 0
        For Loop1 = 0 To 7
            fTrigger(Loop1) = 0
        Next
        fStart = 0

    End Sub


    Public Function GetTrig(ByVal pBtn As Integer) As Integer
        Return fTrigger(pBtn)
    End Function

    ''' <summary>
    ''' pVal defaults to 0, so SetTrig(n) alone releases button n.
    ''' </summary>
    Public Sub SetTrig(pBtn As Integer, Optional pVal As Integer = 0)
        fTrigger(pBtn) = pVal
    End Sub

    Public Property Up As Integer
        Get
            Return fUp
        End Get
        Set(value As Integer)
            fUp = value
        End Set
    End Property

    Public Property Down As Integer
        Get
            Return fDown
        End Get
        Set(value As Integer)
            fDown = value
        End Set
    End Property

    Public Property Left As Integer
        Get
            Return fLeft
        End Get
        Set(value As Integer)
            fLeft = value
        End Set
    End Property

    Public Property Right As Integer
        Get
            Return fRight
        End Get
        Set(value As Integer)
            fRight = value
        End Set
    End Property

    Public Property Start As Integer
        Get
            Return fStart
        End Get
        Set(value As Integer)
            fStart = value
        End Set
    End Property


End Class
