Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea71 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend71 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series5 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series10 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series11 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series14 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series15 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series16 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series17 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series18 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series19 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series20 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series21 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series22 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series23 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series24 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series25 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series26 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series27 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series28 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series29 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series30 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series31 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series32 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series33 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series34 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series35 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series36 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series37 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series38 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series39 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series40 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series41 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series42 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series43 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series44 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series45 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series46 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series47 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series48 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series49 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series50 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series51 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series52 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series53 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series54 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series55 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series56 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series57 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series58 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series59 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series60 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series61 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series62 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series63 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series64 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series65 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series66 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series67 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series68 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series69 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series70 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series71 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series72 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series73 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series74 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series75 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series76 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series77 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series78 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series79 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series80 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series81 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series82 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series83 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series84 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series85 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series86 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series87 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series88 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series89 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series90 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series91 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series92 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series93 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series94 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series95 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series96 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series97 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series98 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series99 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series100 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series101 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series102 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series103 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series104 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series105 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series106 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series107 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series108 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series109 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series110 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series111 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series112 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series113 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series114 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series115 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series116 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series117 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series118 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series119 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series120 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series121 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series122 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series123 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series124 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series125 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series126 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series127 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series128 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series129 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series130 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TBtPL = New System.Windows.Forms.TextBox()
        Me.TBPL = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelR = New System.Windows.Forms.Label()
        Me.TBR = New System.Windows.Forms.TextBox()
        Me.TBtR = New System.Windows.Forms.TextBox()
        Me.LabelP = New System.Windows.Forms.Label()
        Me.TBP = New System.Windows.Forms.TextBox()
        Me.TBtP = New System.Windows.Forms.TextBox()
        Me.SBLevel = New System.Windows.Forms.VScrollBar()
        Me.TBxy = New System.Windows.Forms.TextBox()
        Me.TBChroma = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TBCCT = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMBCOMPort = New System.Windows.Forms.ToolStripComboBox()
        Me.COMPortDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TriStimIs2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TriStimIs10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PhotoIsMetric = New System.Windows.Forms.ToolStripMenuItem()
        Me.PhotoIsEnglish = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.Chroma1931 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Chroma1976 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.PTYCentroid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PTYPeak = New System.Windows.Forms.ToolStripMenuItem()
        Me.PTYCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.IncludeWhitey = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.RadiantSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.IrradiantSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBWorkDist = New System.Windows.Forms.ToolStripTextBox()
        Me.IrisPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBIrisPos = New System.Windows.Forms.ToolStripTextBox()
        Me.ATFMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATFMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATFMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATFMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATFMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCluster = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBCluster = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FeedbackEnabled = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocalSpecOp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowCrap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.DemoMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpectralTargetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPEnabled = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LoadFromCSVFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlackbodyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBBBR = New System.Windows.Forms.ToolStripTextBox()
        Me.XRiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CC22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateFromCurrentOutputToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChannelReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputSpectrumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TargetSpectrumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChannelReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpecialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadSpectralCalibrationFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSpectralCalibrationToRS7ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoSpectralTrimStandardUnitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateCALDateCRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBAutoScale = New System.Windows.Forms.CheckBox()
        Me.SP = New System.IO.Ports.SerialPort(Me.components)
        Me.TBI = New System.Windows.Forms.TextBox()
        Me.NUDStartWL = New System.Windows.Forms.NumericUpDown()
        Me.NUDEndWL = New System.Windows.Forms.NumericUpDown()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CBAllChan = New System.Windows.Forms.CheckBox()
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog()
        Me.PBCIE = New System.Windows.Forms.PictureBox()
        Me.RBAbs = New System.Windows.Forms.RadioButton()
        Me.RBRel = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CMBPreset = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BStore = New System.Windows.Forms.Button()
        Me.BFit = New System.Windows.Forms.Button()
        Me.GBTargetSpectrum = New System.Windows.Forms.GroupBox()
        Me.TBRMSE = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TBTargCCT = New System.Windows.Forms.TextBox()
        Me.TBTargxy = New System.Windows.Forms.TextBox()
        Me.TBTargP = New System.Windows.Forms.TextBox()
        Me.TBTargR = New System.Windows.Forms.TextBox()
        Me.TBTargSpec = New System.Windows.Forms.TextBox()
        Me.CMBIllum = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TBTargScalar = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CBCCS = New System.Windows.Forms.CheckBox()
        Me.BFitMax = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.LTargP = New System.Windows.Forms.Label()
        Me.TBTargtP = New System.Windows.Forms.TextBox()
        Me.TBTargtR = New System.Windows.Forms.TextBox()
        Me.LTargR = New System.Windows.Forms.Label()
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog()
        Me.NUDPlotStartWL = New System.Windows.Forms.NumericUpDown()
        Me.NUDPlotEndWL = New System.Windows.Forms.NumericUpDown()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GBOutput = New System.Windows.Forms.GroupBox()
        Me.CBCon = New System.Windows.Forms.CheckBox()
        Me.CBLog = New System.Windows.Forms.CheckBox()
        Me.TBtX = New System.Windows.Forms.TextBox()
        Me.TBX = New System.Windows.Forms.TextBox()
        Me.LabelX = New System.Windows.Forms.Label()
        Me.TBtWL = New System.Windows.Forms.TextBox()
        Me.TBWavelength = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BAllOff = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TBAlarm = New System.Windows.Forms.TextBox()
        Me.TBCIExyMouseMove = New System.Windows.Forms.TextBox()
        Me.OFDSpecData = New System.Windows.Forms.OpenFileDialog()
        Me.CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMIZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZeroLeftTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZeroRightTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.InterpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoxcarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBBoxCarN = New System.Windows.Forms.ToolStripTextBox()
        Me.TMSCurScanOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.MirrorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMIFakeOneP = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMINukePointOne = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMINukePZeroOne = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OFDCCL = New System.Windows.Forms.OpenFileDialog()
        Me.GBCrap = New System.Windows.Forms.GroupBox()
        Me.TBTEC = New System.Windows.Forms.TextBox()
        Me.TBtT = New System.Windows.Forms.TextBox()
        Me.TBTemp = New System.Windows.Forms.TextBox()
        Me.TBtL = New System.Windows.Forms.TextBox()
        Me.TBFeedback = New System.Windows.Forms.TextBox()
        Me.TBtF = New System.Windows.Forms.TextBox()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.NUDStartWL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDEndWL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBCIE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBTargetSpectrum.SuspendLayout()
        CType(Me.NUDPlotStartWL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDPlotEndWL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBOutput.SuspendLayout()
        Me.CMS.SuspendLayout()
        Me.GBCrap.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        Me.Chart1.AllowDrop = True
        Me.Chart1.BackColor = System.Drawing.Color.AliceBlue
        Me.Chart1.BorderlineColor = System.Drawing.Color.DarkBlue
        Me.Chart1.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        Me.Chart1.BorderlineWidth = 2
        ChartArea71.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.All
        ChartArea71.Area3DStyle.Inclination = 5
        ChartArea71.Area3DStyle.IsClustered = True
        ChartArea71.Area3DStyle.IsRightAngleAxes = False
        ChartArea71.Area3DStyle.PointDepth = 10
        ChartArea71.AxisX.IsLabelAutoFit = False
        ChartArea71.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        ChartArea71.AxisX.LabelStyle.ForeColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisX.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisX.MajorGrid.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisX.MajorTickMark.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisX.MinorGrid.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisX.Title = "Wavelength, nm"
        ChartArea71.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea71.AxisX.TitleForeColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisY.IsLabelAutoFit = False
        ChartArea71.AxisY.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        ChartArea71.AxisY.LabelStyle.ForeColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisY.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisY.MajorGrid.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisY.MajorTickMark.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisY.MinorGrid.LineColor = System.Drawing.Color.DarkBlue
        ChartArea71.AxisY.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
        ChartArea71.AxisY.Title = "µW/cm²"
        ChartArea71.AxisY.TitleFont = New System.Drawing.Font("Arial Narrow", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea71.AxisY.TitleForeColor = System.Drawing.Color.DarkBlue
        ChartArea71.BackColor = System.Drawing.Color.LightGray
        ChartArea71.CursorX.IsUserSelectionEnabled = True
        ChartArea71.CursorX.SelectionColor = System.Drawing.Color.Turquoise
        ChartArea71.CursorY.Interval = 0.0001R
        ChartArea71.CursorY.IsUserSelectionEnabled = True
        ChartArea71.CursorY.SelectionColor = System.Drawing.Color.Turquoise
        ChartArea71.InnerPlotPosition.Auto = False
        ChartArea71.InnerPlotPosition.Height = 93.0!
        ChartArea71.InnerPlotPosition.Width = 86.4485!
        ChartArea71.InnerPlotPosition.X = 11.5!
        ChartArea71.InnerPlotPosition.Y = 1.0!
        ChartArea71.Name = "ChartArea1"
        ChartArea71.Position.Auto = False
        ChartArea71.Position.Height = 94.0!
        ChartArea71.Position.Width = 99.0!
        ChartArea71.Position.Y = 1.0!
        Me.Chart1.ChartAreas.Add(ChartArea71)
        Legend71.ForeColor = System.Drawing.Color.DarkBlue
        Legend71.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend71)
        Me.Chart1.Location = New System.Drawing.Point(291, 38)
        Me.Chart1.Name = "Chart1"
        Series1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Series1.BorderWidth = 6
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series1.Color = System.Drawing.Color.White
        Series1.IsVisibleInLegend = False
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Series2.BorderWidth = 3
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series2.Color = System.Drawing.Color.DarkBlue
        Series2.IsVisibleInLegend = False
        Series2.Legend = "Legend1"
        Series2.Name = "Series2"
        Series3.BorderWidth = 2
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.IsVisibleInLegend = False
        Series3.Legend = "Legend1"
        Series3.Name = "Series3"
        Series4.BorderWidth = 2
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series4.IsVisibleInLegend = False
        Series4.Legend = "Legend1"
        Series4.Name = "Series4"
        Series5.BorderWidth = 2
        Series5.ChartArea = "ChartArea1"
        Series5.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series5.IsVisibleInLegend = False
        Series5.Legend = "Legend1"
        Series5.Name = "Series5"
        Series6.BorderWidth = 2
        Series6.ChartArea = "ChartArea1"
        Series6.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series6.IsVisibleInLegend = False
        Series6.Legend = "Legend1"
        Series6.Name = "Series6"
        Series7.BorderWidth = 2
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series7.IsVisibleInLegend = False
        Series7.Legend = "Legend1"
        Series7.Name = "Series7"
        Series8.BorderWidth = 2
        Series8.ChartArea = "ChartArea1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series8.IsVisibleInLegend = False
        Series8.Legend = "Legend1"
        Series8.Name = "Series8"
        Series9.BorderWidth = 2
        Series9.ChartArea = "ChartArea1"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series9.IsVisibleInLegend = False
        Series9.Legend = "Legend1"
        Series9.Name = "Series9"
        Series10.BorderWidth = 2
        Series10.ChartArea = "ChartArea1"
        Series10.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series10.IsVisibleInLegend = False
        Series10.Legend = "Legend1"
        Series10.Name = "Series10"
        Series11.BorderWidth = 2
        Series11.ChartArea = "ChartArea1"
        Series11.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series11.IsVisibleInLegend = False
        Series11.Legend = "Legend1"
        Series11.Name = "Series11"
        Series12.BorderWidth = 2
        Series12.ChartArea = "ChartArea1"
        Series12.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series12.IsVisibleInLegend = False
        Series12.Legend = "Legend1"
        Series12.Name = "Series12"
        Series13.BorderWidth = 2
        Series13.ChartArea = "ChartArea1"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series13.IsVisibleInLegend = False
        Series13.Legend = "Legend1"
        Series13.Name = "Series13"
        Series14.BorderWidth = 2
        Series14.ChartArea = "ChartArea1"
        Series14.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series14.IsVisibleInLegend = False
        Series14.Legend = "Legend1"
        Series14.Name = "Series14"
        Series15.BorderWidth = 2
        Series15.ChartArea = "ChartArea1"
        Series15.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series15.IsVisibleInLegend = False
        Series15.Legend = "Legend1"
        Series15.Name = "Series15"
        Series16.BorderWidth = 2
        Series16.ChartArea = "ChartArea1"
        Series16.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series16.IsVisibleInLegend = False
        Series16.Legend = "Legend1"
        Series16.Name = "Series16"
        Series17.BorderWidth = 2
        Series17.ChartArea = "ChartArea1"
        Series17.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series17.IsVisibleInLegend = False
        Series17.Legend = "Legend1"
        Series17.Name = "Series17"
        Series18.BorderWidth = 2
        Series18.ChartArea = "ChartArea1"
        Series18.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series18.IsVisibleInLegend = False
        Series18.Legend = "Legend1"
        Series18.Name = "Series18"
        Series19.BorderWidth = 2
        Series19.ChartArea = "ChartArea1"
        Series19.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series19.IsVisibleInLegend = False
        Series19.Legend = "Legend1"
        Series19.Name = "Series19"
        Series20.BorderWidth = 2
        Series20.ChartArea = "ChartArea1"
        Series20.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series20.IsVisibleInLegend = False
        Series20.Legend = "Legend1"
        Series20.Name = "Series20"
        Series21.BorderWidth = 2
        Series21.ChartArea = "ChartArea1"
        Series21.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series21.IsVisibleInLegend = False
        Series21.Legend = "Legend1"
        Series21.Name = "Series21"
        Series22.BorderWidth = 2
        Series22.ChartArea = "ChartArea1"
        Series22.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series22.IsVisibleInLegend = False
        Series22.Legend = "Legend1"
        Series22.Name = "Series22"
        Series23.BorderWidth = 2
        Series23.ChartArea = "ChartArea1"
        Series23.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series23.IsVisibleInLegend = False
        Series23.Legend = "Legend1"
        Series23.Name = "Series23"
        Series24.BorderWidth = 2
        Series24.ChartArea = "ChartArea1"
        Series24.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series24.IsVisibleInLegend = False
        Series24.Legend = "Legend1"
        Series24.Name = "Series24"
        Series25.BorderWidth = 2
        Series25.ChartArea = "ChartArea1"
        Series25.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series25.IsVisibleInLegend = False
        Series25.Legend = "Legend1"
        Series25.Name = "Series25"
        Series26.BorderWidth = 2
        Series26.ChartArea = "ChartArea1"
        Series26.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series26.IsVisibleInLegend = False
        Series26.Legend = "Legend1"
        Series26.Name = "Series26"
        Series27.BorderWidth = 2
        Series27.ChartArea = "ChartArea1"
        Series27.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series27.IsVisibleInLegend = False
        Series27.Legend = "Legend1"
        Series27.Name = "Series27"
        Series28.BorderWidth = 2
        Series28.ChartArea = "ChartArea1"
        Series28.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series28.IsVisibleInLegend = False
        Series28.Legend = "Legend1"
        Series28.Name = "Series28"
        Series29.BorderWidth = 2
        Series29.ChartArea = "ChartArea1"
        Series29.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series29.IsVisibleInLegend = False
        Series29.Legend = "Legend1"
        Series29.Name = "Series29"
        Series30.BorderWidth = 2
        Series30.ChartArea = "ChartArea1"
        Series30.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series30.IsVisibleInLegend = False
        Series30.Legend = "Legend1"
        Series30.Name = "Series30"
        Series31.BorderWidth = 2
        Series31.ChartArea = "ChartArea1"
        Series31.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series31.IsVisibleInLegend = False
        Series31.Legend = "Legend1"
        Series31.Name = "Series31"
        Series32.BorderWidth = 2
        Series32.ChartArea = "ChartArea1"
        Series32.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series32.IsVisibleInLegend = False
        Series32.Legend = "Legend1"
        Series32.Name = "Series32"
        Series33.BorderWidth = 2
        Series33.ChartArea = "ChartArea1"
        Series33.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series33.IsVisibleInLegend = False
        Series33.Legend = "Legend1"
        Series33.Name = "Series33"
        Series34.BorderWidth = 2
        Series34.ChartArea = "ChartArea1"
        Series34.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series34.IsVisibleInLegend = False
        Series34.Legend = "Legend1"
        Series34.Name = "Series34"
        Series35.BorderWidth = 2
        Series35.ChartArea = "ChartArea1"
        Series35.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series35.IsVisibleInLegend = False
        Series35.Legend = "Legend1"
        Series35.Name = "Series35"
        Series36.BorderWidth = 2
        Series36.ChartArea = "ChartArea1"
        Series36.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series36.IsVisibleInLegend = False
        Series36.Legend = "Legend1"
        Series36.Name = "Series36"
        Series37.BorderWidth = 2
        Series37.ChartArea = "ChartArea1"
        Series37.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series37.IsVisibleInLegend = False
        Series37.Legend = "Legend1"
        Series37.Name = "Series37"
        Series38.BorderWidth = 2
        Series38.ChartArea = "ChartArea1"
        Series38.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series38.IsVisibleInLegend = False
        Series38.Legend = "Legend1"
        Series38.Name = "Series38"
        Series39.BorderWidth = 2
        Series39.ChartArea = "ChartArea1"
        Series39.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series39.IsVisibleInLegend = False
        Series39.Legend = "Legend1"
        Series39.Name = "Series39"
        Series40.BorderWidth = 2
        Series40.ChartArea = "ChartArea1"
        Series40.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series40.IsVisibleInLegend = False
        Series40.Legend = "Legend1"
        Series40.Name = "Series40"
        Series41.BorderWidth = 2
        Series41.ChartArea = "ChartArea1"
        Series41.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series41.IsVisibleInLegend = False
        Series41.Legend = "Legend1"
        Series41.Name = "Series41"
        Series42.BorderWidth = 2
        Series42.ChartArea = "ChartArea1"
        Series42.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series42.IsVisibleInLegend = False
        Series42.Legend = "Legend1"
        Series42.Name = "Series42"
        Series43.BorderWidth = 2
        Series43.ChartArea = "ChartArea1"
        Series43.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series43.IsVisibleInLegend = False
        Series43.Legend = "Legend1"
        Series43.Name = "Series43"
        Series44.BorderWidth = 2
        Series44.ChartArea = "ChartArea1"
        Series44.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series44.IsVisibleInLegend = False
        Series44.Legend = "Legend1"
        Series44.Name = "Series44"
        Series45.BorderWidth = 2
        Series45.ChartArea = "ChartArea1"
        Series45.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series45.IsVisibleInLegend = False
        Series45.Legend = "Legend1"
        Series45.Name = "Series45"
        Series46.BorderWidth = 2
        Series46.ChartArea = "ChartArea1"
        Series46.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series46.IsVisibleInLegend = False
        Series46.Legend = "Legend1"
        Series46.Name = "Series46"
        Series47.BorderWidth = 2
        Series47.ChartArea = "ChartArea1"
        Series47.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series47.IsVisibleInLegend = False
        Series47.Legend = "Legend1"
        Series47.Name = "Series47"
        Series48.BorderWidth = 2
        Series48.ChartArea = "ChartArea1"
        Series48.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series48.IsVisibleInLegend = False
        Series48.Legend = "Legend1"
        Series48.Name = "Series48"
        Series49.BorderWidth = 2
        Series49.ChartArea = "ChartArea1"
        Series49.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series49.IsVisibleInLegend = False
        Series49.Legend = "Legend1"
        Series49.Name = "Series49"
        Series50.BorderWidth = 2
        Series50.ChartArea = "ChartArea1"
        Series50.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series50.IsVisibleInLegend = False
        Series50.Legend = "Legend1"
        Series50.Name = "Series50"
        Series51.BorderWidth = 2
        Series51.ChartArea = "ChartArea1"
        Series51.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series51.IsVisibleInLegend = False
        Series51.Legend = "Legend1"
        Series51.Name = "Series51"
        Series52.BorderWidth = 2
        Series52.ChartArea = "ChartArea1"
        Series52.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series52.IsVisibleInLegend = False
        Series52.Legend = "Legend1"
        Series52.Name = "Series52"
        Series53.BorderWidth = 2
        Series53.ChartArea = "ChartArea1"
        Series53.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series53.IsVisibleInLegend = False
        Series53.Legend = "Legend1"
        Series53.Name = "Series53"
        Series54.BorderWidth = 2
        Series54.ChartArea = "ChartArea1"
        Series54.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series54.IsVisibleInLegend = False
        Series54.Legend = "Legend1"
        Series54.Name = "Series54"
        Series55.BorderWidth = 2
        Series55.ChartArea = "ChartArea1"
        Series55.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series55.IsVisibleInLegend = False
        Series55.Legend = "Legend1"
        Series55.Name = "Series55"
        Series56.BorderWidth = 2
        Series56.ChartArea = "ChartArea1"
        Series56.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series56.IsVisibleInLegend = False
        Series56.Legend = "Legend1"
        Series56.Name = "Series56"
        Series57.BorderWidth = 2
        Series57.ChartArea = "ChartArea1"
        Series57.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series57.IsVisibleInLegend = False
        Series57.Legend = "Legend1"
        Series57.Name = "Series57"
        Series58.BorderWidth = 2
        Series58.ChartArea = "ChartArea1"
        Series58.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series58.IsVisibleInLegend = False
        Series58.Legend = "Legend1"
        Series58.Name = "Series58"
        Series59.BorderWidth = 2
        Series59.ChartArea = "ChartArea1"
        Series59.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series59.IsVisibleInLegend = False
        Series59.Legend = "Legend1"
        Series59.Name = "Series59"
        Series60.BorderWidth = 2
        Series60.ChartArea = "ChartArea1"
        Series60.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series60.IsVisibleInLegend = False
        Series60.Legend = "Legend1"
        Series60.Name = "Series60"
        Series61.BorderWidth = 2
        Series61.ChartArea = "ChartArea1"
        Series61.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series61.IsVisibleInLegend = False
        Series61.Legend = "Legend1"
        Series61.Name = "Series61"
        Series62.BorderWidth = 2
        Series62.ChartArea = "ChartArea1"
        Series62.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series62.IsVisibleInLegend = False
        Series62.Legend = "Legend1"
        Series62.Name = "Series62"
        Series63.BorderWidth = 2
        Series63.ChartArea = "ChartArea1"
        Series63.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series63.IsVisibleInLegend = False
        Series63.Legend = "Legend1"
        Series63.Name = "Series63"
        Series64.BorderWidth = 2
        Series64.ChartArea = "ChartArea1"
        Series64.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series64.IsVisibleInLegend = False
        Series64.Legend = "Legend1"
        Series64.Name = "Series64"
        Series65.BorderWidth = 2
        Series65.ChartArea = "ChartArea1"
        Series65.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series65.IsVisibleInLegend = False
        Series65.Legend = "Legend1"
        Series65.Name = "Series65"
        Series66.BorderWidth = 2
        Series66.ChartArea = "ChartArea1"
        Series66.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series66.Color = System.Drawing.Color.Red
        Series66.IsVisibleInLegend = False
        Series66.Legend = "Legend1"
        Series66.Name = "Series66"
        Series67.ChartArea = "ChartArea1"
        Series67.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series67.IsVisibleInLegend = False
        Series67.Legend = "Legend1"
        Series67.Name = "Series67"
        Series68.ChartArea = "ChartArea1"
        Series68.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series68.IsVisibleInLegend = False
        Series68.Legend = "Legend1"
        Series68.Name = "Series68"
        Series69.ChartArea = "ChartArea1"
        Series69.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series69.IsVisibleInLegend = False
        Series69.Legend = "Legend1"
        Series69.Name = "Series69"
        Series70.ChartArea = "ChartArea1"
        Series70.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series70.IsVisibleInLegend = False
        Series70.Legend = "Legend1"
        Series70.Name = "Series70"
        Series71.ChartArea = "ChartArea1"
        Series71.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series71.IsVisibleInLegend = False
        Series71.Legend = "Legend1"
        Series71.Name = "Series71"
        Series72.ChartArea = "ChartArea1"
        Series72.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series72.IsVisibleInLegend = False
        Series72.Legend = "Legend1"
        Series72.Name = "Series72"
        Series73.ChartArea = "ChartArea1"
        Series73.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series73.IsVisibleInLegend = False
        Series73.Legend = "Legend1"
        Series73.Name = "Series73"
        Series74.ChartArea = "ChartArea1"
        Series74.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series74.IsVisibleInLegend = False
        Series74.Legend = "Legend1"
        Series74.Name = "Series74"
        Series75.ChartArea = "ChartArea1"
        Series75.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series75.IsVisibleInLegend = False
        Series75.Legend = "Legend1"
        Series75.Name = "Series75"
        Series76.ChartArea = "ChartArea1"
        Series76.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series76.IsVisibleInLegend = False
        Series76.Legend = "Legend1"
        Series76.Name = "Series76"
        Series77.ChartArea = "ChartArea1"
        Series77.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series77.IsVisibleInLegend = False
        Series77.Legend = "Legend1"
        Series77.Name = "Series77"
        Series78.ChartArea = "ChartArea1"
        Series78.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series78.IsVisibleInLegend = False
        Series78.Legend = "Legend1"
        Series78.Name = "Series78"
        Series79.ChartArea = "ChartArea1"
        Series79.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series79.IsVisibleInLegend = False
        Series79.Legend = "Legend1"
        Series79.Name = "Series79"
        Series80.ChartArea = "ChartArea1"
        Series80.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series80.IsVisibleInLegend = False
        Series80.Legend = "Legend1"
        Series80.Name = "Series80"
        Series81.ChartArea = "ChartArea1"
        Series81.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series81.IsVisibleInLegend = False
        Series81.Legend = "Legend1"
        Series81.Name = "Series81"
        Series82.ChartArea = "ChartArea1"
        Series82.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series82.IsVisibleInLegend = False
        Series82.Legend = "Legend1"
        Series82.Name = "Series82"
        Series83.ChartArea = "ChartArea1"
        Series83.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series83.IsVisibleInLegend = False
        Series83.Legend = "Legend1"
        Series83.Name = "Series83"
        Series84.ChartArea = "ChartArea1"
        Series84.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series84.IsVisibleInLegend = False
        Series84.Legend = "Legend1"
        Series84.Name = "Series84"
        Series85.ChartArea = "ChartArea1"
        Series85.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series85.IsVisibleInLegend = False
        Series85.Legend = "Legend1"
        Series85.Name = "Series85"
        Series86.ChartArea = "ChartArea1"
        Series86.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series86.IsVisibleInLegend = False
        Series86.Legend = "Legend1"
        Series86.Name = "Series86"
        Series87.ChartArea = "ChartArea1"
        Series87.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series87.IsVisibleInLegend = False
        Series87.Legend = "Legend1"
        Series87.Name = "Series87"
        Series88.ChartArea = "ChartArea1"
        Series88.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series88.IsVisibleInLegend = False
        Series88.Legend = "Legend1"
        Series88.Name = "Series88"
        Series89.ChartArea = "ChartArea1"
        Series89.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series89.IsVisibleInLegend = False
        Series89.Legend = "Legend1"
        Series89.Name = "Series89"
        Series90.ChartArea = "ChartArea1"
        Series90.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series90.IsVisibleInLegend = False
        Series90.Legend = "Legend1"
        Series90.Name = "Series90"
        Series91.ChartArea = "ChartArea1"
        Series91.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series91.IsVisibleInLegend = False
        Series91.Legend = "Legend1"
        Series91.Name = "Series91"
        Series92.ChartArea = "ChartArea1"
        Series92.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series92.IsVisibleInLegend = False
        Series92.Legend = "Legend1"
        Series92.Name = "Series92"
        Series93.ChartArea = "ChartArea1"
        Series93.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series93.IsVisibleInLegend = False
        Series93.Legend = "Legend1"
        Series93.Name = "Series93"
        Series94.ChartArea = "ChartArea1"
        Series94.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series94.IsVisibleInLegend = False
        Series94.Legend = "Legend1"
        Series94.Name = "Series94"
        Series95.ChartArea = "ChartArea1"
        Series95.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series95.IsVisibleInLegend = False
        Series95.Legend = "Legend1"
        Series95.Name = "Series95"
        Series96.ChartArea = "ChartArea1"
        Series96.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series96.IsVisibleInLegend = False
        Series96.Legend = "Legend1"
        Series96.Name = "Series96"
        Series97.ChartArea = "ChartArea1"
        Series97.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series97.IsVisibleInLegend = False
        Series97.Legend = "Legend1"
        Series97.Name = "Series97"
        Series98.ChartArea = "ChartArea1"
        Series98.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series98.IsVisibleInLegend = False
        Series98.Legend = "Legend1"
        Series98.Name = "Series98"
        Series99.ChartArea = "ChartArea1"
        Series99.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series99.IsVisibleInLegend = False
        Series99.Legend = "Legend1"
        Series99.Name = "Series99"
        Series100.ChartArea = "ChartArea1"
        Series100.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series100.IsVisibleInLegend = False
        Series100.Legend = "Legend1"
        Series100.Name = "Series100"
        Series101.ChartArea = "ChartArea1"
        Series101.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series101.IsVisibleInLegend = False
        Series101.Legend = "Legend1"
        Series101.Name = "Series101"
        Series102.ChartArea = "ChartArea1"
        Series102.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series102.IsVisibleInLegend = False
        Series102.Legend = "Legend1"
        Series102.Name = "Series102"
        Series103.ChartArea = "ChartArea1"
        Series103.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series103.IsVisibleInLegend = False
        Series103.Legend = "Legend1"
        Series103.Name = "Series103"
        Series104.ChartArea = "ChartArea1"
        Series104.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series104.IsVisibleInLegend = False
        Series104.Legend = "Legend1"
        Series104.Name = "Series104"
        Series105.ChartArea = "ChartArea1"
        Series105.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series105.IsVisibleInLegend = False
        Series105.Legend = "Legend1"
        Series105.Name = "Series105"
        Series106.ChartArea = "ChartArea1"
        Series106.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series106.IsVisibleInLegend = False
        Series106.Legend = "Legend1"
        Series106.Name = "Series106"
        Series107.ChartArea = "ChartArea1"
        Series107.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series107.IsVisibleInLegend = False
        Series107.Legend = "Legend1"
        Series107.Name = "Series107"
        Series108.ChartArea = "ChartArea1"
        Series108.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series108.IsVisibleInLegend = False
        Series108.Legend = "Legend1"
        Series108.Name = "Series108"
        Series109.ChartArea = "ChartArea1"
        Series109.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series109.IsVisibleInLegend = False
        Series109.Legend = "Legend1"
        Series109.Name = "Series109"
        Series110.ChartArea = "ChartArea1"
        Series110.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series110.IsVisibleInLegend = False
        Series110.Legend = "Legend1"
        Series110.Name = "Series110"
        Series111.ChartArea = "ChartArea1"
        Series111.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series111.IsVisibleInLegend = False
        Series111.Legend = "Legend1"
        Series111.Name = "Series111"
        Series112.ChartArea = "ChartArea1"
        Series112.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series112.IsVisibleInLegend = False
        Series112.Legend = "Legend1"
        Series112.Name = "Series112"
        Series113.ChartArea = "ChartArea1"
        Series113.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series113.IsVisibleInLegend = False
        Series113.Legend = "Legend1"
        Series113.Name = "Series113"
        Series114.ChartArea = "ChartArea1"
        Series114.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series114.IsVisibleInLegend = False
        Series114.Legend = "Legend1"
        Series114.Name = "Series114"
        Series115.ChartArea = "ChartArea1"
        Series115.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series115.IsVisibleInLegend = False
        Series115.Legend = "Legend1"
        Series115.Name = "Series115"
        Series116.ChartArea = "ChartArea1"
        Series116.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series116.IsVisibleInLegend = False
        Series116.Legend = "Legend1"
        Series116.Name = "Series116"
        Series117.ChartArea = "ChartArea1"
        Series117.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series117.IsVisibleInLegend = False
        Series117.Legend = "Legend1"
        Series117.Name = "Series117"
        Series118.ChartArea = "ChartArea1"
        Series118.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series118.IsVisibleInLegend = False
        Series118.Legend = "Legend1"
        Series118.Name = "Series118"
        Series119.ChartArea = "ChartArea1"
        Series119.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series119.IsVisibleInLegend = False
        Series119.Legend = "Legend1"
        Series119.Name = "Series119"
        Series120.ChartArea = "ChartArea1"
        Series120.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series120.IsVisibleInLegend = False
        Series120.Legend = "Legend1"
        Series120.Name = "Series120"
        Series121.ChartArea = "ChartArea1"
        Series121.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series121.IsVisibleInLegend = False
        Series121.Legend = "Legend1"
        Series121.Name = "Series121"
        Series122.ChartArea = "ChartArea1"
        Series122.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series122.IsVisibleInLegend = False
        Series122.Legend = "Legend1"
        Series122.Name = "Series122"
        Series123.ChartArea = "ChartArea1"
        Series123.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series123.IsVisibleInLegend = False
        Series123.Legend = "Legend1"
        Series123.Name = "Series123"
        Series124.ChartArea = "ChartArea1"
        Series124.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series124.IsVisibleInLegend = False
        Series124.Legend = "Legend1"
        Series124.Name = "Series124"
        Series125.ChartArea = "ChartArea1"
        Series125.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series125.IsVisibleInLegend = False
        Series125.Legend = "Legend1"
        Series125.Name = "Series125"
        Series126.ChartArea = "ChartArea1"
        Series126.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series126.IsVisibleInLegend = False
        Series126.Legend = "Legend1"
        Series126.Name = "Series126"
        Series127.ChartArea = "ChartArea1"
        Series127.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series127.IsVisibleInLegend = False
        Series127.Legend = "Legend1"
        Series127.Name = "Series127"
        Series128.ChartArea = "ChartArea1"
        Series128.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series128.IsVisibleInLegend = False
        Series128.Legend = "Legend1"
        Series128.Name = "Series128"
        Series129.ChartArea = "ChartArea1"
        Series129.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series129.IsVisibleInLegend = False
        Series129.Legend = "Legend1"
        Series129.Name = "Series129"
        Series130.ChartArea = "ChartArea1"
        Series130.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series130.IsVisibleInLegend = False
        Series130.Legend = "Legend1"
        Series130.Name = "Series130"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Series.Add(Series2)
        Me.Chart1.Series.Add(Series3)
        Me.Chart1.Series.Add(Series4)
        Me.Chart1.Series.Add(Series5)
        Me.Chart1.Series.Add(Series6)
        Me.Chart1.Series.Add(Series7)
        Me.Chart1.Series.Add(Series8)
        Me.Chart1.Series.Add(Series9)
        Me.Chart1.Series.Add(Series10)
        Me.Chart1.Series.Add(Series11)
        Me.Chart1.Series.Add(Series12)
        Me.Chart1.Series.Add(Series13)
        Me.Chart1.Series.Add(Series14)
        Me.Chart1.Series.Add(Series15)
        Me.Chart1.Series.Add(Series16)
        Me.Chart1.Series.Add(Series17)
        Me.Chart1.Series.Add(Series18)
        Me.Chart1.Series.Add(Series19)
        Me.Chart1.Series.Add(Series20)
        Me.Chart1.Series.Add(Series21)
        Me.Chart1.Series.Add(Series22)
        Me.Chart1.Series.Add(Series23)
        Me.Chart1.Series.Add(Series24)
        Me.Chart1.Series.Add(Series25)
        Me.Chart1.Series.Add(Series26)
        Me.Chart1.Series.Add(Series27)
        Me.Chart1.Series.Add(Series28)
        Me.Chart1.Series.Add(Series29)
        Me.Chart1.Series.Add(Series30)
        Me.Chart1.Series.Add(Series31)
        Me.Chart1.Series.Add(Series32)
        Me.Chart1.Series.Add(Series33)
        Me.Chart1.Series.Add(Series34)
        Me.Chart1.Series.Add(Series35)
        Me.Chart1.Series.Add(Series36)
        Me.Chart1.Series.Add(Series37)
        Me.Chart1.Series.Add(Series38)
        Me.Chart1.Series.Add(Series39)
        Me.Chart1.Series.Add(Series40)
        Me.Chart1.Series.Add(Series41)
        Me.Chart1.Series.Add(Series42)
        Me.Chart1.Series.Add(Series43)
        Me.Chart1.Series.Add(Series44)
        Me.Chart1.Series.Add(Series45)
        Me.Chart1.Series.Add(Series46)
        Me.Chart1.Series.Add(Series47)
        Me.Chart1.Series.Add(Series48)
        Me.Chart1.Series.Add(Series49)
        Me.Chart1.Series.Add(Series50)
        Me.Chart1.Series.Add(Series51)
        Me.Chart1.Series.Add(Series52)
        Me.Chart1.Series.Add(Series53)
        Me.Chart1.Series.Add(Series54)
        Me.Chart1.Series.Add(Series55)
        Me.Chart1.Series.Add(Series56)
        Me.Chart1.Series.Add(Series57)
        Me.Chart1.Series.Add(Series58)
        Me.Chart1.Series.Add(Series59)
        Me.Chart1.Series.Add(Series60)
        Me.Chart1.Series.Add(Series61)
        Me.Chart1.Series.Add(Series62)
        Me.Chart1.Series.Add(Series63)
        Me.Chart1.Series.Add(Series64)
        Me.Chart1.Series.Add(Series65)
        Me.Chart1.Series.Add(Series66)
        Me.Chart1.Series.Add(Series67)
        Me.Chart1.Series.Add(Series68)
        Me.Chart1.Series.Add(Series69)
        Me.Chart1.Series.Add(Series70)
        Me.Chart1.Series.Add(Series71)
        Me.Chart1.Series.Add(Series72)
        Me.Chart1.Series.Add(Series73)
        Me.Chart1.Series.Add(Series74)
        Me.Chart1.Series.Add(Series75)
        Me.Chart1.Series.Add(Series76)
        Me.Chart1.Series.Add(Series77)
        Me.Chart1.Series.Add(Series78)
        Me.Chart1.Series.Add(Series79)
        Me.Chart1.Series.Add(Series80)
        Me.Chart1.Series.Add(Series81)
        Me.Chart1.Series.Add(Series82)
        Me.Chart1.Series.Add(Series83)
        Me.Chart1.Series.Add(Series84)
        Me.Chart1.Series.Add(Series85)
        Me.Chart1.Series.Add(Series86)
        Me.Chart1.Series.Add(Series87)
        Me.Chart1.Series.Add(Series88)
        Me.Chart1.Series.Add(Series89)
        Me.Chart1.Series.Add(Series90)
        Me.Chart1.Series.Add(Series91)
        Me.Chart1.Series.Add(Series92)
        Me.Chart1.Series.Add(Series93)
        Me.Chart1.Series.Add(Series94)
        Me.Chart1.Series.Add(Series95)
        Me.Chart1.Series.Add(Series96)
        Me.Chart1.Series.Add(Series97)
        Me.Chart1.Series.Add(Series98)
        Me.Chart1.Series.Add(Series99)
        Me.Chart1.Series.Add(Series100)
        Me.Chart1.Series.Add(Series101)
        Me.Chart1.Series.Add(Series102)
        Me.Chart1.Series.Add(Series103)
        Me.Chart1.Series.Add(Series104)
        Me.Chart1.Series.Add(Series105)
        Me.Chart1.Series.Add(Series106)
        Me.Chart1.Series.Add(Series107)
        Me.Chart1.Series.Add(Series108)
        Me.Chart1.Series.Add(Series109)
        Me.Chart1.Series.Add(Series110)
        Me.Chart1.Series.Add(Series111)
        Me.Chart1.Series.Add(Series112)
        Me.Chart1.Series.Add(Series113)
        Me.Chart1.Series.Add(Series114)
        Me.Chart1.Series.Add(Series115)
        Me.Chart1.Series.Add(Series116)
        Me.Chart1.Series.Add(Series117)
        Me.Chart1.Series.Add(Series118)
        Me.Chart1.Series.Add(Series119)
        Me.Chart1.Series.Add(Series120)
        Me.Chart1.Series.Add(Series121)
        Me.Chart1.Series.Add(Series122)
        Me.Chart1.Series.Add(Series123)
        Me.Chart1.Series.Add(Series124)
        Me.Chart1.Series.Add(Series125)
        Me.Chart1.Series.Add(Series126)
        Me.Chart1.Series.Add(Series127)
        Me.Chart1.Series.Add(Series128)
        Me.Chart1.Series.Add(Series129)
        Me.Chart1.Series.Add(Series130)
        Me.Chart1.Size = New System.Drawing.Size(561, 544)
        Me.Chart1.SuppressExceptions = True
        Me.Chart1.TabIndex = 0
        Me.Chart1.Text = "Chart1"
        '
        'TBtPL
        '
        Me.TBtPL.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtPL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtPL.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtPL.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtPL.Location = New System.Drawing.Point(6, 23)
        Me.TBtPL.Name = "TBtPL"
        Me.TBtPL.ReadOnly = True
        Me.TBtPL.Size = New System.Drawing.Size(93, 22)
        Me.TBtPL.TabIndex = 1
        Me.TBtPL.Text = "Power Level"
        Me.TBtPL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBPL
        '
        Me.TBPL.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBPL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBPL.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBPL.Location = New System.Drawing.Point(102, 24)
        Me.TBPL.Name = "TBPL"
        Me.TBPL.Size = New System.Drawing.Size(76, 22)
        Me.TBPL.TabIndex = 2
        Me.TBPL.Text = "0.00"
        Me.TBPL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(176, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "%"
        '
        'LabelR
        '
        Me.LabelR.AutoSize = True
        Me.LabelR.Location = New System.Drawing.Point(176, 47)
        Me.LabelR.Name = "LabelR"
        Me.LabelR.Size = New System.Drawing.Size(66, 23)
        Me.LabelR.TabIndex = 6
        Me.LabelR.Text = "µW/cm²"
        '
        'TBR
        '
        Me.TBR.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBR.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBR.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBR.Location = New System.Drawing.Point(102, 48)
        Me.TBR.Name = "TBR"
        Me.TBR.Size = New System.Drawing.Size(76, 22)
        Me.TBR.TabIndex = 5
        Me.TBR.Text = "0.00"
        Me.TBR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBtR
        '
        Me.TBtR.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtR.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtR.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtR.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtR.Location = New System.Drawing.Point(6, 47)
        Me.TBtR.Name = "TBtR"
        Me.TBtR.ReadOnly = True
        Me.TBtR.Size = New System.Drawing.Size(93, 22)
        Me.TBtR.TabIndex = 4
        Me.TBtR.Text = "Radiance"
        Me.TBtR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelP
        '
        Me.LabelP.AutoSize = True
        Me.LabelP.Location = New System.Drawing.Point(176, 71)
        Me.LabelP.Name = "LabelP"
        Me.LabelP.Size = New System.Drawing.Size(49, 23)
        Me.LabelP.TabIndex = 9
        Me.LabelP.Text = "cd/m²"
        '
        'TBP
        '
        Me.TBP.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBP.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBP.Location = New System.Drawing.Point(102, 72)
        Me.TBP.Name = "TBP"
        Me.TBP.Size = New System.Drawing.Size(76, 22)
        Me.TBP.TabIndex = 8
        Me.TBP.Text = "0.00"
        Me.TBP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBtP
        '
        Me.TBtP.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtP.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtP.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtP.Location = New System.Drawing.Point(6, 71)
        Me.TBtP.Name = "TBtP"
        Me.TBtP.ReadOnly = True
        Me.TBtP.Size = New System.Drawing.Size(93, 22)
        Me.TBtP.TabIndex = 7
        Me.TBtP.Text = "Luminance"
        Me.TBtP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SBLevel
        '
        Me.SBLevel.Location = New System.Drawing.Point(270, 37)
        Me.SBLevel.Maximum = 1000
        Me.SBLevel.Name = "SBLevel"
        Me.SBLevel.Size = New System.Drawing.Size(22, 480)
        Me.SBLevel.TabIndex = 10
        '
        'TBxy
        '
        Me.TBxy.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBxy.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBxy.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBxy.Location = New System.Drawing.Point(102, 120)
        Me.TBxy.Name = "TBxy"
        Me.TBxy.Size = New System.Drawing.Size(96, 22)
        Me.TBxy.TabIndex = 12
        Me.TBxy.Text = "0.000,0.000"
        Me.TBxy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBChroma
        '
        Me.TBChroma.BackColor = System.Drawing.Color.AliceBlue
        Me.TBChroma.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBChroma.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBChroma.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBChroma.Location = New System.Drawing.Point(6, 119)
        Me.TBChroma.Name = "TBChroma"
        Me.TBChroma.ReadOnly = True
        Me.TBChroma.Size = New System.Drawing.Size(93, 22)
        Me.TBChroma.TabIndex = 11
        Me.TBChroma.Text = "CIE 1931 x,y"
        Me.TBChroma.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(176, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 23)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "K"
        '
        'TBCCT
        '
        Me.TBCCT.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBCCT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBCCT.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBCCT.Location = New System.Drawing.Point(102, 96)
        Me.TBCCT.Name = "TBCCT"
        Me.TBCCT.Size = New System.Drawing.Size(76, 22)
        Me.TBCCT.TabIndex = 14
        Me.TBCCT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.AliceBlue
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox2.ForeColor = System.Drawing.Color.DarkBlue
        Me.TextBox2.Location = New System.Drawing.Point(6, 95)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(93, 22)
        Me.TextBox2.TabIndex = 13
        Me.TextBox2.Text = "CCT"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.SpectralTargetToolStripMenuItem, Me.ChannelReport, Me.SpecialToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(862, 28)
        Me.MenuStrip1.TabIndex = 16
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMBCOMPort, Me.COMPortDisconnect, Me.ToolStripSeparator2, Me.TriStimIs2, Me.TriStimIs10, Me.ToolStripSeparator4, Me.PhotoIsMetric, Me.PhotoIsEnglish, Me.ToolStripSeparator14, Me.Chroma1931, Me.Chroma1976, Me.ToolStripSeparator7, Me.PTYCentroid, Me.PTYPeak, Me.PTYCenter, Me.ToolStripSeparator5, Me.IncludeWhitey, Me.ToolStripSeparator6, Me.RadiantSource, Me.IrradiantSource, Me.IrisPos, Me.ATFMenu, Me.TSCluster, Me.ToolStripSeparator3, Me.FeedbackEnabled, Me.LocalSpecOp, Me.ShowCrap, Me.ToolStripSeparator9, Me.DemoMode})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(69, 24)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'CMBCOMPort
        '
        Me.CMBCOMPort.BackColor = System.Drawing.Color.PaleTurquoise
        Me.CMBCOMPort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBCOMPort.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.CMBCOMPort.ForeColor = System.Drawing.Color.DarkBlue
        Me.CMBCOMPort.Name = "CMBCOMPort"
        Me.CMBCOMPort.Size = New System.Drawing.Size(160, 28)
        Me.CMBCOMPort.Text = "Select COM Port"
        '
        'COMPortDisconnect
        '
        Me.COMPortDisconnect.BackColor = System.Drawing.Color.AliceBlue
        Me.COMPortDisconnect.ForeColor = System.Drawing.Color.DarkBlue
        Me.COMPortDisconnect.Name = "COMPortDisconnect"
        Me.COMPortDisconnect.Size = New System.Drawing.Size(302, 24)
        Me.COMPortDisconnect.Text = "Disconnect From COM Port"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolStripSeparator2.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(299, 6)
        '
        'TriStimIs2
        '
        Me.TriStimIs2.BackColor = System.Drawing.Color.AliceBlue
        Me.TriStimIs2.Checked = True
        Me.TriStimIs2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TriStimIs2.ForeColor = System.Drawing.Color.DarkBlue
        Me.TriStimIs2.Name = "TriStimIs2"
        Me.TriStimIs2.Size = New System.Drawing.Size(302, 24)
        Me.TriStimIs2.Text = "Tristimulus is 2° Standard Observer"
        '
        'TriStimIs10
        '
        Me.TriStimIs10.BackColor = System.Drawing.Color.AliceBlue
        Me.TriStimIs10.ForeColor = System.Drawing.Color.DarkBlue
        Me.TriStimIs10.Name = "TriStimIs10"
        Me.TriStimIs10.Size = New System.Drawing.Size(302, 24)
        Me.TriStimIs10.Text = "Tristimulus is 10° Standard Observer"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(299, 6)
        '
        'PhotoIsMetric
        '
        Me.PhotoIsMetric.BackColor = System.Drawing.Color.AliceBlue
        Me.PhotoIsMetric.Checked = True
        Me.PhotoIsMetric.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PhotoIsMetric.ForeColor = System.Drawing.Color.DarkBlue
        Me.PhotoIsMetric.Name = "PhotoIsMetric"
        Me.PhotoIsMetric.Size = New System.Drawing.Size(302, 24)
        Me.PhotoIsMetric.Text = "SI Photometric Units (lm/m², cd/m²)"
        '
        'PhotoIsEnglish
        '
        Me.PhotoIsEnglish.BackColor = System.Drawing.Color.AliceBlue
        Me.PhotoIsEnglish.ForeColor = System.Drawing.Color.DarkBlue
        Me.PhotoIsEnglish.Name = "PhotoIsEnglish"
        Me.PhotoIsEnglish.Size = New System.Drawing.Size(302, 24)
        Me.PhotoIsEnglish.Text = "US Photometric Units (fc, fL)"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolStripSeparator14.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(299, 6)
        '
        'Chroma1931
        '
        Me.Chroma1931.BackColor = System.Drawing.Color.AliceBlue
        Me.Chroma1931.Checked = True
        Me.Chroma1931.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chroma1931.ForeColor = System.Drawing.Color.DarkBlue
        Me.Chroma1931.Name = "Chroma1931"
        Me.Chroma1931.Size = New System.Drawing.Size(302, 24)
        Me.Chroma1931.Text = "CIE 1931 x,y"
        '
        'Chroma1976
        '
        Me.Chroma1976.BackColor = System.Drawing.Color.AliceBlue
        Me.Chroma1976.ForeColor = System.Drawing.Color.DarkBlue
        Me.Chroma1976.Name = "Chroma1976"
        Me.Chroma1976.Size = New System.Drawing.Size(302, 24)
        Me.Chroma1976.Text = "CIE 1976 u',v'"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolStripSeparator7.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(299, 6)
        '
        'PTYCentroid
        '
        Me.PTYCentroid.BackColor = System.Drawing.Color.AliceBlue
        Me.PTYCentroid.ForeColor = System.Drawing.Color.DarkBlue
        Me.PTYCentroid.Name = "PTYCentroid"
        Me.PTYCentroid.Size = New System.Drawing.Size(302, 24)
        Me.PTYCentroid.Text = "Peak Type: Centroid"
        '
        'PTYPeak
        '
        Me.PTYPeak.BackColor = System.Drawing.Color.AliceBlue
        Me.PTYPeak.ForeColor = System.Drawing.Color.DarkBlue
        Me.PTYPeak.Name = "PTYPeak"
        Me.PTYPeak.Size = New System.Drawing.Size(302, 24)
        Me.PTYPeak.Text = "Peak Type: Parabolic Peak"
        '
        'PTYCenter
        '
        Me.PTYCenter.BackColor = System.Drawing.Color.AliceBlue
        Me.PTYCenter.ForeColor = System.Drawing.Color.DarkBlue
        Me.PTYCenter.Name = "PTYCenter"
        Me.PTYCenter.Size = New System.Drawing.Size(302, 24)
        Me.PTYCenter.Text = "Peak Type: Center"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolStripSeparator5.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(299, 6)
        '
        'IncludeWhitey
        '
        Me.IncludeWhitey.BackColor = System.Drawing.Color.AliceBlue
        Me.IncludeWhitey.Checked = True
        Me.IncludeWhitey.CheckOnClick = True
        Me.IncludeWhitey.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeWhitey.ForeColor = System.Drawing.Color.DarkBlue
        Me.IncludeWhitey.Name = "IncludeWhitey"
        Me.IncludeWhitey.Size = New System.Drawing.Size(302, 24)
        Me.IncludeWhitey.Text = "Include White Channels in Spectral Fit"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolStripSeparator6.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(299, 6)
        '
        'RadiantSource
        '
        Me.RadiantSource.BackColor = System.Drawing.Color.AliceBlue
        Me.RadiantSource.Checked = True
        Me.RadiantSource.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RadiantSource.Enabled = False
        Me.RadiantSource.ForeColor = System.Drawing.Color.DarkBlue
        Me.RadiantSource.Name = "RadiantSource"
        Me.RadiantSource.Size = New System.Drawing.Size(302, 24)
        Me.RadiantSource.Text = "Radiant Source"
        '
        'IrradiantSource
        '
        Me.IrradiantSource.BackColor = System.Drawing.Color.AliceBlue
        Me.IrradiantSource.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBWorkDist})
        Me.IrradiantSource.Enabled = False
        Me.IrradiantSource.ForeColor = System.Drawing.Color.DarkBlue
        Me.IrradiantSource.Name = "IrradiantSource"
        Me.IrradiantSource.Size = New System.Drawing.Size(302, 24)
        Me.IrradiantSource.Text = "Irradiant Source At Working Distance"
        '
        'TBWorkDist
        '
        Me.TBWorkDist.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBWorkDist.Enabled = False
        Me.TBWorkDist.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBWorkDist.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBWorkDist.Name = "TBWorkDist"
        Me.TBWorkDist.Size = New System.Drawing.Size(100, 26)
        Me.TBWorkDist.Text = "300mm"
        '
        'IrisPos
        '
        Me.IrisPos.BackColor = System.Drawing.Color.AliceBlue
        Me.IrisPos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBIrisPos})
        Me.IrisPos.ForeColor = System.Drawing.Color.DarkBlue
        Me.IrisPos.Name = "IrisPos"
        Me.IrisPos.Size = New System.Drawing.Size(302, 24)
        Me.IrisPos.Text = "Iris Position"
        '
        'TBIrisPos
        '
        Me.TBIrisPos.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBIrisPos.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBIrisPos.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBIrisPos.Name = "TBIrisPos"
        Me.TBIrisPos.Size = New System.Drawing.Size(100, 26)
        Me.TBIrisPos.Text = "0%"
        '
        'ATFMenu
        '
        Me.ATFMenu.BackColor = System.Drawing.Color.AliceBlue
        Me.ATFMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ATFMenuItem1, Me.ATFMenuItem2, Me.ATFMenuItem3, Me.ATFMenuItem4})
        Me.ATFMenu.ForeColor = System.Drawing.Color.DarkBlue
        Me.ATFMenu.Name = "ATFMenu"
        Me.ATFMenu.Size = New System.Drawing.Size(302, 24)
        Me.ATFMenu.Text = "Accessory Transfer Function (ATF)"
        '
        'ATFMenuItem1
        '
        Me.ATFMenuItem1.BackColor = System.Drawing.Color.AliceBlue
        Me.ATFMenuItem1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ATFMenuItem1.Name = "ATFMenuItem1"
        Me.ATFMenuItem1.Size = New System.Drawing.Size(85, 24)
        Me.ATFMenuItem1.Text = "1"
        '
        'ATFMenuItem2
        '
        Me.ATFMenuItem2.BackColor = System.Drawing.Color.AliceBlue
        Me.ATFMenuItem2.ForeColor = System.Drawing.Color.DarkBlue
        Me.ATFMenuItem2.Name = "ATFMenuItem2"
        Me.ATFMenuItem2.Size = New System.Drawing.Size(85, 24)
        Me.ATFMenuItem2.Text = "2"
        '
        'ATFMenuItem3
        '
        Me.ATFMenuItem3.BackColor = System.Drawing.Color.AliceBlue
        Me.ATFMenuItem3.ForeColor = System.Drawing.Color.DarkBlue
        Me.ATFMenuItem3.Name = "ATFMenuItem3"
        Me.ATFMenuItem3.Size = New System.Drawing.Size(85, 24)
        Me.ATFMenuItem3.Text = "3"
        '
        'ATFMenuItem4
        '
        Me.ATFMenuItem4.BackColor = System.Drawing.Color.AliceBlue
        Me.ATFMenuItem4.ForeColor = System.Drawing.Color.DarkBlue
        Me.ATFMenuItem4.Name = "ATFMenuItem4"
        Me.ATFMenuItem4.Size = New System.Drawing.Size(85, 24)
        Me.ATFMenuItem4.Text = "4"
        '
        'TSCluster
        '
        Me.TSCluster.BackColor = System.Drawing.Color.AliceBlue
        Me.TSCluster.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBCluster})
        Me.TSCluster.Enabled = False
        Me.TSCluster.ForeColor = System.Drawing.Color.DarkBlue
        Me.TSCluster.Name = "TSCluster"
        Me.TSCluster.Size = New System.Drawing.Size(302, 24)
        Me.TSCluster.Text = "Cluster Selection"
        '
        'TBCluster
        '
        Me.TBCluster.BackColor = System.Drawing.Color.AliceBlue
        Me.TBCluster.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBCluster.Name = "TBCluster"
        Me.TBCluster.Size = New System.Drawing.Size(75, 23)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolStripSeparator3.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(299, 6)
        '
        'FeedbackEnabled
        '
        Me.FeedbackEnabled.BackColor = System.Drawing.Color.AliceBlue
        Me.FeedbackEnabled.ForeColor = System.Drawing.Color.DarkBlue
        Me.FeedbackEnabled.Name = "FeedbackEnabled"
        Me.FeedbackEnabled.Size = New System.Drawing.Size(302, 24)
        Me.FeedbackEnabled.Text = "Enable Optical Feedback"
        '
        'LocalSpecOp
        '
        Me.LocalSpecOp.BackColor = System.Drawing.Color.AliceBlue
        Me.LocalSpecOp.Checked = True
        Me.LocalSpecOp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LocalSpecOp.ForeColor = System.Drawing.Color.DarkBlue
        Me.LocalSpecOp.Name = "LocalSpecOp"
        Me.LocalSpecOp.Size = New System.Drawing.Size(302, 24)
        Me.LocalSpecOp.Text = "Perform Spectral Operations Locally"
        '
        'ShowCrap
        '
        Me.ShowCrap.BackColor = System.Drawing.Color.AliceBlue
        Me.ShowCrap.ForeColor = System.Drawing.Color.DarkBlue
        Me.ShowCrap.Name = "ShowCrap"
        Me.ShowCrap.Size = New System.Drawing.Size(302, 24)
        Me.ShowCrap.Text = "Show Machine State"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(299, 6)
        '
        'DemoMode
        '
        Me.DemoMode.BackColor = System.Drawing.Color.AliceBlue
        Me.DemoMode.ForeColor = System.Drawing.Color.DarkBlue
        Me.DemoMode.Name = "DemoMode"
        Me.DemoMode.Size = New System.Drawing.Size(302, 24)
        Me.DemoMode.Text = "Demo Mode (ESC To Stop)"
        '
        'SpectralTargetToolStripMenuItem
        '
        Me.SpectralTargetToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSPEnabled, Me.ToolStripSeparator1, Me.LoadFromCSVFileToolStripMenuItem, Me.BlackbodyToolStripMenuItem, Me.XRiteToolStripMenuItem, Me.CreateFromCurrentOutputToolStripMenuItem})
        Me.SpectralTargetToolStripMenuItem.Name = "SpectralTargetToolStripMenuItem"
        Me.SpectralTargetToolStripMenuItem.Size = New System.Drawing.Size(119, 24)
        Me.SpectralTargetToolStripMenuItem.Text = "Target Spectrum"
        '
        'TSPEnabled
        '
        Me.TSPEnabled.BackColor = System.Drawing.Color.AliceBlue
        Me.TSPEnabled.CheckOnClick = True
        Me.TSPEnabled.ForeColor = System.Drawing.Color.DarkBlue
        Me.TSPEnabled.Name = "TSPEnabled"
        Me.TSPEnabled.Size = New System.Drawing.Size(285, 24)
        Me.TSPEnabled.Text = "Is Visible"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(282, 6)
        '
        'LoadFromCSVFileToolStripMenuItem
        '
        Me.LoadFromCSVFileToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.LoadFromCSVFileToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.LoadFromCSVFileToolStripMenuItem.Name = "LoadFromCSVFileToolStripMenuItem"
        Me.LoadFromCSVFileToolStripMenuItem.Size = New System.Drawing.Size(285, 24)
        Me.LoadFromCSVFileToolStripMenuItem.Text = "Load From .CSV File"
        '
        'BlackbodyToolStripMenuItem
        '
        Me.BlackbodyToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.BlackbodyToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBBBR})
        Me.BlackbodyToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.BlackbodyToolStripMenuItem.Name = "BlackbodyToolStripMenuItem"
        Me.BlackbodyToolStripMenuItem.Size = New System.Drawing.Size(285, 24)
        Me.BlackbodyToolStripMenuItem.Text = "Blackbody Radiator"
        '
        'TBBBR
        '
        Me.TBBBR.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBBBR.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBBBR.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBBBR.Name = "TBBBR"
        Me.TBBBR.Size = New System.Drawing.Size(100, 26)
        Me.TBBBR.Text = "Enter CCT"
        '
        'XRiteToolStripMenuItem
        '
        Me.XRiteToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.XRiteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CC0, Me.CC1, Me.CC2, Me.CC3, Me.CC4, Me.CC5, Me.CC6, Me.CC7, Me.CC8, Me.CC9, Me.CC10, Me.CC11, Me.CC12, Me.CC13, Me.CC14, Me.CC15, Me.CC16, Me.CC17, Me.CC18, Me.CC19, Me.CC20, Me.CC21, Me.CC22})
        Me.XRiteToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.XRiteToolStripMenuItem.Name = "XRiteToolStripMenuItem"
        Me.XRiteToolStripMenuItem.Size = New System.Drawing.Size(285, 24)
        Me.XRiteToolStripMenuItem.Text = "X-Rite® MacBeth® ColorChecker®"
        '
        'CC0
        '
        Me.CC0.BackColor = System.Drawing.Color.AliceBlue
        Me.CC0.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC0.Name = "CC0"
        Me.CC0.Size = New System.Drawing.Size(166, 24)
        Me.CC0.Text = "Dark Skin"
        '
        'CC1
        '
        Me.CC1.BackColor = System.Drawing.Color.AliceBlue
        Me.CC1.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC1.Name = "CC1"
        Me.CC1.Size = New System.Drawing.Size(166, 24)
        Me.CC1.Text = "Light Skin"
        '
        'CC2
        '
        Me.CC2.BackColor = System.Drawing.Color.AliceBlue
        Me.CC2.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC2.Name = "CC2"
        Me.CC2.Size = New System.Drawing.Size(166, 24)
        Me.CC2.Text = "Blue Sky"
        '
        'CC3
        '
        Me.CC3.BackColor = System.Drawing.Color.AliceBlue
        Me.CC3.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC3.Name = "CC3"
        Me.CC3.Size = New System.Drawing.Size(166, 24)
        Me.CC3.Text = "Foliage"
        '
        'CC4
        '
        Me.CC4.BackColor = System.Drawing.Color.AliceBlue
        Me.CC4.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC4.Name = "CC4"
        Me.CC4.Size = New System.Drawing.Size(166, 24)
        Me.CC4.Text = "Blue Flower"
        '
        'CC5
        '
        Me.CC5.BackColor = System.Drawing.Color.AliceBlue
        Me.CC5.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC5.Name = "CC5"
        Me.CC5.Size = New System.Drawing.Size(166, 24)
        Me.CC5.Text = "Bluish Green"
        '
        'CC6
        '
        Me.CC6.BackColor = System.Drawing.Color.AliceBlue
        Me.CC6.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC6.Name = "CC6"
        Me.CC6.Size = New System.Drawing.Size(166, 24)
        Me.CC6.Text = "Orange"
        '
        'CC7
        '
        Me.CC7.BackColor = System.Drawing.Color.AliceBlue
        Me.CC7.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC7.Name = "CC7"
        Me.CC7.Size = New System.Drawing.Size(166, 24)
        Me.CC7.Text = "Purplish Blue"
        '
        'CC8
        '
        Me.CC8.BackColor = System.Drawing.Color.AliceBlue
        Me.CC8.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC8.Name = "CC8"
        Me.CC8.Size = New System.Drawing.Size(166, 24)
        Me.CC8.Text = "Moderate Red"
        '
        'CC9
        '
        Me.CC9.BackColor = System.Drawing.Color.AliceBlue
        Me.CC9.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC9.Name = "CC9"
        Me.CC9.Size = New System.Drawing.Size(166, 24)
        Me.CC9.Text = "Purple"
        '
        'CC10
        '
        Me.CC10.BackColor = System.Drawing.Color.AliceBlue
        Me.CC10.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC10.Name = "CC10"
        Me.CC10.Size = New System.Drawing.Size(166, 24)
        Me.CC10.Text = "Yellow Green"
        '
        'CC11
        '
        Me.CC11.BackColor = System.Drawing.Color.AliceBlue
        Me.CC11.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC11.Name = "CC11"
        Me.CC11.Size = New System.Drawing.Size(166, 24)
        Me.CC11.Text = "Orange Yellow"
        '
        'CC12
        '
        Me.CC12.BackColor = System.Drawing.Color.AliceBlue
        Me.CC12.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC12.Name = "CC12"
        Me.CC12.Size = New System.Drawing.Size(166, 24)
        Me.CC12.Text = "Blue"
        '
        'CC13
        '
        Me.CC13.BackColor = System.Drawing.Color.AliceBlue
        Me.CC13.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC13.Name = "CC13"
        Me.CC13.Size = New System.Drawing.Size(166, 24)
        Me.CC13.Text = "Green"
        '
        'CC14
        '
        Me.CC14.BackColor = System.Drawing.Color.AliceBlue
        Me.CC14.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC14.Name = "CC14"
        Me.CC14.Size = New System.Drawing.Size(166, 24)
        Me.CC14.Text = "Red"
        '
        'CC15
        '
        Me.CC15.BackColor = System.Drawing.Color.AliceBlue
        Me.CC15.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC15.Name = "CC15"
        Me.CC15.Size = New System.Drawing.Size(166, 24)
        Me.CC15.Text = "Yellow"
        '
        'CC16
        '
        Me.CC16.BackColor = System.Drawing.Color.AliceBlue
        Me.CC16.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC16.Name = "CC16"
        Me.CC16.Size = New System.Drawing.Size(166, 24)
        Me.CC16.Text = "Magneta"
        '
        'CC17
        '
        Me.CC17.BackColor = System.Drawing.Color.AliceBlue
        Me.CC17.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC17.Name = "CC17"
        Me.CC17.Size = New System.Drawing.Size(166, 24)
        Me.CC17.Text = "Cyan"
        '
        'CC18
        '
        Me.CC18.BackColor = System.Drawing.Color.AliceBlue
        Me.CC18.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC18.Name = "CC18"
        Me.CC18.Size = New System.Drawing.Size(166, 24)
        Me.CC18.Text = "White"
        '
        'CC19
        '
        Me.CC19.BackColor = System.Drawing.Color.AliceBlue
        Me.CC19.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC19.Name = "CC19"
        Me.CC19.Size = New System.Drawing.Size(166, 24)
        Me.CC19.Text = "Neutral 0.8"
        '
        'CC20
        '
        Me.CC20.BackColor = System.Drawing.Color.AliceBlue
        Me.CC20.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC20.Name = "CC20"
        Me.CC20.Size = New System.Drawing.Size(166, 24)
        Me.CC20.Text = "Neutral 0.65"
        '
        'CC21
        '
        Me.CC21.BackColor = System.Drawing.Color.AliceBlue
        Me.CC21.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC21.Name = "CC21"
        Me.CC21.Size = New System.Drawing.Size(166, 24)
        Me.CC21.Text = "Neutral 0.5"
        '
        'CC22
        '
        Me.CC22.BackColor = System.Drawing.Color.AliceBlue
        Me.CC22.ForeColor = System.Drawing.Color.DarkBlue
        Me.CC22.Name = "CC22"
        Me.CC22.Size = New System.Drawing.Size(166, 24)
        Me.CC22.Text = "Neutral 0.35"
        '
        'CreateFromCurrentOutputToolStripMenuItem
        '
        Me.CreateFromCurrentOutputToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.CreateFromCurrentOutputToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.CreateFromCurrentOutputToolStripMenuItem.Name = "CreateFromCurrentOutputToolStripMenuItem"
        Me.CreateFromCurrentOutputToolStripMenuItem.Size = New System.Drawing.Size(285, 24)
        Me.CreateFromCurrentOutputToolStripMenuItem.Text = "Create From Current Output"
        '
        'ChannelReport
        '
        Me.ChannelReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OutputSpectrumToolStripMenuItem, Me.TargetSpectrumToolStripMenuItem, Me.ChannelReportToolStripMenuItem})
        Me.ChannelReport.Name = "ChannelReport"
        Me.ChannelReport.Size = New System.Drawing.Size(60, 24)
        Me.ChannelReport.Text = "Export"
        '
        'OutputSpectrumToolStripMenuItem
        '
        Me.OutputSpectrumToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.OutputSpectrumToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.OutputSpectrumToolStripMenuItem.Name = "OutputSpectrumToolStripMenuItem"
        Me.OutputSpectrumToolStripMenuItem.Size = New System.Drawing.Size(177, 24)
        Me.OutputSpectrumToolStripMenuItem.Text = "Output Spectrum"
        '
        'TargetSpectrumToolStripMenuItem
        '
        Me.TargetSpectrumToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.TargetSpectrumToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.TargetSpectrumToolStripMenuItem.Name = "TargetSpectrumToolStripMenuItem"
        Me.TargetSpectrumToolStripMenuItem.Size = New System.Drawing.Size(177, 24)
        Me.TargetSpectrumToolStripMenuItem.Text = "Target Spectrum"
        '
        'ChannelReportToolStripMenuItem
        '
        Me.ChannelReportToolStripMenuItem.BackColor = System.Drawing.Color.AliceBlue
        Me.ChannelReportToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.ChannelReportToolStripMenuItem.Name = "ChannelReportToolStripMenuItem"
        Me.ChannelReportToolStripMenuItem.Size = New System.Drawing.Size(177, 24)
        Me.ChannelReportToolStripMenuItem.Text = "Channel Report"
        '
        'SpecialToolStripMenuItem
        '
        Me.SpecialToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadSpectralCalibrationFileToolStripMenuItem, Me.SaveSpectralCalibrationToRS7ToolStripMenuItem, Me.ToolStripSeparator13, Me.AutoSpectralTrimStandardUnitToolStripMenuItem, Me.ToolStripMenuItem1, Me.CreateCALDateCRCToolStripMenuItem})
        Me.SpecialToolStripMenuItem.Name = "SpecialToolStripMenuItem"
        Me.SpecialToolStripMenuItem.Size = New System.Drawing.Size(66, 24)
        Me.SpecialToolStripMenuItem.Text = "Special"
        Me.SpecialToolStripMenuItem.Visible = False
        '
        'LoadSpectralCalibrationFileToolStripMenuItem
        '
        Me.LoadSpectralCalibrationFileToolStripMenuItem.Name = "LoadSpectralCalibrationFileToolStripMenuItem"
        Me.LoadSpectralCalibrationFileToolStripMenuItem.Size = New System.Drawing.Size(283, 24)
        Me.LoadSpectralCalibrationFileToolStripMenuItem.Text = "Load Spectral Calibration File"
        '
        'SaveSpectralCalibrationToRS7ToolStripMenuItem
        '
        Me.SaveSpectralCalibrationToRS7ToolStripMenuItem.Name = "SaveSpectralCalibrationToRS7ToolStripMenuItem"
        Me.SaveSpectralCalibrationToRS7ToolStripMenuItem.Size = New System.Drawing.Size(283, 24)
        Me.SaveSpectralCalibrationToRS7ToolStripMenuItem.Text = "Save Spectral Calibration to RS-7"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(280, 6)
        '
        'AutoSpectralTrimStandardUnitToolStripMenuItem
        '
        Me.AutoSpectralTrimStandardUnitToolStripMenuItem.Enabled = False
        Me.AutoSpectralTrimStandardUnitToolStripMenuItem.Name = "AutoSpectralTrimStandardUnitToolStripMenuItem"
        Me.AutoSpectralTrimStandardUnitToolStripMenuItem.Size = New System.Drawing.Size(283, 24)
        Me.AutoSpectralTrimStandardUnitToolStripMenuItem.Text = "Auto-Spectral-Trim (Standard Unit)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(283, 24)
        Me.ToolStripMenuItem1.Text = "Save Spectral Calibration .BIN File"
        '
        'CreateCALDateCRCToolStripMenuItem
        '
        Me.CreateCALDateCRCToolStripMenuItem.Name = "CreateCALDateCRCToolStripMenuItem"
        Me.CreateCALDateCRCToolStripMenuItem.Size = New System.Drawing.Size(283, 24)
        Me.CreateCALDateCRCToolStripMenuItem.Text = "Set CAL Date && CRC32"
        '
        'CBAutoScale
        '
        Me.CBAutoScale.AutoSize = True
        Me.CBAutoScale.Checked = True
        Me.CBAutoScale.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBAutoScale.FlatAppearance.CheckedBackColor = System.Drawing.Color.PaleTurquoise
        Me.CBAutoScale.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBAutoScale.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBAutoScale.Location = New System.Drawing.Point(383, 554)
        Me.CBAutoScale.Name = "CBAutoScale"
        Me.CBAutoScale.Size = New System.Drawing.Size(69, 20)
        Me.CBAutoScale.TabIndex = 17
        Me.CBAutoScale.Text = "Autoscale"
        Me.CBAutoScale.UseVisualStyleBackColor = True
        Me.CBAutoScale.Visible = False
        '
        'SP
        '
        Me.SP.ReadBufferSize = 16384
        '
        'TBI
        '
        Me.TBI.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBI.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBI.Location = New System.Drawing.Point(291, 3)
        Me.TBI.Name = "TBI"
        Me.TBI.Size = New System.Drawing.Size(561, 29)
        Me.TBI.TabIndex = 21
        Me.TBI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NUDStartWL
        '
        Me.NUDStartWL.BackColor = System.Drawing.Color.PaleTurquoise
        Me.NUDStartWL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NUDStartWL.ForeColor = System.Drawing.Color.DarkBlue
        Me.NUDStartWL.Location = New System.Drawing.Point(85, 261)
        Me.NUDStartWL.Maximum = New Decimal(New Integer() {1100, 0, 0, 0})
        Me.NUDStartWL.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NUDStartWL.Name = "NUDStartWL"
        Me.NUDStartWL.Size = New System.Drawing.Size(52, 29)
        Me.NUDStartWL.TabIndex = 22
        Me.NUDStartWL.Value = New Decimal(New Integer() {380, 0, 0, 0})
        '
        'NUDEndWL
        '
        Me.NUDEndWL.BackColor = System.Drawing.Color.PaleTurquoise
        Me.NUDEndWL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NUDEndWL.ForeColor = System.Drawing.Color.DarkBlue
        Me.NUDEndWL.Location = New System.Drawing.Point(163, 261)
        Me.NUDEndWL.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.NUDEndWL.Minimum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.NUDEndWL.Name = "NUDEndWL"
        Me.NUDEndWL.Size = New System.Drawing.Size(59, 29)
        Me.NUDEndWL.TabIndex = 23
        Me.NUDEndWL.Value = New Decimal(New Integer() {830, 0, 0, 0})
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.AliceBlue
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.TextBox1.Location = New System.Drawing.Point(4, 261)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(75, 22)
        Me.TextBox1.TabIndex = 24
        Me.TextBox1.Text = "WL Range"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label4.Location = New System.Drawing.Point(140, 261)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 23)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "to"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label5.Location = New System.Drawing.Point(224, 261)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 23)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "nm"
        '
        'CBAllChan
        '
        Me.CBAllChan.AutoSize = True
        Me.CBAllChan.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CBAllChan.Checked = True
        Me.CBAllChan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBAllChan.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.CBAllChan.FlatAppearance.BorderSize = 10
        Me.CBAllChan.FlatAppearance.CheckedBackColor = System.Drawing.Color.PaleTurquoise
        Me.CBAllChan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBAllChan.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBAllChan.Location = New System.Drawing.Point(296, 486)
        Me.CBAllChan.Name = "CBAllChan"
        Me.CBAllChan.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CBAllChan.Size = New System.Drawing.Size(38, 52)
        Me.CBAllChan.TabIndex = 28
        Me.CBAllChan.Text = "All" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Chan"
        Me.CBAllChan.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CBAllChan.UseVisualStyleBackColor = True
        '
        'SFD1
        '
        Me.SFD1.DefaultExt = "csv"
        Me.SFD1.Filter = ".CSV Files|*.csv|All Files|*.*"
        '
        'PBCIE
        '
        Me.PBCIE.InitialImage = Nothing
        Me.PBCIE.Location = New System.Drawing.Point(4, 333)
        Me.PBCIE.Name = "PBCIE"
        Me.PBCIE.Size = New System.Drawing.Size(263, 263)
        Me.PBCIE.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBCIE.TabIndex = 20
        Me.PBCIE.TabStop = False
        '
        'RBAbs
        '
        Me.RBAbs.AutoSize = True
        Me.RBAbs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RBAbs.Location = New System.Drawing.Point(235, 761)
        Me.RBAbs.Name = "RBAbs"
        Me.RBAbs.Size = New System.Drawing.Size(54, 27)
        Me.RBAbs.TabIndex = 29
        Me.RBAbs.Text = "Abs"
        Me.RBAbs.UseVisualStyleBackColor = True
        '
        'RBRel
        '
        Me.RBRel.AutoSize = True
        Me.RBRel.Checked = True
        Me.RBRel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RBRel.Location = New System.Drawing.Point(235, 782)
        Me.RBRel.Name = "RBRel"
        Me.RBRel.Size = New System.Drawing.Size(50, 27)
        Me.RBRel.TabIndex = 30
        Me.RBRel.TabStop = True
        Me.RBRel.Text = "Rel"
        Me.RBRel.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 250
        Me.ToolTip1.AutoPopDelay = 30000
        Me.ToolTip1.BackColor = System.Drawing.Color.AliceBlue
        Me.ToolTip1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolTip1.InitialDelay = 0
        Me.ToolTip1.OwnerDraw = True
        Me.ToolTip1.ReshowDelay = 50
        Me.ToolTip1.ShowAlways = True
        '
        'CMBPreset
        '
        Me.CMBPreset.BackColor = System.Drawing.Color.PaleTurquoise
        Me.CMBPreset.Cursor = System.Windows.Forms.Cursors.Default
        Me.CMBPreset.DropDownWidth = 550
        Me.CMBPreset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBPreset.ForeColor = System.Drawing.Color.DarkBlue
        Me.CMBPreset.FormattingEnabled = True
        Me.CMBPreset.Location = New System.Drawing.Point(3, 37)
        Me.CMBPreset.MaxDropDownItems = 12
        Me.CMBPreset.Name = "CMBPreset"
        Me.CMBPreset.Size = New System.Drawing.Size(264, 31)
        Me.CMBPreset.TabIndex = 32
        Me.CMBPreset.Text = "Select A Preset"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(102, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 23)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Preset"
        '
        'BStore
        '
        Me.BStore.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.BStore.FlatAppearance.BorderSize = 2
        Me.BStore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BStore.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BStore.ForeColor = System.Drawing.Color.DarkBlue
        Me.BStore.Location = New System.Drawing.Point(170, 74)
        Me.BStore.Name = "BStore"
        Me.BStore.Size = New System.Drawing.Size(77, 45)
        Me.BStore.TabIndex = 34
        Me.BStore.Text = "Store New Preset"
        Me.BStore.UseVisualStyleBackColor = True
        '
        'BFit
        '
        Me.BFit.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.BFit.FlatAppearance.BorderSize = 2
        Me.BFit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BFit.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BFit.ForeColor = System.Drawing.Color.DarkBlue
        Me.BFit.Location = New System.Drawing.Point(10, 205)
        Me.BFit.Name = "BFit"
        Me.BFit.Size = New System.Drawing.Size(61, 45)
        Me.BFit.TabIndex = 35
        Me.BFit.Text = "Fit To" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Target"
        Me.BFit.UseVisualStyleBackColor = True
        '
        'GBTargetSpectrum
        '
        Me.GBTargetSpectrum.Controls.Add(Me.TBRMSE)
        Me.GBTargetSpectrum.Controls.Add(Me.Label8)
        Me.GBTargetSpectrum.Controls.Add(Me.TextBox9)
        Me.GBTargetSpectrum.Controls.Add(Me.TextBox1)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargCCT)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargxy)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargP)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargR)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargSpec)
        Me.GBTargetSpectrum.Controls.Add(Me.CMBIllum)
        Me.GBTargetSpectrum.Controls.Add(Me.Label10)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargScalar)
        Me.GBTargetSpectrum.Controls.Add(Me.Label9)
        Me.GBTargetSpectrum.Controls.Add(Me.CBCCS)
        Me.GBTargetSpectrum.Controls.Add(Me.BFitMax)
        Me.GBTargetSpectrum.Controls.Add(Me.Label6)
        Me.GBTargetSpectrum.Controls.Add(Me.NUDStartWL)
        Me.GBTargetSpectrum.Controls.Add(Me.BFit)
        Me.GBTargetSpectrum.Controls.Add(Me.TextBox4)
        Me.GBTargetSpectrum.Controls.Add(Me.NUDEndWL)
        Me.GBTargetSpectrum.Controls.Add(Me.TextBox7)
        Me.GBTargetSpectrum.Controls.Add(Me.Label4)
        Me.GBTargetSpectrum.Controls.Add(Me.LTargP)
        Me.GBTargetSpectrum.Controls.Add(Me.Label5)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargtP)
        Me.GBTargetSpectrum.Controls.Add(Me.TBTargtR)
        Me.GBTargetSpectrum.Controls.Add(Me.LTargR)
        Me.GBTargetSpectrum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GBTargetSpectrum.Location = New System.Drawing.Point(4, 330)
        Me.GBTargetSpectrum.Name = "GBTargetSpectrum"
        Me.GBTargetSpectrum.Size = New System.Drawing.Size(263, 296)
        Me.GBTargetSpectrum.TabIndex = 36
        Me.GBTargetSpectrum.TabStop = False
        Me.GBTargetSpectrum.Text = "Target Spectrum"
        Me.GBTargetSpectrum.Visible = False
        '
        'TBRMSE
        '
        Me.TBRMSE.BackColor = System.Drawing.Color.LightGray
        Me.TBRMSE.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBRMSE.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBRMSE.Location = New System.Drawing.Point(102, 174)
        Me.TBRMSE.Name = "TBRMSE"
        Me.TBRMSE.Size = New System.Drawing.Size(76, 22)
        Me.TBRMSE.TabIndex = 52
        Me.TBRMSE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(176, 173)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(22, 23)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "%"
        '
        'TextBox9
        '
        Me.TextBox9.BackColor = System.Drawing.Color.AliceBlue
        Me.TextBox9.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox9.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox9.ForeColor = System.Drawing.Color.DarkBlue
        Me.TextBox9.Location = New System.Drawing.Point(6, 173)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.ReadOnly = True
        Me.TextBox9.Size = New System.Drawing.Size(93, 22)
        Me.TextBox9.TabIndex = 53
        Me.TextBox9.Text = "RMSE"
        Me.TextBox9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTargCCT
        '
        Me.TBTargCCT.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBTargCCT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargCCT.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargCCT.Location = New System.Drawing.Point(102, 126)
        Me.TBTargCCT.Name = "TBTargCCT"
        Me.TBTargCCT.Size = New System.Drawing.Size(76, 22)
        Me.TBTargCCT.TabIndex = 46
        Me.TBTargCCT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTargxy
        '
        Me.TBTargxy.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBTargxy.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargxy.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargxy.Location = New System.Drawing.Point(102, 150)
        Me.TBTargxy.Name = "TBTargxy"
        Me.TBTargxy.Size = New System.Drawing.Size(96, 22)
        Me.TBTargxy.TabIndex = 44
        Me.TBTargxy.Text = "0.000,0.000"
        Me.TBTargxy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTargP
        '
        Me.TBTargP.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBTargP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargP.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargP.Location = New System.Drawing.Point(102, 102)
        Me.TBTargP.Name = "TBTargP"
        Me.TBTargP.Size = New System.Drawing.Size(76, 22)
        Me.TBTargP.TabIndex = 41
        Me.TBTargP.Text = "0.00"
        Me.TBTargP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTargR
        '
        Me.TBTargR.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBTargR.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargR.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargR.Location = New System.Drawing.Point(102, 78)
        Me.TBTargR.Name = "TBTargR"
        Me.TBTargR.Size = New System.Drawing.Size(76, 22)
        Me.TBTargR.TabIndex = 38
        Me.TBTargR.Text = "0.00"
        Me.TBTargR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTargSpec
        '
        Me.TBTargSpec.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBTargSpec.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargSpec.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargSpec.Location = New System.Drawing.Point(6, 24)
        Me.TBTargSpec.Name = "TBTargSpec"
        Me.TBTargSpec.Size = New System.Drawing.Size(251, 22)
        Me.TBTargSpec.TabIndex = 51
        Me.TBTargSpec.Text = "[none]"
        Me.TBTargSpec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CMBIllum
        '
        Me.CMBIllum.BackColor = System.Drawing.Color.PaleTurquoise
        Me.CMBIllum.DropDownWidth = 550
        Me.CMBIllum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBIllum.ForeColor = System.Drawing.Color.DarkBlue
        Me.CMBIllum.FormattingEnabled = True
        Me.CMBIllum.Location = New System.Drawing.Point(116, 46)
        Me.CMBIllum.MaxDropDownItems = 12
        Me.CMBIllum.Name = "CMBIllum"
        Me.CMBIllum.Size = New System.Drawing.Size(141, 31)
        Me.CMBIllum.TabIndex = 38
        Me.CMBIllum.Text = "Select Illuminant"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(101, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 23)
        Me.Label10.TabIndex = 50
        Me.Label10.Text = "x"
        '
        'TBTargScalar
        '
        Me.TBTargScalar.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBTargScalar.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargScalar.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargScalar.Location = New System.Drawing.Point(16, 49)
        Me.TBTargScalar.Name = "TBTargScalar"
        Me.TBTargScalar.Size = New System.Drawing.Size(86, 22)
        Me.TBTargScalar.TabIndex = 38
        Me.TBTargScalar.Text = "1"
        Me.TBTargScalar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(1, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 23)
        Me.Label9.TabIndex = 49
        Me.Label9.Text = "x"
        '
        'CBCCS
        '
        Me.CBCCS.AutoSize = True
        Me.CBCCS.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.CBCCS.FlatAppearance.CheckedBackColor = System.Drawing.Color.PaleTurquoise
        Me.CBCCS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBCCS.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBCCS.Location = New System.Drawing.Point(147, 200)
        Me.CBCCS.Name = "CBCCS"
        Me.CBCCS.Size = New System.Drawing.Size(81, 52)
        Me.CBCCS.TabIndex = 37
        Me.CBCCS.Text = "Correct" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Chromaticity" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "After Fit"
        Me.CBCCS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CBCCS.UseVisualStyleBackColor = True
        '
        'BFitMax
        '
        Me.BFitMax.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.BFitMax.FlatAppearance.BorderSize = 2
        Me.BFitMax.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BFitMax.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BFitMax.ForeColor = System.Drawing.Color.DarkBlue
        Me.BFitMax.Location = New System.Drawing.Point(76, 205)
        Me.BFitMax.Name = "BFitMax"
        Me.BFitMax.Size = New System.Drawing.Size(61, 45)
        Me.BFitMax.TabIndex = 48
        Me.BFitMax.Text = "Fit At Max"
        Me.BFitMax.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(176, 125)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 23)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "K"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.AliceBlue
        Me.TextBox4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox4.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox4.ForeColor = System.Drawing.Color.DarkBlue
        Me.TextBox4.Location = New System.Drawing.Point(6, 125)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(93, 22)
        Me.TextBox4.TabIndex = 45
        Me.TextBox4.Text = "CCT"
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox7
        '
        Me.TextBox7.BackColor = System.Drawing.Color.AliceBlue
        Me.TextBox7.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox7.ForeColor = System.Drawing.Color.DarkBlue
        Me.TextBox7.Location = New System.Drawing.Point(6, 149)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.ReadOnly = True
        Me.TextBox7.Size = New System.Drawing.Size(93, 22)
        Me.TextBox7.TabIndex = 43
        Me.TextBox7.Text = "CIE 1931 x,y"
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LTargP
        '
        Me.LTargP.AutoSize = True
        Me.LTargP.Location = New System.Drawing.Point(176, 101)
        Me.LTargP.Name = "LTargP"
        Me.LTargP.Size = New System.Drawing.Size(49, 23)
        Me.LTargP.TabIndex = 42
        Me.LTargP.Text = "cd/m²"
        '
        'TBTargtP
        '
        Me.TBTargtP.BackColor = System.Drawing.Color.AliceBlue
        Me.TBTargtP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargtP.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBTargtP.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargtP.Location = New System.Drawing.Point(6, 101)
        Me.TBTargtP.Name = "TBTargtP"
        Me.TBTargtP.ReadOnly = True
        Me.TBTargtP.Size = New System.Drawing.Size(93, 22)
        Me.TBTargtP.TabIndex = 40
        Me.TBTargtP.Text = "Luminance"
        Me.TBTargtP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTargtR
        '
        Me.TBTargtR.BackColor = System.Drawing.Color.AliceBlue
        Me.TBTargtR.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTargtR.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBTargtR.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTargtR.Location = New System.Drawing.Point(6, 77)
        Me.TBTargtR.Name = "TBTargtR"
        Me.TBTargtR.ReadOnly = True
        Me.TBTargtR.Size = New System.Drawing.Size(93, 22)
        Me.TBTargtR.TabIndex = 37
        Me.TBTargtR.Text = "Radiance"
        Me.TBTargtR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LTargR
        '
        Me.LTargR.AutoSize = True
        Me.LTargR.Location = New System.Drawing.Point(176, 77)
        Me.LTargR.Name = "LTargR"
        Me.LTargR.Size = New System.Drawing.Size(66, 23)
        Me.LTargR.TabIndex = 39
        Me.LTargR.Text = "µW/cm²"
        '
        'OFD1
        '
        Me.OFD1.DefaultExt = "csv"
        Me.OFD1.Filter = ".CSV Files|*.csv|All Files|*.*"
        '
        'NUDPlotStartWL
        '
        Me.NUDPlotStartWL.BackColor = System.Drawing.Color.PaleTurquoise
        Me.NUDPlotStartWL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NUDPlotStartWL.ForeColor = System.Drawing.Color.DarkBlue
        Me.NUDPlotStartWL.Location = New System.Drawing.Point(295, 550)
        Me.NUDPlotStartWL.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.NUDPlotStartWL.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NUDPlotStartWL.Name = "NUDPlotStartWL"
        Me.NUDPlotStartWL.Size = New System.Drawing.Size(57, 29)
        Me.NUDPlotStartWL.TabIndex = 37
        Me.NUDPlotStartWL.Value = New Decimal(New Integer() {380, 0, 0, 0})
        '
        'NUDPlotEndWL
        '
        Me.NUDPlotEndWL.BackColor = System.Drawing.Color.PaleTurquoise
        Me.NUDPlotEndWL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NUDPlotEndWL.ForeColor = System.Drawing.Color.DarkBlue
        Me.NUDPlotEndWL.Location = New System.Drawing.Point(789, 550)
        Me.NUDPlotEndWL.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.NUDPlotEndWL.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NUDPlotEndWL.Name = "NUDPlotEndWL"
        Me.NUDPlotEndWL.Size = New System.Drawing.Size(61, 29)
        Me.NUDPlotEndWL.TabIndex = 38
        Me.NUDPlotEndWL.Value = New Decimal(New Integer() {980, 0, 0, 0})
        '
        'Timer1
        '
        Me.Timer1.Interval = 250
        '
        'GBOutput
        '
        Me.GBOutput.Controls.Add(Me.CBCon)
        Me.GBOutput.Controls.Add(Me.CBLog)
        Me.GBOutput.Controls.Add(Me.TBxy)
        Me.GBOutput.Controls.Add(Me.TBP)
        Me.GBOutput.Controls.Add(Me.TBPL)
        Me.GBOutput.Controls.Add(Me.TBR)
        Me.GBOutput.Controls.Add(Me.TBCCT)
        Me.GBOutput.Controls.Add(Me.TBtX)
        Me.GBOutput.Controls.Add(Me.TBX)
        Me.GBOutput.Controls.Add(Me.LabelX)
        Me.GBOutput.Controls.Add(Me.TBtWL)
        Me.GBOutput.Controls.Add(Me.TBWavelength)
        Me.GBOutput.Controls.Add(Me.Label7)
        Me.GBOutput.Controls.Add(Me.TBtPL)
        Me.GBOutput.Controls.Add(Me.Label1)
        Me.GBOutput.Controls.Add(Me.TBtR)
        Me.GBOutput.Controls.Add(Me.LabelR)
        Me.GBOutput.Controls.Add(Me.TBtP)
        Me.GBOutput.Controls.Add(Me.LabelP)
        Me.GBOutput.Controls.Add(Me.TBChroma)
        Me.GBOutput.Controls.Add(Me.TextBox2)
        Me.GBOutput.Controls.Add(Me.Label2)
        Me.GBOutput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GBOutput.Location = New System.Drawing.Point(4, 125)
        Me.GBOutput.Name = "GBOutput"
        Me.GBOutput.Size = New System.Drawing.Size(263, 200)
        Me.GBOutput.TabIndex = 39
        Me.GBOutput.TabStop = False
        Me.GBOutput.Text = "Output"
        '
        'CBCon
        '
        Me.CBCon.AutoSize = True
        Me.CBCon.Location = New System.Drawing.Point(205, 143)
        Me.CBCon.Name = "CBCon"
        Me.CBCon.Size = New System.Drawing.Size(58, 27)
        Me.CBCon.TabIndex = 57
        Me.CBCon.Text = "Con"
        Me.CBCon.UseVisualStyleBackColor = True
        Me.CBCon.Visible = False
        '
        'CBLog
        '
        Me.CBLog.AutoSize = True
        Me.CBLog.Location = New System.Drawing.Point(205, 167)
        Me.CBLog.Name = "CBLog"
        Me.CBLog.Size = New System.Drawing.Size(56, 27)
        Me.CBLog.TabIndex = 56
        Me.CBLog.Text = "Log"
        Me.CBLog.UseVisualStyleBackColor = True
        Me.CBLog.Visible = False
        '
        'TBtX
        '
        Me.TBtX.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtX.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtX.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtX.Location = New System.Drawing.Point(6, 167)
        Me.TBtX.Name = "TBtX"
        Me.TBtX.ReadOnly = True
        Me.TBtX.Size = New System.Drawing.Size(93, 22)
        Me.TBtX.TabIndex = 19
        Me.TBtX.Text = "CRI"
        Me.TBtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TBtX.Visible = False
        '
        'TBX
        '
        Me.TBX.BackColor = System.Drawing.Color.LightGray
        Me.TBX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBX.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBX.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBX.Location = New System.Drawing.Point(102, 168)
        Me.TBX.Name = "TBX"
        Me.TBX.Size = New System.Drawing.Size(76, 22)
        Me.TBX.TabIndex = 20
        Me.TBX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TBX.Visible = False
        '
        'LabelX
        '
        Me.LabelX.AutoSize = True
        Me.LabelX.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX.Location = New System.Drawing.Point(168, 160)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.Size = New System.Drawing.Size(0, 17)
        Me.LabelX.TabIndex = 21
        '
        'TBtWL
        '
        Me.TBtWL.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtWL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtWL.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtWL.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtWL.Location = New System.Drawing.Point(6, 143)
        Me.TBtWL.Name = "TBtWL"
        Me.TBtWL.ReadOnly = True
        Me.TBtWL.Size = New System.Drawing.Size(93, 22)
        Me.TBtWL.TabIndex = 16
        Me.TBtWL.Text = "Centroid"
        Me.TBtWL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBWavelength
        '
        Me.TBWavelength.BackColor = System.Drawing.Color.LightGray
        Me.TBWavelength.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBWavelength.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBWavelength.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBWavelength.Location = New System.Drawing.Point(102, 144)
        Me.TBWavelength.Name = "TBWavelength"
        Me.TBWavelength.ReadOnly = True
        Me.TBWavelength.Size = New System.Drawing.Size(76, 22)
        Me.TBWavelength.TabIndex = 17
        Me.TBWavelength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(176, 143)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 23)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "nm"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(33, 74)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(70, 30)
        Me.Button1.TabIndex = 57
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'BAllOff
        '
        Me.BAllOff.AutoSize = True
        Me.BAllOff.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.BAllOff.FlatAppearance.BorderSize = 2
        Me.BAllOff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BAllOff.Font = New System.Drawing.Font("Arial Narrow", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BAllOff.ForeColor = System.Drawing.Color.DarkBlue
        Me.BAllOff.Location = New System.Drawing.Point(167, 767)
        Me.BAllOff.Name = "BAllOff"
        Me.BAllOff.Size = New System.Drawing.Size(61, 34)
        Me.BAllOff.TabIndex = 52
        Me.BAllOff.Text = "All Off"
        Me.BAllOff.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BAllOff.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.BackColor = System.Drawing.Color.AliceBlue
        Me.TextBox5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox5.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox5.ForeColor = System.Drawing.Color.DarkBlue
        Me.TextBox5.Location = New System.Drawing.Point(33, 728)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(56, 22)
        Me.TextBox5.TabIndex = 53
        Me.TextBox5.Text = "Alarms"
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBAlarm
        '
        Me.TBAlarm.BackColor = System.Drawing.Color.PaleTurquoise
        Me.TBAlarm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBAlarm.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBAlarm.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBAlarm.Location = New System.Drawing.Point(91, 728)
        Me.TBAlarm.Name = "TBAlarm"
        Me.TBAlarm.ReadOnly = True
        Me.TBAlarm.Size = New System.Drawing.Size(170, 22)
        Me.TBAlarm.TabIndex = 54
        Me.TBAlarm.Text = "[none]"
        Me.TBAlarm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TBCIExyMouseMove
        '
        Me.TBCIExyMouseMove.BackColor = System.Drawing.Color.LightGray
        Me.TBCIExyMouseMove.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBCIExyMouseMove.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBCIExyMouseMove.Location = New System.Drawing.Point(145, 373)
        Me.TBCIExyMouseMove.Name = "TBCIExyMouseMove"
        Me.TBCIExyMouseMove.Size = New System.Drawing.Size(96, 22)
        Me.TBCIExyMouseMove.TabIndex = 55
        Me.TBCIExyMouseMove.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TBCIExyMouseMove.Visible = False
        '
        'OFDSpecData
        '
        Me.OFDSpecData.DefaultExt = "bin"
        Me.OFDSpecData.Filter = "Binary files|*.bin"
        Me.OFDSpecData.Title = "Select Spectral Data File For Offline Operation"
        '
        'CMS
        '
        Me.CMS.BackColor = System.Drawing.Color.AliceBlue
        Me.CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIZoomOut, Me.ToolStripSeparator12, Me.ZeroLeftTSMI, Me.ZeroRightTSMI, Me.ToolStripSeparator10, Me.InterpToolStripMenuItem, Me.BoxcarToolStripMenuItem, Me.TMSCurScanOnly, Me.MirrorToolStripMenuItem, Me.ToolStripSeparator8, Me.TSMIFakeOneP, Me.TSMINukePointOne, Me.TSMINukePZeroOne, Me.ToolStripSeparator11, Me.UndoToolStripMenuItem, Me.SaveToolStripMenuItem})
        Me.CMS.Name = "CMS"
        Me.CMS.Size = New System.Drawing.Size(198, 292)
        '
        'TSMIZoomOut
        '
        Me.TSMIZoomOut.ForeColor = System.Drawing.Color.DarkBlue
        Me.TSMIZoomOut.Name = "TSMIZoomOut"
        Me.TSMIZoomOut.Size = New System.Drawing.Size(197, 22)
        Me.TSMIZoomOut.Text = "Zoom Out"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(194, 6)
        '
        'ZeroLeftTSMI
        '
        Me.ZeroLeftTSMI.ForeColor = System.Drawing.Color.DarkBlue
        Me.ZeroLeftTSMI.Name = "ZeroLeftTSMI"
        Me.ZeroLeftTSMI.Size = New System.Drawing.Size(197, 22)
        Me.ZeroLeftTSMI.Text = "Zero Left"
        '
        'ZeroRightTSMI
        '
        Me.ZeroRightTSMI.ForeColor = System.Drawing.Color.DarkBlue
        Me.ZeroRightTSMI.Name = "ZeroRightTSMI"
        Me.ZeroRightTSMI.Size = New System.Drawing.Size(197, 22)
        Me.ZeroRightTSMI.Text = "Zero Right"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(194, 6)
        '
        'InterpToolStripMenuItem
        '
        Me.InterpToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.InterpToolStripMenuItem.Name = "InterpToolStripMenuItem"
        Me.InterpToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.InterpToolStripMenuItem.Text = "Interpolate Single Point"
        '
        'BoxcarToolStripMenuItem
        '
        Me.BoxcarToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBBoxCarN})
        Me.BoxcarToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.BoxcarToolStripMenuItem.Name = "BoxcarToolStripMenuItem"
        Me.BoxcarToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.BoxcarToolStripMenuItem.Text = "Boxcar Average"
        '
        'TBBoxCarN
        '
        Me.TBBoxCarN.BackColor = System.Drawing.Color.AliceBlue
        Me.TBBoxCarN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBBoxCarN.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBBoxCarN.Name = "TBBoxCarN"
        Me.TBBoxCarN.Size = New System.Drawing.Size(46, 23)
        Me.TBBoxCarN.Text = "3"
        '
        'TMSCurScanOnly
        '
        Me.TMSCurScanOnly.ForeColor = System.Drawing.Color.DarkBlue
        Me.TMSCurScanOnly.Name = "TMSCurScanOnly"
        Me.TMSCurScanOnly.Size = New System.Drawing.Size(197, 22)
        Me.TMSCurScanOnly.Text = "(Current Scan Only)"
        '
        'MirrorToolStripMenuItem
        '
        Me.MirrorToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.MirrorToolStripMenuItem.Name = "MirrorToolStripMenuItem"
        Me.MirrorToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.MirrorToolStripMenuItem.Text = "Mirror"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(194, 6)
        '
        'TSMIFakeOneP
        '
        Me.TSMIFakeOneP.ForeColor = System.Drawing.Color.DarkBlue
        Me.TSMIFakeOneP.Name = "TSMIFakeOneP"
        Me.TSMIFakeOneP.Size = New System.Drawing.Size(197, 22)
        Me.TSMIFakeOneP.Text = "Fake 1% Scan"
        '
        'TSMINukePointOne
        '
        Me.TSMINukePointOne.ForeColor = System.Drawing.Color.DarkBlue
        Me.TSMINukePointOne.Name = "TSMINukePointOne"
        Me.TSMINukePointOne.Size = New System.Drawing.Size(197, 22)
        Me.TSMINukePointOne.Text = "Nuke 0.1% Scan"
        '
        'TSMINukePZeroOne
        '
        Me.TSMINukePZeroOne.ForeColor = System.Drawing.Color.DarkBlue
        Me.TSMINukePZeroOne.Name = "TSMINukePZeroOne"
        Me.TSMINukePZeroOne.Size = New System.Drawing.Size(197, 22)
        Me.TSMINukePZeroOne.Text = "Nuke 0.01% Scan"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(194, 6)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.ForeColor = System.Drawing.Color.DarkBlue
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'OFDCCL
        '
        Me.OFDCCL.DefaultExt = "txt"
        Me.OFDCCL.Filter = "Text files|*.txt|All files|*.*"
        Me.OFDCCL.Title = "Need CCL, Select CCL Script File (Cancel to use existing CCL)"
        '
        'GBCrap
        '
        Me.GBCrap.Controls.Add(Me.TBTEC)
        Me.GBCrap.Controls.Add(Me.TBtT)
        Me.GBCrap.Controls.Add(Me.TBTemp)
        Me.GBCrap.Controls.Add(Me.TBtL)
        Me.GBCrap.Controls.Add(Me.TBFeedback)
        Me.GBCrap.Controls.Add(Me.TBtF)
        Me.GBCrap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GBCrap.Location = New System.Drawing.Point(8, 632)
        Me.GBCrap.Name = "GBCrap"
        Me.GBCrap.Size = New System.Drawing.Size(263, 129)
        Me.GBCrap.TabIndex = 56
        Me.GBCrap.TabStop = False
        Me.GBCrap.Text = "Machine State"
        Me.GBCrap.Visible = False
        '
        'TBTEC
        '
        Me.TBTEC.BackColor = System.Drawing.Color.LightGray
        Me.TBTEC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTEC.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBTEC.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTEC.Location = New System.Drawing.Point(129, 72)
        Me.TBTEC.Name = "TBTEC"
        Me.TBTEC.ReadOnly = True
        Me.TBTEC.Size = New System.Drawing.Size(110, 22)
        Me.TBTEC.TabIndex = 60
        Me.TBTEC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TBtT
        '
        Me.TBtT.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtT.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtT.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtT.Location = New System.Drawing.Point(6, 72)
        Me.TBtT.Name = "TBtT"
        Me.TBtT.ReadOnly = True
        Me.TBtT.Size = New System.Drawing.Size(116, 22)
        Me.TBtT.TabIndex = 59
        Me.TBtT.Text = "LED TEC"
        Me.TBtT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBTemp
        '
        Me.TBTemp.BackColor = System.Drawing.Color.LightGray
        Me.TBTemp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBTemp.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBTemp.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBTemp.Location = New System.Drawing.Point(129, 48)
        Me.TBTemp.Name = "TBTemp"
        Me.TBTemp.ReadOnly = True
        Me.TBTemp.Size = New System.Drawing.Size(110, 22)
        Me.TBTemp.TabIndex = 58
        Me.TBTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TBtL
        '
        Me.TBtL.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtL.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtL.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtL.Location = New System.Drawing.Point(5, 48)
        Me.TBtL.Name = "TBtL"
        Me.TBtL.ReadOnly = True
        Me.TBtL.Size = New System.Drawing.Size(116, 22)
        Me.TBtL.TabIndex = 57
        Me.TBtL.Text = "LED Temp"
        Me.TBtL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBFeedback
        '
        Me.TBFeedback.BackColor = System.Drawing.Color.LightGray
        Me.TBFeedback.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBFeedback.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBFeedback.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBFeedback.Location = New System.Drawing.Point(129, 24)
        Me.TBFeedback.Name = "TBFeedback"
        Me.TBFeedback.ReadOnly = True
        Me.TBFeedback.Size = New System.Drawing.Size(110, 22)
        Me.TBFeedback.TabIndex = 56
        Me.TBFeedback.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TBtF
        '
        Me.TBtF.BackColor = System.Drawing.Color.AliceBlue
        Me.TBtF.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBtF.Cursor = System.Windows.Forms.Cursors.Default
        Me.TBtF.ForeColor = System.Drawing.Color.DarkBlue
        Me.TBtF.Location = New System.Drawing.Point(6, 24)
        Me.TBtF.Name = "TBtF"
        Me.TBtF.ReadOnly = True
        Me.TBtF.Size = New System.Drawing.Size(116, 22)
        Me.TBtF.TabIndex = 55
        Me.TBtF.Text = "Feedback Gain"
        Me.TBtF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(862, 810)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GBCrap)
        Me.Controls.Add(Me.TBCIExyMouseMove)
        Me.Controls.Add(Me.CBAllChan)
        Me.Controls.Add(Me.BAllOff)
        Me.Controls.Add(Me.GBOutput)
        Me.Controls.Add(Me.TBAlarm)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.NUDPlotEndWL)
        Me.Controls.Add(Me.NUDPlotStartWL)
        Me.Controls.Add(Me.GBTargetSpectrum)
        Me.Controls.Add(Me.BStore)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CMBPreset)
        Me.Controls.Add(Me.RBRel)
        Me.Controls.Add(Me.RBAbs)
        Me.Controls.Add(Me.TBI)
        Me.Controls.Add(Me.PBCIE)
        Me.Controls.Add(Me.CBAutoScale)
        Me.Controls.Add(Me.SBLevel)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial Narrow", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.DarkBlue
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Lumenfield Optics SpectralLED Assistant 2.33"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.NUDStartWL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDEndWL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBCIE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBTargetSpectrum.ResumeLayout(False)
        Me.GBTargetSpectrum.PerformLayout()
        CType(Me.NUDPlotStartWL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDPlotEndWL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBOutput.ResumeLayout(False)
        Me.GBOutput.PerformLayout()
        Me.CMS.ResumeLayout(False)
        Me.GBCrap.ResumeLayout(False)
        Me.GBCrap.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
