' Demo mode, which runs inside its menu click until ESC in its window.
Public Class DemoTests

    <Fact>
    Public Sub DemoShowsItsWindowUntilEscape()
        Dim F = Offline()
        Dim Demo = GalroVio.My.MyProject.Forms.DemoWin
        Try
            Dim Seen As String = Nothing
            ' Runs inside the demo loop's own event pumping.
            Dim T As New Timer With {.Interval = 300}
            AddHandler T.Tick, Sub()
                                   If Not Demo.Visible Then Return
                                   T.Stop()
                                   Seen = Demo.TBI.Text
                                   Raise(Demo, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                               End Sub
            ' Should ESC fail, the window is hidden after 5 s so that the demo ends and the test fails.
            Dim Forced = False, Guard As New Timer With {.Interval = 5000}
            AddHandler Guard.Tick, Sub()
                                       Guard.Stop()
                                       Forced = Demo.Visible
                                       Demo.Visible = False
                                   End Sub
            T.Start() : Guard.Start()
            F.BeginInvoke(Sub() F.DemoMode.PerformClick())
            Pump(1500)
            T.Stop() : Guard.Stop()
            Assert.StartsWith("32 Monochromatic LED Channels", Seen)
            Assert.False(Forced)
            Assert.False(Demo.Visible)
        Finally
            F.Close()
        End Try
    End Sub

End Class
