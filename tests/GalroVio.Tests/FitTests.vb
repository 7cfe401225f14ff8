' Fit and Fit at Max, computed locally and by the device.
Public Class FitTests

    ''' <summary>
    ''' Offline opens the form on a copy of a calibration file with no port, so Fit and Fit at Max
    ''' are computed by the program and not by the device.
    ''' </summary>
    <Fact>
    Public Sub LocalFitMatchesTheTarget()
        Dim F = Offline()
        Try
            Type(F.TBTargScalar, "0.3")
            F.BFit.PerformClick()
            ' A "?" in TBI marks an error code, such as the ?06 in the beyond-full-power test, so
            ' a target within reach must leave none.
            Assert.DoesNotContain("?", F.TBI.Text)
            Assert.InRange(CDbl(F.TBPL.Text), 10, 100)
            Assert.InRange(CDbl(F.TBRMSE.Text), 0, 10)
            ' A plain Fit leaves the typed scalar as it was, unlike Fit at Max, which writes its
            ' own scalar back into the box.
            Assert.Equal("0.3", F.TBTargScalar.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LocalFitAtMaxScalesTheTargetSoTheStrongestChannelIsAtTheLimit()
        Dim F = Offline()
        Try
            F.SpectralTargetToolStripMenuItem.PerformClick()
            F.BFitMax.PerformClick()
            ' Fit at Max sets the power level to exactly 100.00 and puts the scale it found into
            ' TBTargScalar.
            Assert.Equal("100.00", F.TBPL.Text)
            Dim Scalar = Val(F.TBTargScalar.Text)
            Assert.InRange(Scalar, 0.05, 0.95)
            ' Series 1 is the target curve, and its point at index 100 must equal the new scalar
            ' to five places.
            Assert.Equal(Scalar, F.Chart1.Series(1).Points.YValues(100), 5)
            Assert.InRange(CDbl(F.TBRMSE.Text), 0, 10)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LocalFitBeyondFullPowerChangesNothing()
        Dim F = Offline()
        Try
            ' A scalar of 50 asks for more than the channels can give.
            Type(F.TBTargScalar, "50")
            F.BFit.PerformClick()
            Assert.Contains("?06 - channel power unreachable", F.TBI.Text)
            ' The power level stays at 0.00, so the failed fit set nothing.
            Assert.Equal("0.00", F.TBPL.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DeviceFitsAndFitsAtMax()
        Dim F = Connect()
        Try
            F.RadiantSource.PerformClick()                 ' radiance, iris open: whatever earlier tests left
            Type(F.TBIrisPos, "100")
            ' Clicking toggles LocalSpecOp off, so the fit is done by the device.
            F.LocalSpecOp.PerformClick()
            Assert.False(F.LocalSpecOp.Checked)
            F.NUDStartWL.Value = 400
            F.NUDEndWL.Value = 700
            Type(F.TBTargScalar, "0.05")
            F.BFit.PerformClick()
            ' TBI echoes the device exchange: WLR with the 400 to 700 range, then FTS W for Fit,
            ' each answered Ok.
            Assert.Equal("WLR 400 700 Ok FTS W Ok", F.TBI.Text)
            Assert.Equal("400,700", Ask(F, "wlr"))
            Assert.InRange(CDbl(F.TBPL.Text), 1, 100)
            Assert.InRange(CDbl(F.TBRMSE.Text), 0, 5)
            F.BFitMax.PerformClick()
            ' Fit at Max sends FTS MW instead of FTS W.
            Assert.Equal("WLR 400 700 Ok FTS MW Ok", F.TBI.Text)
            Assert.Equal("100.00", F.TBPL.Text)
        Finally
            F.Close()
        End Try
    End Sub

End Class
