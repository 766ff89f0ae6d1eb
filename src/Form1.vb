''' <summary>
''' Start-up form: each display button sets WindowMode, 1 for a window and 0 for full screen, then
''' hands control to MainModule.Main. The title text is stored in sTitle on load.
''' </summary>
Public Class Form1

    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        WindowMode = 1
        MainModule.Main()
    End Sub

    Private Sub btnFullScreen_Click(sender As Object, e As EventArgs) Handles btnFullScreen.Click
        WindowMode = 0
        MainModule.Main()
    End Sub

    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sTitle = "SUPER MZをぶっ壊せ！"
    End Sub
End Class
