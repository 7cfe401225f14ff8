' The chart tools behind *=42 (the chart's context menu and the Special menu). A tool acts on the
' first lit channel and its group, at the wavelength last right-clicked on the chart.
Public Class ChartToolTests

    ''' <summary>
    ''' Sets absolute mode and types *=42 into the power box, then checks that the chart's context
    ''' menu is CMS. It returns the same form so calls nest, as in Tools(Offline()).
    ''' </summary>
    Private Shared Function Tools(F As GalroVio.Form1) As GalroVio.Form1
        F.RBAbs.Checked = True
        Type(F.TBPL, "*=42")
        Assert.Same(F.CMS, F.Chart1.ContextMenuStrip)
        Return F
    End Function

    Private Shared Function Data(F As Object) As Double(,,)
        Return CType(Field(F, "sdata"), Double(,,))
    End Function

    ' The channel of a nominal wavelength, lit at 100% with its slider (which a group's first channel has).
    Private Shared Function Lit(F As GalroVio.Form1, Nominal As Integer) As Integer()
        ' Switching everything off first leaves the dragged channel as the only one lit.
        F.BAllOff.PerformClick()
        Dim CCL = CType(Field(F, "CCL"), Integer(,)), SBCH = CType(Field(F, "SBCH"), Object())
        ' A group is every live channel (first CCL column not 0) whose second CCL column equals
        ' the nominal wavelength. All are returned, in index order.
        Dim Chans = Enumerable.Range(0, 64).Where(Function(C) CCL(C, 0) <> 0 AndAlso CCL(C, 1) = Nominal).ToArray
        ' Only members with an entry in SBCH can be dragged, so the first such member is lit.
        ' First throws if the nominal has no live channel with a slider.
        ChannelTests.DragToTop(SBCH(Chans.First(Function(C) SBCH(C) IsNot Nothing)))
        Return Chans
    End Function

    Private Shared Function X(F As GalroVio.Form1, Wl As Double) As Integer
        ' Pixel x of a wavelength on the current axis view, so it follows any zoom.
        Return CInt(F.Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(Wl))
    End Function

    Private Shared Function RightClick(F As GalroVio.Form1, Wl As Integer) As Integer
        ' Right-clicks at mid-height and returns the form's nm field, the wavelength the click
        ' resolved to. Tests use this value rather than the requested one, since pixel rounding
        ' can shift it.
        Raise(F.Chart1, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, X(F, Wl), F.Chart1.Height \ 2, 0))
        Return CInt(Field(F, "nm"))
    End Function

    Private Shared Sub DragZoom(F As GalroVio.Form1, FromWl As Integer, ToWl As Integer)
        Dim Y = F.Chart1.Height \ 2
        ' A left-button press, move and release from one wavelength to the other across the chart.
        Raise(F.Chart1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, X(F, FromWl), Y, 0))
        Raise(F.Chart1, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, X(F, ToWl), Y, 0))
        Raise(F.Chart1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, X(F, ToWl), Y, 0))
    End Sub

    <Fact>
    Public Sub ZoomOutShowsTheWholeRangeAgain()
        Dim F = Tools(Offline())
        Try
            Dim View = F.Chart1.ChartAreas(0).AxisX.ScaleView
            DragZoom(F, 500, 600)
            ' The zoomed view starts near 500 nm, and 2 nm either way allows for pixel rounding.
            Assert.InRange(View.Position, 498, 502)
            F.TSMIZoomOut.PerformClick()
            ' A NaN position means the axis is no longer zoomed.
            Assert.True(Double.IsNaN(View.Position))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ZeroLeftClearsEveryLevelOfTheGroupUpToTheClickAndUndoRestoresIt()
        Dim F = Tools(Offline())
        Try
            Dim Group = Lit(F, 450)
            ' The 450 nm nominal has two live channels, so the edit is checked on a group.
            Assert.Equal(2, Group.Length)
            ' The snapshot taken before the edit serves as the reference and for checking Undo.
            Dim Before = CType(Data(F).Clone, Double(,,)), Nm = RightClick(F, 450)
            F.ZeroLeftTSMI.PerformClick()
            Dim S = Data(F)
            For Each C In Group
                ' All 13 levels of both members are zeroed at the clicked nm and 30 nm left of it,
                ' while Nm + 1 is kept. The cut runs up to and including the click.
                For L = 0 To 12
                    Assert.Equal(0, S(C, L, Nm))
                    Assert.Equal(0, S(C, L, Nm - 30))
                    Assert.Equal(Before(C, L, Nm + 1), S(C, L, Nm + 1))
                Next
            Next
            ' The plotted output is dark up to the click.
            Dim Pts = F.Chart1.Series(0).Points
            ' Series 0 X values are whole nm, so IndexOf finds the clicked point. Output is 0
            ' there and positive 5 nm to its right.
            Assert.Equal(0, Pts.YValues(Pts.XValues.IndexOf(Nm)))
            Assert.True(Pts.YValues(Pts.XValues.IndexOf(Nm + 5)) > 0)
            F.UndoToolStripMenuItem.PerformClick()
            ' Undo restores a point inside the cut on the second member, not only on the lit one.
            Assert.Equal(Before(Group(1), 4, Nm - 5), Data(F)(Group(1), 4, Nm - 5))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ZeroRightOnTheCurrentScanOnlyClearsJustTheLevelOfThePresentPower()
        Dim F = Tools(Offline())
        Try
            Dim C = Lit(F, 520)(0), Before = CType(Data(F).Clone, Double(,,)), Nm = RightClick(F, 515)
            ' PerformClick toggles the item, so this expects it to start unchecked.
            F.TMSCurScanOnly.PerformClick()
            Assert.True(F.TMSCurScanOnly.Checked)
            F.ZeroRightTSMI.PerformClick()
            Dim S = Data(F)
            Assert.Equal(0, S(C, 10, Nm))     ' 100% is level 10
            ' Level 10 is zeroed from the click rightward (Nm and Nm + 20), while Nm - 1 keeps its
            ' value. Level 9 is untouched because only the level of the present power is edited.
            Assert.Equal(0, S(C, 10, Nm + 20))
            Assert.Equal(Before(C, 10, Nm - 1), S(C, 10, Nm - 1))
            Assert.Equal(Before(C, 9, Nm + 5), S(C, 9, Nm + 5))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InterpAveragesTheClickedPointWithItsNeighbours()
        Dim F = Tools(Offline())
        Try
            Dim C = Lit(F, 520)(0), B = CType(Data(F).Clone, Double(,,)), Nm = RightClick(F, 520)
            F.TMSCurScanOnly.PerformClick()
            F.InterpToolStripMenuItem.PerformClick()
            Dim S = Data(F)
            ' The clicked point becomes the mean of itself and its two neighbours, so 3, 6 and 12
            ' would give 7. The neighbours and the other levels keep their values.
            Assert.Equal((B(C, 10, Nm - 1) + B(C, 10, Nm) + B(C, 10, Nm + 1)) / 3, S(C, 10, Nm), 9)
            Assert.NotEqual(B(C, 10, Nm), S(C, 10, Nm))
            Assert.Equal(B(C, 10, Nm + 1), S(C, 10, Nm + 1))
            Assert.Equal(B(C, 3, Nm), S(C, 3, Nm))
            ' On a log axis a single channel's plot leaves out the points that are not positive.
            F.CBLog.Checked = True
            ' With the log axis on, the single-channel plot in series 65 must be non-empty and
            ' hold only positive Y values.
            F.UpdatePlotSingle(C)
            Dim Ys = F.Chart1.Series(65).Points.YValues
            Assert.True(Ys.Count > 0 AndAlso Ys.All(Function(V) V > 0))
            ' On a group every member's power is as it was before.
            F.CBLog.Checked = False
            Lit(F, 450)
            ' The channel powers are copied before Interp on the 450 nm group and compared element
            ' by element afterwards.
            Dim Before = CType(CType(Field(F, "SCP"), Double()).Clone, Double())
            RightClick(F, 450)
            F.InterpToolStripMenuItem.PerformClick()
            Assert.Equal(Before, CType(Field(F, "SCP"), Double()))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BoxcarSmoothsTheZoomedRangeAwayFromThePeak()
        Dim F = Tools(Offline())
        Try
            Dim C = Lit(F, 520)(0), B = CType(Data(F).Clone, Double(,,))
            DragZoom(F, 500, 560)
            ' The box is set to 4 before the run. The tool rewrites it as 5 and uses that width.
            F.TBBoxCarN.Text = "4"     ' an even width is made odd: 5
            F.TMSCurScanOnly.PerformClick()
            F.BoxcarToolStripMenuItem.PerformClick()
            Dim S = Data(F)
            Assert.Equal("5", F.TBBoxCarN.Text)
            ' A centred 5-point window: the value at 545 becomes the mean of 543..547.
            Assert.Equal(Enumerable.Range(543, 5).Average(Function(N) B(C, 10, N)), S(C, 10, 545), 9)
            Assert.NotEqual(B(C, 10, 545), S(C, 10, 545))
            ' Points within 10 nm of the peak (525) and points outside the zoomed 500..560 view
            ' (580) keep their values, and the zoom is reset after the tool runs.
            Assert.Equal(B(C, 10, 525), S(C, 10, 525))      ' within 10 nm of the peak
            Assert.Equal(B(C, 10, 580), S(C, 10, 580))      ' outside the view
            Assert.True(Double.IsNaN(F.Chart1.ChartAreas(0).AxisX.ScaleView.Position))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MirrorRebuildsACutFlankFromTheOtherSideOfThePeak()
        Dim F = Tools(Offline())
        Try
            Dim C = Lit(F, 520)(0), B = CType(Data(F).Clone, Double(,,))
            F.TMSCurScanOnly.PerformClick()
            ' Zeroing left from 510 on level 10 cuts the left flank, 495 included.
            RightClick(F, 510)
            F.ZeroLeftTSMI.PerformClick()
            Dim Cut = CType(Data(F).Clone, Double(,,))
            Assert.Equal(0, Cut(C, 10, 495))
            ' A click right of the peak brings the cut flank back. The value at 495 must come to
            ' within 0.8..1.25 of its first value, while level 0 and the right flank at 540 stay
            ' as they were after the cut.
            RightClick(F, 530)
            F.MirrorToolStripMenuItem.PerformClick()
            Dim S = Data(F)
            Assert.InRange(S(C, 10, 495) / B(C, 10, 495), 0.8, 1.25)
            Assert.Equal(Cut(C, 0, 495), S(C, 0, 495))
            Assert.Equal(Cut(C, 10, 540), S(C, 10, 540))
            ' Left of the peak the right flank is rebuilt, and the step where the copy joins fades
            ' out: its far tail is as dark as the left one.
            RightClick(F, 530)
            ' The right flank is cut from 530 and then mirrored from a click at 505.
            F.ZeroRightTSMI.PerformClick()
            RightClick(F, 505)
            F.MirrorToolStripMenuItem.PerformClick()
            S = Data(F)
            Assert.True(S(C, 10, 540) > 0)
            ' The far tail at 600 nm may be at most 1% of the value at 520.
            Assert.InRange(S(C, 10, 600), 0, S(C, 10, 520) / 100)
        Finally
            F.Close()
        End Try
    End Sub

    ' Connects again, downloading the unit's calibration unless it is cached.
    Private Shared Sub Reconnect(F As GalroVio.Form1)
        ' Clearing the selection first makes choosing the same port again a change of selection.
        F.CMBCOMPort.SelectedIndex = -1
        F.CMBCOMPort.SelectedItem = Port
        Pump(100)
        Assert.Equal("CONNECTED", F.TBI.Text)
    End Sub

    <Fact>
    Public Sub SaveSendsTheEditedChannelToTheUnit()
        Dim F = Tools(Connect())
        Try
            Dim C = Lit(F, 520)(0), Nm = RightClick(F, 530), Before = CType(Data(F).Clone, Double(,,))
            F.ZeroRightTSMI.PerformClick()
            F.SaveToolStripMenuItem.PerformClick()
            Assert.Equal("Updated spectral data for channel " & C + 1 & " has been saved to the RS-7.", F.TBI.Text)
            ' The cache file is deleted so the reconnect takes the spectra from the unit rather
            ' than from disk.
            File.Delete(Directory.GetFiles(".", "SpectralCal_*.bin")(0))
            Reconnect(F)
            Dim S = Data(F)
            For L = 0 To 12
                ' After the round trip, every level is 0 at Nm + 10. At Nm - 10 each level matches
                ' to a relative 1e-5, which allows for single-precision storage.
                Assert.Equal(0, S(C, L, Nm + 10))
                Assert.Equal(Before(C, L, Nm - 10), S(C, L, Nm - 10), Before(C, L, Nm - 10) * 0.00001)
            Next
        Finally
            ' The unit's data is put back.
            F.UndoToolStripMenuItem.PerformClick()
            ' Saving after Undo writes the original spectra back to the unit, whether or not the
            ' asserts passed.
            F.SaveToolStripMenuItem.PerformClick()
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LoadedCalibrationFileReplacesTheSpectraAndKeepsThePortOpenOrOffline()
        ' Runs once connected and once offline, and each pass opens and closes its own form.
        For Each Online In {True, False}
            Dim F = Tools(If(Online, Connect(), Offline()))
            Try
                Dim Bin = Directory.GetFiles(Environment.CurrentDirectory, "SpectralCal_*.bin")(0)
                ' The patched copy goes to a fresh folder under the cached file's name.
                Dim Copy = Path.Combine(NewFolder(), Path.GetFileName(Bin)), Bytes = File.ReadAllBytes(Bin)
                ' After the 15-byte header and 64 CCL entries: channel 1, level 0, its start and count, then values.
                Dim Start = BitConverter.ToUInt16(Bytes, 783)
                ' Offset 783 = 15-byte header + 64 * 12 bytes of CCL entries. There sits the
                ' UInt16 start of channel 1, level 0, with its count at 785 and its Singles from
                ' 787. The first of those Singles becomes 12345.
                BitConverter.GetBytes(12345.0F).CopyTo(Bytes, 787)
                File.WriteAllBytes(Copy, Bytes)
                F.OFDSpecData.FileName = Copy
                AnswerNextDialog()
                F.LoadSpectralCalibrationFileToolStripMenuItem.PerformClick()
                ' The first value of a block lands at index Start.
                Assert.Equal(12345, Data(F)(0, 0, Start))
                Assert.Equal(Online, F.SP.IsOpen)
                ' The Sim field is the opposite of the mode the form started in, so loading a file
                ' does not switch modes.
                Assert.Equal(Not Online, CBool(Field(F, "Sim")))
            Finally
                F.Close()
            End Try
        Next
    End Sub

    ' Saving a calibration to the RS-7 (SaveSpectralCalibrationToRS7ToolStripMenuItem) starts with
    ' a MsgBox, so it has no test.

    <Fact>
    Public Sub CalDateAndCrcAreSetOnTheUnitAndNameTheNextCache()
        Dim F = Tools(Connect())
        Try
            F.CreateCALDateCRCToolStripMenuItem.PerformClick()
            ' Invariant culture fixes the date as yyyy-MM-dd regardless of the machine's settings.
            Dim Today = Now.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            ' The status must name today's date and an 8-digit uppercase hex CRC, which is
            ' captured for the checks after reconnecting.
            Dim M = Text.RegularExpressions.Regex.Match(F.TBI.Text, "^CAL date " & Today & ", spectral data CRC32 ([0-9A-F]{8})$")
            Assert.True(M.Success, F.TBI.Text)
            Reconnect(F)
            Assert.Equal(Today, Field(F, "CAL"))
            Assert.Equal(M.Groups(1).Value, Field(F, "SDC"))
            ' The next cache file is named SpectralCal_<USN>_<CRC>.bin from the unit's serial and
            ' the new CRC.
            Assert.True(File.Exists("SpectralCal_" & Field(F, "USN") & "_" & M.Groups(1).Value & ".bin"))
        Finally
            F.Close()
        End Try
    End Sub

End Class
