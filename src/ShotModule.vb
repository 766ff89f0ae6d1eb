''' <summary>
''' Pool of player bullets in a fixed array. createShot fills the lowest free slot and does nothing
''' when slots 0 to 499 are all in use. Those slots are the ones created, moved, drawn and cleared,
''' so ShotMax is the highest index, not a count. moveShot moves each bullet 5 pixels up and frees
''' its slot once the sprite reports Out after crossing the play area's edge. Position getters
''' return -999 for an empty slot. clearShot empties the slots at each stage start.
''' </summary>
Module ShotModule
    Private Const SHOT_W As Integer = 22
    Private Const SHOT_H As Integer = 21
    Private Const SHOT_MAX As Integer = 499
    Private Const SPEED As Integer = 5

    Private oShot(SHOT_MAX + 1) As Shot

    Public Sub createShot()
        Dim Id As Integer
        Id = ShotID()
        If Id <> -1 Then oShot(Id) = New Shot()
    End Sub

    Public Sub eraseShot(pId As Integer)
        oShot(pId) = Nothing
    End Sub

    Public Sub clearShot()
        Dim I As Integer

        For I = 0 To SHOT_MAX
            eraseShot(I)
        Next
    End Sub

    Public Sub moveShot()
        Dim I As Integer

        For I = 0 To SHOT_MAX
            If ShotExists(I) Then
                oShot(I).Move(0, -SPEED)
                If oShot(I).Out = DTRUE Then eraseShot(I)
            End If
        Next
    End Sub

    Public Sub drawShot()
        Dim I As Integer

        For I = 0 To SHOT_MAX
            If ShotExists(I) Then
                oShot(I).Draw()
            End If
        Next
    End Sub

    Public Function ShotExists(pId As Integer) As Boolean
        If oShot(pId) IsNot Nothing Then
            ShotExists = DTRUE
        Else
            ShotExists = DFALSE
        End If
    End Function

    Public Function ShotID() As Integer
        Dim I As Integer

        ShotID = -1
        For I = 0 To SHOT_MAX
            If Not ShotExists(I) Then
                ShotID = I
                Exit For
            End If
        Next
    End Function

    Public Function ShotMax() As Integer
        Return SHOT_MAX
    End Function

    Public Function ShotX(pId As Integer) As Integer
        If ShotExists(pId) Then
            ShotX = oShot(pId).X
        Else
            ShotX = -999
        End If
    End Function

    Public Function ShotY(pId As Integer) As Integer
        If ShotExists(pId) Then
            ShotY = oShot(pId).Y
        Else
            ShotY = -999
        End If
    End Function

    Public Function ShotW() As Integer
        Return SHOT_W
    End Function

    Public Function ShotH() As Integer
        Return SHOT_H
    End Function

    Public Function ShotsMax() As Integer
        Return SHOT_MAX
    End Function
End Module
