' Loads a target spectrum from a delimited text file into BaseTSP, exchanges text commands and
' replies with one or more units through SP, and recomputes the plotted and displayed values from
' channel settings. GetSCP reads channel values into SCP from unit 1 and then from each further
' unit, setting the shared UN before the prefixed sSend and sReceive calls. SetSCP writes SCP back
' in the other direction. UpdatePlot rebuilds TSP and sums per-channel curves into Spectrum, and
' UpdateInfo derives totals, chromaticity, colour temperature and a characteristic wavelength from
' those arrays, so UpdatePlot must run first for them to be current. Every I/O routine returns at
' once when Sim is set, and Dont is held True while controls are moved from code.
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Works in two passes: the first finds where the last ascending run of wavelengths starts, and
    ''' the second loads only that run into whole-number bins of BaseTSP by linear interpolation.
    ''' </summary>
    Public Sub LoadCSV(ByRef FileName As String)
        Dim CSVData() As String, Pos As Integer
        Try
            CSVData = System.IO.File.ReadAllLines(FileName)
        Catch ex As Exception
            MsgBox(ex.Message, 0, "Error Loading .CSV File")
            Exit Sub
        End Try

        Dim RunStartLine As Integer = -1, LastGoodLambda As Double = -1
        For Pos = 0 To CSVData.GetUpperBound(0)
            ' The array element is passed ByRef, so the normalised text stays in CSVData and the
            ' second pass reads it without calling FormatCSVLine again.
            FormatCSVLine(CSVData(Pos))
            If Len(CSVData(Pos)) = 0 Then Continue For
            If InStr(CSVData(Pos), ",") = 0 Then Continue For
            ' Val reads only the leading number, so a header line gives 0 and is dropped whenever
            ' MinWL is above zero.
            If Val(CSVData(Pos)) < MinWL Then Continue For
            If LastGoodLambda = -1 Then  'First Data Point
                LastGoodLambda = Val(CSVData(Pos)) : RunStartLine = Pos : Continue For
            End If
            ' A wavelength equal to or below the previous one restarts the run; for 400, 410, 420,
            ' 400, 410 the load begins at the second 400.
            If Val(CSVData(Pos)) > LastGoodLambda Then
            Else
                RunStartLine = Pos ' Sorted Data (descending Lambda) Encountered.  
            End If
            LastGoodLambda = Val(CSVData(Pos))
        Next

        If RunStartLine = -1 Then
            MsgBox("I could not find any .CSV spectral data points.", 0, "Error Loading .CSV File")
            Exit Sub
        End If

        ' Bins outside the loaded range stay zero.
        For Pos = 0 To BaseTSP.GetUpperBound(0)
            BaseTSP(Pos) = 0
        Next

        Try
            Dim lastLambda As Double = -1, lastVal As Double
            For Pos = RunStartLine To CSVData.GetUpperBound(0)
                If Len(CSVData(Pos)) = 0 Then Continue For
                If InStr(CSVData(Pos), ",") = 0 Then Continue For
                If Val(CSVData(Pos)) < MinWL Then Continue For
                Dim curLambda As Double = Val(CSVData(Pos))
                ' Leaves the loop early; points already loaded stay in BaseTSP and the file name
                ' is still shown.
                If curLambda > MaxWL Or curLambda < 0 Then
                    MsgBox("Bad wavelength value of " & curLambda & vbNewLine & "encountered on line #" & (Pos + 1) & " of file", , "Error Loading .CSV File") : Exit For
                End If
                ' The value is the text after the first comma; Val stops at the next non-numeric
                ' character, so any further columns are ignored.
                Dim curVal As Double = Val(Mid(CSVData(Pos), InStr(CSVData(Pos), ",") + 1))
                ' An exact whole-number wavelength is stored directly, which covers the first
                ' point, since it has no predecessor to interpolate from.
                If curLambda = Int(curLambda) Then BaseTSP(curLambda) = curVal
                If lastLambda <> -1 Then
                    ' Fills every whole bin after lastLambda up to curLambda; from 400.5 (value 2)
                    ' to 402 (value 5), bin 401 gets 2 + 3 × 0.5 / 1.5 = 3 and bin 402 gets 5.
                    For LI = Int(lastLambda + 1) To Int(curLambda)
                        BaseTSP(LI) = lastVal + (curVal - lastVal) * ((LI - lastLambda) / (curLambda - lastLambda))
                    Next
                End If
                lastLambda = curLambda
                lastVal = curVal
            Next
            TBTargSpec.Text = FileName
            ' Puts the caret at the end so the file name, not the path start, stays visible.
            TBTargSpec.Select(TBTargSpec.Text.Length, 0)
        Catch ex As Exception
            MsgBox(ex.Message, 0, "Error Loading .CSV File")
        End Try
    End Sub
    ''' <summary>
    ''' If the line has ; : | ^ or a tab, the first one found is taken as the field separator.
    ''' Commas become decimal points and that separator becomes a comma, so "450,5;1,2" turns into
    ''' "450.5,1.2". Other lines are left unchanged.
    ''' </summary>
    Public Sub FormatCSVLine(ByRef CSV As String)
        If Len(CSV) = 0 Then Exit Sub
        Dim Pos As Integer = CSV.IndexOfAny({";"c, ":"c, "|"c, "^"c, ControlChars.Tab}) : If Pos = -1 Then Exit Sub
        Dim Realsep As Char = CSV.Substring(Pos, 1)
        CSV = CSV.Replace(",", ".").Replace(Realsep, ",")
    End Sub
    Public Sub Send(TheString As String)
        If Sim Then Exit Sub
        ' Opens the port on first use; otherwise pending input is discarded so the next read sees
        ' only replies to this command.
        If Not SP.IsOpen Then SP.Open() Else SP.DiscardInBuffer()
        SP.Write(TheString & vbCr)
        Log(TheString, 0)
    End Sub
    Public Sub sSend(TheString As String)
        If Sim Then Exit Sub
        If Not SP.IsOpen Then SP.Open() Else SP.DiscardInBuffer()
        ' Same as Send, but the text is prefixed with the current UN and a slash.
        SP.Write(UN & "/" & TheString & vbCr)
        Log(UN & "/" & TheString, 0)
    End Sub
    ''' <summary>
    ''' Same as Send, but nothing is logged.
    ''' </summary>
    Public Sub QSend(TheString As String)
        If Sim Then Exit Sub
        If Not SP.IsOpen Then SP.Open() Else SP.DiscardInBuffer()
        SP.Write(TheString & vbCr)
    End Sub
    ''' <summary>
    ''' Unless List is set, one line is read and discarded before the line that is returned. In Sim
    ''' mode SimReturn comes back without touching SP.
    ''' </summary>
    Public Function Receive(Optional ByVal List As Boolean = False, Optional ByVal SimReturn As String = "Ok") As String
        If Sim Then Return SimReturn
        If Not List Then SP.ReadTo(vbCrLf)
        Dim RV As String = SP.ReadTo(vbCrLf)
        Log(RV, 0)
        Return RV
    End Function
    Public Function sReceive(Optional ByVal List As Boolean = False, Optional ByVal SimReturn As String = "Ok") As String
        If Sim Then Return SimReturn
        If Not List Then SP.ReadTo(vbCrLf)
        ' The reply must start with a number and a backslash; any number other than UN throws
        ' before the rest of the line is read.
        Dim retUN As String = SP.ReadTo("\")
        If Val(retUN) <> UN Then Throw New ApplicationException("Unknown slave (#" & retUN & ") response")
        Dim RV As String = SP.ReadTo(vbCrLf)
        Log(retUN & "\" & RV, 0)
        Return RV
    End Function
    Public Function QReceive(Optional ByVal List As Boolean = False, Optional ByVal SimReturn As String = "Ok") As String
        If Sim Then Return SimReturn
        If Not List Then SP.ReadTo(vbCrLf)
        Return SP.ReadTo(vbCrLf)
    End Function
    ''' <summary>
    ''' Throws unless the reply is exactly "Ok".
    ''' </summary>
    Public Sub ReceiveOK()
        If Sim Then Exit Sub
        Dim R As String = Receive()
        If R <> "Ok" Then Throw New ApplicationException("Unit returned """ & R & """ instead of ""Ok""")
    End Sub
    Public Sub sReceiveOK()
        If Sim Then Exit Sub
        Dim R As String = sReceive()
        If R <> "Ok" Then Throw New ApplicationException("Unit returned """ & R & """ instead of ""Ok""")
    End Sub
    Public Sub UpdateInfo(Optional DontSetSBLevel As Boolean = False)
        ' The radiometric total sums every element of Spectrum, while the weighted sums below
        ' cover only WLL to WLH, with the table rows offset by WLL.
        NominalRadio = Spectrum.Sum
        TBR.Text = NominalRadio.ToString("#####0.00")
        NominalPhoto = 0
        XYZ(0) = 0 : XYZ(1) = 0 : XYZ(2) = 0
        For I As Integer = WLL To WLH
            NominalPhoto += Spectrum(I) * TriStim2Degree(I - WLL, 1)
            XYZ(0) += Spectrum(I) * TriStim(I - WLL, 0)
            XYZ(1) += Spectrum(I) * TriStim(I - WLL, 1)
            XYZ(2) += Spectrum(I) * TriStim(I - WLL, 2)
        Next I
        NominalPhoto *= Flum : XYZ(0) *= Flum : XYZ(1) *= Flum : XYZ(2) *= Flum
        If CTY = "F" Then  'Convert to fc / ftL
            ' With CTY "F" the values are divided by 10000 before Anglofy.
            NominalPhoto /= 10000 : XYZ(0) /= 10000 : XYZ(1) /= 10000 : XYZ(2) /= 10000
        End If
        NominalPhoto = Anglofy(NominalPhoto)
        TBP.Text = NominalPhoto.ToString("#####0.00")
        If XYZ(0) + XYZ(1) + XYZ(2) = 0 Then
            TBxy.Text = ""
            xy(0) = 0
            xy(1) = 0
        Else
            If Chroma1931.Checked Then
                xy(0) = XYZ(0) / (XYZ(0) + XYZ(1) + XYZ(2))
                xy(1) = XYZ(1) / (XYZ(0) + XYZ(1) + XYZ(2))
            Else
                ' This is the u′v′ form: with X = Y = Z = 1 it gives 4/19 ≈ 0.211 and 9/19 ≈
                ' 0.474, where the 1931 branch gives 0.333 for both.
                xy(0) = 4 * XYZ(0) / (XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2))
                xy(1) = 9 * XYZ(1) / (XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2))
            End If
            TBxy.Text = xy(0).ToString("0.000") & Delim & xy(1).ToString("0.000")
        End If
        PBCIE.Refresh()
        Dim CChr = calc_CCT(XYZ)
        If CChr <= 0 Then TBCCT.Text = "" Else TBCCT.Text = CChr.ToString("#####")

        Dim MaxVal As Double = 0, CentralWL As Integer, Pos As Integer
        ' The strict comparison keeps the first bin when several share the maximum; CentralWL is
        ' used only when MaxVal is above zero.
        For Pos = MinWL To MaxWL - 1
            If Spectrum(Pos) > MaxVal Then CentralWL = Pos : MaxVal = Spectrum(Pos)
        Next
        If PTY = "1" Then
            If MaxVal = 0 Then TBWavelength.Text = "" : GoTo SkipTBWavelength
            Try  'Yet Another Parabolic Interpolation
                ' Fits a parabola through the peak bin and its two neighbours and reports its
                ' vertex −b/2a. Values 1, 3, 2 at 499, 500, 501 give a = −1.5 and b = 1500.5, so
                ' 500.17. An exception, such as a peak at the array edge, blanks the box.
                Dim CWL1 As Single() = {CentralWL - 1, CentralWL, CentralWL + 1}, CWL2 As Single() = {Spectrum(CentralWL - 1), Spectrum(CentralWL), Spectrum(CentralWL + 1)}
                Dim a As Single = (CWL1(2) * (-CWL2(0) + CWL2(1)) + CWL1(1) * (CWL2(0) - CWL2(2)) + CWL1(0) * (-CWL2(1) + CWL2(2))) / ((CWL1(0) - CWL1(1)) * (CWL1(0) - CWL1(2)) * (CWL1(1) - CWL1(2)))
                Dim b As Single = (CWL1(2) * CWL1(2) * (CWL2(0) - CWL2(1)) + CWL1(0) * CWL1(0) * (CWL2(1) - CWL2(2)) + CWL1(1) * CWL1(1) * (-CWL2(0) + CWL2(2))) / ((CWL1(0) - CWL1(1)) * (CWL1(0) - CWL1(2)) * (CWL1(1) - CWL1(2)))
                TBWavelength.Text = (-b / (2.0 * a)).ToString("###0.00")
            Catch ex As Exception
                TBWavelength.Text = ""
            End Try
        ElseIf PTY = "2" Then

            If MaxVal = 0 Then TBWavelength.Text = "" : GoTo SkipTBWavelength
            'This is flawed in the case of compensating side lobes.
            For Pos = MinWL To MaxWL
                If Spectrum(Pos) > MaxVal * 0.5 Then Exit For
            Next
            ' The crossing is interpolated between the first bin above half maximum and the bin
            ' before it; with 2 and 6 around a half maximum of 5 the fraction is 0.75, so the
            ' crossing lies 0.25 below Pos.
            Dim OtherFraction As Double = (MaxVal * 0.5 - Spectrum(Pos - 1)) / (Spectrum(Pos) - Spectrum(Pos - 1))
            Dim LeftCrossing As Single = (Pos - 1) + OtherFraction
            For Pos = MaxWL - 1 To MinWL Step -1
                If Spectrum(Pos) > MaxVal * 0.5 Then Exit For
            Next
            OtherFraction = (MaxVal * 0.5 - Spectrum(Pos + 1)) / (Spectrum(Pos) - Spectrum(Pos + 1))
            Dim RightCrossing As Single = (Pos + 1) - OtherFraction
            ' Reports the midpoint of the left and right half-maximum crossings.
            TBWavelength.Text = ((LeftCrossing + RightCrossing) / 2).ToString("###0.00")
        Else 'Centroid
            Dim DX As Double = 0, DXY As Double = 0
            For Pos = 0 To Spectrum.GetUpperBound(0)
                ' The centroid uses the whole array, so the index itself is the wavelength.
                DX += Spectrum(Pos) : DXY += Spectrum(Pos) * Pos
            Next
            If DX = 0 Then TBWavelength.Text = "" : GoTo SkipTBWavelength
            TBWavelength.Text = (DXY / DX).ToString("###0.00")
        End If
SkipTBWavelength:
        WLIsLive = False
        MaxVal = SCP.Max
        TBPL.Text = MaxVal.ToString("#####0.00")
        If Not DontSetSBLevel Then
            Dont = True
            ' The level bar is inverted: with SLM 100, SBLevelMaximum 1000 and a largest SCP of
            ' 25, the scaled value is 250 and the bar is set to 750.
            MaxVal = MaxVal / SLM * SBLevelMaximum
            If MaxVal > SBLevelMaximum Then MaxVal = SBLevelMaximum
            SBLevel.Value = SBLevelMaximum - MaxVal
            Dont = False
        End If

        If TSPEnabled.Checked Then
            TBTargR_V = 0
            ' The Decimal loop variable is converted implicitly when it is used as an array index.
            For I As Decimal = NUDStartWL.Value To NUDEndWL.Value Step 1
                TBTargR_V += TSP(I)
            Next
            TBTargR.Text = TBTargR_V.ToString("#####0.00")
            TBTargP_V = 0
            TargXYZ(0) = 0 : TargXYZ(1) = 0 : TargXYZ(2) = 0
            For I As Integer = WLL To WLH
                TBTargP_V += TSP(I) * TriStim2Degree(I - WLL, 1)
                TargXYZ(0) += TSP(I) * TriStim(I - WLL, 0)
                TargXYZ(1) += TSP(I) * TriStim(I - WLL, 1)
                TargXYZ(2) += TSP(I) * TriStim(I - WLL, 2)
            Next I
            TBTargP_V *= Flum : TargXYZ(0) *= Flum : TargXYZ(1) *= Flum : TargXYZ(2) *= Flum
            If CTY = "F" Then  'Convert to fc / ftL
                TBTargP_V /= 10000 : TargXYZ(0) /= 10000 : TargXYZ(1) /= 10000 : TargXYZ(2) /= 10000
            End If
            TBTargP_V = Anglofy(TBTargP_V)
            TBTargP.Text = TBTargP_V.ToString("#####0.00")
            If TargXYZ(0) + TargXYZ(1) + TargXYZ(2) = 0 Then
                TBTargxy.Text = ""
            Else
                ' The target chromaticity is always the 1931 x, y pair, whatever Chroma1931 is set
                ' to.
                TBTargxy.Text = (TargXYZ(0) / (TargXYZ(0) + TargXYZ(1) + TargXYZ(2))).ToString("0.000") & Delim & (TargXYZ(1) / (TargXYZ(0) + TargXYZ(1) + TargXYZ(2))).ToString("0.000")
            End If
            CChr = calc_CCT(TargXYZ)
            If CChr <= 0 Then TBTargCCT.Text = "" Else TBTargCCT.Text = CChr.ToString("#####")
            Dim MeanSpec As Double = 0, StdDev As Double = 0 'RMSE calc
            For I As Decimal = NUDStartWL.Value To NUDEndWL.Value Step 1
                MeanSpec += TSP(I)
                ' Root mean square of the difference between the measured and target spectra,
                ' given as a percentage of the mean target. Three bins of target 10 that each
                ' differ by 1 give 1 / 10 × 100 = 10.00.
                StdDev += (Spectrum(I) - TSP(I)) ^ 2
            Next
            MeanSpec /= CDbl(NUDEndWL.Value - NUDStartWL.Value + 1)
            StdDev = Math.Sqrt(StdDev / CDbl(NUDEndWL.Value - NUDStartWL.Value + 1))
            TBRMSE.Text = (StdDev / MeanSpec * 100).ToString("####0.00")
        End If
        If CBCon.Checked Then  'External Console
            ' Each uniN command is confirmed with "Ok" before the query that follows it.
            ' Receive(False) skips one line before the answer is printed.
            Send("uni2") : ReceiveOK()
            Send("out") : Console.WriteLine("Power " & Receive(False))
            Send("uni0") : ReceiveOK()
            Send("out") : Console.WriteLine("Radio " & Receive(False))
            Send("uni1") : ReceiveOK()
            Send("out") : Console.WriteLine("Photo " & Receive(False))
            Send("cct") : Console.WriteLine("CCT " & Receive(False))
            Send("oxy") : Console.WriteLine("OXY " & Receive(False))
            Send("uni0") : ReceiveOK()
            Send("sts") : Console.WriteLine("targ Radio " & Receive(False))
            Send("uni1") : ReceiveOK()
            Send("sts") : Console.WriteLine("targ Photo " & Receive(False))
            Send("txy") : Console.WriteLine("TXY " & Receive(False))
            Console.WriteLine("LCalOverrideScale " & LCalOverrideScale)
            Console.WriteLine("Local Calc " & RadToIrrad())
            Console.WriteLine()
        End If
    End Sub
    Public Sub GetSCP()
        ' In Sim mode SCP keeps its current values and only the scale and bars are refreshed.
        If Sim Then GoTo MakeSCHValid
        ' Zeroed first, so channels that no unit reports stay at 0.
        For K As Integer = 0 To NUM_CHAN - 1 : SCP(K) = 0 : Next
        ' Receive(True) after "scp" discards one line; the loop then reads until an empty line
        ' ends the list.
        Send("uni2") : ReceiveOK() : Send("scp") : Receive(True)
        Dim S As String
        Do  'Receive SCP for this UO only
            S = Receive(True)
            If S = "" Then Exit Do
            If InStr(S, "NA") Then GoTo SkipSCPParse
            ' The leading field is a 1-based channel number. Lines containing "NA" and channels
            ' without a bar are skipped.
            Dim StChan As Integer = Val(S) - 1
            If SBCH(StChan) Is Nothing Then GoTo SkipSCPParse
            SCP(StChan) = Val(S.Substring(S.IndexOf(",") + 1))
SkipSCPParse:
        Loop
        ' The loop variable is the shared UN, so the prefixed sSend and sReceive calls below
        ' address each further unit in turn.
        For UN = 2 To NumUN
            sSend("uni2") : sReceiveOK() : sSend("scp") : Receive(True)
            Do  'Receive SCP for this UO only
                S = sReceive(True)
                If S = "" Then Exit Do
                If InStr(S, "NA") Then GoTo SkipSlaveSCPParse
                ' Channels are offset by PHY_CHAN for each unit: with PHY_CHAN 8, channel 2 on
                ' unit 3 goes to index 1 + 16 = 17.
                Dim StChan As Integer = Val(S) - 1 + (UN - 1) * PHY_CHAN
                If SBCH(StChan) Is Nothing Then GoTo SkipSlaveSCPParse
                SCP(StChan) = Val(S.Substring(S.IndexOf(",") + 1))
SkipSlaveSCPParse:
            Loop
        Next UN
MakeSCHValid:
        SetRelMax() : SetScrollbars()
    End Sub
    ''' <summary>
    ''' Writes units from the highest down to 2 and unit 1 last, and returns False at the first
    ''' failed step. Units already written keep their new settings.
    ''' </summary>
    Public Function SetSCP() As Boolean
        Dim PacketSCP As String = ""
        TBI.Text = ""
        For UN = NumUN To 2 Step -1
            If Not PreMakeItSo("UNI 2", True, UN, 500) Then Return False
            PacketSCP = "SCP 0 0"
            For I As Integer = (UN - 1) * PHY_CHAN To UN * PHY_CHAN - 1
                ' Only nonzero channels that have a bar are listed, as 1-based channel and value
                ' pairs. Invariant culture keeps a dot as the decimal mark, so SCP(9) = 2.5 on
                ' unit 2 with PHY_CHAN 8 adds " 2 2.5".
                If SCP(I) <> 0 And SBCH(I) IsNot Nothing Then _
                    PacketSCP &= " " & (I Mod PHY_CHAN + 1) & " " & CSng(SCP(I)).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Next I
            If Not PreMakeItSo(PacketSCP, True, UN, 500) Then Return False
        Next UN
        If Not PreMakeItSo("UNI 2", True, 1, 500) Then Return False
        PacketSCP = "SCP 0 0"
        For I As Integer = 0 To PHY_CHAN - 1
            If SCP(I) <> 0 And SBCH(I) IsNot Nothing Then _
                PacketSCP &= " " & (I + 1) & " " & CSng(SCP(I)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Next I
        Return MakeItSo(PacketSCP, True, False, 500, 1)
    End Function
    Public Sub SetRelMax()
        ' Skipped while SBCHMouseIsDown, so the scale does not shift during a drag.
        If SBCHMouseIsDown Then Exit Sub
        ' Sets the scale 10% above the largest SCP with a floor of 5: a largest value of 20 gives
        ' 22, and a largest value of 2 gives 5.
        SBCHRelMax = Math.Max(SCP.Max * 1.1, 5)
    End Sub
    Public Sub SetScrollbars()
        Dont = True
        For I As Integer = 0 To NUM_CHAN - 1
            If SBCH(I) Is Nothing Then Continue For
            Dim ScrollVal As Double
            If RBRel.Checked Then
                ' Relative mode scales against SBCHRelMax and absolute mode scales against SLM;
                ' both clamp at SBCHMaximum before the inverted bar value is set.
                ScrollVal = SCP(I) / SBCHRelMax * SBCHMaximum
                If ScrollVal > SBCHMaximum Then ScrollVal = SBCHMaximum
            Else
                ScrollVal = SCP(I) / SLM * SBCHMaximum
                If ScrollVal > SBCHMaximum Then ScrollVal = SBCHMaximum
            End If
            SBCH(I).Value = SBCHMaximum - ScrollVal
        Next I
        Dont = False
    End Sub
    Public Sub GetPresets(Optional ActivePreset As Integer = -1)
        ' The list is cleared even in Sim mode, which then leaves it empty.
        CMBPreset.Items.Clear()
        CMBPreset.Text = ""
        If Sim Then Exit Sub
        Dont = True
        Send("pre*") : Receive(True)
        Do
            Dim S As String = Receive(True)
            If S = "" Then Exit Do
            CMBPreset.Items.Add(S)
            ' Spaces become commas so that Val stops at the first field: "1 2 Name" gives 1, where
            ' Val alone would skip the spaces and give 12.
            If ActivePreset = Val(S.Trim.Replace(" ", ",")) Then CMBPreset.SelectedIndex = CMBPreset.Items.Count - 1
        Loop
        If ActivePreset = -1 Then CMBPreset.Text = "Select A Preset"
        Dont = False
    End Sub
    Public Sub UpdatePlot(Optional NoClear As Boolean = False, Optional KeepTSP As Boolean = False, Optional ForceTSPPlot As Boolean = False)
        If Not NoClear Then
            For Each ser In Chart1.Series
                ser.Points.Clear()
            Next
        End If
        Chart1.ChartAreas(0).AxisY.IsLogarithmic = CBLog.Checked
        ' TSP is rebuilt from BaseTSP, the scalar and Illuminant unless KeepTSP keeps the current
        ' values.
        If TSPEnabled.Checked AndAlso Not KeepTSP Then
            Dim TSPScalar As Double = Val2(TBTargScalar.Text)
            For Q As Integer = MinWL To MaxWL
                TSP(Q) = BaseTSP(Q) * TSPScalar * Illuminant(Q)
            Next
        End If
        If TSPEnabled.Checked Or ForceTSPPlot Then
            For I As Decimal = NUDPlotStartWL.Value To NUDPlotEndWL.Value Step 1
                ' Series 1 holds the target, series 0 the total and series C + 2 each channel;
                ' values of zero or below are left out when the axis is logarithmic.
                If TSP(I) > 0 Or Not CBLog.Checked Then Chart1.Series(1).Points.AddXY(I, TSP(I))
            Next
        End If
        For I As Integer = 0 To Spectrum.GetUpperBound(0) : Spectrum(I) = 0 : Next
        For C As Integer = 0 To NUM_CHAN - 1
            ' Only channels with a bar and an SCP of at least MinPwr add their InterpSDP curve to
            ' the freshly zeroed Spectrum.
            If SBCH(C) IsNot Nothing And SCP(C) >= MinPwr Then
                For I As Integer = MinWL To MaxWL
                    Dim tmp As Double = InterpSDP(C, SCP(C), I, False)
                    Spectrum(I) += tmp
                    If CBAllChan.Checked And I >= NUDPlotStartWL.Value And I <= NUDPlotEndWL.Value AndAlso (tmp > 0 Or Not CBLog.Checked) Then Chart1.Series(C + 2).Points.AddXY(I, tmp)
                Next
            End If
        Next C
        For I As Decimal = NUDPlotStartWL.Value To NUDPlotEndWL.Value Step 1
            If Spectrum(I) > 0 Or Not CBLog.Checked Then Chart1.Series(0).Points.AddXY(I, Spectrum(I))
        Next
        ModPlot()
    End Sub
End Class
