''' <summary>
''' Converts DxLib's combined keyboard and pad 1 state into a fresh JoyPadInfo on each call. No
''' state carries between calls, so the result reports held buttons rather than new presses.
''' </summary>
Module JoyPadModule

    Public Function Stick() As JoyPadInfo
        Dim state As Integer
        Dim TrValue As Integer() = New Integer(7) {}
        ' Trigger i tests the bit 16 shifted left by i, so triggers 0 to 7 cover 16 through 2048,
        ' above the four direction bits 1, 2, 4 and 8.
        TrValue(0) = 16
        TrValue(1) = 32
        TrValue(2) = 64
        TrValue(3) = 128
        TrValue(4) = 256
        TrValue(5) = 512
        TrValue(6) = 1024
        TrValue(7) = 2048

        Dim i As Integer
        Dim PadInfo As New JoyPadInfo

        state = DxLibDLL.DX.GetJoypadInputState(DxLibDLL.DX.DX_INPUT_KEY_PAD1)

        If (state And 8) <> 0 Then

            PadInfo.Up = 1
        Else

            PadInfo.Up = 0
        End If
        If (state And 1) <> 0 Then
            PadInfo.Down = 1
        Else
            PadInfo.Down = 0
        End If
        If (state And 2) <> 0 Then
            PadInfo.Left = 1
        Else
            PadInfo.Left = 0
        End If
        If (state And 4) <> 0 Then
            PadInfo.Right = 1
        Else
            PadInfo.Right = 0
        End If

        For i = 0 To 7
            If (state And TrValue(i)) <> 0 Then
                PadInfo.SetTrig(i, 1)
            Else
                PadInfo.SetTrig(i, 0)
            End If

        Next


        If (state And DxLibDLL.DX.PAD_INPUT_10) <> 0 Then
            PadInfo.Start = 1
        Else
            PadInfo.Start = 0
        End If


        Return PadInfo

    End Function


End Module
