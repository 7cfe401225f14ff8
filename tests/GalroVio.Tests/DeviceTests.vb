' Jobs run against the RS-7 stand-in behind /dev/ttyUSB7 (tests/run.sh starts it).
Public Class DeviceTests

    Public Const Port As String = "/dev/ttyUSB7"

    Public Shared Function Connect(Optional Folder As String = Nothing) As GalroVio.Form1
        Dim F = Open(Folder)
        F.CMBCOMPort.SelectedItem = Port
        Pump(100)
        Assert.Equal("CONNECTED", F.TBI.Text)
        Return F
    End Function

    <Fact>
    Public Sub ConnectBuildsSlidersCachesCalibrationAndPlots()
        Dim F = Connect()
        Try
            Dim Sliders = F.Controls.OfType(Of AlroTo.AlroTo).ToList
            Assert.True(Sliders.Count > 10)
            Assert.Single(Directory.GetFiles(".", "SpectralCal_*.bin"))
            Assert.True(F.Chart1.Series(0).Points.YValues.Max > 0)
        Finally
            F.Close()
        End Try
    End Sub

End Class
