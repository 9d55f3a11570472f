Imports System.Diagnostics

Public Class MenuTests
    <Fact>
    Public Sub AboutShowsTheProgramsNameAndVersion()
        ' Shown is set inside the dialog handler, so if that handler never runs it stays empty and
        ' the assertion at the end fails.
        Dim Shown As String = ""
        OnUI(Sub() MainWindow().AboutToolStripMenuItem.PerformClick(),
             Function(f)
                 ' Single() throws unless the dialog holds exactly one Label, so the name and the
                 ' version must share that one label.
                 Shown = f.Controls.OfType(Of Label)().Single().Text
                 Click(f, "OK")
                 Return True
             End Function)
        ' vbNewLine between the name and the version means they sit on separate lines of that
        ' label.
        Assert.Equal("LT51View" & vbNewLine & "Version 1.0.0.0", Shown)
    End Sub

    ''' <summary>Starts the program on its own, as the README does, runs the steps on its window and ends it.</summary>
    Private Shared Sub OnItsOwn(ByVal Steps As Action(Of Process, String))
        ' Windows already titled exactly LT51View are noted first, so the search below picks out
        ' only the window of the process started here.
        Dim Before As String() = Xdotool("search --name ^LT51View$").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim Program = Process.Start(New ProcessStartInfo("mono", "LT51View.exe") With {.UseShellExecute = False})
        Try
            Dim Window As String = Nothing
            ' Polls up to 100 times, 100 ms apart (about ten seconds); if no window appears,
            ' Window stays Nothing and Steps still runs.
            For Tries As Integer = 1 To 100
                Window = Xdotool("search --name ^LT51View$").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Except(Before).FirstOrDefault()
                If Window IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Threading.Thread.Sleep(1000)
            Steps(Program, Window)
        Finally
            ' The program is killed only if it is still running, because a test may have ended it
            ' already; a failed assertion still leaves no process behind.
            If Not Program.HasExited Then Program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub FileExitEndsTheProgram()
        OnItsOwn(Sub(Program, Window)
                     ' The click at (30, 15) is in window coordinates and opens File; the two Down
                     ' keys and Return then choose its Exit entry.
                     Xdotool("mousemove --window " & Window & " 30 15 click 1")
                     Threading.Thread.Sleep(500)
                     Xdotool("key Down Down Return")
                     ' WaitForExit returns False if the program is still running after ten
                     ' seconds.
                     Assert.True(Program.WaitForExit(10000))
                 End Sub)
    End Sub

    <Fact>
    Public Sub AnErrorNoHandlerCatchesIsShownAndTheProgramGoesOn()
        OnItsOwn(Sub(Program, Window)
                     ' Configuration tab, then Battery Voltage with no port chosen: COM0 does not exist.
                     Xdotool("mousemove --window " & Window & " 181 40 click 1")
                     Threading.Thread.Sleep(1000)
                     Xdotool("mousemove --window " & Window & " 444 386 click 1")
                     Threading.Thread.Sleep(2000)
                     ' While the error dialog is up, the program must still be alive.
                     Assert.False(Program.HasExited)
                     Xdotool("key Return")
                     ' Return dismissed the dialog; False here means the program survived another
                     ' two seconds, and the search below confirms its window is still listed.
                     Assert.False(Program.WaitForExit(2000))
                     Assert.Contains(Window, Xdotool("search --name ^LT51View$"))
                 End Sub)
    End Sub
End Class
