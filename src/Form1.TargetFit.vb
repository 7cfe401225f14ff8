' Builds a target spectrum and fits channel powers to it. CC_Click, LoadCSV or the unity text fill
' BaseTSP, and UpdateTSP turns it into TSP. BFit_Click either sends command strings through
' PreMakeItSo and MakeItSo, or fits locally: DoNNLS drives fit, fit drives nnls (with its h12 and
' g1 helpers), and the result lands in LSQ_pwr. color_correct can then adjust LSQ_pwr to match the
' target chromaticity, and LSQ_pwr is copied into SCP and applied with SetSCP. BaseTSP, TSP,
' LSQ_pwr, SCP, the TBTargScalar text and the Dont flag are shared between these steps.
Imports System.IO
Imports System.IO.Ports
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '=============== begin Class-level variables and arrays =============
    '=== vars you can toggle

    ' 0 dark skin	115 82 68	 
    ' 1 light skin	194 150 130	
    ' 2 blue sky	98 122 157	
    ' 3 foliage	87 108 67	
    ' 4 blue flower	133 128 177	
    ' 5 bluish green	103 189 170	
    ' 6 orange	214 126 44	
    ' 7 purple red	80 91 166	
    ' 8 moderate red	193 90 99	
    ' 9 purple	94 60 108	
    ' 10 yellow green	157 188 64	
    ' 11 orange yellow 	224 163 46	
    ' 12 blue	56 61 150	
    ' 13 green	70 148 73	
    ' 14 red	175 54 60	
    ' 15 yellow	231 199 31	
    ' 16 magenta	187 86 149	
    ' 17 cyan	8 133 161	
    ' 18 white	 243 243 242
    ' 19 neutral 8	200 200 200
    ' 20 neutral 6.5	160 160 160	
    ' 21 neutral 5	122 122 121
    ' 22 neutral 3.5	
    '=============== end vars you can toggle

#Region "earliest adds"

    ''' <summary>
    ''' Rebuilds BaseTSP from one ColorChecker patch. Column 0 of ColorChecker holds the sample
    ''' positions and the later columns hold percent values. The value at each tabulated position is
    ''' copied, and the positions between two rows are filled by straight-line interpolation.
    ''' Positions outside the table stay 0.
    ''' </summary>
    Private Sub CC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CC0.Click, CC1.Click, CC2.Click, CC3.Click, CC4.Click, CC5.Click, CC6.Click, CC7.Click, CC8.Click, CC9.Click, CC10.Click, CC11.Click, CC12.Click, CC13.Click, CC14.Click, CC15.Click, CC16.Click, CC17.Click, CC18.Click, CC19.Click, CC20.Click, CC21.Click, CC22.Click
        ' The patch number comes from the button name, so button CC7 reads column 7 + 1 = 8.
        Dim ChartColumn As Integer = Val(Mid(sender.name, 3)) + 1
        ' Setting the text raises TBTargSpec_TextChanged, which can call UpdateTSP before BaseTSP
        ' is rebuilt, so UpdateTSP is called again at the end.
        TBTargSpec.Text = "ColorChecker® " & sender.Text
        Dim x As Integer
        For x = 0 To BaseTSP.GetUpperBound(0) Step 1
            BaseTSP(x) = 0
        Next x
        For x = 0 To ColorChecker.GetUpperBound(0) Step 1
            BaseTSP(ColorChecker(x, 0)) = ColorChecker(x, ChartColumn)
            If x = 0 Then Continue For
            ' Worked example: rows at 400 and 410 holding 20 and 30 give z = 403 the value 20 + 10
            ' × 3/10 = 23.
            For z As Double = ColorChecker(x - 1, 0) + 1 To ColorChecker(x, 0) - 1 Step 1
                BaseTSP(z) = ColorChecker(x - 1, ChartColumn) + (ColorChecker(x, ChartColumn) - ColorChecker(x - 1, ChartColumn)) * ((z - ColorChecker(x - 1, 0)) / (ColorChecker(x, 0) - ColorChecker(x - 1, 0)))
            Next z
        Next x
        For x = 0 To BaseTSP.GetUpperBound(0) Step 1
            ' Percent becomes a fraction, so the 23 above is stored as 0.23.
            BaseTSP(x) /= 100
        Next x
        UpdateTSP()
    End Sub

    Private Sub LoadFromCSVFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadFromCSVFileToolStripMenuItem.Click
        ' UpdateTSP runs even when the dialog is cancelled, so the plot is refreshed either way.
        If OFD1.ShowDialog = Windows.Forms.DialogResult.OK Then LoadCSV(OFD1.FileName)
        UpdateTSP()

    End Sub

    Private Sub Chart1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Chart1.DragDrop
        Dim FL() As String = e.Data.GetData(DataFormats.FileDrop)
        ' Only the first dropped file is loaded; any others are ignored.
        LoadCSV(FL(0))
        UpdateTSP()
    End Sub

    Private Sub TBTargSpec_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBTargSpec.DoubleClick
        If OFD1.ShowDialog = Windows.Forms.DialogResult.OK Then LoadCSV(OFD1.FileName)
        UpdateTSP()
    End Sub

    Private Sub Chart1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Chart1.DragEnter
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Exit Sub
        ' The Copy effect is set only for file drops; any other drag keeps the default effect and
        ' cannot be dropped.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub TBTargScalar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBTargScalar.KeyPress
        ' Character 27 is Escape, which restores the last accepted scalar without refitting.
        If e.KeyChar = Convert.ToChar(27) Then
            TBTargScalar.Text = LastTBTargScalar
            e.Handled = True
            Exit Sub
        End If
        If e.KeyChar = vbCr Then
            ' Text that Val2 reads as zero is rejected and the previous value comes back; any
            ' other value becomes the new fallback.
            If Val2(TBTargScalar.Text) = 0 Then
                TBTargScalar.Text = LastTBTargScalar
            Else
                LastTBTargScalar = TBTargScalar.Text
            End If
            UpdateTSP()
            e.Handled = True
            TBTargScalar.SelectAll()
            Exit Sub
        End If
    End Sub

    Private Sub TBTargSpec_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBTargSpec.TextChanged
        If Dont Or Not TSPEnabled.Checked Then Exit Sub
        ' An empty box is rewritten as "[none/Unity]". That assignment raises this handler once
        ' more and takes the same branch, so UpdateTSP runs twice, with BaseTSP flat at 1 both
        ' times.
        If TBTargSpec.Text = "" Or TBTargSpec.Text = "[none/Unity]" Then
            TBTargSpec.Text = "[none/Unity]"
            For x As Integer = 0 To BaseTSP.GetUpperBound(0) Step 1
                BaseTSP(x) = 1
            Next x
        End If
        UpdateTSP()
    End Sub

    Private Sub TBTargSpec_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBTargSpec.KeyPress
        If e.KeyChar = vbCr Then Exit Sub
        ' Only Enter gets through; every other typed character, backspace included, is discarded,
        ' so the text changes only through code.
        e.Handled = True
    End Sub

