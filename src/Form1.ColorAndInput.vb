' Converts per-channel output powers into CIE tristimulus and chromaticity values, and handles the
' form's timer polling and text-box input for the light source. pwrlist_to_XYZ sums CHXYZinterp
' over the channels, and CHXYZinterp interpolates each channel's calibration rows in CHXYZ; the
' XYZ, xy and u'v' routines convert between colour spaces when a typed chromaticity or CCT becomes
' a target XYZ. Timer1_Tick polls the device on SP for alarms, wavelength, diagnostics and output,
' and writes the results into text boxes. The click and key handlers either send commands through
' MakeItSo and PreMakeItSo or, when LocalSpecOp is checked, solve channel powers locally with
' color_correct and apply them with SetSCP. TB_MouseDown, TB_Leave and the key handler share
' TextBoxStore and TheLastTBMouseDown, so Escape and rejected input restore the text that was
' there before editing began.
Option Explicit On

Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Globalization

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Partial Public Class Form1
    Inherits Form

 #Region "TriStimulusFromPowerStuff"

    ''' <summary>
    ''' Sums the tristimulus contribution of every active channel into XYZ, which must hold at least
    ''' three elements, and overwrites whatever it held before. pwr is indexed for every channel up
    ''' to NUM_CHAN - 1, so it needs at least NUM_CHAN entries.
    ''' </summary>
    Public Sub pwrlist_to_XYZ(ByRef pwr As Double(), ByRef XYZ As Double())

        'Adds up the output of CHXYZinterp for all nonzero channels

        Dim out As Double() = New Double(2) {}

        ' The sum starts from zero, so if no channel qualifies the result is (0,0,0).
        XYZ(0) = 0
        XYZ(1) = 0
        XYZ(2) = 0

        Dim i As Integer

        For i = 0 To NUM_CHAN - 1
            ' A channel is skipped when its SBCH entry is Nothing or its power is zero or
            ' negative. VB's And does not short-circuit, so pwr(i) is read in either case.
            If (Not SBCH(i) Is Nothing And pwr(i) > 0) Then
                ' One scratch array, out, is reused for every channel, and each result is added
                ' before the next call overwrites it.
                CHXYZinterp(i, pwr(i), out)
                XYZ(0) += out(0)
                XYZ(1) += out(1)
                XYZ(2) += out(2)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' CHXYZ(chan, row, k) holds measured X, Y, Z for one channel. After the division by 100, row
    ''' 10 is the value at 1, rows 1 to 9 are at tenths, row 0 is at 0.01, row 12 is at 0.001 and
    ''' row 11 is at 0.0001. A -1 in column 0 of row 11 or row 12 marks that row as absent.
    ''' </summary>
    Public Sub CHXYZinterp(ByVal chan0 As Integer, ByVal pwr As Double, ByRef XYZ As Double())

        'Return the tristimulus values for the specified intensity of the specified channel.
        'The TriStim scale will be interpolated in a semilog fashion between measured values, and linear above 100uW.
        'NOTE that the concept of the intensity scale being "linear" is the same concept as the concept of the SLED's scale factors
        'being "linear" above 100uW.
        'So if CHXYZ were given in uW rather than uW/cm^2, we could ignore everything above 100uW in this function.

        pwr = pwr / 100

        ' At or above the top row the table is extended proportionally. For example, a pwr of 250
        ' becomes 2.5 and gives row 10 times 2.5.
        If pwr >= 1 Then
            XYZ(0) = CHXYZ(chan0, 10, 0) * pwr
            XYZ(1) = CHXYZ(chan0, 10, 1) * pwr
            XYZ(2) = CHXYZ(chan0, 10, 2) * pwr
            Exit Sub
        End If

        ' Nothing gives 0 for an Integer. The branches below 0.001 and above 0.1 set a; otherwise
        ' the general case at the end blends rows 0 and 1.
        Dim a As Integer = Nothing
        Dim b As Double = Nothing

        ' At or below the lowest point, which includes zero and negative input, the lowest row
        ' that is present is scaled in proportion. The multiplier undoes the row's power, so for
        ' row 11 (0.0001) the factor is pwr*10000.
        If pwr <= 0.0001 Then
            If (CHXYZ(chan0, 11, 0) <> -1) Then
                XYZ(0) = CHXYZ(chan0, 11, 0) * pwr * 10000
                XYZ(1) = CHXYZ(chan0, 11, 1) * pwr * 10000
                XYZ(2) = CHXYZ(chan0, 11, 2) * pwr * 10000
            ElseIf CHXYZ(chan0, 12, 0) <> -1 Then
                XYZ(0) = CHXYZ(chan0, 12, 0) * pwr * 1000
                XYZ(1) = CHXYZ(chan0, 12, 1) * pwr * 1000
                XYZ(2) = CHXYZ(chan0, 12, 2) * pwr * 1000
            Else
                XYZ(0) = CHXYZ(chan0, 0, 0) * pwr * 100
                XYZ(1) = CHXYZ(chan0, 0, 1) * pwr * 100
                XYZ(2) = CHXYZ(chan0, 0, 2) * pwr * 100
            End If
            Exit Sub
        ElseIf pwr <= 0.001 Then
            ' Without row 12 the proportional scaling falls back to row 0, even when row 11
            ' exists.
            If CHXYZ(chan0, 12, 0) = -1 Then
                XYZ(0) = CHXYZ(chan0, 0, 0) * pwr * 100
                XYZ(1) = CHXYZ(chan0, 0, 1) * pwr * 100
                XYZ(2) = CHXYZ(chan0, 0, 2) * pwr * 100
                Exit Sub
            ElseIf CHXYZ(chan0, 11, 0) = -1 Then
                XYZ(0) = CHXYZ(chan0, 12, 0) * pwr * 1000
                XYZ(1) = CHXYZ(chan0, 12, 1) * pwr * 1000
                XYZ(2) = CHXYZ(chan0, 12, 2) * pwr * 1000
                Exit Sub
            Else
                ' With both rows present, execution falls through to the general blend of rows 11
                ' and 12. For example, 0.00055 gives b = 0.00045/0.0009 = 0.5.
                a = 11
                b = (pwr - 0.0001) / 0.0009
            End If
        ElseIf pwr <= 0.01 Then
            If CHXYZ(chan0, 12, 0) = -1 Then
                XYZ(0) = CHXYZ(chan0, 0, 0) * pwr * 100
                XYZ(1) = CHXYZ(chan0, 0, 1) * pwr * 100
                XYZ(2) = CHXYZ(chan0, 0, 2) * pwr * 100
            Else
                ' Blends row 12 (0.001) towards row 0 (0.01). For example, 0.0055 gives b =
                ' 0.0045/0.009 = 0.5, the midpoint of the two rows.
                b = (pwr - 0.001) / 0.009
                XYZ(0) = CHXYZ(chan0, 12, 0) + (CHXYZ(chan0, 0, 0) - CHXYZ(chan0, 12, 0)) * b
                XYZ(1) = CHXYZ(chan0, 12, 1) + (CHXYZ(chan0, 0, 1) - CHXYZ(chan0, 12, 1)) * b
                XYZ(2) = CHXYZ(chan0, 12, 2) + (CHXYZ(chan0, 0, 2) - CHXYZ(chan0, 12, 2)) * b
            End If
            Exit Sub
        ElseIf pwr <= 0.1 Then
            ' a keeps its default of 0, so this blends row 0 (0.01) with row 1 (0.1). For example,
            ' 0.05 gives b = 0.04/0.09, about 0.444.
            b = (pwr - 0.01) / 0.09
        Else
            ' Row k is k tenths: 0.35 blends rows 3 and 4 with b = 0.5.
            a = Int(pwr * 10)
            ' In this branch pwr lies strictly between 0.1 and 1, so a is 1 to 9 and a + 1 never
            ' passes row 10.
            b = pwr * 10 - a
        End If

        ' The shared linear blend from row a towards row a + 1, weighted by b in the range 0 to 1.
        XYZ(0) = CHXYZ(chan0, a, 0) + (CHXYZ(chan0, a + 1, 0) - CHXYZ(chan0, a, 0)) * b
        XYZ(1) = CHXYZ(chan0, a, 1) + (CHXYZ(chan0, a + 1, 1) - CHXYZ(chan0, a, 1)) * b
        XYZ(2) = CHXYZ(chan0, a, 2) + (CHXYZ(chan0, a + 1, 2) - CHXYZ(chan0, a, 2)) * b

    End Sub
