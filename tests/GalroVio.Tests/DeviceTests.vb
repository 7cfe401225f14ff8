' Jobs run against the RS-7 stand-in behind a serial port.
Public Class DeviceTests

    <Fact>
    Public Sub ConnectBuildsSlidersCachesCalibrationAndPlots()
        Dim F = Connect()
        Try
            Assert.True(Sliders(F).Count > 10)
            ' Exactly one cache file is present, so other tests can take the first
            ' SpectralCal_*.bin as the unit's.
            Assert.Single(Directory.GetFiles(".", "SpectralCal_*.bin"))
            ' One chart point per whole nm with both ends included, so 360 to 1100 would give 741.
            Assert.Equal(CInt(F.NUDPlotEndWL.Value - F.NUDPlotStartWL.Value) + 1, F.Chart1.Series(0).Points.XValues.Count)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OfflineSimulatesTheCachedUnit()
        Dim F = Offline()
        Try
            Assert.True(Sliders(F).Count > 10)
            Assert.False(F.SP.IsOpen)
        Finally
            F.Close()
        End Try
    End Sub

End Class
