' Runs three calibration procedures for an LT51 unit and handles recorder-graph zooming and a few
' menu actions. Each procedure drives the LT51 and any bench instrument through scripted
' parseInstrCommand lines, reads results from DataRead, and logs a CSV-style trace with
' printDebugRAM. The RX and TX procedures fill CalRxFreqResponse or CalTxFreqResponse and pass the
' table to ProgCalFreqResp, before and after measuring. The FDR procedure packs 420 baseline
' values into TxData and writes them as raw bytes over SerialPortUSB, between EEPROM
' unprotect/write-block commands and a final protect command. The zoom handlers share RecZoom,
' RecGraphXScale, RecGraphXStart and MkrPos to describe a 256-column window over
' NumRecorderResults samples.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class frmLT51View

    ''' <summary>
    ''' Used here only for bulk block writes: each writer opens it, waits for the output buffer to
    ''' drain, and closes it again.
    ''' </summary>
    Public WithEvents SerialPortUSB As System.IO.Ports.SerialPort
    Public WithEvents picLCDScreen As System.Windows.Forms.PictureBox
    Public WithEvents lstGraphValues As System.Windows.Forms.ListBox

    ''' <summary>
    ''' Builds the RX input correction table. Each band's level loss, corrected by
    ''' HP3589ATxResponse, becomes a count of 0.02 dB in the range 0..255. Band 29 is extrapolated
    ''' from a 30 MHz reading.
    ''' </summary>
    Private Sub btnCalRxFreqResp_Click(sender As Object, e As EventArgs) Handles btnCalRxFreqResp.Click
        Dim FreqResp As Byte
        Dim FreqRespBand As Long
        Try
            txtDebugRAM.Text = "LT51 RX INPUT Response Calibration" + vbNewLine

            printDebugRAM("Clearing Calibration values....." + vbNewLine)
            ' Zeroes all 32 entries, indexes 0 to 31, then programs that zeroed table to the unit;
            ' selector 1 is the RX table here.
            For FreqResp = 0 To 31
                CalRxFreqResponse(FreqResp) = 0
            Next
            ProgCalFreqResp(Me, 1)

            ConnectLT51(Me)
            MsgBox("LT51 RX INPUT Frequency Response. Must be BATT powered. TestBox: TX=O/C, RTX=O/C.")

            printDebugRAM("Configuring Instruments....." + vbNewLine)
            parseInstrCommand("LT51:HOOK:ONHOOK")
            parseInstrCommand("LT51:ZRTX:Z100")
            parseInstrCommand("LT51:ZTX:Z100")
            parseInstrCommand("LT51:INTERFACE:TX-RX")
            parseInstrCommand("LT51:INPUT:TERM")
            parseInstrCommand("LT51:MEAS:RMSFREQ")
            parseInstrCommand("LT51:TERMINALS:AB")
            parseInstrCommand("LT51:TXSOURCE:OFF")
            parseInstrCommand("LT51:SWEEPING:OFF")
            parseInstrCommand("LT51:AUTORANGE:OFF")
            parseInstrCommand("LT51:RXRANGE:+6DB")
            parseInstrCommand("LT51:BW:2000000")
            parseInstrCommand("LT51:AUTOOFF:OFF")
            MsgBox("Connect HP3589A SOURCE to LT51 RX INPUT. Set HP3589A to 2.0 MHz, +1.2dBm, 50ohm + ext 25+25ohms")
            printDebugRAM("Measuring new Calibration values....." + vbNewLine)
            printDebugRAM("HP3589A FREQ (Hz),LT51 (dBr), LT51 (Hz)" + vbNewLine)

            ' The 2.0 MHz reading is taken with relative mode off and logged as the 0.00 dBr
            ' reference.
            parseInstrCommand("RELMODE:OFF")

            ''first we calibrate @ 0db     (2.0 MHz)
            printDebugRAM("2000000,")
            ' Each read leaves its result in DataRead. READ1 gives the level and READ2:1000 gives
            ' the frequency printed in the last CSV column.
            parseInstrCommand("LT51:READ1:0.5")
            printDebugRAM(VB6.Format(DataRead, "0.000") + ",")
            printDebugRAM("(0.00dBr),")
            parseInstrCommand("LT51:READ2:1000")
            printDebugRAM(VB6.Format(DataRead, "0") + vbNewLine)

            parseInstrCommand("RELMODE:ON")
            parseInstrCommand("LT51:BW:30000000")
            ' There are 27 passes, 2.34 MHz to 29.38 MHz. FreqRespBand / 1040000 gives 2.25, 3.25
            ' and so on up to 28.25, which rounds to indexes 2 to 28 when used as an array index.
            For FreqRespBand = 2340000 To 29380000 Step 1040000

                printDebugRAM(Str(FreqRespBand) + ",")

                MsgBox("Set HP3589A to next frequency")

                parseInstrCommand("LT51:READ1:0.5")
                printDebugRAM(VB6.Format(DataRead, "0.000") + ",")

                ' Removes the generator's own response at the same band index, so only the LT51
                ' input loss remains.
                DataRead = DataRead - HP3589ATxResponse(FreqRespBand / 1040000)
                ' Clamps the loss to the range -5.11 to 0 dB, the span that fits one byte at 0.02
                ' dB per count.
                If DataRead < -5.11 Then
                    MsgBox("Warning: Calibration constant is < -5.11 dB -> setting to -5.11 dB")
                    DataRead = -5.11
                ElseIf DataRead > 0 Then
                    DataRead = 0
                End If
                ' Scales by -50. For example, -1.0 dB gives 50, and -5.11 dB gives 255.5, which
                ' Math.Min caps at 255.
                CalRxFreqResponse(FreqRespBand / 1040000) = Math.Min(DataRead * -50.0, 255)

                ' READ2 overwrites DataRead only after the constant is stored, so the printed
                ' value is the frequency reading.
                parseInstrCommand("LT51:READ2:1000")
                printDebugRAM(VB6.Format(DataRead, "0") + vbNewLine)

                parseInstrCommand("LT51:CONFIG")
            Next

            ''Calibration of last band on the 30MHz boundary
            printDebugRAM("30000000,")

            MsgBox("Set HP3589A to next frequency")

            parseInstrCommand("LT51:READ1:0.5")
            printDebugRAM(VB6.Format(DataRead, "0.000") + ",")

            DataRead = DataRead - HP3589ATxResponse(29)
            If DataRead < -5.11 Then
                MsgBox("Warning: Calibration constant is < -5.11 dB -> setting to -5.11 dB")
                DataRead = -5.11
            ElseIf DataRead > 0 Then
                DataRead = 0
            End If
            ' Scales the step from band 28 by 1.6. For example, if Cal(28) is 100 and the reading
            ' is -2.5 dB, that gives 125, then (125 - 100) * 1.6 = 40, so band 29 becomes 140.
            DataRead = (DataRead * -50.0 - CalRxFreqResponse(28)) * 1.6       'first calculate the next value @ 30.42 MHz
            ' Caps the extrapolated sum at 255, the same limit used for the measured bands.
            If DataRead + CalRxFreqResponse(28) > 255 Then
                MsgBox("Warning: Calculated Calibration constant at 30.42 MHz is < -5.11 dB -> setting to -5.11 dB")
                CalRxFreqResponse(29) = 255
            Else
                ' A smaller loss at 30 MHz gives a negative offset; the sum stops at 0 dB.
                CalRxFreqResponse(29) = Math.Max(CalRxFreqResponse(28) + DataRead, 0)     'Use the previous value +offset
            End If

            parseInstrCommand("LT51:READ2:1000")
            printDebugRAM(VB6.Format(DataRead, "0") + vbNewLine)
            parseInstrCommand("LT51:CONFIG")


            printDebugRAM("Storing new Calibration values.." + vbNewLine)
            ' Index 0 is forced back to 0 before the final programming.
            CalRxFreqResponse(0) = 0
            ProgCalFreqResp(Me, 1)

            printDebugRAM("Finished Calibration." + vbNewLine)
            MsgBox("FINISHED: RX Frequency Response Calibration")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the TX output correction table with a DC-output level detector read by INSTR0. Each
    ''' band stores (dB * 100 + 256) / 4, so 64 means 0 dB and each count is 0.04 dB.
    ''' </summary>
    Private Sub btnCalTxFreqResp_Click(sender As Object, e As EventArgs) Handles btnCalTxFreqResp.Click
        Dim FreqResp As Byte
        Dim FreqRespBand, SweepFreq As Long

        Try
            txtDebugRAM.Text = "LT51 TX Output Response Calibration" + vbNewLine

            printDebugRAM("Clearing Calibration values....." + vbNewLine)
            For FreqResp = 0 To 31
                CalTxFreqResponse(FreqResp) = 64
            Next
            ProgCalFreqResp(Me, 0)

            ConnectLT51(Me)
            ' Registers the meter under the name INSTR0, which the later INSTR0 commands address.
            parseInstrCommand("CONNECT:INSTR0:USB0::2391::1543::MY47004761::0::INSTR")
            MsgBox("LT51 TX OUTPUT Frequency Response. Must be BATT powered. TestBox: TX=O/C, RTX=O/C.")

            printDebugRAM("Configuring Instruments....." + vbNewLine)
            parseInstrCommand("INSTR0:CONF:VOLT:DC")
            parseInstrCommand("LT51:HOOK:ONHOOK")
            parseInstrCommand("LT51:ZRTX:Z100")
            parseInstrCommand("LT51:ZTX:Z100")
            parseInstrCommand("LT51:INTERFACE:TX-RX")
            parseInstrCommand("LT51:INPUT:HIZ")
            parseInstrCommand("LT51:MEAS:LEVSPCTM")
            parseInstrCommand("LT51:TERMINALS:AB")
            parseInstrCommand("LT51:TXSOURCE:ON")
            parseInstrCommand("LT51:SWEEPING:OFF")
            parseInstrCommand("LT51:AUTORANGE:OFF")
            parseInstrCommand("LT51:RXRANGE:+6DB")
            parseInstrCommand("LT51:BW:10000")
            parseInstrCommand("LT51:AUTOOFF:OFF")
            parseInstrCommand("LT51:TXLEVEL:0.00")
            parseInstrCommand("LT51:TXFREQ:10000")

            MsgBox("LT51 TX 0dBm OUTPUT Frequency Response. Power LS1 ON. Connect LS1 DCout to 34410A. Connect LS1 ACin to TXa-b via ext 25 ohms")
            printDebugRAM("Measuring new Calibration values....." + vbNewLine)
            printDebugRAM("FREQ(Hz), LS1/34410A (dBr)" + vbNewLine)
            printDebugRAM(Str(TxFreq) + ",")


            ''first we calibrate @ 0db
            parseInstrCommand("DELAY:5000")
            ' Switches the meter's math to dB so its readings are level values rather than raw
            ' volts.
            parseInstrCommand("INSTR0:CALC:FUNC DB")
            parseInstrCommand("INSTR0:CALC:STAT ON")
            parseInstrCommand("RELMODE:OFF")
            parseInstrCommand("INSTR0:READ?:27.10:27.20")
            printDebugRAM(VB6.Format(DataRead, "0.000"))
            printDebugRAM("(0.00dBr)" + vbNewLine)

            ''calibrate at 1.048576 MHz intervals from 1.048576 MHz to 29.360128 MHz
            parseInstrCommand("RELMODE:ON")

            ' There are 28 passes. Each frequency is an exact multiple of 1048576, so the index is
            ' exactly 1 to 28.
            For FreqRespBand = 1048576 To 29360128 Step 1048576

                parseInstrCommand("LT51:TXFREQ:" + Str(FreqRespBand))
                printDebugRAM(Str(FreqRespBand) + ",")

                parseInstrCommand("DELAY:3000")
                parseInstrCommand("INSTR0:READ?:0.5")
                printDebugRAM(VB6.Format(DataRead, "0.000") + ",")
                ' Clamps to -7.68 to 2.52 dB, which maps exactly to -128 to 127 below.
                If DataRead < -7.68 Then
                    MsgBox("Warning: Calibration constant < -7.68dB -> setting to -7.68dB")
                    DataRead = -7.68
                ElseIf DataRead > 2.52 Then
                    MsgBox("Warning: Calibration constant > 2.52dB -> setting to 2.52dB")
                    DataRead = 2.52
                End If
                ' For example, 0 dB gives (0 + 256) / 4 = 64, -7.68 dB gives -128, and 2.52 dB
                ' gives 127.
                CalTxFreqResponse(FreqRespBand / 1048576) = (DataRead * 100 + 256) / 4

                printDebugRAM(VB6.Format(CalTxFreqResponse(FreqRespBand / 1048576), "00") + vbNewLine)

            Next

            ''Calibration of last band that falls on 30MHz boundary
            parseInstrCommand("LT51:TXFREQ:30000000")
            printDebugRAM(Str(TxFreq) + ",")
            parseInstrCommand("DELAY:3000")
            parseInstrCommand("INSTR0:READ?:0.5")
            printDebugRAM(VB6.Format(DataRead, "0.000") + ",")

            '##############
            'calculations
            DataRead = ((DataRead * 100 + 256) / 4 - CalTxFreqResponse(28)) / 0.61        'first calculate the next value @ 30.42 MHz
            If CalTxFreqResponse(28) + DataRead < -128 Then
                MsgBox("Warning: Calculated calibration constant < -7.68dB -> setting to -7.68dB")
                CalTxFreqResponse(29) = -128
            ElseIf CalTxFreqResponse(28) + DataRead > 127 Then
                MsgBox("Warning: Calculated calibration constant > 2.52dB -> setting to 2.52dB")
                CalTxFreqResponse(29) = 127
            Else
                ' CSByte rounds the offset to the nearest integer, so -13.93 becomes -14 and band
                ' 29 becomes 46 in the example above. An offset outside -128 to 127 throws, and
                ' the Catch reports the error.
                CalTxFreqResponse(29) = CalTxFreqResponse(28) + CSByte(DataRead)  'Use the previous value +offset
            End If
            '##############

            printDebugRAM(VB6.Format(CalTxFreqResponse(29), "00") + vbNewLine)

            printDebugRAM("Storing new Calibration values.." + vbNewLine)
            ' Index 0 is reset to the 0 dB code before storing.
            CalTxFreqResponse(0) = 64
            ProgCalFreqResp(Me, 0)

            ' Steps the TX frequency down from 30 MHz to 1 MHz in 30 steps of 100 ms each, leaving
            ' it at 1 MHz.
            For SweepFreq = 30000000 To 1000000 Step -1000000
                parseInstrCommand("LT51:TXFREQ:" + Str(SweepFreq))
                parseInstrCommand("DELAY:100")
            Next

            printDebugRAM("Finished Calibration." + vbNewLine)
            MsgBox("FINISHED: Tx Frequency Response Calibration")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub TabDownload_Enter(sender As Object, e As EventArgs) Handles TabDownload.Enter
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        'Terminates the program
        Application.Exit()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        ' Shows the OK button before opening the box modally.
        frmAboutBox.OKButton.Visible = True
        frmAboutBox.ShowDialog()
    End Sub

    ''' <summary>
    ''' Zooms in by a factor of two around the marker, as long as more than one sample maps to each
    ''' of the 256 columns.
    ''' </summary>
    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        If RecGraphXScale > 1 Then
            RecZoom = RecZoom + 1
            ' Converts the marker column to a sample position. MkrPos - 24 is the marker's column
            ' within the graph.
            RecGraphXStart = RecGraphXStart + RecGraphXScale * (MkrPos - 24)
            RecGraphXScale = (NumRecorderResults / 256) / (2 ^ RecZoom)
            ' Recenters the window on that sample. For example, with N = 4096, scale 16, start 0
            ' and MkrPos 152, the marker is at sample 2048. Zoom 1 then gives scale 8 and start
            ' 1024, a window from 1024 to 3072.
            RecGraphXStart = RecGraphXStart - (256 / 2) * RecGraphXScale
            ' Column 152 is 24 + 128, the centre column, where the marker sample now sits.
            MkrPos = 152
        End If
        ' Keeps the window inside the data. The window width, N / 2^zoom, never exceeds N, so the
        ' second clamp cannot push the start below 0.
        If RecGraphXStart < 0 Then
            RecGraphXStart = 0
        End If
        If ((RecGraphXStart + (RecGraphXScale * 256)) > NumRecorderResults) Then
            RecGraphXStart = NumRecorderResults - (RecGraphXScale * 256)
        End If

        UpdateGraphValues()
        ' Selects the middle entry of the rebuilt value list, matching the centred marker.
        lstGraphValues.SelectedIndex = 128
        picLCDScreen.Refresh()
    End Sub

    ''' <summary>
    ''' Halves the zoom, never going below 0. At level 0 it shows the whole record from sample 0 at
    ''' N / 256 samples per column.
    ''' </summary>
    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        If RecZoom > 0 Then
            RecZoom = RecZoom - 1
        End If

        If RecZoom > 0 Then
            ' Like zooming in, this recentres the window on the marker sample before applying the
            ' coarser scale.
            RecGraphXStart = RecGraphXStart + RecGraphXScale * (MkrPos - 24)
            RecGraphXScale = (NumRecorderResults / 256) / (2 ^ RecZoom)
            RecGraphXStart = RecGraphXStart - (256 / 2) * RecGraphXScale
        Else
            RecGraphXScale = NumRecorderResults / 256
            RecGraphXStart = 0
        End If
        MkrPos = 152
        If RecGraphXStart < 0 Then
            RecGraphXStart = 0
        End If
        If ((RecGraphXStart + (RecGraphXScale * 256)) > NumRecorderResults) Then
            RecGraphXStart = NumRecorderResults - (RecGraphXScale * 256)
        End If
        UpdateGraphValues()
        lstGraphValues.SelectedIndex = 128
        picLCDScreen.Refresh()
    End Sub

    Private Sub OpenRecorderFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenRecorderFileToolStripMenuItem.Click
        Open_File("LT51 Binary Files (*.bin)|*.bin")
        ' Reads the file named by CurrentFilename once the open dialog returns.
        Read_RecorderFile(CurrentFilename)
    End Sub


    Private Sub optDateDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles optDateDisplay.CheckedChanged
        ' Rebuilds the value list and redraws the graph when the date display option changes.
        UpdateGraphValues()
        picLCDScreen.Refresh()
    End Sub

    ''' <summary>
    ''' Measures the FDR baseline as 210 I-phase and 210 Q-phase readings. Each reading is stored as
    ''' a Short of hundredths and written to the unit as 840 little-endian bytes.
    ''' </summary>
    Private Sub btnCalibrateFDR_Click(sender As Object, e As EventArgs) Handles btnCalibrateFDR.Click
        'Needs to go and collect baseline values at 50kz - 1.1MHz, and in the QPHASE
        Dim ByteIndex, PhaseIndex As Short
        Dim FDRFreq As Long
        Dim TempDataRead As Byte()
        Dim FreqResp, FDROffset As Short

        If MsgBox("Do you want to clear FDR correction data?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'Clear the CAL corrections passed to the LT51
            txtDebugRAM.Text = "Clearing IPHASE/QPHASE correction constants... "
            'first clear the FDR correction constants from the LT51
            TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)
            ' The block-write command is sent before the raw bytes that follow on the port.
            TxPCEEPROMCMD(Me, EEPROMWRITEBLOCKCMD, E2P_ICORRECTIONS, 105)

            'fill 420 x into the serial buffer, plus 420 y to xfr to the LT51
            For ByteIndex = 0 To 840
                TxData(ByteIndex) = 0
            Next
            SerialPortUSB.Open()
            SerialPortUSB.Write(TxData, 0, 840)
            ' Keeps the form responsive until the port's output buffer has drained, then waits
            ' before closing.
            Do
                Application.DoEvents()
            Loop While SerialPortUSB.BytesToWrite <> 0
            CommsDelay(Me, 50)
            SerialPortUSB.Close()

            TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)
            txtDebugRAM.Text = "Finished" + vbNewLine
        End If

        txtDebugRAM.Text = "LT51 FDR Calibration" + vbNewLine

        ConnectLT51(Me)

        printDebugRAM("Configuring Instruments....." + vbNewLine)
        parseInstrCommand("LT51:HOOK:ONHOOK")
        parseInstrCommand("LT51:ZRTX:Z100")
        parseInstrCommand("LT51:ZTX:Z100")
        parseInstrCommand("LT51:INPUT:HIZ")
        parseInstrCommand("LT51:CALVDC:IPHASE")
        parseInstrCommand("LT51:MEAS:VOLTAGE")

        parseInstrCommand("LT51:INTERFACE:RTX")
        parseInstrCommand("LT51:TERMINALS:AB")
        parseInstrCommand("LT51:TXSOURCE:ON")
        parseInstrCommand("LT51:SWEEPING:OFF")
        parseInstrCommand("LT51:AUTORANGE:OFF")
        parseInstrCommand("LT51:RXRANGE:0DB")
        parseInstrCommand("LT51:BW:100000")                             'measure over FDR spectral max (around 100kHz)
        parseInstrCommand("LT51:AUTOOFF:OFF")
        parseInstrCommand("LT51:TXLEVEL:10.00")

        ' Cancelling here leaves the unit with whatever correction data it had, including a table
        ' cleared just above.
        If MsgBox("LT51 16dBm FDR Frequency Response. Connect long line terminated in 100 Ohms to TXab", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
            Exit Sub
        End If


        printDebugRAM("Measuring new Calibration values....." + vbNewLine)
        printDebugRAM("FREQ(Hz), LT51" + vbNewLine)

        'read the LT51 baseline values 
        PhaseIndex = 0

        ' Each pass takes 210 readings from 50 kHz to 1.095 MHz, as many as the unit holds for a
        ' phase. The I-phase pass fills FDRBaseLine from 0, and the Q-phase pass continues from
        ' index 210 because PhaseIndex is not reset.
        For FDRFreq = 50000 To 1095000 Step 5000
            parseInstrCommand("LT51:TXFREQ:" + Str(FDRFreq))
            parseInstrCommand("DELAY:300")
            parseInstrCommand("LT51:READ1")
            printDebugRAM(VB6.Format(DataRead * 100, "0") + ",")
            ' Stores hundredths as a Short. The conversion rounds to the nearest integer and
            ' throws if the value falls outside the Short range.
            FDROffset = DataRead * 100
            FDRBaseLine(PhaseIndex) = FDROffset

            PhaseIndex += 1
        Next

        printDebugRAM(vbNewLine)

        parseInstrCommand("LT51:CALVDC:QPHASE")
        For FDRFreq = 50000 To 1095000 Step 5000
            parseInstrCommand("LT51:TXFREQ:" + Str(FDRFreq))
            parseInstrCommand("DELAY:300")
            parseInstrCommand("LT51:READ1")
            printDebugRAM(VB6.Format(DataRead * 100, "0") + ",")
            FDROffset = DataRead * 100
            FDRBaseLine(PhaseIndex) = FDROffset

            PhaseIndex += 1
        Next

        printDebugRAM("Storing new Calibration values....." + vbNewLine)
        TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)
        TxPCEEPROMCMD(Me, EEPROMWRITEBLOCKCMD, E2P_ICORRECTIONS, 105)

        ' PhaseIndex is reused as the byte position in TxData, advancing by two for each value.
        PhaseIndex = 0
        For FreqResp = 0 To 419
            ' GetBytes uses the host's byte order, so on a little-endian PC the low byte goes
            ' first.
            TempDataRead = System.BitConverter.GetBytes(FDRBaseLine(FreqResp))
            TxData(PhaseIndex) = TempDataRead(0)
            TxData(PhaseIndex + 1) = TempDataRead(1)
            PhaseIndex += 2
        Next

        ' Sends exactly 840 bytes, which is 420 values of two bytes each, right after the
        ' write-block command.
        SerialPortUSB.Open()
        SerialPortUSB.Write(TxData, 0, 840)
        Do
            Application.DoEvents()
        Loop While SerialPortUSB.BytesToWrite <> 0
        CommsDelay(Me, 50)
        SerialPortUSB.Close()

        ' Re-protects the EEPROM once the transfer has drained.
        TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)
        printDebugRAM("Finished" + vbNewLine)
    End Sub

End Class
