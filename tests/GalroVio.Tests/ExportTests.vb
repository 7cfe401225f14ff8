Public Class ExportTests

    <Fact>
    Public Sub OutputSpectrumIsWrittenToTheChosenFile()
        Dim F = Offline()
        Try
            Dim Target = Path.Combine(Environment.CurrentDirectory, "out.csv")
            F.SFD1.FileName = Target
            AnswerNextDialog()
            F.OutputSpectrumToolStripMenuItem.PerformClick()
            Assert.True(File.Exists(Target))
        Finally
            F.Close()
        End Try
    End Sub

End Class
