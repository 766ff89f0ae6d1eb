' Loads four effects and the background music as DxLib sound handles; effects play without
' waiting, and the music loops until StopBGM.
Imports DxLibDLL

Module SoundModule
    Private vHndBGM As Integer
    ''' <summary>
    ''' Indexed by the SE_ constants 0 to 3.
    ''' </summary>
    Private vHndSE(3) As Integer

    Public Sub LoadSoundMaterial()
        vHndSE(SE_SHOT) = DX.LoadSoundMem("m\shot.mp3")
        vHndSE(SE_BOMB) = DX.LoadSoundMem("m\bomb.wav")
        vHndSE(SE_DAMAGE) = DX.LoadSoundMem("m\shock.wav")
        vHndSE(SE_OVER) = DX.LoadSoundMem("m\over.mp3")

        vHndBGM = DX.LoadSoundMem("m\bgm.ogg")
    End Sub

    Public Sub PlaySE(pId As Integer)
        DX.PlaySoundMem(vHndSE(pId), DX.DX_PLAYTYPE_BACK)
    End Sub

    Public Sub PlayBGM()
        DX.PlaySoundMem(vHndBGM, DX.DX_PLAYTYPE_LOOP)
    End Sub

    Public Sub StopBGM()
        DX.StopSoundMem(vHndBGM)
    End Sub
End Module
