' Jobs 4, 5 and 7: channel sliders, the overall level slider and mouse-wheel digit editing.
Public Class ChannelTests

    ''' <summary>Drags a channel slider's thumb from the bottom (off) to the top (full power).</summary>
    Public Shared Sub DragToTop(S As AlroTo.AlroTo)
        ' Presses just above the lower arrow area. With a 150 px slider and 17 px arrows, Y = 150
        ' - 17 - 2 = 131. For short sliders the arrow allowance is capped at a third of the
        ' height.
        Dim Y As Integer = S.Height - Math.Min(SystemInformation.VerticalScrollBarArrowHeight, S.Height \ 3) - 2
        Raise(S, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, S.Width \ 2, Y, 0))
        ' The move and release go a full height above the top, so the thumb ends at the top
        ' whatever the slider's size.
        Raise(S, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, S.Width \ 2, -S.Height, 0))
        Raise(S, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, S.Width \ 2, -S.Height, 0))
        Pump(50)
    End Sub

    ''' <summary>The slider of the LED channel nearest to a wavelength, as its tooltip names it.</summary>
    Public Shared Function Nearest(F As GalroVio.Form1, nm As Integer) As AlroTo.AlroTo
        ' Val reads the leading number of each tooltip and the smallest distance wins. OrderBy
        ' keeps slider order on ties, so the earlier slider is taken.
        Return Sliders(F).OrderBy(Function(X) Math.Abs(Val(F.ToolTip1.GetToolTip(X)) - nm)).First
    End Function

    ''' <summary>All channels off, then the channels nearest to the given wavelengths at full power.</summary>
    Public Shared Function ChannelsOn(F As GalroVio.Form1, ParamArray nm() As Integer) As Integer
        ' Absolute mode is set and all channels are switched off first, so only the requested
        ' channels end up lit.
        F.RBAbs.Checked = True
        F.BAllOff.PerformClick()
        For Each W In nm
            DragToTop(Nearest(F, W))
        Next
        ' The characters of the name from index 4 on are read as a 1-based channel number and
        ' turned into a 0-based index into SCP. It is the channel of the first wavelength given.
        Return CInt(Nearest(F, nm(0)).Name.Substring(4)) - 1
    End Function

    Public Shared Function OneChannelOn(F As GalroVio.Form1) As Integer
        ' Lights the single channel nearest 530 nm.
        Return ChannelsOn(F, 530)
    End Function

    Private Shared Function SCP(F As GalroVio.Form1) As Double()
        Return Field(F, "SCP")
    End Function

    <Fact>
    Public Sub ChannelSliderSetsItsChannelOnTheDevice()
        Dim F = Connect()
        Try
            Dim Ch = OneChannelOn(F)
            ' The device's own readback (GetSCP after the command) shows the channel at the 100% limit.
            Assert.Equal(100, SCP(F)(Ch), 1)
            ' A sum of 100 shows that no other channel was left on.
            Assert.Equal(100, SCP(F).Sum, 1)
            Assert.Equal("100.00", F.TBPL.Text)
            Assert.True(F.Chart1.Series(0).Points.YValues.Max > 0)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChannelSliderSetsItsChannelOffline()
        Dim F = Offline()
        Try
            Dim Ch = OneChannelOn(F)
            Assert.Equal(100, SCP(F)(Ch), 1)
            ' TBR holds a positive number once the channel is lit offline.
            Assert.True(Val(F.TBR.Text) > 0)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LevelSliderSendsOutAndWithShiftOutc()
        Dim F = Connect()
        Try
            OneChannelOn(F)
            ' Only Maximum + 1 - LargeChange is reachable, and the bar runs opposite to the level.
            ' With Maximum 109 and LargeChange 10, the reachable top is 100, and 100 - 40 = 60
            ' gives 40%.
            F.SBLevel.Value = F.SBLevel.Maximum + 1 - F.SBLevel.LargeChange - CInt((F.SBLevel.Maximum + 1 - F.SBLevel.LargeChange) * 0.4)
            Pump(50)
            Assert.Equal(40, Val(F.TBPL.Text), 0)
            ' LocalSpecOp is cleared before the Shift drag, after which the status is expected to
            ' show an OUTC command.
            If F.LocalSpecOp.Checked Then F.LocalSpecOp.PerformClick()
            Shifted(Sub()
                        ' The same formula at 0.2: 100 - 20 = 80 gives 20%.
                        F.SBLevel.Value = F.SBLevel.Maximum + 1 - F.SBLevel.LargeChange - CInt((F.SBLevel.Maximum + 1 - F.SBLevel.LargeChange) * 0.2)
                        Pump(50)
                    End Sub)
            Assert.Equal(20, Val(F.TBPL.Text), 0)
            Assert.Contains("OUTC ", F.TBI.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MouseWheelStepsTheDigitUnderTheCaretAndSendsIt()
        Dim F = Connect()
        Try
            OneChannelOn(F)
            Type(F.TBPL, "40")
            Assert.Equal("40.00", F.TBPL.Text)
            ' xdotool, which must be on the path, focuses the form's window by its numeric handle
            ' before the text box is given focus.
            Process.Start("xdotool", "windowfocus " & F.Handle.ToInt64).WaitForExit()
            Pump(100)
            F.TBPL.Focus()
            ' Character index 1 is the units digit of "40.00". Pressing 1 px right of its left
            ' edge places the caret on that digit.
            Dim P = F.TBPL.GetPositionFromCharIndex(1)
            Raise(F.TBPL, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, P.X + 1, P.Y + 2, 0))
            ' One wheel notch up (delta 120) steps that digit by one, so 40.00 becomes 41.00, and
            ' the channel's power in SCP follows.
            Raise(F.TBPL, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, P.X + 1, P.Y + 2, 120))
            Pump(200)
            Assert.Equal("41.00", F.TBPL.Text)
            Assert.Equal(41, CType(Field(F, "SCP"), Double()).Max, 1)
        Finally
            F.Close()
        End Try
    End Sub

End Class
