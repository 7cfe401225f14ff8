Imports System.Globalization
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Const PHY_CHAN As Integer = 64
    Const ITS_A_WHITE_LED As Integer = 2000
    Const WLL As Integer = 360                  'First wavelength of the tristimulus tables
    Const WLH As Integer = 830                  'Last wavelength of the tristimulus tables
    Const Flum As Double = 6.83                 '683 lm/W divided by 100

    ' Variables used in CCT calculation

    Sub UpdatePlotSingle(ByVal Chan As Integer, Optional ByVal NoClear As Boolean = False)
        ' ModPlot calls ResumeUpdates after the axes are set.
        Chart1.Series.SuspendUpdates()

        If Not NoClear Then
            For Each ser In Chart1.Series
                ser.Points.Clear()
            Next
        End If

        Chart1.ChartAreas(0).AxisY.IsLogarithmic = CBLog.Checked

        For i = 0 To Spectrum.GetUpperBound(0)
            Spectrum(i) = 0
        Next

        'Create the new spectrum
        For J As Integer = MinWL To MaxWL
            ' This is the raw calibrated value for this channel alone, without grouping,
            ' LCalOverrideScale or ATFCoef.
            Spectrum(J) += InterpSDP2(Chan, SCP(Chan), J)
        Next

        ' Spectrum is indexed by nm, so the plot range must lie within its bounds. Only
        ' MinWL..MaxWL hold data; the rest is 0.
        For I = NUDPlotStartWL.Value To NUDPlotEndWL.Value
            ' On a log axis, points that are not positive are skipped.
            If Spectrum(I) > 0 Or Not CBLog.Checked Then Chart1.Series(65).Points.AddXY(CType(I, Double), Spectrum(I))
        Next

        ModPlot()

    End Sub

    Sub ModPlot()
        If NUDPlotEndWL.Value = 0 Then
            Chart1.Series.ResumeUpdates()
            Exit Sub
        End If
        Chart1.ChartAreas(0).AxisX.Minimum = CType(NUDPlotStartWL.Value, Double)
        Chart1.ChartAreas(0).AxisX.Maximum = CType(NUDPlotEndWL.Value, Double)

        Chart1.ChartAreas(0).AxisX.MajorTickMark.Interval = Double.NaN
        Chart1.ChartAreas(0).AxisX.MajorGrid.Interval = Double.NaN
        Chart1.ChartAreas(0).AxisX.Interval = Double.NaN

        ' A log axis cannot start at 0, so the minimum is left to the chart.
        If CBLog.Checked Then
            Chart1.ChartAreas(0).AxisY.Minimum = Double.NaN
        Else : Chart1.ChartAreas(0).AxisY.Minimum = 0.0
        End If


        Chart1.Series.ResumeUpdates()
        Chart1.Update()
    End Sub

    'Interpolate the spectral power versus intensity for a given chan0
    'If the channel belongs to a group, the powers of all channels of that group are summed
    Function InterpSDP(ByVal chan0 As Integer, ByVal pwr As Double, ByVal wl As Integer, Optional ByVal NoGrouping As Boolean = False) As Double
        ' Ungrouped channels (group value 0 or less) and NoGrouping use their own data only.
        ' LCalOverrideScale and ATFCoef are applied once, after any summing.
        If CCL(chan0, 2) <= 0 Or NoGrouping Then
            InterpSDP = InterpSDP2(chan0, pwr, wl) * LCalOverrideScale * ATFCoef(wl)
            Exit Function
        End If

        'Find all chans that have the same CCL(, 2) value
        Dim LTotal As Double = 0
        For ch As Integer = 0 To NUM_CHAN - 1
            ' chan0 matches itself, so it is part of the sum. Every group member is evaluated at
            ' the same pwr.
            If CCL(ch, 2) = CCL(chan0, 2) Then
                LTotal += InterpSDP2(ch, pwr, wl)       'Simulate OSP
            End If
        Next

        InterpSDP = LTotal * LCalOverrideScale * ATFCoef(wl)        'Apply the ATFCoef here
    End Function

    'Returns the interpolated spectral power versus intensity for a given chan
    'If pwr provided is >=100, no interp is done, the 100% value is scaled by pwr
    'If one of the low level calibration sets is missing (-1 in its first entry), the next available one is used
    Function InterpSDP2(ByVal chan0 As Integer, ByVal pwr As Double, ByVal wl As Integer) As Double
        ' pwr arrives in percent and is a fraction from here on. Going by the interpolation below,
        ' set k is k*10% for k = 1..10, set 0 is 1%, set 12 is 0.1% and set 11 is 0.01%.
        pwr /= 100

        ' There is no set above 100%, so the 100% set is scaled linearly; 120 gives 1.2 times set
        ' 10.
        If pwr >= 1.0 Then InterpSDP2 = sdata(chan0, 10, wl) * pwr : Exit Function           'pwr >= 100%, scale the 100% value
        ' Example: 35% gives ptr 3 and a fraction of 0.5, halfway between sets 3 and 4. Below 10%
        ' ptr is 0, and the branch below picks the sets and the fraction.
        Dim ptr% = CType((Truncate(pwr * 10)), Integer)       'ptr is essentially our floor
        Dim Frac As Double = pwr * 10 - ptr                     'Fraction used to interp between the floor and the next set

        If ptr = 0 Then
            'We're interping between pwr 0 and the low level sets (11, 12, 0)
            If pwr <= 0.0001 Then
                ' At or below 0.01% the lowest available set is scaled down in proportion towards
                ' zero. A -1 at wavelength index 0 marks a set as missing.
                If sdata(chan0, 11, 0) <> -1 Then InterpSDP2 = sdata(chan0, 11, wl) * pwr * 10000 : Exit Function
                If sdata(chan0, 12, 0) <> -1 Then InterpSDP2 = sdata(chan0, 12, wl) * pwr * 1000 : Exit Function
                InterpSDP2 = sdata(chan0, 0, wl) * pwr * 100 : Exit Function
            End If

            If pwr <= 0.001 Then
                ' When a lower set is missing, the next available higher set is scaled in
                ' proportion instead of interpolated.
                If sdata(chan0, 12, 0) = -1 Then InterpSDP2 = sdata(chan0, 0, wl) * pwr * 100 : Exit Function
                If sdata(chan0, 11, 0) = -1 Then InterpSDP2 = sdata(chan0, 12, wl) * pwr * 1000 : Exit Function
                ' The final line then interpolates from set 11 to set 12; 0.055% gives a fraction
                ' of 0.5.
                ptr = 11
                Frac = (pwr - 0.0001) / 0.0009
            Else
                If pwr <= 0.01 Then
                    If sdata(chan0, 12, 0) = -1 Then InterpSDP2 = sdata(chan0, 0, wl) * pwr * 100 : Exit Function
                    ' Sets 12 and 0 are interpolated here; 0.55% gives (0.0055 - 0.001) / 0.009 =
                    ' 0.5.
                    Frac = (pwr - 0.001) / 0.009
                    InterpSDP2 = sdata(chan0, 12, wl) + (sdata(chan0, 0, wl) - sdata(chan0, 12, wl)) * Frac
                    Exit Function
                Else : Frac = (pwr - 0.01) / 0.09
                End If
            End If
        End If

        ' ptr is 0..9 or 11 here, so ptr + 1 never reads past set 12.
        InterpSDP2 = sdata(chan0, ptr, wl) + (sdata(chan0, (ptr + 1), wl) - sdata(chan0, ptr, wl)) * Frac

    End Function

    'Calculates the CCT
    '*******************************************************************************************************************
    Function calc_CCT(ByRef XYZ() As Double) As Double
        'If X=Y=Z=0 then return
        If XYZ(0) < 10 ^ -20 And XYZ(1) < 10 ^ -20 And XYZ(2) < 10 ^ -20 Then
            Return -1.0
        End If

        ' First convert XYZ to uv values
        '********************************
        Dim u As Double = (4 * XYZ(0)) / ((XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2)))
        ' CIE 1960 u, v. The zero test above keeps this shared denominator from being zero for an
        ' all-zero input.
        Dim v As Double = (6 * XYZ(1)) / (XYZ(0) + 15 * XYZ(1) + 3 * XYZ(2))

        ' Find the closest 2 temperatures around the u, v coordinates
        '*************************************************************
        Dim prdi As Double = 0
        Dim di As Double

        Dim i As Integer = 0
        Do
            ' di is the signed offset of (u, v) from isotemperature line i. uvt(i, 0) and uvt(i,
            ' 1) are that line's u and v, and uvt(i, 2) is its slope.
            di = v - uvt(i, 1) - uvt(i, 2) * (u - uvt(i, 0))
            ' A sign change between lines i - 1 and i brackets the point. i = 0 is skipped because
            ' prdi holds no previous distance yet.
            If (i > 0) And (((di < 0) And (prdi >= 0)) Or ((di >= 0) And (prdi < 0))) Then Exit Do
            prdi = di
            i += 1
        Loop While (i <= 80)

        ' The loop checks rows 0..80, so uvt and rt need 81 entries. i = 81 means no sign change
        ' was found.
        If i = 81 Then Return (-1.0)                 'Can't find the temperature range based on our input color coordinates

        ' Find and return the temperature = interpolation between the 2 closest temperatures
        '*************************************************************************************
        di = di / Sqrt(1 + uvt(i, 2) * uvt(i, 2))
        ' Dividing by Sqrt(1 + t^2) turns both offsets into perpendicular distances.
        prdi = prdi / Sqrt(1 + (uvt(i - 1, 2) * uvt(i - 1, 2)))

        ' prdi / (prdi - di) is the fraction of the way from line i - 1 to line i; 0.002 and
        ' -0.001 give 0.667. rt is interpolated and then inverted, so it holds reciprocal
        ' temperatures in 1/K.
        calc_CCT = LERP(rt(i - 1), rt(i), prdi / (prdi - di))
        calc_CCT = 1 / calc_CCT

        If calc_CCT < 1630 Then calc_CCT = -1.0              'Too far out of range

    End Function

    'Simple linear interpolation between a and b based on value of c
    '****************************************************************************************************
    Function LERP(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Return (b - a) * c + a
    End Function

    'Converts a value of CCT to x, y coordinates
    '****************************************************************************************************
    Function CCTtoxy(ByVal CCT As Double) As Double()
        ' Both coordinates stay 0 out of range, so (0, 0) means no result.
        Dim xy(1) As Double
        xy(0) = 0.0
        xy(1) = 0.0

        'Ensure that CCT value is within the convertible range of 1,667 Kelvin to 25,000 Kelvin
        If CCT < 1667.0 Or CCT > 25000 Then Return (xy)

        'Calculate the color coordinate x
        '********************************
        If CCT <= 4000 Then
            ' x uses one cubic in 1/T up to 4000 K and another above. y uses one of three cubics
            ' in x, split at 2222 K and 4000 K.
            xy(0) = (-0.2661239 * ((10 ^ 9) / (CCT ^ 3))) - (0.234358 * ((10 ^ 6) / (CCT ^ 2))) + (0.8776956 * ((10 ^ (3)) / CCT)) + 0.17991
        Else
            xy(0) = (-3.0258469 * ((10 ^ 9) / (CCT ^ 3))) + (2.1070379 * ((10 ^ 6) / (CCT ^ 2))) + (0.2226347 * ((10 ^ 3) / CCT)) + 0.24039
        End If

        'Calculate the color coordinate y
        '********************************
        If CCT <= 2222 Then
            xy(1) = -1.1063814 * (xy(0) ^ 3) - 1.3481102 * (xy(0) ^ 2) + 2.18555832 * xy(0) - 0.20219683
        ElseIf CCT <= 4000 Then
            xy(1) = -0.9549476 * (xy(0) ^ 3) - 1.37418593 * (xy(0) ^ 2) + 2.09137015 * xy(0) - 0.16748867
        Else
            xy(1) = 3.081758 * (xy(0) ^ 3) - 5.8733867 * (xy(0) ^ 2) + 3.75112997 * xy(0) - 0.37001483
        End If

        Return (xy)
    End Function

    'Calculate the black body spectral distribution, normalized to a peak of 1
    Sub BlackBody(ByVal CCT As Integer)
        ' L = (2*h*c*c/lambda^5) * (1/(exp(h*c/(lambda*k*T)) -1)
        'where L = spectral radiance in Watts per meter squared per
        ' steradian per meter of wavelength (W*m-2*sr-1/m), lambda in meters
        Const c As Double = 299800000.0                      'speed of light in m/s
        Const h As Double = 6.626E-34                        'Planck's Constant in J*s
        Const k As Double = 1.381E-23                        'Boltzmann's constant (J/K)

        For i As Integer = 0 To BaseTSP.GetUpperBound(0) : BaseTSP(i) = 0 : Next

        For i As Integer = MinWL To MaxWL
            ' BaseTSP is indexed by whole nanometres; 555 nm becomes 5.55E-7 m.
            Dim WL As Double = i / (10 ^ 9)  'here we divide because WL is in nm, 10 ^ 9 [nm/m]
            BaseTSP(i) = (2 * h * (c ^ 2) / (WL ^ 5)) * (1 / (Exp((h * c) / (WL * k * CCT)) - 1))
        Next

        ' Entries outside MinWL..MaxWL were zeroed, so the peak used is the highest value inside
        ' that band. When the Planck peak lies past MaxWL (near 1073 nm at 2700 K), the value at
        ' MaxWL becomes 1.
        Dim NormFac As Double = 1 / BaseTSP.Max()           'Scale the highest value of the BaseTSP to 1
        For i As Integer = MinWL To MaxWL
            BaseTSP(i) *= NormFac
        Next
    End Sub

    '*************************************************************************************************************************
    'Converts CIE 1931 XYZ values to sRGB values [0..255], in place
    '*************************************************************************************************************************
    Sub XYZtoRGB(ByRef XYZ() As Double)
        Dim R, G, B As Double

        ' Input is on the 0..100 scale, and the result overwrites the same array.
        R = XYZ(0) / 100.0
        G = XYZ(1) / 100.0
        B = XYZ(2) / 100.0

        Dim R1 As Double = R * 3.2406 + G * (-1.5372) + B * (-0.4986)
        Dim G1 As Double = R * (-0.9689) + G * 1.8758 + B * 0.0415
        Dim B1 As Double = R * 0.0557 + G * (-0.204) + B * 1.057

        ' Below the threshold the segment is linear, so negative components from out-of-gamut
        ' colours stay negative. Only the top end is limited below.
        If R1 > 0.0031308 Then
            R1 = 1.055 * (R1 ^ (1 / 2.4)) - 0.055
        Else
            R1 = 12.92 * R1
        End If

        If G1 > 0.0031308 Then
            G1 = 1.055 * (G1 ^ (1 / 2.4)) - 0.055
        Else
            G1 = 12.92 * G1
        End If

        If B1 > 0.0031308 Then
            B1 = 1.055 * (B1 ^ (1 / 2.4)) - 0.055
        Else
            B1 = 12.92 * B1
        End If
        XYZ(0) = R1 * 255.0
        XYZ(1) = G1 * 255.0
        XYZ(2) = B1 * 255.0

        'scale the result down if > 255
        If XYZ.Max > 255 Then
            ' The factor is taken once, because XYZ.Max changes as elements are scaled. All three
            ' share it, so their ratios hold; a maximum of 300 gives 0.85.
            Dim ScalingFactor As Double = 255.0 / XYZ.Max
            For i As Integer = 0 To 2
                XYZ(i) *= ScalingFactor
            Next i
        End If
    End Sub

    'Converts sRGB to CIE 1931 XYZ Colors, in place
    Sub RGBtoXYZ(ByRef RGB() As Double)
        Dim R, G, B As Double

        ' Input is 0..255 per channel. The output is XYZ on the 0..100 scale that XYZtoRGB
        ' expects, written back in place.
        R = RGB(0) / 255.0
        G = RGB(1) / 255.0
        B = RGB(2) / 255.0

        If R > 0.04045 Then
            R = ((R + 0.055) / 1.055) ^ 2.4
        Else
            R = R / 12.92
        End If

        If G > 0.04045 Then
            G = ((G + 0.055) / 1.055) ^ 2.4
        Else
            G = G / 12.92
        End If

        If B > 0.04045 Then
            B = ((B + 0.055) / 1.055) ^ 2.4
        Else
            B = B / 12.92
        End If

        R *= 100.0
        G *= 100.0
        B *= 100.0

        'Standard sRGB (D65) matrix
        RGB(0) = R * 0.4124 + G * 0.3576 + B * 0.1805
        RGB(1) = R * 0.2126 + G * 0.7152 + B * 0.0722
        RGB(2) = R * 0.0193 + G * 0.1192 + B * 0.9505

    End Sub
    '*************************************************************************************************************************
    'Gets the HSV values from the RGB values
    '*************************************************************************************************************************
    Sub RGBtoHSV(ByRef RGB() As Double)
        ' Input is 0..255; H, S and V are returned in 0..1, in place.
        Dim R As Double = RGB(0) / 255.0
        Dim G As Double = RGB(1) / 255.0
        Dim B As Double = RGB(2) / 255.0

        'Get Value (max) and min of the RGB values
        Dim minV As Double = Min(R, Min(G, B))
        Dim V As Double = Max(R, Max(G, B))

        Dim Delta As Double = V - minV
        Dim H, S As Double

        If Delta = 0.0 Then
            'Gray, so H is undefined
            H = 0.0
            S = 0.0
        Else                                'Chromatic case : S and H are defined
            S = Delta / V
            'H calculations
            Dim Deltar As Double = (((V - R) / 6.0) + (Delta / 2.0)) / Delta
            Dim Deltag As Double = (((V - G) / 6.0) + (Delta / 2.0)) / Delta
            Dim Deltab As Double = (((V - B) / 6.0) + (Delta / 2.0)) / Delta

            If R = V Then
                H = Deltab - Deltag
            ElseIf G = V Then
                H = (1.0 / 3.0) + Deltar - Deltab
            ElseIf B = V Then
                H = (2.0 / 3.0) + Deltag - Deltar
            End If

            If H < 0 Then H += 1
            If H > 1 Then H -= 1
        End If

        RGB(0) = H
        RGB(1) = S
        RGB(2) = V
    End Sub


    '*************************************************************************************************************************
    'Gets the RGB values from the HSV values
    '*************************************************************************************************************************
    Sub HSVtoRGB(ByRef HSV() As Double)
        Dim R, G, B As Double

        If HSV(1) = 0 Then
            R = HSV(2) * 255.0              'White
            G = HSV(2) * 255.0
            B = HSV(2) * 255.0
        Else
            ' Input is 0..1. H = 1 wraps to sector 0. Example: H 0.25 is halfway through sector 1,
            ' so R = V * (1 - S / 2) and G = V.
            Dim Hue As Double = HSV(0) * 6
            If Hue = 6 Then Hue = 0
            Dim i As Double = Int(Hue)
            Dim V1 As Double = HSV(2) * (1 - HSV(1))
            Dim V2 As Double = HSV(2) * (1 - (HSV(1) * (Hue - i)))
            Dim V3 As Double = HSV(2) * (1 - (HSV(1) * (1 - (Hue - i))))
            Dim rf, gf, bf As Double

            If i = 0 Then : rf = HSV(2) : gf = V3 : bf = V1
            ElseIf i = 1 Then : rf = V2 : gf = HSV(2) : bf = V1
            ElseIf i = 2 Then : rf = V1 : gf = HSV(2) : bf = V3
            ElseIf i = 3 Then : rf = V1 : gf = V2 : bf = HSV(2)
            ElseIf i = 4 Then : rf = V3 : gf = V1 : bf = HSV(2)
            Else : rf = HSV(2) : gf = V1 : bf = V2
            End If

            R = rf * 255.0
            G = gf * 255.0
            B = bf * 255.0
        End If

        HSV(0) = R
        HSV(1) = G
        HSV(2) = B
    End Sub
    '*************************************************************************************************************************
    'Gets the HSV values from the RGB values
    'Outputs: H [0..255], S [0..255], V [0..255]
    '*************************************************************************************************************************
    Sub RGBtoHSV(ByVal R As Byte, ByVal G As Byte, ByVal B As Byte, ByRef H As Byte, ByRef S As Byte, ByRef V As Byte)
        Dim HSVMinv As Byte
        Dim HSVMaxv As Byte

        If R > G Then
            HSVMaxv = R
        Else : HSVMaxv = G
        End If
        If B > HSVMaxv Then HSVMaxv = B

        If R < G Then
            HSVMinv = R
        Else : HSVMinv = G
        End If
        If B < HSVMinv Then HSVMinv = B

        Dim HSVDelta As Byte = HSVMaxv - HSVMinv
        V = HSVMaxv

        If HSVMaxv = 0 Then
            S = 0
        Else
            S = CType(HSVDelta / HSVMaxv * 255.0, Byte)
        End If

        If HSVDelta = 0 Then
            'Gray so H is undefined
            H = 0
        Else
            'Chromatic case : H calculations
            Select Case HSVMaxv
                ' R is tested first, so when components tie for the maximum, the earlier one sets
                ' the sector.
                Case R
                    ' Multiplying by 1L makes the subtraction Long, so G - B can go negative
                    ' without overflowing Byte. Example: R 255, G 0, B 128 gives -0.502, then
                    ' 5.498, then H 234.
                    Dim HSVdr As Single = CType((1L * G - B) / HSVDelta, Single)
                    If HSVdr < 0 Then HSVdr += 6
                    H = CType(HSVdr / 6 * 255, Byte)
                Case G
                    H = CType(((1L * B - R) / HSVDelta + 2) / 6 * 255, Byte)
                Case B
                    H = CType(((1L * R - G) / HSVDelta + 4) / 6 * 255, Byte)
            End Select
        End If
    End Sub
    '*************************************************************************************************************************
    'Gets the RGB values from the HSV values
    'Inputs:  H [0..255], S [0..255], V [0..255]
    'Outputs: R [0..255], G [0..255], B [0..255]
    '*************************************************************************************************************************
    Sub HSVtoRGB(ByVal H As Byte, ByVal S As Byte, ByVal V As Byte, ByRef R As Byte, ByRef G As Byte, ByRef B As Byte)
        If V = 0 Then
            R = 0
            G = 0
            B = 0
        Else
            If S = 0 Then
                R = V
                G = V
                B = V
            Else
                Dim m1, m2, dt As Byte
                m2 = V
                m1 = CType(S / 255.0 * m2, Byte)
                ' dt is the smallest component, V * (1 - S / 255); V 200 and S 128 give m1 100 and
                ' dt 100.
                dt = m2 - m1

                Dim f As Single                                         'Fraction within the current hue sector

                ' H is split into sectors of about 85: below 85 runs red to green, 85..169 green
                ' to blue, and 170 and up blue to red. f below 1 raises the next colour and f from
                ' 1 lowers the current one. f stays below 2.
                Select Case H
                    Case Is >= 170
                        f = CType((H - 170) / 43.0, Single)
                        If f < 1.0 Then
                            B = m2
                            R = CType(m2 * f, Byte)
                        Else
                            R = m2
                            B = CType(m2 * (2.0F - f), Byte)
                        End If
                        G = 0
                    Case Is >= 85
                        f = CType((H - 85) / 43.0, Single)
                        If f < 1.0 Then
                            G = m2
                            B = CType(m2 * f, Byte)
                        Else
                            B = m2
                            G = CType(m2 * (2.0F - f), Byte)
                        End If
                        R = 0
                    Case Else
                        f = CType(H / 43.0, Single)
                        If f < 1.0 Then
                            R = m2
                            G = CType(m2 * f, Byte)
                        Else
                            G = m2
                            R = CType(m2 * (2.0F - f), Byte)
                        End If
                        B = 0
                End Select

                ' Maps each pure-hue component from 0..m2 onto dt..m2; with dt 100, 0 becomes 100
                ' and 200 stays 200.
                R = CType(R / m2 * (m2 - dt) + dt, Byte)
                G = CType(G / m2 * (m2 - dt) + dt, Byte)
                B = CType(B / m2 * (m2 - dt) + dt, Byte)
            End If
        End If
    End Sub

    '*************************************************************************************************************************
    'Return the spectral peak in color ((R, G, B) array)
    'Wavelengths above ITS_A_WHITE_LED are treated as a CCT
    '*************************************************************************************************************************
    Function PeakToRGB(ByVal wavelength As Integer, Optional ByVal nomWL As Integer = 0) As Integer()
        Dim Clr(2) As Double
        Dim RGB(2) As Integer
        Dim MaxRGB As Integer

        ' Either value above ITS_A_WHITE_LED selects this branch. The temperature used is
        ' wavelength when that is one, else the nominal CCT.
        If wavelength > ITS_A_WHITE_LED Or nomWL > ITS_A_WHITE_LED Then
            Dim xy() As Double = CCTtoxy(If(wavelength > ITS_A_WHITE_LED, wavelength, nomWL))
            Clr(1) = 100
            xy_to_XYZ(xy, Clr)
            XYZtoRGB(Clr)
            RGB(0) = CInt(Clr(0))
            RGB(1) = CInt(Clr(1))
            RGB(2) = CInt(Clr(2))
            Dim SF As Double = 255 / (RGB.Max)
            RGB(0) *= SF
            RGB(1) *= SF
            RGB(2) *= SF
            PeakToRGB = RGB

            Exit Function
        Else
            ' Here Clr holds R, G, B fractions 0..1; 470 nm gives (0, 0.6, 1).
            Select Case wavelength
                Case Is < 380
                    Clr(0) = (wavelength * 3 - 760) / 380
                    Clr(1) = 0
                    Clr(2) = Clr(0)
                Case 380 To 439
                    Clr(0) = (440 - wavelength) / (440 - 380)
                    Clr(1) = 0
                    Clr(2) = 1
                Case 440 To 489
                    Clr(0) = 0
                    Clr(1) = (wavelength - 440) / (490 - 440)
                    Clr(2) = 1
                Case 490 To 509
                    Clr(0) = 0
                    Clr(1) = 1
                    Clr(2) = ((510 - wavelength) / (510 - 490)) ^ 0.5
                Case 510 To 579
                    Clr(0) = (wavelength - 510) / (580 - 510)
                    Clr(1) = 1
                    Clr(2) = 0
                Case 580 To 644
                    Clr(0) = 1
                    Clr(1) = (645 - wavelength) / (645 - 580)
                    Clr(2) = 0
                Case Is >= 645
                    Clr(0) = 645.0 / (3 * wavelength - 1290)
                    Clr(1) = 0
                    Clr(2) = 0
            End Select

            ' The 0.9 exponent lifts partial components; 0.6 becomes about 161 rather than 153.
            RGB(0) = CType(255.0 * Clr(0) ^ 0.9, Integer)
            RGB(1) = CType(255.0 * Clr(1) ^ 0.9, Integer)
            RGB(2) = CType(255.0 * Clr(2) ^ 0.9, Integer)
        End If

        'Scale the result down if > 255
        MaxRGB = RGB.Max
        If MaxRGB > 255 Then
            For i As Integer = 0 To 2
                RGB(i) *= (255.0 / MaxRGB)
            Next i
        End If

        PeakToRGB = RGB
    End Function


    'Scroll bar names end with the channel number across all universes
    Sub SBCH_ScrollHandler(ByVal sender As Object, ByVal e As ScrollEventArgs)
        If Dont Then Exit Sub

        Dim SB As AlroTo.AlroTo = CType(sender, AlroTo.AlroTo)
        ' Takes the digits after the first "H", so no earlier "H" may appear in the name; SBCH70
        ' gives 70.
        Dim ChanRel As Integer = (CType(SB.Name.Substring(SB.Name.IndexOf("H") + 1), Integer))   'Get the channel from the name

        ChanRel -= 1
        ' Example: channel 70 gives ChanRel 69, universe 2, and channel 6 within that universe.
        UN = CType(Truncate(ChanRel / PHY_CHAN) + 1, Integer)
        CMBPreset.SelectedIndex = -1                        'Since a manual change invalidates the presets
        CMBPreset.Text = "Select A Preset"
        Dim SCPRequest As Double

        ' The bar is inverted, so value 0 is full scale. With a maximum of 1000, value 250 gives
        ' 75% of SBCHRelMax or of SLM. Both modes are then limited to 0..SLM.
        If RBRel.Checked Then SCPRequest = SBCHRelMax * (SBCHMaximum - SB.Value) / SBCHMaximum Else SCPRequest = (SBCHMaximum - SB.Value) / SBCHMaximum * SLM

        If SCPRequest > SLM Then SCPRequest = SLM
        If SCPRequest < 0.0 Then SCPRequest = 0.0
        Dim TCMD As String

        ' The command form depends on whether any channel already has a level. When all are zero,
        ' the simulation keeps only this channel.
        If SCP.Max() <> 0 Then
            ' Invariant culture keeps "." as the decimal separator whatever the regional settings.
            TCMD = "SCP " & CStr(ChanRel Mod PHY_CHAN + 1) & " " & (CType(SCPRequest, Single)).ToString(CultureInfo.InvariantCulture)   'Channel relative to its universe
            If Sim Then SCP(ChanRel) = SCPRequest               'If this is a simulation, save the value
        Else : TCMD = "SCP" & " 0 0 " & CStr(ChanRel Mod PHY_CHAN + 1) & " " & (CType(SCPRequest, Single)).ToString(CultureInfo.InvariantCulture)

            If Sim Then                                         'If this is a simulation, only this channel keeps a value
                For i As Integer = 0 To NUM_CHAN - 1
                    SCP(i) = 0.0
                Next
                SCP(ChanRel) = SCPRequest
            End If
        End If

        If Not PreMakeItSo("UNI 2", False, UN, 500) Then Exit Sub

        If MakeItSo(TCMD, True, False, 500, UN) Then TakeSnapShot()    'Save a snapshot if the command is successful
    End Sub

    'Change the overall level and send it out
    Private Sub SBLevel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SBLevel.ValueChanged
        If Dont Then Exit Sub

        CMBPreset.SelectedIndex = -1
        CMBPreset.Text = "Select A Preset"
        Dim SBLevelRequest As Double

        SBLevelRequest = (SBLevelMaximum - SBLevel.Value) / SBLevelMaximum * SLM

        If SBLevelRequest > SLM Then SBLevelRequest = SLM
        If SBLevelRequest < 0.0 Then SBLevelRequest = 0.0

        ' With CTRL or SHIFT held down an OUTC is sent (or run locally), otherwise an OUT
        If SBLevelRequest <> 0.0 And (My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown) Then
            ' Reached only for a non-zero level; zero always takes the OUT path, even with CTRL or
            ' SHIFT held.
            If LocalSpecOp.Checked Then
                OUTC(SBLevelRequest, 2, False)
            Else
                If Not PreMakeItSo("UNI 2", False, 1, 500) Then Exit Sub
                MakeItSo("OUTC " & CSng(SBLevelRequest).ToString(CultureInfo.InvariantCulture), True, False, 3000, 1)
            End If
        Else
            If Not PreMakeItSo("UNI 2", False, 1, 500) Then Exit Sub

            If Sim Then
                ' Save before scaling, because scaling to zero wipes the levels. Restore before
                ' scaling, because an all-zero SCP has no maximum to scale from. SimSCP needs at
                ' least NUM_CHAN entries.
                If SBLevelRequest = 0.0 And SCP.Max() <> 0.0 Then Array.Copy(SCP, SimSCP, NUM_CHAN) 'Save the SCPs so they can be restored when the level is raised again
                If SBLevelRequest <> 0.0 And SCP.Max() = 0.0 Then Array.Copy(SimSCP, SCP, NUM_CHAN)

                Dim SPEC_OP_POWER As Double = SCP.Max()
                If SPEC_OP_POWER <> 0.0 Then
                    For i As Integer = 0 To NUM_CHAN - 1
                        ' The highest channel becomes the request and the others keep their
                        ' ratios; 40 and 20 with a request of 60 become 60 and 30.
                        SCP(i) *= (SBLevelRequest / SPEC_OP_POWER)   'Scale all SCPs to the requested level
                    Next
                Else : BlinkTBI("?16 - OSP is zero", True)
                End If
            End If

            MakeItSo("OUT " & CSng(SBLevelRequest).ToString(CultureInfo.InvariantCulture), True, False, 500, 1)
        End If

    End Sub

End Class
