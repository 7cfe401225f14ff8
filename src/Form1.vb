<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutoSpectralTrimStandardUnitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateCALDateCRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSCluster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TBCluster As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Chroma1931 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The 1976 diagram uses u' = 4x/(-2x+12y+3) and v' = 9y/(-2x+12y+3). For example, x = 0.3127,
    ''' y = 0.3290 maps to u' = 0.1978, v' = 0.4683.
    ''' </summary>
    Friend WithEvents Chroma1976 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A process can hold only one console, so AllocConsole returns zero while one is already
    ''' attached.
    ''' </summary>
    Public Declare Function AllocConsole Lib "kernel32" () As Integer
    Public Declare Function FreeConsole Lib "kernel32" () As Integer
    ''' <summary>
    ''' Declare without Ansi or Unicode marshals strings as ANSI, which matches the SetConsoleTitleA
    ''' alias. Title characters outside the system code page do not survive.
    ''' </summary>
    Public Declare Function SetConsoleTitle Lib "kernel32" Alias "SetConsoleTitleA" (ByVal Title As String) As Integer

    ''' <summary>
    ''' The POINTAPI passed ByRef must be laid out as two 32-bit integers, X then Y, to match the
    ''' Win32 POINT it is filled as. The values are screen pixels, not client coordinates of this
    ''' form.
    ''' </summary>
    Public Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure
    Public Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer
    Dim pntapi As POINTAPI
    Public Declare Function SetCursorPos Lib "user32" (ByVal X As Integer, ByVal Y As Integer) As Integer

    ''' <summary>
    ''' Without the absolute flag in dwFlags, dx and dy are relative moves. With it, they are
    ''' normalised to 0..65535 across the primary display, so its centre is 32768, 32768.
    ''' </summary>
    Public Declare Sub mouse_event Lib "user32" _
        (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, _
         ByVal dwData As Integer, ByVal dwExtraInfo As Integer)

    Dim NUM_CHAN As Integer
    Const NUM_LEVEL = 13                        '10% to 200% in 1st order int/ext ratio.

    Dim NumUN As Integer                        'Num Units that are plugged in

    ''' <summary>
    ''' ReDim Preserve can only resize the last dimension, and the channel is the first, so a
    ''' change in channel or level count needs a plain ReDim, which clears the array. The same
    ''' holds for CHXYZ, CCL, TriStim and the other multi-dimensional arrays.
    ''' </summary>
    Dim sdata(,,) As Double                     'The collection of all the data, as it arrives - channel, level, wavelength - scaled counts
    Dim CHXYZ(,,) As Double                     'Tristim values for each individual output channel - Unit, chan, X, Y, Z
    Dim Spectrum() As Double


    Dim ATFCoef() As Double
    Dim ATF As String                           'The Arbitrary Trim Filename

    ''' <summary>
    ''' Chromaticity follows as x = X/(X+Y+Z) and y = Y/(X+Y+Z). For X = 95.05, Y = 100, Z = 108.88
    ''' that gives x = 0.3127, y = 0.3290. With every channel off the sum is zero and both ratios
    ''' are undefined.
    ''' </summary>
    Dim XYZ() As Double                         'colorimetry numbers
    Dim xy() As Double                          'colorimetry numbers
    Dim TriStim(,) As Double                    '10nm tristimulus values
    Dim NominalRadio As Double                  'This enables one to adjust to nominal watts when connected to a current meter.
    Dim NominalPhoto As Double                  'This enables one to adjust to nominal Lux, FC, Nits, or FL when connected to an illuminance meter
    Dim TBTargR_V As Double                     'This stores the numeric value of TBTargR
    Dim TBTargP_V As Double                     'This stores the numeric value of TBTargP

    Dim CCL(,) As Integer                       'After image balancing, the normal
    Dim BaseTSP() As Double                     'After image balancing, the normal.
    Dim TSP() As Double                         'Trim Stick Position array - range 0 to 255
    Dim TargXYZ() As Double                     'X, Y, Z in 1,2,3

    ''' <summary>
    ''' Index i holds 300 + 10*i nm, so 550 nm is index 25 and 780 nm is index 48, the last of the
    ''' 49.
    ''' </summary>
    Dim Illuminant() As Double                  '300 to 780 nm, in 10nm steps, 49 elements.
    Dim SCP() As Double                         'Spectral Compensation Potential; high precision - scaled counts.
    Dim SCPSnapshot() As Double                 'This is the SCP data taken during the acquisition of the current data.
    Dim SimSCP() As Double                      'Simulated SCP.
    Dim LSQ_pwr() As Double                     'Metric geared LSQ power from TSP.  Watts/meter^2/channel.  For my data, ~ 3 nW/m2/c
    Public LIN() As Double 'Use for in line specral math, like SCP / bandPassbandWidth


    Dim FWHM() As Double                        'Full Width Half Max bandpass values
    Dim SBCH() As AlroTo.AlroTo       'The Channels' trim scroll bar object
    Dim NumSBCH As Integer                      'Number of channels to show, Must be 16, 24, 32, 40, 48, or 64
    Dim SBCHOrder() As Integer                  'Index to Channels, sorted high wl on bottom, low on top.  Default wavelength sort order.
    Dim SBCHMaximum As Integer                  'sbch specific holder for scroll bar values
    Dim SBCHRelMax As Double                    'Stores the max pwr for a relatively adjust channel with relative max adjustment. 
    Dim SBLevelMaximum As Integer
    Dim SBCHMouseIsDown As Boolean

#Region "Constant Control Language"
    Dim SLM As Double                           'sync pulse length
    Dim NPL As Double                           'nom pulse length
    Dim USN As String                           'unit serial number
    Dim SDC As String                           'unformatted system definition code
    Dim BaseCTY As Char                         'unformatted commcontrol type
    Dim CTY As Char                             'current unformatted comm control type
    Dim PTY As Char                             'current unformatted protocol type
    ''' <summary>
    ''' These Byte fields hold 0..255. Converting a larger value into a Byte throws
    ''' OverflowException unless integer overflow checks are turned off.
    ''' </summary>
    Dim EQP As Byte                             'equipment present
    Dim SCH As Byte                             'spectral channel information
    Dim SPM As Byte                             'system program memory byte
    Dim MON As Boolean                          'SPECTALK monitor unit? - if not, it's super sensitive.

#End Region

    Dim ItsASWIRUnit As Boolean
    Dim LCalOverrideScale As Double             'This allows one to set the Lcal at different scale factors.
    Dim CAL As String                           'Calibration Filename
    Dim Dont As Boolean                         'Used to slow down misbehaving events

    Dim YScale As Double                        'Maximum scale of spectral GUI
    Dim MinPwr As Double                        'The most negative number the RS-7 can display

    ''' <summary>
    ''' This factor is 0.3048 squared, the square metres in a square foot. Lux times this gives
    ''' footcandles, so 1000 lux is 92.90 fc.
    ''' </summary>
    Const LuxToFootcandles = 0.09290304         'constant
    ''' <summary>
    ''' This is pi times 0.09290304. Nits times this gives footlamberts, so 100 nits is 29.19 fL.
    ''' </summary>
    Const NitsToFootLamberts = 0.291863508      'constant

    Dim WLIsLive As Boolean                     'set at startup and - if the const valued PHY_CHAN changes, set to false

    Dim COMPort As String                       'Current COMPort

