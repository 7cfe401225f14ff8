' Job 8: presets (store through PresetDialog, select, delete) and All Off.
Public Class PresetTests

    <Fact>
    Public Sub StoreSelectAndDeleteAPreset()
        Dim F = Connect()
        Try
            ChannelTests.OneChannelOn(F)
            ' The answer is queued before BStore is clicked, so the timer finds the PresetDialog
            ' once it opens modally. Slot 7 and its description become the list entry "7 Green
            ' only".
            AnswerNextDialog(Sub(D)
                                 Dim P As GalroVio.PresetDialog = D
                                 P.CMBPreset.SelectedIndex = 7
                                 P.TBDescription.Text = "Green only"
                             End Sub)
            F.BStore.PerformClick()
            Assert.Contains("7 Green only", F.CMBPreset.Items.Cast(Of String))

            F.BAllOff.PerformClick()
            ' All Off brings the power level down to 0.00.
            Assert.Equal("0.00", F.TBPL.Text)
            F.CMBPreset.SelectedItem = "7 Green only"
            Pump(50)
            ' Selecting the stored preset brings the power level back to 100.00.
            Assert.Equal("100.00", F.TBPL.Text)

            ' The Delete key on the preset combo removes the selected preset from the list.
            Raise(F.CMBPreset, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.DoesNotContain("7 Green only", F.CMBPreset.Items.Cast(Of String))
        Finally
            F.Close()
        End Try
    End Sub

End Class
