' Sets up the display and device state for the form: unit labels and chart titles, the active ATF
' set, tristimulus tables, per-channel scroll bars, channel names and small UI helpers. These
' methods share form-level state. CTY picks the unit family, ATF and ATFCoef hold the active
' transfer factors, LIN/FWHM/CCL describe the channels, and SBCH holds the live channel bars.
' SetATF can change CTY, so SetPhotoUnitsText must run after it to show matching labels.
' SetUpScrollBars creates the SBCH entries that SetUpTriStim checks when deciding which channels
' get XYZ values. Device exchanges are strict request/reply sequences built on Send, Receive and
' ReceiveOK.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Some global CONST's and variables

    Sub SetPhotoUnitsText()
        ' CTY selects the label family. "I" gives irradiance and illuminance; "R" gives irradiance
        ' or radiance depending on IrradiantSource; "F" gives total flux and lumens; any other
        ' value shows "?" everywhere.
        If CTY = "I" Then
            TBtR.Text = "Irradiance"
            TBTargtR.Text = TBtR.Text
            LabelR.Text = "µW/cm²"
            LTargR.Text = LabelR.Text
            Chart1.ChartAreas(0).AxisY.Title = LabelR.Text + "/nm" + " @ " + TBWorkDist.Text
            TBtP.Text = "Illuminance"
            TBTargtP.Text = TBtP.Text
            ' The photometric unit follows the metric/English choice, so values shown through
            ' Anglofy must agree with this label.
            If PhotoIsMetric.Checked Then
                LabelP.Text = "lm/m²"
            Else
                LabelP.Text = "fc"
            End If
            LTargP.Text = LabelP.Text
        ElseIf CTY = "R" Then
            If IrradiantSource.Checked Then
                TBtR.Text = "Irradiance"
                TBTargtR.Text = TBtR.Text
                LabelR.Text = "µW/cm²"
                LTargR.Text = LabelR.Text
                Chart1.ChartAreas(0).AxisY.Title = LabelR.Text + "/nm"
                TBtP.Text = "Illuminance"
                TBTargtP.Text = TBtP.Text
                If PhotoIsMetric.Checked Then
                    LabelP.Text = "lm/m²"
                Else
                    LabelP.Text = "fc"
                End If
                LTargP.Text = LabelP.Text
                Chart1.ChartAreas(0).AxisY.Title = "µW/cm²/nm" + " @ " + TBWorkDist.Text
                ' When SPM is 1, the iris position from TBIrisPos is appended to the axis title,
                ' for example ", Iris 40%".
                If SPM = 1 Then
                    Chart1.ChartAreas(0).AxisY.Title = Chart1.ChartAreas(0).AxisY.Title + ", Iris " & Val2(TBIrisPos.Text) & "%"
                End If
            Else
                TBtR.Text = "Radiance"
                TBTargtR.Text = TBtR.Text
                LabelR.Text = "µW/cm²/sr"
                LTargR.Text = LabelR.Text
                Chart1.ChartAreas(0).AxisY.Title = LabelR.Text + "/nm"
                TBtP.Text = "Luminance"
                TBTargtP.Text = TBtP.Text
                If PhotoIsMetric.Checked Then
                    LabelP.Text = "cd/m²"
                Else
                    LabelP.Text = "fL"
                End If
                LTargP.Text = LabelP.Text
            End If
        ElseIf CTY = "F" Then
            TBtR.Text = "Total Flux"
            TBTargtR.Text = TBtR.Text
            LabelR.Text = "µW"
            LTargR.Text = LabelR.Text
            Chart1.ChartAreas(0).AxisY.Title = LabelR.Text + "/nm"
            TBtP.Text = "Lumens"
            TBTargtP.Text = TBtP.Text
            LabelP.Text = "lm"
            LTargP.Text = LabelP.Text
        Else
            TBtR.Text = "?"
            TBTargtR.Text = TBtR.Text
            LabelR.Text = "?"
            LTargR.Text = LabelR.Text
            TBtP.Text = "?"
            TBTargtP.Text = TBtP.Text
            LabelP.Text = "?"
            LTargP.Text = LabelP.Text
            Chart1.ChartAreas(0).AxisY.Title = "?"
        End If
        ' The previous diagram's bitmap is released before the next one is made.
        If PBCIE.Image IsNot Nothing Then PBCIE.Image.Dispose()
        ' The chromaticity diagram comes from an embedded resource that matches the selected CIE
        ' space. TBChroma names that space.
        If Chroma1931.Checked Then
            PBCIE.Image = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalroVio.1280px-PlanckianLocus.png"))
            TBChroma.Text = "CIE 1931 x,y"
        Else
            PBCIE.Image = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalroVio.cieuv.png"))
            TBChroma.Text = "CIE 1976 u',v'"
        End If
        ' The ATF name is added to the axis title on its own line so the chart shows which
        ' correction is applied.
        If ATF <> "NONE" Then
            Chart1.ChartAreas(0).AxisY.Title = Chart1.ChartAreas(0).AxisY.Title + vbCrLf + "ATF " + ATF
        End If
    End Sub
    ''' <summary>
    ''' Clears all ATF state, then rebuilds the ATF menu from the device's list and, if a set is
    ''' active, multiplies each of its coefficient tables into ATFCoef. It can also set CTY from the
    ''' third character of an active ATF's menu text. UpdateIndividualATFs controls whether the
    ''' per-item check marks are rewritten.
    ''' </summary>
    Sub SetATF(Optional UpdateIndividualATFs As Boolean = True)
        Dim I As Integer
        ATF = "NONE"
        CTY = BaseCTY
        ' Every coefficient starts at 1.0, so with no ATF the spectrum is left unscaled.
        For I = 0 To ATFCoef.GetUpperBound(0)
            ATFCoef(I) = 1.0
        Next
        ' When VER parses below 1.12, the ATF commands are not used and the menu stays disabled.
        If Val(VER) < 1.12 Then
            ATF = "NONE"
            ATFMenu.Checked = False
            ATFMenu.Enabled = False
            Return
        End If
        ATFMenu.Enabled = False
        ATFMenu.Checked = False
        ATFMenuItem1.Enabled = False
        ATFMenuItem1.Text = "1"
        ATFMenuItem2.Enabled = False
        ATFMenuItem2.Text = "2"
        ATFMenuItem3.Enabled = False
        ATFMenuItem3.Text = "3"
        ATFMenuItem4.Enabled = False
        ATFMenuItem4.Text = "4"
        If UpdateIndividualATFs Then
            ATFMenuItem1.Checked = False
            ATFMenuItem2.Checked = False
            ATFMenuItem3.Checked = False
            ATFMenuItem4.Checked = False
        End If
        ' The first reply line is discarded. Each following line is one ATF entry, and a blank
        ' line ends the list.
        Send("atf*")
        Receive(True, "")
        Dim P As String
        Do
            P = Receive(True, "")  ' Log, n/a if blank
            If P = "" Then Exit Do
            ' Val reads the leading number, so a line such as "3 xyz" enables item 3. Numbers
            ' outside 1 to 4 are ignored.
            Select Case Val(P)
                Case 1
                    ATFMenu.Enabled = True
                    ATFMenuItem1.Enabled = True
                    ATFMenuItem1.Text = P
                Case 2
                    ATFMenu.Enabled = True
                    ATFMenuItem2.Enabled = True
                    ATFMenuItem2.Text = P
                Case 3
                    ATFMenu.Enabled = True
                    ATFMenuItem3.Enabled = True
                    ATFMenuItem3.Text = P
                Case 4
                    ATFMenu.Enabled = True
                    ATFMenuItem4.Enabled = True
                    ATFMenuItem4.Text = P
            End Select
        Loop
        ' The reply is the active ATF list, for example "1,3", or "NONE".
        Send("atf")
        P = Receive(False, "NONE")
        If P = "NONE" Then
            ATF = "NONE"
            Return
        End If
        ATFMenu.Checked = True
        ATF = P
        ' The coefficients are reset because each active ATF is multiplied in below, and earlier
        ' values would compound.
        For I = 0 To ATFCoef.GetUpperBound(0)
            ATFCoef(I) = 1.0
        Next
        Send("stm1")
        ReceiveOK()
        ' The wavelength range is set to MinWL..MaxWL so the table read below has one value per
        ' wavelength in ATFCoef's index range.
        Send("wlr" + CStr(MinWL) + "," + CStr(MaxWL))
        ReceiveOK()
        Dim AT As Integer
        Do ' For all defined ATFs
            AT = Val(P)
            If UpdateIndividualATFs Then
                If AT = 1 Then
                    ATFMenuItem1.Checked = True
                End If
                If AT = 2 Then
                    ATFMenuItem2.Checked = True
                End If
                If AT = 3 Then
                    ATFMenuItem3.Checked = True
                End If
                If AT = 4 Then
                    ATFMenuItem4.Checked = True
                End If
            End If
            ' When the third character of the item's text is not "-", it replaces CTY. For
            ' example, text "2 F" would switch the unit family to "F".
            If AT = 1 And Mid(ATFMenuItem1.Text, 3, 1) <> "-" Then
                CTY = Mid(ATFMenuItem1.Text, 3, 1)
            End If
            If AT = 2 And Mid(ATFMenuItem2.Text, 3, 1) <> "-" Then
                CTY = Mid(ATFMenuItem2.Text, 3, 1)
            End If
            If AT = 3 And Mid(ATFMenuItem3.Text, 3, 1) <> "-" Then
                CTY = Mid(ATFMenuItem3.Text, 3, 1)
            End If
            If AT = 4 And Mid(ATFMenuItem4.Text, 3, 1) <> "-" Then
                CTY = Mid(ATFMenuItem4.Text, 3, 1)
            End If
            Send("atfg" + CStr(AT))
            ReceiveOK()
            Send("tsp")
            Receive(True, "")
            ' Each ATF's factor multiplies the running product. Two active ATFs with 0.9 and 0.8
            ' at a wavelength leave 0.72 there.
            For I = MinWL To MaxWL
                ATFCoef(I) *= Val(Receive(True, "1.0"))
            Next
            Receive(True, "")
            ' When no comma remains, the last entry has been handled.
            If InStr(P, ",") = 0 Then Exit Do
            P = Mid(P, InStr(P, ",") + 1)
        Loop
    End Sub
    ''' <summary>
    ''' Converts a metric photometric value to English units when English is selected: lux to
    ''' footcandles for irradiant sources, otherwise nits to foot-lamberts. Flux ("F") values are
    ''' returned unchanged.
    ''' </summary>
    Function Anglofy(Metric As Double) As Double
        If CTY = "F" Or Not PhotoIsEnglish.Checked Then Return Metric
        If IrradiantSource.Checked Then
            Return Metric * LuxToFootcandles
        End If
        Return Metric * NitsToFootLamberts
    End Function
    ''' <summary>
    ''' Exact inverse of Anglofy under the same conditions, so DeAnglofy(Anglofy(v)) returns v.
    ''' </summary>
    Function DeAnglofy(English As Double) As Double
        If CTY = "F" Or Not PhotoIsEnglish.Checked Then Return English
        If IrradiantSource.Checked Then
            Return English / LuxToFootcandles
        End If
        Return English / NitsToFootLamberts
    End Function
    ''' <summary>
    ''' Chooses the 2° or 10° observer table, then fills CHXYZ with each channel's X, Y and Z at
    ''' every power level. Each value is the sum over WLL..WLH of the tristimulus value times the
    ''' interpolated spectrum, scaled by Flum. Only channels that have a bar in SBCH are computed,
    ''' so SetUpScrollBars must run first.
    ''' </summary>
    Sub SetUpTriStim()
        If TriStimIs2.Checked Then
            TriStim = TriStim2Degree
        Else
            TriStim = TriStim10Degree
        End If
        Dim ch As Integer, Level As Integer, WL As Integer, N As Double
        For ch = 0 To NUM_CHAN - 1 ' Loop for all Channels
            If SBCH(ch) IsNot Nothing Then
                For Level = 0 To NUM_LEVEL - 1  ' Loop for all power levels
                    CHXYZ(ch, Level, 0) = 0.0 : CHXYZ(ch, Level, 1) = 0.0 : CHXYZ(ch, Level, 2) = 0.0
                    ' TriStim is indexed from WLL, so the row for wavelength WL is WL-WLL.
                    For WL = WLL To WLH  ' Only NIST supports 360-380, do to limitations of the MSA viewing booth.
                        ' There are 13 levels: 0 maps to 1.0, 1 to 10 map to 10 to 100,
                        ' 11 maps to 0.01, and 12 maps to 0.1.
                        If Level = 0 Then
                            N = InterpSDP(ch, 1.0, WL, False)
                        ElseIf Level <= 10 Then
                            ' For example, level 5 samples the spectrum at power 50.
                            N = InterpSDP(ch, Level * 10, WL, False)
                        ElseIf Level = 11 Then
                            N = InterpSDP(ch, 0.01, WL, False)
                        Else
                            N = InterpSDP(ch, 0.1, WL, False)
                        End If
                        CHXYZ(ch, Level, 0) += TriStim(WL - WLL, 0) * N
                        CHXYZ(ch, Level, 1) += TriStim(WL - WLL, 1) * N
                        CHXYZ(ch, Level, 2) += TriStim(WL - WLL, 2) * N
                    Next
                    CHXYZ(ch, Level, 0) *= Flum
                    CHXYZ(ch, Level, 1) *= Flum
                    CHXYZ(ch, Level, 2) *= Flum
                Next
            Else
                ' Channels without a bar get zero XYZ, so sums across channels ignore them.
                For Level = 0 To NUM_LEVEL - 1  ' Loop for all power levels
                    CHXYZ(ch, Level, 0) = 0.0 : CHXYZ(ch, Level, 1) = 0.0 : CHXYZ(ch, Level, 2) = 0.0
                Next
            End If
        Next
    End Sub
    Sub SetUpWavelengthText()
        ' PTY "1" labels the wavelength as peak, "2" as center, and any other value as centroid.
        If PTY = "1" Then
            TBtWL.Text = "Peak"
        ElseIf PTY = "2" Then
            TBtWL.Text = "Center"
        Else
            TBtWL.Text = "Centroid"
        End If
    End Sub
    ' TE=0 LogType from both, Log type 1= Log Output only, Log Type 2 = Log Sent Only
    Sub Log(ByRef Info As String, Optional LogType As Integer = 0)
        ' Nothing is written while the log window is hidden. Only types 0 and 2 are appended here.
        If Not LogForm.Visible Then Return
        If LogType = 0 Or LogType = 2 Then
            LogForm.TBD.SuspendLayout()
            ' The oldest line is dropped until 300 or fewer remain. The +2 skips the CR/LF pair.
            Do While LogForm.TBD.Lines.Count > 300
                LogForm.TBD.Text = Mid(LogForm.TBD.Text, InStr(LogForm.TBD.Text, vbNewLine) + 2)
            Loop
            LogForm.TBD.AppendText(Info + vbNewLine)
            LogForm.TBD.ResumeLayout()
        End If
    End Sub
    ''' <summary>
    ''' Gets each channel's peak wavelength and FWHM, either computed from stored spectra or read
    ''' from the device. It then rebuilds one colored bar per live channel or cluster, laid out left
    ''' to right in order of rising peak wavelength beneath Chart1.
    ''' </summary>
    Sub SetUpScrollBars()
        Dim ch As Integer
        Dim I As Integer
        For ch = 0 To NUM_CHAN - 1 ' Loop for all Channels
            LIN(ch) = 0.0
        Next
        Dim LinCopy(NUM_CHAN - 1) As Double
        ' In simulation, the peak and FWHM come from the spectrum interpolated at power 70.
        ' Channels with CCL(ch,0)=0 get zero, which later marks them as having no bar.
        If Sim Then ' Skip the sending of LIN. Do the same things that would have resulted from Sending LIN.
            For ch = 0 To NUM_CHAN - 1
                If CCL(ch, 0) <> 0 Then
                    Dim SpecData(2000) As Double
                    For I = MinWL To MaxWL
                        SpecData(I) = InterpSDP(ch, 70, I, False)
                    Next
                    LIN(ch) = find_peakWL(SpecData, CCL(ch, 1))
                    If LIN(ch) < 0.0 Then LIN(ch) = CCL(ch, 1) ' Shouldn't happen, but if the wavelength set is terribly off, could
                    LinCopy(ch) = LIN(ch)
                    FWHM(ch) = find_FWHM(SpecData, CCL(ch, 1))
                Else
                    LIN(ch) = 0.0
                    LinCopy(ch) = 0.0
                    FWHM(ch) = 0.0
                End If
            Next
        Else
            ' With more than one unit, the "0/" prefix is sent and each reply names its unit.
            If NumUN > 1 Then
                Send("0/lin")
            Else
                Send("lin")
            End If
            SP.ReadTimeout = 1000
            Receive(True, "Ok")
            Dim P As String
            Dim ChIndex As Integer
            Do
                P = Receive(True, "Ok")
                ' A blank or two-character "n\" line only ends the read if nothing has arrived
                ' after a 100 ms wait.
                If P = "" Or (Len(P) = 2 And Mid(P, 2, 1) = "\") Then
                    Thread.Sleep(100)
                    If SP.BytesToRead = 0 Then Exit Do
                Else
                    ' For example, "5,..." gives index 4. "2\03,..." gives (2-1)*PHY_CHAN+3-1,
                    ' which is 18 when PHY_CHAN is 16.
                    If InStr(P, "\") = 0 Then ' If only 1 UN, then the response will begin with the channel number. Otherwise as mm\nn, we want to sequence the output such that the first channel of UN 1, second of UN 1,...last of UN1, then first of UN2, etc.
                        ChIndex = Val(P) - 1
                    Else
                        ChIndex = (Val(P) - 1) * PHY_CHAN + Val(Mid(P, 3)) - 1
                    End If
                    ' The remaining fields after the channel are the peak wavelength and then the
                    ' FWHM, separated by commas.
                    P = P.Substring(P.IndexOf(",") + 1)
                    LIN(ChIndex) = Val(P)
                    If LIN(ChIndex) < 0.0 Then LIN(ChIndex) = CCL(ChIndex, 1) ' Shouldn't happen, but if the wavelength set is terribly off.
                    LinCopy(ChIndex) = LIN(ChIndex)
                    P = P.Substring(P.IndexOf(",") + 1)
                    FWHM(ChIndex) = Val(P)
                End If
            Loop
            Send("alac")
            Receive(False, "Ok")
        End If
        ' Set-up Ordered by Wavelength
        Dim WLList(NUM_CHAN - 1) As Integer
        For ch = 0 To NUM_CHAN - 1
            WLList(ch) = ch
        Next
        System.Array.Sort(LinCopy, WLList)
        For ch = 0 To NUM_CHAN - 1
            Console.WriteLine(CStr(WLList(ch) + 1) + "    " + CStr(LinCopy(ch)))
        Next

        ' First, determine how many CHs will be live CHs
        NumSBCH = 0
        Dim CHSeen(512) As Integer
        For I = 0 To CHSeen.GetUpperBound(0)
            CHSeen(I) = -1
        Next
        For ch = 0 To NUM_CHAN - 1
            ' A channel counts only if it is enabled and passes the cluster filter. TBCluster set
            ' to 0, or a disabled TSCluster, admits all channels. Otherwise TBCluster must equal
            ' -CCL(ch,2)-1, so 2 selects channels with CCL(ch,2)=-3.
            If CCL(ch, 0) <> 0 And (Val(TBCluster.Text) = -CCL(ch, 2) - 1 Or Val(TBCluster.Text) = 0 Or (Not TSCluster.Enabled)) Then
                If CCL(ch, 2) <= 0 Then 'a black hole
                    NumSBCH += 1 ' This is the true criteria for a live channel
                Else
                    ' Channels sharing a positive CCL(ch,2) group share one bar, so only the first
                    ' one seen is counted.
                    If CHSeen(CCL(ch, 2)) = -1 Then ' A hot clustered CH
                        CHSeen(CCL(ch, 2)) = 0 ' There may not be a second live CH in this CH, so do this first.
                        NumSBCH += 1
                    End If
                End If
            End If
        Next
        ' Getting output onto screen
        Dim X As Double = Chart1.Width / NumSBCH
        Dim Y As Integer = Me.ClientSize.Height - (Chart1.Location.Y + Chart1.Height) - 2
        Dim Tnext As Double = Chart1.Left
        Dim C(2) As Integer
        ' 2) Busy work to clear any previously defined scrollbars (implying we are resetting the number of physical channels).
        For I = 0 To CHSeen.GetUpperBound(0)
            CHSeen(I) = -1
        Next
        ' Old bars are removed from the form before new ones are made, so a rebuild does not leave
        ' duplicate controls.
        For ch = 0 To NUM_CHAN - 1 ' Loop for all Channels
            If SBCH(ch) IsNot Nothing Then
                Me.Controls.Remove(SBCH(ch))
                SBCH(ch) = Nothing
            End If
        Next
        ToolTip1.RemoveAll()
        ' 3) Actual assignment. Note that if SBCH(ch) is not nothing it is a live channel.
        NumSBCH = 0
        Dim ord As Integer
        For ch = 0 To NUM_CHAN - 1
            ord = WLList(ch)
            ' LinCopy and WLList are indexed by sorted position ch, while CCL, SBCH and Series use
            ' the channel number ord.
            If LinCopy(ch) <> 0.0 Then
                If CCL(ord, 2) <= 0 Or (CCL(ord, 2) > 0 AndAlso CHSeen(CCL(ord, 2)) = -1) Then
                    If (Not TSCluster.Enabled) Or (Val(TBCluster.Text) = 0) Or (Val(TBCluster.Text) = -CCL(ord, 2) - 1) Then
                        ' The group records its first channel, so later members of the group add
                        ' their names to this bar's tooltip instead of getting their own bar.
                        If CCL(ord, 2) > 0 Then CHSeen(CCL(ord, 2)) = ord
                        SBCHOrder(NumSBCH) = ord
                        NumSBCH += 1
                        SBCH(ord) = New AlroTo.AlroTo
                        C = PeakToRGB(LinCopy(ch), CCL(ord, 1))
                        SBCH(ord).BackColor = Color.FromArgb(C(0), C(1), C(2))
                        ' Chart series are offset by 2 from channel numbers, so channel 0 colors
                        ' Series(2).
                        Chart1.Series(ord + 2).Color = Color.FromArgb(C(0), C(1), C(2))
                        SBCHMaximum = 1000
                        SBCH(ord).Maximum = SBCHMaximum
                        SBCH(ord).Value = SBCHMaximum
                        SBCH(ord).Height = Y
                        ' Two pixels are left as a gap between neighboring bars.
                        SBCH(ord).Width = CInt(X - 2)
                        SBCH(ord).Top = Chart1.Location.Y + Chart1.Height + 2
                        SBCH(ord).Left = CInt(Tnext)
                        Tnext += X
                        SBCH(ord).Name = "SBCH" + CStr(ord + 1)
                        Me.Controls.Add(SBCH(ord))
                        AddHandler SBCH(ord).Scroll, AddressOf SBCH_ScrollHandler
                        AddHandler SBCH(ord).MouseDown, AddressOf SBCH_MouseDown
                        AddHandler SBCH(ord).MouseUp, AddressOf SBCH_MouseUp
                        ' For white channels the peak value is shown in kelvin rather than nm.
                        If CCL(ord, 1) > ITS_A_WHITE_LED Then
                            ToolTip1.SetToolTip(SBCH(ord), "White" + vbCrLf + CStr(System.Math.Round(LinCopy(ch))) + "K" + vbCrLf + ChName(ord, "CH"))
                        Else
                            ToolTip1.SetToolTip(SBCH(ord), CStr(System.Math.Round(LinCopy(ch))) + "nm" + vbCrLf + ChName(ord, "CH"))
                        End If
                    End If
                Else
                    ' A group member whose group already has a bar adds "+name" to that bar's
                    ' tooltip.
                    ToolTip1.SetToolTip(SBCH(CHSeen(CCL(ord, 2))), ToolTip1.GetToolTip(SBCH(CHSeen(CCL(ord, 2)))) + "+" + ChName(ord, ""))
                End If
            End If
        Next
        Me.Update()
    End Sub
    ''' <summary>
    ''' Names a zero-based channel. Channels below PHY_CHAN give Prefix plus the number. Higher ones
    ''' give unit/Prefix plus the number, so 18 with PHY_CHAN 16 gives "2/CH3".
    ''' </summary>
    Function ChName(Chan0 As Integer, Optional ByRef Prefix As String = "") As String
        If Chan0 < PHY_CHAN Then
            Return Prefix + (Chan0 + 1).ToString
        Else
            Return ((Math.Truncate(Chan0 / PHY_CHAN)) + 1).ToString + "/" + Prefix + CStr(Chan0 Mod PHY_CHAN + 1)
        End If
    End Function
    ''' <summary>
    ''' Draws vertical text using the graphics of the bar's paint event, once near the bar's lower
    ''' edge and once at the origin.
    ''' </summary>
    Sub SBCH_Paint(sender As Object, e As PaintEventArgs)
        Dim MyFont As Font = New Font("Arial", 10)
        Dim MyStringFormat As StringFormat = New StringFormat(StringFormatFlags.DirectionVertical)
        Dim B As AlroTo.AlroTo = CType(sender, AlroTo.AlroTo)
        Dim Header As Graphics = e.Graphics
        Header.DrawString("Hey there!", MyFont, Brushes.Black, B.Left + 2, B.Top + B.Height - 10, MyStringFormat)
        Header.DrawString("Hey there!", Control.DefaultFont, Brushes.Black, 0, 0, MyStringFormat)
        B.Dispose()
        Header.Dispose()
    End Sub
    ''' <summary>
    ''' Appends text to TBI and moves the caret to the end. When FerSure is set, or the text
    ''' contains "?", TBI flashes red four times.
    ''' </summary>
    Sub BlinkTBI(Optional ByRef TheText As String = "", Optional FerSure As Boolean = False)
        If TheText <> "" Then
            TBI.Text = TBI.Text & " " & TheText
        End If
        TBI.Select(TBI.Text.Length, 0)
        If InStr(TheText, "?") <> 0 Then FerSure = True
        If FerSure Then
            Dim C As Color = TBI.BackColor
            Dim I As Integer
            For I = 1 To 4
                TBI.BackColor = Color.Red
                ' Update forces a repaint because Thread.Sleep blocks the message loop. The full
                ' blink holds the UI thread for about 525 ms.
                TBI.Update()
                Thread.Sleep(75)
                TBI.BackColor = C
                TBI.Update()
                If I <> 4 Then Thread.Sleep(75)
            Next
        End If
    End Sub
End Class