#End Region
    Private Sub CMBIllum_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CMBIllum.KeyDown
        ' All keys are swallowed; Delete is the only key with an effect, clearing the selection
        ' and restoring the prompt text.
        e.Handled = True
        If e.KeyCode = Keys.Delete Then
            CMBIllum.SelectedIndex = -1
            CMBIllum.Text = "Select Illuminant"
        End If
    End Sub

    Private Sub BFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BFit.Click, BFitMax.Click
        ' Both buttons share this handler, and the max variant is recognised by the sender's name.
        Dim BFM As Boolean = sender.name = "BFitMax"
        TBI.Text = ""
        If Not LocalSpecOp.Checked Then
            ' The fit window is sent first; if that command fails, no fit command is sent.
            If Not PreMakeItSo("WLR " & NUDStartWL.Value & " " & NUDEndWL.Value, False, 1, 500) Then Exit Sub
            Dim X As String = "FTS "
            ' Flags are appended to FTS: "M" for the max fit and "W" when white channels are
            ' included, for example "FTS MW".
            If BFM Then X += "M"
            If IncludeWhitey.Checked Then X += "W"
            If Not MakeItSo(X, True, False, 4000, 1) Then Exit Sub
            TakeSnapShot()
            If CBCCS.Checked Then
                If MakeItSo("CCS", True, False, 3000, 1) Then TakeSnapShot()
            End If
        Else

            ' A nonzero DoNNLS or color_correct result means it did not converge, so nothing is
            ' applied.
            If DoNNLS(BFM) <> 0 Then BlinkTBI("?13 - tristimulus will not converge", True) : Exit Sub
            ' In this single-line If, UpdatePlot, UpdateInfo and the color_correct test all run
            ' only when CBCCS is checked.
            If CBCCS.Checked Then UpdatePlot(False, False, False) : UpdateInfo(False) : If color_correct(LSQ_pwr, TargXYZ) Then Exit Sub
            If BFM Then
                ' Scales every channel so the largest lands on SLM. With SLM 80 and a largest
                ' power of 40, I = 2 and every channel doubles.
                Dim I As Double = SLM / LSQ_pwr.Max
                For X As Integer = 0 To NUM_CHAN - 1 Step 1
                    LSQ_pwr(X) *= I
                Next X
            Else
                ' The hard limit of 100 is tested before the soft limit SLM, so a power over 100
                ' always reports ?06.
                If LSQ_pwr.Max > 100 Then BlinkTBI("?06 - channel power unreachable", True) : Exit Sub
                If LSQ_pwr.Max > SLM Then BlinkTBI("?10 - channel power SLM soft limit", True) : Exit Sub
            End If
            ' Only the first NUM_CHAN entries are copied from LSQ_pwr to SCP.
            Array.Copy(LSQ_pwr, SCP, NUM_CHAN)
            ' After a successful apply, the preset box is cleared because the powers no longer
            ' match a preset. The target is refreshed only for the max fit, since DoNNLS(True) has
            ' rewritten TBTargScalar.
            If SetSCP() Then CMBPreset.SelectedIndex = -1 : CMBPreset.Text = "Select A Preset" : TakeSnapShot() : If BFM Then UpdateTSP()
        End If
    End Sub

