' Edits the spectral calibration tables in sdata, which are indexed by channel, level and
' wavelength. It sends those tables to the instrument over the serial port SP through Send,
' Receive and ReceiveOK. Both save paths begin with the "*=42" exchange and a "wlr" wavelength
' range, then send each level followed by "put", and finish each channel with "ssd". The zeroing
' tools act on the wavelength stored in nm by a right click on the chart. They take a copy of
' sdata in sdataCopy before changing anything. Demo mode drives channel powers in SCP through
' SetSCP, paced by WannaAbort, which pumps the message loop and stops on ESCflag or a hidden
' DemoWin.
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Implement using arrays for now

    ' Application Layer

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        ' Saves only the selected channel, or every member of its group, in the "stm1" mode;
        ' unlike the other save menu, each value goes out as its own Send.
        TBI.Text = "Saving spectral data..."
        TBI.Update()
        Send("*=42")
        Receive(False, "Ok")
        Send("wlr" & MinWL & " " & MaxWL)
        ReceiveOK()
        Send("stm1")
        ReceiveOK()
        ' One-second reads for the many short replies that follow; the timeout stays set after the
        ' method returns.
        SP.ReadTimeout = 1000
        Dim chan As Integer
        ' The selected channel is the first one with a nonzero power in SCP.
        For chan = 0 To NUM_CHAN - 1
            If SCP(chan) <> 0 Then
                Exit For
            End If
        Next
        ' A positive CCL(chan, 2) marks a group, so chan is rewound to the group's lowest index;
        ' if group 3 holds channels 4 and 9 and channel 9 is selected, the save covers 4 and then
        ' 9.
        Dim grp As Integer = CCL(chan, 2)
        If grp > 0 Then
            For chan = 0 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then
                    Exit For
                End If
            Next
        End If
        ' Each pass stores one channel; for a grouped channel the inner For looks for the next
        ' member, and leaves chan at NUM_CHAN when none is left, which ends the Loop While.
        Do
            Dim level As Integer
            For level = 0 To NUM_LEVEL - 1
                ' "tsp&" must be acknowledged before MaxWL - MinWL + 1 values follow;
                ' InvariantCulture keeps the decimal point as "." whatever the PC's locale.
                Send("tsp&")
                Receive(True, "Ok")
                Dim wl As Integer
                For wl = MinWL To MaxWL
                    Send(Convert.ToSingle(sdata(chan, level, wl)).ToString(Globalization.CultureInfo.InvariantCulture))
                Next
                ' A missing Ok after the values ends the whole save with a message box; levels and
                ' channels already stored stay on the device.
                If Receive(True, "Ok") <> "Ok" Then
                    MsgBox("no Ok")
                    Exit Sub
                End If
                ' The channel number is 1-based and the level 0-based, so channel index 0, level 3
                ' gives "put1 3".
                Send("put" & chan + 1 & " " & level)
                ReceiveOK()
            Next
            Send("ssd" & chan + 1)
            ReceiveOK()
            TBI.Text = "Updated spectral data for channel " & chan + 1 & " has been saved to the RS-7."
            TBI.Update()
            ' An ungrouped channel (CCL <= 0) is stored once and the loop ends.
            If CCL(chan, 2) <= 0 Then
                Exit Do
            End If
            For chan = chan + 1 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then
                    Exit For
                End If
            Next
        Loop While chan < NUM_CHAN
    End Sub

    ''' <summary>
    ''' Choosing a file stores its name in SimFilename and moves the port selector to Offline; the
    ''' port name is read first, because the selection changes below.
    ''' </summary>
    Private Sub LoadSpectralCalibrationFileToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles LoadSpectralCalibrationFileToolStripMenuItem.Click
        If OFDSpecData.ShowDialog() = DialogResult.OK Then
            SimFilename = OFDSpecData.FileName
            Dim portName As String = CStr(CMBCOMPort.SelectedItem)
            ' Clearing the index first makes selecting Offline a change of selection even when
            ' Offline was already shown.
            CMBCOMPort.SelectedIndex = -1
            CMBCOMPort.SelectedItem = "Offline"
            ' The port is opened again only if one was chosen; Offline goes on simulating the file.
            If portName <> "Offline" AndAlso portName <> "" Then
                SP.PortName = portName
                SP.Open()
                Sim = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves every channel whose LIN is nonzero, all levels, each level packed into one "tsp" line
    ''' in the "stm0" mode.
    ''' </summary>
    Private Sub SaveSpectralCalibrationToRS7ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles SaveSpectralCalibrationToRS7ToolStripMenuItem.Click
        ' Shows the port, baud rate and open state before the transfer starts.
        MsgBox(SP.PortName & " " & SP.BaudRate & " baud " & SP.IsOpen)
        SP.ReadTimeout = 1000
        Send("*=42")
        Receive(False, "Ok")
        Send("wlr" & MinWL & " " & MaxWL)
        ReceiveOK()
        Send("stm0")
        ReceiveOK()
        Dim chan As Integer
        For chan = 0 To NUM_CHAN - 1
            If LIN(chan) <> 0 Then
                Dim level As Integer
                For level = 0 To NUM_LEVEL - 1
                    TBI.Text = "Saving CHAN " & chan + 1 & " LEVEL " & level
                    TBI.Update()
                    Dim cmd As String = "tsp"
                    Dim wl As Integer
                    ' The loop stops one short of MaxWL, and the last value is appended without a
                    ' comma; with MinWL 380 and MaxWL 382 the line is "tsp" plus three values
                    ' joined by two commas.
                    For wl = MinWL To MaxWL - 1
                        cmd = cmd & Convert.ToSingle(sdata(chan, level, wl)).ToString(Globalization.CultureInfo.InvariantCulture) & ","
                    Next
                    cmd &= Convert.ToSingle(sdata(chan, level, MaxWL)).ToString(Globalization.CultureInfo.InvariantCulture)
                    Send(cmd)
                    ' Waits 750 ms after each packed line; any exception from reading its reply is
                    ' discarded, so "put" is always sent next.
                    Thread.Sleep(750)
                    Try
                        ReceiveOK()
                    Catch ex As Exception
                    End Try
                    Send("put" & chan + 1 & " " & level)
                    ReceiveOK()
                Next
                Send("ssd" & chan + 1)
                ReceiveOK()
            End If
        Next
        TBI.Text = "All Spectral Data Saved"
    End Sub

    Private Sub CBLog_CheckedChanged(sender As Object, e As System.EventArgs) Handles CBLog.CheckedChanged
        ' Redraws the plot when the log checkbox changes.
        UpdatePlot(False, False, False)
    End Sub

    Private Sub CBCon_CheckedChanged(sender As Object, e As System.EventArgs) Handles CBCon.CheckedChanged
        ' The log window's visibility follows the checkbox.
        If CBCon.Checked Then
            LogForm.Show()
        Else
            LogForm.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Zeroes wavelength indexes 1 through nm for the selected channel or its whole group, on every
    ''' level or, with TMSCurScanOnly checked, only the level matching the current power.
    ''' </summary>
    Private Sub ZeroLeftTSMI_Click(sender As Object, e As System.EventArgs) Handles ZeroLeftTSMI.Click
        Dim chan As Integer
        For chan = 0 To NUM_CHAN - 1
            If SCP(chan) <> 0 Then
                Exit For
            End If
        Next
        ' curLevel is worked out from the selected channel's power before chan is rewound to the
        ' start of its group.
        Dim curLevel As Integer = PwrToLevel(chan, SCP(chan))
        Dim grp As Integer = CCL(chan, 2)
        If grp > 0 Then
            For chan = 0 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then
                    Exit For
                End If
            Next
        End If
        ' Copies all of sdata into sdataCopy before anything is zeroed; Double elements are
        ' values, so the clone is a full copy.
        sdataCopy = CType(sdata.Clone(), Double(,,))
        Do
            Dim level As Integer
            For level = 0 To NUM_LEVEL - 1
                ' With current-scan-only checked, the level loop variable is forced to curLevel
                ' and the loop exits after that one pass.
                If TMSCurScanOnly.Checked Then
                    level = curLevel
                End If
                Dim wl As Integer
                For wl = 1 To nm
                    sdata(chan, level, wl) = 0
                Next
                If TMSCurScanOnly.Checked Then
                    Exit For
                End If
            Next
            If CCL(chan, 2) <= 0 Then
                Exit Do
            End If
            For chan = chan + 1 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then
                    Exit For
                End If
            Next
        Loop While chan < NUM_CHAN
        UpdatePlot(False, False, False)
    End Sub

    ''' <summary>
    ''' Mirror of the left-zeroing handler: it zeroes from nm up to the last wavelength index, so
    ''' index nm is cleared by both tools.
    ''' </summary>
    Private Sub ZeroRightTSMI_Click(sender As Object, e As System.EventArgs) Handles ZeroRightTSMI.Click
        Dim chan As Integer
        For chan = 0 To NUM_CHAN - 1
            If SCP(chan) <> 0 Then
                Exit For
            End If
        Next
        Dim curLevel As Integer = PwrToLevel(chan, SCP(chan))
        Dim grp As Integer = CCL(chan, 2)
        If grp > 0 Then
            For chan = 0 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then
                    Exit For
                End If
            Next
        End If
        sdataCopy = CType(sdata.Clone(), Double(,,))
        Do
            Dim level As Integer
            For level = 0 To NUM_LEVEL - 1
                If TMSCurScanOnly.Checked Then
                    level = curLevel
                End If
                Dim wl As Integer
                For wl = nm To sdata.GetUpperBound(2)
                    sdata(chan, level, wl) = 0
                Next
                If TMSCurScanOnly.Checked Then
                    Exit For
                End If
            Next
            If CCL(chan, 2) <= 0 Then
                Exit Do
            End If
            For chan = chan + 1 To NUM_CHAN - 1
                If CCL(chan, 2) = grp Then
                    Exit For
                End If
            Next
        Loop While chan < NUM_CHAN
        UpdatePlot(False, False, False)
    End Sub

    ''' <summary>
    ''' Fills pwrlist so that only chan0 carries power, for computing one channel's spectrum alone.
    ''' </summary>
    Public Sub SetSinglePwr(chan0 As Integer, ByRef pwrlist As Double(), pwr As Double)
        Dim i As Integer
        For i = 0 To NUM_CHAN - 1
            pwrlist(i) = 0
        Next
        pwrlist(chan0) = pwr
    End Sub

    ''' <summary>
    ''' Pumps the message loop in 20 ms steps until Delayms runs out, and returns True as soon as
    ''' Escape was pressed or the demo window is hidden. The body always runs at least once, so an
    ''' abort is checked even with no delay left.
    ''' </summary>
    Public Function WannaAbort(Optional Delayms As Integer = 0, Optional AtLeast As Boolean = False) As Boolean
        ' With AtLeast, the time since the previous return is deducted, so the pause is measured
        ' from the last call; ticks are 100 ns, hence the division by 10000. Asked for 200 ms
        ' after 150 have passed, it sleeps three 20 ms steps (50, 30, 10) for 60 ms.
        If AtLeast Then
            If LastTicks = 0 Then
                LastTicks = Now.Ticks
            End If
            Dim elapsedms As Integer = CInt((Now.Ticks - LastTicks) / 10000)
            Delayms -= elapsedms
        End If
        Do
            Application.DoEvents()
            If ESCflag Or Not DemoWin.Visible Then
                Return True
            End If
            If Delayms > 0 Then
                Delayms -= 20
                Thread.Sleep(20)
            End If
        Loop While Delayms > 0
        ' Marks this return as the starting point for the next AtLeast wait.
        LastTicks = Now.Ticks
        Return False
    End Function

    Private Sub Me_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape only sets ESCflag; the demo sees it at its next WannaAbort.
        If e.KeyCode = Keys.Escape Then
            ESCflag = True
        End If
    End Sub

    ''' <summary>
    ''' Shows a caption in the demo window, then clears the text selection and moves focus to the
    ''' picture box.
    ''' </summary>
    Public Sub DemoWinText(TheText As String)
        DemoWin.TBI.Text = TheText
        DemoWin.TBI.Update()
        DemoWin.TBI.DeselectAll()
        DemoWin.PictureBox1.Focus()
    End Sub

    ''' <summary>
    ''' Rounds YMax to one significant digit and picks a gridline step from that digit. For 96: Yexp
    ''' 1, 96 + 5 gives 101, Yexp becomes 2, Ysf 1, so the maximum is 100 and the interval 20. For
    ''' 3470: 3970, Ysf 3, so the maximum is 3000 and the interval 500. Exceptions are discarded.
    ''' </summary>
    Public Sub CleanUpYAxis(YMax As Double)
        Try
            Dim Yexp As Double = Int(Math.Log10(YMax))
            YMax = Int(YMax + 10 ^ Yexp / 2)
            Yexp = Int(Math.Log10(YMax))
            Dim Ysf As Integer = Int(YMax / 10 ^ Yexp)
            YMax = Ysf * 10 ^ Yexp
            Chart1.ChartAreas(0).AxisY.Maximum = YMax

            Dim newInterval As Double
            If Ysf = 1 Then
                newInterval = 0.2
            ElseIf Ysf = 2 Then
                newInterval = 0.4
            ElseIf Ysf >= 3 And Ysf < 5 Then
                newInterval = 0.5
            ElseIf Ysf >= 5 Then
                newInterval = 1
            End If
            newInterval = newInterval * 10 ^ Yexp
            Chart1.ChartAreas(0).AxisY.Interval = newInterval
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the demo in an endless cycle: a single-channel sweep, a two-channel crossfade, a fade
    ''' through the white channels, then spectral matches. The cycle restarts at Go_Again, and label
    ''' 1 is the only exit, reached when WannaAbort returns True.
    ''' </summary>
    Private Sub DemoMode_Click(sender As Object, e As System.EventArgs) Handles DemoMode.Click
        Dim SinglePwr(0 To NUM_CHAN - 1) As Double
        ' Records that feedback was on, so it can be switched back on at exit.
        Dim FeedbackState As Boolean = False
        ESCflag = False
        CMBPreset.SelectedIndex = -1
        DemoWin.Left = Me.Left + Me.Width - DemoWin.Width - 25
        DemoWin.Top = Me.Top + 75
        DemoWin.Visible = True

