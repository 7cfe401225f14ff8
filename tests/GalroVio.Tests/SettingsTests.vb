' Settings menu jobs; what goes to the device is read back from the stand-in.
Public Class SettingsTests

    ' Absolute scale, then the given sliders (in wavelength order) at full power.
    Private Shared Sub Light(F As GalroVio.Form1, ParamArray Index() As Integer)
        F.RBAbs.Checked = True
        For Each i In Index
            ' Each index counts into Sliders(F), which holds the form's AlroTo controls in their
            ' collection order.
            ChannelTests.DragToTop(Sliders(F)(i))
        Next
    End Sub

    ' Radiance, iris open, no filter, whatever state earlier tests left the stand-in in.
    Private Shared Sub Plain(F As GalroVio.Form1)
        For Each Item In {F.ATFMenuItem1, F.ATFMenuItem2, F.ATFMenuItem3, F.ATFMenuItem4}
            ' Clicking a filter item toggles it, so only the checked ones are clicked, which
            ' leaves every filter off.
            If Item.Checked Then Item.PerformClick()
        Next
        F.RadiantSource.PerformClick()
        Type(F.TBIrisPos, "100")
    End Sub

    Private Shared Function Total(F As GalroVio.Form1) As Double
        ' The sum of all output Y values lets two whole spectra be compared by one number, for
        ' example when one is the other times a factor.
        Return F.Chart1.Series(0).Points.YValues.Sum
    End Function

    <Fact>
    Public Sub ObserverIsSentToTheDeviceAndUsedForChromaticity()
        Dim F = Connect()
        Try
            Plain(F)
            F.BAllOff.PerformClick()
            ' Three channels together make a mixed colour whose chromaticity differs between the
            ' 2° and 10° observers.
            Light(F, 5, 12, 20)
            Dim Two = F.TBxy.Text
            F.TriStimIs10.PerformClick()
            ' sob reads back the observer the device now holds.
            Assert.Equal("10", Ask(F, "sob"))
            Assert.NotEqual(Two, F.TBxy.Text)
            F.TriStimIs2.PerformClick()
            Assert.Equal("2", Ask(F, "sob"))
            ' Switching back gives exactly the first text, so the shown chromaticity depends only
            ' on the observer.
            Assert.Equal(Two, F.TBxy.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EnglishUnitsShowFootlamberts()
        Dim F = Offline()
        Try
            Light(F, 12)
            Dim Nits = CDbl(F.TBP.Text)
            F.PhotoIsEnglish.PerformClick()
            Assert.Equal("fL", F.LabelP.Text)
            ' One cd/m² is 0.291863508 fL, so 100 cd/m² shows as about 29.19 fL, checked to one
            ' decimal place.
            Assert.Equal(Nits * 0.291863508, CDbl(F.TBP.Text), 1)
            F.PhotoIsMetric.PerformClick()
            Assert.Equal("cd/m²", F.LabelP.Text)
            ' Going back to metric must give exactly the first value.
            Assert.Equal(Nits, CDbl(F.TBP.Text))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Diagram1976ShowsUV()
        Dim F = Offline()
        Try
            Light(F, 5, 20)
            ' Delim is the separator the form puts between the two coordinates, and the expected
            ' text is built with it.
            Dim D As String = Field(F, "Delim")
            Dim XYZ As Double() = Field(F, "XYZ")
            ' S is the CIE 1976 denominator: u' is 4X/S and v' is 9Y/S, each formatted to three
            ' decimals.
            Dim S = XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2)
            F.Chroma1976.PerformClick()
            Assert.Equal("CIE 1976 u',v'", F.TBChroma.Text)
            Assert.Equal((4 * XYZ(0) / S).ToString("0.000") & D & (9 * XYZ(1) / S).ToString("0.000"), F.TBxy.Text)
            F.Chroma1931.PerformClick()
            Assert.Equal("CIE 1931 x,y", F.TBChroma.Text)
            ' CIE 1931 x is X/(X+Y+Z) and y is Y/(X+Y+Z).
            Dim T = XYZ(0) + XYZ(1) + XYZ(2)
            Assert.Equal((XYZ(0) / T).ToString("0.000") & D & (XYZ(1) / T).ToString("0.000"), F.TBxy.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PeakTypeIsSentToTheDevice()
        Dim F = Connect()
        Try
            ' Each tuple holds a menu item, the value pty must return for it, and the label TBtWL
            ' must show.
            For Each T In {Tuple.Create(F.PTYPeak, "1", "Peak"), Tuple.Create(F.PTYCenter, "2", "Center"), Tuple.Create(F.PTYCentroid, "0", "Centroid")}
                T.Item1.PerformClick()
                Assert.True(T.Item1.Checked)
                Assert.Equal(T.Item2, Ask(F, "pty"))
                Assert.Equal(T.Item3, F.TBtWL.Text)
            Next
            ' The items are exclusive: after Centroid, the last one clicked, neither of the other
            ' two stays checked.
            Assert.False(F.PTYPeak.Checked Or F.PTYCenter.Checked)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IrradianceFollowsDistanceAndIris()
        Dim F = Connect()
        Try
            Plain(F)
            F.BAllOff.PerformClick()
            Light(F, 12)
            Dim Radiance = Total(F)
            Type(F.TBWorkDist, "300")
            ' A bare 300 is rewritten as "300mm", and irr reads 300 back from the device.
            Assert.Equal("300mm", F.TBWorkDist.Text)
            Assert.Equal("300", Ask(F, "irr"))
            Assert.Equal("µW/cm²", F.LabelR.Text)
            ' irrc is the device's radiance to irradiance scale, and the chart total must equal
            ' the radiance total times that scale, to six places.
            Dim Scale = Val(Ask(F, "irrc"))
            Assert.InRange(Scale, 0.001, 0.5)
            Assert.Equal(Radiance * Scale, Total(F), 6)
            Type(F.TBIrisPos, "50")
            Assert.Equal("50", Ask(F, "iri"))
            Assert.EndsWith("@ 300mm, Iris 50%", F.Chart1.ChartAreas(0).AxisY.Title)
            ' Iris 50% halves the irradiance total.
            Assert.Equal(Radiance * Scale / 2, Total(F), 6)
            Type(F.TBWorkDist, "-5")
            ' A negative distance is refused and the box shows "????".
            Assert.Equal("????", F.TBWorkDist.Text)
            ' Going back to radiance sets irr to 0 and the units to per steradian, and the first
            ' total returns.
            F.RadiantSource.PerformClick()
            Assert.Equal("0", Ask(F, "irr"))
            Assert.Equal("µW/cm²/sr", F.LabelR.Text)
            Assert.Equal(Radiance, Total(F), 6)
        Finally
            ' The iris is opened again, so later tests that connect start with it at 100.
            Type(F.TBIrisPos, "100")
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FNumberKeepsItsDecimalsOnACommaLocale()
        Dim F = Offline()
        ' Offline made the current directory its own folder, so the calibration file it used is
        ' found there.
        Dim Bytes = File.ReadAllBytes(Directory.GetFiles(Environment.CurrentDirectory, "SpectralCal_*.bin")(0))
        F.Close()
        Bytes(13) = 9      ' EQP 9: the distance is entered as an F-number
        Dim Bin = Path.Combine(NewFolder(), "SpectralCal_70421_FNU.bin")
        File.WriteAllBytes(Bin, Bytes)
        F = Offline(Bin)
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' de-DE uses a comma as the decimal separator, and the check expects "F2.5" to be read
            ' as two and a half even so.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Type(F.TBWorkDist, "F2.5")
            Assert.EndsWith(" 375mm", F.TBWorkDist.Text)
        Finally
            ' The culture is restored so that later tests parse as before.
            Threading.Thread.CurrentThread.CurrentCulture = Culture
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FeedbackIsSwitchedOnTheDevice()
        Dim F = Connect()
        Try
            ' Two passes toggle feedback twice, so it ends as it began. Each pass checks that fbk
            ' reads 1 when feedback is turned on and 0 when it is turned off.
            For Each Pass In {1, 2}
                Dim Was = F.FeedbackEnabled.Checked
                F.FeedbackEnabled.PerformClick()
                Assert.Equal(Not Was, F.FeedbackEnabled.Checked)
                Assert.Equal(If(Was, "0", "1"), Ask(F, "fbk"))
            Next
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FiltersAreSentToTheDeviceAndApplied()
        Dim F = Connect()
        Try
            Plain(F)
            ' After Plain no filter is set on the device.
            Assert.Equal("NONE", Ask(F, "atf"))
            F.BAllOff.PerformClick()
            Light(F, 12)
            Dim Bare = F.Chart1.Series(0).Points.YValues.ToArray
            F.ATFMenuItem1.PerformClick()
            Assert.Equal("1", Ask(F, "atf"))
            Assert.EndsWith("ATF 1", F.Chart1.ChartAreas(0).AxisY.Title)
            Dim One = F.Chart1.Series(0).Points.YValues.ToArray
            ' k is the index of the brightest unfiltered point, where the filter ratios are
            ' measured.
            Dim k = Array.IndexOf(Bare, Bare.Max)
            Assert.InRange(One(k) / Bare(k), 0.49, 0.51)                   ' ND 0.3
            F.ATFMenuItem3.PerformClick()
            ' Filters combine, so atf lists both as "1,3".
            Assert.Equal("1,3", Ask(F, "atf"))
            Assert.Equal("Irradiance", F.TBtR.Text)                       ' filter 3 reads irradiance
            Assert.True(F.Chart1.Series(0).Points.YValues(k) < One(k) / 2)
            ' Clicking the parent ATF menu clears every filter, and the output returns to the bare
            ' values to nine places.
            F.ATFMenu.PerformClick()
            Assert.Equal("NONE", Ask(F, "atf"))
            Assert.Equal("Radiance", F.TBtR.Text)
            Assert.Equal(Bare(k), F.Chart1.Series(0).Points.YValues(k), 9)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ClusterKeepsOnlyItsSliders()
        Dim F = Connect()
        Try
            ' Once connected, the cluster box is enabled and starts at cluster 0, which shows all
            ' sliders.
            Assert.True(F.TSCluster.Enabled)
            Assert.Equal("0 (All)", F.TBCluster.Text)
            Dim All = Sliders(F).Count
            Type(F.TBCluster, "1")                  ' the near-infrared channels, CH33 to CH39
            Assert.Equal("1", F.TBCluster.Text)
            ' Range(33, 7) yields SBCH33 through SBCH39.
            Dim IR = Enumerable.Range(33, 7).Select(Function(c) "SBCH" & c)
            Assert.Equal(IR, Sliders(F).Select(Function(S) S.Name))
            Type(F.TBCluster, "7")
            ' Cluster 7 is refused with "????", and the sliders of cluster 1 stay.
            Assert.Equal("????", F.TBCluster.Text)
            Assert.Equal(IR, Sliders(F).Select(Function(S) S.Name))
            Type(F.TBCluster, "0")
            Assert.Equal("0 (All)", F.TBCluster.Text)
            ' Cluster 0 brings back every slider.
            Assert.Equal(All, Sliders(F).Count)
        Finally
            F.Close()
        End Try
    End Sub

End Class