#Region "LED Spectral Activity Mkus"

    ''' <summary>
    ''' Decides whether a channel takes part in the local fit. It must exist in SBCH and must not
    ''' carry -1 in CCL column 2. White channels depend only on IncludeWhitey; any other channel
    ''' needs its LIN value within 5 of the fit window.
    ''' </summary>
    Public Function LSQQual(chan0 As Integer) As Boolean
        If SBCH(chan0) Is Nothing Then Return False
        If CCL(chan0, 2) = -1 Then Return False 'eliminate LSQ cruft
        If CCL(chan0, 1) > ITS_A_WHITE_LED Then Return IncludeWhitey.Checked ' include white only if IncludeWhitey.checked is true
        ' With a window of 450–650, LIN 447 passes (450 ≤ 452 and 650 ≥ 442), while LIN 444 fails
        ' (450 > 449).
        If NUDStartWL.Value <= LIN(chan0) + 5 And NUDEndWL.Value >= LIN(chan0) - 5 Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Returns 0 on success or the nonzero code from fit. Every qualifying channel is seeded at
    ''' power 50. fit rescales LSQ_pwr in place, so each later pass starts from the powers left by
    ''' the one before.
    ''' </summary>
    Public Function DoNNLS(Optional ToTheMax As Boolean = False) As Integer
        Dim X As Integer
        For X = 0 To NUM_CHAN - 1 Step 1 : LSQ_pwr(X) = 0 : Next X
        For X = 0 To NUM_CHAN - 1 Step 1 : If LSQQual(X) Then LSQ_pwr(X) = 50
        Next X
        Dim I As Integer = fit()
        ' A nonzero code, such as the iteration-limit mode from nnls, stops the search and is
        ' passed back unchanged.
        If I Then Return I

        Dim RRatio As Double
        If ToTheMax Then
            ' The max fit scales the target so the current largest power would reach SLM. With
            ' scalar 2, SLM 90 and largest power 60, RRatio = 3, which is written back into
            ' TBTargScalar.
            RRatio = Val2(TBTargScalar.Text) * (SLM / LSQ_pwr.Max)
            TBTargScalar.Text = Convert.ToSingle(RRatio)

            For X = MinWL To MaxWL Step 1
                TSP(X) = BaseTSP(X) * RRatio * Illuminant(X)
            Next X

            For X = 0 To NUM_CHAN - 1 Step 1 : LSQ_pwr(X) = 0 : Next X
            ' Powers are reseeded at 50 so the fit against the rescaled TSP starts fresh rather
            ' than from powers tuned to the old target.
            For X = 0 To NUM_CHAN - 1 Step 1 : If LSQQual(X) Then LSQ_pwr(X) = 50
            Next X
        End If
        ' Twenty passes let the sampled channel spectra, which depend on power, settle. In max
        ' mode the target scale is recomputed from each pass's result.
        For Pass As Integer = 1 To 20 Step 1
            If ToTheMax Then
                RRatio = Val2(TBTargScalar.Text) * (SLM / LSQ_pwr.Max)
                TBTargScalar.Text = Convert.ToSingle(RRatio)
                For X = MinWL To MaxWL Step 1
                    TSP(X) = BaseTSP(X) * RRatio * Illuminant(X)
                Next X
            End If
            I = fit()
            If I Then Return I
        Next Pass

        'so far so good, 
        If ToTheMax And LSQ_pwr.Max > SLM Then
            ' The target is overshot, so every power and the scalar shrink by the same ratio: SLM
            ' 90 and largest 100 give 0.9, so scalar 2 becomes 1.8.
            RRatio = SLM / LSQ_pwr.Max
            For X = 0 To NUM_CHAN - 1 Step 1
                LSQ_pwr(X) *= RRatio
            Next X
            TBTargScalar.Text = Convert.ToSingle(Val2(TBTargScalar.Text) * RRatio)
        End If

        Return 0
    End Function
    ''' <summary>
    ''' Solves for multipliers on each selected channel's spectrum, sampled at its current power, so
    ''' that their sum matches TSP over the fit window. The same MP test must pick channels in
    ''' all three loops or the columns and the multipliers will not line up.
    ''' </summary>
    Public Function fit(Optional AllowWimpy As Boolean = False) As Integer
        Dim I As Double = NUDEndWL.Value - NUDStartWL.Value + 1
        Dim MP As Double


        Dim m As Integer, n As Integer
        n = 0
        ' Channels below MP are left out of the system and keep their power; AllowWimpy lowers the
        ' cut-off to 1.
        If AllowWimpy Then MP = 1 Else MP = MinPwr
        For j As Integer = 0 To NUM_CHAN - 1 Step 1
            If LSQ_pwr(j) >= MP Then
                n += 1
            End If
        Next
        'n now equals the actual number of channels selected
        Dim nnoutps(I - 1) As Double
        ' nnips is column-major, as nnls expects: channel column m, sample k is at I × m + k.
        Dim nnips(I * n) As Double
        Dim nnptr(n - 1) As Double

        'fill out the sdp vector
        m = 0
        For j As Integer = 0 To NUM_CHAN - 1 Step 1
            If LSQ_pwr(j) >= MP Then
                For k As Double = 0 To I - 1 Step 1
                    nnips(I * m + k) = InterpSDP(j, LSQ_pwr(j), NUDStartWL.Value + k, False)
                Next
                m += 1
            End If
        Next

        For k As Double = 0 To I - 1 Step 1
            nnoutps(k) = TSP(NUDStartWL.Value + k)
        Next

        Dim BetterRnorm As Double
        ' nnls overwrites both nnips and nnoutps while it works, which is why both are rebuilt on
        ' every call.
        Dim MRS As Integer = nnls(nnips, I, n, nnoutps, nnptr, BetterRnorm)
        If MRS Then
            Return MRS
        End If
        m = 0
        For j As Integer = 0 To NUM_CHAN - 1 Step 1
            If LSQ_pwr(j) >= MP Then
                ' A multiplier of 1 keeps the channel's current power; 0 turns it off.
                LSQ_pwr(j) *= nnptr(m)
                m += 1
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Householder reflection. Mode 1 builds it from the vector u at ubase and applies it; mode 2
    ''' applies one built earlier. Entries l1 to m-1 are reflected against the pivot entry, with up
    ''' holding the pivot part of the reflection vector. Each of the ncv columns of cm, found
    ''' through strides ice and icv from cmbase, is transformed. It returns 1 on bad arguments and 0
    ''' otherwise.
    ''' </summary>
    Public Function h12(mode As Integer, lpivot As Integer, l1 As Integer, m As Integer, ByRef u() As Double, ubase As Integer, ByRef up As Double, ByRef cm() As Double, cmbase As Integer, ice As Integer, icv As Integer, ncv As Integer) As Integer
        Dim b As Double
        If mode <> 1 And mode <> 2 Then Beep() : Return 1 ' print *,'Error. H12 called with mode = ',mode
        If (lpivot < 0 Or lpivot > l1 Or l1 > m) Then Beep() : Return 1
        ' In mode 2 the pivot holds the value left by mode 1; if that is zero, no reflection was
        ' built and nothing is applied.
        Dim cl As Double = Math.Abs(u(ubase + lpivot))
        'construct the transormation
        If mode = 2 Then
            If (cl <= 0.0) Then Return 0
            GoTo label20
        End If
        'NOW CONSTRUCT AND APPLY THE TRANSFORMATION.
        'FIND NORM OF THE VECTOR
        For j As Integer = l1 To m - 1 Step 1
            ' Dividing by the largest magnitude before squaring keeps the sum of squares from
            ' overflowing or underflowing.
            cl = Math.Max(Math.Abs(u(ubase + j)), cl)
        Next j
        If cl <= 0.0 Then Return 0
        Dim clinv As Double = 1.0 / cl
        Dim sm As Double = (u(ubase + lpivot) * clinv) ^ 2.0
        For j As Integer = l1 To m - 1 Step 1
            sm += (u(ubase + j) * clinv) ^ 2.0
        Next j
        cl *= Math.Sqrt(sm)
        ' The sign is taken opposite to the pivot so that up = pivot − cl adds magnitudes instead
        ' of cancelling. Pivot 3 with one other entry 4 gives cl = −5, up = 8, and the pivot
        ' becomes −5.
        If u(ubase + lpivot) > 0.0 Then cl = -cl
        up = u(ubase + lpivot) - cl
        u(ubase + lpivot) = cl
        '
        'ice is row stride, icv is column stride here. a(ice*row+icv*col)