#Region "Overal Form Constants"
    Dim PlotULX As Integer                      '= 20 + TextBox1.Left + TextBox1.Width - 3
    Dim PlotULY As Integer                      '= TextBox1.Top + 3
    Dim PlotLRX As Integer
    Dim PlotLRY As Integer
    Dim MinWL As Integer                        'set when data arrives
    Dim MaxWL As Integer                        'set when data arrives
    Dim VER As String                           'set in SLED Lorveza - version number
    Dim Delim As Char
    Dim TryConnect As Boolean                   'Automatically connect when the COMPort combobox drops down.
    Dim Sim As Boolean                          'If true data are coming from a file
    Dim SimFilename As String                   'Sim filename

#Region "ChartStuff"

    Dim ChModified() As Boolean
    Dim UN As Integer                           'unit under test

    Dim ChartWidthDelta As Integer              '338
    Dim ChartHeightDelta As Integer             '169
    Dim ChartHeightRatio As Double
    Dim RBYDelta As Integer                     '24
    Dim CBYDelta As Integer                     '381
    Dim PlotWLYofs As Integer                   '25      Height, in vertical pixels, above PlotLRY
    Dim PlotEndWLXofs As Integer                '40
    Dim BAllOffYDelta As Integer
    Dim FormWidth As Integer
    Dim FormHeight As Integer
    Dim FormTop As Integer
    Dim FormLeft As Integer

    ''' <summary>
    ''' Stored as whole micrometres in a 32-bit Integer, so 250 mm is 250000. Nothing past about
    ''' 2147 m fits.
    ''' </summary>
    Dim RadToIrradDist() As Integer             'Distance, in um from the radiance to irradiance mask
    ''' <summary>
    ''' Same whole-micrometre unit as the distance, so a 3 mm iris is 3000.
    ''' </summary>
    Dim RadToIrradIris() As Integer             'Iris, in um, the radiance mask to irradiance conversion
    Dim RadToIrradTable() As Double             '300 to 780nm
    ''' <summary>
    ''' The 300 to 800 nm span at 5 nm is 101 points, with wavelength 300 + 5*j at point j. So 550
    ''' nm is point 50 and 800 nm is point 100.
    ''' </summary>
    Dim RadToIrradTable2(,) As Double           '300 to 800nm, 5nm resolution

#End Region

    Dim TriStim2Degree(,) As Double
    Dim TriStim10Degree(,) As Double
    Dim CIEIllumNames() As String
    Dim CIEIllum(,) As Double
    Dim ColorCheckerNames() As String
    Dim ColorChecker(,) As Double

    Dim barf As Double

    Dim rt() As Double
    Dim uvt(,) As Double

#End Region

    Dim LastTBTargScalar As String
    Dim LastTickTime As Long

    Dim TextBoxStore As String
    Dim TheLastTBMouseDown As String
    Dim CaretIndex As Integer

    ''' <summary>
    ''' Arrays are reference types, so a snapshot kept here must be a Clone or an element-by-element
    ''' copy. A plain assignment from sdata leaves both names on one array, and later writes show
    ''' through both.
    ''' </summary>
    Dim sdataCopy(,,) As Double

    Dim nm As Integer

    Public ESCflag As Boolean
    Dim LastTicks As Long

    Public Sub New()
        Dont = True                                 'Until Form1_Load has run
        ReDim sdata(PHY_CHAN - 1, NUM_LEVEL - 1, 2000)
        ReDim CHXYZ(PHY_CHAN - 1, NUM_LEVEL - 1, 2)
        ReDim CCL(PHY_CHAN - 1, 2)
        ReDim SCP(PHY_CHAN - 1), SCPSnapshot(PHY_CHAN - 1), SimSCP(PHY_CHAN - 1), LSQ_pwr(PHY_CHAN - 1), LIN(PHY_CHAN - 1), FWHM(PHY_CHAN - 1)
        ReDim SBCH(PHY_CHAN - 1), SBCHOrder(PHY_CHAN - 1), ChModified(PHY_CHAN - 1)
        ReDim Spectrum(2000), BaseTSP(2000), TSP(2000), Illuminant(2000), ATFCoef(2000)
        ReDim XYZ(2), xy(1), TargXYZ(2)
        FormLeft = -1                               'First run places the window itself
        SLM = 100                                   'Until a connection reads it

        TriStim2Degree = ReadDataTable("cmf2.csv", 1)
        TriStim10Degree = ReadDataTable("cmf10.csv", 1)
        CIEIllum = ReadDataTable("illuminants.csv", 0)
        CIEIllumNames = {"nm", "A", "B", "C", "D50", "D55", "D65", "D75", "none/Illuminant E"}
        ColorChecker = ReadDataTable("colorchecker.csv", 0, ColorCheckerNames)

        'Robertson's isotemperature lines: reciprocal temperature and u, v, slope
        Dim Robertson(,) As Double = ReadDataTable("robertson.csv", 0)
        ReDim rt(Robertson.GetUpperBound(0)), uvt(Robertson.GetUpperBound(0), 2)
        For i As Integer = 0 To Robertson.GetUpperBound(0)
            rt(i) = Robertson(i, 0) / 1000000.0
            uvt(i, 0) = Robertson(i, 1) : uvt(i, 1) = Robertson(i, 2) : uvt(i, 2) = Robertson(i, 3)
        Next

        'Radiance to irradiance factors of an on axis disc, E/L = pi r^2 / (r^2 + d^2), 50 to 500 mm and 1 to 10 mm iris radius
        ReDim RadToIrradDist(9), RadToIrradIris(9), RadToIrradTable(9), RadToIrradTable2(9, 9)
        For i As Integer = 0 To 9
            RadToIrradDist(i) = (i + 1) * 50000
            RadToIrradIris(i) = (i + 1) * 1000
        Next
        For i As Integer = 0 To 9
            For j As Integer = 0 To 9
                RadToIrradTable2(i, j) = Math.PI * RadToIrradIris(i) ^ 2 / (RadToIrradIris(i) ^ 2 + RadToIrradDist(j) ^ 2)
            Next
        Next
        For i As Integer = 0 To 9
            RadToIrradTable(i) = RadToIrradTable2(9, i)    'Iris fully open
        Next

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads an embedded CSV data table, header line first, from column FirstCol on.
    ''' </summary>
    Function ReadDataTable(ByVal Name As String, ByVal FirstCol As Integer, Optional ByRef Names() As String = Nothing) As Double(,)
        Dim Lines() As String
        Using R As New System.IO.StreamReader(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalroVio." & Name))
            Lines = R.ReadToEnd.Trim.Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
        Names = Lines(0).Trim.Split(","c)
        Dim Table(Lines.Length - 2, Names.Length - 1 - FirstCol) As Double
        For i As Integer = 1 To Lines.Length - 1
            Dim Fields() As String = Lines(i).Trim.Split(","c)
            For j As Integer = FirstCol To Fields.Length - 1
                Table(i - 1, j - FirstCol) = Double.Parse(Fields(j), Globalization.CultureInfo.InvariantCulture)
            Next
        Next
        Return Table
    End Function

End Class
