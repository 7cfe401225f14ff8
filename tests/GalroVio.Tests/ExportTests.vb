' Exports: the files hold what the program shows.
Public Class ExportTests

    ' Exports through the menu item to a file in the working folder and returns its lines.
    Private Shared Function Export(F As GalroVio.Form1, Item As ToolStripMenuItem, Name As String) As String()
        ' The file goes to the working folder. Its name is set on SFD1 and the next dialog is
        ' answered before the click.
        Dim Target = Path.Combine(Environment.CurrentDirectory, Name)
        F.SFD1.FileName = Target
        AnswerNextDialog()
        Item.PerformClick()
        Return File.ReadAllLines(Target)
    End Function

    ' Each line "nm<Delim>value" must match the chart series over the plotted range.
    Private Shared Sub AssertMatchesSeries(F As GalroVio.Form1, Lines() As String, S As Integer)
        Dim D As String = Field(F, "Delim")
        ' 741 lines covering 360..1100 nm inclusive, whatever range the chart shows.
        Assert.Equal(1100 - 360 + 1, Lines.Length)
        Assert.StartsWith("360" & D, Lines(0))
        Dim P = F.Chart1.Series(S).Points
        For i = 0 To P.XValues.Count - 1
            Dim Fields = Lines(CInt(P.XValues(i)) - 360).Split(D(0))
            Assert.Equal(P.XValues(i), CDbl(Fields(0)))
            ' The value is compared as the string of the plotted value's Single, so the series
            ' value goes through CSng and CStr first.
            Assert.Equal(CStr(CSng(P.YValues(i))), Fields(1))
        Next
    End Sub

    <Fact>
    Public Sub OutputSpectrumFileHoldsTheShownOutput()
        Dim F = Offline()
        Try
            F.RBAbs.Checked = True
            ChannelTests.DragToTop(Sliders(F)(12))
            ' The lit channel lifts the output peak above 0.5.
            Assert.True(F.Chart1.Series(0).Points.YValues.Max > 0.5)
            AssertMatchesSeries(F, Export(F, F.OutputSpectrumToolStripMenuItem, "out.csv"), 0)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TargetSpectrumFileHoldsTheShownTarget()
        Dim F = Offline()
        Try
            ' The 3000 typed into TBBBR sets the target that series 1 plots.
            Type(F.TBBBR, "3000")
            AssertMatchesSeries(F, Export(F, F.TargetSpectrumToolStripMenuItem, "target.csv"), 1)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChannelReportListsEverySliderWithItsFullPowerOutput()
        Dim F = Offline()
        Try
            F.RBAbs.Checked = True
            ChannelTests.DragToTop(Sliders(F)(12))   ' CH14, 530 nm, at SLM
            Dim Lines = Export(F, F.ChannelReportToolStripMenuItem, "report.csv")
            Assert.Equal("Channel Report for USN 70421", Lines(0))
            Assert.Equal("""Radiance units of µW/cm²/sr; Luminance units of cd/m² (nits)""", Lines(1))
            ' The two header lines checked above, one more line that is not a channel row, and one
            ' line per slider.
            Assert.Equal(3 + Sliders(F).Count, Lines.Length)
            Dim D As String = Field(F, "Delim")
            ' A two-channel group shares one row named by both channel numbers.
            Assert.Contains(Lines, Function(L) L.StartsWith("CH6+7" & D))
            Dim Row = Lines.Single(Function(L) L.StartsWith("CH14" & D)).Split(D(0))
            Assert.Equal(530, Math.Round(CDbl(Row(1))))
            ' Row fields 4 and 6 match the TBR and TBP boxes to two decimals for the one channel
            ' lit at full power.
            Assert.Equal(CDbl(F.TBR.Text), CDbl(Row(4)), 2)
            Assert.Equal(CDbl(F.TBP.Text), CDbl(Row(6)), 2)
            ' Writing the report leaves the output as shown: the output export still matches it.
            AssertMatchesSeries(F, Export(F, F.OutputSpectrumToolStripMenuItem, "out.csv"), 0)
        Finally
            F.Close()
        End Try
    End Sub

End Class