Go_Again:
        DemoWinText("32 Monochromatic LED Channels" & vbCrLf & "Covering Spectral Range 380 - 1000 nm")
        ' The options are toggled with PerformClick so their click handlers run, not just their
        ' check marks.
        If FeedbackEnabled.Checked Then
            FeedbackEnabled.PerformClick()
            FeedbackState = True
        End If
        If TSPEnabled.Checked Then
            TSPEnabled.PerformClick()
        End If
        If Not PhotoIsMetric.Checked Then
            PhotoIsMetric.PerformClick()
        End If
        RBRel.Checked = False
        RBAbs.Checked = True
        CBAllChan.Checked = True
        CBCCS.Checked = False

        Chart1.ChartAreas(0).AxisX.Interval = 20
        NUDPlotStartWL.Value = 360
        NUDPlotEndWL.Value = 1100

        Dim i As Integer
        For i = 0 To NUM_CHAN - 1
            SCP(i) = 0
        Next

        ' mpY becomes the smallest peak among the grouped channels' spectra at power NPL; each
        ' channel in the sweep is then scaled to this common peak.
        Dim mpY As Double = 1.0E+32
        For i = 0 To NumSBCH - 1
            If CCL(SBCHOrder(i), 2) <> -1 Then
                SetSinglePwr(SBCHOrder(i), SinglePwr, NPL)
                mpY = Math.Min(mpY, GenSpectrum(SinglePwr, False).Max)
            End If
        Next

        Dim NPLpCM As Double
        Dim j As Integer
        ' NPLpCM is reset for each qualifying channel, so the axis is sized from the last one in
        ' SBCHOrder, read at level Int(NPL / 10).
        For i = 0 To NumSBCH - 1
            If CCL(SBCHOrder(i), 2) <> -1 Then
                NPLpCM = 0
                For j = MinWL To MaxWL
                    NPLpCM = Math.Max(NPLpCM, sdata(SBCHOrder(i), Int(NPL / 10), j))
                Next
            End If
        Next
        CleanUpYAxis(NPLpCM * 0.8)


        ' Steps through channels in SBCHOrder, lighting one at a time and spending at least 200 ms
        ' on each.
        For i = 0 To NumSBCH - 1
            ' The sweep stops at the first channel in order that is a white LED.
            If LIN(SBCHOrder(i)) > ITS_A_WHITE_LED Then
                Exit For
            End If
            If WannaAbort(200, True) Then GoTo 1

            NPLpCM = 0
            For j = MinWL To MaxWL
                NPLpCM = Math.Max(NPLpCM, sdata(SBCHOrder(i), 5, j))
            Next

            ' First guess from the level-5 peak; with mpY 2 and a peak of 4 the power is 25. Each
            ' following line scales the power by mpY over the peak GenSpectrum gives, so a peak of
            ' 2.5 turns 25 into 20, and the second pass corrects what remains.
            SCP(SBCHOrder(i)) = mpY / NPLpCM * 50
            SetSinglePwr(SBCHOrder(i), SinglePwr, SCP(SBCHOrder(i)))
            SCP(SBCHOrder(i)) *= mpY / GenSpectrum(SinglePwr, False).Max

            SetSinglePwr(SBCHOrder(i), SinglePwr, SCP(SBCHOrder(i)))
            SCP(SBCHOrder(i)) *= mpY / GenSpectrum(SinglePwr, False).Max
            SetSCP()

            Me.Update()
        Next

        If WannaAbort(1000) Then GoTo 1

        ' Clears the snapshot powers and sets the Y axis back to automatic (NaN) before the
        ' crossfade.
        For i = 0 To NUM_CHAN - 1
            SCPSnapshot(i) = 0
        Next
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN

        NUDPlotStartWL.Value = 380
        NUDPlotEndWL.Value = 720
        RBAbs.Checked = False
        RBRel.Checked = True
        ' minY is the smallest CHXYZ(ch, 9, 1) among channels with LIN above 455, scanning
        ' SBCHOrder until a LIN above 650; it is passed to OUTC for every frame.
        Dim minY As Double = 1.0E+32
        For i = 0 To NumSBCH - 1
            If LIN(SBCHOrder(i)) > 650 Then
                Exit For
            End If
            If LIN(SBCHOrder(i)) > 455 Then
                minY = Math.Min(minY, CHXYZ(SBCHOrder(i), 9, 1))
            End If

        Next
        Dim scl As Double
        ' Fades each channel into the next in SBCHOrder: scl falls from 1 toward 0 in steps of
        ' 0.1, the pair sharing 90 between them; the sweep stops once the next channel's LIN
        ' exceeds 670.
        For i = 0 To NumSBCH - 1
            If LIN(SBCHOrder(i + 1)) > 670 Then
                Exit For
            End If
            scl = 1
            Do
                SCPSnapshot(SBCHOrder(i)) = scl * 90
                SCPSnapshot(SBCHOrder(i + 1)) = (1 - scl) * 90
                OUTC(minY, 1, True)
                If WannaAbort(50, True) Then GoTo 1
                scl -= 0.1
            Loop While scl >= 0
            ' The channel that faded out is cleared, while its partner keeps its value until the
            ' next pair overwrites it.
            SCPSnapshot(SBCHOrder(i)) = 0
        Next

        For i = 0 To NUM_CHAN - 1
            SCP(i) = 0
        Next
        Dim ileft As Integer = 0
        Dim dumarr(2) As Integer
        ' Up to three white LED channels are collected into dumarr, in SBCHOrder order.
        For i = 0 To NumSBCH - 1
            If LIN(SBCHOrder(i)) > ITS_A_WHITE_LED Then
                dumarr(ileft) = SBCHOrder(i)
                ileft += 1
                If ileft = 3 Then Exit For

            End If
        Next
        Dim kk As Integer
        ' Skipped when no white channel was found.
        If ileft > 0 Then
            DemoWinText("Three Broadband White Channels" & vbCrLf & "Warm, Neutral, and Cool White")
            NPLpCM = 0
            For kk = 0 To ileft - 1
                For j = MinWL To MaxWL
                    NPLpCM = Math.Max(NPLpCM, sdata(dumarr(kk), Int(NPL / 10) - 2, j))
                Next
            Next
            ' Scales the axis to 10/6 of the largest white peak, read two levels below Int(NPL /
            ' 10).
            CleanUpYAxis(NPLpCM * (10 / 6))
            NUDPlotStartWL.Value = 380
            NUDPlotEndWL.Value = 820

            RBRel.Checked = False
            RBAbs.Checked = True
            ' The For runs its body once.
            For kk = 1 To 1
                ' Channel i follows sin(theta - i·π/3)·NPL, clamped at 0, so each white channel
                ' rises and falls over π radians, a third of π after the one before. The loop ends
                ' when no channel is lit. With three channels that is once theta passes 2π/3 + π,
                ' about 5.24, at 0.0175 rad (about one degree) per 30 ms frame.
                Dim theta As Double = 0.035
                Do
                    Dim flag As Boolean = True
                    Dim dtheta As Double
                    For i = 0 To ileft - 1
                        dtheta = theta - i * Math.PI / 3
                        If dtheta >= 0 Then
                            SCP(dumarr(i)) = Math.Max(0, Math.Sin(dtheta) * NPL)
                            If SCP(dumarr(i)) > 0 Then flag = False
                        Else
                            SCP(dumarr(i)) = 0
                        End If
                    Next
                    SetSCP()
                    Me.Update()
                    If WannaAbort(30, True) Then GoTo 1
                    If flag Then Exit Do

                    theta += 0.0175
                Loop While theta <= 4 * Math.PI

            Next
        End If

        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        NUDPlotStartWL.Value = 380
        NUDPlotEndWL.Value = 820

        NUDEndWL.Value = 820
        RBAbs.Checked = False
        RBRel.Checked = True
        '*
        '*  NOW WE BEGIN SPECTRAL MATCH
        '*
        If Not TSPEnabled.Checked Then
            TSPEnabled.PerformClick()
        End If
        Dim tmstm As String
        tmstm = "Spectral Simulation/Matching:" & vbCrLf
        TBTargSpec.Text = "[none/Unity]"

        ' A unity base spectrum, so the illuminant alone sets the target.
        For i = 0 To BaseTSP.GetUpperBound(0)
            BaseTSP(i) = 1
        Next

        UpdateTSP()
        DemoWinText(tmstm & "Illuminant E")
        ' The captions pair index 7 with Illuminant E, 0 with A and 5 with D65.
        CMBIllum.SelectedIndex = 7
        Me.Update()
        ' BFitMax sets the target scalar, which is then scaled by NPL / 100; with NPL 50 it is
        ' halved. It is multiplied by 5 again before the foliage scenes.
        BFitMax.PerformClick()
        TBTargScalar.Text = Convert.ToSingle(TBTargScalar.Text * (NPL / 100))
        UpdateTSP()
        BFit.PerformClick()
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1

        DemoWinText(tmstm & "Illuminant A")
        CMBIllum.SelectedIndex = 0
        Me.Update()
        Chart1.ChartAreas(0).AxisY.Maximum = Chart1.ChartAreas(0).AxisY.Maximum
        If WannaAbort(500) Then GoTo 1
        BFit.PerformClick()
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1

        DemoWinText(tmstm & "Illuminant D65")
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        CMBIllum.SelectedIndex = 5
        Me.Update()
        Chart1.ChartAreas(0).AxisY.Maximum = Chart1.ChartAreas(0).AxisY.Maximum
        If WannaAbort(500) Then GoTo 1
        BFit.PerformClick()
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1

        NUDPlotEndWL.Value = 720
        NUDEndWL.Value = 720

        DemoWinText(tmstm & "ColorChecker ORANGE + Illuminant E")
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        CMBIllum.SelectedIndex = 7
        CC6.PerformClick()
        Me.Update()
        Chart1.ChartAreas(0).AxisY.Maximum = Chart1.ChartAreas(0).AxisY.Maximum
        If WannaAbort(500) Then GoTo 1
        BFit.PerformClick()
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1

        DemoWinText(tmstm & "ColorChecker ORANGE + Illuminant D65")
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        CMBIllum.SelectedIndex = 5
        CC6.PerformClick()
        If WannaAbort(500) Then GoTo 1
        BFit.PerformClick()
        Me.Update()
        Chart1.ChartAreas(0).AxisY.Maximum = Chart1.ChartAreas(0).AxisY.Maximum
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1


        TBTargScalar.Text = Convert.ToSingle(TBTargScalar.Text * 5)

        DemoWinText(tmstm & "ColorChecker FOLIAGE + Illuminant D65")
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        CMBIllum.SelectedIndex = 5
        CC3.PerformClick()

        Me.Update()
        Chart1.ChartAreas(0).AxisY.Maximum = Chart1.ChartAreas(0).AxisY.Maximum
        If WannaAbort(500) Then GoTo 1
        BFit.PerformClick()
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1

        DemoWinText(tmstm & "ColorChecker FOLIAGE + Illuminant A")
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        CMBIllum.SelectedIndex = 0
        CC3.PerformClick()
        Me.Update()
        Chart1.ChartAreas(0).AxisY.Maximum = Chart1.ChartAreas(0).AxisY.Maximum
        If WannaAbort(500) Then GoTo 1
        BFit.PerformClick()
        If WannaAbort(5000) Then GoTo 1
        LitesOut()
        If WannaAbort(500) Then GoTo 1

        ' The pass ends with spectral matching switched off, the lights out, and a jump back to
        ' the first caption.
        If TSPEnabled.Checked Then
            TSPEnabled.PerformClick()
        End If
        If WannaAbort(1000) Then GoTo 1

        LitesOut()
        GoTo Go_Again

