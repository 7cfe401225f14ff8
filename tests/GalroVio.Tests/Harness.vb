' Test helpers: open Form1 in a working folder of its own and drive its controls as a user does.

' WinForms wants one thread: the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness

    ''' <summary>The RS-7 stand-in's serial port (tests/run.sh starts it).</summary>
    Public Port As String = If(Environment.GetEnvironmentVariable("RS7_PORT"), "/dev/ttyUSB7")

    Public Function NewFolder() As String
        Dim Folder = Path.Combine(Path.GetTempPath(), "galrovio-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>SLED_Settings.txt in the order SaveStuff writes it.</summary>
    Public Function Settings(Optional COMPort As String = "NONE", Optional SimFile As String = "", Optional Left As Integer = -1) As String
        Return String.Join(vbCrLf, {COMPort, "1000", "800", "10", CStr(Left), "True", "True", "False", "False", "True", "300mm", "0%", SimFile, "True"}) & vbCrLf
    End Function

    Public Function Open(Optional Folder As String = Nothing, Optional SettingsText As String = Nothing) As GalroVio.Form1
        Environment.CurrentDirectory = If(Folder, NewFolder())
        If SettingsText IsNot Nothing Then File.WriteAllText("SLED_Settings.txt", SettingsText)
        Dim F As New GalroVio.Form1
        F.Show()
        Pump(300)
        Return F
    End Function

    ''' <summary>Opens the program and chooses the stand-in's port in the COM list.</summary>
    Public Function Connect(Optional Folder As String = Nothing) As GalroVio.Form1
        Dim F = Open(Folder)
        F.CMBCOMPort.SelectedItem = Port
        Pump(100)
        Assert.True(F.TBI.Text = "CONNECTED", F.TBI.Text)
        Return F
    End Function

    Private CachedBin As String

    ''' <summary>Opens the program Offline with a calibration file that a connection wrote (the stand-in's, unless given).</summary>
    Public Function Offline(Optional Written As String = Nothing) As GalroVio.Form1
        If Written Is Nothing AndAlso CachedBin Is Nothing Then
            Dim F = Connect()
            F.Close()
            CachedBin = Directory.GetFiles(Environment.CurrentDirectory, "SpectralCal_*.bin")(0)
        End If
        Dim Source = If(Written, CachedBin), Folder = NewFolder()
        Dim Bin = Path.Combine(Folder, Path.GetFileName(Source))
        File.Copy(Source, Bin)
        Dim O = Open(Folder, Settings(SimFile:=Bin))
        O.CMBCOMPort.SelectedItem = "Offline"
        Pump(100)
        Assert.StartsWith("OPERATING OFFLINE", O.TBI.Text)
        Return O
    End Function

    ''' <summary>
    ''' Answers the next modal dialog the program opens: Fill runs on it, then its accept button is
    ''' pressed (a file dialog takes the FileName its owner set beforehand).
    ''' </summary>
    Public Sub AnswerNextDialog(Optional Fill As Action(Of Form) = Nothing)
        Dim Before = Application.OpenForms.Cast(Of Form).ToList
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               Dim D = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(X) X.Modal AndAlso Not Before.Contains(X))
                               If D Is Nothing Then Return
                               T.Stop()
                               If Fill IsNot Nothing Then Fill(D)
                               If D.AcceptButton IsNot Nothing Then D.AcceptButton.PerformClick() Else D.DialogResult = DialogResult.OK
                           End Sub
        T.Start()
    End Sub

    Public Sub Pump(ms As Integer)
        Dim Until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < Until
    End Sub

    ''' <summary>Raises a control's event the way WinForms does, through its protected On... method.</summary>
    Public Sub Raise(C As Object, OnMethod As String, Args As EventArgs)
        C.GetType().GetMethod(OnMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(C, {Args})
    End Sub

    ''' <summary>Types text into a box and presses Enter (a menu's box gets only KeyUp for it under Mono).</summary>
    Public Sub Type(TB As Object, Text As String)
        TB.Text = Text
        If TypeOf TB Is ToolStripTextBox Then Raise(TB, "OnKeyUp", New KeyEventArgs(Keys.Enter)) Else Raise(TB, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Pump(50)
    End Sub

    ''' <summary>Reads a private field of the form, for checks only.</summary>
    Public Function Field(F As Object, Name As String) As Object
        Return F.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(F)
    End Function

    ''' <summary>Asks the stand-in directly, on the program's open port.</summary>
    Public Function Ask(F As GalroVio.Form1, Query As String) As String
        F.Send(Query)
        Return F.Receive()
    End Function

    ''' <summary>Runs an action with the Shift key held down.</summary>
    Public Sub Shifted(A As Action)
        Process.Start("xdotool", "keydown shift").WaitForExit()
        Pump(200)
        Try
            A()
        Finally
            Process.Start("xdotool", "keyup shift").WaitForExit()
        End Try
    End Sub

    Public Function Sliders(F As GalroVio.Form1) As List(Of AlroTo.AlroTo)
        Return F.Controls.OfType(Of AlroTo.AlroTo).ToList
    End Function

End Module
