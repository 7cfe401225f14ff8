Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensWithItsListsFilled()
        Dim F = Open()
        Try
            Assert.True(F.Visible)
            Assert.Equal("Offline", F.CMBCOMPort.Items(F.CMBCOMPort.Items.Count - 1))
            Assert.Equal(8, F.CMBIllum.Items.Count)
            Assert.Equal("none/Illuminant E", F.CMBIllum.Items(7))
        Finally
            F.Close()
        End Try
    End Sub

End Class
