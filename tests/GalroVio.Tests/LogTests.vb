' The log window behind *=42.
Public Class LogTests

    <Fact>
    Public Sub CodeRevealsConAndTheLogShowsTheCommandsSent()
        Dim F = Connect()
        Dim Log = GalroVio.My.MyProject.Forms.LogForm
        Try
            Assert.False(F.CBCon.Visible)
            ' The code *=42 typed into the power box is what makes CBCon appear.
            Type(F.TBPL, "*=42")
            Assert.True(F.CBCon.Visible)
            F.CBCon.Checked = True
            ' LogForm is the shared default form instance, so the test can watch it.
            Assert.True(Log.Visible)
            Type(F.TBPL, "37")
            ' Each command sent is logged as "OUT" and its value on a line ending in CRLF.
            Assert.Contains("OUT 37" & vbCrLf, Log.TBD.Text)
        Finally
            F.CBCon.Checked = False
            F.Close()
        End Try
        ' Unchecking CBCon and closing the form hide the log again.
        Assert.False(Log.Visible)
    End Sub

End Class
