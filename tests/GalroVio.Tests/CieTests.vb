' The CIE diagram: hover shows the chromaticity under the mouse, a click sets it.
Public Class CieTests

    ' Pixel to chart units: the 1931 image has its origin at (112, 1317) and 986 px per 0.7; the
    ' 1976 image at (167, 1882) with 1652 and 1659 px per 0.7; both stretched to the box.
    Private Shared Function ToChart(F As GalroVio.Form1, P As Point) As Double()
        ' The origin's box position is the image origin scaled by the box-to-image size ratio. The
        ' scale is C(2) image pixels per 0.7 units, rescaled the same way, and y is flipped. With
        ' box and image the same width, 1931 pixel x 605 gives (605 - 112) / (986 / 0.7) = 0.35.
        Dim B = F.PBCIE, I = B.Image
        Dim C = If(F.Chroma1931.Checked, {112, 1317, 986, 986}, {167, 1882, 1652, 1659})
        Return {(P.X - C(0) / I.Width * B.Width) / (C(2) * B.Width / I.Width / 0.7),
                (C(1) / I.Height * B.Height - P.Y) / (C(3) * B.Height / I.Height / 0.7)}
    End Function

    ' The pixel nearest to a chart point.
    Private Shared Function ToPixel(F As GalroVio.Form1, u As Double, v As Double) As Point
        ' The mapping is linear on each axis, so the images of pixels (0,0) and (1,1) give the
        ' offset and the step per pixel. The y step is negative.
        Dim O = ToChart(F, New Point(0, 0)), One = ToChart(F, New Point(1, 1))
        ' Rounds to a whole pixel, so tests recompute the aimed point from the pixel with ToChart.
        Return New Point(CInt((u - O(0)) / (One(0) - O(0))), CInt((v - O(1)) / (One(1) - O(1))))
    End Function

    Private Shared Function Pair(F As GalroVio.Form1, Text As String) As Double()
        ' Splits at the first character of the form's Delim field and parses each part with CDbl.
        Return Text.Split(CStr(Field(F, "Delim"))(0)).Select(Function(T) CDbl(T)).ToArray
    End Function

    Private Shared Sub Click(F As GalroVio.Form1, P As Point)
        Raise(F.PBCIE, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0))
    End Sub

    ' Three channels (450, 530, 625 nm) at full power, then all of them at half by the level bar.
    Private Shared Sub LightMix(F As GalroVio.Form1)
        F.RBAbs.Checked = True
        ' Slider list indices 5, 12 and 20 are the 450, 530 and 625 nm channels named above.
        For Each i In {5, 12, 20}
            ChannelTests.DragToTop(Sliders(F)(i))
        Next
        ' Half the reachable range. On the reversed bar this is also the 50% level: a reachable
        ' top of 100 gives 50.
        F.SBLevel.Value = (F.SBLevel.Maximum + 1 - F.SBLevel.LargeChange) \ 2
    End Sub

    <Fact>
    Public Sub HoverShowsTheChromaticityUnderTheMouseOnBothDiagrams()
        Dim F = Offline()
        Try
            Dim D As String = Field(F, "Delim")
            For Each Diagram In {F.Chroma1931, F.Chroma1976}
                Diagram.PerformClick()
                For Each P In {New Point(90, 150), New Point(200, 40)}
                    Raise(F.PBCIE, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, P.X, P.Y, 0))
                    Assert.True(F.TBCIExyMouseMove.Visible)
                    Dim E = ToChart(F, P)
                    ' The hover text is ToChart's point at three decimals, joined by Delim.
                    Assert.Equal(E(0).ToString("0.000") & D & E(1).ToString("0.000"), F.TBCIExyMouseMove.Text)
                Next
            Next
            ' Leaving the box hides the readout.
            Raise(F.PBCIE, "OnMouseLeave", EventArgs.Empty)
            Assert.False(F.TBCIExyMouseMove.Visible)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LocalClickMovesTheOutputToThePointAtTheSameLuminance()
        Dim F = Offline()
        Try
            LightMix(F)
            Dim Now = Pair(F, F.TBxy.Text), Lum = CDbl(F.TBP.Text)
            ' The aim is 0.02 right of and 0.01 below the present chromaticity.
            Dim P = ToPixel(F, Now(0) + 0.02, Now(1) - 0.01)
            Click(F, P)
            Dim Aim = ToChart(F, P), Got = Pair(F, F.TBxy.Text)
            ' The sum of absolute differences must be within 0.0015 of the clicked pixel's own
            ' point, and the luminance must match its earlier value to one decimal.
            Assert.InRange(Math.Abs(Got(0) - Aim(0)) + Math.Abs(Got(1) - Aim(1)), 0, 0.0015)
            Assert.Equal(Lum, CDbl(F.TBP.Text), 1)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DeviceClickOnThe1976DiagramSendsTheChromaticity()
        Dim F = Connect()
        Try
            F.RadiantSource.PerformClick()
            Type(F.TBIrisPos, "100")
            F.LocalSpecOp.PerformClick()
            F.Chroma1976.PerformClick()
            ' All channels are switched off before LightMix lights its three.
            F.BAllOff.PerformClick()
            LightMix(F)
            Dim Now = Pair(F, F.TBxy.Text)
            Dim P = ToPixel(F, Now(0) + 0.01, Now(1) - 0.005)
            Click(F, P)
            ' The status shows the CCS command sent to the unit.
            Assert.StartsWith("CCS ", F.TBI.Text)
            ' Converts u'v' to xy with d = 6u' - 16v' + 12, x = 9u'/d and y = 4v'/d. D65's u'
            ' 0.1978 and v' 0.4683 give d = 5.694, x = 0.3126 and y = 0.3290.
            Dim uv = ToChart(F, P), d = 6 * uv(0) - 16 * uv(1) + 12
            ' The unit's reply to oxy, split at commas, must match that xy within 0.001.
            Dim Got = Ask(F, "oxy").Split(","c).Select(Function(T) Val(T)).ToArray
            Assert.InRange(Math.Abs(Got(0) - 9 * uv(0) / d) + Math.Abs(Got(1) - 4 * uv(1) / d), 0, 0.001)
            ' On the 1976 diagram the xy box shows u'v', so it is compared with uv.
            Dim Shown = Pair(F, F.TBxy.Text)
            Assert.InRange(Math.Abs(Shown(0) - uv(0)) + Math.Abs(Shown(1) - uv(1)), 0, 0.0015)
        Finally
            F.Close()
        End Try
    End Sub

End Class
