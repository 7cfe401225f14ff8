' Handlers that switch between radiant and irradiant source modes, set work distance, f-number and
' iris through MakeItSo commands, map mouse positions on the CIE chromaticity image to
' coordinates, and edit the stored spectral table sdata. The settings handlers share one tail:
' send the command, read IRRC into LCalOverrideScale, save, then refresh the photometric text,
' tristimulus values, plot and info. Chart1_MouseMove records the wavelength under the cursor in
' nm, and Mirror and Interp edit around it. Mirror, Boxcar and Interp each copy sdata into
' sdataCopy before editing, so Undo can restore it, and CalcCIE supplies the origin and scale that
' every CIE handler uses.
Imports System.Math
Imports System.IO.Ports
Imports System.Threading
Imports System.Globalization

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------
    '------Configuration Variables------------------

    '-----------------------------------------------
    '-----------------------------------------------
    '-----------------------------------------------


    '******************* define the undo array ****************************
    '************************************************************************

    '--------------------------------------------


    Public Sub Kill_Illuminant()

        ' Dont stays True while the combo box is cleared; Paint and Chart1_MouseMove here return
        ' early while it is set.
        Dont = True
        CMBIllum.SelectedIndex = -1
        CMBIllum.Text = "Select Illuminant"

        ' Every illuminant weight becomes 1, a flat spectrum across the whole array.
        For n = 0 To Illuminant.GetUpperBound(0)
            Illuminant(n) = 1
        Next
        Dont = False

    End Sub


    Private Sub RadiantSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadiantSource.Click

        ' Only acts when EQP is 0; for other EQP values the click leaves the radio buttons
        ' unchanged.
        If EQP <> 0 Then Exit Sub

        RadiantSource.Checked = True
        IrradiantSource.Checked = False

        ' Radiant mode resets any calibration override to unity before saving.
        LCalOverrideScale = 1

        SaveStuff()


        ' The reply to "IRR 0" is not checked, unlike the irradiant path; the refresh below runs
        ' either way.
        MakeItSo("IRR 0", False, False, 2000, 1)


        SetPhotoUnitsText()
        SetUpTriStim()
        UpdatePlot(False, False, False)
        UpdateInfo(False)

    End Sub

    Private Sub IrradiantSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IrradiantSource.Click

        If EQP <> 0 Then Exit Sub

        RadiantSource.Checked = False
        IrradiantSource.Checked = True

        ' The radio buttons are switched before the command, so on failure they show irradiant
        ' while nothing is saved.
        If Not MakeItSo("IRR " & Val2(TBWorkDist.Text), False, False, 2000, 1) Then Exit Sub

        ' A return of -1, the default passed in, means no IRRC value was obtained, and the old
        ' scale is kept.
        Dim Ret As Double = FetchSetting("IRRC", "-1")

        If Ret = -1 Then Exit Sub

        LCalOverrideScale = Ret

        TBWorkDist.SelectAll()

        SaveStuff()

        SetPhotoUnitsText()
        SetUpTriStim()
        UpdatePlot(False, False, False)
        UpdateInfo(False)

        SettingsToolStripMenuItem.HideDropDown()


    End Sub


    '---------------------------------------------------------------------------------------------
    ' Set the Work Distance
    Private Sub TBWorkDist_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBWorkDist.KeyPress

        ' Only Enter commits the entry; other keys edit the text normally.
        If e.KeyChar <> vbCr Then Exit Sub

        ' Negative values and text under two characters, e.g. "5", are rejected and shown as
        ' "????".
        If Val2(TBWorkDist.Text) < 0 Or Len(TBWorkDist.Text) < 2 Then
            TBWorkDist.Text = "????"
            TBWorkDist.SelectAll()
            Exit Sub
        End If

        If EQP = 0 Then
            ' For EQP 0 the entry is truncated to a whole number, e.g. "123.7" becomes "123mm",
            ' and irradiant mode is selected before IRR is sent.
            TBWorkDist.Text = Int(Val2(TBWorkDist.Text)) & "mm"
            RadiantSource.Checked = False
            IrradiantSource.Checked = True
            If Not MakeItSo("IRR " & Val2(TBWorkDist.Text), False, False, 2000, 1) Then SettingsToolStripMenuItem.HideDropDown() : Exit Sub
        ElseIf EQP = 9 Then
            Dim Ret As Double
            ' For EQP 9 a leading "F" gives the f-number directly; any other entry is taken as
            ' millimetres over 150, so "300" shows "F2 300mm" and "F2.8" shows "F2.8 420mm".
            If Mid(TBWorkDist.Text, 1, 1).ToUpper = "F" Then
                Ret = Val2(Mid(TBWorkDist.Text, 2))
            Else
                Ret = Val2(TBWorkDist.Text) / 150
            End If
            ' Formatting with "##.###" and parsing back rounds to at most three decimals;
            ' invariant culture keeps the period that Val expects.
            Ret = Val(Ret.ToString("##.###", CultureInfo.InvariantCulture))
            TBWorkDist.Text = "F" & Ret & " " & Math.Round(Ret * 150) & "mm"

            If MakeItSo("FNU " & Ret.ToString(CultureInfo.InvariantCulture), False, False, 2000, 1) = False Then SettingsToolStripMenuItem.HideDropDown() : Exit Sub
        Else
            ' Any other EQP has no work-distance command, so the handler just closes the menu.
            SettingsToolStripMenuItem.HideDropDown()
            Exit Sub
        End If

        ' Same tail as the irradiant click: read IRRC, keep the old scale on -1, otherwise save
        ' and refresh.
        Dim Result As Double = FetchSetting("IRRC", "-1")
        If Result = -1 Then Exit Sub

        LCalOverrideScale = Result
        SettingsToolStripMenuItem.HideDropDown()
        SaveStuff()
        SetPhotoUnitsText()
        SetUpTriStim()
        UpdatePlot(False, False, False)
        UpdateInfo(False)

    End Sub
    Private Sub TBIrisPos_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBIrisPos.KeyPress

        If e.KeyChar <> vbCr Then Exit Sub

        ' Iris position is a percentage, accepted only from 0 to 100 inclusive.
        If Val2(TBIrisPos.Text) < 0 Or Val2(TBIrisPos.Text) > 100 Then
            TBIrisPos.Text = "????"
            TBIrisPos.SelectAll()
            Exit Sub
        End If

        TBIrisPos.Text = Val2(TBIrisPos.Text) & "%"

        ' Invariant culture makes the decimal separator in the IRI command independent of the
        ' locale.
        If Not MakeItSo("IRI " & Val2(TBIrisPos.Text).ToString(CultureInfo.InvariantCulture), False, False, 2000, 1) Then Exit Sub


        Dim Result As Double = FetchSetting("IRRC", "-1")
        If Result = -1 Then Exit Sub
        LCalOverrideScale = Result
        SettingsToolStripMenuItem.HideDropDown()
        SaveStuff()
        SetPhotoUnitsText()
        SetUpTriStim()
        UpdatePlot(False, False, False)
        UpdateInfo(False)

    End Sub

    Private Sub Chart1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDoubleClick

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A left double-click opens Fix modally; other buttons do nothing.
            Fix.ShowDialog()
        End If

    End Sub
    '#-------------------------------------------------------------------------------------------------------
    '#--------------------CIE Menu Actions---------------------------------------------------------------
    '#-------------------------------------------------------------------------------------------------------
    '#-------------------------------------------------------------------------------------------------------
    '#-------------------------------------------------------------------------------------------------------

    Private Sub PBCIExy_MouseLeave(sender As Object, e As System.EventArgs) Handles PBCIE.MouseLeave

        TBCIExyMouseMove.Visible = False

    End Sub



    ''' <summary>
    ''' Returns, through the ByRef arguments, the chart origin and the control pixels per axis unit.
    ''' Image-pixel constants are scaled by the control/image size ratio, so it holds at any
    ''' displayed size: a 1400-wide image shown 700 wide in the 1931 branch gives OriginX =
    ''' 112/1400*700 = 56 and PixPerUnitH = 986*0.5/0.7 ≈ 704. The other branch has its own
    ''' constants, with different horizontal and vertical spans.
    ''' </summary>
    Public Sub CalcCIE(ByRef OriginX As Double, ByRef OriginY As Double, ByRef PixPerUnitH As Double, ByRef PixPerUnitV As Double)

        If Chroma1931.Checked Then
            OriginX = 112 / PBCIE.Image.Width * PBCIE.Width
            ' Callers use OY - Y because chart y grows upward while pixel Y grows downward.
            OriginY = 1317 / PBCIE.Image.Height * PBCIE.Height
            PixPerUnitH = 986 * (PBCIE.Width / PBCIE.Image.Width) / 0.7
            PixPerUnitV = 986 * (PBCIE.Height / PBCIE.Image.Height) / 0.7
        Else
            OriginX = 167 / PBCIE.Image.Width * PBCIE.Width
            OriginY = 1882 / PBCIE.Image.Height * PBCIE.Height
            PixPerUnitH = 1652 * (PBCIE.Width / PBCIE.Image.Width) / 0.7
            PixPerUnitV = 1659 * (PBCIE.Height / PBCIE.Image.Height) / 0.7
        End If


    End Sub

    Private Sub PBCIExy_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PBCIE.MouseMove

        Dim OX, OY, UV_upH, UV_upV As Double
        CalcCIE(OX, OY, UV_upH, UV_upV)
        Dim xy(1) As Double
        ' This inverts CalcCIE's mapping with no 1976 conversion, so in 1976 mode the readout
        ' shows u',v' as read off the chart.
        xy(0) = (e.X - OX) / UV_upH
        xy(1) = (OY - e.Y) / UV_upV

        ' Positions that IsValidxy rejects leave the readout as it was last shown.
        If Not IsValidxy(xy) Then Exit Sub

        TBCIExyMouseMove.Visible = True
        TBCIExyMouseMove.Text = xy(0).ToString("0.000") & Delim & xy(1).ToString("0.000")

    End Sub

    Private Sub PBCIE_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PBCIE.Paint

        ' Nothing is drawn while Dont is set or before an image is loaded, because CalcCIE divides
        ' by the image size.
        If Dont Or PBCIE.Image Is Nothing Then Exit Sub
        Dim OX, OY, UV_upH, UV_upV As Double
        CalcCIE(OX, OY, UV_upH, UV_upV)

        ' Here xy is the form's field, not a local; when its largest component is 0, e.g. (0,0),
        ' no marker is drawn.
        If xy.Max = 0 Or PBCIE.Visible = False Then Exit Sub
        Dim g As Graphics = e.Graphics
        Dim p As New Pen(Brushes.Black, 2)
        Dim b As New SolidBrush(Color.White)
        ' Draws a 6-pixel circle centred on the point, hence the -3 offsets, filled white and then
        ' outlined black with a 2-pixel pen.
        g.FillEllipse(b, Convert.ToSingle(OX + xy(0) * UV_upH - 3), Convert.ToSingle(OY - xy(1) * UV_upV - 3), 6, 6)
        g.DrawEllipse(p, Convert.ToSingle(OX + xy(0) * UV_upH - 3), Convert.ToSingle(OY - xy(1) * UV_upV - 3), 6, 6)
        p.Dispose() : b.Dispose()


    End Sub


    ''' <summary>
    ''' Converts CIE 1976 u',v' to 1931 x,y in place: x = 9u'/(6u'-16v'+12) and y = 4v'/(same). The
    ''' denominator is taken before either element is overwritten, so both lines use the original
    ''' values. Example: u' 0.2 and v' 0.45 give a denominator of 6 and x = y = 0.3.
    ''' </summary>
    Public Sub DeUVify(ByRef xy() As Double)
        Dim Denom As Double = 6 * xy(0) - 16 * xy(1) + 12
        xy(0) = 9 * xy(0) / Denom
        xy(1) = 4 * xy(1) / Denom
    End Sub

    Private Sub PBCIExy_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PBCIE.MouseClick

        Dim OX, OY, UV_upH, UV_upV As Double
        CalcCIE(OX, OY, UV_upH, UV_upV)
        Dim xy(1) As Double
        xy(0) = (e.X - OX) / UV_upH
        xy(1) = (OY - e.Y) / UV_upV

        ' In 1976 mode the click is converted to x,y before validation, so both modes continue
        ' with x,y.
        If Chroma1976.Checked Then DeUVify(xy)
        If Not IsValidxy(xy) Then Exit Sub


        ' With LocalSpecOp the channel powers are computed here; otherwise the target chromaticity
        ' is sent as a CCS command.
        If LocalSpecOp.Checked Then

            TBI.Text = ""
            Dim NXYZ(2) As Double
            Dim Scale As Double

            ' Keeping the current luminance XYZ(1) means only the chromaticity changes; xy_to_XYZ
            ' fills X and Z around it.
            NXYZ(1) = XYZ(1)
            xy_to_XYZ(xy, NXYZ)
            ' The solve starts from the snapshot powers; a True return from color_correct ends the
            ' handler with nothing applied.
            Array.Copy(SCPSnapshot, LSQ_pwr, NUM_CHAN)

            If color_correct(LSQ_pwr, NXYZ) Then Exit Sub

            ' Rescales all channels so the spectrum's lux equals the current Y: if XYZ(1) is 500
            ' and the solved spectrum gives 250, every power is doubled.
            Scale = XYZ(1) / calc_lux(GenSpectrum(LSQ_pwr, False))
            For n = 0 To NUM_CHAN - 1
                LSQ_pwr(n) *= Scale
            Next

            ' Powers reach SCP only if the strongest channel passes 100 and then SLM; the first
            ' failing check shows its message.
            If LSQ_pwr.Max > 100 Then BlinkTBI("?06 - channel power unreachable", True) : Exit Sub
            If LSQ_pwr.Max > SLM Then BlinkTBI("?10 - channel power SLM soft limit", True) : Exit Sub
            Array.Copy(LSQ_pwr, SCP, NUM_CHAN)
            SetSCP()

        Else
            ' Coordinates are sent as single precision in invariant culture, with a 3000 timeout
            ' instead of 2000.
            If Not MakeItSo("CCS " & Convert.ToSingle(xy(0)).ToString(CultureInfo.InvariantCulture) & " " & Convert.ToSingle(xy(1)).ToString(CultureInfo.InvariantCulture), False, False, 3000, 1) Then Exit Sub
        End If

    End Sub


    Private Sub PTYCentroid_Click(sender As Object, e As System.EventArgs) Handles PTYCentroid.Click, PTYPeak.Click, PTYCenter.Click

        ' One handler serves all three menu items and branches on the sender's Name.
        Dim smi As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        TBI.Text = ""
        Select Case smi.Name
            Case "PTYPeak"
                UN = NumUN
                ' PTY is sent to each unit from NumUN down to 1; a failure exits at once, so units
                ' already sent keep the new mode while the menu checks and PTY stay as before.
                Do While UN >= 1
                    If Not PreMakeItSo("PTY 1", True, UN, 1500) Then Exit Sub
                    UN -= 1
                Loop
                PTYPeak.Checked = True
                PTYCentroid.Checked = False
                PTYCenter.Checked = False
                PTY = "1"

            Case "PTYCentroid"
                UN = NumUN
                Do While UN >= 1
                    If Not PreMakeItSo("PTY 0", True, UN, 1500) Then Exit Sub
                    UN -= 1
                Loop

                PTYPeak.Checked = False
                PTYCentroid.Checked = True
                PTYCenter.Checked = False
                PTY = "0"

            Case "PTYCenter"
                UN = NumUN
                Do While UN >= 1
                    If Not PreMakeItSo("PTY 2", True, UN, 1500) Then Exit Sub
                    UN -= 1
                Loop

                PTYPeak.Checked = False
                PTYCentroid.Checked = False
                PTYCenter.Checked = True
                PTY = "2"
        End Select

        ' Each grouped channel (CCL(n,2) > 0) that has a scrollbar copies its power to every
        ' member of its group; with several such members, the last one in index order wins.
        For n = 0 To NUM_CHAN - 1
            If Not SBCH(n) Is Nothing And CCL(n, 2) > 0 Then
                For x = 0 To NUM_CHAN - 1
                    If CCL(n, 2) = CCL(x, 2) Then
                        SCP(x) = SCP(n)
                        SCPSnapshot(x) = SCPSnapshot(n)
                    End If
                Next
            End If
        Next


        ' If rebuilding the scrollbars fails, the message is shown and the rest of the refresh is
        ' skipped.
        Try
            SetUpScrollBars()
        Catch ex As Exception
            BlinkTBI(ex.Message, True)
            Exit Sub
        End Try

        ' Channels left without a scrollbar are zeroed in both the live and snapshot powers.
        For n = 0 To NUM_CHAN - 1
            If SBCH(n) Is Nothing Then
                SCP(n) = 0
                SCPSnapshot(n) = 0
            End If
        Next
        SetUpTriStim()

        SetScrollbars()
        SetUpWavelengthText()
        UpdateInfo(False)

    End Sub

    Private Sub Chart1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove

        If Dont Then Exit Sub
        Try
            ' Stores the wavelength under the cursor in nm for Mirror and Interp; an exception
            ' leaves nm at its last value.
            nm = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds one side of the active channel's stored spectrum by mirroring the curve beyond the
    ''' cursor wavelength nm, then smooths the join. For a grouped channel, each group member is
    ''' edited in turn.
    ''' </summary>
    Private Sub MirrorToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles MirrorToolStripMenuItem.Click

        Dim chan As Integer
        Dim grp As Integer

        ' The first channel with nonzero power is edited; if it is grouped, work restarts at the
        ' lowest-index member of its group.
        For chan = 0 To NUM_CHAN - 1
            If SCP(chan) <> 0 Then Exit For
        Next

        grp = CCL(chan, 2)
        If grp > 0 Then
            For chan = 0 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then Exit For
            Next
        End If


        '----------------------------------------------------------------------------

        Dim MinDiff As Double
        Dim Peak As Double
        Dim Peaknm As Integer

        sdataCopy = sdata.Clone
        Dim LE As Integer
        Dim Pwr As Double = SCP(chan)
        ' Every channel's power is restored at the end, a group's other members too.
        Dim SavedSCP() As Double = CType(SCP.Clone(), Double())

        Do
            For x = 0 To 10
                ' Levels 0 to 10 are shown at powers 1, 10, 20 ... 100 while each one is edited.
                If x = 0 Then SCP(chan) = 1 Else SCP(chan) = x * 10
                ' With TMSCurScanOnly only the level matching the saved power is edited;
                ' PwrToLevel also sets SCP, and the loop exits after one pass.
                If TMSCurScanOnly.Checked Then x = PwrToLevel(chan, Pwr)
                Peak = -9999
                For n = MinWL To MaxWL
                    If sdata(chan, x, n) > Peak Then Peak = sdata(chan, x, n) : Peaknm = n
                Next

                ' When the peak is left of the cursor, the short-wavelength side is rebuilt from
                ' the data at and beyond nm; otherwise the long-wavelength side is rebuilt.
                If Peaknm < nm Then
                    MinDiff = 99999999.0
                    ' LE is the point between the peak and MinWL whose value is closest to the
                    ' value at nm; the rebuilt section starts there.
                    For n = Peaknm To MinWL Step -1
                        If Math.Abs(sdata(chan, x, n) - sdata(chan, x, nm)) < MinDiff Then MinDiff = Math.Abs(sdata(chan, x, n) - sdata(chan, x, nm)) : LE = n
                    Next

                    Dim EndValue As Double = sdata(chan, x, LE) - sdata(chan, x, nm)
                    ' Peak is reused to hold nm, which walks outward during the copy and is
                    ' restored afterwards.
                    Peak = nm
                    Dim Cnt As Double = 1

                    For n = LE To MinWL Step -1
                        ' Going left from LE, each point takes the value at nm, nm+1, ... plus a
                        ' fading share of the step at LE: 4/5, 3/5, 2/5, 1/5, then none. With
                        ' EndValue 10, LE gets value(nm)+8, LE-1 gets value(nm+1)+6, and from LE-4
                        ' on the copy is exact.
                        sdata(chan, x, n) = sdata(chan, x, nm) + (5 - Cnt) / 5 * EndValue
                        ' The plot is redrawn at wavelengths divisible by 5, so the edit appears
                        ' progressively.
                        If (n / 5) = Int(n / 5) Then UpdatePlotSingle(chan, False)
                        nm += 1
                        If Cnt < 5 Then Cnt += 1
                    Next

                    nm = Peak
                Else
                    MinDiff = 99999999.0
                    ' Mirrors the branch above: search right of the peak, then fill points right
                    ' of LE from nm, nm-1, ... with the same fading offset, stopping once nm drops
                    ' below MinWL.
                    For n = Peaknm To MaxWL
                        If Math.Abs(sdata(chan, x, n) - sdata(chan, x, nm)) < MinDiff Then MinDiff = Math.Abs(sdata(chan, x, n) - sdata(chan, x, nm)) : LE = n
                    Next

                    Dim EndValue As Double = sdata(chan, x, LE) - sdata(chan, x, nm)
                    Peak = nm
                    Dim Cnt As Double = 1
                    For n = LE To MaxWL
                        sdata(chan, x, n) = sdata(chan, x, nm) + (5 - Cnt) / 5 * EndValue
                        If (n / 5) = Int(n / 5) Then UpdatePlotSingle(chan, False)
                        nm -= 1
                        If Cnt < 5 Then Cnt += 1
                        If nm < MinWL Then Exit For
                    Next


                    nm = Peak
                End If


                ' Unsmoothed is indexed by wavelength, so LE + 10 must not exceed 2000. The 5-point
                ' average over LE ± 5 reads from this copy, so every point is averaged from
                ' pre-smoothing values. Example: 10, 12, 20, 12, 10 gives 12.8 at the centre.
                Dim Unsmoothed(2000) As Double
                For n = LE - 10 To LE + 10
                    Unsmoothed(n) = sdata(chan, x, n)
                Next
                For n = LE - 5 To LE + 5
                    sdata(chan, x, n) = (Unsmoothed(n - 2) + Unsmoothed(n - 1) + Unsmoothed(n) + Unsmoothed(n + 1) + Unsmoothed(n + 2)) / 5
                    UpdatePlotSingle(chan, False)
                Next
                ' Pauses between levels so each result stays visible.
                Thread.Sleep(200)

                If TMSCurScanOnly.Checked Then Exit For
            Next

            ' Ungrouped channels stop after one pass; grouped ones move to the next member, and
            ' the loop ends when none is left and chan reaches NUM_CHAN.
            If CCL(chan, 2) <= 0 Then Exit Do
            For chan = chan + 1 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then Exit For
            Next
        Loop While chan < NUM_CHAN

        ' The clone replaces SCP, restoring every channel's power.
        SCP = SavedSCP

        UpdatePlot(False, False, False)

    End Sub
    '---------------------------------------------------------------------------------------------
    Public Function PwrToLevel(ByVal Chan As Integer, ByVal Pwr As Double) As Integer

        ' Maps a power percentage to a stored level and sets SCP(Chan) to that level's
        ' representative power: 37 gives level 4 and power 40, 0.2 gives level 12 and power 0.1,
        ' and 0.02 gives level 11 and power 0.01. A power at or below 0.005 matches no branch,
        ' returns 0 and gets power 1. It then redraws the channel and waits 250 ms.
        If Pwr > 95 Then
            PwrToLevel = 10
        ElseIf Pwr > 85 Then
            PwrToLevel = 9
        ElseIf Pwr > 75 Then
            PwrToLevel = 8
        ElseIf Pwr > 65 Then
            PwrToLevel = 7
        ElseIf Pwr > 55 Then
            PwrToLevel = 6
        ElseIf Pwr > 45 Then
            PwrToLevel = 5
        ElseIf Pwr > 35 Then
            PwrToLevel = 4
        ElseIf Pwr > 25 Then
            PwrToLevel = 3
        ElseIf Pwr > 15 Then
            PwrToLevel = 2
        ElseIf Pwr > 5 Then
            PwrToLevel = 1
        ElseIf Pwr > 0.5 Then
            PwrToLevel = 0
        ElseIf Pwr > 0.05 Then
            PwrToLevel = 12
        ElseIf Pwr > 0.005 Then
            PwrToLevel = 11
        End If

        ' Levels 1 to 10 follow the ×10 rule, level 0 shows 1, and 11 and 12 are the two smallest
        ' bands.
        If PwrToLevel = 0 Then
            SCP(Chan) = 1
        ElseIf PwrToLevel <= 10 Then
            SCP(Chan) = PwrToLevel * 10
        ElseIf PwrToLevel = 11 Then
            SCP(Chan) = 0.01
        Else
            SCP(Chan) = 0.1
        End If

        UpdatePlotSingle(Chan, False)
        Thread.Sleep(250)


    End Function
    ''' <summary>
    ''' Replaces the active channel's stored spectra with a BoxN-point moving average, leaving ±10
    ''' nm around the peak unchanged. It does this for each level of each group member and draws the
    ''' result live into Chart1.Series(1).
    ''' </summary>
    Private Sub BoxcarToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles BoxcarToolStripMenuItem.Click

        '-----------------------------------------------------------

        Dim BoxN As Integer = Val(TBBoxCarN.Text)
        ' BoxN is at least 3 and forced odd so the window is centred: 4 becomes 5, two on either
        ' side.
        If BoxN < 3 Then BoxN = 3
        If BoxN / 2 = Math.Truncate(BoxN / 2) Then BoxN += 1
        TBBoxCarN.Text = BoxN
        Thread.Sleep(500)
        CMS.Hide()


        Dim chan As Integer
        Dim grp As Integer

        For chan = 0 To NUM_CHAN - 1
            If SCP(chan) <> 0 Then Exit For
        Next
        Dim Pwr As Double = SCP(chan)
        Dim pchan As Integer = chan
        ' The found channel's power is saved and zeroed; only this channel is restored at the end,
        ' even if the loop starts at another group member.
        SCP(chan) = 0 'turn it off after saving it.

        grp = CCL(chan, 2)
        If grp > 0 Then
            For chan = 0 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then Exit For
            Next
        End If

        Dim nmPeak As Integer = 0
        Dim Peak As Double = 0
        ' The peak is found once, at level 7 of the first channel edited, and is used for every
        ' level and group member.
        For n = MinWL To MaxWL
            If sdata(chan, 7, n) > Peak Then Peak = sdata(chan, 7, n) : nmPeak = n
        Next


        sdataCopy = sdata.Clone
        ' ESCflag is cleared here and tested after every wavelength; when it is set, sdata is
        ' restored from the copy, the saved power is returned and the handler exits.
        ESCflag = False


        ' The default range keeps the whole window n±BoxN/2 between MinWL and MaxWL.
        Dim StartNM As Integer = MinWL + Math.Truncate(BoxN / 2)
        Dim EndNM As Integer = MaxWL - Math.Truncate(BoxN / 2)


        ' When the X axis is zoomed, only the visible range is smoothed, and the zoom is reset on
        ' both axes so the full curve shows.
        If Not Double.IsNaN(Chart1.ChartAreas(0).AxisX.ScaleView.Position) Then
            StartNM = Chart1.ChartAreas(0).AxisX.ScaleView.Position
            EndNM = StartNM + Chart1.ChartAreas(0).AxisX.ScaleView.Size
            Chart1.ChartAreas(0).AxisX.ScaleView.ZoomReset(9999)
            Chart1.ChartAreas(0).AxisY.ScaleView.ZoomReset(9999)
            Chart1.Update()
        End If

        Do
            For x = 0 To NUM_LEVEL - 1


                If TMSCurScanOnly.Checked Then x = PwrToLevel(chan, Pwr)

                ' Uses the same level-to-power mapping as PwrToLevel.
                If x = 0 Then
                    SCP(chan) = 1
                ElseIf x <= 10 Then
                    SCP(chan) = x * 10
                ElseIf x = 11 Then
                    SCP(chan) = 0.01
                Else
                    SCP(chan) = 0.1
                End If

                UpdatePlotSingle(chan, False) : Thread.Sleep(250)


                For n = StartNM To EndNM
                    sdata(chan, x, n) = 0
                    ' Within 10 nm of the peak the original value is kept; elsewhere the point
                    ' gets the mean of BoxN neighbours in the copy, e.g. BoxN 5 at 400 nm averages
                    ' 398 to 402 nm. Reading from sdataCopy keeps smoothed points from feeding
                    ' later ones.
                    If Math.Abs(n - nmPeak) <= 10 Then
                        sdata(chan, x, n) = sdataCopy(chan, x, n)
                    Else

                        For cnt As Integer = -Math.Truncate(BoxN / 2) To Math.Truncate(BoxN / 2)
                            sdata(chan, x, n) += sdataCopy(chan, x, n + cnt)
                        Next
                        sdata(chan, x, n) = sdata(chan, x, n) / BoxN
                    End If

                    ' Non-positive results are plotted as 0, while sdata keeps the computed value.
                    If sdata(chan, x, n) > 0 Then
                        Chart1.Series(1).Points.AddXY(n, sdata(chan, x, n))

                        If n / 5 = Math.Truncate(n / 5) Then
                            Chart1.Update()
                            ' DoEvents every 5 nm lets pending window messages run, so the chart
                            ' repaints during the loop.
                            Application.DoEvents()
                        End If


                    Else
                        Chart1.Series(1).Points.AddXY(n, 0)
                    End If


                    If ESCflag Then sdata = sdataCopy.Clone : SCP(chan) = 0 : SCP(pchan) = Pwr : UpdatePlot(False, False, False) : Exit Sub
                Next n

                UpdatePlotSingle(chan, False)
                ' Each level's channel is switched off again before the next level.
                SCP(chan) = 0
                Thread.Sleep(500)

                If TMSCurScanOnly.Checked Then Exit For

            Next x

            If CCL(chan, 2) <= 0 Then Exit Do
            For chan = chan + 1 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then Exit For
            Next
        Loop While chan < NUM_CHAN


        ' Only the originally found channel gets its power back.
        SCP(pchan) = Pwr


        UpdatePlot(False, False, False)

    End Sub

    ''' <summary>
    ''' Replaces the single point at the cursor wavelength nm with the mean of it and its two
    ''' neighbours from the copy, for every level, or just the current one, of each group member:
    ''' 10, 40, 10 gives 20.
    ''' </summary>
    Private Sub InterpToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles InterpToolStripMenuItem.Click


        Dim chan As Integer
        Dim grp As Integer
        For chan = 0 To NUM_CHAN - 1
            If SCP(chan) <> 0 Then Exit For
        Next

        grp = CCL(chan, 2)
        If grp > 0 Then
            For chan = 0 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then Exit For
            Next
        End If


        sdataCopy = sdata.Clone
        ' Every channel's power is restored at the end, a group's other members too.
        Dim SavedSCP() As Double = CType(SCP.Clone(), Double())

        Do
            For x = 0 To NUM_LEVEL - 1
                ' The level comes from the channel's present power, which PwrToLevel then rounds
                ' to that level's representative value.
                If TMSCurScanOnly.Checked Then x = PwrToLevel(chan, SCP(chan))

                If x = 0 Then
                    SCP(chan) = 1
                ElseIf x <= 10 Then
                    SCP(chan) = x * 10
                ElseIf x = 11 Then
                    SCP(chan) = 0.01
                Else
                    SCP(chan) = 0.1
                End If

                UpdatePlot(False, False, False) : Thread.Sleep(250)


                ' Reading from sdataCopy means the three inputs are the values from before this
                ' edit.
                sdata(chan, x, nm) = (sdataCopy(chan, x, nm - 1) + sdataCopy(chan, x, nm) + sdataCopy(chan, x, nm + 1)) / 3
                UpdatePlot(False, False, False) : Thread.Sleep(500)

                If TMSCurScanOnly.Checked Then Exit For
            Next x

            If CCL(chan, 2) <= 0 Then Exit Do
            For chan = chan + 1 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then Exit For
            Next
        Loop While chan < NUM_CHAN

        SCP = SavedSCP

        UpdatePlot(False, False, False)

    End Sub

    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles UndoToolStripMenuItem.Click

        ' sdataCopy holds the state before the most recent Mirror, Boxcar or Interp, so only that
        ' last edit is undone; undoing again reapplies the same copy.
        sdata = sdataCopy.Clone
        UpdatePlot(False, False, False)

    End Sub

End Class
