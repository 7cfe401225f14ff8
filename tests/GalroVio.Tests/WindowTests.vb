' Job 19: resizing, and the settings saved in SLED_Settings.txt and restored at the next start.
Public Class WindowTests

    <Fact>
    Public Sub ResizeLaysOutAndSettingsComeBackAtTheNextStart()
        Dim F = Offline()
        ' The working directory is captured first so that Open can start the second form from the
        ' folder where the first one saved its settings.
        Dim Folder = Environment.CurrentDirectory
        Dim Width = F.Width + 200
        Try
            Dim ChartWidth = F.Chart1.Width, SliderWidth = Sliders(F)(0).Width
            F.Size = New Size(Width, F.Height + 100)
            ' Pump lets the resize run its layout before the widths are read.
            Pump(50)
            ' The chart takes the whole 200 pixels of extra width, while the sliders only need to
            ' grow.
            Assert.Equal(ChartWidth + 200, F.Chart1.Width)
            Assert.True(Sliders(F)(0).Width > SliderWidth)
            ' This choice must come back after the restart.
            F.TriStimIs10.PerformClick()
        Finally
            F.Close()
        End Try
        ' Closing F writes the size and the TriStimIs10 choice, and a new form reads them back.
        Dim Again = Open(Folder)
        Try
            Assert.Equal(Width, Again.Width)
            Assert.True(Again.TriStimIs10.Checked)
            Assert.StartsWith("OPERATING OFFLINE", Again.TBI.Text)
        Finally
            Again.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AMoveIsRememberedAtTheNextStart()
        Dim F = Offline()
        Dim Folder = Environment.CurrentDirectory
        Dim Place = New Point(F.Left + 40, F.Top + 30)
        F.Location = Place
        Pump(50)
        F.Close()
        Dim Again = Open(Folder)
        Try
            Assert.Equal(Place, Again.Location)
            ' Only the location was changed, so TriStimIs2 and PhotoIsMetric are expected to be
            ' checked again.
            Assert.True(Again.TriStimIs2.Checked And Again.PhotoIsMetric.Checked)
            Assert.StartsWith("OPERATING OFFLINE", Again.TBI.Text)
        Finally
            Again.Close()
        End Try
    End Sub

End Class