#End Region

#Region "ColorStuff"
    ''' <summary>
    ''' Computes CIE xy chromaticity by dividing X and Y by X+Y+Z. When that sum is not positive, xy
    ''' is left unchanged, so the caller keeps its previous values.
    ''' </summary>
    Public Sub XYZ_to_xy(ByRef XYZ() As Double, ByRef xy() As Double)

        'If X + Y + Z > 0
        If XYZ(0) + XYZ(1) + XYZ(2) > 0 Then

            'x = X / (X+Y+Z)
            xy(0) = XYZ(0) / (XYZ(0) + XYZ(1) + XYZ(2))

            'y = Y / (X+Y+Z)
            xy(1) = XYZ(1) / (XYZ(0) + XYZ(1) + XYZ(2))

        End If

    End Sub
    ''' <summary>
    ''' Inverse of XYZ_to_xy. XYZ(1) is read as the input luminance Y, so callers set it before the
    ''' call. For example, x = 0.3127, y = 0.329 and Y = 1 give X of about 0.9505 and Z =
    ''' 0.3583/0.329, about 1.0891. XYZ is left untouched when y is 0 or less, or when x + y is
    ''' greater than 1.
    ''' </summary>
    Public Sub xy_to_XYZ(ByRef xy() As Double, ByRef XYZ() As Double)

        'If y > 0 and (1-x-y) >= 0
        If xy(1) > 0 And (1 - xy(0) - xy(1)) >= 0 Then

            'X = x * Y / y
            XYZ(0) = xy(0) * XYZ(1) / xy(1)

            'Y = Y
            XYZ(1) = XYZ(1)

            'Z = (1-x-y) * Y / y
            XYZ(2) = (1 - xy(0) - xy(1)) * XYZ(1) / xy(1)

        End If

    End Sub

    ''' <summary>
    ''' Computes CIE 1976 u'v'. For example, X = Y = Z = 1 gives a denominator of 19, so u' = 4/19
    ''' (about 0.2105) and v' = 9/19 (about 0.4737). uv is left unchanged when X+Y+Z is not
    ''' positive.
    ''' </summary>
    Public Sub XYZ_to_uv(ByRef XYZ() As Double, ByVal uv() As Double)

        'If X + Y + Z > 0
        If XYZ(0) + XYZ(1) + XYZ(2) > 0 Then

            'u' = 4*X / (X+15*Y+3*Z)
            uv(0) = 4 * XYZ(0) / (XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2))

            'v' = 9*Y / (X+15*Y+3*Z)
            uv(1) = 9 * XYZ(1) / (XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2))

        End If

    End Sub

    Public Sub uv_to_XYZ(ByRef uv() As Double, ByVal XYZ() As Double)

        ' The same array is handed to DeUVify and then read as x,y by xy_to_XYZ, so its contents
        ' after DeUVify decide the result. As with xy_to_XYZ, XYZ(1) must already hold Y.
        DeUVify(uv)
        xy_to_XYZ(uv, XYZ)

    End Sub

#End Region

#Region "Colorimetery"
    ''' <summary>
    ''' Both observer menu items share this handler. The sender's name decides which one is checked,
    ''' so the pair always ends up mutually exclusive.
    ''' </summary>
    Private Sub TriStim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TriStimIs2.Click, TriStimIs10.Click
        Dim TrueOrNewLaInsteadOfTrueBecauseVBHAsNoNameSpacesAndDoesntSupportOperatorOverloadingAndMakesMeCry As Boolean = sender.Name = "TriStimIs2"
        TriStimIs2.Checked = TrueOrNewLaInsteadOfTrueBecauseVBHAsNoNameSpacesAndDoesntSupportOperatorOverloadingAndMakesMeCry
        TriStimIs10.Checked = Not TrueOrNewLaInsteadOfTrueBecauseVBHAsNoNameSpacesAndDoesntSupportOperatorOverloadingAndMakesMeCry
        If TriStimIs2.Checked Then
            ' TriStim is switched before SetUpTriStim and UpdateInfo run, so both of them see the
            ' newly chosen table.
            TriStim = TriStim2Degree
        Else
            TriStim = TriStim10Degree
        End If


        SaveStuff()
        If TriStimIs2.Checked Then
            ' Sends the chosen observer to the device with a 500 ms reply timeout.
            MakeItSo("SOB 2", False, True, 500, 1)
        Else
            MakeItSo("SOB 10", False, True, 500, 1)
        End If
        SetUpTriStim()

        UpdateInfo(True)
    End Sub

#End Region

#Region "AskLEDForInfo"

    ''' <summary>
    ''' Polls the device. It does nothing while Dont is set or DemoWin is shown. Each stage below
    ''' leaves the whole tick on a failure, so later stages wait for the next tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Dont Or DemoWin.Visible Then Exit Sub
        ' DateTime ticks are 100 ns, so 2*10^6 ticks limits polling to once every 0.2 s, however
        ' often the timer fires.
        If (Now.Ticks - LastTickTime) < 2 * 10 ^ 6 Then Exit Sub
        LastTickTime = Now.Ticks

        If TryConnect Then
            TryConnect = False
            Try
                ' Selects the saved port in the combo box once after a connect request. Any
                ' exception from the selection is ignored.
                CMBCOMPort.SelectedItem = COMPort
            Catch ex As Exception
            End Try
        End If

        If SP.IsOpen Then
            ' A 125 ms read timeout keeps each query short, so a silent device stalls the UI
            ' thread only briefly per read.
            SP.ReadTimeout = 125
            ' Holding Shift tints TBxy green, which matches the key handler where Shift switches
            ' typed values to OUTC commands.
            If My.Computer.Keyboard.ShiftKeyDown Then
                TBxy.BackColor = Color.LightGreen
            Else
                TBxy.BackColor = Color.PaleTurquoise
            End If

            Dim TheAlarm As String
            Try
                QSend("ala")
                TheAlarm = QReceive(False, "Ok")
                ' "NONE" means no alarm. Any other reply starts a list of alarm lines that ends
                ' with "Ok".
                If TheAlarm = "NONE" Then
                    TBAlarm.Text = "[none]"
                    TBAlarm.BackColor = Color.PaleTurquoise
                Else
                    ' A carriage return is written to the port before the remaining alarm lines
                    ' are read.
                    SP.Write(Chr(13))
                    TBAlarm.Text = ""
                    ' The colour alternates between red and turquoise on each tick while an alarm
                    ' persists, so the box blinks.
                    If TBAlarm.BackColor = Color.Red Then
                        TBAlarm.BackColor = Color.PaleTurquoise
                    Else
                        TBAlarm.BackColor = Color.Red
                    End If
                    Do While TheAlarm <> "Ok"
                        ' Text is taken from index 1 of each alarm line, with a length equal to
                        ' the position of its first space, and appended to the display.
                        TBAlarm.Text = TBAlarm.Text & TheAlarm.Substring(1, TheAlarm.IndexOf(" "))
                        TheAlarm = QReceive(True, "Ok")
                    Loop
                End If
            Catch ex As Exception
                'We are unsure what might have just gone wrong here (the alarm check failed) so we will bail.
                Exit Sub
            End Try

            If MON = True And Not ItsASWIRUnit Then
                If SCP.Max = 0 Then
                    TBWavelength.Text = ""
                Else
                    Try

                        ' Firmware whose version starts with "P" is asked with "mon"; any other
                        ' version is asked with "monf".
                        If VER.Substring(0, 1) = "P" Then
                            QSend("mon")
                        Else
                            QSend("monf")
                        End If
                        Dim gr As String = QReceive(False, "Ok")
                        ' A reply containing "?" is treated as no reading. The box is cleared only
                        ' if a live reading was shown before, and WLIsLive is not reset here.
                        If InStr(gr, "?") = 0 Then
                            TBWavelength.Text = Val(gr).ToString("####.00")
                            WLIsLive = True
                        Else
                            If WLIsLive = True Then
                                TBWavelength.Text = ""
                            End If
                        End If
                    Catch ex As Exception
                        'We are unsure what might have just gone wrong here so we will bail.
                        Exit Sub
                    End Try
                End If
            End If

            Dim whatever As String

            If GBCrap.Visible = True Then
                Try
                    ' Four queries go out in one write, separated by carriage returns, and their
                    ' replies are read back below in the same order: feedback, temperature, cooler
                    ' state and PWM.
                    QSend("fbg" & vbCr & "tmp" & vbCr & "coo" & vbCr & "pwm")
                    whatever = QReceive(False, "Ok")
                    TBFeedback.Text = Val(whatever).ToString("0.000")
                    whatever = QReceive(False, "Ok")
                    ' Temperature and the later replies must be comma-separated pairs, and a reply
                    ' without a comma ends the tick. The value before the comma is always shown;
                    ' the value after it is added only when MON is set.
                    If InStr(whatever, ",") = 0 Then Exit Sub
                    TBTemp.Text = Val(whatever).ToString("##.0") & "C"
                    If MON = True Then
                        TBTemp.Text = TBTemp.Text & "/" & Val(Mid(whatever, InStr(whatever, ",") + 1)).ToString("##.0") & "C"
                    End If

                    Dim test = QReceive(False, "Ok")
                    If InStr(test, ",") = 0 Then Exit Sub
                    whatever = QReceive(False, "Ok")
                    If InStr(whatever, ",") = 0 Then Exit Sub
                    ' The arrow is down (U+2193) when the cooler field is nonzero and up (U+2191)
                    ' otherwise. The PWM value is shown as a percentage of 708; for example, 354
                    ' gives "50%". The second value after the comma is taken against 590.
                    TBTEC.Text = CStr(If(Val(test) <> 0, ChrW(8595), ChrW(8593))) & Math.Round(Val(whatever) / 708 * 100).ToString("00") & "%"
                    If MON = True Then
                        TBTEC.Text = TBTEC.Text & "/" & CStr(If(Val(Mid(test, InStr(test, ",") + 1)) <> 0, ChrW(8595), ChrW(8593))) & Math.Round(Val(Mid(whatever, InStr(whatever, ",") + 1)) / 590 * 100).ToString("00") & "%"
                    End If
                Catch ex As Exception
                    'We are unsure what might have just gone wrong here so we will bail.
                    Exit Sub
                End Try
            End If

            ' Output is read back only when feedback is off, the firmware is not P3.05 or P3.04,
            ' and EQP is not 14.
            If FeedbackEnabled.Checked = False And VER <> "P3.05" And VER <> "P3.04" And EQP <> 14 Then
                'Update the records.
                If TBR.Focused And Not TBR.SelectionLength = TBR.TextLength Then Exit Sub
                ' The refresh is skipped while the user is partly through editing TBR or TBP, so
                ' typed text is not overwritten. A box whose whole text is selected is still
                ' refreshed.
                If TBP.Focused And Not TBP.SelectionLength = TBP.TextLength Then Exit Sub
                Try
                    QSend("uni2" & vbCr & "outa")
                    ' The first reply must be exactly "Ok" (the acknowledgement of uni2); the
                    ' second reply carries the output value.
                    If QReceive(False, "Ok") <> "Ok" Then Exit Sub
                    Dim Thing = Val(QReceive(False, "Ok"))
                    ' A box that was focused and fully selected is selected again after its text
                    ' is replaced, because setting Text drops the selection.
                    Dim Reselect As Boolean = ((TBR.Focused) And (TBR.SelectionLength = TBR.TextLength))
                    If SCP.Max = 0 Then
                        TBR.Text = 0.ToString("#####0.00")
                    Else
                        ' The reading is scaled by NominalRadio divided by the largest channel set
                        ' point. A zero maximum, meaning all channels are off, shows 0 and so
                        ' avoids dividing by zero.
                        TBR.Text = (NominalRadio * (Thing / SCP.Max)).ToString("#####0.00")
                    End If
                    If Reselect Then TBR.SelectAll()

                    Reselect = (TBP.Focused) And (TBP.SelectionLength = TBP.TextLength)
                    If SCP.Max = 0 Then
                        TBP.Text = 0.ToString("#####0.00")
                    Else
                        TBP.Text = (NominalPhoto * (Thing / SCP.Max)).ToString("#####0.00")
                    End If

                    ' Any exception in this stage is ignored, and the boxes keep their last
                    ' values.
                    If Reselect Then TBP.SelectAll()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

