' Scales a stored channel-power snapshot to a requested level in one of three modes (spectral sum,
' lux, or peak channel), checks channel limits and writes the result through SetSCP. The same code
' handles preset recall, delete and store, and the command/response helpers they share. It also
' covers form layout, the chart's wavelength-range overlay and the illuminant-weighted target
' spectrum upload. Shared state runs through SCPSnapshot (filled by TakeSnapShot and read by
' OUTC), the TBI status line, the UN unit counter and the Dont flag, which mutes most handlers.
' Commands for several units go to units NumUN down to 2 (or 1) via PreMakeItSo, and then unit 1
' via MakeItSo or a plain Send.
Option Explicit On
Imports System.IO.Ports
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' OUTC works on a copy of SCPSnapshot in LSQ_pwr, so the snapshot stays the reference for
    ''' later calls. Uni selects the mode: 0 targets a spectral sum, 1 targets lux, 2 targets the
    ''' highest channel. Whenever color_correct returns True the sub exits before the limit checks,
    ''' and SCP is left unwritten.
    ''' </summary>
    Sub OUTC(ByVal PowerLevel As Double, ByVal Uni As Integer, Optional ByVal NoC As Boolean = False)
        TBI.Text = ""
        ' An all-zero snapshot has no shape to scale, so it goes straight to the "OSP is zero"
        ' message.
        If SCPSnapshot.Max = 0 Then GoTo endp
        Dim XYZCalc(2) As Double
        Dim XYZtarget(2) As Double
        Array.Copy(SCPSnapshot, LSQ_pwr, NUM_CHAN)
        Select Case Uni
            Case 0 'TC
                'Note: Color correct for current spectrum, not absolute
                'Note: PowerLevel is in mW/m^2/nm; convert to uW/cm^2/nm 
                Dim spec() = GenSpectrum(LSQ_pwr, False)
                If spec.Sum = 0 Then GoTo endp
                ' Example: PowerLevel 50 and a spectrum sum of 200 give SpecInt 0.25, so every
                ' channel is quartered.
                Dim SpecInt As Double = PowerLevel / spec.Sum '/m^2 --> 1/cm^2
                For i = 0 To (NUM_CHAN - 1)
                    LSQ_pwr(i) = LSQ_pwr(i) * SpecInt
                Next
                ' InterpSDP is given each channel's power, so a scaled power list need not give an
                ' exactly scaled spectrum; a second pass with the new sum corrects the remainder.
                spec = GenSpectrum(LSQ_pwr, False)
                For i = 0 To (NUM_CHAN - 1)
                    LSQ_pwr(i) = LSQ_pwr(i) * (PowerLevel / spec.Sum)
                Next
                ' The target XYZ comes from the unscaled snapshot and is scaled by the first-pass
                ' factor only. It therefore keeps the snapshot's colour at the new intensity.
                pwrlist_to_XYZ(SCPSnapshot, XYZtarget)
                XYZtarget(0) *= SpecInt
                XYZtarget(1) *= SpecInt
                XYZtarget(2) *= SpecInt
                If color_correct(LSQ_pwr, XYZtarget) Then Exit Sub
                ' After a color_correct attempt that returned False, the sum is normalised to
                ' PowerLevel again and correction is tried once more.
                spec = GenSpectrum(LSQ_pwr, False)
                If spec.Max = 0 Then GoTo endp
                For i = 0 To (NUM_CHAN - 1)
                    LSQ_pwr(i) = LSQ_pwr(i) * (PowerLevel / spec.Sum)
                Next
                If color_correct(LSQ_pwr, XYZtarget) Then Exit Sub
            Case 1 'LU
                Dim lux As Double = calc_lux(GenSpectrum(LSQ_pwr, False))
                ' A zero or negative lux would make the division below meaningless, so it is
                ' reported as a zero output.
                If lux <= 0 Then GoTo endp
                For i = 0 To (NUM_CHAN - 1)
                    ' Example: PowerLevel 300 and a computed lux of 150 double every channel; the
                    ' second pass again absorbs any non-proportional response.
                    LSQ_pwr(i) = LSQ_pwr(i) * (PowerLevel / lux)
                Next
                lux = calc_lux(GenSpectrum(LSQ_pwr, False))
                For i = 0 To (NUM_CHAN - 1)
                    LSQ_pwr(i) = LSQ_pwr(i) * (PowerLevel / lux)
                Next
                ' With NoC, an unreachable peak is pulled down so the highest channel becomes
                ' 99.99, keeping channel ratios but giving up the exact lux. Example: a max of 120
                ' gives MI ≈ 0.833.
                If NoC AndAlso LSQ_pwr.Max > 100 Then
                    Dim MI As Double
                    MI = 99.99 / LSQ_pwr.Max
                    For i = 0 To (NUM_CHAN - 1)
                        LSQ_pwr(i) = LSQ_pwr(i) * MI
                    Next
                End If
                If Not NoC Then
                    pwrlist_to_XYZ(SCPSnapshot, XYZtarget)
                    pwrlist_to_XYZ(LSQ_pwr, XYZCalc)
                    ' The target is rescaled so its Y matches the scaled list's Y. Colour
                    ' correction then aims at the snapshot's chromaticity without changing
                    ' brightness.
                    Dim DY As Double = XYZCalc(1) / XYZtarget(1)
                    For i = 0 To 2
                        XYZtarget(i) = XYZtarget(i) * DY
                    Next
                    If color_correct(LSQ_pwr, XYZtarget) Then Exit Sub
                End If
            Case 2 'AB
                For i = 0 To (NUM_CHAN - 1)
                    ' The ratio is fixed from the snapshot, so the brightest channel lands exactly
                    ' on PowerLevel. Example: max 40 and PowerLevel 80 double all channels.
                    LSQ_pwr(i) = LSQ_pwr(i) * (PowerLevel / SCPSnapshot.Max)
                Next

                pwrlist_to_XYZ(SCPSnapshot, XYZtarget)
                pwrlist_to_XYZ(LSQ_pwr, XYZCalc)
                Dim DY As Double = XYZCalc(1) / XYZtarget(1)
                For i = 0 To 2
                    XYZtarget(i) = XYZtarget(i) * DY
                Next
                If color_correct(LSQ_pwr, XYZtarget) Then Exit Sub
        End Select
        ' The hard ceiling of 100 is checked before the SLM soft limit, so an over-100 list always
        ' reports ?06. Only a list passing both checks reaches SCP.
        If LSQ_pwr.Max > 100 Then
            BlinkTBI("?06 - channel power unreachable", True)
            Exit Sub
        ElseIf LSQ_pwr.Max > SLM Then
            BlinkTBI("?10 - channel power SLM soft limit", True)
            Exit Sub
        End If
        Array.Copy(LSQ_pwr, SCP, NUM_CHAN)
        SetSCP()
        Exit Sub
