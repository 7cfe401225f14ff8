' Prepares the main form on load, stores and restores user settings, and converts a radiance
' reading to irradiance. Form1_Load records layout offsets, fills the illuminant and serial-port
' lists, and calls LoadStuff before it applies the saved form position. SaveStuff and LoadStuff
' write and read SLED_Settings.txt one value per line in the same fixed order, so a change to one
' must be matched in the other. RadToIrrad reads the working distance and iris text boxes on each
' call and interpolates lookup tables, with inverse-square scaling past the last distance.
Imports System.IO.Ports

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function RadToIrrad() As Double
        'Interpolate the radiance to irradiance factor by working distance and iris position
        Dim WorkDist As Integer = CInt(Val2(TBWorkDist.Text))
        Dim Iris As Double = Val2(TBIrisPos.Text)
        Dim I As Short, J As Short
        Dim Frac As Double, IrisFrac As Double
        Dim Low As Double, High As Double

        ' When SPM is not 1, only the distance table is used and the iris position has no effect.
        If SPM <> 1 Then
            ' A distance below the first entry also matches no segment and falls through to the
            ' inverse-square return. Example: a last distance of 200 with factor 0.2 and WorkDist
            ' 400 gives 0.2*40000/160000 = 0.05. A WorkDist of 0 gives an infinite factor.
            For I = 0 To RadToIrradDist.GetUpperBound(0) - 1
                If WorkDist >= RadToIrradDist(I) And WorkDist <= RadToIrradDist(I + 1) Then
                    ' Example: distances 100 and 200 with factors 0.4 and 0.2. WorkDist 150 gives
                    ' Frac 0.5 and a factor of 0.3.
                    Frac = (WorkDist - RadToIrradDist(I)) / (RadToIrradDist(I + 1) - RadToIrradDist(I))
                    Return RadToIrradTable(I) + (RadToIrradTable(I + 1) - RadToIrradTable(I)) * Frac
                End If
            Next
            'Beyond the table, inverse square law
            Return RadToIrradTable(RadToIrradTable.GetUpperBound(0)) * (RadToIrradDist(RadToIrradDist.GetUpperBound(0)) ^ 2 / WorkDist ^ 2)
        End If

        ' An iris position outside the table reads its first or last row.
        If Iris < RadToIrradIris(0) Then
            Iris = RadToIrradIris(0)
        End If
        If Iris > RadToIrradIris(RadToIrradIris.GetUpperBound(0)) Then Iris = RadToIrradIris(RadToIrradIris.GetUpperBound(0))
        For I = 0 To RadToIrradIris.GetUpperBound(0) - 1
            If Iris >= RadToIrradIris(I) And Iris <= RadToIrradIris(I + 1) Then
                IrisFrac = (Iris - RadToIrradIris(I)) / (RadToIrradIris(I + 1) - RadToIrradIris(I))
                For J = 0 To RadToIrradDist.GetUpperBound(0) - 1
                    If WorkDist >= RadToIrradDist(J) And WorkDist <= RadToIrradDist(J + 1) Then
                        Frac = (WorkDist - RadToIrradDist(J)) / (RadToIrradDist(J + 1) - RadToIrradDist(J))
                        ' Low and High interpolate along the iris at columns J and J+1, and the
                        ' return then blends them by distance, which makes this bilinear
                        ' interpolation.
                        Low = RadToIrradTable2(I, J) + (RadToIrradTable2(I + 1, J) - RadToIrradTable2(I, J)) * IrisFrac
                        High = RadToIrradTable2(I, J + 1) + (RadToIrradTable2(I + 1, J + 1) - RadToIrradTable2(I, J + 1)) * IrisFrac
                        Return Low + (High - Low) * Frac
                    End If
                Next
                'Beyond the table, inverse square law
                Low = RadToIrradTable2(I, RadToIrradDist.GetUpperBound(0)) + (RadToIrradTable2(I + 1, RadToIrradDist.GetUpperBound(0)) - RadToIrradTable2(I, RadToIrradDist.GetUpperBound(0))) * IrisFrac
                ' Past the distance range, only the last column is interpolated by iris before the
                ' inverse-square scaling.
                Return Low * (RadToIrradDist(RadToIrradDist.GetUpperBound(0)) ^ 2 / WorkDist ^ 2)
            End If
        Next
        ' Reached when no iris segment brackets the value, for example when the iris table has
        ' only one entry.
        Return 0
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A scrollbar's Value can rise only to Maximum - LargeChange + 1, so this is the highest
        ' level the user can actually select.
        SBLevelMaximum = SBLevel.Maximum + 1 - SBLevel.LargeChange
        ' These offsets come from the designer layout so that resize handling can keep the chart
        ' and controls at the same distances from the edges.
        ChartWidthDelta = ClientSize.Width - Chart1.Width
        ChartHeightDelta = ClientSize.Height - Chart1.Height
        ChartHeightRatio = Chart1.Height / ClientSize.Height
        RBYDelta = ClientSize.Height - RBAbs.Top
        BAllOffYDelta = ClientSize.Height - BAllOff.Top
        CBYDelta = Chart1.ClientSize.Height - CBAutoScale.Top
        PlotWLYofs = Chart1.ClientSize.Height - NUDPlotStartWL.Top
        PlotEndWLXofs = Chart1.ClientSize.Width - NUDPlotEndWL.Left
        'Minimum size constraint
        MinimumSize = New Size(Me.Width, Me.Height)

        TriStim = TriStim2Degree 'Set default tristimulus eye model
        ' Only the first character of the culture's list separator is kept, for example a comma or
        ' a semicolon.
        Delim = System.Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ListSeparator.Substring(0, 1)
        CMBIllum.Items.Clear()
        ' Names are added for CIEIllum columns 1 and up, so a combo index is one less than its
        ' column.
        For iCol As Integer = 1 To CIEIllum.GetUpperBound(1)
            CMBIllum.Items.Add(CIEIllumNames(iCol))
        Next

        For iRow As Integer = 0 To Illuminant.GetUpperBound(0)
            ' A flat illuminant of 1 at every wavelength row.
            Illuminant(iRow) = 1
        Next

        'Default base TSP = 1 to see it
        For iRow As Integer = 0 To BaseTSP.GetUpperBound(0)
            BaseTSP(iRow) = 1
        Next

        CMBCOMPort.Items.Clear()
        'Store the names of serial ports in the COM port combobox in CMBCOMPort
        For Each COMPort As String In System.IO.Ports.SerialPort.GetPortNames
            CMBCOMPort.Items.Add(COMPort)
        Next
        CMBCOMPort.Items.Add("Offline")
        ' LoadStuff fills COMPort and FormLeft, so it must run before the two tests below. If the
        ' file is missing, the error text goes to TBI and both fields keep their prior values.
        LoadStuff()
        Timer1.Enabled = True
        If COMPort <> "NONE" Then
            TryConnect = True
        End If

        If FormLeft <> -1 Then
            'sets form size and location, first time running app sets FormLeft = -1
            Dont = True
            Me.Top = FormTop
            Me.Left = FormLeft
            Dim Sizer As New System.Drawing.Size
            Sizer.Height = FormHeight
            Sizer.Width = FormWidth
            Dont = False
            Me.Size = Sizer
        Else
            ' On the first run the designer size and position become the values to save.
            FormLeft = Me.Left
            FormTop = Me.Top
            FormWidth = Me.Width
            FormHeight = Me.Height
        End If


        'Set up LogForm
        LogForm.Top = Me.Top
        ' Places the log window against the right edge of the main form.
        LogForm.Left = Me.Left + Me.Width
        LogForm.TopMost = True


        ' The string must match the manifest name of the embedded image.
        PBCIE.Image = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalroVio.1280px-PlanckianLocus.png"))
        TBChroma.Text = "CIE 1931 x,y"
        Dont = False
        TextBox5.BringToFront()
        TBAlarm.BringToFront()

    End Sub

    Sub SaveStuff()
        'Create and save HW, Settings, etc.
        Dim iFile As Integer
        iFile = FreeFile()
        Try
            FileOpen(iFile, "SLED_Settings.txt", OpenMode.Output)
            ' LoadStuff reads the lines back in this exact order, starting with the port.
            PrintLine(iFile, CMBCOMPort.SelectedItem) 'This needs to be first

            PrintLine(iFile, Me.Width)
            PrintLine(iFile, Me.Height)
            PrintLine(iFile, Me.Top)
            PrintLine(iFile, Me.Left)
            PrintLine(iFile, TriStimIs2.Checked)
            PrintLine(iFile, PhotoIsMetric.Checked)
            PrintLine(iFile, IncludeWhitey.Checked)
            PrintLine(iFile, LocalSpecOp.Checked)
            PrintLine(iFile, RadiantSource.Checked)
            PrintLine(iFile, TBWorkDist.Text)
            PrintLine(iFile, TBIrisPos.Text)
            PrintLine(iFile, SimFilename)
            PrintLine(iFile, Chroma1931.Checked)
            FileClose(iFile)
        Catch exc As Exception
            ' Errors are shown in TBI instead of being raised, and the nested Try closes the file
            ' number without letting a second failure escape.
            TBI.Text = exc.Message
            Try
                FileClose(iFile)
            Catch
            End Try
        End Try
    End Sub

    Sub LoadStuff()
        'Retrieve HW, Settings, etc.
        Dim iFile As Integer
        iFile = FreeFile()
        Try
            FileOpen(iFile, "SLED_Settings.txt", OpenMode.Input)
            ' LineInput returns strings that are converted implicitly. A malformed line throws,
            ' which leaves the settings read so far applied and the rest unchanged.
            COMPort = LineInput(iFile)
            FormWidth = LineInput(iFile)
            FormHeight = LineInput(iFile)
            FormTop = LineInput(iFile)
            FormLeft = LineInput(iFile)

            TriStimIs2.Checked = LineInput(iFile)
            ' Each pair of radio buttons is stored as one Boolean and restored as opposites.
            TriStimIs10.Checked = Not TriStimIs2.Checked

            PhotoIsMetric.Checked = LineInput(iFile)
            PhotoIsEnglish.Checked = Not PhotoIsMetric.Checked

            IncludeWhitey.Checked = LineInput(iFile)

            LocalSpecOp.Checked = LineInput(iFile)
            RadiantSource.Checked = LineInput(iFile)
            IrradiantSource.Checked = Not RadiantSource.Checked
            TBWorkDist.Text = LineInput(iFile)
            TBIrisPos.Text = LineInput(iFile)
            SimFilename = LineInput(iFile)
            Chroma1931.Checked = LineInput(iFile)
            Chroma1976.Checked = Not Chroma1931.Checked
            FileClose(iFile)

        Catch exc As Exception
            TBI.Text = exc.Message
            Try
                FileClose(iFile)
            Catch
            End Try
        End Try
    End Sub

    Private Sub CMBCOMPort_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMBCOMPort.DropDown
        'Make combobox repeat process when dropped down, changes possibility of connecting
        CMBCOMPort.Items.Clear()
        'Store the names of serial ports in the COM port combobox in CMBCOMPort
        For Each COMPort As String In System.IO.Ports.SerialPort.GetPortNames
            CMBCOMPort.Items.Add(COMPort)
        Next
        CMBCOMPort.Items.Add("Offline")
        ' Reopening the port list clears SimFilename.
        SimFilename = ""
    End Sub

End Class
