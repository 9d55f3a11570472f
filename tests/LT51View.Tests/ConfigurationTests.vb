Imports LT51View

Public Class ConfigurationTests
    Implements IClassFixture(Of SampleUnit)

    ''' <summary>
    ''' The Configuration tab is brought to the front on every call, since its buttons only work
    ''' there; the window itself is the single main form.
    ''' </summary>
    Private Shared Function W() As frmLT51View
        Return OnTab(Function(f) f.TabConfig)
    End Function

    ''' <summary>
    ''' The command is typed and sent as a user would. Any message box it opens is answered with its
    ''' first button, and its text is recorded in Dialogs.
    ''' </summary>
    Private Shared Sub SendCmd(ByVal Command As String)
        OnUI(Sub()
                 W().cbxLT51Cmd.Text = Command
                 W().btnSendCmd.PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub ASettingSentShowsInTheConfigurationImageAfterUpdate()
        OnUI(Sub() W().txtDebug.Text = "")
        SendCmd("HOOK:OFFHOOK")
        SendCmd("TXLEVEL:-3.5")
        SendCmd("BW:2000000")
        OnUI(Sub()
                 ' The program's own hook byte is zeroed before Update, so the 1 asserted below
                 ' can only have been read back from the unit.
                 Defs.ConfigData(Defs.HOOK) = 0
                 W().btnUpdateLT51.PerformClick()
                 ' Read back from the unit: off-hook, -3.50 dBm, and the decimation whose 240 points span 2 MHz.
                 Assert.Equal(1, CInt(Defs.ConfigData(Defs.HOOK)))
                 ' TxLevel is held in hundredths of a dBm: TXLEVEL:-3.5 reads back as -350.
                 Assert.Equal(-350, CInt(Defs.TxLevel))
                 Assert.Equal(1, CInt(Defs.ConfigData(Defs.DECIMATION)))
                 Assert.Equal(4, CInt(Defs.LCDDisplay))
             End Sub)
        ' Choosing a command from the list sends it too.
        OnUI(Sub()
                 ' Clearing the selection first makes the next line a real change of selection, so
                 ' the list raises the event that sends the command even if this item was already
                 ' chosen.
                 W().cbxLT51Cmd.SelectedIndex = -1
                 W().cbxLT51Cmd.SelectedItem = "HOOK:ONHOOK"
                 W().btnUpdateLT51.PerformClick()
                 Assert.Equal(0, CInt(Defs.ConfigData(Defs.HOOK)))
             End Sub)
    End Sub

    <Fact>
    Public Sub SpanSetsTheDecimationAsBwDoesAndRbwFilterStillSetsItsFilter()
        ' BW:100000 on its own gives the reference decimation for a 100 kHz span.
        SendCmd("BW:100000")
        OnUI(Sub() W().btnUpdateLT51.PerformClick())
        Dim ByBandwidth As Byte = Defs.ConfigData(Defs.DECIMATION)
        SendCmd("BW:2000000")
        SendCmd("SPAN:100000")
        ' Sent after SPAN, to check that the span command does not also take over the filter
        ' setting.
        SendCmd("FILTER:RBWFILTER")
        OnUI(Sub() W().btnUpdateLT51.PerformClick())
        Assert.NotEqual(1, CInt(ByBandwidth))
        Assert.Equal(ByBandwidth, Defs.ConfigData(Defs.DECIMATION))
        Assert.Equal(CInt(Defs.RBWFILTER), CInt(Defs.ConfigData(Defs.FILTER)))
    End Sub

    <Fact>
    Public Sub ACommandTheTablesDoNotKnowIsReportedAndNotSent()
        ' Emptied so that only dialogs from this command are counted.
        Dialogs.Clear()
        SendCmd("HOOK:SIDEWAYS")
        ' Exactly one dialog appears, the error naming the unknown value, and nothing follows from
        ' a send.
        Assert.Equal({"Error:  SIDEWAYS is not an LT51 setting"}, Dialogs.ToArray())
    End Sub

    <Fact>
    Public Sub BatteryVoltageFollowsTheUnitsBatteryByte()
        OnUI(Sub()
                 W().btnBattVoltage.PerformClick()
                 Assert.Equal("4.2 V", W().txtBattVoltage.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub ACommandFilePrintsItsTableThroughTheUnitAndTheInstruments()
        File.WriteAllLines("visa-readings.txt", {"10.2", "10.6"})
        ' CONNECT prints INSTR0's identity as the first output line. The remaining commands build
        ' the second line, and RELMODE:ON makes the next reading relative to the one before: 10.6
        ' - 10.2 = 0.4.
        File.WriteAllLines("run.txt", {"CONNECT:INSTR0,USB0::2391::1543::MY47004761::0::INSTR", "PRINT:TEXT:Level",
            "RELMODE:OFF", "LT51:HOOK:OFFHOOK", "PRINT:VALUE:HOOK", "LT51:READ1:0.5", "INSTR0:READ?:9.5:10.5",
            "RELMODE:ON", "INSTR0:READ?:0.5", "DELAY:100", "RELMODE:OFF", "PRINT:NEWLINE"})
        OnUI(Sub()
                 W().txtDebug.Text = ""
                 ' The open dialog is answered with run.txt's full path.
                 W().btnCmdFile.PerformClick()
             End Sub, FileChosen("run.txt"))
        OnUI(Sub()
                 Assert.Equal(Path.GetFullPath("run.txt"), W().txtCmdFile.Text)
                 W().btnRunCmdFile.PerformClick()
                 Dim Lines As String() = W().txtDebug.Text.Split({vbCrLf}, StringSplitOptions.None)
                 Assert.Equal("INSTR0,VISA stand-in,USB0::2391::1543::MY47004761::0::INSTR", Lines(0).TrimEnd())
                 ' READ1 is the unit's first reading, -12.5 dB, outside ±0.5; then 10.2 within 9.5 to
                 ' 10.5, and 10.6 relative to it.
                 Dim Pm As String = Chr(177)
                 Assert.Equal("Level,1,-12.500,*** > " & Pm & "0.50,10.200,< " & Pm & "0.50,0.400,< " & Pm & "0.50,", Lines(1))
             End Sub)
    End Sub

    <Fact>
    Public Sub CancelStopsACommandFileBetweenLines()
        ' The delay is long enough for the cancel at 300 ms to land while it runs.
        File.WriteAllLines("slow.txt", {"PRINT:TEXT:one", "DELAY:1500", "PRINT:TEXT:two"})
        OnUI(Sub()
                 W().txtDebug.Text = ""
                 W().txtCmdFile.Text = Path.GetFullPath("slow.txt")
                 ' This timer runs on the program's thread, so it can only tick before
                 ' PerformClick returns if the run keeps the message loop turning during DELAY.
                 Dim Later As New Timer With {.Interval = 300}
                 AddHandler Later.Tick, Sub()
                                            Later.Stop()
                                            W().btnCancelCmds.PerformClick()
                                        End Sub
                 Later.Start()
                 W().btnRunCmdFile.PerformClick()
                 ' The cancel takes effect once the delay line ends, so "two" is never printed.
                 Assert.Equal("one,", W().txtDebug.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub SavePdfMakesACertificateWithTheSerialNumberAndResults()
        ' Any earlier certificate is removed, so the check reads this run's file.
        File.Delete("C:\C51T1234 .pdf")
        OnUI(Sub()
                 ' The debug text is laid out for the certificate: a test date line, the unit's
                 ' identity line, then result rows.
                 W().txtDebug.Text = "Test Date: ,15-Dec-2026," & vbCrLf & "LT51: A51T1234 Micro-4.2" & vbCrLf &
                     "RTX,Level 0dBm,-0.02,< 0.10,," & vbCrLf & "TX-RX,Level -10dBm,-10.01,< 0.10,," & vbCrLf
                 ' Only a frmCalibrationData dialog gets its first button clicked, and Any stops
                 ' after that one. AndAlso gives False for every other form, so those are answered
                 ' with their default first button.
                 W().btnSavePDF.PerformClick()
             End Sub, Function(f) TypeOf f Is frmCalibrationData AndAlso f.Controls.OfType(Of Button)().Any(Function(b)
                                                                                                                b.PerformClick()
                                                                                                                Return True
                                                                                                            End Function))
        Assert.StartsWith("%PDF-", File.ReadAllText("C:\C51T1234 .pdf"))
        ' pdftotext with "-" writes the extracted text to standard output, so pdftotext must be on
        ' the PATH.
        Dim Text = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", """C:\C51T1234 .pdf"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
        Assert.Contains("A51T1234", Text)
        Assert.Contains("Level -10dBm", Text)
        Assert.Contains("-10.01", Text)
    End Sub
End Class
