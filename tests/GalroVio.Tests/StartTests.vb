' Job 1: the program starts and its main window opens with its lists filled.
Public Class StartTests

    Private Shared Function MainWindows() As Integer
        ' xdotool prints one window id per line for each window whose name matches SpectralLED, so
        ' the count of non-empty lines is the window count.
        Dim S = Process.Start(New ProcessStartInfo("xdotool", "search --name SpectralLED") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Found = S.StandardOutput.ReadToEnd
        S.WaitForExit()
        Return Found.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    <Fact>
    Public Sub ProgramStartsWithItsMainWindowAndLists()
        ' The windows already open are counted first, so only a new one counts.
        Dim Before = MainWindows()
        Dim Exe = New Uri(GetType(GalroVio.Form1).Assembly.CodeBase).LocalPath
        ' The program's own assembly runs under mono in an empty folder, with stderr kept for the
        ' failure message.
        Dim P = Process.Start(New ProcessStartInfo("mono", """" & Exe & """") With {.WorkingDirectory = NewFolder(), .UseShellExecute = False, .RedirectStandardError = True})
        Try
            ' Up to 100 polls, 200 ms apart, give about 20 seconds, and polling stops early once a
            ' window appears or the process ends.
            For i = 1 To 100
                If MainWindows() > Before Or P.HasExited Then Exit For
                Threading.Thread.Sleep(200)
            Next
            ' Exactly one new window must appear; if the process exited, its stderr becomes the
            ' failure message.
            Assert.True(Before + 1 = MainWindows(), If(P.HasExited, P.StandardError.ReadToEnd, ""))
        Finally
            If Not P.HasExited Then P.Kill()
        End Try

        Dim F = Open()
        Try
            ' Offline is always the last entry in the port list.
            Assert.Equal("Offline", F.CMBCOMPort.Items(F.CMBCOMPort.Items.Count - 1))
            Assert.Equal({"A", "B", "C", "D50", "D55", "D65", "D75", "none/Illuminant E"}, F.CMBIllum.Items.Cast(Of String))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MenusOpenBeforeAnyConnection()
        Dim F = Open()
        Try
            ' With no connection these clicks must not throw; the test passes if none does.
            F.SpectralTargetToolStripMenuItem.PerformClick()
            F.Chroma1976.PerformClick()
            Pump(50)
        Finally
            F.Close()
        End Try
    End Sub

End Class
