' Rules the colour jobs rest on: CCT, xy and u'v' conversions, the NNLS fit, photometric units.
Public Class ColorRuleTests

    Private Shared ReadOnly D65 As Double() = {95.047, 100, 108.883}

    <Fact>
    Public Sub CctOfKnownPointsAndOutOfRange()
        Dim F = Open()
        Try
            Assert.InRange(F.calc_CCT(D65.ToArray), 6490, 6520)
            Assert.InRange(F.calc_CCT({109.85, 100, 35.585}), 2840, 2870)   ' illuminant A
            Assert.Equal(-1.0, F.calc_CCT({0.0, 0, 0}))
            Assert.Equal(-1.0, F.calc_CCT({250.0, 100, 1316.7}))             ' x 0.15, y 0.06: past the hottest line
            Assert.Equal(-1.0, F.calc_CCT({148.99, 100, 5.393}))             ' 1500 K: below 1630 K
            Dim xy = F.CCTtoxy(4000), XYZ = {0.0, 100, 0}
            F.xy_to_XYZ(xy, XYZ)
            Assert.InRange(F.calc_CCT(XYZ), 3980, 4020)
            Assert.Equal({0.0, 0.0}, F.CCTtoxy(1000))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub XyAndUvOfD65()
        Dim F = Open()
        Try
            Dim xy(1) As Double, uv(1) As Double
            F.XYZ_to_xy(D65.ToArray, xy)
            Assert.Equal(0.3127, xy(0), 4)
            Assert.Equal(0.329, xy(1), 4)
            F.XYZ_to_uv(D65.ToArray, uv)
            Assert.Equal(0.1978, uv(0), 4)
            Assert.Equal(0.4683, uv(1), 4)
            F.DeUVify(uv)
            Assert.Equal(xy(0), uv(0), 9)
            Assert.Equal(xy(1), uv(1), 9)
            Dim XYZ = {0.0, 100, 0}
            F.xy_to_XYZ(xy, XYZ)
            Near(D65, XYZ)
            F.XYZ_to_xy({0.0, 0, 0}, xy)                      ' no colour: xy left as it was
            Assert.Equal(0.3127, xy(0), 4)
            F.xy_to_XYZ({0.3, 0}, XYZ)                         ' y = 0: XYZ left as it was
            Near(D65, XYZ)
        Finally
            F.Close()
        End Try
    End Sub

    Private Shared Sub Near(Expected() As Double, Actual() As Double)
        For i = 0 To 2 : Assert.Equal(Expected(i), Actual(i), 6) : Next
    End Sub

    <Fact>
    Public Sub NnlsSolvesAndKeepsCoefficientsNonNegative()
        Dim F = Open()
        Try
            ' Columns stored one after the other: (1,0,1) and (0,1,1); b = 1*col0 + 2*col1.
            Dim x(1) As Double, r As Double
            Assert.Equal(0, F.nnls({1.0, 0, 1, 0, 1, 1}, 3, 2, {1.0, 2, 3}, x, r))
            Assert.Equal(1.0, x(0), 9)
            Assert.Equal(2.0, x(1), 9)
            Assert.Equal(0.0, r, 9)
            ' Unconstrained the second coefficient would be -1: it is held at 0 instead.
            Assert.Equal(0, F.nnls({1.0, 0, 0, 1}, 2, 2, {1.0, -1}, x, r))
            Assert.Equal(1.0, x(0), 9)
            Assert.Equal(0.0, x(1))
            Assert.Equal(1.0, r, 9)
            ' A step that takes two coefficients to 0 at once drops both: b is exactly the middle
            ' column.
            Dim x3(2) As Double
            Assert.Equal(0, F.nnls({-2.0, 3, 3, -1, 2, 1, -2, 3, -1}, 3, 3, {-1.0, 2, 1}, x3, r))
            Assert.Equal(0.0, x3(0), 9)
            Assert.Equal(1.0, x3(1), 9)
            Assert.Equal(0.0, r, 9)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChannelTristimulusAndColourComeFromTheRightRows()
        Dim F = Offline()
        Try
            Dim T = CType(Field(F, "CHXYZ"), Double(,,)), Out(2) As Double
            ' 55% lies halfway between the 50% and 60% rows.
            F.CHXYZinterp(12, 55, Out)
            Assert.Equal((T(12, 5, 1) + T(12, 6, 1)) / 2, Out(1), 9)
            ' A white channel measured in nm takes its colour from its nominal CCT.
            Assert.All(F.PeakToRGB(450, 3000), Sub(V) Assert.InRange(V, 0, 255))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EnglishUnitsConvertLuxAndNitsButNotFlux()
        Dim F = Offline()
        Dim Bin = Directory.GetFiles(Environment.CurrentDirectory, "SpectralCal_*.bin")(0)
        Try
            Assert.Equal(1000.0, F.Anglofy(1000))
            F.PhotoIsEnglish.PerformClick()
            F.IrradiantSource.PerformClick()
            Assert.Equal(92.90304, F.Anglofy(1000), 9)                   ' lux to footcandles
            Assert.Equal(1000.0, F.DeAnglofy(92.90304), 9)
            F.RadiantSource.PerformClick()
            Assert.Equal(29.1863508, F.Anglofy(100), 9)                  ' nits to footlamberts
            Assert.Equal(100.0, F.DeAnglofy(29.1863508), 9)
        Finally
            F.Close()
        End Try
        ' The same unit recorded as a flux source (CTY F, EQP 6): lumens have no English form.
        Dim Bytes = File.ReadAllBytes(Bin)
        Bytes(12) = AscW("F"c) : Bytes(13) = 6
        Dim Folder = NewFolder(), Flux = Path.Combine(Folder, Path.GetFileName(Bin))
        File.WriteAllBytes(Flux, Bytes)
        F = Open(Folder, Settings(SimFile:=Flux))
        Try
            F.CMBCOMPort.SelectedItem = "Offline"
            F.PhotoIsEnglish.PerformClick()
            Assert.Equal("lm", F.LabelP.Text)
            Assert.Equal(100.0, F.Anglofy(100))
            Assert.Equal(100.0, F.DeAnglofy(100))
        Finally
            F.Close()
        End Try
    End Sub

End Class
