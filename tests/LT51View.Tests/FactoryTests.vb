Imports LT51View

''' <summary>
''' Each test has a fresh sample unit and the RAM symbol listing, and enters the Factory tab.
''' </summary>
Public Class FactoryTests
    Implements IDisposable

    Private Const Listing As String = "c:\a51\code\MSP430\a51.lst"
    Private ReadOnly Socat As Diagnostics.Process

    Public Sub New()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/LT51StandIn/a51.lst"), Listing, True)
        Socat = StandIn(SampleState(), 7)
        ChoosePort(7)
        Dim Window = MainWindow()
        OnUI(Sub()
                 Window.TabCtlOpts.SelectedTab = Window.TabUpload
                 Window.TabCtlOpts.SelectedTab = Window.TabFactory
             End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopStandIn(Socat)
        File.Delete(Listing)
    End Sub

    Private Shared Function FactoryTab() As frmLT51View
        Return MainWindow()
    End Function

    Private Shared Function Eeprom(ByVal Address As String) As String
        Dim Value As String = ""
        OnUI(Sub()
                 FactoryTab().txtEepromAddress.Text = Address
                 FactoryTab().btnEepromRead.PerformClick()
                 Value = FactoryTab().lblEepromValue.Text
             End Sub)
        Return Value
    End Function

    <Fact>
    Public Sub EnteringTheTabShowsTheFactorySettingsAndSymbolsSortBothWaysAndShowTheirBytes()
        Dim w = FactoryTab()
        OnUI(Sub()
                 Assert.Equal({"00", "41", "03", "01234"}, {w.lblModelValue.Text, w.lblPCBRevValue.Text, w.lblBuildOptValue.Text, w.lblSerialNoValue.Text})
                 Assert.Equal({"0200  008  Buffer", "0210  004  Counter", "0214  002  Battery"}, w.lstSymbols.Items.Cast(Of String)().ToArray())
                 w.txtDebugRAM.Text = ""
                 w.lstSymbols.SelectedIndex = 1
                 Assert.StartsWith("0210  004  Counter :" & vbNewLine & "04030201 ", w.txtDebugRAM.Text)
                 ' Focus moves as a click moves it; the name order stays while a symbol is chosen.
                 w.optSortName.Focus()
                 w.optSortName.Checked = True
                 w.lstSymbols.Focus()
                 w.lstSymbols.SelectedIndex = 1
                 Assert.Equal({"Battery  0214  002", "Buffer  0200  008", "Counter  0210  004"}, w.lstSymbols.Items.Cast(Of String)().ToArray())
                 ' Every byte shows two digits, 0D and 0E too.
                 Assert.StartsWith("Buffer  0200  008 :" & vbNewLine & "12 34 56 78 9A BC 0D 0E " & vbNewLine, w.txtDebugRAM.Text)
             End Sub)
    End Sub

    ''' <summary>
    ''' Opens the box with a click on its arrow, as a user does, then clicks entry Index of its list, or
    ''' presses Escape where Index is -1, and gives the label's text once it changes (or after 5 s).
    ''' </summary>
    Private Shared Function Choose(ByVal Box As ComboBox, ByVal Index As Integer, ByVal Label As Label) As String
        Dim Arrow, Entry As Point
        Dim Before As String = Nothing, Shown As String = Nothing
        OnUI(Sub()
                 Arrow = Box.PointToScreen(New Point(Box.Width - 8, Box.Height \ 2))
                 Entry = Box.PointToScreen(New Point(20, Box.Height + Box.ItemHeight * Index + Box.ItemHeight \ 2))
                 Before = Label.Text
             End Sub)
        Xdotool("mousemove " & Arrow.X & " " & Arrow.Y & " click 1")
        Threading.Thread.Sleep(1000)
        Xdotool(If(Index < 0, "key Escape", "mousemove " & Entry.X & " " & Entry.Y & " click 1"))
        For Tries As Integer = 1 To 25
            Threading.Thread.Sleep(200)
            OnUI(Sub() Shown = Label.Text)
            If Shown <> Before Then Exit For
        Next
        Return Shown
    End Function

    <Fact>
    Public Sub NewSerialNumberPcbRevAndModelAreWrittenAndReadBack()
        Dim w = FactoryTab()
        OnUI(Sub()
                 w.txtSerialNoValue.Focus()
                 w.txtSerialNoValue.Text = "4321"
                 w.txtPCBRevValue.Focus()
                 Assert.Equal("04321", w.lblSerialNoValue.Text)
                 w.txtPCBRevValue.Text = "33"
                 ' Leaves the serial box now, so that no later focus change writes it to another unit.
                 w.txtEepromAddress.Focus()
             End Sub)
        Assert.Equal("02", Choose(w.cbxOpt, 2, w.lblBuildOptValue))
        Assert.Equal("24", Choose(w.cbxPCBRev, 4, w.lblPCBRevValue))
        Assert.Equal("E1", Eeprom("1803"))
        Assert.Equal("18", Eeprom("1801")) ' 24, written as a decimal byte

        ' On a later visit the box may still hold the chosen entry's text; opening it writes nothing.
        OnUI(Sub()
                 w.TabCtlOpts.SelectedTab = w.TabUpload
                 w.TabCtlOpts.SelectedTab = w.TabFactory
                 w.txtPCBRevValue.Focus()
                 w.txtPCBRevValue.Text = "33"
                 w.txtEepromAddress.Focus()
             End Sub)
        Choose(w.cbxPCBRev, -1, w.lblPCBRevValue)
        Assert.Equal("21", Eeprom("1801"))
    End Sub

    <Fact>
    Public Sub EepromBytesAreWrittenOutsideAndOnlyAfterYesInsideTheProtectedArea()
        Dim Write = Sub(Address As String, Value As String, Answer As String)
                        OnUI(Sub()
                                 FactoryTab().txtEepromAddress.Text = Address
                                 FactoryTab().txtEepromValue.Text = Value
                                 FactoryTab().btnEepromWrite.PerformClick()
                             End Sub, Function(f)
                                          Click(f, Answer)
                                          Return True
                                      End Function)
                    End Sub
        Write("0100", "171", "")
        Assert.Equal("AB", Eeprom("0100"))
        Write("1810", "66", "No")
        Assert.Equal("0", Eeprom("1810"))
        Write("1810", "66", "Yes")
        Assert.Equal("42", Eeprom("1810"))
        OnUI(Sub() FactoryTab().btnResetLT51.PerformClick())
        Assert.Equal("FF", Eeprom("183C"))
    End Sub

    <Fact>
    Public Sub TemplatesLandFrom1A00()
        OnUI(Sub() FactoryTab().btnProgTemplates.PerformClick())
        ' ADSL2+: frequency points 0 and 80 kHz / 10 kHz, then its noise limit 63.
        Assert.Equal({"0", "8", "3F"}, {Eeprom("1A00"), Eeprom("1A01"), Eeprom("1A08")})
        ' POTS, the last service with a template address, at 1B80: its noise limit 60.
        Assert.Equal("3C", Eeprom("1B88"))
    End Sub

    <Fact>
    Public Sub ClearingAndTheThreeCalibrationsRunToFinishedAndStoreWhatTheyComputed()
        OnUI(Sub() FactoryTab().btnClearRxCal.PerformClick())
        OnUI(Sub() Assert.EndsWith("Finished" & vbNewLine, FactoryTab().txtDebugRAM.Text))
        OnUI(Sub() FactoryTab().btnClearTxCal.PerformClick())
        Assert.Equal({"40", "40"}, {Eeprom("1940"), Eeprom("195F")})

        Dialogs.Clear()
        OnUI(Sub() FactoryTab().btnCalRxFreqResp.PerformClick())
        Assert.Equal("FINISHED: RX Frequency Response Calibration", Dialogs.Last())

        ' The 34410A reads 27.15 dB at 10 kHz, then 0.04 dB less at each band.
        File.WriteAllLines("visa-readings.txt", Enumerable.Range(0, 30).Select(Function(k) (27.15 - 0.04 * k).ToString("0.00", Globalization.CultureInfo.InvariantCulture)))
        Dialogs.Clear()
        OnUI(Sub() FactoryTab().btnCalTxFreqResp.PerformClick())
        Assert.Equal("FINISHED: Tx Frequency Response Calibration", Dialogs.Last())
        ' Band k is 64 - k; band 29 is extrapolated from the 30 MHz reading: 36 + CSByte(-1.64).
        Assert.Equal({"40", "3F", "24", "22"}, {Eeprom("1940"), Eeprom("1941"), Eeprom("195C"), Eeprom("195D")})

        OnUI(Sub() FactoryTab().btnCalibrateFDR.PerformClick())
        OnUI(Sub()
                 Assert.EndsWith("Finished" & vbNewLine, FactoryTab().txtDebugRAM.Text)
                 ' Each phase gives the 210 readings the unit holds for it: 420 values, 840 bytes from 1CB0.
                 Dim Lines As String() = FactoryTab().txtDebugRAM.Text.Split({vbNewLine}, StringSplitOptions.None)
                 Dim First As Integer = Array.IndexOf(Lines, "FREQ(Hz), LT51") + 1
                 Assert.Equal({210, 210}, {Lines(First).Count(Function(c) c = ","c), Lines(First + 1).Count(Function(c) c = ","c)})
             End Sub)
        Assert.Equal(Hex(Defs.FDRBaseLine(0) And &HFF), Eeprom("1CB0"))
        Assert.Equal(Hex(Defs.FDRBaseLine(419) And &HFF), Eeprom("1FF6"))
    End Sub
End Class