label20:
        ' In that example b = 8 × −5 = −40. Dividing by b applies I − vvᵀ/(−b) without forming the
        ' matrix.
        b = up * u(ubase + lpivot)
        'b must be nonpositive here, return if b >= 0
        If b >= 0.0 Then Return 0
        ' With ncv = 0, as in the mode 1 call from nnls, only the reflection is built.
        For j As Integer = 0 To ncv - 1 Step 1
            sm = cm(cmbase + lpivot * ice + j * icv) * up
            For k As Integer = l1 To m - 1 Step 1
                sm += cm(cmbase + k * ice + j * icv) * u(ubase + k)
            Next k
            'cm[cmbase + I*ice + j*icv] is (I,j) ELEMENT of cm()
            If sm <> 0.0 Then
                sm *= 1.0 / b
                cm(cmbase + lpivot * ice + j * icv) += sm * up
                For k As Integer = l1 To m - 1 Step 1
                    cm(cmbase + k * ice + j * icv) += u(ubase + k) * sm
                Next k
            End If
        Next j
        Return 0
    End Function

    ''' <summary>
    ''' Givens rotation: cterm and sterm send (a, b) to (sig, 0), and sig is stored at sig(sigbase).
    ''' For a = 3, b = 4: xr = 0.75, yr = 1.25, sterm = 0.8, cterm = 0.6, sig = 5. Working from the
    ''' ratio of the smaller value to the larger avoids squaring large values.
    ''' </summary>
    Public Sub g1(a As Double, b As Double, ByRef cterm As Double, ByRef sterm As Double, ByRef sig() As Double, sigbase As Integer)
        Dim xr, d, yr As Double
        If Math.Abs(a) > Math.Abs(b) Then
            xr = b / a
            yr = Math.Sqrt(xr ^ 2.0 + 1.0)
            d = 1.0 / yr
            If a >= 0.0 Then
                cterm = Math.Abs(d)
            Else
                cterm = -Math.Abs(d)
            End If
            sterm = cterm * xr
            sig(sigbase) = Math.Abs(a) * yr
        ElseIf b <> 0.0 Then
            xr = a / b
            yr = Math.Sqrt(xr ^ 2.0 + 1.0)
            d = 1.0 / yr
            If b >= 0.0 Then
                sterm = Math.Abs(d)
            Else
                sterm = -Math.Abs(d)
            End If
            cterm = sterm * xr
            sig(sigbase) = Math.Abs(b) * yr
        Else
            ' When both inputs are zero, the rotation becomes a plain swap with sig 0.
            sig(sigbase) = 0.0
            cterm = 0.0
            sterm = 1.0
        End If
    End Sub

    ''' <summary>
    ''' Nonnegative least squares: minimises the norm of a·x − b subject to x ≥ 0. index keeps the
    ''' positive set P in slots 0 to iz1-1 and the zero set Z after it, and npp1 is the next free
    ''' triangular row. Both a and b are left transformed on return. It returns mode 1 if the
    ''' iteration cap is hit, else 0.
    ''' </summary>
    Public Function nnls(ByRef a() As Double, m As Integer, n As Integer, ByRef b() As Double, ByRef x() As Double, ByRef rnorm As Double) As Integer
        'a() holds n columns of m rows each, element (row, col) at a(col * m + row)
        Dim iz1, iz2, j, jj, ii, jz, iz, ip, l, i As Integer
        Dim npp1, nsetp, izmax, iter, itmax, mode, allpos As Integer
        Dim up, cc, ss, sm, wmax, asave, unorm, temp, testval, ztest, alpha, t As Double
        Dim w(n - 1), zz(m - 1) As Double
        Dim index(n - 1) As Integer
        Dim dummy(1) As Double
        For i = 0 To n - 1 Step 1
            x(i) = 0
            index(i) = i
        Next i
        iz2 = n - 1
        If n < 3 Then
            ' Iteration cap: n = 2 allows 6, n = 5 allows 25.
            itmax = n * 3
        Else
            itmax = n ^ 2
        End If

        'main loop
        Do While iz1 <= iz2 And nsetp < m
            'compute the components of the dual vector w()
            For iz = iz1 To iz2 Step 1
                ' The dual vector uses only rows from npp1 on, because the rows above belong to
                ' the triangle already built for P.
                j = index(iz)
                sm = 0
                For l = npp1 To m - 1 Step 1
                    sm += a(j * m + l) * b(l)
                Next l
                w(j) = sm
            Next iz

            While True
                'find the largest positive w(j)
                wmax = 0
                For iz = iz1 To iz2 Step 1
                    j = index(iz)
                    If w(j) > wmax Then
                        wmax = w(j)
                        izmax = iz
                    End If
                Next iz
                ' No column of Z can lower the residual while staying positive, so the current x
                ' is optimal.
                If wmax <= 0 Then Exit While
                iz = izmax
                j = index(iz)

                'build the Householder transformation for column j
                asave = a(j * m + npp1)
                h12(1, npp1, npp1 + 1, m, a, j * m, up, dummy, 0, 1, 1, 0)
                unorm = 0
                If nsetp <> 0 Then
                    For l = 0 To nsetp - 1 Step 1
                        unorm += a(j * m + l) ^ 2
                    Next l
                End If
                unorm = Math.Sqrt(unorm)
                temp = a(j * m + npp1)
                ' The new diagonal counts as independent only if 1% of it still changes unorm in
                ' floating point.
                testval = unorm + Math.Abs(temp) * 0.01
                If testval - unorm > 0 Then
                    'column j is sufficiently independent, try it on a copy of b()
                    For l = 0 To m - 1 Step 1
                        zz(l) = b(l)
                    Next l
                    h12(2, npp1, npp1 + 1, m, a, j * m, up, zz, 0, 1, 1, 1)
                    ' ztest is the solved coefficient for column j; a non-positive value would
                    ' break x ≥ 0.
                    ztest = zz(npp1) / a(j * m + npp1)
                    If ztest > 0 Then Exit While
                End If
                'reject column j and restore it
                a(j * m + npp1) = asave
                ' Only the pivot entry was changed by mode 1, so restoring it undoes the trial.
                ' Zeroing w(j) keeps the column from being chosen again in this search.
                w(j) = 0
            End While
            If wmax <= 0 Then Exit Do

            'move column j from set Z to set P
            For l = 0 To m - 1 Step 1
                ' The accepted column's transformed right-hand side becomes b.
                b(l) = zz(l)
            Next l
            index(iz) = index(iz1)
            index(iz1) = j
            iz1 += 1
            npp1 += 1
            nsetp = npp1
            If iz1 <= iz2 Then
                For jz = iz1 To iz2 Step 1
                    jj = index(jz)
                    ' The same reflection is applied to every column still in Z, keeping all
                    ' columns in one coordinate system.
                    h12(2, nsetp - 1, npp1, m, a, j * m, up, a, jj * m, 1, m, 1)
                Next jz
            End If
            If nsetp <> m Then
                For l = npp1 To m - 1 Step 1
                    a(j * m + l) = 0
                Next l
            End If
            w(j) = 0

            'solve the triangular system, result in zz()
            For l = 0 To nsetp - 1 Step 1
                ' Back-substitution over the triangle, from the last row of P upward.
                ip = nsetp - (l + 1)
                If l <> 0 Then
                    For ii = 0 To ip Step 1
                        zz(ii) -= a(jj * m + ii) * zz(ip + 1)
                    Next ii
                End If
                jj = index(ip)
                zz(ip) /= a(jj * m + ip)
            Next l

            'secondary loop
            While True
                iter += 1
                If iter >= itmax Then Exit While
                'find alpha so that the new x() stays feasible
                alpha = 2
                For ip = 0 To nsetp - 1 Step 1
                    l = index(ip)
                    If zz(ip) <= 0 Then
                        ' t = x/(x − z) is the step that brings x to zero. For x = 0.4, z = −0.6,
                        ' t = 0.4.
                        t = -x(l) / (zz(ip) - x(l))
                        If alpha > t Then
                            alpha = t
                            ' jj records one below the position of the column that limits the
                            ' step.
                            jj = ip - 1
                        End If
                    End If
                Next ip
                If alpha = 2 Then Exit While
                For ip = 0 To nsetp - 1 Step 1
                    l = index(ip)
                    x(l) += alpha * (zz(ip) - x(l))
                Next ip

                'move every column whose x() is not positive from set P back to set Z
                i = index(jj + 1)
                ' Each column removed from P has its x forced to 0. The later P columns shift
                ' down, and Givens rotations restore triangular form in a, and in b to match.
                allpos = 1
                Do
                    x(i) = 0
                    If jj <> nsetp - 1 Then
                        jj += 1
                        For j = jj + 1 To nsetp - 1 Step 1
                            ii = index(j)
                            index(j - 1) = ii
                            g1(a(ii * m + (j - 1)), a(ii * m + j), cc, ss, a, ii * m + j - 1)
                            a(ii * m + j) = 0
                            For l = 0 To n - 1 Step 1
                                If l <> ii Then
                                    temp = a(l * m + j - 1)
                                    a(l * m + j - 1) = cc * temp + ss * a(l * m + j)
                                    a(l * m + j) = -ss * temp + cc * a(l * m + j)
                                End If
                            Next l
                            temp = b(j - 1)
                            b(j - 1) = cc * temp + ss * b(j)
                            b(j) = -ss * temp + cc * b(j)
                        Next j
                    End If
                    ' P shrinks by one row, and the removed column goes back to the front of Z.
                    npp1 = nsetp - 1
                    nsetp -= 1
                    iz1 -= 1
                    index(iz1) = i
                    allpos = 1
                    For jj = 0 To nsetp - 1 Step 1
                        i = index(jj)
                        If x(i) <= 0 Then
                            allpos = 0
                            ' jj is left one below the column, as the alpha search leaves it.
                            jj -= 1
                            Exit For
                        End If
                    Next jj
                Loop While allpos = 0

                ' The triangular solve is redone with the rotated b for the smaller P.
                For i = 0 To m - 1 Step 1
                    zz(i) = b(i)
                Next i
                For l = 0 To nsetp - 1 Step 1
                    ip = nsetp - (l + 1)
                    If l <> 0 Then
                        For ii = 0 To ip Step 1
                            zz(ii) -= a(jj * m + ii) * zz(ip + 1)
                        Next ii
                    End If
                    jj = index(ip)
                    zz(ip) /= a(jj * m + ip)
                Next l
            End While
            ' Hitting the cap leaves x at its last feasible value and reports mode 1.
            If iter >= itmax Then
                mode = 1
                Exit Do
            End If
            For ip = 0 To nsetp - 1 Step 1
                i = index(ip)
                x(i) = zz(ip)
            Next ip
        Loop

        'compute the residual norm
        sm = 0
        ' After the transforms, the residual is the part of b below the triangle; if P fills all m
        ' rows, it is zero.
        If npp1 < m Then
            For i = npp1 To m - 1 Step 1
                sm += b(i) ^ 2
            Next i
        Else
            For j = 0 To n - 1 Step 1
                w(j) = 0
            Next j
        End If
        rnorm = Math.Sqrt(sm)
        Return mode
    End Function

    ''' <summary>
    ''' Scales individual channel powers in pwr until the mix's xy chromaticity matches targXYZ's.
    ''' It returns 0 once matched, or 1 after 5000 passes. On failure, SCP is restored from its copy
    ''' taken here; pwr keeps its last values.
    ''' </summary>
    Public Function color_correct(ByRef pwr() As Double, ByRef targXYZ() As Double) As Integer
        Dim RzXYZ(2) As Double, targxy(1) As Double, RzXY(1) As Double
        Dim OscillationPreventer As Integer = 5000
        Dim recurse As Boolean
        Dim saved_spec() As Double = CType(SCP.Clone(), Double())
        Dim failure As Integer = 0
        XYZ_to_xy(targXYZ, targxy)

        Do While OscillationPreventer
            OscillationPreventer -= 1
            pwrlist_to_XYZ(pwr, RzXYZ)
            XYZ_to_xy(RzXYZ, RzXY)
            'once the chromaticity matches, drop the channels that fell below MinPwr and go again
            If Val2(RzXY(0).ToString("0.000")) = Val2(targxy(0).ToString("0.000")) And Val2(RzXY(1).ToString("0.000")) = Val2(targxy(1).ToString("0.000")) _
                And Math.Abs(RzXY(0) - targxy(0)) < 0.0002 And Math.Abs(RzXY(1) - targxy(1)) < 0.0002 Then
                ' Matched channels below MinPwr but above 0 are switched off, and matching repeats
                ' until no such channel remains.
                recurse = False
                For m As Integer = 0 To NUM_CHAN - 1 Step 1
                    If Not (SBCH(m) Is Nothing) And pwr(m) > 0 And pwr(m) < MinPwr Then pwr(m) = 0 : recurse = True
                Next m
                If Not recurse Then GoTo Converged
                pwrlist_to_XYZ(pwr, RzXYZ)
            End If
            ' Per-axis factors that would carry the whole mix to the target, for example target X
            ' 50 over current X 40 gives 1.25.
            Dim targscalarX As Double = targXYZ(0) / RzXYZ(0)
            Dim targscalarY As Double = targXYZ(1) / RzXYZ(1)
            Dim targscalarZ As Double = targXYZ(2) / RzXYZ(2)
            For m As Integer = 0 To NUM_CHAN - 1 Step 1
                If Not (SBCH(m) Is Nothing) And pwr(m) > 0 And (LIN(m) > ITS_A_WHITE_LED Or LIN(m) >= WLL And LIN(m) <= WLH) Then
                    ' CHXYZinterp receives RzXYZ, so the whole-mix factors must be taken before
                    ' this call.
                    CHXYZinterp(m, pwr(m), RzXYZ)
                    ' White and 380–700 channels always adjust. Channels below 380 adjust only
                    ' when Z must fall, and channels above 700 only when X must fall.
                    If LIN(m) > ITS_A_WHITE_LED Or LIN(m) >= 380 And LIN(m) <= 700 Or LIN(m) < 380 And targscalarZ < 1 Or LIN(m) > 700 And targscalarX < 1 Then
                        Dim magni1 As Double = Math.Sqrt(RzXYZ(0) ^ 2 + RzXYZ(1) ^ 2 + RzXYZ(2) ^ 2)
                        Dim scaledX As Double = RzXYZ(0) * targscalarX
                        Dim scaledY As Double = RzXYZ(1) * targscalarY
                        Dim scaledZ As Double = RzXYZ(2) * targscalarZ
                        Dim magni3 As Double = Math.Sqrt(scaledX ^ 2 + scaledY ^ 2 + scaledZ ^ 2)
                        Dim AngBetw, magni2 As Double
                        Try
                            ' magni2 works out to (v·s)/|v|². For v = (1, 1, 0) and factors (2, 1,
                            ' 1), s = (2, 1, 0), giving 3/2 = 1.5. Min guards Acos against
                            ' rounding just above 1.
                            AngBetw = Math.Acos(Math.Min(1.0, (RzXYZ(0) * scaledX + RzXYZ(1) * scaledY + RzXYZ(2) * scaledZ) / (magni1 * magni3)))
                            magni2 = magni3 * Math.Cos(AngBetw) / magni1
                            ' Division by a zero magnitude gives NaN in Double, not an exception.
                            If Double.IsNaN(magni2) Then magni2 = 1.0
                        Catch ex As Exception 'if div by 0 then
                            magni2 = 1.0
                        End Try
                        pwr(m) *= magni2
                    End If
                End If
            Next m
        Loop
        ' Reached only when all 5000 passes end without a match.
        BlinkTBI("?13 - tristimulus will not converge", True) : failure = 1
Converged:
        If failure Then SCP = CType(saved_spec.Clone(), Double())

        Return failure
    End Function

#End Region
#Region "LED Base-State Activity Mkus"
    Private Sub NUDPlotWL_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NUDPlotStartWL.ValueChanged, NUDPlotEndWL.ValueChanged
        If Dont Then Exit Sub
        ' Start must stay below end. End 400 with start 410 sets start to 390, which re-raises
        ' this handler and then plots.
        If NUDPlotStartWL.Value >= NUDPlotEndWL.Value Then
            If NUDPlotEndWL.Value < MinWL + 10 Then NUDPlotStartWL.Value = MinWL Else NUDPlotStartWL.Value = NUDPlotEndWL.Value - 10
        Else
            UpdatePlot(False, False, False)
        End If

    End Sub

#End Region

    Public Function S(Val As Double) As String
        ' Four decimals, right-aligned in nine characters: 0.5 becomes "    .5000", with no
        ' leading zero because of the # pattern. Longer results are not cut.
        S = String.Format("{0,9}", Val.ToString("#####.0000"))
    End Function

End Class