' Shared exit for the empty-spectrum, zero-lux and zero-snapshot cases above.
endp:
        BlinkTBI("?16 - OSP is zero", True)
    End Sub

    ''' <summary>
    ''' GenSpectrum builds a wavelength-indexed spectrum (slots 0 to 2000) by adding InterpSDP for
    ''' each channel over MinWL to MaxWL. A channel counts only if its SBCH entry exists and its
    ''' power is at least MinPwr. AllowWimpy lowers that threshold to 1.
    ''' </summary>
    Public Function GenSpectrum(ByRef PwrList() As Double, Optional ByVal AllowWimpy As Boolean = False) As Double()
        Dim MP As Double
        If AllowWimpy Then MP = 1 Else MP = MinPwr
        Dim Spec(2000) As Double
        For i As Integer = 0 To (NUM_CHAN - 1)
            If Not SBCH(i) Is Nothing And PwrList(i) >= MP Then
                For n As Integer = MinWL To MaxWL
                    Spec(n) += InterpSDP(i, PwrList(i), n, False)
                Next
            End If
        Next
        Return Spec
    End Function

    ''' <summary>
    ''' calc_lux weights the spectrum with column 1 of TriStim2Degree, whose rows start at WLL, then
    ''' scales by Flum. When CTY is "F" there is an extra division by 10000.
    ''' </summary>
    Public Function calc_lux(ByRef Spectrum() As Double) As Double
        Dim Lum As Double = 0
        For i = WLL To WLH
            Lum += TriStim2Degree(i - WLL, 1) * Spectrum(i)
        Next
        If CTY <> "F" Then
            Return Lum * Flum
        Else
            Return Lum * Flum / 10000
        End If
    End Function

    Private Sub CBAllChan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBAllChan.CheckedChanged
        If Dont Then Exit Sub
        UpdatePlot(False, False, False)
    End Sub

    Private Sub Form1_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        ' FormLeft = -1 skips both saving and layout, as does Dont.
        If FormLeft = -1 Or Dont Then Exit Sub
        SaveStuff()
        Chart1.Width = ClientSize.Width - ChartWidthDelta
        Chart1.Height = ClientSize.Height * ChartHeightRatio
        ' Each gap between stacked controls is measured before the upper one moves, so the lower
        ' one keeps the same spacing.
        Dim TabDist As Integer = RBRel.Top - RBAbs.Top
        RBAbs.Top = ClientSize.Height - RBYDelta
        RBRel.Top = RBAbs.Top + TabDist
        BAllOff.Top = ClientSize.Height - BAllOffYDelta
        TabDist = CBAllChan.Top - CBAutoScale.Top
        CBAutoScale.Top = Chart1.ClientSize.Height - CBYDelta
        CBAllChan.Top = CBAutoScale.Top + TabDist
        NUDPlotStartWL.Top = Chart1.Height - PlotWLYofs
        NUDPlotEndWL.Top = NUDPlotStartWL.Top
        NUDPlotEndWL.Left = Chart1.Width - PlotEndWLXofs
        TBI.Width = Chart1.Width
        ' The sliders share the chart width in SBCHOrder order. Example: width 800 with 8 sliders
        ' gives 100 px slots, each slider 98 px wide with a 2 px gap.
        Dim SBW As Double = Chart1.Width / NumSBCH
        Dim SBH As Integer = ClientSize.Height - (Chart1.Location.Y + Chart1.Height)
        Dim SBL As Double = Chart1.Left
        For i = 0 To (NumSBCH - 1)
            SBCH(SBCHOrder(i)).Height = SBH
            SBCH(SBCHOrder(i)).Width = SBW - 2
            SBCH(SBCHOrder(i)).Top = Chart1.Location.Y + Chart1.Height + 2
            SBCH(SBCHOrder(i)).Left = SBL
            SBL += SBW
        Next
        SBLevel.Height = Chart1.Height
    End Sub

    Private Sub Form1_Move(sender As Object, e As System.EventArgs) Handles MyBase.Move
        If FormLeft = -1 Or Dont Then Exit Sub
        SaveStuff()
    End Sub

    ''' <summary>
    ''' Recalls a preset on every unit. Units NumUN down to 2 each get "PRE n" and must return a
    ''' second "Ok". Unit 1 then goes through MakeItSo, which refreshes the display, and the result
    ''' becomes the new snapshot.
    ''' </summary>
    Private Sub CMBPreset_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CMBPreset.SelectedIndexChanged
        If Sim Then Exit Sub
        If CMBPreset.SelectedIndex = -1 Or Dont Then Exit Sub
        TBI.Text = ""
        UN = NumUN
        While UN >= 2
            ' Spaces become commas so Val stops after the leading number. Example: "12 Warm"
            ' becomes "12,Warm" and yields 12.
            If Not PreMakeItSo("PRE " & Val(CMBPreset.SelectedItem.ToString.Trim.Replace(" ", ",")), True, UN, 500) Then Exit Sub
            Try
                Dim Result As String = Receive(True, "Ok")
                BlinkTBI(Result, False)
                If Result <> "Ok" Then Exit Sub
            Catch ex As Exception
                BlinkTBI(ex.Message, True)
                ' After a failed reply, the device state is read back so the display matches
                ' whatever the units now hold.
                Try
                    GetSCP()
                    UpdateInfo(False)
                    UpdatePlot(False, False, False)
                Catch ex2 As Exception
                    BlinkTBI(ex2.Message, True)
                End Try
                Exit Sub
            End Try
            UN -= 1
        End While
        If MakeItSo("PRE " & Val(CMBPreset.SelectedItem.ToString.Trim.Replace(" ", ",")), True, False, 500, 1) Then
            TakeSnapShot()
        End If
    End Sub

    Private Sub CMBPreset_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CMBPreset.KeyDown
        ' Every key is marked handled, so the combo box cannot be edited by typing; only Delete
        ' acts.
        e.Handled = True
        If Sim Then Exit Sub
        If e.KeyCode = Keys.Delete Then
            If CMBPreset.SelectedIndex = -1 Then Exit Sub
            TBI.Text = ""
            UN = NumUN
            ' Unlike recall, delete sends "DPR n" to all units down to 1 through PreMakeItSo, then
            ' reloads the preset list.
            While UN >= 1
                If Not PreMakeItSo("DPR " & Val(CMBPreset.SelectedItem.ToString.Trim.Replace(" ", ",")), True, UN, 500) Then Exit Sub
                UN -= 1
            End While
            Try
                GetPresets(-1)
            Catch
                'Do nothing
            End Try
        End If
    End Sub

    Private Sub BStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BStore.Click
        If Sim Then Exit Sub
        BStore.BackColor = Color.PaleTurquoise
        ' Slots 0 to 95 are indexed by each existing item's leading number. Slots without a preset
        ' appear in the dialog as the bare number.
        Dim Prelist(95) As String
        For Each olditem As Object In CMBPreset.Items
            Dim olditems As String = olditem.ToString
            Prelist(Val(olditems.Trim.Replace(" ", ","))) = olditems
        Next

        PresetDialog.CMBPreset.Items.Clear()
        For i = 0 To 95
            If Prelist(i) <> "" Then
                PresetDialog.CMBPreset.Items.Add(Prelist(i))
            Else
                PresetDialog.CMBPreset.Items.Add(i.ToString)
            End If
        Next

        If PresetDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If PresetDialog.CMBPreset.SelectedIndex = -1 Then
                MsgBox("I don't know where to store your preset, please select one first (#0 - 95).", , "Store Preset")
            Else
                ' The stored text is "number description"; the same leading-number parse is reused
                ' when GetPresets is called afterwards.
                Dim PREString As String = Val(PresetDialog.CMBPreset.SelectedItem.ToString.Trim.Replace(" ", ",")) & " " & PresetDialog.TBDescription.Text

                TBI.Text = ""
                UN = NumUN
                While UN >= 1
                    ' On failure the button colour is restored before leaving, because the normal
                    ' restore at the end would be skipped.
                    If Not PreMakeItSo("SPR " & PREString, True, UN, 500) Then BStore.BackColor = Color.AliceBlue : Exit Sub
                    UN -= 1
                End While
                Try
                    GetPresets(Val(PREString.Replace(" ", ",")))
                Catch ex As Exception
                    TBI.Text = ""
                    BlinkTBI(ex.Message, True)
                End Try
            End If
        End If
        BStore.BackColor = Color.AliceBlue
    End Sub

    ''' <summary>
    ''' MakeItSo prefixes "n/" for units above 1 and expects "n\Ok", then a plain "Ok".
    ''' CommandString is ByRef, so the caller's variable ends up holding the last reply. Unless
    ''' DontUpdate is set, success re-reads SCP and refreshes the plot and info.
    ''' </summary>
    Function MakeItSo(ByRef CommandString As String, Optional ByVal PartOfASequence As Boolean = False, Optional ByVal DontUpdate As Boolean = False, Optional ByVal ReadTimeout As Integer = 500, Optional ByVal Unit As Integer = 1) As Boolean
        Dim UnitStr As String = ""
        Dim UnitNakedSuccessStr As String = ""
        If Unit > 1 Then UnitStr = Unit & "/" : UnitNakedSuccessStr = Unit & "\"
        CommandString = UnitStr & CommandString
        If PartOfASequence Then TBI.Text &= " " & CommandString Else TBI.Text = CommandString
        Try
            Send(CommandString)
            SP.ReadTimeout = ReadTimeout
            CommandString = Receive(False, UnitNakedSuccessStr & "Ok")
            BlinkTBI(CommandString, False)
            If CommandString <> UnitNakedSuccessStr & "Ok" Then Return False
            If Unit > 1 Then CommandString = Receive(True, "Ok") : BlinkTBI(CommandString, False) : If CommandString <> "Ok" Then Return False
            If Not DontUpdate Then GetSCP() : UpdatePlot(False, False, False) : UpdateInfo(False)
            Return True
        Catch ex As Exception
            BlinkTBI(ex.Message, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' PreMakeItSo uses the same prefixing and first "Ok" check, but waits for a second "Ok" only
    ''' when the command contains "SCP". It never refreshes the display, which is why the recall
    ''' handler reads its own second reply.
    ''' </summary>
    Function PreMakeItSo(ByRef CommandString As String, Optional ByVal PartOfASequence As Boolean = False, Optional ByVal Unit As Integer = 1, Optional ByVal ReadTimeout As Integer = 500) As Boolean
        SP.ReadTimeout = ReadTimeout
        Dim UnitStr As String = ""
        Dim UnitNakedSuccessStr As String = ""
        If Unit > 1 Then UnitStr = Unit & "/" : UnitNakedSuccessStr = Unit & "\"
        CommandString = UnitStr & CommandString
        If PartOfASequence Then TBI.Text &= " " & CommandString Else TBI.Text = CommandString
        Dim Result As String
        Try
            Send(CommandString)
            Result = Receive(False, UnitNakedSuccessStr & "Ok")
            BlinkTBI(Result, False)
            If Result <> UnitNakedSuccessStr & "Ok" Then Return False
            ' InStr returns a position, so any nonzero match counts as True.
            If InStr(CommandString, "SCP") Then
                Result = Receive(True, "Ok")
                BlinkTBI(Result, False)
                Return Result = "Ok"
            Else
                Return True
            End If
        Catch ex As Exception
            BlinkTBI(ex.Message, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FetchSetting returns the numeric value of the reply. A reply containing "?" or any exception
    ''' gives -1. SimResponse is handed to Receive as the expected reply.
    ''' </summary>
    Function FetchSetting(ByRef CommandString As String, Optional ByRef SimResponse As String = "-1") As Double
        'Aside from the unit number (if applicable), the board always sends back the same command (5,2,NOC;)
        TBI.Text &= " " & CommandString
        Try
            Send(CommandString)
            CommandString = Receive(False, SimResponse)
            BlinkTBI(CommandString, False)
            If InStr(CommandString, "?") = 0 Then Return Val(CommandString) Else Return -1
        Catch ex As Exception
            BlinkTBI(ex.Message, True)
            Return -1
        End Try
    End Function

    Sub TakeSnapShot()
        ' OUTC scales from this copy, so a new snapshot must be taken after any change that should
        ' become the scaling reference.
        Array.Copy(SCP, SCPSnapshot, NUM_CHAN)
    End Sub

    Private Sub NUDStartWL_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NUDStartWL.ValueChanged, NUDEndWL.ValueChanged
        If Dont Then Exit Sub
        Chart1.Refresh()
        UpdateInfo(False)
    End Sub

    Private Sub Chart1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Chart1.Paint
        If Dont Or Not TSPEnabled.Checked Then Exit Sub
        Dim P As New Pen(Color.DarkBlue, 3)
        P.DashStyle = Drawing2D.DashStyle.Dash
        Dim G As Graphics = e.Graphics
        ' The plot-corner pixel positions are stored even when the markers below are skipped.
        PlotULX = Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(Chart1.ChartAreas(0).AxisX.Minimum)
        PlotULY = Chart1.ChartAreas(0).AxisY.ValueToPixelPosition(Chart1.ChartAreas(0).AxisY.Maximum)
        PlotLRX = Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(Chart1.ChartAreas(0).AxisX.Maximum)
        PlotLRY = Chart1.ChartAreas(0).AxisY.ValueToPixelPosition(Chart1.ChartAreas(0).AxisY.Minimum)
        ' The start marker is drawn only inside the plotted range, and the end marker only if the
        ' start one was drawn.
        If NUDStartWL.Value < NUDPlotStartWL.Value Or NUDStartWL.Value > NUDPlotEndWL.Value Then Exit Sub
        Dim WLPix As Integer = Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(CDbl(NUDStartWL.Value))
        ' The start bracket's ticks point right (+10 px) and the end bracket's point left, so the
        ' pair frames the selected range.
        G.DrawLine(P, WLPix, PlotULY + 5, WLPix + 10, PlotULY + 5)
        G.DrawLine(P, WLPix, PlotLRY - 5, WLPix + 10, PlotLRY - 5)
        G.DrawLine(P, WLPix, PlotULY + 4, WLPix, PlotLRY - 3)
        If NUDEndWL.Value > NUDPlotEndWL.Value Then Exit Sub
        WLPix = Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(CDbl(NUDEndWL.Value))
        G.DrawLine(P, WLPix, PlotULY + 5, WLPix - 10, PlotULY + 5)
        G.DrawLine(P, WLPix, PlotLRY - 5, WLPix - 10, PlotLRY - 5)
        G.DrawLine(P, WLPix, PlotULY + 4, WLPix, PlotLRY - 3)
    End Sub

    Private Sub RBAbs_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RBAbs.CheckedChanged
        SetRelMax()
        SetScrollbars()
    End Sub

    Sub SBCH_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        SetRelMax()
        ' This flag records that a slider drag is in progress.
        SBCHMouseIsDown = True
    End Sub

    Sub SBCH_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        SBCHMouseIsDown = False
        SetRelMax()
        ' In relative mode the scrollbars are rebuilt after a drag, since SetRelMax may have
        ' changed the scale.
        If RBRel.Checked Then SetScrollbars()
    End Sub

    Private Sub ToolTip1_Draw(sender As System.Object, e As System.Windows.Forms.DrawToolTipEventArgs) Handles ToolTip1.Draw
        e.DrawBackground()
        e.DrawBorder()
        ' The tooltip is owner-drawn so its text is centred both ways.
        e.DrawText(TextFormatFlags.HorizontalCenter Or TextFormatFlags.TextBoxControl Or
        TextFormatFlags.VerticalCenter)
    End Sub

    Private Sub TSPEnabled_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TSPEnabled.CheckedChanged
        If Dont Then Exit Sub
        ' The target-spectrum panel and the CIE picture swap visibility; the mouse-position text
        ' box is hidden in both states.
        If TSPEnabled.Checked Then GBTargetSpectrum.Visible = True : PBCIE.Visible = False : TBCIExyMouseMove.Visible = False Else GBTargetSpectrum.Visible = False : PBCIE.Visible = True : TBCIExyMouseMove.Visible = False
        UpdatePlot(False, False, False)
        UpdateInfo(False)
    End Sub

    Private Sub SpectralTargetToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SpectralTargetToolStripMenuItem.Click
        TSPEnabled.Checked = True
    End Sub

    Private Sub CMBIllum_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CMBIllum.SelectedIndexChanged
        If Dont Then
            Exit Sub
        End If
        If CMBIllum.SelectedIndex <> -1 Then
            ' "none/Illuminant E" gives a flat weight of 1 from 0 to MaxWL.
            If CMBIllum.SelectedItem = "none/Illuminant E" Then
                For i = 0 To MaxWL
                    Illuminant(i) = 1
                Next
            Else
                For i = 0 To Illuminant.GetUpperBound(0)
                    Illuminant(i) = 0
                Next
                ' Column 0 of CIEIllum holds wavelengths, so the illuminant for list index k is
                ' read from column k + 1.
                Dim K As Integer = CMBIllum.SelectedIndex + 1
                For i = 0 To CIEIllum.GetUpperBound(0)
                    Illuminant(CIEIllum(i, 0)) = CIEIllum(i, K)
                    If i <> 0 Then
                        ' Linear interpolation fills the wavelengths between table rows. Example:
                        ' 50 at 380 and 60 at 385 give 54 at 382.
                        For m As Double = CIEIllum(i - 1, 0) + 1 To CIEIllum(i, 0) - 1
                            Illuminant(m) = (CIEIllum(i - 1, K) + (CIEIllum(i, K) - CIEIllum(i - 1, K)) * ((m - CIEIllum(i - 1, 0)) / (CIEIllum(i, 0) - CIEIllum(i - 1, 0))))
                        Next
                    End If
                Next
                ' The weights are normalised so the peak becomes 1.
                Dim NF As Double = 1 / Illuminant.Max
                For i = 0 To MaxWL
                    Illuminant(i) *= NF
                Next
            End If
        Else
            For i = 0 To MaxWL
                Illuminant(i) = 1
            Next
        End If
        UpdateTSP()
    End Sub

    Sub UpdateTSP()
        If Dont Then Exit Sub
        ' Checking the box raises TSPEnabled_CheckedChanged, which does its own plot and info
        ' refresh.
        If TSPEnabled.Checked Then UpdatePlot(False, False, False) Else TSPEnabled.Checked = True
        ' The target is uploaded only with a single unit: first the wavelength range, then "STM
        ' 0", then the TSP values.
        If NumUN = 1 Then
            PreMakeItSo("WLR " & MinWL & " " & MaxWL, , 1)
            PreMakeItSo("STM 0", True, 1)
            Dim MO As String = "TSP "
            For i = MinWL To MaxWL - 1
                ' Invariant culture keeps "." as the decimal mark on any locale, so the comma
                ' stays an unambiguous separator. The last value is appended without a trailing
                ' comma, e.g. MinWL 380 and MaxWL 382 send "TSP a,b,c".
                MO &= Convert.ToSingle(TSP(i)).ToString(Globalization.CultureInfo.InvariantCulture) & ","
            Next
            ' The values are not echoed in TBI: the status line would hold the whole spectrum, and a
            ' text box takes seconds to lay out a line of thousands of characters under Mono.
            TBI.Text &= " TSP"
            Try
                Send(MO & Convert.ToSingle(TSP(MaxWL)).ToString(Globalization.CultureInfo.InvariantCulture))
                BlinkTBI(Receive(False, "Ok"), False)
            Catch ex As Exception
                BlinkTBI(ex.Message, True)
            End Try
        End If
        UpdateInfo(False)
    End Sub

End Class
