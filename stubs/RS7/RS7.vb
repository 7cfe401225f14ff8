' RS7.vb -- stand-in for the RS-7 spectral LED light source, used to run and test the client
' without the hardware.
' A console program: it reads commands on standard input, each ended by CR (LF and CRLF are taken
' too), echoes each command line and writes the reply lines, all ended by CRLF, on standard output,
' flushing after every reply. ../rs7.sh puts it behind a serial port with socat.
' Every answer is computed from the unit's own state: its channel list, the spectra generated from
' it, the channel levels, presets, target spectrum, filters, units and settings.
' The protocol as the client uses it: queries are lower case, settings upper case and answer Ok;
' lists end with an empty line; "n/cmd" goes to unit n of the chain, which echoes it as "n\cmd",
' prefixes each reply line with "n\" and is followed by the first unit's own "Ok"; "0/cmd" goes to
' every unit, with no closing Ok; an empty line (the client's probe) answers "Ok" alone.
' Usage: mono RS7.exe [--units 2] [--data DIR] [--verbose]
'   --units 2   a second unit in the chain (SPM 4, so the client enumerates it with "enu")
'   --data DIR  folder holding cmf2.csv and cmf10.csv (default: the folder of the exe)
'   --verbose   log every command and reply on standard error

Module Program
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public Cmf2(,), Cmf10(,) As Double          ' (nm - 360, x/y/z) for 360..830 nm
    Public Units As New List(Of Unit)
    Public Verbose As Boolean
    Dim StdOut As Stream

    Function Main(args() As String) As Integer
        Dim dataDir = AppDomain.CurrentDomain.BaseDirectory, nUnits = 1
        Try
            For i = 0 To args.Length - 1
                Select Case args(i)
                    Case "--units" : i += 1 : nUnits = CInt(args(i))
                    Case "--data" : i += 1 : dataDir = args(i)
                    Case "--verbose", "-v" : Verbose = True
                    Case Else : Throw New ArgumentException(args(i))
                End Select
            Next
            If nUnits < 1 Or nUnits > 2 Then Throw New ArgumentException("--units " & nUnits)
            Cmf2 = LoadCmf(Path.Combine(dataDir, "cmf2.csv"))
            Cmf10 = LoadCmf(Path.Combine(dataDir, "cmf10.csv"))
        Catch ex As Exception
            Console.Error.WriteLine("RS7: " & ex.Message & vbLf & "usage: RS7.exe [--units 1|2] [--data DIR] [--verbose]")
            Return 2
        End Try
        For u = 1 To nUnits : Units.Add(New Unit(u, nUnits)) : Next
        StdOut = Console.OpenStandardOutput()
        Dim inp = Console.OpenStandardInput(), buf(8191) As Byte, line As New StringBuilder, lastCR = False
        Do
            Dim n = inp.Read(buf, 0, buf.Length)
            If n <= 0 Then Exit Do
            For k = 0 To n - 1
                Dim c = ChrW(buf(k))
                If c = vbLf AndAlso lastCR Then lastCR = False : Continue For
                lastCR = (c = vbCr)
                If c = vbCr Or c = vbLf Then Handle(line.ToString) : line.Clear() Else line.Append(c)
            Next
        Loop
        Return 0
    End Function

    Function LoadCmf(file As String) As Double(,)
        Dim t(470, 2) As Double
        For Each l In System.IO.File.ReadAllLines(file).Skip(1)
            Dim f = l.Split(","c)
            If f.Length < 4 Then Continue For
            Dim nm = CInt(Double.Parse(f(0), Inv))
            If nm < 360 Or nm > 830 Then Continue For
            For j = 0 To 2 : t(nm - 360, j) = Double.Parse(f(j + 1), NumberStyles.Float, Inv) : Next
        Next
        Return t
    End Function

    ' One command line in, its whole reply out in a single write.
    Sub Handle(cmd As String)
        Dim r As New StringBuilder
        Dim pending = Units.FirstOrDefault(Function(x) x.Expect > 0)
        If pending IsNot Nothing AndAlso pending.TakeValue(cmd) Then
            If pending.Expect = 0 Then r.Append("Ok" & vbCrLf)   ' the last value of a tsp& transfer
        ElseIf cmd.Trim() = "" Then
            r.Append("Ok" & vbCrLf)
        Else
            Dim slash = cmd.IndexOf("/"c), unitNo = -1
            If slash > 0 AndAlso cmd.Substring(0, slash).All(AddressOf Char.IsDigit) Then unitNo = CInt(cmd.Substring(0, slash))
            Dim rest = If(unitNo >= 0, cmd.Substring(slash + 1), cmd)
            If unitNo = -1 Then
                Emit(r, "", {cmd}) : Emit(r, "", Units(0).Exec(cmd))
            ElseIf unitNo = 0 Then
                Emit(r, "", {cmd})
                For Each u In Units : Emit(r, u.Num & "\", u.Exec(rest)) : Next
            ElseIf unitNo <= Units.Count Then
                Emit(r, unitNo & "\", {rest}) : Emit(r, unitNo & "\", Units(unitNo - 1).Exec(rest))
                r.Append("Ok" & vbCrLf)
            Else
                Emit(r, "", {cmd, "?03 - no such unit"})
            End If
        End If
        If Verbose Then Console.Error.WriteLine("> " & cmd & vbLf & "< " & r.ToString.Replace(vbCrLf, "|"))
        Dim bytes = Encoding.GetEncoding(28591).GetBytes(r.ToString)
        StdOut.Write(bytes, 0, bytes.Length) : StdOut.Flush()
    End Sub

    Sub Emit(r As StringBuilder, prefix As String, lines As IEnumerable(Of String))
        For Each l In lines : r.Append(prefix).Append(l).Append(vbCrLf) : Next
    End Sub
End Module

Public Class Unit
    Const NCH = 64, TOP = 2000, MinWL = 360, MaxWL = 1100, Slm = 100.0, SrcRadius = 12.5
    Const E00 = "?00 - unknown command", E02 = "?02 - argument out of range", E06 = "?06 - channel power unreachable",
        E10 = "?10 - channel power SLM soft limit", E13 = "?13 - tristimulus will not converge", E16 = "?16 - OSP is zero",
        E20 = "?20 - protected command, send *=42 first"
    ' Calibration levels in percent: set k is k*10% for k = 1..10, set 0 is 1%, 11 is 0.01%, 12 is 0.1%.
    Shared ReadOnly LvlPct() As Double = {1, 10, 20, 30, 40, 50, 60, 70, 80, 90, 100, 0.01, 0.1}
    Shared ReadOnly LvlOrder() As Integer = {11, 12, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
    Shared ReadOnly Settings As New HashSet(Of String)(("uni asa grp sob stm pty fbk irr fnu iri irrc wlr get atfg put ssd cal sdc tsp scp " &
        "out outc pre dpr spr atf ala alac fts ccs").Split(" "c))
    Shared ReadOnly AtfNames() As String = {"", "1 - ND 0.3 neutral density", "2 - IR-cut hot mirror", "3 I cosine diffuser (irradiance)"}

    Public Num, Expect As Integer
    ReadOnly Usn, Ver As String, Spm, NUnits As Integer
    Dim CalDate As String = "2024-03-15", Sdc As String, Unlocked As Boolean
    ' Channel list (the ccl reply): Code 1 for an LED, 2 for a white, 0 for no channel; Nom is the
    ' nominal peak in nm, or the CCT in K for a white (> 2000); Clu > 0 gangs channels driven together,
    ' Clu = -n - 1 puts a channel in cluster n, which the client can show alone (Cluster Selection).
    Dim Code(NCH - 1), Nom(NCH - 1), Clu(NCH - 1) As Integer
    Dim Data(NCH - 1)(,) As Single                  ' (level, nm) calibrated spectral radiance
    Dim Scp(NCH - 1), Osp(NCH - 1) As Double         ' levels now; last non-zero levels (OUT scales them)
    Dim Buf(TOP), Target(TOP) As Double              ' transfer buffer (get/atfg/put/tsp), target spectrum
    Dim Uni As Integer = 2, Pty, Sob As Integer, Stm, Asa, Grp, CurPre As Integer, Fbk As Integer = 1
    Dim Irr, Fnum, IrrcSet As Double, Iris As Double = 100, WlrLo As Integer = MinWL, WlrHi As Integer = MaxWL
    Dim Atf As New List(Of Integer), Alarms As New List(Of String), XferPos As Integer
    Dim Presets As New SortedDictionary(Of Integer, KeyValuePair(Of String, Double()))

    Sub New(n As Integer, units As Integer)
        Num = n : NUnits = units : Usn = (70420 + n).ToString : Ver = "1.32" : Sob = 2
        Spm = If(units > 1, 4, 1)
        Dim list = If(n = 1, "380 395 405 420 435 450 450 465 475 490 500 510 520 530 545 560 570 585 595 605 615 625 635 645 660 660 680 700 720 740 760 780 810 850 880 940 970 1020 1050 3000 6500",
                             "415 440 455 470 505 525 550 575 590 610 630 650 670 690 730 730 4000").Split(" "c).Select(AddressOf Integer.Parse).ToArray
        Dim nextClu = 1
        For ch = 0 To list.Length - 1
            Code(ch) = If(list(ch) > TOP, 2, 1) : Nom(ch) = list(ch)
            If ch > 0 AndAlso list(ch) = list(ch - 1) Then
                If Clu(ch - 1) = 0 Then Clu(ch - 1) = nextClu : nextClu += 1
                Clu(ch) = Clu(ch - 1)
            End If
            If Code(ch) = 1 AndAlso Nom(ch) >= 800 Then Clu(ch) = -2      ' the near-infrared channels are cluster 1
            Dim base = If(Code(ch) = 2, WhiteShape(Nom(ch)), LedShape(Nom(ch), If(ch > 0 AndAlso list(ch) = list(ch - 1), 0.9, 1.0)))
            Data(ch) = New Single(12, TOP) {}
            For l = 0 To 12
                For wl = MinWL To MaxWL : Data(ch)(l, wl) = CSng(base(wl) * LvlPct(l) / 100) : Next
            Next
        Next
        Sdc = Crc32().ToString("X8")
        For wl = 0 To TOP : Target(wl) = 1 : Next
        ' Power-up presets, made from the unit's own channels: all at 10%, and a flat fit.
        Presets(0) = New KeyValuePair(Of String, Double())("All channels 10%", Enumerable.Range(0, NCH).Select(Function(c) If(Code(c) <> 0, 10.0, 0.0)).ToArray)
        Dim err As String = Nothing, flat = Fit(420, 680, False, True, err)
        If flat IsNot Nothing Then
            Presets(1) = New KeyValuePair(Of String, Double())("Flat 420-680 nm", flat.Select(Function(v) v / 2).ToArray)
            Apply(Presets(1).Value.ToArray) : CurPre = 1
        Else
            CurPre = -1
        End If
    End Sub

    ' A Gaussian of the channel's FWHM (broader in the green gap), its height following a rough LED
    ' efficiency curve.
    Function LedShape(nm As Integer, gain As Double) As Double()
        Dim fw = 12 + 0.03 * nm + 12 * Math.Exp(-((nm - 550) / 40.0) ^ 2)
        Dim a = gain * (1 - 0.55 * Math.Exp(-((nm - 570) / 40.0) ^ 2)) * If(nm < 400, 0.6, 1) * If(nm > 700, 1.4, 1)
        Dim s(TOP) As Double, sig = fw / 2.3548
        For wl = MinWL To MaxWL
            Dim v = a * Math.Exp(-0.5 * ((wl - nm) / sig) ^ 2)
            s(wl) = If(v < 0.0001 * a, 0, v)
        Next
        Return s
    End Function

    ' A blue pump plus a broad phosphor band; the pump share is set by bisection so that the
    ' correlated colour temperature of the shape is the channel's nominal one.
    Function WhiteShape(cct As Integer) As Double()
        Dim lo = 0.001, hi = 20.0, s() As Double = Nothing
        For it = 1 To 40
            Dim mid = (lo + hi) / 2
            s = New Double(TOP) {}
            For wl = MinWL To MaxWL
                Dim v = mid * Math.Exp(-0.5 * ((wl - 452) / 9.0) ^ 2) + Math.Exp(-0.5 * ((wl - (640 - 0.012 * cct)) / 55.0) ^ 2)
                s(wl) = If(v < 0.0001, 0, v)
            Next
            If Xy(Tri(s, True))(1) < 0.25 OrElse CctOf(Tri(s, True)) > cct Then hi = mid Else lo = mid
        Next
        Dim k = 1.2 / s.Max
        Return s.Select(Function(v) v * k).ToArray
    End Function

    Function Crc32() As UInteger
        Dim crc As UInteger = &HFFFFFFFFUI
        For ch = 0 To NCH - 1
            If Code(ch) = 0 Then Continue For
            For l = 0 To 12
                For wl = MinWL To MaxWL
                    For Each b In BitConverter.GetBytes(Data(ch)(l, wl))
                        crc = crc Xor b
                        For k = 1 To 8 : crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1) : Next
                    Next
                Next
            Next
        Next
        Return Not crc
    End Function

    ' ---------------------------------------------------------------- spectra and colorimetry
    ' A channel's spectrum at level p (percent), interpolated between the calibration sets as the
    ' client does; above 100% the 100% set is scaled.
    Function Level(ch As Integer, p As Double, wl As Integer) As Double
        If p <= 0 Then Return 0
        Dim d = Data(ch)
        If p >= 100 Then Return d(10, wl) * p / 100
        If p <= 0.01 Then Return d(11, wl) * p / 0.01
        For k = 1 To LvlOrder.Length - 1
            Dim hi = LvlOrder(k), lo = LvlOrder(k - 1)
            If p <= LvlPct(hi) Then Return d(lo, wl) + (d(hi, wl) - d(lo, wl)) * (p - LvlPct(lo)) / (LvlPct(hi) - LvlPct(lo))
        Next
        Return 0
    End Function

    ' Radiance-to-irradiance scale (IRR distance, on-axis disc source) times the iris opening, unless
    ' IRRC set one.
    Function Irrc() As Double
        If IrrcSet > 0 Then Return IrrcSet
        Dim d = If(Fnum > 0, Fnum * 150, Irr), g = 1.0
        If d > 0 Then g = Math.PI * SrcRadius ^ 2 / (SrcRadius ^ 2 + d ^ 2)
        Return If(Spm = 1, g * Iris / 100, g)
    End Function

    Function AtfCoef(n As Integer, wl As Integer) As Double
        Select Case n
            Case 1 : Return 0.5012 - 0.00004 * (wl - 550)
            Case 2 : Return 0.02 + 0.9 / (1 + Math.Exp((wl - 700) / 8.0))
            Case Else : Return 0.3 * (1 - 0.25 * Math.Exp(-((wl - 360) / 50.0) ^ 2))
        End Select
    End Function

    ' Output spectrum of a set of levels: every channel (clusters included), with the IRR/iris scale
    ' (unless scaled is False) and the active filters applied, as the client plots it.
    Function Spec(lv() As Double, Optional only As Integer = -1, Optional scaled As Boolean = True) As Double()
        Dim s(TOP) As Double, f(TOP) As Double, g = If(scaled, Irrc(), 1.0)
        For wl = MinWL To MaxWL
            f(wl) = g
            For Each a In Atf : f(wl) *= AtfCoef(a, wl) : Next
        Next
        For ch = 0 To NCH - 1
            If Code(ch) = 0 OrElse lv(ch) <= 0 Then Continue For
            If only >= 0 AndAlso ch <> only AndAlso (Clu(only) <= 0 OrElse Clu(ch) <> Clu(only)) Then Continue For
            For wl = MinWL To MaxWL : s(wl) += Level(ch, lv(ch), wl) * f(wl) : Next
        Next
        Return s
    End Function

    Function Cty() As String
        Dim c = "R"
        For Each a In Atf
            If AtfNames(a)(2) <> "-"c Then c = AtfNames(a)(2)
        Next
        Return c
    End Function

    ' X, Y, Z scaled like the client's photometric values (683 lm/W over the µW/cm² units).
    Function Tri(s() As Double, Optional twoDeg As Boolean = False) As Double()
        Dim t = If(twoDeg Or Sob <> 10, Cmf2, Cmf10), r(2) As Double
        For wl = 360 To 830
            For j = 0 To 2 : r(j) += s(wl) * t(wl - 360, j) : Next
        Next
        Dim k = If(Cty() = "F", 6.83 / 10000, 6.83)
        Return r.Select(Function(v) v * k).ToArray
    End Function

    Shared Function Xy(t() As Double) As Double()
        Dim sum = t(0) + t(1) + t(2)
        Return If(sum <= 0, {0.0, 0.0}, {t(0) / sum, t(1) / sum})
    End Function

    ' McCamy's cubic approximation of the correlated colour temperature from x, y.
    Shared Function CctOf(t() As Double) As Double
        Dim c = Xy(t)
        If c(0) = 0 Then Return 0
        Dim n = (c(0) - 0.332) / (0.1858 - c(1))
        Return 449 * n ^ 3 + 3525 * n ^ 2 + 6823.3 * n + 5520.33
    End Function

    Function Measure(lv() As Double, u As Integer) As Double
        If u = 2 Then Return lv.Max
        Dim s = Spec(lv)
        Return If(u = 0, s.Sum, Tri(s, True)(1))
    End Function

    ' Peak (PTY 1), centre of the half-maximum crossings (PTY 2) or centroid (PTY 0) of a spectrum.
    Function PeakWL(s() As Double) As Double
        Dim mx = s.Max, im = Array.IndexOf(s, mx)
        If mx <= 0 Then Return 0
        If Pty = 1 Then
            Dim a = s(im - 1), b = s(im), c = s(im + 1), den = a - 2 * b + c
            Return If(den = 0, im, im + 0.5 * (a - c) / den)
        ElseIf Pty = 2 Then
            Dim e = HalfMax(s) : Return (e(0) + e(1)) / 2
        End If
        Dim num = 0.0
        For wl = 0 To TOP : num += s(wl) * wl : Next
        Return num / s.Sum
    End Function

    Function HalfMax(s() As Double) As Double()
        Dim h = s.Max / 2, l = MinWL, r = MaxWL
        Do While s(l) <= h : l += 1 : Loop
        Do While s(r) <= h : r -= 1 : Loop
        Return {l - 1 + (h - s(l - 1)) / (s(l) - s(l - 1)), r + 1 - (h - s(r + 1)) / (s(r) - s(r + 1))}
    End Function

    Function Heat() As Double
        Dim n = Code.Count(Function(c) c <> 0)
        Return If(n = 0, 0, Enumerable.Range(0, NCH).Where(Function(c) Code(c) <> 0).Sum(Function(c) Scp(c)) / (100 * n))
    End Function

    ' ---------------------------------------------------------------- setting levels
    Function Leader(ch As Integer) As Boolean
        Return Code(ch) <> 0 AndAlso (Clu(ch) <= 0 OrElse Array.FindIndex(Clu, Function(c) c = Clu(ch)) = ch)
    End Function

    ' Copies each cluster leader's level to the other members of its cluster.
    Sub Gang(lv() As Double)
        For ch = 0 To NCH - 1
            Dim id = Clu(ch)
            If id > 0 Then lv(ch) = lv(Array.FindIndex(Clu, Function(c) c = id))
        Next
    End Sub

    Function Apply(lv() As Double) As String
        If lv.Max > 100.000001 Then Return E06
        If lv.Max > Slm + 0.000001 Then Return E10
        Gang(lv) : Scp = lv : CurPre = -1
        If lv.Max > 0 Then Osp = lv.ToArray
        Return "Ok"
    End Function

    ' OUT/OUTC: scales the last non-zero levels so the output reads v in the current UNI (0 radiometric,
    ' 1 photometric, 2 level); OUTC then brings the chromaticity back to that of those levels.
    Function SetOutput(v As Double, keepColour As Boolean) As String
        If v < 0 Then Return E02
        If Osp.Max <= 0 Then Return E16
        If v = 0 Then Scp = New Double(NCH - 1) {} : CurPre = -1 : Return "Ok"
        Dim lv = Osp.ToArray
        For it = 1 To 4
            Dim m = Measure(lv, Uni)
            If m <= 0 Then Return E16
            lv = lv.Select(Function(x) x * v / m).ToArray
        Next
        If keepColour Then
            Dim t = Tri(Spec(Osp)), y = Tri(Spec(lv))(1)
            lv = ColourCorrect(lv, t.Select(Function(x) x * y / t(1)).ToArray)
            If lv Is Nothing Then Return E13
        End If
        Return Apply(lv)
    End Function

    ' Moves the levels of the lit channels as little as possible (relative to each level) so the
    ' output reaches the tristimulus values tx; Nothing when it cannot.
    Function ColourCorrect(lv0() As Double, tx() As Double) As Double()
        Dim lv = lv0.ToArray
        For pass = 1 To 8
            If Reached(lv, tx) Then Return lv
            Dim act = Enumerable.Range(0, NCH).Where(Function(c) Leader(c) AndAlso lv(c) > 0).ToArray
            If act.Length = 0 Then Return Nothing
            Dim m = act.Select(Function(c) Tri(Spec(lv, c)).Select(Function(x) x / lv(c)).ToArray).ToArray
            Dim cur = Tri(Spec(lv)), r = {tx(0) - cur(0), tx(1) - cur(1), tx(2) - cur(2)}, k(2, 2) As Double
            For i = 0 To 2
                For j = 0 To 2
                    For a = 0 To act.Length - 1 : k(i, j) += m(a)(i) * m(a)(j) * lv(act(a)) ^ 2 : Next
                Next
            Next
            Dim y = Solve3(k, r)
            If y Is Nothing Then Return Nothing
            For a = 0 To act.Length - 1
                lv(act(a)) = Math.Max(0, lv(act(a)) + lv(act(a)) ^ 2 * (m(a)(0) * y(0) + m(a)(1) * y(1) + m(a)(2) * y(2)))
            Next
            Gang(lv)
        Next
        If Reached(lv, tx) Then Return lv
        Return Nothing
    End Function

    Function Reached(lv() As Double, tx() As Double) As Boolean
        Dim got = Tri(Spec(lv)), gxy = Xy(got), txy = Xy(tx)
        Return Math.Abs(gxy(0) - txy(0)) <= 0.0005 And Math.Abs(gxy(1) - txy(1)) <= 0.0005 And Math.Abs(got(1) / tx(1) - 1) <= 0.005
    End Function

    Shared Function Solve3(a(,) As Double, b() As Double) As Double()
        Dim det = Det3(a, -1, Nothing)
        If Math.Abs(det) < 1.0E-300 Then Return Nothing
        Return Enumerable.Range(0, 3).Select(Function(i) Det3(a, i, b) / det).ToArray
    End Function

    Shared Function Det3(a(,) As Double, col As Integer, b() As Double) As Double
        Dim m(2, 2) As Double
        For i = 0 To 2
            For j = 0 To 2 : m(i, j) = If(j = col, b(i), a(i, j)) : Next
        Next
        Return m(0, 0) * (m(1, 1) * m(2, 2) - m(1, 2) * m(2, 1)) - m(0, 1) * (m(1, 0) * m(2, 2) - m(1, 2) * m(2, 0)) + m(0, 2) * (m(1, 0) * m(2, 1) - m(1, 1) * m(2, 0))
    End Function

    ' FTS: non-negative least squares fit of the qualifying channels (cluster leaders whose nominal
    ' peak lies within 5 nm of lo..hi; whites only when asked) to the target over lo..hi.
    Function Fit(lo As Integer, hi As Integer, whites As Boolean, toMax As Boolean, ByRef err As String) As Double()
        Dim cols = Enumerable.Range(0, NCH).Where(Function(c) Leader(c) AndAlso Clu(c) <> -1 AndAlso
            If(Nom(c) > TOP, whites, Nom(c) >= lo - 5 AndAlso Nom(c) <= hi + 5)).ToArray
        Dim n = cols.Length, x(n - 1) As Double, pref = Enumerable.Repeat(50.0, n).ToArray
        If n = 0 Or Target.Skip(lo).Take(hi - lo + 1).Sum <= 0 Then err = E02 : Return Nothing
        For pass = 1 To 2
            Dim a = Enumerable.Range(0, n).Select(Function(j)
                                                      Dim lv(NCH - 1) As Double : lv(cols(j)) = pref(j) : Gang(lv)
                                                      Return Spec(lv, cols(j)).Select(Function(v) v / pref(j)).ToArray
                                                  End Function).ToArray
            Dim g(n - 1, n - 1) As Double, b(n - 1) As Double
            For i = 0 To n - 1
                For wl = lo To hi : b(i) += a(i)(wl) * Target(wl) : Next
                For j = 0 To i
                    For wl = lo To hi : g(i, j) += a(i)(wl) * a(j)(wl) : Next
                    g(j, i) = g(i, j)
                Next
            Next
            x = Nnls(g, b)
            For j = 0 To n - 1 : pref(j) = If(x(j) > 0.5, x(j), 50) : Next
        Next
        If x.Max <= 0 Then err = E13 : Return Nothing
        Dim k = If(toMax, Slm / x.Max, 1)
        x = x.Select(Function(v) Math.Min(v * k, If(toMax, Slm, Double.MaxValue))).ToArray
        If x.Max > 100.000001 Then err = E06 : Return Nothing
        If x.Max > Slm + 0.000001 Then err = E10 : Return Nothing
        Dim res(NCH - 1) As Double
        For j = 0 To n - 1 : res(cols(j)) = x(j) : Next
        Gang(res)
        Return res
    End Function

    ' Lawson-Hanson active-set NNLS on the normal equations g x = b.
    Shared Function Nnls(g(,) As Double, b() As Double) As Double()
        Dim n = b.Length, x(n - 1) As Double, p(n - 1) As Boolean, tol = 0.000000000001 * (b.Max(Function(v) Math.Abs(v)) + 1.0E-300)
        For outer = 1 To 3 * n
            Dim w = Enumerable.Range(0, n).Select(Function(i) b(i) - Enumerable.Range(0, n).Sum(Function(j) g(i, j) * x(j))).ToArray
            Dim best = -1
            For i = 0 To n - 1
                If Not p(i) AndAlso w(i) > tol AndAlso (best < 0 OrElse w(i) > w(best)) Then best = i
            Next
            If best < 0 Then Exit For
            p(best) = True
            For inner = 1 To 3 * n
                Dim z = SolveSub(g, b, p)
                If Enumerable.Range(0, n).All(Function(i) Not p(i) OrElse z(i) > 0) Then x = z : Exit For
                Dim alpha = Enumerable.Range(0, n).Where(Function(i) p(i) AndAlso z(i) <= 0).Min(Function(i) x(i) / (x(i) - z(i)))
                For i = 0 To n - 1
                    x(i) += alpha * (z(i) - x(i))
                    If p(i) AndAlso x(i) <= 1.0E-12 Then p(i) = False : x(i) = 0
                Next
            Next
        Next
        Return x
    End Function

    ' Solves g restricted to the passive set p by Gaussian elimination; zero elsewhere.
    Shared Function SolveSub(g(,) As Double, b() As Double, p() As Boolean) As Double()
        Dim idx = Enumerable.Range(0, b.Length).Where(Function(i) p(i)).ToArray, m = idx.Length
        Dim a(m - 1, m) As Double, z(b.Length - 1) As Double
        For i = 0 To m - 1
            For j = 0 To m - 1 : a(i, j) = g(idx(i), idx(j)) * If(i = j, 1 + 0.000000001, 1) : Next
            a(i, m) = b(idx(i))
        Next
        For c = 0 To m - 1
            Dim piv = c
            For r = c + 1 To m - 1
                If Math.Abs(a(r, c)) > Math.Abs(a(piv, c)) Then piv = r
            Next
            For j = 0 To m : Dim t = a(c, j) : a(c, j) = a(piv, j) : a(piv, j) = t : Next
            If a(c, c) = 0 Then Continue For
            For r = 0 To m - 1
                If r = c Then Continue For
                Dim f = a(r, c) / a(c, c)
                For j = c To m : a(r, j) -= f * a(c, j) : Next
            Next
        Next
        For i = 0 To m - 1 : z(idx(i)) = If(a(i, i) = 0, 0, a(i, m) / a(i, i)) : Next
        Return z
    End Function

    ' ---------------------------------------------------------------- commands
    Shared Function F(v As Double, Optional fmt As String = "G6") As String
        Return v.ToString(fmt, Inv)
    End Function

    Shared Function Nums(s As String) As Double()
        Return s.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(t) Double.Parse(t, NumberStyles.Float, Inv)).ToArray
    End Function

    Function Present(c As Double) As Boolean
        Return c >= 1 AndAlso c <= NCH AndAlso c = Math.Floor(c) AndAlso Code(CInt(c) - 1) <> 0
    End Function

    ' One value line of a tsp& transfer; False (transfer abandoned) when the line is not a number.
    Public Function TakeValue(line As String) As Boolean
        Dim v As Double
        If Not Double.TryParse(line.Trim, NumberStyles.Float, Inv, v) Then Expect = 0 : Alarm("?02 - tsp& transfer cut short") : Return False
        Buf(WlrLo + XferPos) = v : XferPos += 1 : Expect -= 1
        Return True
    End Function

    Sub Alarm(e As String)
        Alarms.Remove(e) : Alarms.Add(e)
        If Alarms.Count > 4 Then Alarms.RemoveAt(0)
    End Sub

    Function Window(vals As IEnumerable(Of Double)) As String()
        Return vals.Skip(WlrLo).Take(WlrHi - WlrLo + 1).Select(Function(v) F(v)).ToArray
    End Function

    Public Function Exec(cmd As String) As List(Of String)
        Dim s = cmd.Trim, i = 0
        If s.StartsWith("*=") Then Unlocked = (s = "*=42") : Return New List(Of String) From {"Ok"}
        Do While i < s.Length AndAlso Char.IsLetter(s(i)) : i += 1 : Loop
        If i < s.Length AndAlso (s(i) = "*"c Or s(i) = "&"c) Then i += 1
        Dim name = s.Substring(0, i), key = name.ToLowerInvariant, arg = s.Substring(i).Trim
        Dim r As New List(Of String)
        Dim reply As String
        Try
            reply = Run(key, name, arg, r)
        Catch ex As Exception
            If Verbose Then Console.Error.WriteLine(ex.ToString)
            reply = E02 : r.Clear()
        End Try
        If reply IsNot Nothing Then r.Add(reply)
        If reply IsNot Nothing AndAlso reply.StartsWith("?") AndAlso reply <> E00 AndAlso (arg <> "" Or name <> key) Then Alarm(reply)
        Return r
    End Function

    ' Runs one command: list lines go to r, a single-line reply is returned (Nothing for none).
    Function Run(key As String, name As String, arg As String, r As List(Of String)) As String
        If arg = "" Then        ' queries, and the settings that take no argument
            Select Case key
                Case "uni" : Return Uni.ToString
                Case "ver" : Return Ver
                Case "eqp" : Return "0"
                Case "cty" : Return "R"
                Case "spm" : Return Spm.ToString
                Case "iri" : Return F(Iris)
                Case "enu" : Return If(Num = 1, NUnits, 1).ToString
                Case "sch" : Return "1"
                Case "wlre" : Return MinWL & "," & MaxWL
                Case "wlr" : Return WlrLo & "," & WlrHi
                Case "cal" : Return CalDate
                Case "irr" : Return F(If(Fnum > 0, Fnum, Irr))
                Case "irrc" : Return F(Irrc())
                Case "fnu" : Return F(Fnum)
                Case "pty" : Return Pty.ToString
                Case "slm" : Return F(Slm)
                Case "npl" : Return "70"
                Case "usn" : Return Usn
                Case "fbk" : Return Fbk.ToString
                Case "asa" : Return Asa.ToString
                Case "grp" : Return Grp.ToString
                Case "sob" : Return Sob.ToString
                Case "stm" : Return Stm.ToString
                Case "sdc" : Return Sdc
                Case "mont" : Return "1"
                Case "mon", "monf"
                    Dim sp = Spec(Scp)
                    Return If(sp.Max > 0, F(PeakWL(sp), "F2"), E16)
                Case "ccl"
                    For ch = 0 To NCH - 1
                        If Code(ch) <> 0 Then r.Add((ch + 1) & "," & Code(ch) & "," & Nom(ch) & "," & Clu(ch))
                    Next
                    r.Add("") : Return Nothing
                Case "scp"
                    For ch = 0 To NCH - 1
                        If Code(ch) <> 0 Then r.Add((ch + 1) & "," & F(Scp(ch)))
                    Next
                    r.Add("") : Return Nothing
                Case "lin"
                    For ch = 0 To NCH - 1
                        If Code(ch) = 0 Then Continue For
                        ' The IRR/iris scale is flat and cannot move a peak; left out, a closed iris
                        ' still leaves a spectrum to measure.
                        Dim lv(NCH - 1) As Double : lv(ch) = 70
                        Dim sp = Spec(lv, ch, False)
                        If Nom(ch) > TOP Then r.Add((ch + 1) & "," & F(CctOf(Tri(sp)), "F0") & ",0") Else r.Add((ch + 1) & "," & F(PeakWL(sp), "F2") & "," & F(HalfMax(sp)(1) - HalfMax(sp)(0), "F2"))
                    Next
                    r.Add("") : Return Nothing
                Case "pre" : Return If(CurPre < 0, "NONE", CurPre.ToString)
                Case "pre*"
                    For Each p In Presets : r.Add((p.Key & " " & p.Value.Key).Trim) : Next
                    r.Add("") : Return Nothing
                Case "atf*"
                    r.AddRange(AtfNames.Skip(1)) : r.Add("") : Return Nothing
                Case "atf" : Return If(Atf.Count = 0, "NONE", String.Join(",", Atf))
                Case "tsp"
                    If Stm = 0 Then Return String.Join(",", Window(Buf))
                    r.AddRange(Window(Buf)) : r.Add("") : Return Nothing
                Case "tspe"
                    Dim v = Window(Buf), lo = Array.FindIndex(v, Function(t) t <> "0"), hi = Array.FindLastIndex(v, Function(t) t <> "0")
                    If lo < 0 Then r.Add("0") : r.Add("0") : Return Nothing
                    r.Add((WlrLo + lo).ToString) : r.Add((hi - lo + 1).ToString)
                    Return String.Join(",", v.Skip(lo).Take(hi - lo + 1))
                Case "tsp&" : Expect = WlrHi - WlrLo + 1 : XferPos = 0 : Return Nothing
                Case "ala"
                    If Alarms.Count = 0 Then Return "NONE"
                    r.AddRange(Alarms) : Return Nothing      ' the client ends the list with a bare CR, which answers Ok
                Case "alac" : Alarms.Clear() : Return "Ok"
                Case "fbg" : Return F(If(Fbk = 1, 1 + 0.01 * Heat(), 1), "F3")
                Case "tmp" : Return F(25 + 3 * Heat(), "F1") & "," & F(25 + 0.5 * Heat(), "F1")
                Case "coo" : Return If(Heat() > 0.02, "1,1", "0,0")
                Case "pwm" : Return Math.Round(708 * Math.Min(1, 2 * Heat())) & "," & Math.Round(590 * Math.Min(1, Heat()))
                Case "out" : Return F(Measure(Scp, Uni))
                Case "outa" : Return F(Measure(Scp, Uni) * If(Fbk = 1, 1, 1 - 0.03 * Heat()))
                Case "oxy", "txy"
                    Dim c = Xy(Tri(If(key = "oxy", Spec(Scp), Target)))
                    Return F(c(0), "F4") & "," & F(c(1), "F4")
                Case "cct" : Return F(Math.Max(0, CctOf(Tri(Spec(Scp)))), "F0")
                Case "sts"
                    Dim tw = Target.Skip(WlrLo).Take(WlrHi - WlrLo + 1)
                    Return F(If(Uni = 0, tw.Sum, If(Uni = 1, Tri(Target, True)(1), tw.Max)))
                Case "fts" : Return FitNow("")
                Case "ccs" : Return Ccs(Xy(Tri(Target)))
                Case Else : Return E00
            End Select
        End If
        If Not Settings.Contains(key) Then Return E00
        Dim a = If(Array.IndexOf({"spr", "cal", "sdc", "atf", "fts", "ala", "alac"}, key) >= 0, Nothing, Nums(arg))
        Select Case key           ' settings
            Case "uni" : If a(0) < 0 Or a(0) > 2 Then Return E02 Else Uni = CInt(a(0))
            Case "asa" : Asa = CInt(a(0))
            Case "grp" : Grp = CInt(a(0))
            Case "sob" : If a(0) <> 2 And a(0) <> 10 Then Return E02 Else Sob = CInt(a(0))
            Case "stm" : If a(0) <> 0 And a(0) <> 1 Then Return E02 Else Stm = CInt(a(0))
            Case "pty" : If a(0) < 0 Or a(0) > 2 Then Return E02 Else Pty = CInt(a(0))
            Case "fbk" : If a(0) <> 0 And a(0) <> 1 Then Return E02 Else Fbk = CInt(a(0))
            Case "irr" : If a(0) < 0 Then Return E02 Else Irr = a(0) : Fnum = 0 : IrrcSet = 0
            Case "fnu" : If a(0) <= 0 Then Return E02 Else Fnum = a(0) : IrrcSet = 0
            Case "iri" : If a(0) < 0 Or a(0) > 100 Then Return E02 Else Iris = a(0) : IrrcSet = 0
            Case "irrc" : If a(0) <= 0 Then Return E02 Else IrrcSet = a(0)
            Case "wlr"
                If a(0) < 200 Or a(1) > TOP Or a(0) >= a(1) Then Return E02
                WlrLo = CInt(a(0)) : WlrHi = CInt(a(1))
            Case "get"
                If Not Present(a(0)) Or a(1) < 0 Or a(1) > 12 Then Return E02
                For wl = 0 To TOP : Buf(wl) = Data(CInt(a(0)) - 1)(CInt(a(1)), wl) : Next
            Case "atfg"
                If a(0) < 1 Or a(0) > 3 Then Return E02
                For wl = 0 To TOP : Buf(wl) = AtfCoef(CInt(a(0)), wl) : Next
            Case "put", "ssd"
                If Not Unlocked Then Return E20
                If Not Present(a(0)) Then Return E02
                If key = "put" Then
                    If a(1) < 0 Or a(1) > 12 Then Return E02
                    For wl = WlrLo To WlrHi : Data(CInt(a(0)) - 1)(CInt(a(1)), wl) = CSng(Buf(wl)) : Next
                End If
            Case "cal", "sdc"
                If Not Unlocked Then Return E20
                If key = "cal" Then CalDate = arg Else Sdc = arg
            Case "tsp"                   ' values from the wlr start; TSP (upper case) also sets the target
                For k = 0 To Math.Min(a.Length, TOP + 1 - WlrLo) - 1
                    Buf(WlrLo + k) = a(k)
                    If name = "TSP" Then Target(WlrLo + k) = a(k)
                Next
            Case "scp"
                Dim lv = If(a(0) = 0 And a.Length >= 2 AndAlso a(1) = 0, New Double(NCH - 1) {}, Scp.ToArray)
                Dim st = If(a(0) = 0 And a.Length >= 2 AndAlso a(1) = 0, 2, 0)
                If (a.Length - st) Mod 2 <> 0 Then Return E02
                For k = st To a.Length - 1 Step 2
                    If Not Present(a(k)) Or a(k + 1) < 0 Or a(k + 1) > 100 Then Return E02
                    Dim ch = CInt(a(k)) - 1
                    For m = 0 To NCH - 1
                        If m = ch Or (Clu(ch) > 0 AndAlso Clu(m) = Clu(ch)) Then lv(m) = a(k + 1)
                    Next
                Next
                Scp = lv : CurPre = -1
                If lv.Max > 0 Then Osp = lv.ToArray
            Case "out", "outc" : Return SetOutput(a(0), key = "outc")
            Case "pre"
                If Not Presets.ContainsKey(CInt(a(0))) Then Return E02
                Dim res = Apply(Presets(CInt(a(0))).Value.ToArray)
                If res = "Ok" Then CurPre = CInt(a(0))
                Return res
            Case "dpr" : If Not Presets.Remove(CInt(a(0))) Then Return E02 Else If CurPre = CInt(a(0)) Then CurPre = -1
            Case "spr"
                Dim sp = arg.IndexOf(" "c), n = CInt(If(sp < 0, arg, arg.Substring(0, sp)))
                If n < 0 Or n > 95 Then Return E02
                Presets(n) = New KeyValuePair(Of String, Double())(If(sp < 0, "", arg.Substring(sp + 1).Trim), Scp.ToArray)
                CurPre = n
            Case "atf"
                Dim l As New List(Of Integer)
                If arg.ToUpperInvariant <> "NONE" Then
                    For Each t In arg.Split(","c)
                        Dim v = CInt(t.Trim)
                        If v < 1 Or v > 3 Then Return E02
                        If Not l.Contains(v) Then l.Add(v)
                    Next
                End If
                Atf = l
            Case "ala", "alac" : If arg.ToUpperInvariant <> "C" Then Return E02 Else Alarms.Clear()
            Case "fts" : Return FitNow(arg.ToUpperInvariant)
            Case "ccs" : Return Ccs(a)
            Case Else : Return E00
        End Select
        Return "Ok"
    End Function

    Function FitNow(flags As String) As String
        Dim err As String = Nothing, lv = Fit(WlrLo, WlrHi, flags.Contains("W"), flags.Contains("M"), err)
        Return If(lv Is Nothing, err, Apply(lv))
    End Function

    ' CCS x y: brings the output to chromaticity x, y at the same luminance (CCS alone: to the target's).
    Function Ccs(c() As Double) As String
        If c.Length < 2 OrElse c(0) <= 0 Or c(1) <= 0 Or c(0) + c(1) >= 1 Then Return E02
        Dim y = Tri(Spec(Scp))(1)
        If y <= 0 Then Return E16
        Dim lv = ColourCorrect(Scp, {c(0) / c(1) * y, y, (1 - c(0) - c(1)) / c(1) * y})
        Return If(lv Is Nothing, E13, Apply(lv))
    End Function
End Class
