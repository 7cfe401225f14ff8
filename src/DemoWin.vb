Public Class DemoWin

    Private Sub DemoWin_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'ESC ends the demo, which runs while this window is visible
        If e.KeyCode = Keys.Escape Then
            Me.Visible = False
        End If
    End Sub

End Class
