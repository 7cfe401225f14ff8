' Two RS-7 units in a chain: the second unit's channels follow the first's 64.
Public Class MultiUnitTests

    ''' <summary>A stand-in with two units (tests/run.sh starts it).</summary>
    Private Shared ReadOnly Port2 As String = If(Environment.GetEnvironmentVariable("RS7_PORT2"), "/dev/ttyUSB10")

    <Fact>
    Public Sub SecondUnitChannelsAreNumberedAfterTheFirstAndAddressedToIt()
        Dim F = Open()
        Try
            F.CMBCOMPort.SelectedItem = Port2
            Pump(100)
            Assert.Equal("CONNECTED", F.TBI.Text)
            ' Index 68 is channel 5 of unit 2: slider SBCH69, named 2/CH5.
            Dim SB = Sliders(F).ToDictionary(Function(S) S.Name)
            Assert.EndsWith(vbCrLf & "2/CH5", F.ToolTip1.GetToolTip(SB("SBCH69")))
            F.RBAbs.Checked = True
            F.BAllOff.PerformClick()
            ChannelTests.DragToTop(SB("SBCH65"))
            ' The levels are read back from both units: only unit 2's channel 1 is lit.
            Assert.Equal(0, SB("SBCH65").Value)
            Assert.Equal(1000, SB("SBCH1").Value)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OfflineWithTheFirstUnitsFileOfAChainRuns()
        Dim F = Open()
        F.CMBCOMPort.SelectedItem = Port2
        Pump(100)
        F.Close()
        ' The file says SPM 4, so the offline start walks the second unit's part too.
        Dim O = Offline(Directory.GetFiles(Environment.CurrentDirectory, "SpectralCal_70421_*.bin")(0))
        O.Close()
    End Sub

End Class
