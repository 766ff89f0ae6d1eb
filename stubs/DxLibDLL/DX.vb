' Stand-in for DxLib, the Windows game library that the game is drawn through. It holds only the
' members that the game calls. Drawing goes to a 640 x 480 back buffer with System.Drawing, and
' ScreenFlip shows it in a Windows Forms window. There is no sound device: a sound is only loaded
' from its file and kept as playing or stopped.
Public Class DX
    Public Const DX_SCREEN_BACK As Integer = -2
    Public Const DX_INPUT_KEY_PAD1 As Integer = &H1001
    Public Const PAD_INPUT_10 As Integer = 8192
    Public Const KEY_INPUT_ESCAPE As Integer = 1
    Public Const DX_PLAYTYPE_BACK As Integer = 1
    Public Const DX_PLAYTYPE_LOOP As Integer = 3

    ''' <summary>
    ''' Pad 1 read from the keyboard, bit 0 first: Down, Left, Right, Up, then PAD_INPUT_1 to 10.
    ''' </summary>
    Private Shared ReadOnly PadKeys As Keys() = {Keys.Down, Keys.Left, Keys.Right, Keys.Up, Keys.Z, Keys.X, Keys.C, Keys.A, Keys.S, Keys.D, Keys.Q, Keys.W, Keys.Escape, Keys.Space}
    ''' <summary>
    ''' Keys held down in the window; a test may hold keys here itself.
    ''' </summary>
    Public Shared ReadOnly Held As New HashSet(Of Keys)

    Private Shared vWindowMode As Integer = 1
    Private Shared vWindow As Form
    Private Shared vClosed As Boolean
    Private Shared ReadOnly vBack As New Bitmap(640, 480)
    Private Shared ReadOnly vDraw As Graphics = Graphics.FromImage(vBack)
    Private Shared ReadOnly vFont As New Font(FontFamily.GenericMonospace, 16, GraphicsUnit.Pixel)
    Private Shared vBright As Integer() = {255, 255, 255}
    ' Handle 0 is never given out.
    Private Shared ReadOnly vGraphs As New List(Of Bitmap) From {Nothing}
    Private Shared ReadOnly vSounds As New List(Of String) From {Nothing}
    Private Shared ReadOnly vPlaying As New HashSet(Of Integer)
    Private Shared ReadOnly vRand As New Random()
    Private Shared ReadOnly vClock As Stopwatch = Stopwatch.StartNew()
    Private Shared vNextFrame As Double

    Public Shared Function ChangeWindowMode(pFlag As Integer) As Integer
        vWindowMode = pFlag
        Return 0
    End Function

    Public Shared Function DxLib_Init() As Integer
        vWindow = New Form With {.KeyPreview = True, .BackColor = Color.Black}
        vClosed = False
        If vWindowMode = 0 Then
            vWindow.FormBorderStyle = FormBorderStyle.None
            vWindow.StartPosition = FormStartPosition.Manual
            vWindow.Bounds = Screen.PrimaryScreen.Bounds
        Else
            vWindow.FormBorderStyle = FormBorderStyle.FixedSingle
            vWindow.MaximizeBox = False
            vWindow.ClientSize = vBack.Size
        End If
        AddHandler vWindow.KeyDown, Sub(s, e) Held.Add(e.KeyCode)
        AddHandler vWindow.KeyUp, Sub(s, e) Held.Remove(e.KeyCode)
        AddHandler vWindow.FormClosed, Sub(s, e) vClosed = True
        vWindow.Show()
        vWindow.Activate()
        Return 0
    End Function

    Public Shared Function SetWindowText(pText As String) As Integer
        vWindow.Text = pText
        Return 0
    End Function

    Public Shared Function SetDrawScreen(pScreen As Integer) As Integer
        Return If(pScreen = DX_SCREEN_BACK, 0, -1)
    End Function

    Public Shared Function ClearDrawScreen() As Integer
        vDraw.Clear(Color.Black)
        Return 0
    End Function

    ''' <summary>
    ''' Shows the back buffer, scaled to the window, then waits for the next of 60 frames a second.
    ''' </summary>
    Public Shared Function ScreenFlip() As Integer
        If vWindow IsNot Nothing AndAlso Not vClosed Then
            Using g As Graphics = vWindow.CreateGraphics()
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                g.DrawImage(vBack, vWindow.ClientRectangle)
            End Using
        End If
        vNextFrame = Math.Max(vNextFrame + 1000 / 60, vClock.ElapsedMilliseconds)
        Dim lWait As Integer = CInt(vNextFrame - vClock.ElapsedMilliseconds)
        If lWait > 0 Then Threading.Thread.Sleep(lWait)
        Return 0
    End Function

    Public Shared Function ProcessMessage() As Integer
        Application.DoEvents()
        Return If(vClosed, -1, 0)
    End Function

    Public Shared Function CheckHitKey(pKey As Integer) As Integer
        Return If(pKey = KEY_INPUT_ESCAPE AndAlso Held.Contains(Keys.Escape), 1, 0)
    End Function

    Public Shared Function GetJoypadInputState(pInputType As Integer) As Integer
        Dim lState As Integer
        For I As Integer = 0 To PadKeys.Length - 1
            If Held.Contains(PadKeys(I)) Then lState = lState Or (1 << I)
        Next
        Return lState
    End Function

    ''' <summary>
    ''' Paths are written the Windows way (m\title.bmp) and read from the current directory.
    ''' </summary>
    Public Shared Function LoadGraph(pPath As String) As Integer
        Try
            vGraphs.Add(New Bitmap(LocalPath(pPath)))
            Return vGraphs.Count - 1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Shared Function GetGraphSize(pHandle As Integer, ByRef pW As Integer, ByRef pH As Integer) As Integer
        Dim lGraph As Bitmap = Graph(pHandle)
        If lGraph Is Nothing Then Return -1
        pW = lGraph.Width
        pH = lGraph.Height
        Return 0
    End Function

    ''' <summary>
    ''' Draws at the top-left corner. With pTrans on, pure black is left out.
    ''' </summary>
    Public Shared Function DrawGraph(pX As Integer, pY As Integer, pHandle As Integer, pTrans As Integer) As Integer
        Dim lGraph As Bitmap = Graph(pHandle)
        If lGraph Is Nothing Then Return -1
        Using lAttr As New Imaging.ImageAttributes()
            lAttr.SetColorMatrix(New Imaging.ColorMatrix(New Single()() {
                New Single() {vBright(0) / 255.0F, 0, 0, 0, 0},
                New Single() {0, vBright(1) / 255.0F, 0, 0, 0},
                New Single() {0, 0, vBright(2) / 255.0F, 0, 0},
                New Single() {0, 0, 0, 1, 0},
                New Single() {0, 0, 0, 0, 1}}))
            If pTrans <> 0 Then lAttr.SetColorKey(Color.Black, Color.Black)
            vDraw.DrawImage(lGraph, New Rectangle(pX, pY, lGraph.Width, lGraph.Height), 0, 0, lGraph.Width, lGraph.Height, GraphicsUnit.Pixel, lAttr)
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' Scales everything drawn after it; 255 is full brightness.
    ''' </summary>
    Public Shared Function SetDrawBright(pR As Integer, pG As Integer, pB As Integer) As Integer
        vBright = {pR, pG, pB}
        Return 0
    End Function

    Public Shared Function GetColor(pR As Integer, pG As Integer, pB As Integer) As Integer
        Return (pR << 16) Or (pG << 8) Or pB
    End Function

    Public Shared Function DrawString(pX As Integer, pY As Integer, pText As String, pColor As Integer) As Integer
        Dim lColor As Color = Color.FromArgb((pColor >> 16 And 255) * vBright(0) \ 255, (pColor >> 8 And 255) * vBright(1) \ 255, (pColor And 255) * vBright(2) \ 255)
        Using lBrush As New SolidBrush(lColor)
            vDraw.DrawString(pText, vFont, lBrush, pX, pY)
        End Using
        Return 0
    End Function

    Public Shared Function LoadSoundMem(pPath As String) As Integer
        If Not IO.File.Exists(LocalPath(pPath)) Then Return -1
        vSounds.Add(pPath)
        Return vSounds.Count - 1
    End Function

    Public Shared Function PlaySoundMem(pHandle As Integer, pPlayType As Integer) As Integer
        If Not IsSound(pHandle) Then Return -1
        vPlaying.Add(pHandle)
        Return 0
    End Function

    Public Shared Function StopSoundMem(pHandle As Integer) As Integer
        If Not IsSound(pHandle) Then Return -1
        vPlaying.Remove(pHandle)
        Return 0
    End Function

    ''' <summary>
    ''' 1 while the sound plays, 0 once stopped, -1 for no such sound.
    ''' </summary>
    Public Shared Function CheckSoundMem(pHandle As Integer) As Integer
        If Not IsSound(pHandle) Then Return -1
        Return If(vPlaying.Contains(pHandle), 1, 0)
    End Function

    ''' <summary>
    ''' 0 to pMax, both ends included.
    ''' </summary>
    Public Shared Function GetRand(pMax As Integer) As Integer
        Return vRand.Next(pMax + 1)
    End Function

    Public Shared Function DxLib_End() As Integer
        If vWindow IsNot Nothing Then vWindow.Close()
        Return 0
    End Function

    Private Shared Function Graph(pHandle As Integer) As Bitmap
        If pHandle <= 0 OrElse pHandle >= vGraphs.Count Then Return Nothing
        Return vGraphs(pHandle)
    End Function

    Private Shared Function IsSound(pHandle As Integer) As Boolean
        Return pHandle > 0 AndAlso pHandle < vSounds.Count
    End Function

    Private Shared Function LocalPath(pPath As String) As String
        Return pPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function
End Class
