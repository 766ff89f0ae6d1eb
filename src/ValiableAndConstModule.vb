''' <summary>
''' Shared settings and constants. The play area is 320 by 480 at x 160, y 0, and DTRUE and DFALSE
''' are integer flags used instead of Boolean. FUNC_ values are the main-loop states held in Func,
''' and the SCREEN_, FADE_ and SE_ values index images, fade modes and sound handles.
''' </summary>
Module ValiableAndConstModule
    Public WindowMode As Integer
    Public sTitle As String
    Public Func As Integer

    Public Const SCREEN_X As Integer = 160
    Public Const SCREEN_Y As Integer = 0
    Public Const SCREEN_W As Integer = 320
    Public Const SCREEN_H As Integer = 480
    Public Const DTRUE As Integer = 1
    Public Const DFALSE As Integer = 0

    Public Const FUNC_INIT As Integer = 0
    Public Const FUNC_TITLE As Integer = 100
    Public Const FUNC_PLAYINIT As Integer = 200
    Public Const FUNC_STAGEINIT As Integer = 250
    Public Const FUNC_MAIN As Integer = 300
    Public Const FUNC_CLEAR As Integer = 400
    Public Const FUNC_GAMEOVER As Integer = 500
    Public Const FUNC_QUIT As Integer = 600

    Public Const SCREEN_TITLE As Integer = 0
    Public Const SCREEN_GAMEOVER As Integer = 1

    Public Const AIMING_SNIPE As Integer = 0
    Public Const AIMING_ANGLE As Integer = 1
    Public Const AIMING_RADIAN As Integer = 2

    Public Const FADE_NONE As Integer = 0
    Public Const FADE_CLEAR As Integer = 1
    Public Const FADE_GAMEOVER As Integer = 2

    Public Const SE_SHOT As Integer = 0
    Public Const SE_BOMB As Integer = 1
    Public Const SE_DAMAGE As Integer = 2
    Public Const SE_OVER As Integer = 3
End Module
