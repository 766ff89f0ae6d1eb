''' <summary>
''' Character images, loaded once from m\ like the screens in ScreenModule.
''' </summary>
Module CharaModule
    Private vP6Hnd As Integer
    Private vShotHnd As Integer
    Private vBalletHnd As Integer
    ''' <summary>
    ''' Small enemies 0 to 2, the mid-boss 3 and the two bosses 4 and 5.
    ''' </summary>
    Private vEnemyHnd(5) As Integer
    ''' <summary>
    ''' Seven explosion frames each, 0 to 6.
    ''' </summary>
    Private vVanishHnd(6) As Integer
    Private vBigVanishHnd(6) As Integer

    Public Sub LoadChara()
        Dim I As Integer

        vP6Hnd = DxLibDLL.DX.LoadGraph("m\p6.bmp")
        vShotHnd = DxLibDLL.DX.LoadGraph("m\shot.bmp")
        vBalletHnd = DxLibDLL.DX.LoadGraph("m\ballet.bmp")
        For I = 0 To 5
            vEnemyHnd(I) = DxLibDLL.DX.LoadGraph("m\enemy" & I & ".bmp")
        Next
        For I = 0 To 6
            vVanishHnd(I) = DxLibDLL.DX.LoadGraph("m\vanish" & I & ".bmp")
            vBigVanishHnd(I) = DxLibDLL.DX.LoadGraph("m\bigvanish" & I & ".bmp")
        Next
    End Sub

    Public Function HndP6() As Integer
        Return vP6Hnd
    End Function

    Public Function HndShot() As Integer
        Return vShotHnd
    End Function

    Public Function HndBallet() As Integer
        Return vBalletHnd
    End Function

    Public Function HndEnemy(pId As Integer) As Integer
        Return vEnemyHnd(pId)
    End Function

    Public Function HndVanish(pIndex As Integer) As Integer
        Return vVanishHnd(pIndex)
    End Function

    Public Function HndBigVanish(pIndex As Integer) As Integer
        Return vBigVanishHnd(pIndex)
    End Function
End Module
