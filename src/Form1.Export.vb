Imports System.IO.Ports
Imports System.Drawing.Imaging
Imports System.Math
Imports VB = Microsoft.VisualBasic


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub TB_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TBPL.MouseWheel, TBR.MouseWheel, TBP.MouseWheel, _
        TBxy.MouseWheel, TBCCT.MouseWheel, TBTargCCT.MouseWheel, TBTargxy.MouseWheel, TBTargP.MouseWheel, TBTargR.MouseWheel, _
        TBTargScalar.MouseWheel
        ' only allow the units digit of the TB text to change with the mouse wheel
        ' move a string cursor to the top to reset it and also set it here before you use this
        ' generally, we only care about the current cursor position relative to the text entry here
        Dim tb As TextBox, sm, s1, Delt As String, Change, i, Digit As Integer
        tb = sender
        ' In VB string comparison Nothing equals "", so an empty box also returns here.
        If tb.Text = Nothing Then Return
        ' The caret is clamped to the last character so the one-character Substring below stays in
        ' range.
        If CaretIndex >= tb.Text.Length Then CaretIndex = tb.Text.Length - 1
        If tb.Text.Substring(CaretIndex, 1) < "0" Or tb.Text.Substring(CaretIndex, 1) > "9" Then Return
        ' save the parts of the text box that would be unchanged by the mouse wheel
        If CaretIndex = tb.Text.Length - 1 Then s1 = "" Else s1 = tb.Text.Substring(CaretIndex + 1)
        sm = tb.Text.Substring(0, CaretIndex + 1)
        ' now, work on changing that left-hand part of the TB string
        Delt = ""
        ' Windows reports 120 per wheel notch, so one notch gives +1 or -1. The division is
        ' rounded to Integer, so a partial delta can give 0, and the loop then exits at once.
        Change = e.Delta / 120
        For i = sm.Length - 1 To 0 Step -1
            Dim L As Char = sm.Substring(i, 1)
            ' Carries pass through non-digit characters such as a decimal point. With "9.9" and
            ' the caret on the last 9, one notch up gives "10.0".
            If Change = 0 Or L = Delim Then Exit For
            If "" & L >= "0" And "" & L <= "9" Then
                ' change L and propagate the change
                Digit = Val(L) + Change
                Change = 0
                If Digit < 0 Then
                    Digit = Digit + 10
                    Change = -1
                ElseIf Digit >= 10 Then
                    Digit = Digit - 10
                    Change = 1
                End If
                L = Digit.ToString
            End If
            Delt = L & Delt
        Next
        ' After a For loop runs to the end without Exit For, i is one past the last value, so -1
        ' here means every character was visited and a carry may still be left over.
        If i = -1 Then
            If Change > 0 Then
                Delt = Change.ToString & Delt
                ' One digit was prepended, so the caret moves right one place to stay on the same
                ' digit.
                CaretIndex += 1
            ElseIf Change < 0 Then
            End If
        End If
        ' The prefix keeps sm up to and including index i, where the loop stopped: the Delim or
        ' the first character a zero Change no longer reaches. Neither was added to Delt.
        Delt = sm.Substring(0, i + 1) & Delt & s1
        tb.Text = Delt
        ' Assigning Text resets the selection, so the caret is put back where the edit happened.
        tb.SelectionStart = CaretIndex
        ' An Enter keystroke goes to the focused control and is waited on, so the new text is
        ' handled as if typed and confirmed.
        SendKeys.SendWait("{ENTER}")
    End Sub

    Private Sub TBBBR_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TBBBR.MouseDown, TBWorkDist.MouseDown, TBIrisPos.MouseDown, _
                                                                                                               TBCluster.MouseDown
        Dim tb As ToolStripTextBox
        tb = sender
        tb.SelectAll()

    End Sub

    Private Sub TBBBR_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBBBR.KeyPress
        If e.KeyChar = ChrW(13) Then
            If Val2(TBBBR.Text) <= 0 Then
                TBBBR.Text = "????"
                TBBBR.SelectAll()
            Else
                ' The temperature is truncated to whole kelvin and shown with a "K" suffix.
                TBBBR.Text = Int(Val2(TBBBR.Text)) & "K"
                TBTargSpec.Text = "Blackbody Radiator " & TBBBR.Text
                BlackBody(Val2(TBBBR.Text))

                ' While Dont is True, change handlers that check it, such as IncludeWhitey's,
                ' return early as the illuminant combo is cleared.
                Dont = True
                CMBIllum.SelectedIndex = -1
                CMBIllum.Text = "Select Illuminant"
                ' A flat illuminant of 1 leaves the blackbody target unweighted by any earlier
                ' illuminant.
                For i As Integer = 0 To Illuminant.GetUpperBound(0)
                    Illuminant(i) = 1
                Next
                Dont = False
                UpdateTSP()
                SpectralTargetToolStripMenuItem.HideDropDown()
            End If
        End If
    End Sub

    Private Sub OutputSpectrumToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutputSpectrumToolStripMenuItem.Click
        Dim i, F As Integer
        If SFD1.ShowDialog <> Windows.Forms.DialogResult.OK Then Return
        F = FreeFile()
        Try
            FileOpen(F, SFD1.FileName, OpenMode.Output)
            For i = MinWL To MaxWL
                ' Each line holds one integer wavelength, then Delim, then the value as Single.
                PrintLine(F, i & Delim & CSng(Spectrum(i)))
            Next
            FileClose(F)
        Catch ex As Exception
            ' The file is closed if it can be; a close that fails too is ignored.
            Try : FileClose(F) : Catch : End Try
            MsgBox(ex.Message, , Title:="Export Output Spectrum Error")
        End Try
    End Sub

    Private Sub TargetSpectrumToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetSpectrumToolStripMenuItem.Click
        Dim i, F As Integer
        If SFD1.ShowDialog <> Windows.Forms.DialogResult.OK Then Return
        F = FreeFile()
        Try
            FileOpen(F, SFD1.FileName, OpenMode.Output)
            For i = MinWL To MaxWL
                PrintLine(F, i & Delim & CSng(TSP(i)))
            Next
            FileClose(F)
        Catch ex As Exception
            ' The file is closed if it can be; a close that fails too is ignored.
            Try : FileClose(F) : Catch : End Try
            MsgBox(ex.Message, , Title:="Export Target Spectrum Error")
        End Try

    End Sub

    Private Sub ChannelReportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChannelReportToolStripMenuItem.Click
        Dim NomP As String, i, j, ip, lp, F As Integer, Extra As String
        If SFD1.ShowDialog <> Windows.Forms.DialogResult.OK Then Return
        ' This maps PTY to the same label that find_peakWL uses for "1" and "2", with any other
        ' value meaning centroid.
        NomP = "Centroid"
        If PTY = "1" Then NomP = "Peak"
        If PTY = "2" Then NomP = "Center"
        F = FreeFile()
        Try
            FileOpen(F, SFD1.FileName, OpenMode.Output)
            PrintLine(F, "Channel Report for USN " & USN)
            If RadiantSource.Checked Then
                If PhotoIsMetric.Checked Then
                    PrintLine(F, """Radiance units of µW/cm²/sr; Luminance units of cd/m² (nits)""")
                Else
                    PrintLine(F, """Radiance units of µW/cm²/sr; Luminance units of fL (footlamberts)""")
                End If
                PrintLine(F, "Channel" & Delim & "Nominal " & NomP & " (nm) or CCT (K)" & Delim & "FWHM (nm)" & _
                                Delim & "Min Radiance" & Delim & "Max Radiance" & Delim & _
                                "Min Luminance" & Delim & "Max Luminance")
            Else
                Extra = ""
                If SPM = 1 Then Extra = " with Iris Positioned at " & Val2(TBIrisPos.Text) & "%"
                If PhotoIsMetric.Checked Then
                    PrintLine(F, """Irradiance units of µW/cm²; Illuminance units of lm/m² (lux) at a Working Distance of " & TBWorkDist.Text & Extra & """")
                Else
                    PrintLine(F, """Irradiance units of µW/cm²; Illuminance units of fc (footcandles) at a Working Distance of " & TBWorkDist.Text & Extra & """")
                End If
                PrintLine(F, "Channel #" & Delim & "Nominal " & NomP & " (nm) or CCT (K)" & Delim & "FWHM (nm)" & _
                                Delim & "Min Irradiance" & Delim & "Max Irradiance" & Delim & _
                                "Min Illuminance" & Delim & "Max Illuminance")
            End If

            ' Each channel's spectrum is built in a scratch array of its own, so the output
            ' spectrum that the chart, the output export and the target copy use is left alone.
            Dim ChSpec(Spectrum.GetUpperBound(0)) As Double
            For i = 0 To (NumSBCH - 1)
                ip = SBCHOrder(i)
                Print(F, "CH" & ip + 1)
                ' Channels sharing a non-zero CCL(ip, 2) are listed together, for example "CH3+5".
                If CCL(ip, 2) > 0 Then
                    For j = 0 To (NUM_CHAN - 1)
                        If CCL(ip, 2) = CCL(j, 2) And ip <> j Then Print(F, "+" & j + 1)
                    Next
                End If
                Print(F, Delim & LIN(ip) & Delim & FWHM(ip) & Delim)
                For lp = MinWL To MaxWL
                    ChSpec(lp) = InterpSDP(ip, MinPwr, lp, False)
                Next
                ' The minimum radiant total and luminance use the spectrum at MinPwr. Luminance is
                ' the sum weighted by the second tristimulus column over WLL to WLH, times Flum.
                Dim sp As Double = ChSpec.Sum(), biglums As Double = 0
                For j = WLL To WLH
                    biglums += ChSpec(j) * TriStim2Degree(j - WLL, 1)
                Next
                biglums = biglums * Flum
                ' This repeats the same totals at SLM for the maximum columns.
                For lp = MinWL To MaxWL
                    ChSpec(lp) = InterpSDP(ip, SLM, lp, False)
                Next
                Dim spz As Double = ChSpec.Sum(), biglumsz As Double = 0
                For j = WLL To WLH
                    biglumsz += ChSpec(j) * TriStim2Degree(j - WLL, 1)
                Next
                biglumsz = biglumsz * Flum
                PrintLine(F, CSng(sp) & Delim & CSng(spz) & Delim & _
                          CSng(Anglofy(biglums)) & Delim & CSng(Anglofy(biglumsz)))

            Next
            FileClose(F)
        Catch ex As Exception
            ' The file is closed if it can be; a close that fails too is ignored.
            Try : FileClose(F) : Catch : End Try
            MsgBox(ex.Message, , Title:="Export Channel Report Error")
        End Try
    End Sub

    Function find_peakWL(ByRef Spectrum As Double(), ByVal NominalPeak As Integer) As Double
        Dim ip, lp As Integer
        ' For white LEDs the nominal value is a CCT, so a CCT is returned from the XYZ of the
        ' spectrum, not a wavelength.
        If NominalPeak >= ITS_A_WHITE_LED Then
            ' must make XYZ version  from full-visible-spectrum-compositing
            ' NOT true find nearest mean.. by first finding xy value, then nearest blackbody CCT!  but that later..
            ' true find nearest mean of XYZ first....
            Dim nTri(2) As Double
            For ip = WLL To WLH
                nTri(0) += Spectrum(ip) * TriStim(ip - WLL, 0)
                nTri(1) += Spectrum(ip) * TriStim(ip - WLL, 1)
                nTri(2) += Spectrum(ip) * TriStim(ip - WLL, 2)
            Next
            NominalPhoto *= Flum
            nTri(0) *= Flum
            nTri(1) *= Flum
            nTri(2) *= Flum
            Return calc_CCT(nTri)
        End If
        If PTY = "1" Then
            Dim mx As Double = 0
            Dim ix As Integer = 0
            For lp = MinWL To MaxWL
                If Spectrum(lp) > mx Then
                    mx = Spectrum(lp)
                    ix = lp
                End If
            Next
            If mx = 0 Then Return 0
            Dim wp(2) As Double, wp2(2) As Double
            wp(0) = ix - 1
            wp(1) = ix
            wp(2) = ix + 1
            wp2(0) = Spectrum(ix - 1)
            wp2(1) = Spectrum(ix)
            wp2(2) = Spectrum(ix + 1)
            ' A parabola is fitted through the maximum sample and its two neighbours. For 2, 4, 3
            ' at 499, 500, 501 the vertex is 500.17 nm. The maximum must not sit at the first or
            ' last index of the array.
            Return quad_peak(wp, wp2)
        ElseIf PTY = "2" Then
            Dim mx As Double = Spectrum.Max()
            If mx <= 0 Then Return 0
            Dim Cent, Cent2 As Double

            mx = mx / 2
            For lp = MinWL To MaxWL
                If Spectrum(lp) > mx Then Exit For
            Next

            ' Linear interpolation of the rising half-maximum crossing. With half max 5,
            ' Spectrum(449)=4 and Spectrum(450)=6, Cent is 449.5.
            Cent = lp - 1 + (mx - Spectrum(lp - 1)) / (Spectrum(lp) - Spectrum(lp - 1))
            For lp = MaxWL - 1 To MinWL Step -1
                If Spectrum(lp) > mx Then Exit For
            Next
            ' This mirrors the rising crossing, interpolating between lp and lp+1 on the falling
            ' side. The centre is the mean of the two crossings.
            Cent2 = lp + 1 - (mx - Spectrum(lp + 1)) / (Spectrum(lp) - Spectrum(lp + 1))
            Return (Cent2 + Cent) / 2
        Else ' compute centroid
            Dim nume, deno As Double
            For lp = MinWL To MaxWL
                nume += Spectrum(lp) * lp
                deno += Spectrum(lp)
            Next
            ' The intensity-weighted mean wavelength falls back to 0 when the spectrum sums to
            ' zero.
            If deno = 0 Then Return 0
            Return nume / deno
        End If
    End Function

    Function find_FWHM(ByRef Spectrum As Double(), ByVal NominalPeak As Integer) As Double
        Dim mx As Double, lp As Integer, Cent, Cent2 As Double
        If NominalPeak > ITS_A_WHITE_LED Then Return 0
        mx = Spectrum.Max
        If mx <= 0 Then Return 0
        mx = mx / 2
        For lp = MinWL To MaxWL
            If Spectrum(lp) > mx Then Exit For
        Next
        Cent = lp - 1 + (mx - Spectrum(lp - 1)) / (Spectrum(lp) - Spectrum(lp - 1))
        For lp = MaxWL - 1 To MinWL Step -1
            If Spectrum(lp) > mx Then Exit For
        Next
        Cent2 = lp + 1 - (mx - Spectrum(lp + 1)) / (Spectrum(lp) - Spectrum(lp + 1))
        ' The width is right crossing minus left crossing. Crossings at 449.5 and 480.5 give 31
        ' nm.
        Return (Cent2 - Cent)
    End Function

    Function quad_peak(ByRef x As Double(), ByRef y As Double())
        ' function to find maximum of quadratic
        ' requires input 3 x points (min, nom, max), and the corresponding illuminance points y(0 to 2)
        ' optimized for speed and accuracy for small arcs (~<30nm)
        ' output (the desired wavelength) can fall outside min and max wavelengths in x
        Dim a, b As Double
        a = (x(2) * (-y(0) + y(1)) + x(1) * (y(0) - y(2)) + x(0) * (-y(1) + y(2))) / _
            ((x(0) - x(1)) * (x(0) - x(2)) * (x(1) - x(2)))
        b = (x(2) * x(2) * (y(0) - y(1)) + x(0) * x(0) * (y(1) - y(2)) + x(1) * x(1) * (-y(0) + y(2))) / _
            ((x(0) - x(1)) * (x(0) - x(2)) * (x(1) - x(2)))
        Return (-b / (2 * a))
    End Function

    Function TSPxyto(ByRef xy As Double()) As Boolean
        ' This attempts to find a TSP shape propotional to the currently loaded TSP that matches
        ' the given xy coordinate. That is, if you modify the shape of a target SP, use this to
        ' guarantee that the new target SP has the same color point as the one you changed.
        ' returns True if it could complete the mission.

        Dim nTri(2), XYZ(2), xy_temp(1) As Double, trys As Integer, lp As Integer
        Dim xx, yy, zz As Double
        XYZ(1) = TargXYZ(1) ' no need to change y but leave this in case we want to specify exact radiance target instead of lum target
        xy_to_XYZ(xy, XYZ)
        If Not IsValidxy(xy) Then Return False
        trys = 1000
        Try
            While trys <> 0
                trys -= 1
                ' compute the current color point
                nTri(0) = 0 : nTri(1) = 0 : nTri(2) = 0
                For lp = WLL To WLH
                    nTri(0) += TSP(lp) * TriStim(lp - WLL, 0)
                    nTri(1) += TSP(lp) * TriStim(lp - WLL, 1)
                    nTri(2) += TSP(lp) * TriStim(lp - WLL, 2)
                Next
                nTri(0) = nTri(0) * Flum
                nTri(1) = nTri(1) * Flum
                nTri(2) = nTri(2) * Flum

                XYZ_to_xy(nTri, xy_temp)
                ' Convergence is tested on x and y rounded to three decimals, so the loop stops
                ' once the colour point agrees to 0.001.
                If Val2(xy(0).ToString("0.000")) = Val2(xy_temp(0).ToString("0.000")) And _
                    Val2(xy(1).ToString("0.000")) = Val2(xy_temp(1).ToString("0.000")) Then Exit While

                'xy variables are the color coordinates of the new target
                'xy_temp variables are the color coordinates of the current output
                xx = XYZ(0) / nTri(0)
                yy = XYZ(1) / nTri(1)
                zz = XYZ(2) / nTri(2)

                ' compute the adjustment in current color coodinate to make it equal the new coordinate
                ' now modify our current TSP to obey the desired new color point

                For lp = WLL To WLH
                    ' Each wavelength is scaled by one plus its X, Y and Z weights times how far
                    ' each tristimulus total is from the target ratio. Repeating this moves the
                    ' colour point toward xy.
                    TSP(lp) = TSP(lp) + _
                        TSP(lp) * TriStim(lp - WLL, 0) * (xx - 1) + _
                        TSP(lp) * TriStim(lp - WLL, 1) * (yy - 1) + _
                        TSP(lp) * TriStim(lp - WLL, 2) * (zz - 1)
                Next

            End While
            ' All 1000 passes were used up. TSP keeps the adjustments made so far and BaseTSP is
            ' left as it was.
            If trys = 0 Then Return False
            ' finally, save this TSP as the BaseTSP
            For lp = 0 To BaseTSP.GetUpperBound(0)
                BaseTSP(lp) = 0
            Next
            For lp = MinWL To MaxWL
                Dim illc As Double = Illuminant(lp) * Val2(TBTargScalar.Text)
                If illc = 0 Or illc = Double.NaN Then
                    BaseTSP(lp) = 0
                Else
                    BaseTSP(lp) = TSP(lp) / illc
                End If
            Next
            If InStr(TBTargSpec.Text, "[none") Then
                TBTargSpec.Text = "Colorimetrically Modified"
            Else
                If InStr(TBTargSpec.Text, "[CM]") = 0 Then TBTargSpec.Text += " [CM]"
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub CreateFromCurrentOutputToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateFromCurrentOutputToolStripMenuItem.Click
        Dim lp As Integer
        If SCP.Max = 0 Then Return
        For lp = MinWL To MaxWL
            Dim illc As Double = Illuminant(lp) * Val2(TBTargScalar.Text)
            ' This divides out the same illuminant-times-scalar product as TSPxyto.
            If illc = 0 Or illc = Double.NaN Then
                BaseTSP(lp) = 0
            Else
                BaseTSP(lp) = Spectrum(lp) / illc
            End If
        Next
        TBTargSpec.Text = "[copy of Output]"
        UpdateTSP()
    End Sub

    Private Sub IncludeWhitey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeWhitey.CheckedChanged
        If Dont Then Return
        SaveStuff()
    End Sub

    Private Sub COMPortDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMPortDisconnect.Click
        Try
            ' Any error from closing the port is ignored, so the status always reads DISCONNECTED.
            SP.Close()
        Catch ex As Exception
        End Try
        TBI.Text = "DISCONNECTED"
    End Sub

    Private Sub TBTargScalar_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TBTargScalar.MouseDoubleClick
        ' This guard returns before a zero target sum could be divided by, or a non-positive
        ' scalar scaled.
        If Spectrum.Max = 0 Or TSP.Max = 0 Or Val2(TBTargScalar.Text) <= 0 Then Return
        Dim ss, ss2 As Double
        For lp As Integer = MinWL To MaxWL
            ss += Spectrum(lp)
            ss2 += TSP(lp)
        Next
        ' The scalar is multiplied by the ratio of output sum to target sum, so the target total
        ' matches the output total. With scalar 1, output sum 200 and target sum 100, the scalar
        ' becomes 2.
        TBTargScalar.Text = CSng(Val2(TBTargScalar.Text) * (ss / ss2))
        UpdateTSP()
    End Sub

    Private Sub TBAlarm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseDown, TBAlarm.MouseDown
        PreMakeItSo("ALA C", False, 1, 500)
        Label3.Focus() ' to clear SBCH selection
    End Sub


    Private Sub LocalSpecOp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocalSpecOp.Click
        If Sim Then
            MsgBox("Spectral Operations must remain local for simulation mode.", MsgBoxStyle.OkOnly, "Local Spectral Operations")
            LocalSpecOp.Checked = True
        Else
            ' Checked is read as the state before this click and is toggled here. Remote operation
            ' is refused in simulation, on firmware whose version starts with "P", and when SPM is
            ' 4 or 5.
            If Not LocalSpecOp.Checked Then
                LocalSpecOp.Checked = True
                SaveStuff()
            Else
                If VER.Substring(0, 1) = "P" Then
                    MsgBox("Spectral Operations must remain local for this version of RS-7 firmware.", MsgBoxStyle.OkOnly, "Local Spectral Operations")
                ElseIf SPM = 4 Or SPM = 5 Then
                    MsgBox("Spectral Operations must remain local for this multiple-RS-7 configuration.")
                Else
                    LocalSpecOp.Checked = False
                    SaveStuff()
                End If
            End If
        End If
    End Sub

    Private Sub TBtPL_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        TBtPL.MouseDown, TBtR.MouseDown, TBtP.MouseDown, TBChroma.MouseDown, TextBox2.MouseDown, TextBox4.MouseDown, TextBox7.MouseDown, _
        TBTargtP.MouseDown, TBTargtR.MouseDown, TBtX.MouseDown, TBtWL.MouseDown, TBWavelength.MouseDown, TextBox9.MouseDown, TBRMSE.MouseDown, _
        TBtL.MouseDown, TBtF.MouseDown, TBtT.MouseDown
        Label3.Focus()
    End Sub

 End Class
