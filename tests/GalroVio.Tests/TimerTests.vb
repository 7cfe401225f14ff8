' The timer's polling of alarms, monitor wavelength and machine state, and the alarm clear.
Public Class TimerTests

    <Fact>
    Public Sub PollShowsAlarmWavelengthAndStateAndAClickClearsTheAlarm()
        Dim F = Connect()
        Try
            F.RBAbs.Checked = True
            F.BAllOff.PerformClick()
            ChannelTests.DragToTop(Sliders(F)(0))    ' the shortest channel at 100%
            F.ShowCrap.PerformClick()
            Type(F.TBPL, "5000")        ' OUT 5000 is out of reach: the unit keeps ?06 as an alarm
            Pump(1000)
            Assert.Equal("06 ", F.TBAlarm.Text)
            Dim Ch = Sliders(F)(0).Name.Substring(4) - 1
            Assert.InRange(Val(F.TBWavelength.Text), F.LIN(Ch) - 0.02, F.LIN(Ch) + 0.02)
            Assert.Matches("^\d\.\d{3}$", F.TBFeedback.Text)
            Assert.Matches("^\d+\.\dC/\d+\.\dC$", F.TBTemp.Text)
            Assert.Matches("^[↑↓]\d\d%/[↑↓]\d\d%$", F.TBTEC.Text)
            Raise(F.TBAlarm, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Pump(800)
            Assert.Equal("[none]", F.TBAlarm.Text)
        Finally
            F.Close()
        End Try
    End Sub

End Class
