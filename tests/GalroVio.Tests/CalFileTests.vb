' The calibration file (.bin) in its formats, read Offline.
Public Class CalFileTests

    ' A test spectrum: a peak at 390 nm, scaled by channel and level.
    Private Shared Function V(Ch As Integer, L As Integer, Wl As Integer) As Single
        ' Peaks at 390 nm with height 21 * (Ch + 1) * (L + 1) and falls by that factor once per
        ' nm, reaching 0 at 369 and 411 nm. For example, V(3, 4, 385) = 4 * 5 * 16 = 320. The
        ' writers below stay within 20 nm of the peak, so every value they write from it is
        ' positive.
        Return CSng((Ch + 1) * (L + 1) * (21 - Math.Abs(Wl - 390)))
    End Function

    ''' <summary>
    ''' Opens a form in the file's folder with that file as SimFile and switches it to Offline. The
    ''' caller owns the returned form and must close it.
    ''' </summary>
    Private Shared Function LoadOffline(Bin As String) As GalroVio.Form1
        Dim O = Open(Path.GetDirectoryName(Bin), Settings(SimFile:=Bin))
        O.CMBCOMPort.SelectedItem = "Offline"
        Pump(100)
        Return O
    End Function

    <Fact>
    Public Sub Version1FileWrittenByAConnectionReadsBackTheSameSpectra()
        Dim F = Connect()
        ' The expected spectra are copied before Close so they are still at hand once the
        ' connected form is gone.
        Dim Want = CType(CType(Field(F, "sdata"), Double(,,)).Clone, Double(,,))
        Dim CCL = CType(Field(F, "CCL"), Integer(,))
        F.Close()
        ' Reads back the first SpectralCal_*.bin cache found in the working folder.
        Dim O = LoadOffline(Directory.GetFiles(Environment.CurrentDirectory, "SpectralCal_*.bin")(0))
        Try
            Dim Got = CType(Field(O, "sdata"), Double(,,)), Bad = 0, Live = 0
            For Ch = 0 To 63
                ' Channels whose first CCL column is 0 are skipped. Live counts the others, so the
                ' test cannot pass on an empty comparison.
                If CCL(Ch, 0) = 0 Then Continue For
                Live += 1
                For L = 0 To 12
                    For Wl = 0 To 2000
                        ' Both sides go through Single, the width of the stored values, so the
                        ' double-to-single rounding of the round trip is not counted as a
                        ' mismatch. All 13 levels and indices 0..2000 are compared.
                        If CSng(Got(Ch, L, Wl)) <> CSng(Want(Ch, L, Wl)) Then Bad += 1
                    Next
                Next
            Next
            Assert.True(Live > 10)
            Assert.Equal(0, Bad)
        Finally
            O.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Version0FixedBlocksLoadAndLackTheTwoLowestLevels()
        ' The header is three Int32 (0, then the range 380 and 400 nm), one char and two bytes, 15
        ' bytes in all. Then come 64 CCL entries of three Int32 each. Then, for the live channels
        ' only, come 11 levels of 21 Singles that cover just the header's range.
        Dim Bin = Path.Combine(NewFolder(), "SpectralCal_5_V0.bin")
        Using W As New BinaryWriter(File.Create(Bin))
            W.Write(0) : W.Write(380) : W.Write(400) : W.Write("R"c) : W.Write(CByte(0)) : W.Write(CByte(1))
            For Ch = 0 To 63
                ' Only channels 0 and 3 are live, both with 390 nm in their second entry field.
                Dim Live = (Ch = 0 Or Ch = 3)
                W.Write(If(Live, 1, 0)) : W.Write(If(Live, 390, 0)) : W.Write(0)
            Next
            For Each Ch In {0, 3}
                For L = 0 To 10
                    For Wl = 380 To 400 : W.Write(V(Ch, L, Wl)) : Next
                Next
            Next
        End Using
        Dim O = LoadOffline(Bin)
        Try
            ' The serial and CRC in the status text are the two parts of the file name, 5 and V0.
            Assert.Equal("OPERATING OFFLINE SIMULATING RS-7 SERIAL# 5 CRC32 V0", O.TBI.Text)
            Dim S = CType(Field(O, "sdata"), Double(,,))
            ' Values land at their wavelength as the index. V(3, 4, 385) = 320 and V(3, 10, 400) =
            ' 4 * 11 * 11 = 484.
            Assert.Equal(V(3, 4, 385), CSng(S(3, 4, 385)))
            Assert.Equal(V(3, 10, 400), CSng(S(3, 10, 400)))
            ' Without levels 11 and 12, 0.5% is the 1% level scaled down.
            Assert.Equal(V(0, 0, 390) * 0.5, O.InterpSDP2(0, 0.5, 390), 4)
        Finally
            O.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HeaderlessFileTakesItsChannelsFromACclScript()
        Dim Folder = NewFolder(), Bin = Path.Combine(Folder, "SpectralData.bin"), Script = Path.Combine(Folder, "ccl.txt")
        ' 38 channels of 11 levels of 360..1100 nm, 1238952 bytes.
        File.WriteAllLines(Script, Enumerable.Range(1, 38).Select(Function(N) "CCL" & N & "," & "1," & (380 + 10 * N) & ",0"))
        Using W As New BinaryWriter(File.Create(Bin))
            For Ch = 0 To 37
                For L = 0 To 10
                    ' Channel Ch gets the test peak moved right by 10 * Ch nm, so it peaks at 390
                    ' + 10 * Ch, the wavelength its script line gives. It is 0 more than 20 nm
                    ' away from that peak.
                    For Wl = 360 To 1100 : W.Write(CSng(If(Math.Abs(Wl - 390 - 10 * Ch) <= 20, V(Ch, L, Wl - 10 * Ch), 0))) : Next
                Next
            Next
        End Using
        Dim O = Open(Folder, Settings(SimFile:=Bin))
        Try
            O.OFDCCL.FileName = Script
            ' The script path is set on the CCL open dialog and the next dialog is answered before
            ' the form goes Offline.
            AnswerNextDialog()
            O.CMBCOMPort.SelectedItem = "Offline"
            Pump(100)
            ' One slider per script line, 38 in all.
            Assert.Equal(38, Sliders(O).Count)
            ' Each block's 741 values start at 360 nm. So index 765 of channel 37 holds V(37, 6,
            ' 765 - 370) = V(37, 6, 395) = 38 * 7 * 16 = 4256.
            Assert.Equal(V(37, 6, 395), CSng(CType(Field(O, "sdata"), Double(,,))(37, 6, 765)))
        Finally
            O.Close()
        End Try
    End Sub

End Class