#End Region

#Region "UnitsClickers"
    ''' <summary>
    ''' Handles both photometric unit items as an exclusive pair chosen by sender name, saves the
    ''' setting, relabels the units and refreshes the display.
    ''' </summary>
    Private Sub PhotoUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhotoIsEnglish.Click, PhotoIsMetric.Click
        PhotoIsMetric.Checked = (sender.Name = "PhotoIsMetric")
        PhotoIsEnglish.Checked = Not PhotoIsMetric.Checked
        SaveStuff()
        SetPhotoUnitsText()
        UpdateInfo(False)
    End Sub

    ''' <summary>
    ''' Same exclusive-pair handling for the 1931 and 1976 chromaticity options.
    ''' </summary>
    Private Sub Chroma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chroma1931.Click, Chroma1976.Click
        Chroma1931.Checked = (sender.name = "Chroma1931")
        Chroma1976.Checked = Not Chroma1931.Checked
        SaveStuff()
        SetPhotoUnitsText()
        UpdateInfo(False)
    End Sub
#End Region

#Region "FeedBackEnable"
    Private Sub FeedbackEnabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FeedbackEnabled.Click
        ' The check state is toggled here by hand and then sent to the device. While the box is
        ' checked, Timer1_Tick skips the output read-back.
        FeedbackEnabled.Checked = Not FeedbackEnabled.Checked
        If FeedbackEnabled.Checked Then
            PreMakeItSo("FBK 1", False, 1, 500)
        Else
            PreMakeItSo("FBK 0", False, 1, 500)
        End If
    End Sub

    ''' <summary>
    ''' Sets every channel power to 0 and applies the powers through SetSCP. The preset box is then
    ''' cleared, so no preset appears to be in effect.
    ''' </summary>
    Private Sub BAllOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAllOff.Click
        For i = 0 To NUM_CHAN - 1
            SCP(i) = 0
        Next
        SetSCP()
        CMBPreset.SelectedIndex = -1
        CMBPreset.Text = "Select A Preset"
    End Sub

    Public Function IsValidxy(ByRef xy As Double()) As Boolean
        Return True
    End Function
#End Region

#Region "TB stuff"


    ''' <summary>
    ''' Remembers the clicked character position. On the first click into a box, it also saves that
    ''' box's text for Escape or rejection to restore, and selects everything. Later clicks in the
    ''' same box return early, so the user can place the caret normally.
    ''' </summary>
    Private Sub TB_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TBP.MouseDown, TBR.MouseDown, TBPL.MouseDown, TBxy.MouseDown, TBCCT.MouseDown, TBTargR.MouseDown, TBTargP.MouseDown, TBTargxy.MouseDown, TBTargCCT.MouseDown, TBTargScalar.MouseDown, TBTargSpec.MouseDown
        Dim TB As TextBox = CType(sender, TextBox)
        CaretIndex = TB.GetCharIndexFromPosition(New Point(e.X, e.Y))

        If TheLastTBMouseDown = TB.Name Then Exit Sub
        TheLastTBMouseDown = TB.Name
        TextBoxStore = TB.Text
        TB.SelectAll()
    End Sub

    Private Sub TB_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBxy.Leave, TBTargxy.Leave, TBCCT.Leave, TBTargCCT.Leave, TBR.Leave, TBTargR.Leave, TBP.Leave, TBTargP.Leave, TBPL.Leave
        ' Clearing the name makes the next click into any box behave as a first click again.
        ' TBTargScalar and TBTargSpec are not in this Leave list.
        TheLastTBMouseDown = Nothing
    End Sub

    Private Sub TBPL_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBR.KeyPress, TBP.KeyPress, TBPL.KeyPress, TBxy.KeyPress, TBTargxy.KeyPress, TBCCT.KeyPress, TBTargCCT.KeyPress, TBTargR.KeyPress, TBTargP.KeyPress

        Dim TB As TextBox = CType(sender, TextBox)

        ' Escape restores the text saved at the first mouse-down and marks the key as handled, so
        ' the box does not process it further.
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            TB.Text = TextBoxStore
            TB.SelectAll()
            e.Handled = True
            Exit Sub
        End If

        If CStr(e.KeyChar) = Chr(13) Then
            e.Handled = True

            ' Entering exactly "*=42" reveals the special menu and the CBLog and CBCon check
            ' boxes, then puts the previous text back instead of sending anything.
            If TB.Text = "*=42" Then
                Chart1.ContextMenuStrip = CMS
                SpecialToolStripMenuItem.Visible = True
                CBLog.Visible = True
                CBCon.Visible = True
                TB.Text = TextBoxStore
                Exit Sub
            End If

            Dim VerbiageType As String = "OUT "
            Dim ReplyTimeout As Integer = 1000
            ' Shift+Enter sends OUTC instead of OUT and allows 3000 ms for the reply instead of
            ' 1000 ms.
            If My.Computer.Keyboard.ShiftKeyDown Then
                VerbiageType = "OUTC "
                ReplyTimeout = 3000
            End If

            Select Case TB.Name
                Case "TBPL"
                    If VerbiageType = "OUTC " And LocalSpecOp.Checked Then
                        ' With Shift held and LocalSpecOp checked, the value is applied locally
                        ' through OUTC. The index 2, 0 or 1 matches the UNI number that the device
                        ' path uses for the same box.
                        OUTC(Val2(TB.Text), 2, False)
                    Else
                        PreMakeItSo("UNI 2", False, 1, 500)
                        ' The unit is selected first, then the value is formatted with the
                        ' invariant culture, so the device always receives a period as the decimal
                        ' separator whatever the Windows locale.
                        MakeItSo(VerbiageType & Val2(TB.Text).ToString(NumberFormatInfo.InvariantInfo), True, False, ReplyTimeout, 1)
                    End If
                Case "TBR"
                    If VerbiageType = "OUTC " And LocalSpecOp.Checked Then
                        OUTC(Val2(TB.Text), 0, False)
                    Else
                        PreMakeItSo("UNI 0", False, 1, 500)
                        ' CSng rounds the value to single precision before formatting. TBPL is
                        ' sent at full double precision.
                        MakeItSo(VerbiageType & CSng(Val2(TB.Text)).ToString(NumberFormatInfo.InvariantInfo), True, False, ReplyTimeout, 1)
                    End If
                Case "TBP"
                    If VerbiageType = "OUTC " And LocalSpecOp.Checked Then
                        OUTC(DeAnglofy(Val2(TB.Text)), 1, False)
                    Else
                        PreMakeItSo("UNI 1", False, 1, 500)
                        MakeItSo(VerbiageType & CSng(DeAnglofy(Val2(TB.Text))).ToString(NumberFormatInfo.InvariantInfo), True, False, ReplyTimeout, 1)
                    End If
                Case "TBCCT"
                    ' When LocalSpecOp is checked, channel powers are solved on the PC; otherwise
                    ' the device receives the x,y coordinates through CCS.
                    Dim xy() As Double = CCTtoxy(Val2(TB.Text))
                    If IsValidxy(xy) Then
                        If LocalSpecOp.Checked Then
                            TBI.Text = ""
                            ' The target keeps the current luminance in XYZ(1), and xy_to_XYZ
                            ' fills in X and Z around it.
                            Dim tmp(2) As Double : tmp(1) = XYZ(1)
                            xy_to_XYZ(xy, tmp)
                            ' The solver starts from the snapshot of channel powers. A nonzero
                            ' return from color_correct means it failed, and the text is restored.
                            Array.Copy(SCPSnapshot, LSQ_pwr, NUM_CHAN)
                            If color_correct(LSQ_pwr, tmp) <> 0 Then
                                TB.Text = TextBoxStore
                                TB.SelectAll()
                                TBI.Text = ""
                                BlinkTBI("?13 - tristimulus will not converge", True)
                                Exit Sub
                            End If
                            ' A solution is rejected if any channel needs more than 100 or more
                            ' than the soft limit SLM. Only a solution within both limits is
                            ' copied into SCP and applied.
                            If LSQ_pwr.Max > 100 Then
                                BlinkTBI("?06 - channel power unreachable", True)
                                Exit Sub
                            ElseIf LSQ_pwr.Max > SLM Then
                                BlinkTBI("?10 - channel power SLM soft limit", True)
                                Exit Sub
                            Else
                                Array.Copy(LSQ_pwr, SCP, NUM_CHAN) : SetSCP()
                            End If
                            TB.SelectAll()
                        Else
                            MakeItSo("CCS " & CSng(xy(0)).ToString(NumberFormatInfo.InvariantInfo) & " " & CSng(xy(1)).ToString(NumberFormatInfo.InvariantInfo), False, False, 3000, 1)
                        End If
                    Else
                        TB.Text = TextBoxStore
                        TB.SelectAll()
                        TBI.Text = ""
                        BlinkTBI("?02 - argument out of range", True)
                        Exit Sub
                    End If

                Case "TBxy"
                    ' The entry must contain Delim to be split into x and y, and text without it
                    ' is rejected.
                    If InStr(TB.Text, Delim) = 0 Then
                        TB.Text = TextBoxStore
                        TB.SelectAll()
                        TBI.Text = ""
                        BlinkTBI("?02 - argument out of range", True)
                        Exit Sub
                    Else
                        ' Val stops at the first character that cannot continue a number, so x
                        ' comes from the start of the text and y from the text after the first
                        ' Delim.
                        Dim xy(1) As Double : xy(0) = Val2(TB.Text) : xy(1) = Val2(Mid(TB.Text, InStr(TB.Text, Delim) + 1))
                        If IsValidxy(xy) Then
                            If LocalSpecOp.Checked Then
                                TBI.Text = ""
                                Dim tmp(2) As Double : tmp(1) = XYZ(1)
                                xy_to_XYZ(xy, tmp)
                                Array.Copy(SCPSnapshot, LSQ_pwr, NUM_CHAN)
                                If color_correct(LSQ_pwr, tmp) <> 0 Then
                                    TB.Text = TextBoxStore
                                    TB.SelectAll()
                                    TBI.Text = ""
                                    BlinkTBI("?13 - tristimulus will not converge", True)
                                    Exit Sub
                                End If
                                If LSQ_pwr.Max > 100 Then
                                    BlinkTBI("?06 - channel power unreachable", True)
                                    Exit Sub
                                ElseIf LSQ_pwr.Max > SLM Then
                                    BlinkTBI("?10 - channel power SLM soft limit", True)
                                    Exit Sub
                                Else
                                    Array.Copy(LSQ_pwr, SCP, NUM_CHAN) : SetSCP()
                                End If
                                TB.SelectAll()
                            Else
                                MakeItSo("CCS " & CSng(xy(0)).ToString(NumberFormatInfo.InvariantInfo) & " " & CSng(xy(1)).ToString(NumberFormatInfo.InvariantInfo), False, False, 3000, 1)
                            End If
                        Else
                            TB.Text = TextBoxStore
                            TB.SelectAll()
                            TBI.Text = ""
                            BlinkTBI("?02 - argument out of range", True)
                            Exit Sub
                        End If
                    End If
                Case "TBTargR"
                    ' Rejects a current value of zero, which would be a division by zero, and any
                    ' new value that is not positive.
                    If TBTargR_V = 0 Or Val2(TB.Text) <= 0 Then
                        TB.Text = TextBoxStore
                        TB.SelectAll()
                        TBI.Text = ""
                        BlinkTBI("?02 - argument out of range", True)
                        Exit Sub
                    Else
                        ' The new-to-old ratio rescales the target scalar. For example, a current
                        ' 10 typed as 25 gives a ratio of 2.5, and a scalar of 2 becomes 5.
                        Dim scalar As Double = Val2(TB.Text) / TBTargR_V
                        TBTargScalar.Text = CSng(Val2(TBTargScalar.Text) * scalar)
                        UpdateTSP()
                        UpdateInfo(False)
                    End If


                Case "TBTargP"
                    If TBTargP_V = 0 Or Val2(TB.Text) <= 0 Then
                        TB.Text = TextBoxStore
                        TB.SelectAll()
                        TBI.Text = ""
                        BlinkTBI("?02 - argument out of range", True)
                        Exit Sub
                    Else
                        Dim scalar As Double = Val2(TB.Text) / TBTargP_V
                        TBTargScalar.Text = CSng(Val2(TBTargScalar.Text) * scalar)
                        UpdateTSP()
                        UpdateInfo(False)
                    End If

                Case "TBTargCCT"

                    Dim xy() As Double = CCTtoxy(Val2(TB.Text))
                    If IsValidxy(xy) Then
                        TBI.Text = ""
                        ' TSPxyto returning False is reported as non-convergence and the text is
                        ' restored; on success the target display is refreshed.
                        If Not TSPxyto(xy) Then
                            TB.Text = TextBoxStore
                            TB.SelectAll()
                            TBI.Text = ""
                            BlinkTBI("?13 - tristimulus will not converge", True)
                            Exit Sub
                        Else
                            UpdateTSP()
                        End If
                    Else
                        TB.Text = TextBoxStore
                        TB.SelectAll()
                        TBI.Text = ""
                        BlinkTBI("?02 - argument out of range", True)
                        Exit Sub
                    End If
                Case "TBTargxy"
                    If InStr(TB.Text, Delim) = 0 Then
                        TB.Text = TextBoxStore
                        TB.SelectAll()
                        TBI.Text = ""
                        BlinkTBI("?02 - argument out of range", True)
                        Exit Sub
                    Else
                        Dim xy(1) As Double : xy(0) = Val2(TB.Text) : xy(1) = Val2(Mid(TB.Text, InStr(TB.Text, Delim) + 1))
                        If IsValidxy(xy) Then
                            TBI.Text = ""
                            If Not TSPxyto(xy) Then
                                TB.Text = TextBoxStore
                                TB.SelectAll()
                                TBI.Text = ""
                                BlinkTBI("?13 - tristimulus will not converge", True)
                                Exit Sub
                            Else
                                UpdateTSP()
                            End If
                        Else
                            TB.Text = TextBoxStore
                            TB.SelectAll()
                            TBI.Text = ""
                            BlinkTBI("?02 - argument out of range", True)
                            Exit Sub
                        End If
                    End If
            End Select

            ' Leaves the whole entry selected after any accepted command, so the next keystroke
            ' replaces it.
            TB.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Parses a number leniently. Commas become periods, and "%" and "&amp;" are removed, before
    ''' Val reads the leading number with a culture-independent period. For example, "12,5%" becomes
    ''' "12.5", which gives 12.5, and text with no leading number gives 0.
    ''' </summary>
    Public Function Val2(ByRef TheString As String) As Double
        Return Val(TheString.Replace(",", ".").Replace("%", "").Replace("&", ""))
    End Function



#End Region

End Class
