' Target spectrum jobs: CSV file, blackbody, ColorChecker patch, illuminant, scalar, copy of output.
Public Class TargetTests

    Private Shared Function Y(F As GalroVio.Form1, S As Integer, nm As Double) As Double
        Dim P = F.Chart1.Series(S).Points
        ' IndexOf needs an exact X value, so nm must be one of the whole-number wavelengths on the
        ' chart.
        Return P.YValues(P.XValues.IndexOf(nm))
    End Function

    <Fact>
    Public Sub CsvFileLoadsFromTheMenuAndByDropOnTheChart()
        Dim F = Offline()
        Try
            ' A header and a descending block come before the run that is kept.
            Dim A = Path.Combine(Environment.CurrentDirectory, "a.csv")
            ' The descending 700 and 650 rows are dropped and only the 400, 500, 600 run is kept.
            ' At 450, halfway between 1 and 3, the target reads 2. The points at 700 and 399 lie
            ' outside that run and read 0.
            File.WriteAllText(A, "nm,value" & vbLf & "700,9" & vbLf & "650,9" & vbLf & "400,1" & vbLf & "500,3" & vbLf & "600,1" & vbLf)
            ' FileName is set first, because the answered file dialog accepts whatever name its
            ' owner set.
            F.OFD1.FileName = A
            AnswerNextDialog()
            F.LoadFromCSVFileToolStripMenuItem.PerformClick()
            Assert.Equal(A, F.TBTargSpec.Text)
            Assert.Equal(2.0, Y(F, 1, 450), 6)
            Assert.Equal(0.0, Y(F, 1, 700), 6)
            Assert.Equal(0.0, Y(F, 1, 399), 6)
            ' Semicolon separated with decimal commas, dropped on the chart.
            Dim B = Path.Combine(Environment.CurrentDirectory, "b.csv")
            ' The points are 0.5 at 450 and 1.5 at 550, so 500 reads their midpoint of 1.0, and
            ' 449 lies outside the run.
            File.WriteAllText(B, "450;0,5" & vbLf & "550;1,5" & vbLf)
            Dim D As New DataObject(DataFormats.FileDrop, New String() {B})
            ' OnDragDrop receives a FileDrop data object, just as dropping the file on the chart
            ' would give it.
            Raise(F.Chart1, "OnDragDrop", New DragEventArgs(D, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.Equal(B, F.TBTargSpec.Text)
            Assert.Equal(1.0, Y(F, 1, 500), 6)
            Assert.Equal(0.0, Y(F, 1, 449), 6)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BlackbodyTargetHasItsTemperatureAndDropsTheIlluminant()
        Dim F = Offline()
        Try
            ' Index 5 is D65 in the illuminant list.
            F.CMBIllum.SelectedIndex = 5
            Type(F.TBBBR, "3000")
            Assert.Equal("3000K", F.TBBBR.Text)
            Assert.Equal("Blackbody Radiator 3000K", F.TBTargSpec.Text)
            ' Choosing a blackbody clears the illuminant selection to -1.
            Assert.Equal(-1, F.CMBIllum.SelectedIndex)
            ' The target's CCT must be within 20 K of 3000.
            Assert.InRange(CDbl(F.TBTargCCT.Text), 2980, 3020)
            ' The blackbody target is scaled so that its peak is 1.
            Assert.Equal(1.0, F.Chart1.Series(1).Points.YValues.Max, 6)
            Type(F.TBBBR, "-5")
            Assert.Equal("????", F.TBBBR.Text)
            ' A refused temperature leaves the previous target in place.
            Assert.Equal("Blackbody Radiator 3000K", F.TBTargSpec.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ColorCheckerPatchIsWeightedByTheIlluminant()
        Dim F = Offline()
        Try
            F.CC18.PerformClick()
            Assert.Equal("ColorChecker® White", F.TBTargSpec.Text)
            ' With no illuminant, the patch values show as they are: 0.884 at 450 nm and 0.8875 at
            ' 455 nm.
            Assert.Equal(0.884, Y(F, 1, 450), 6)
            Assert.Equal(0.8875, Y(F, 1, 455), 6)
            F.CMBIllum.SelectedIndex = 0            ' A, whose peak in the table is 261.6 at 830 nm
            ' At 550 nm, 0.914 × 92.912 / 261.6 comes to about 0.3246.
            Assert.Equal(0.914 * 92.912 / 261.6, Y(F, 1, 550), 6)
            ' Clearing the illuminant leaves the chart's and the diagram's handlers working.
            F.Kill_Illuminant()
            Assert.False(CBool(Field(F, "Dont")))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IlluminantD65TargetReachesTheDeviceAndEResetsIt()
        Dim F = Connect()
        Try
            F.CMBIllum.SelectedIndex = 5
            ' Selecting D65 sends WLR 360 1100, STM 0 and TSP, and each is answered Ok.
            Assert.Equal("WLR 360 1100 Ok STM 0 Ok TSP Ok", F.TBI.Text)
            Dim D As String = Field(F, "Delim")
            ' D65 shows as 0.313 and 0.329, and the device's txy gives 0.3127 and 0.329 to three
            ' places.
            Assert.Equal("0.313" & D & "0.329", F.TBTargxy.Text)
            Assert.InRange(CDbl(F.TBTargCCT.Text), 6450, 6550)
            Dim T = Ask(F, "txy").Split(","c)
            Assert.Equal(0.3127, Val(T(0)), 3)
            Assert.Equal(0.329, Val(T(1)), 3)
            ' Index 7 is illuminant E, so both coordinates are one third.
            F.CMBIllum.SelectedIndex = 7
            Assert.Equal("0.333" & D & "0.333", F.TBTargxy.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ScalarScalesTheTargetAndZeroKeepsTheLastOne()
        Dim F = Offline()
        Try
            Type(F.TBTargScalar, "0")
            ' A zero is refused and the box shows the last good scalar, here the starting 1.
            Assert.Equal("1", F.TBTargScalar.Text)
            Assert.Equal(1.0, Y(F, 1, 500), 6)
            Type(F.TBTargScalar, "2,5")
            ' "2,5", with a decimal comma, is read as 2.5, and the target at 500 nm scales to 2.5.
            Assert.Equal(2.5, Y(F, 1, 500), 6)
            Type(F.TBTargScalar, "0")
            ' A later zero brings back the last good text exactly as it was typed.
            Assert.Equal("2,5", F.TBTargScalar.Text)
            Assert.Equal(2.5, Y(F, 1, 500), 6)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CreateFromOutputCopiesTheShownOutput()
        Dim F = Offline()
        Try
            F.CMBIllum.SelectedIndex = 5
            Type(F.TBTargScalar, "2")
            F.CreateFromCurrentOutputToolStripMenuItem.PerformClick()     ' all channels off: nothing to copy
            Assert.Equal("[none/Unity]", F.TBTargSpec.Text)
            F.RBAbs.Checked = True
            ChannelTests.DragToTop(Sliders(F)(12))   ' 530 nm at full power
            F.CreateFromCurrentOutputToolStripMenuItem.PerformClick()
            Assert.Equal("[copy of Output]", F.TBTargSpec.Text)
            For nm = 400 To 700 Step 5
                ' Each copied point from 400 to 700 nm, every 5 nm, must equal the output to nine
                ' places, even though the scalar was set to 2.
                Assert.Equal(Y(F, 0, nm), Y(F, 1, nm), 9)
            Next
            ' This keeps the equality check from passing on two all-zero curves.
            Assert.True(Y(F, 1, 530) > 0.1)
        Finally
            F.Close()
        End Try
    End Sub

End Class
