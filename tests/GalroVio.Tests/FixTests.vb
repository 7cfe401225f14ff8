' The chart's Fix dialog.
Public Class FixTests

    <Fact>
    Public Sub LeftDoubleClickOnTheChartOpensFix()
        Dim F = Open()
        Try
            Dim Shown As Form = Nothing
            AnswerNextDialog(Sub(D) Shown = D)
            ' The chart's protected OnMouseDoubleClick is called with the left button, two clicks,
            ' at x 200 and y 100.
            Raise(F.Chart1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 200, 100, 0))
            Assert.IsType(Of GalroVio.Fix)(Shown)
            ' The Fix dialog was caught by AnswerNextDialog and then accepted, so it is no longer
            ' visible.
            Assert.False(Shown.Visible)
        Finally
            F.Close()
        End Try
    End Sub

End Class
