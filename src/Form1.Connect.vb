' Connects the form to the measurement unit picked in the port list, or loads a saved spectral
' calibration file to simulate one offline, and then fills the form's shared state from the unit's
' replies. A live connection tries the port at 460800 baud and then at 115200. Both paths then run
' the same setup sequence, which queries the firmware settings, the channel list (CCL) and the
' spectra for each channel and level. Spectra come from a local binary cache named by serial
' number and data CRC when that file exists; otherwise they are fetched from the unit and written
' back to that cache. Each extra unit reported by enumeration grows the channel arrays by
' PHY_CHAN, and failures jump to Fini, which closes the port.
Imports System.Threading.Thread
Imports System.IO.Ports
Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Runs on every change of the port list, and the selected item decides the mode: "Offline"
    ''' means simulation from a file, and anything else is a serial port name. The handler rewrites
    ''' shared fields such as NUM_CHAN, CCL, sdata, MinWL, MaxWL, EQP, CTY, SPM, SCH and Sim, so
    ''' later plotting and calibration code sees the values from the newest connection.
    ''' </summary>
    Private Sub CMBCOMPort_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CMBCOMPort.SelectedIndexChanged

        ' Closes the Settings drop-down before any dialog or long serial exchange starts.
        SettingsToolStripMenuItem.HideDropDown()

        ' SelectedIndex is -1 when the list has no selection, so nothing is changed.
        If CMBCOMPort.SelectedIndex = -1 Then Exit Sub

        ' Settings are saved before the port is closed and before Sim is cleared.
        SaveStuff()

        If SP.IsOpen Then
            SP.Close()
        End If

        ' Keeps the status box's normal colour so it can be put back after the yellow blinking
        ' during a spectral sync.
        Dim SaveColor As Color = TBI.BackColor
        ' Sim stays False until the offline header has been read, so an early exit leaves the form
        ' neither simulating nor connected.
        Sim = False
        If CMBCOMPort.SelectedItem = "Offline" Then

            ' A simulation file used before is reopened without a prompt; otherwise the user must
            ' pick one, and cancelling leaves the form disconnected.
            If File.Exists(SimFilename) Then
                OFDSpecData.FileName = SimFilename
            Else
                If OFDSpecData.ShowDialog() <> DialogResult.OK Then Exit Sub
            End If

            ' Offline simulation covers a single unit, so the channel count is reset to one unit's
            ' physical channels.
            NUM_CHAN = PHY_CHAN

            'Read new version spectral data file
            Dim SDFV As Integer

            'Determing if SpectralData.bin file is an old or new version
            Dim IsOldFileFormat As Boolean = False
            Dim x As FileInfo = My.Computer.FileSystem.GetFileInfo(OFDSpecData.FileName)
            ' A file of exactly this byte length is read as the headerless format, which has no
            ' version, range, type or CCL header and holds only 11 levels per active channel over
            ' 360..1100. Any other length is read as a versioned file.
            If x.Length = 1238952 Then

                'This file came from an older version of RS-7 software that didn't prepend it with a version number
                IsOldFileFormat = True

                'This version of spectral data file had a hardwired list of CCL (1-63)
                '   Need to load a CSV file with the CCL list in case this file is different from
                '   the one being spectrally calibrated
                If OFDCCL.ShowDialog = DialogResult.OK Then

                    'Clear the CCL array so any CCLs loaded are the current CCL that we will spectrally calibrate with
                    For ch As Integer = 0 To NUM_CHAN - 1
                        CCL(ch, 0) = 0 : CCL(ch, 1) = 0 : CCL(ch, 2) = 0
                    Next

                    ' The CCL list is read with the classic VB file functions: FreeFile supplies
                    ' an unused file number, and the separate Try around FileClose ignores any
                    ' error raised while closing.
                    Dim FF As Integer = FreeFile()
                    Try
                        FileOpen(FF, OFDCCL.FileName, OpenMode.Input)
                        While Not EOF(FF)
                            Dim NewCCLLine As String = LineInput(FF)
                            ' Only lines containing CCL (in any case) are used. The text after it
                            ' holds a channel number and three values, split by commas, or by
                            ' spaces when there is no comma. Example: 'CCL 5,450,20,3' trims to
                            ' '5,450,20,3' and sets CCL(4,0)=450, CCL(4,1)=20 and CCL(4,2)=3.
                            If InStr(NewCCLLine.ToUpper, "CCL") Then

                                NewCCLLine = Mid(NewCCLLine, InStr(NewCCLLine.ToUpper, "CCL") + 3)

                                NewCCLLine = NewCCLLine.Trim()
                                Dim del As Char = " "c
                                If InStr(NewCCLLine, ",") Then del = ","
                                Dim CCLChan As Integer = Val(Mid(NewCCLLine, 1, InStr(NewCCLLine, del) - 1)) : NewCCLLine = Mid(NewCCLLine, InStr(NewCCLLine, del) + 1)
                                Dim CCLCol0 As Integer = Val(Mid(NewCCLLine, 1, InStr(NewCCLLine, del) - 1)) : NewCCLLine = Mid(NewCCLLine, InStr(NewCCLLine, del) + 1)
                                Dim CCLCol1 As Integer = Val(Mid(NewCCLLine, 1, InStr(NewCCLLine, del) - 1)) : NewCCLLine = Mid(NewCCLLine, InStr(NewCCLLine, del) + 1)
                                ' The last field may be followed by other text, and only the part
                                ' up to the first space is kept.
                                If InStr(NewCCLLine, " ") Then NewCCLLine = Mid(NewCCLLine, 1, InStr(NewCCLLine, " ") - 1)
                                Dim CCLCol2 As Integer = Val(NewCCLLine)

                                ' Channel numbers in the file are 1-based, and a channel of 0 is
                                ' skipped; Val also returns 0 for text that is not a number.
                                If CCLChan <> 0 Then
                                    CCL(CCLChan - 1, 0) = CCLCol0 : CCL(CCLChan - 1, 1) = CCLCol1 : CCL(CCLChan - 1, 2) = CCLCol2
                                End If

                            End If

                        End While
                    Catch ex As Exception
                        MsgBox(ex.Message, vbOKOnly, Title:="Error Loading Spectral Calibration Data File")
                    End Try
                    Try
                        FileClose(FF)
                    Catch
                    End Try

                End If

            End If

            ' The reader must follow the writer's layout exactly: Int32 version, Int32 MinWL,
            ' Int32 MaxWL, Char CTY, Byte EQP, Byte SPM, three Int32 CCL values per channel, then
            ' the level records for each channel whose CCL(ch,0) is nonzero. Headerless files
            ' start directly with the level records, and their SDFV stays 0.
            Using SDF As BinaryReader = New BinaryReader(File.Open(OFDSpecData.FileName, FileMode.Open))

                If IsOldFileFormat = False Then
                    'Read version of this file
                    SDFV = SDF.ReadInt32

                    'Disregard if version is later than 1
                    If SDFV > 1 Then
                        MsgBox("Spectral data file requires a later version of SpectralLED Assistant.", vbOKOnly, Title:="Error Loading Spectral Calibration Data File")
                        Exit Sub
                    End If

                End If


                ' Serial number and CRC are taken from the file name in the cache naming form.
                ' Removing the folder and everything up to the first '_' turns
                ' 'SpectralCal_A1_0F3C.bin' into 'A1_0F3C.bin', which gives USN 'A1' and SDC
                ' '0F3C'. With fewer than two underscores, USN and SDC keep their earlier values.
                Dim LabelString As String = OFDSpecData.FileName
                If InStr(LabelString, "\") Then
                    LabelString = Mid(LabelString, InStrRev(LabelString, "\") + 1)
                End If

                If InStr(LabelString, "_") Then
                    LabelString = Mid(LabelString, InStr(LabelString, "_") + 1)
                End If

                If InStr(LabelString, "_") Then
                    USN = Mid(LabelString, 1, InStr(LabelString, "_") - 1)
                    LabelString = Mid(LabelString, InStr(LabelString, "_") + 1)
                    SDC = Mid(LabelString, 1, InStr(LabelString, ".") - 1)
                End If

                If IsOldFileFormat = False Then
                    MinWL = SDF.ReadInt32
                    MaxWL = SDF.ReadInt32
                    CTY = SDF.ReadChar
                    EQP = SDF.ReadByte
                    SPM = SDF.ReadByte

                    For ch As Integer = 0 To NUM_CHAN - 1 'Read CCL array
                        CCL(ch, 0) = SDF.ReadInt32
                        CCL(ch, 1) = SDF.ReadInt32
                        CCL(ch, 2) = SDF.ReadInt32
                    Next
                    ' The file version is also used as the SCH flag, matching the writer, which
                    ' stores SCH as the version.
                    SCH = CType(SDFV, Byte)
                Else
                    'Set default values for the later format file
                    MinWL = 360
                    MaxWL = 1100
                    SCH = 0
                End If
                ' Set after the header has been read; the level records below are then read with
                ' Sim already True.
                Sim = True

                For ch As Integer = 0 To NUM_CHAN - 1


                    ' Only channels with a nonzero first CCL value have records in the file, so
                    ' skipping the others keeps the read position aligned.
                    If CCL(ch, 0) <> 0 Then
                        ' Headerless and version 0 files hold 11 levels per channel; version 1
                        ' holds NUM_LEVEL. Levels 11 and 12 are flagged absent until read.
                        sdata(ch, 11, 0) = -1
                        sdata(ch, 12, 0) = -1
                        Dim NUML As Integer = 11
                        If SDFV > 0 Then NUML = NUM_LEVEL
                        For l As Integer = 0 To NUML - 1
                            sdata(ch, l, 0) = -1

                            ' Version 0 stores every wavelength from MinWL to MaxWL as a Single.
                            ' Version 1 stores, for each level, a UInt16 start and a UInt16 count
                            ' followed by that many Singles. A start of 0 means the level is
                            ' absent, and it stays flagged -1 at index 0.
                            If SDFV = 0 Then
                                For i As Integer = 0 To 2000 : sdata(ch, l, i) = 0 : Next
                                For i As Integer = MinWL To MaxWL : sdata(ch, l, i) = SDF.ReadSingle : Next
                            Else
                                Dim StartWL As Integer = SDF.ReadUInt16
                                Dim NumWLs As Integer = SDF.ReadUInt16
                                If StartWL <> 0 Then
                                    ' The bounds keep the record inside sdata's 0..2000 wavelength
                                    ' index. For example, start 400 with count 1700 would end at
                                    ' 2099 and is rejected.
                                    If StartWL < 200 Or StartWL > 2000 Or StartWL + NumWLs - 1 > 2000 Then
                                        MsgBox("Error in binary file")
                                        Exit Sub
                                    End If
                                    ' Zeroing first resets index 0, so the -1 absent flag becomes
                                    ' 0 for a loaded level, and it removes values left outside the
                                    ' new range by an earlier load.
                                    For i As Integer = 0 To 2000 : sdata(ch, l, i) = 0 : Next
                                    For i As Integer = StartWL To StartWL + NumWLs - 1 : sdata(ch, l, i) = SDF.ReadSingle : Next
                                End If
                            End If
                        Next
                    End If
                Next
            End Using

        Else

            ' SP was already closed above; this check repeats that with a 50 ms pause before the
            ' port settings are changed.
            If SP.IsOpen Then 'Close port if currently open & pause 50ms
                SP.Close() : Sleep(50)
            End If

            SP.PortName = CMBCOMPort.SelectedItem

            ' 460800 is tried first, and the loop below falls back to 115200. The port uses 8 data
            ' bits, no parity, one stop bit and no handshaking.
            SP.BaudRate = 460800

            SP.DataBits = 8

            SP.StopBits = StopBits.One

            SP.Parity = Parity.None

            SP.Handshake = Handshake.None

            ' A short 175 ms timeout keeps a failed 'Ok' probe brief; longer timeouts are set
            ' later for slower replies.
            SP.ReadTimeout = 175

            TBI.Text = "Connecting... "
            TBI.Update()

            ' The loop makes at most two passes, the first at 460800 baud and the second at
            ' 115200. Each pass opens the port, clears stale input, sends a carriage return and
            ' checks for 'Ok', with two tries before closing. An exception from the port itself,
            ' such as a failure to open, ends the loop at once.
            Do
                Try
                    Sleep(50)
                    SP.Open()
                    Sleep(125)
                    SP.DiscardInBuffer()
                    Sleep(50)
                    SP.Write(vbCr)
                    Sleep(50)

                    Try
                        ' A probe that throws is swallowed so the second probe can still run.
                        If Receive(True, "Ok") = "Ok" Then GoTo Connected

                    Catch ex As Exception

                    End Try

                    Sleep(125)
                    SP.DiscardInBuffer()
                    Sleep(50)
                    SP.Write(vbCr)
                    Sleep(50)

                    Try
                        If Receive(True, "Ok") = "Ok" Then GoTo Connected

                    Catch ex As Exception

                    End Try


                    SP.Close()

                Catch ex As Exception
                    BlinkTBI(ex.Message, True)
                    Exit Do

                End Try

                If SP.IsOpen Then
                    SP.Close()
                End If
                Sleep(250)

                ' After the 115200 pass fails the loop ends; otherwise the rate is lowered and the
                ' loop repeats.
                If SP.BaudRate = 115200 Then
                    Exit Do
                Else
                    SP.BaudRate = 115200
                End If

            Loop

            ' Reached only when both baud rates failed or the port threw; Fini then closes the
            ' port.
            BlinkTBI("?Unable to connect to unit", True)
            GoTo Fini

        End If

' The live connection and the offline simulation both continue here, so every later Send and
' Receive runs in either mode.
Connected:

        Try

            NUM_CHAN = PHY_CHAN
            ' NumUN starts at one unit and can be raised by enumeration when SPM is 4.
            NumUN = 1

            Send("uni2") 'Determine if a unit is attached
            ReceiveOK()

            Send("ver")

            ' VER is used later: its numeric value gates the CTY override, and a leading 'P' skips
            ' the mont and sdc queries.
            VER = Receive(False, "1.06")

            Send("eqp")
            Dim s As String = Receive(False, EQP.ToString)
            ' A reply containing '?' is treated as unsupported and gives 0. Otherwise the number
            ' is masked to 0..255 to fit the Byte field, so a reply of 260 becomes 4.
            If InStr(s, "?") = 0 Then
                EQP = Val(s) And 255
            Else
                EQP = 0
            End If

            Send("cty")
            CTY = Convert.ToChar(Receive(False, CTY.ToString).Substring(0, 1))
            ' Firmware whose numeric version is 1.12 or below, with EQP 0, is forced to type 'R'
            ' whatever it reported. BaseCTY records the type as decided here.
            If Val(VER) <= 1.12 And EQP = 0 Then CTY = "R"c
            BaseCTY = CTY

            Send("spm")
            s = Receive(False, SPM.ToString)
            If InStr(s, "?") = 0 Then
                SPM = Val(s) And 255
            Else
                SPM = 0
            End If


            If SPM = 1 Then 'Single Point Measurement scalar changes with Iris setting
                IrisPos.Enabled = True
                Send("iri")
                TBIrisPos.Text = CStr(Convert.ToSingle(Val2(Receive(False, TBIrisPos.Text)))) & "%"
            Else
                IrisPos.Enabled = False
            End If

            If SPM = 4 Then 'Single Point Mode Enumerate
                LocalSpecOp.Checked = True
                Send("enu")
                ' A unit count of 0 is treated as 1, so the loop over additional units does not
                ' run.
                NumUN = Val(Receive(False, "2"))
                If NumUN = 0 Then NumUN = 1
            End If

            Send("sch")
            s = Receive(False, SCH.ToString)
            If InStr(s, "?") = 0 Then
                SCH = Val(s) And 255
            Else
                SCH = 0
            End If

            ' A nonzero SCH means the unit reports its own wavelength range, and both ends are
            ' snapped to steps of 10. A reply of '355,1095' gives MinWL Int(35.5)*10 = 350 and
            ' MaxWL Int(109.5+0.9)*10 = 1100, and an end already on a step, such as 1100, stays
            ' put. Without SCH the fixed range 360..1100 is used.
            If SCH Then 'Determine the wavelength range
                Send("wlre")

                s = Receive(False, MinWL & "," & MaxWL)
                MinWL = Int(Val(s) / 10) * 10
                MaxWL = Int(Val(Mid(s, InStr(s, ",") + 1)) / 10 + 0.9) * 10
                NUDPlotStartWL.Value = MinWL
                NUDPlotEndWL.Value = MaxWL
            Else
                MinWL = 360
                MaxWL = 1100
            End If

            Send("cal") 'Determine if unit is calibrated
            CAL = Receive(False, "")

            ' All source and work-distance controls are reset first, so each EQP case only enables
            ' what applies. Case 6, and any EQP value without a case, leaves them all off.
            RadiantSource.Enabled = False
            RadiantSource.Checked = False
            IrradiantSource.Enabled = False
            IrradiantSource.Checked = False
            TBWorkDist.Enabled = False
            LCalOverrideScale = 1.0#

            DemoMode.Enabled = False
            TSCluster.Enabled = False

            Select Case EQP

                ' For EQP 0 and 10 the irr reply picks the mode: 0 means radiant with no work
                ' distance, and any other value is shown as the distance in mm. The irrc reply
                ' becomes LCalOverrideScale.
                Case 0, 10
                    DemoMode.Enabled = True
                    RadiantSource.Enabled = True
                    IrradiantSource.Enabled = True
                    TBWorkDist.Enabled = True
                    Send("irr")
                    s = Receive(False, "0")
                    If Val(s) = 0 Then
                        RadiantSource.Checked = True
                        TBWorkDist.Text = "----- mm"
                    Else
                        IrradiantSource.Checked = True
                        TBWorkDist.Text = Val(s) & "mm"
                    End If
                    Send("irrc")
                    LCalOverrideScale = Val(Receive(False, "1"))


                Case 1
                    DemoMode.Enabled = True
                    RadiantSource.Enabled = True
                    RadiantSource.Checked = True

                Case 2
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "50mm"

                Case 3
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "0mm"

                Case 4
                    DemoMode.Enabled = True
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "~350mm"


                Case 5
                    DemoMode.Enabled = True
                    RadiantSource.Enabled = True
                    RadiantSource.Checked = True

                Case 6

                Case 7
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "50mm"

                Case 8
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "76.67mm"

                Case 9
                    DemoMode.Enabled = True
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Enabled = True
                    Send("irr")
                    s = Receive(False, "0")
                    If Val(s) = 0 Then
                        TBWorkDist.Text = "F2 300mm"
                    Else
                        ' A nonzero irr reply is shown as an F-number plus a distance of 150 times
                        ' that value. A reply of 2 gives 'F2 300mm', the same text as the zero
                        ' case.
                        TBWorkDist.Text = "F" & Val(s).ToString("##.##") & " " & CStr(Math.Round(Val(s) * 150)) & "mm"
                    End If
                    Send("irrc")
                    LCalOverrideScale = Val(Receive(False, "1"))

                Case 11
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "76.67mm"

                Case 12
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "100mm"

                Case 13
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "250mm"

                Case 14
                    IrradiantSource.Enabled = True
                    IrradiantSource.Checked = True
                    TBWorkDist.Text = "6.45mm"

            End Select

            ' CTY 'F' overrides the EQP choices and disables both source options.
            If CTY = "F" Then
                RadiantSource.Enabled = False
                IrradiantSource.Enabled = False
                RadiantSource.Checked = False
                IrradiantSource.Checked = False

            End If

            ' PTY defaults to '0', and a '?' reply disables the three options and leaves centroid
            ' checked. A first character of '1' selects peak, '2' selects center, and anything
            ' else selects centroid.
            PTY = "0"
            Send("pty")
            s = Receive(False, "0")
            If InStr(s, "?") = 0 Then
                PTY = Mid(s, 1, 1)
                PTYCentroid.Enabled = True : PTYPeak.Enabled = True : PTYCenter.Enabled = True
            Else
                PTYCentroid.Enabled = False : PTYPeak.Enabled = False : PTYCenter.Enabled = False
            End If

            PTYCentroid.Checked = False : PTYPeak.Checked = False : PTYCenter.Checked = False
            If PTY = "1" Then
                PTYPeak.Checked = True
            ElseIf PTY = "2" Then
                PTYCenter.Checked = True
            Else
                PTYCentroid.Checked = True
            End If

            SetUpWavelengthText()

            Send("slm") 'Get Single LED Mode setting
            SLM = Val(Receive(False, "100"))

            Send("npl") 'Get Number of PRF Levels
            NPL = Val(Receive(False, "70"))

            Send("usn") 'Get Unit Serial Number
            USN = Receive(False, USN)

            Send("fbk") 'Get Feedback state: 1 = enabled, 0 = disabled
            FeedbackEnabled.Checked = Convert.ToBoolean(Val(Receive(False, "1")))

            Send("asa0")
            ReceiveOK()

            ' For versions starting with 'P', MON is set to True without a query.
            If VER.Substring(0, 1) = "P" Then
                MON = True
            Else
                Send("mont")
                MON = Val(Receive(False, "0")) = 1
            End If


            If MON Then
                TBtL.Text = "LED/λMon Temp"
                TBtT.Text = "LED/λMon TEC"
            Else
                TBtL.Text = "LED Temp"
                TBtT.Text = "LED TEC"
            End If

            ' The longer 4 s timeout covers the grp1, sob and sdc replies; it drops to 1 s
            ' afterwards.
            SP.ReadTimeout = 4000

            'Get think factors for X,Y,Z and calculate new target XYZ for this ILLumanant
            Send("grp1") : ReceiveOK()
            ' sob2 or sob10 is sent to match the form's tristimulus choice.
            If TriStimIs2.Checked Then Send("sob2") Else Send("sob10")
            ReceiveOK()

            If VER.Substring(0, 1) = "P" Then
                SDC = "00000000"
            Else
                Send("sdc") 'Get Spectral Data CRC
                SDC = Receive(False, SDC)
                ' Only the text before the first comma is kept, because SDC becomes part of the
                ' cache file name.
                If InStr(SDC, ",") Then SDC = Mid(SDC, 1, InStr(SDC, ",") - 1)
            End If

            SP.ReadTimeout = 1000

            ' In simulation the CCL came from the file, so the unit is not asked for it.
            If Sim = False Then

                For i As Integer = 0 To NUM_CHAN - 1
                    CCL(i, 0) = 0 : CCL(i, 1) = 0 : CCL(i, 2) = 0
                    ChModified(i) = False
                Next

                ' The first reply line after ccl is read and dropped. Each following line
                ' 'chan,a,b,c' fills CCL(chan-1); for example, '3,520,35,0' sets CCL(2,0)=520,
                ' CCL(2,1)=35 and CCL(2,2)=0, because Val stops at each comma. An empty reply ends
                ' the list.
                Send("ccl")
                Receive(True, "Ok")
                Do
                    s = Receive(True, "Ok")
                    If s = "" Then Exit Do
                    Dim ich As Integer = Val(s) - 1
                    s = Mid(s, InStr(s, ",") + 1) : CCL(ich, 0) = Val(s)
                    s = Mid(s, InStr(s, ",") + 1) : CCL(ich, 1) = Val(s)
                    s = Mid(s, InStr(s, ",") + 1) : CCL(ich, 2) = Val(s)
                Loop

            End If

            If Sim = False Then

                ' The cache file sits in the current directory and is keyed by serial number and
                ' CRC, so a different CRC on the unit leads to a new file and a fresh sync.
                Dim SpecFileName As String = "SpectralCal_" & USN & "_" & SDC & ".bin"

                If File.Exists(SpecFileName) Then 'Read binary file if available

                    Dim x As FileInfo = My.Computer.FileSystem.GetFileInfo(SpecFileName)
                    ' Files of the headerless length go to the old-format reader below, and all
                    ' others go through the versioned reader.
                    If x.Length <> 1238952 Then

                        Using SDF As BinaryReader = New BinaryReader(File.Open(SpecFileName, FileMode.Open))

                            'Read version of this file
                            Dim SDFV As Integer = SDF.ReadInt32

                            'Disregard if version is later than 1
                            If SDFV > 1 Then
                                MsgBox("Spectral data file is of a later format and cannot be used.", vbOKOnly, Title:="Error Loading Spectral Calibration Data File")
                                TBI.Text = "" : GoTo Fini
                            End If


                            Dim TmpMinWL As Integer = SDF.ReadInt32
                            Dim TmpMaxWL As Integer = SDF.ReadInt32
                            Dim TmpCTY As Char = SDF.ReadChar
                            Dim TmpEQP As Byte = SDF.ReadByte
                            Dim TmpSPM As Byte = SDF.ReadByte

                            ' On a mismatch the user chooses: Yes replaces MinWL, MaxWL, CTY, EQP
                            ' and SPM with the file's values, and No keeps the unit's values.
                            If TmpMinWL <> MinWL Or TmpMaxWL <> MaxWL Or TmpCTY <> CTY Or TmpEQP <> EQP Or TmpSPM <> SPM Then
                                If MsgBox("WARNING - Parameter mismatch between spectral data file and RS-7, use the file's values?" & vbNewLine &
                                        vbTab & "PARAM" & vbTab & "FILE" & vbTab & "RS-7" & vbNewLine &
                                        vbTab & "MinWL" & vbTab & TmpMinWL & vbTab & MinWL & vbNewLine &
                                        vbTab & "MaxWL" & vbTab & TmpMaxWL & vbTab & MaxWL & vbNewLine &
                                        vbTab & "CTY" & vbTab & TmpCTY & vbTab & CTY & vbNewLine &
                                        vbTab & "EQP" & vbTab & TmpEQP & vbTab & EQP & vbNewLine &
                                        vbTab & "SPM" & vbTab & TmpSPM & vbTab & SPM,
                                       vbYesNo, Title:="Spectral Calibration File <-> RS-7 Mismatch") = MsgBoxResult.Yes Then
                                    MinWL = TmpMinWL : MaxWL = TmpMaxWL : CTY = TmpCTY : EQP = TmpEQP : SPM = TmpSPM
                                End If
                            End If

                            Dim TmpCCL(NUM_CHAN - 1, 2) As Integer
                            For ch As Integer = 0 To NUM_CHAN - 1 'Read CCL array
                                TmpCCL(ch, 0) = SDF.ReadInt32
                                TmpCCL(ch, 1) = SDF.ReadInt32
                                TmpCCL(ch, 2) = SDF.ReadInt32
                            Next
                            ' One differing channel is enough: the user is warned once and the
                            ' whole CCL table is replaced with the file's, so the channel mask
                            ' used for the level records matches what was written.
                            For ch As Integer = 0 To NUM_CHAN - 1
                                If TmpCCL(ch, 0) <> CCL(ch, 0) Or TmpCCL(ch, 1) <> CCL(ch, 1) Or TmpCCL(ch, 2) <> CCL(ch, 2) Then
                                    MsgBox("WARNING - CCL data mismatch between spectral data file and RS-7.", vbOKOnly, Title:="CCL File Data <-> RS-7 CCL List Mismatch")
                                    For ch2 As Integer = 0 To NUM_CHAN - 1
                                        CCL(ch2, 0) = TmpCCL(ch2, 0)
                                        CCL(ch2, 1) = TmpCCL(ch2, 1)
                                        CCL(ch2, 2) = TmpCCL(ch2, 2)
                                    Next
                                    Exit For
                                End If
                            Next

                            ' Uses the same record layout as the offline reader, but version 1
                            ' records are rejected when the count is above 1801 instead of when
                            ' the end wavelength passes 2000.
                            For ch As Integer = 0 To NUM_CHAN - 1
                                If CCL(ch, 0) = 0 Then GoTo NextChannel

                                If SDFV = 0 Then
                                    sdata(ch, 11, 0) = -1
                                    sdata(ch, 12, 0) = -1
                                    For l As Integer = 0 To 10
                                        For i As Integer = MinWL To MaxWL : sdata(ch, l, i) = SDF.ReadSingle : Next i
                                    Next
                                Else
                                    ' Version 1 files are read as NUM_LEVEL level records per active
                                    ' channel, as the writer emits them when SCH is nonzero.
                                    For l As Integer = 0 To NUM_LEVEL - 1
                                        sdata(ch, l, 0) = -1
                                        Dim StartWL As Integer = SDF.ReadUInt16
                                        Dim NumWLs As Integer = SDF.ReadUInt16
                                        If StartWL <> 0 Then
                                            If StartWL < 200 Or StartWL > 2000 Or NumWLs > 1801 Then
                                                MsgBox("Error reading SpectralData.bin file at channel " & ch + 1 & ", level " & l & vbNewLine & "Start WL = " & StartWL & vbNewLine & "   Count = " & NumWLs)
                                                TBI.Text = "" : GoTo Fini
                                            End If
                                            For i As Integer = 0 To 2000 : sdata(ch, l, i) = 0 : Next
                                            For i As Integer = StartWL To StartWL + NumWLs - 1 : sdata(ch, l, i) = SDF.ReadSingle : Next
                                        End If
                                    Next
                                End If
NextChannel:
                            Next

                        End Using

                        ' Skips both the old-format reader and the sync from the unit.
                        GoTo SDLoaded

                    End If

                    'Old File Format
                    Using SDF As BinaryReader = New BinaryReader(File.Open(SpecFileName, FileMode.Open))
                        ' Headerless files carry no CCL table, so the CCL just read from the unit
                        ' decides which channels have records.
                        For ch As Integer = 0 To NUM_CHAN - 1 'Read spectral data
                            If CCL(ch, 0) <> 0 Then
                                For l As Integer = 0 To 10
                                    For i As Integer = MinWL To MaxWL : sdata(ch, l, i) = SDF.ReadSingle : Next
                                Next l
                            End If
                        Next ch
                    End Using

                Else

                    ' With no cache file, the unit's wavelength range is set and stm0 is sent.
                    ' Then every level of every active channel is fetched, and the result is saved
                    ' as a new cache file.
                    Send("wlr" & MinWL & " " & MaxWL)
                    ReceiveOK()

                    Send("stm0")
                    ReceiveOK()

                    SaveColor = TBI.BackColor

                    ' Levels 11 and 12 are flagged absent first, because only 11 levels are
                    ' fetched when SCH is 0; when SCH is set, all NUM_LEVEL levels are fetched and
                    ' replace the flags.
                    For ch As Integer = 0 To NUM_CHAN - 1
                        sdata(ch, 11, 0) = -1 'Assume not even done
                        sdata(ch, 12, 0) = -1 'Assume not even done

                        If CCL(ch, 0) <> 0 Then
                            TBI.Text = "PLEASE WAIT - PERFORMING SPECTRAL CAL SYNC CH" & (ch + 1)
                            Dim NUML As Integer = 11
                            If SCH > 0 Then NUML = NUM_LEVEL

                            For l As Integer = 0 To NUML - 1

                                ' DoEvents keeps the window responsive, and switching to and from
                                ' yellow on each level shows progress.
                                Application.DoEvents()
                                If TBI.BackColor = Color.Yellow Then
                                    TBI.BackColor = SaveColor
                                Else
                                    TBI.BackColor = Color.Yellow
                                End If
                                TBI.Update()

                                ' get selects the channel (1-based) and the level on the unit
                                ' before the spectrum is requested.
                                Send("get" & (ch + 1) & " " & l)
                                ReceiveOK()

                                ' tsp returns one comma-separated line covering MinWL..MaxWL, with
                                ' the last value ended by CRLF. For 360..1100 that is 740
                                ' comma-ended fields and one more. Index 0 is set to 0 to mark the
                                ' level present.
                                If SCH = 0 Then
                                    Send("tsp")
                                    Receive(True, "Ok")
                                    For i As Integer = MinWL To MaxWL - 1 : sdata(ch, l, i) = Val(SP.ReadTo(",")) : Next
                                    TBPL.Text = ch
                                    TBPL.Update()

                                    sdata(ch, l, MaxWL) = Val(SP.ReadTo(vbCrLf))
                                    sdata(ch, l, 0) = 0

                                Else
                                    ' tspe returns a start wavelength, a count and then the
                                    ' values. For start 400 and count 3, the loop reads indexes
                                    ' 400 and 401 up to commas and leaves i at 402 for the
                                    ' CRLF-ended last value. A start of 0 leaves the level flagged
                                    ' absent.
                                    Send("tspe")
                                    Receive(True, "Ok")
                                    Dim SWL As Integer = Val(Receive(True, "Ok"))
                                    Dim NB As Integer = Val(Receive(True, "Ok"))

                                    If SWL Then
                                        Dim i As Integer
                                        For i = 0 To 2000 : sdata(ch, l, i) = 0 : Next
                                        For i = SWL To SWL + NB - 2
                                            sdata(ch, l, i) = Val(SP.ReadTo(","))
                                        Next
                                        sdata(ch, l, i) = Val(SP.ReadTo(vbCrLf))
                                    End If

                                End If

                            Next
                        End If

                    Next ch

                    TBI.Text = ""
                    TBI.BackColor = SaveColor


                    'Save file after aquiring data
                    Using SDF As BinaryWriter = New BinaryWriter(File.Open(SpecFileName, FileMode.Create))

                        ' Writes the same layout the readers expect, with SCH stored in the
                        ' version field.
                        SDF.Write(Convert.ToUInt32(SCH)) 'File version for use by later versions

                        SDF.Write(MinWL)
                        SDF.Write(MaxWL)
                        SDF.Write(CTY)
                        SDF.Write(EQP)
                        SDF.Write(SPM)

                        For ch As Integer = 0 To NUM_CHAN - 1 'Write CCL array
                            SDF.Write(CCL(ch, 0))
                            SDF.Write(CCL(ch, 1))
                            SDF.Write(CCL(ch, 2))
                        Next


                        ' With SCH 0, full MinWL..MaxWL rows are written for 11 levels; otherwise
                        ' each of the NUM_LEVEL levels is trimmed to its nonzero span.
                        Dim NUML As Integer = 11
                        If SCH > 0 Then NUML = NUM_LEVEL

                        For ch As Integer = 0 To NUM_CHAN - 1
                            If CCL(ch, 0) = 0 Then GoTo NextChannel2
                            For l As Integer = 0 To NUML - 1
                                If SCH = 0 Then
                                    For i As Integer = MinWL To MaxWL : SDF.Write(Convert.ToSingle(sdata(ch, l, i))) : Next
                                Else
                                    Dim i As Integer
                                    ' Finds the first and last nonzero samples. If values are
                                    ' nonzero from 400 to 700, i is 400 and ii becomes 700-400+1 =
                                    ' 301, so the record is 400, 301 and then 301 Singles. Zero
                                    ' samples inside the span are still written.
                                    For i = MinWL To MaxWL
                                        If sdata(ch, l, i) <> 0 Then Exit For
                                    Next
                                    If i <= MaxWL Then
                                        Dim ii As Integer
                                        For ii = MaxWL To MinWL Step -1
                                            If sdata(ch, l, ii) <> 0 Then Exit For
                                        Next
                                        ii = ii - i + 1
                                        SDF.Write(Convert.ToUInt16(i))
                                        SDF.Write(Convert.ToUInt16(ii))
                                        For w As Integer = i To i + ii - 1
                                            SDF.Write(Convert.ToSingle(sdata(ch, l, w)))
                                        Next
                                    Else
                                        ' An all-zero level writes start 0 and count 0, which the
                                        ' readers keep as absent.
                                        SDF.Write(Convert.ToUInt16(0))
                                        SDF.Write(Convert.ToUInt16(0))
                                    End If
                                End If
                            Next
NextChannel2:
                        Next
                    End Using

                End If

            End If

SDLoaded:
            ' Any channel whose third CCL value is below -1 turns on the cluster selector, which
            ' defaults to all.
            For ch As Integer = 0 To NUM_CHAN - 1
                If CCL(ch, 2) < -1 Then TSCluster.Enabled = True : TBCluster.Text = "0 (All)" : Exit For
            Next

            ' Each further unit UN takes the channel block starting at (UN-1)*PHY_CHAN; for UN 2
            ' that is PHY_CHAN..2*PHY_CHAN-1. The locals start with defaults that the s-prefixed
            ' queries below replace.
            For UN = 2 To NumUN

                Dim VER2 As String = "1.32"
                Dim EQP2 As Byte = 0
                Dim CTY2 As Char = "R"c
                Dim SPM2 As Byte = 5
                Dim SCH2 As Byte = 0
                Dim MinWL2 As Integer = 360
                Dim MaxWL2 As Integer = 1100
                Dim CAL2 As String = "NONE"
                Dim SDC2 As String = "00000000"
                Dim USN2 As String = "NONE"
                Dim ChBase As Integer = (UN - 1) * PHY_CHAN
                Dim ChLimit As Integer = ChBase + PHY_CHAN
                ' sdata, CHXYZ and CCL are ReDimmed without Preserve to grow their first
                ' dimension, so sdata and CCL are cloned first and copied back for the channels
                ' that already existed. The copy loop uses the old NUM_CHAN, which is why NUM_CHAN
                ' is updated only afterwards.
                Dim sdata2(,,) As Double = sdata.Clone
                Dim CCL2(,) As Integer = CCL.Clone
                ReDim sdata(ChLimit - 1, NUM_LEVEL - 1, 2000)
                ReDim CHXYZ(ChLimit - 1, NUM_LEVEL - 1, 2) 'Channel XYZ color array (after Lum Scale Math)
                ReDim CCL(ChLimit - 1, 2)
                ReDim Preserve SCP(ChLimit - 1)
                ReDim Preserve SCPSnapshot(ChLimit - 1)

                ReDim Preserve SimSCP(ChLimit - 1)
                ReDim Preserve LSQ_pwr(ChLimit - 1)
                ReDim Preserve LIN(ChLimit - 1)
                ReDim Preserve FWHM(ChLimit - 1)
                ReDim Preserve SBCH(ChLimit - 1)
                ReDim Preserve SBCHOrder(ChLimit - 1)
                ReDim Preserve ChModified(ChLimit - 1)
                For ch As Integer = 0 To NUM_CHAN - 1
                    CCL(ch, 0) = CCL2(ch, 0) : CCL(ch, 1) = CCL2(ch, 1) : CCL(ch, 2) = CCL2(ch, 2)
                    For l As Integer = 0 To NUM_LEVEL - 1
                        For i As Integer = 0 To 2000 : sdata(ch, l, i) = sdata2(ch, l, i) : Next
                    Next
                Next
                NUM_CHAN = ChLimit

                sSend("ver")
                VER2 = sReceive(False, VER2)

                sSend("eqp")
                EQP2 = Val(sReceive(False, EQP2.ToString)) And 255

                sSend("cty")
                CTY2 = Convert.ToChar(sReceive(False, CTY2).Substring(0, 1))

                sSend("spm")
                SPM2 = Val(sReceive(False, SPM2.ToString)) And 255

                sSend("sch")
                SCH2 = Val(sReceive(False, SCH2.ToString)) And 255

                If SCH2 Then 'Determine the wavelength range
                    sSend("wlre")
                    s = sReceive(False, MinWL2 & "," & MaxWL2)
                    MinWL2 = Int(Val(s) / 10) * 10
                    MaxWL2 = Int(Val(Mid(s, InStr(s, ",") + 1)) / 10 + 0.9) * 10
                    ' The shared range widens to cover every unit, while MinWL2 and MaxWL2 keep
                    ' this unit's own range for its sync and cache file.
                    MinWL = Min(MinWL, MinWL2)
                    MaxWL = Max(MaxWL, MaxWL2)
                    NUDPlotStartWL.Value = MinWL
                    NUDPlotEndWL.Value = MaxWL
                Else
                    MinWL2 = 360
                    MaxWL2 = 1100
                End If

                sSend("cal")
                CAL2 = sReceive(False, CAL2)

                sSend("usn") 'Get Unit Serial Number
                USN2 = sReceive(False, USN)

                sSend("asa0")
                sReceiveOK()

                SP.ReadTimeout = 4000

                'Get think factors for X,Y,Z and calculate new target XYZ for this ILLumanant
                sSend("grp1") : sReceiveOK()
                sSend("sdc") 'Get Spectral Data CRC
                SDC2 = sReceive(False, SDC)
                If InStr(SDC2, ",") Then SDC2 = Mid(SDC2, 1, InStr(SDC2, ",") - 1)

                SP.ReadTimeout = 1000

                'CCL will be zeros since these are slaves...
                For i As Integer = ChBase To ChLimit - 1
                    CCL(i, 0) = 0 : CCL(i, 1) = 0 : CCL(i, 2) = 0
                    ChModified(i) = False
                Next

                If Sim = False Then
                    sSend("ccl")
                    sReceive(True, "Ok")
                    Do
                        s = sReceive(True, "Ok")
                        If s = "" Then Exit Do
                        ' The unit numbers its channels from 1 within itself, and adding ChBase
                        ' places them in its block.
                        Dim ich As Integer = Val(s) - 1 + ChBase
                        s = Mid(s, InStr(s, ",") + 1) : CCL(ich, 0) = Val(s)
                        s = Mid(s, InStr(s, ",") + 1) : CCL(ich, 1) = Val(s)
                        s = Mid(s, InStr(s, ",") + 1) : CCL(ich, 2) = Val(s)
                    Loop
                End If


                If Sim = False Then

                    ' Each unit has its own cache file, keyed by its own serial number and CRC.
                    Dim SpecFileName As String = "SpectralCal_" & USN2 & "_" & SDC2 & ".bin"

                    If File.Exists(SpecFileName) Then 'Read binary file if available

                        Using SDF As BinaryReader = New BinaryReader(File.Open(SpecFileName, FileMode.Open))

                            'Read version of this file
                            Dim SDFV As Integer = SDF.ReadInt32

                            'Disregard if version is later than 1
                            If SDFV > 1 Then
                                MsgBox("Spectral data file is of a later format and cannot be used.", vbOKOnly, Title:="Error Loading Spectral Calibration Data File")
                                TBI.Text = "" : GoTo Fini
                            End If

                            Dim TmpMinWL As Integer = SDF.ReadInt32
                            Dim TmpMaxWL As Integer = SDF.ReadInt32
                            Dim TmpCTY As Char = SDF.ReadChar
                            Dim TmpEQP As Byte = SDF.ReadByte
                            Dim TmpSPM As Byte = SDF.ReadByte

                            If TmpMinWL <> MinWL2 Or TmpMaxWL <> MaxWL2 Or TmpCTY <> CTY2 Or TmpEQP <> EQP2 Or TmpSPM <> SPM2 Then
                                If MsgBox("WARNING - Parameter mismatch between spectral data file and RS-7, use the file's values?" & vbNewLine &
                                        vbTab & "PARAM" & vbTab & "FILE" & vbTab & "RS-7" & vbNewLine &
                                        vbTab & "MinWL" & vbTab & TmpMinWL & vbTab & MinWL2 & vbNewLine &
                                        vbTab & "MaxWL" & vbTab & TmpMaxWL & vbTab & MaxWL2 & vbNewLine &
                                        vbTab & "CTY" & vbTab & TmpCTY & vbTab & CTY2 & vbNewLine &
                                        vbTab & "EQP" & vbTab & TmpEQP & vbTab & EQP2 & vbNewLine &
                                        vbTab & "SPM" & vbTab & TmpSPM & vbTab & SPM2,
                                       vbYesNo, Title:="Spectral Calibration File <-> RS-7 Mismatch") = MsgBoxResult.Yes Then
                                    MinWL2 = TmpMinWL : MaxWL2 = TmpMaxWL : CTY2 = TmpCTY : EQP2 = TmpEQP : SPM2 = TmpSPM
                                End If
                            End If

                            ' This file's CCL table holds only one unit's PHY_CHAN rows, which are
                            ' compared against this unit's block.
                            Dim TmpCCL(PHY_CHAN - 1, 2) As Integer
                            For ch As Integer = 0 To PHY_CHAN - 1 'Read CCL array
                                TmpCCL(ch, 0) = SDF.ReadInt32
                                TmpCCL(ch, 1) = SDF.ReadInt32
                                TmpCCL(ch, 2) = SDF.ReadInt32
                            Next

                            'Look for a CCL change
                            For ch As Integer = 0 To PHY_CHAN - 1
                                If TmpCCL(ch, 0) <> CCL(ch + ChBase, 0) Or TmpCCL(ch, 1) <> CCL(ch + ChBase, 1) Or TmpCCL(ch, 2) <> CCL(ch + ChBase, 2) Then
                                    MsgBox("WARNING - CCL data mismatch between spectral data file and RS-7.", vbOKOnly, Title:="CCL File Data <-> RS-7 CCL List Mismatch")
                                    For ch2 As Integer = 0 To PHY_CHAN - 1
                                        CCL(ch2 + ChBase, 0) = TmpCCL(ch2, 0)
                                        CCL(ch2 + ChBase, 1) = TmpCCL(ch2, 1)
                                        CCL(ch2 + ChBase, 2) = TmpCCL(ch2, 2)
                                    Next
                                    Exit For
                                End If
                            Next

                            For ch As Integer = ChBase To ChLimit - 1
                                If CCL(ch, 0) = 0 Then GoTo NextChannel3

                                If SDFV = 0 Then
                                    sdata(ch, 11, 0) = -1
                                    sdata(ch, 12, 0) = -1
                                    For l As Integer = 0 To 10
                                        For i As Integer = MinWL To MaxWL : sdata(ch, l, i) = SDF.ReadSingle : Next i
                                    Next
                                Else
                                    For l As Integer = 0 To NUM_LEVEL - 1
                                        sdata(ch, l, 0) = -1
                                        Dim StartWL As Integer = SDF.ReadUInt16
                                        Dim NumWLs As Integer = SDF.ReadUInt16
                                        If StartWL <> 0 Then
                                            If StartWL < 200 Or StartWL > 2000 Or NumWLs > 1801 Then
                                                MsgBox("Error reading SpectralData.bin file at channel " & ch + 1 & ", level " & l & vbNewLine & "Start WL = " & StartWL & vbNewLine & "   Count = " & NumWLs)
                                                TBI.Text = "" : GoTo Fini
                                            End If
                                            For i As Integer = 0 To 2000 : sdata(ch, l, i) = 0 : Next
                                            For i As Integer = StartWL To StartWL + NumWLs - 1 : sdata(ch, l, i) = SDF.ReadSingle : Next
                                        End If
                                    Next
                                End If
NextChannel3:
                            Next

                        End Using

                        GoTo SDLoaded2

                    End If

                    ' With no cache file for this unit, the same sync as for the first unit runs,
                    ' but channels are addressed by their number within the unit, ch Mod PHY_CHAN
                    ' + 1. With ChBase equal to PHY_CHAN, channel PHY_CHAN+2 is requested as
                    ' channel 3.
                    sSend("wlr" & MinWL2 & " " & MaxWL2)
                    sReceiveOK()

                    sSend("stm0")
                    sReceiveOK()

                    SaveColor = TBI.BackColor

                    For ch As Integer = ChBase To ChLimit - 1
                        sdata(ch, 11, 0) = -1 'Assume not even done
                        sdata(ch, 12, 0) = -1 'Assume not even done

                        If CCL(ch, 0) <> 0 Then
                            TBI.Text = "PLEASE WAIT - PERFORMING SPECTRAL CAL SYNC CH" & (ch Mod PHY_CHAN + 1)
                            Dim NUML As Integer = 11
                            If SCH2 > 0 Then NUML = NUM_LEVEL

                            For l As Integer = 0 To NUML - 1

                                Application.DoEvents()
                                If TBI.BackColor = Color.Yellow Then
                                    TBI.BackColor = SaveColor
                                Else
                                    TBI.BackColor = Color.Yellow
                                End If
                                TBI.Update()

                                sSend("get" & (ch Mod PHY_CHAN + 1) & " " & l)
                                sReceiveOK()

                                If SCH2 = 0 Then
                                    sSend("tsp")
                                    sReceive(True, "Ok")
                                    For i As Integer = MinWL2 To MaxWL2 - 1 : sdata(ch, l, i) = Val(SP.ReadTo(",")) : Next
                                    TBPL.Text = ch
                                    TBPL.Update()

                                    sdata(ch, l, MaxWL2) = Val(SP.ReadTo(vbCrLf))
                                    sdata(ch, l, 0) = 0

                                Else
                                    sSend("tspe")
                                    Dim SWL As Integer = Val(sReceive(False, "Ok"))
                                    Dim NB As Integer = Val(sReceive(True, "Ok"))

                                    ' The 750 ms timeout set here stays in force for later reads
                                    ' until another timeout is set.
                                    SP.ReadTimeout = 750
                                    If SWL Then
                                        SP.ReadTo("\") ' Data starts with a line feed character and Val() can't handle that
                                        Dim i As Integer
                                        For i = 0 To 2000 : sdata(ch, l, i) = 0 : Next
                                        For i = SWL To SWL + NB - 2
                                            sdata(ch, l, i) = Val(SP.ReadTo(","))
                                        Next
                                        sdata(ch, l, i) = Val(SP.ReadTo(vbCrLf))
                                    End If

                                End If

                            Next
                        End If

                    Next ch

                    TBI.Text = ""
                    TBI.BackColor = SaveColor


                    'Save file after aquiring data
                    Using SDF As BinaryWriter = New BinaryWriter(File.Open(SpecFileName, FileMode.Create))

                        ' This unit's file stores its own range, type and block of CCL rows.
                        SDF.Write(Convert.ToUInt32(SCH2)) 'File version for use by later versions
                        SDF.Write(MinWL2)
                        SDF.Write(MaxWL2)
                        SDF.Write(CTY2)
                        SDF.Write(EQP2)
                        SDF.Write(SPM2)

                        For ch As Integer = ChBase To ChLimit - 1 'Write CCL array
                            SDF.Write(CCL(ch, 0))
                            SDF.Write(CCL(ch, 1))
                            SDF.Write(CCL(ch, 2))
                        Next


                        Dim NUML As Integer = 11
                        If SCH2 > 0 Then NUML = NUM_LEVEL

                        For ch As Integer = ChBase To ChLimit - 1
                            If CCL(ch, 0) = 0 Then GoTo NextChannel4
                            For l As Integer = 0 To NUML - 1
                                If SCH2 = 0 Then
                                    For i As Integer = MinWL To MaxWL : SDF.Write(Convert.ToSingle(sdata(ch, l, i))) : Next
                                Else
                                    Dim i As Integer
                                    For i = MinWL To MaxWL
                                        If sdata(ch, l, i) <> 0 Then Exit For
                                    Next
                                    If i <= MaxWL Then
                                        Dim ii As Integer
                                        For ii = MaxWL To MinWL Step -1
                                            If sdata(ch, l, ii) <> 0 Then Exit For
                                        Next
                                        ii = ii - i + 1
                                        SDF.Write(Convert.ToUInt16(i))
                                        SDF.Write(Convert.ToUInt16(ii))
                                        For w As Integer = i To i + ii - 1
                                            SDF.Write(Convert.ToSingle(sdata(ch, l, w)))
                                        Next
                                    Else
                                        SDF.Write(Convert.ToUInt16(0))
                                        SDF.Write(Convert.ToUInt16(0))
                                    End If
                                End If
                            Next
NextChannel4:
                        Next
                    End Using

                End If

SDLoaded2:

            Next UN

            ' After all units are read, the third CCL values of channels beyond the first unit are
            ' offset by their unit's base. For the third unit, ch/PHY_CHAN truncates to 2, so
            ' 2*PHY_CHAN is added; values of zero stay zero.
            For ch As Integer = PHY_CHAN To NUM_CHAN - 1
                If CCL(ch, 2) Then CCL(ch, 2) = CCL(ch, 2) + Truncate(ch / PHY_CHAN) * PHY_CHAN 'Add 64 to CCL if 2nd or subsequent RS-7 unit found
            Next

            ' ItsASWIRUnit is set when any channel's second CCL value lies strictly between 1100
            ' and ITS_A_WHITE_LED.
            ItsASWIRUnit = False
            For ch As Integer = 0 To NUM_CHAN - 1
                If CCL(ch, 1) > 1100 And CCL(ch, 1) < ITS_A_WHITE_LED Then ItsASWIRUnit = True : Exit For
            Next

            BaseCTY = CTY

            ' With channels, range and spectra in place, the display setup runs. The target
            ' spectrum and illuminant arrays are reset to unity so no earlier target carries over.
            SetATF(True)

            SetPhotoUnitsText()

            SetUpScrollBars()

            TBTargSpec.Text = "[none/Unity]"

            CMBIllum.SelectedIndex = -1
            CMBIllum.Text = "Select Illuminant"
            TBTargScalar.Text = "1"
            LastTBTargScalar = TBTargScalar.Text
            For NORM As Integer = 0 To BaseTSP.GetUpperBound(0)
                BaseTSP(NORM) = 1
            Next

            For NORM As Integer = 0 To Illuminant.GetUpperBound(0)
                Illuminant(NORM) = 1
            Next


            SetUpTriStim()

            ' GetPresets receives the unit's current preset number, or -1 when the unit reports
            ' NONE.
            Send("pre") 'Get current preset in scrollbars
            Dim CrPre As Integer = -1
            s = Receive(False, "NONE")

            If s <> "NONE" Then CrPre = Val(s)
            GetPresets(CrPre)

            GetSCP()

            TakeSnapShot()

            UpdatePlot(False, False, False)

            UpdateInfo(False)

            Dont = False

            Send("alac")
            ReceiveOK()

        Catch ex As Exception
            ' Any exception during setup is shown blinking in the status box, and the handler ends
            ' at Fini.
            BlinkTBI(ex.Message, True)
            GoTo Fini
        End Try

        ' In simulation the status shows the serial number and CRC from the file name. The file
        ' path is stored and saved so the next Offline choice reopens it without a dialog.
        If Sim Then
            TBI.Text = "OPERATING OFFLINE SIMULATING RS-7 SERIAL# " & USN & " CRC32 " & SDC
            LocalSpecOp.Checked = True
            SimFilename = OFDSpecData.FileName
            SaveStuff()
        Else
            TBI.Text = "CONNECTED"
        End If

        Exit Sub

' Every failure path ends here and closes the port if it is open; the status text is left as the
' error set it.
Fini:
        If SP.IsOpen Then
            SP.Close()
        End If

    End Sub

End Class