1:
        ' Hides the demo window, sets the axis back to automatic and turns feedback back on if the
        ' demo switched it off.
        DemoWin.Visible = False
        Chart1.ChartAreas(0).AxisY.Maximum = Double.NaN
        Chart1.ChartAreas(0).AxisY.Interval = Double.NaN
        If FeedbackState = True Then
            FeedbackEnabled.PerformClick()
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' Sets every channel's power to zero and sends the powers with SetSCP.
    ''' </summary>
    Public Sub LitesOut()
        Dim i As Integer
        For i = 0 To NUM_CHAN - 1
            SCP(i) = 0
        Next
        SetSCP()
    End Sub

    Private Sub ATFMenu_Click(sender As Object, e As System.EventArgs) Handles ATFMenu.Click, ATFMenuItem1.Click, ATFMenuItem2.Click, ATFMenuItem3.Click, ATFMenuItem4.Click
        ' A filter toggles itself and switches filtering on; the ATF entry switches filtering off,
        ' or back on with the filters that are checked.
        If sender Is ATFMenu Then
            ATFMenu.Checked = Not ATFMenu.Checked
        Else
            sender.Checked = Not sender.Checked
            ATFMenu.Checked = True
        End If
        ' The list holds the checked filters; with 1 and 3 checked, ",1,3" becomes "ATF 1,3", and
        ' nothing checked or filtering off sends "ATF NONE". If PreMakeItSo fails, the display is
        ' not refreshed.
        Dim List As String = ""
        If ATFMenu.Checked Then
            If ATFMenuItem1.Checked Then List &= ",1"
            If ATFMenuItem2.Checked Then List &= ",2"
            If ATFMenuItem3.Checked Then List &= ",3"
            If ATFMenuItem4.Checked Then List &= ",4"
        End If
        If List = "" Then List = "NONE" Else List = Mid(List, 2)
        If Not PreMakeItSo("ATF " & List, False, 1, 500) Then Exit Sub
        SetATF(False)
        SetPhotoUnitsText()
        SetUpTriStim()
        UpdatePlot(False, False, False)
        UpdateInfo(False)
    End Sub

    Private Sub TMSCurScanOnly_Click(sender As Object, e As System.EventArgs) Handles TMSCurScanOnly.Click
        ' The check state is flipped here and read by the zeroing handlers.
        TMSCurScanOnly.Checked = Not TMSCurScanOnly.Checked
    End Sub

    Private Sub ShowCrap_Click(sender As Object, e As System.EventArgs) Handles ShowCrap.Click
        ShowCrap.Checked = Not ShowCrap.Checked
        ' The group box's visibility follows the menu check.
        GBCrap.Visible = ShowCrap.Checked
    End Sub

    Private Sub TSMIZoomOut_Click(sender As Object, e As System.EventArgs) Handles TSMIZoomOut.Click
        ' A ZoomReset count of 9999 undoes every stacked zoom on both axes.
        Chart1.ChartAreas(0).AxisX.ScaleView.ZoomReset(9999)
        Chart1.ChartAreas(0).AxisY.ScaleView.ZoomReset(9999)
        Chart1.Update()
    End Sub

    Private Sub Chart1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseClick
        ' The chart tools act on the wavelength that was right clicked.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        Try
            ' nm receives the axis value under the cursor; a failed conversion leaves nm
            ' unchanged.
            nm = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TBCluster_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TBCluster.KeyPress
        If e.KeyChar <> vbCr Then Exit Sub
        ' 0 shows all channels; cluster n holds the channels with CCL(ch, 2) = -n - 1.
        Dim Cluster As Double = Val2(TBCluster.Text)
        Dim Known As Boolean = TBCluster.Text.Trim.StartsWith("0") And Cluster = 0
        For ch As Integer = 0 To NUM_CHAN - 1
            If CCL(ch, 0) <> 0 And Cluster > 0 And -CCL(ch, 2) - 1 = Cluster Then Known = True
        Next
        If Not Known Then
            TBCluster.Text = "????"
            TBCluster.SelectAll()
            Exit Sub
        End If
        ' The text is normalized before the scroll bars, tristimulus setup and plot are rebuilt
        ' for the chosen cluster.
        If Cluster = 0 Then TBCluster.Text = "0 (All)" Else TBCluster.Text = CStr(Cluster)
        SettingsToolStripMenuItem.HideDropDown()
        SetUpScrollBars()
        SetUpTriStim()
        SetScrollbars()
        UpdatePlot(False, False, False)
        UpdateInfo(False)
    End Sub

    Private Sub MenuTextBox_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TBBBR.KeyUp, TBWorkDist.KeyUp, TBIrisPos.KeyUp, TBCluster.KeyUp
        ' Under Mono the drop-down menu takes Enter before the box raises KeyPress, so Enter is
        ' passed on from KeyUp. On .NET KeyPress already arrives.
        If e.KeyCode <> Keys.Enter Or Type.GetType("Mono.Runtime") Is Nothing Then Exit Sub
        ' Enter is forwarded as a carriage-return KeyPress to whichever box raised it.
        Dim Args As New KeyPressEventArgs(ChrW(13))
        If sender Is TBBBR Then TBBBR_KeyPress(sender, Args)
        If sender Is TBWorkDist Then TBWorkDist_KeyPress(sender, Args)
        If sender Is TBIrisPos Then TBIrisPos_KeyPress(sender, Args)
        If sender Is TBCluster Then TBCluster_KeyPress(sender, Args)
    End Sub

    Private Sub CreateCALDateCRCToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles CreateCALDateCRCToolStripMenuItem.Click
        ' CRC32 over every live channel's spectral data, each value as Save sends it.
        Dim CRC As UInteger = &HFFFFFFFFUI
        For chan As Integer = 0 To NUM_CHAN - 1
            If CCL(chan, 0) = 0 Then Continue For
            For level As Integer = 0 To NUM_LEVEL - 1
                For wl As Integer = MinWL To MaxWL
                    For Each B As Byte In System.Text.Encoding.ASCII.GetBytes(Convert.ToSingle(sdata(chan, level, wl)).ToString(Globalization.CultureInfo.InvariantCulture) & vbCr)
                        CRC = CRC Xor B
                        For bit As Integer = 1 To 8
                            If (CRC And 1UI) <> 0 Then CRC = (CRC >> 1) Xor &HEDB88320UI Else CRC >>= 1
                        Next
                    Next
                Next
            Next
        Next
        ' The date uses invariant yyyy-MM-dd, and the CRC is written as eight uppercase hex
        ' digits.
        Dim CalDate As String = Now.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        Dim CRCText As String = (Not CRC).ToString("X8")
        Send("*=42")
        Receive(False, "Ok")
        ' CAL is sent before SDC; if either command fails, the CAL and SDC fields keep their old
        ' values.
        If Not PreMakeItSo("CAL " & CalDate, False, 1, 500) Then Exit Sub
        If Not PreMakeItSo("SDC " & CRCText, True, 1, 500) Then Exit Sub
        CAL = CalDate
        SDC = CRCText
        TBI.Text = "CAL date " & CAL & ", spectral data CRC32 " & SDC
    End Sub

End Class
