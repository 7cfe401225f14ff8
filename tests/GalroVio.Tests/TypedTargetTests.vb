' Job 6: typed output targets, sent to the device or solved locally.
Public Class TypedTargetTests

    ''' <summary>
    ''' Builds a connected form with three channels on and LocalSpecOp unchecked, so typed targets
    ''' go to the device, then types a starting level of 40 into TBPL.
    ''' </summary>
    Private Shared Function OnDevice() As GalroVio.Form1
        Dim F = Connect()
        ChannelTests.ChannelsOn(F, 450, 530, 620)
        ' PerformClick toggles the option, so it is clicked only when checked, which leaves it
        ' unchecked either way.
        If F.LocalSpecOp.Checked Then F.LocalSpecOp.PerformClick()
        Type(F.TBPL, "40")
        Return F
    End Function

    <Fact>
    Public Sub LevelRadiometricAndPhotometricTargetsOnTheDevice()
        Dim F = OnDevice()
        Try
            Type(F.TBPL, "30")
            ' After the target is applied, TBPL is rewritten with two decimals, so "30" reads back
            ' as "30.00".
            Assert.Equal("30.00", F.TBPL.Text)
            Type(F.TBR, "12.5")
            ' The third argument of Assert.Equal is the number of decimal places compared: one for
            ' TBR here, none for TBP.
            Assert.Equal(12.5, Val(F.TBR.Text), 1)
            Type(F.TBP, "2000")
            Assert.Equal(2000, Val(F.TBP.Text), 0)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChromaticityAndCctTargetsOnTheDevice()
        Dim F = OnDevice()
        Try
            Type(F.TBxy, "0.45,0.41")
            ' A chromaticity target is echoed in TBI as a CCS line, and TBxy is rewritten with
            ' three decimals.
            Assert.Contains("CCS 0.45 0.41", F.TBI.Text)
            Assert.Equal("0.450,0.410", F.TBxy.Text)
            Type(F.TBCCT, "4000")
            ' The CCT reached is only checked to within 50 of the target, here 3950 to 4050.
            Assert.InRange(Val(F.TBCCT.Text), 3950, 4050)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TargetsSolvedLocally()
        Dim F = Offline()
        Try
            ChannelTests.ChannelsOn(F, 450, 530, 620)
            ' A snapshot is taken before each Shift-typed target.
            F.TakeSnapShot()
            Shifted(Sub() Type(F.TBPL, "40"))
            Assert.Equal("40.00", F.TBPL.Text)
            Type(F.TBxy, "0.40,0.40")
            Assert.Equal("0.400,0.400", F.TBxy.Text)
            Type(F.TBCCT, "5000")
            Assert.InRange(Val(F.TBCCT.Text), 4950, 5050)
            ' Shift+Enter scales locally with OUTC
            F.TakeSnapShot()
            Shifted(Sub() Type(F.TBP, "3000"))
            Assert.InRange(Val(F.TBP.Text), 2970, 3030)
            ' After scaling TBP to 3000, the CCT must still be near 5000, so the scaling leaves
            ' the chromaticity in place.
            Assert.InRange(Val(F.TBCCT.Text), 4950, 5050)
        Finally
            F.Close()
        End Try
    End Sub

End Class
