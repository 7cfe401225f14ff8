' RadToIrrad: the radiance to irradiance factor read from the tables by working distance (the
' number in TBWorkDist, in the tables' micrometres) and iris position.
Public Class RadToIrradTests

    Private Shared Function Factor(F As GalroVio.Form1, Dist As String, Iris As String) As Double
        F.TBWorkDist.Text = Dist
        F.TBIrisPos.Text = Iris
        Return F.RadToIrrad()
    End Function

    <Fact>
    Public Sub IrisRowsInterpolateByDistanceAndFallOffWithItsSquareBeyond()
        Dim F = Offline()    ' a single unit: SPM 1, iris and distance
        Try
            Dim T = CType(Field(F, "RadToIrradTable2"), Double(,))
            ' An iris below the first entry reads the first row; 125 mm lies halfway from 100 to 150.
            Assert.Equal((T(0, 1) + T(0, 2)) / 2, Factor(F, "125000", "0%"), 9)
            ' 1000 mm is twice the last distance, 500 mm.
            Assert.Equal(T(0, 9) / 4, Factor(F, "1000000", "0%"), 9)
            ' An iris above the last entry reads the last row.
            Assert.Equal((T(9, 1) + T(9, 2)) / 2, Factor(F, "125000", "20000"), 9)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutAnIrisOnlyTheDistanceCounts()
        ' A calibration file of a unit with SPM 2 and one channel.
        Dim Bin = Path.Combine(NewFolder(), "SpectralCal_9_SPM2.bin")
        Using W As New BinaryWriter(File.Create(Bin))
            W.Write(0) : W.Write(380) : W.Write(420) : W.Write("R"c) : W.Write(CByte(0)) : W.Write(CByte(2))
            For Ch = 0 To 63
                W.Write(If(Ch = 0, 1, 0)) : W.Write(If(Ch = 0, 400, 0)) : W.Write(0)
            Next
            For L = 0 To 10
                For Wl = 380 To 420 : W.Write(CSng((L + 1) * (21 - Math.Abs(Wl - 400)))) : Next
            Next
        End Using
        Dim F = Open(Path.GetDirectoryName(Bin), Settings(SimFile:=Bin))
        Try
            F.CMBCOMPort.SelectedItem = "Offline"
            Pump(100)
            ' The distance table is the fully open iris row of the two-way table.
            Dim T = CType(Field(F, "RadToIrradTable2"), Double(,))
            Assert.Equal(T(9, 1) + (T(9, 2) - T(9, 1)) * 0.2, Factor(F, "110000", "37%"), 9)
            Assert.Equal(T(9, 9) / 9, Factor(F, "1500000", "37%"), 9)
        Finally
            F.Close()
        End Try
    End Sub

End Class
