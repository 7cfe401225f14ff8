' Test helpers: open Form1 in a working folder of its own and drive its controls as a user does.
Imports System.Reflection

' WinForms wants one thread: the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness

    Public Function Open(Optional Folder As String = Nothing, Optional Settings As String = Nothing) As GalroVio.Form1
        If Folder Is Nothing Then Folder = Path.Combine(Path.GetTempPath(), "galrovio-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        If Settings IsNot Nothing Then File.WriteAllText("SLED_Settings.txt", Settings)
        Dim F As New GalroVio.Form1
        F.Show()
        Pump(300)
        Return F
    End Function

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

    Public Sub Type(TB As Control, Text As String)
        TB.Text = Text
        Raise(TB, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Pump(50)
    End Sub

    Public Function Field(F As Object, Name As String) As Object
        Return F.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(F)
    End Function

End Module
