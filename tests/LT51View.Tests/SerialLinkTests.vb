Imports System.Diagnostics

Public Class SerialLinkTests
    <Fact>
    Public Sub ChoosingThePortShowsTheSerialNumberAndRevisionsOfTheStateFile()
        Dim Socat = StandIn(SampleState(), 7)
        Try
            ChoosePort(7)
            ' The sample's eeprom bytes D2 04, low byte first, make &H04D2 = 1234.
            OnUI(Sub() Assert.Equal("LT51: A51T1234 Micro-4.2   01-07-2021 DSP-1.5   12-03-2020", MainWindow().lblToolStrip.Text))
        Finally
            StopStandIn(Socat)
        End Try
        ' Another unit: serial 0042 is sent low byte first, and other revisions.
        Dim Other As String = SampleState().Replace("eeprom 1800 00 29 03 D2 04", "eeprom 1800 00 29 03 2A 00").
            Replace("micro 4.2   01-07-2021", "micro 3.3   05-11-2017").Replace("dsp 1.5   12-03-2020", "dsp 2.0   30-01-2019")
        Socat = StandIn(Other, 8)
        Try
            ChoosePort(8)
            ' Here 2A 00 makes &H002A = 42, shown padded to four digits as 0042.
            OnUI(Sub() Assert.Equal("LT51: A51T0042 Micro-3.3   05-11-2017 DSP-2.0   30-01-2019", MainWindow().lblToolStrip.Text))
            ' The micro's date sets the graph width the later replies follow.
            Assert.Equal(232, LT51View.Defs.Num_X_Values)
        Finally
            StopStandIn(Socat)
        End Try
    End Sub

    <Fact>
    Public Sub APortWithNoUnitBehindItGivesAnErrorAndTheWindowStaysUsable()
        ' socat links a pseudo-terminal as the file COM9, whose other end runs sleep, so nothing
        ' ever answers and the link lasts at most 60 s.
        Dim Silent = Process.Start(New ProcessStartInfo("socat", "PTY,link=COM9,raw,echo=0 EXEC:""sleep 60""") With {.UseShellExecute = False})
        Try
            ' The link file exists only once socat has set up the terminal, and this loop has no
            ' time limit.
            While Not File.Exists("COM9")
                Threading.Thread.Sleep(50)
            End While
            Dialogs.Clear()
            ChoosePort(9)
            ' Exactly one dialog must appear, with this text.
            Assert.Equal({"Error:  Cannot find LT51 on COM9"}, Dialogs.ToArray())
            OnUI(Sub()
                     ' The label stays empty when no unit was identified.
                     Assert.Equal("", MainWindow().lblToolStrip.Text)
                     Assert.True(MainWindow().Enabled)
                 End Sub)
        Finally
            StopStandIn(Silent)
        End Try
    End Sub

    <Fact>
    Public Sub AReadThatAUnitInSyncNeverAnswersEndsWithAnError()
        ' A unit that answers each sync and nothing else.
        Dim Mute = Process.Start(New ProcessStartInfo("socat", "PTY,link=COM9,raw,echo=0 STDIO") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        ' Each &H99 byte read from the port is answered with &HBB and all other bytes are ignored;
        ' ReadByte returns -1 at end of stream, which ends the loop.
        Dim Answering As New Threading.Thread(Sub()
                                                  Dim b As Integer = Mute.StandardOutput.BaseStream.ReadByte()
                                                  While b >= 0
                                                      If b = &H99 Then
                                                          Mute.StandardInput.BaseStream.WriteByte(&HBB)
                                                          Mute.StandardInput.BaseStream.Flush()
                                                      End If
                                                      b = Mute.StandardOutput.BaseStream.ReadByte()
                                                  End While
                                              End Sub) With {.IsBackground = True}
        Answering.Start()
        Try
            While Not File.Exists("COM9")
                Threading.Thread.Sleep(50)
            End While
            ChoosePort(9)
            OnTab(Function(f) f.TabConfig)
            Dialogs.Clear()
            ' Sending runs on a task so that a hang makes Wait return False after 30 s and the
            ' test fails instead of blocking forever.
            Dim Sending = Threading.Tasks.Task.Run(Sub() OnUI(Sub()
                                                                  MainWindow().cbxLT51Cmd.Text = "READ1"
                                                                  MainWindow().btnSendCmd.PerformClick()
                                                              End Sub))
            Assert.True(Sending.Wait(30000), "READ1 still waits for the unit")
            ' Distinct lets the error appear any number of times, but every dialog shown must
            ' carry this one text.
            Assert.Equal({"Error:  Cannot find LT51, no response"}, Dialogs.Distinct().ToArray())
        Finally
            StopStandIn(Mute)
        End Try
    End Sub
End Class
