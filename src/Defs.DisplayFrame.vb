' Draws the instrument's screen onto a GDI+ Graphics surface (title bar, battery gauge, logo,
' five-box side menu, clock, configuration bar and transmit-status row) and, while drawing,
' appends comma-separated "label,value" lines to the shared TestSaveString summary. UpdateScreen
' is the entry point: it blanks the area and then calls the panel routines in a fixed order, so
' the summary lines come out in that same order. Every routine reads module-level state
' (ConfigData entries, layout offsets such as GRAPH_X_OFS and Num_X_Values, revision strings).
' updateTXSTATUSInfo also writes TxLevel and TxFreq. Each routine that creates a font disposes it
' at the end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Text.RegularExpressions

Partial Module Defs
    ''' <summary>
    ''' Turns a frequency into text divided by 1000 with one decimal, adding a thousands separator
    ''' only from 1,000,000 upward; negative values take the first branch.
    ''' </summary>
    Public Function formatFREQ2(ByVal freq As Integer) As String

        ' Example: 12345 gives 12.345, shown as "12.3"; 1234567 gives 1234.567, shown as "1,234.6"
        ' through the grouped format below.
        If freq < 1000000 Then
            ' needs 1 decimal placce
            formatFREQ2 = VB6.Format(freq / 1000, "0.0")
        Else
            formatFREQ2 = VB6.Format(freq / 1000, "0,000.0")
        End If

    End Function

    ''' <summary>
    ''' Formats DMMMeter(j) by magnitude, checking the MAX_LEAKAGE cap first so that it wins over
    ''' every range below it; below 10000 the value is divided by 10, from 10000 upward it is
    ''' divided by 10000.
    ''' </summary>
    Public Function formatLEAKAGEvalue(ByVal j As Integer) As String
        ' LeakageLF is LF value in ohms*10

        If DMMMeter(j) >= MAX_LEAKAGE Then
            ' The cap check comes before the range tests, so a value at or above MAX_LEAKAGE
            ' always shows this fixed text, whatever its size.
            formatLEAKAGEvalue = ">1,000"
        ElseIf DMMMeter(j) < 1000 Then
            'show 1 decimal place
            formatLEAKAGEvalue = VB6.Format(DMMMeter(j) / 10, "0.0")
        ElseIf DMMMeter(j) < 10000 Then
            ' Example: 5000 gives 500 with no decimal, while 500 (previous branch) gives "50.0".
            formatLEAKAGEvalue = VB6.Format(DMMMeter(j) / 10, "0")
        ElseIf DMMMeter(j) < 100000 Then
            ' Example: 12345 / 10000 = 1.2345, shown as "1.23".
            formatLEAKAGEvalue = VB6.Format(DMMMeter(j) / 10000, "0.00")
        ElseIf DMMMeter(j) < 1000000 Then
            ' Example: 250000 / 10000 = 25, shown as "25.0".
            formatLEAKAGEvalue = VB6.Format(DMMMeter(j) / 10000, "0.0")
        Else
            ' Only values below MAX_LEAKAGE reach here; 2000000 would show "200".
            formatLEAKAGEvalue = VB6.Format(DMMMeter(j) / 10000, "0")
        End If

    End Function

    ''' <summary>
    ''' Draws two right-aligned lines whose numbers end at x+16, each followed by a unit symbol: the
    ''' resistance in ohms and a temperature-corrected distance. It also appends both values as one
    ''' CSV row, resistance then distance, to TestSaveString.
    ''' </summary>
    Public Sub displayRFLvalue(ByVal resistance As Integer, ByVal x As Byte, ByVal y As Byte, ByVal gr As System.Drawing.Graphics)
        ' top left location of box = X,Y
        ' resistance is successful resistance in tenths
        Dim tempString As String
        Dim fsize As SizeF
        Dim tempDouble As Double
        Dim fnt8B As New Font("Helvetica", 8, FontStyle.Bold)

        fsize = New SizeF
        ' Resistance is in tenths: 12345 becomes "1,234.5", while 9999 stays ungrouped as "999.9".
        If resistance > 9999 Then
            tempString = VB6.Format(resistance / 10, "0,000.0")
        Else
            tempString = VB6.Format(resistance / 10, "0.0")
        End If
        ' The text is measured so that its right edge lands at x+16, where the ohm symbol starts,
        ' and sits one text height above y.
        fsize = gr.MeasureString(tempString, fnt8B)
        gr.DrawString(tempString, fnt8B, Brushes.Black, x + 16 - fsize.Width, y - fsize.Height)
        TestSaveString = TestSaveString & Regex.Replace(tempString, ",", "") & ","
        Defs.drawOhmBold(x + 16, y - fsize.Height + 1, gr)
        ' display cable loss value in m
        tempDouble = 1000 * (resistance / (CableResistance + CableResistance / 256 * (CableTemperature - 20)))
        If tempDouble > 999.9 Then
            tempString = VB6.Format(tempDouble, "0,000.0")
        Else
            tempString = VB6.Format(tempDouble, "0.0")
        End If
        fsize = gr.MeasureString(tempString, fnt8B)
        ' The second line sits 12 pixels below the first and uses the same right edge at x+16.
        gr.DrawString(tempString, fnt8B, Brushes.Black, x + 16 - fsize.Width, y + 12 - fsize.Height)
        gr.DrawString("m", fnt8B, Brushes.Black, x + 16, y + 12 - fsize.Height)
        TestSaveString = TestSaveString & Regex.Replace(tempString, ",", "") & vbCrLf
        fnt8B.Dispose()
    End Sub

    ''' <summary>
    ''' Repaints the whole display: it blanks it, then draws the panels only when the current
    ''' measurement mode has a test name. Otherwise the white background is all that is left.
    ''' </summary>
    Public Sub UpdateScreen(ByVal gr As Graphics)
        ' will update the whole screen
        'redraw lines if needed
        Dim myheight As Integer

        ' The TFT layout is 40 pixels taller; this matches the 5 × 56 menu height used in
        ' updateMenu (5 × 48 otherwise).
        If TFTDisplay = True Then
            myheight = 279
        Else
            myheight = 239
        End If

        gr.FillRectangle(Brushes.White, 0, 0, 319, myheight)
        If FindTestString(ConfigData(MEASMODE)) <> "" Then
            gr.DrawRectangle(Pens.Black, 0, 0, 319, myheight)
            ' The order matters: updateTitle paints the black bar that the white logo and the
            ' white clock text are drawn on. The later calls also append their summary lines in
            ' this sequence.
            updateTitle(gr)
            updateBattery(gr)
            drawLogo(0, 0, gr)
            updateMenu(gr)
            updateRTC(gr)
            updateLT51ConfigInfo(gr)
            updateTXSTATUSInfo(gr)
        End If

    End Sub

    ''' <summary>
    ''' Draws the gauge at the right end of the title bar, just left of the menu column, which
    ''' starts at GRAPH_X_OFS + Num_X_Values.
    ''' </summary>
    Public Sub updateBattery(ByVal gr As Graphics)

        '************************************************************
        'draw maximum battery size = 36pix (black line is 8 pixels)
        'start 8 pixels from menu
        ''draw battery percentage maximum - 34 pixels
        ' so each bar = 34/4 = 8 pixels and space other 4 bars
        ' each bar = 6 pixels deep and 2 pixels apart
        gr.FillRectangle(Brushes.White, GRAPH_X_OFS + Num_X_Values - 44, 3, 40, 16)
        gr.DrawRectangle(Pens.Black, GRAPH_X_OFS + Num_X_Values - 43, 4, 36, 13)
        ' This short vertical line outside the outline forms the battery's terminal on the right.
        gr.DrawLine(Pens.Black, GRAPH_X_OFS + Num_X_Values - 6, 8, GRAPH_X_OFS + Num_X_Values - 6, 13)

        ' The bars fill from the left as the level rises: 70 passes only the 68 and 36 tests, so
        ' the two leftmost bars are drawn, and below 36 only the empty outline is shown. Each bar
        ' is 7 wide at an 8-pixel pitch.
        If (ConfigData(BATTSTATUS)) >= 80 Then gr.FillRectangle(Brushes.Black, GRAPH_X_OFS + Num_X_Values - 40 + 24, 6, 7, 10)
        If (ConfigData(BATTSTATUS)) >= 73 Then gr.FillRectangle(Brushes.Black, GRAPH_X_OFS + Num_X_Values - 40 + 16, 6, 7, 10)
        If (ConfigData(BATTSTATUS)) >= 68 Then gr.FillRectangle(Brushes.Black, GRAPH_X_OFS + Num_X_Values - 40 + (8), 6, 7, 10)
        If (ConfigData(BATTSTATUS)) >= 36 Then gr.FillRectangle(Brushes.Black, GRAPH_X_OFS + Num_X_Values - 40 + (0), 6, 7, 10)

    End Sub

    ''' <summary>
    ''' Redraws the row at y=23 with the transmit impedance, then either OFF, G227 TEL or the
    ''' transmit frequency and level. It may also show a noise margin. It appends the matching
    ''' summary lines and, depending on the firmware revision, overwrites the shared TxLevel/TxFreq
    ''' values first.
    ''' </summary>
    Public Sub updateTXSTATUSInfo(ByVal gr As Graphics)
        Dim valuestr As String
        Dim tservmode As Byte
        Dim FontBS8 As New Font("Helvetica", 8, FontStyle.Regular)
        ' bottom right - Terminal Termination
        ' center bottom left  - Tx value in kHz and 0.00dBm
        ' center top left - TDR PVF
        ' center bottom left - noise margin
        Dim fsize As New SizeF

        fsize = New SizeF
        tservmode = ConfigData(MEASMODE) And 127 'mask off ringing bit for codes below
        ' When the DSPMODE bits are set, bit 6 is cleared as well, so the mode comparisons below
        ' ignore bits 6 and 7.
        If (tservmode And DSPMODE) Then tservmode = tservmode And 63
        gr.FillRectangle(Brushes.White, GRAPH_X_OFS, 23, Num_X_Values, 12)
        gr.DrawString("Tx:", FontBS8, Brushes.Black, GRAPH_X_OFS, 23)
        fsize = gr.MeasureString(ZStrings(GetZMode(ZTX)), FontBS8)
        gr.DrawString(ZStrings(GetZMode(ZTX)), FontBS8, Brushes.Black, GRAPH_X_OFS + Num_X_Values - 11 - fsize.Width, 23)
        drawOhmRegular(GRAPH_X_OFS + Num_X_Values - 12, 23, 0, gr)
        ' The ZTX line is completed here; the "Tx" prefix on the next line is finished by
        ' whichever branch below runs, giving "Tx,OFF", "Tx, G227TEL" or "TxFreq,…" followed by
        ' "TxLevel,…".
        TestSaveString = TestSaveString & "ZTX," & ZStrings(GetZMode(ZTX)) & " Ohm" & vbCrLf

        TestSaveString = TestSaveString & "Tx"

        ' TxLevel is in hundredths of a dB, since it is shown divided by 100: -1000 shows "-10.00"
        ' and -600 shows "-6.00". Modes not listed here keep whatever level was already set.
        If VB.Left(LT51MSPRev, 1) = "5" Then
            If tservmode = DMM_IMPEDANCE Then
                TxLevel = 0 'base 5 tone is 0dBm
                TxFreq = 1000
            ElseIf (tservmode And 191) = LOADCOILS Then
                TxLevel = 0
            ElseIf tservmode = LCL Then
                TxLevel = 0
            End If
        ElseIf LT51MSPRev = "3.2" Then
            If tservmode = DMM_IMPEDANCE Then
                TxLevel = -1000
                TxFreq = 1000
            ElseIf (tservmode And 191) = LOADCOILS Then
                TxLevel = -1000
            ElseIf tservmode = LCL Then
                TxLevel = 0
            End If
        Else 'rev 3.1
            If tservmode = DMM_IMPEDANCE Then
                TxLevel = -600
                TxFreq = 1000
            ElseIf (tservmode And 191) = LOADCOILS Then
                TxLevel = -600
            ElseIf tservmode = LCL Then
                TxLevel = 0
            End If
        End If

        'Need to draw Tx if G227 or TDR is on or Tx is normal termination 600R
        ' explicitly test for TDR and G227 and if not one of the Z modes then display value. If Z mode ,display Zmode
        If (ConfigData(TXSOURCE) = OFF Or tservmode = PSD Or tservmode = FEXTALK) And ((tservmode And BRIDGEMODE) = 0 Or tservmode = TDRValue) And tservmode <> LCL And tservmode <> NEXTALK Then
            ' OFF is shown when the source is off, or the mode is PSD or FEXTALK. The mode must
            ' also either have no bridge bits or be TDR, and must not be LCL or NEXTALK; the
            ' Boolean And/Or here evaluates every operand.
            gr.DrawString("OFF", FontBS8, Brushes.Black, 47, 23)
            TestSaveString = TestSaveString & ",OFF" & vbCrLf
            If tservmode = TDRValue Then 'TDR
                ' TDR also shows the configured PVF as a whole percentage next to OFF.
                valuestr = "PVF: " & VB6.Format(ConfigData(PVFCONFIG), "0") & " %"
                gr.DrawString(valuestr, FontBS8, Brushes.Black, 88, 23)
                TestSaveString = TestSaveString & valuestr & vbCrLf

            End If
        ElseIf ConfigData(TXSOURCE) = G227TEL And (tservmode And BRIDGEMODE) = 0 And tservmode <> LCL Then
            gr.DrawString("G227 TEL", FontBS8, Brushes.Black, 47, 23)
            TestSaveString = TestSaveString & ", G227TEL" & vbCrLf
        Else
            ' The frequency is right-aligned to x=94 with "kHz" after it, and the level is
            ' right-aligned to x=176 with "dBm" after it. Commas are stripped from the saved
            ' frequency to keep the CSV intact.
            valuestr = formatFREQ7(TxFreq)
            fsize = gr.MeasureString(valuestr, FontBS8)
            gr.DrawString(valuestr, FontBS8, Brushes.Black, 94 - fsize.Width, 23)
            TestSaveString = TestSaveString & "Freq," & Regex.Replace(valuestr, ",", "") & " kHz" & vbCrLf
            gr.DrawString("kHz", FontBS8, Brushes.Black, 95, 23)
            valuestr = VB6.Format((TxLevel) / 100, "0.00")
            fsize = gr.MeasureString(valuestr, FontBS8)
            gr.DrawString(valuestr, FontBS8, Brushes.Black, 176 - fsize.Width, 23)
            gr.DrawString("dBm", FontBS8, Brushes.Black, 175, 23)

            TestSaveString = TestSaveString & "TxLevel," & valuestr & " dBm" & vbCrLf
        End If

        ' Applies only to BITRATE when the third character of the revision string is "0" (for
        ' example "5.0"). The left part of the row is relabelled and the margin, in hundredths, is
        ' drawn at the level position.
        If tservmode = BITRATE And Mid(LT51MSPRev, 3, 1) = "0" Then
            gr.FillRectangle(Brushes.White, GRAPH_X_OFS, 23, 76, 12)
            gr.DrawString("Noise Margin:", FontBS8, Brushes.Black, GRAPH_X_OFS, 23)
            valuestr = VB6.Format((NoiseMargin) / 100, "0.00")
            fsize = gr.MeasureString(valuestr, FontBS8)
            gr.DrawString(valuestr, FontBS8, Brushes.Black, 176 - fsize.Width, 23)
            gr.DrawString("dB", FontBS8, Brushes.Black, 175, 23)
            TestSaveString = TestSaveString & "Noise Margin (dB)," & valuestr & vbCrLf
        End If

        FontBS8.Dispose()
    End Sub

    ''' <summary>
    ''' In the recorder view it draws the start date and time from the Start* fields and appends
    ''' start and stop/duration lines; otherwise it draws the saved list's date and time for
    ''' Selectedtest and appends nothing.
    ''' </summary>
    Public Sub updateRTC(ByVal gr As Graphics)
        'update the starttime, date  only used in the LT51 View application.
        'puts the date at the top right of the screen.
        Dim FontBS8 As New Font("Helvetica", 8, FontStyle.Regular)
        Dim datestring As String
        Dim timestring As String

        If LCDDisplay = LCDRECORDERDISPLAY Then 'save screen for do_save buts
            ' Each part is zero-padded to two digits, so hours 9, minutes 7 and seconds 3 give
            ' "09:07:03"; the date is built the same way with dashes.
            datestring = VB6.Format(StartDay, "00") & "-"
            datestring = datestring & VB6.Format(StartMonth, "00") & "-"
            datestring = datestring & VB6.Format(StartYear, "00")
            timestring = VB6.Format(StartHrs, "00") & ":"
            timestring = timestring & VB6.Format(StartMins, "00") & ":"
            timestring = timestring & VB6.Format(StartSecs, "00")

            ' White text, so it relies on the black title bar already painted by updateTitle; y=-1
            ' and y=9 stack the two lines inside that bar.
            gr.DrawString(datestring, FontBS8, Brushes.White, GRAPH_X_OFS + Num_X_Values - 96, -1)
            gr.DrawString(timestring, FontBS8, Brushes.White, GRAPH_X_OFS + Num_X_Values - 96, 9)
            TestSaveString = TestSaveString & "Start Time," & datestring & " " & timestring & vbCrLf
            ' Both branches pass the same arguments: the start date plus the result count times
            ' the interval chosen by RECINTERVAL. Only the label written here depends on the
            ' checkbox.
            If frmLT51View.optDateDisplay.Checked Then
                TestSaveString = TestSaveString & "Stop Time," & DisplayDateTime(StartYear, StartMonth, StartDay, NumRecorderResults * RecSamplingInterval(ConfigData(RECINTERVAL))) & vbCrLf
            Else
                TestSaveString = TestSaveString & "Duration," & DisplayDateTime(StartYear, StartMonth, StartDay, NumRecorderResults * RecSamplingInterval(ConfigData(RECINTERVAL))) & vbCrLf
            End If
        Else
            gr.DrawString(SavedTestListDate(Selectedtest), FontBS8, Brushes.White, GRAPH_X_OFS + Num_X_Values - 96, -1)
            gr.DrawString(SavedTestListTime(Selectedtest), FontBS8, Brushes.White, GRAPH_X_OFS + Num_X_Values - 96, 9)
        End If
        FontBS8.Dispose()
    End Sub

    ''' <summary>
    ''' Paints the 22-pixel black bar across the graph width and writes the test name at x=25, just
    ''' to the right of the 20-pixel logo drawn at the origin.
    ''' </summary>
    Public Sub updateTitle(ByVal gr As Graphics)
        'paint black box and add test type...
        Dim FontBS8 As New Font("Helvetica", 8, FontStyle.Bold)
        gr.FillRectangle(Brushes.Black, 0, 0, GRAPH_X_OFS + Num_X_Values, 22)
        gr.DrawString(FindTestString(ConfigData(MEASMODE)), FontBS8, Brushes.White, 25, 3)
        FontBS8.Dispose()
    End Sub

    ''' <summary>
    ''' Redraws the five stacked menu boxes to the right of the graph, each showing MainMenuText(m)
    ''' in bold above SubMenuText(m) in regular type, centred horizontally.
    ''' </summary>
    Public Sub updateMenu(ByVal gr As Graphics)
        ' draw menu boxes
        ' erase existing menu drawing if visible
        ' draw new menu drawing
        Dim m As Short
        Dim fsize As New SizeF
        Dim FontBS8 As New Font("Helvetica", 8, FontStyle.Bold)
        Dim FontR8 As New Font("Helvetica", 8, FontStyle.Regular)
        Dim vspace As Integer

        If TFTDisplay = True Then
            ' Five boxes of 56 or 48 pixels give 280 or 240 pixels, the two screen heights used by
            ' UpdateScreen.
            vspace = 56
        Else
            vspace = 48
        End If

        gr.FillRectangle(Brushes.White, GRAPH_X_OFS + Num_X_Values, 0, MenuWidth - 1, (vspace * 5) - 1)
        gr.DrawRectangle(Pens.Black, GRAPH_X_OFS + Num_X_Values, 0, MenuWidth - 1, (vspace * 5) - 1)
        'draw separator lines between the 5 menu boxes
        For m = 1 To 4
            gr.DrawLine(Pens.Black, GRAPH_X_OFS + Num_X_Values, LCD_Y_OFS + vspace * m, 319, LCD_Y_OFS + vspace * m)
        Next m
        'draw writing centred in each menu box
        For m = 1 To 5
            fsize = gr.MeasureString(MainMenuText(m), FontBS8)
            ' The centre x is LCD_X_OFS + 320 − MenuWidth/2 − 1. With vspace 48 and m=2, the box
            ' middle is 72, so the main text starts at y=58 and the sub text (next draw) at y=74.
            gr.DrawString(MainMenuText(m), FontBS8, Brushes.Black, LCD_X_OFS + (320 - (MenuWidth >> 1) - 1) - fsize.Width / 2, (vspace * (m - 1)) + (vspace \ 2) - 14)
            fsize = gr.MeasureString(SubMenuText(m), FontR8)
            gr.DrawString(SubMenuText(m), FontR8, Brushes.Black, LCD_X_OFS + (320 - (MenuWidth >> 1) - 1) - fsize.Width / 2, (vspace * (m - 1)) + (vspace \ 2) + 2)
        Next m
        ' For "Z" a white patch covers part of box 3's main text and an ohm symbol is drawn there;
        ' a second symbol goes on box 4's sub-text line.
        If MainMenuText(3) = "Z" Then 'draw Ohm symbol (IZMany mode)
            gr.FillRectangle(Brushes.White, 320 - (MenuWidth >> 1) - 8, (vspace * 2) + (vspace \ 2) - 14, 15, 14)
            Defs.drawOhmBold(LCD_X_OFS + (320 - (MenuWidth >> 1) - 5), (vspace * 2) + (vspace \ 2) - 14, gr)
            Defs.drawOhmBold(LCD_X_OFS + (320 - (MenuWidth >> 1) - 13), (vspace * 3) + (vspace \ 2) + 2, gr)
        End If
        FontBS8.Dispose()
        FontR8.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the black status bar along the bottom of the graph and writes averaging, receive
    ''' impedance, resolution, interface and hook status in white. It also draws the terminal or
    ''' zoom label, the centre frequency and the overload/range flags just below the graph, and
    ''' appends most of these as summary lines.
    ''' </summary>
    Public Sub updateLT51ConfigInfo(ByVal gr As Graphics)
        ' write AVG, font 8 bold (white writing) 
        ' write Span font 8 normal ( 0-20kHz)
        ' write T5 or T8 or ohms. (5 is ohm, 8 is T8) font bold normal
        ' write filter value 30 or 50Hz
        ' write ZRX value
        ' draw black panel height 15
        ' write AVG,PK HOLD
        Dim showCentreFreq As Boolean
        Dim lt51displaystr As String
        Dim FontBS8 As New Font("Helvetica", 8, FontStyle.Bold)
        Dim FontRS8 As New Font("Helvetica", 8, FontStyle.Regular)
        Dim fsize As New SizeF
        Dim tservmode As Byte
        Dim AVG_YOffset As Integer

        fsize = New SizeF
        If TFTDisplay = True Then
            ' The bar occupies the 15 pixels directly above this offset, so it ends at the screen
            ' height used in UpdateScreen.
            AVG_YOffset = 280
        Else
            AVG_YOffset = 240
        End If
        tservmode = ConfigData(MEASMODE) And 127 'mask off ringing bit for codes below
        If (tservmode And DSPMODE) Then tservmode = tservmode And 63

        gr.FillRectangle(Brushes.Black, 0, LCD_Y_OFS + AVG_YOffset - 15, GRAPH_X_OFS + Num_X_Values, 15)
        If ConfigData(AVERAGING) = AVGON Then
            fsize = gr.MeasureString("AVG:", FontBS8)
            gr.DrawString("AVG:", FontBS8, Brushes.White, 40 - fsize.Width, LCD_Y_OFS + AVG_YOffset - 14)
            ' The count is 4 to the power NUMOFAVGS: 3 gives 2^6 = 64, and Str adds a leading
            ' space, giving " 64x".
            gr.DrawString(Str(2 ^ (2 * ConfigData(NUMOFAVGS))) & "x", FontRS8, Brushes.White, 40, LCD_Y_OFS + AVG_YOffset - 14)
            TestSaveString = TestSaveString & "AVG:," & Str(2 ^ (2 * ConfigData(NUMOFAVGS))) & "x" & vbCrLf
        End If
        If ConfigData(AVERAGING) = PKHOLDON Then
            fsize = gr.MeasureString("PK HOLD", FontBS8)
            gr.DrawString("PK HOLD", FontBS8, Brushes.White, 0, LCD_Y_OFS + AVG_YOffset - 14)
            TestSaveString = TestSaveString & "PK HOLD" & vbCrLf
        End If
        TestSaveString = TestSaveString & "ZRTX,"
        ' A loop termination replaces the whole impedance field; otherwise the optional HiZ prefix
        ' is right-aligned to end near x=82, just before the impedance value at x=80.
        If GetZINTerm() = 2 Then
            gr.DrawString("LOOP", FontRS8, Brushes.White, 64, LCD_Y_OFS + AVG_YOffset - 14)
            TestSaveString = TestSaveString & "LOOPED" & vbCrLf
        Else
            If ((GetZINTerm() = 0) And ((ConfigData(MEASMODE) And BRIDGEMODE) = 0) And (GetTXRXMode() = 1)) Then
                fsize = gr.MeasureString("HiZ", FontRS8)
                gr.DrawString("HiZ", FontRS8, Brushes.White, 80 - fsize.Width + 2, LCD_Y_OFS + AVG_YOffset - 14)
                TestSaveString = TestSaveString & "HiZ "
            End If
            fsize = gr.MeasureString(ZStrings(GetZMode(ZRTX)), FontRS8)
            gr.DrawString(ZStrings(GetZMode(ZRTX)), FontRS8, Brushes.White, 80, LCD_Y_OFS + AVG_YOffset - 14)
            ' The summary line reads "ZRTX," then the optional "HiZ ", the impedance string and "
            ' Ohm".
            TestSaveString = TestSaveString & ZStrings(GetZMode(ZRTX)) & " Ohm" & vbCrLf
            ' The ohm symbol is placed after the measured width of the impedance text and is left
            ' off for "TN12".
            If ZStrings(GetZMode(ZRTX)) <> "TN12" Then
                Defs.drawOhmRegular(CInt(80 + fsize.Width - 2), LCD_Y_OFS + AVG_YOffset - 14, 1, gr)
            End If
        End If

        If tservmode = TDRValue Then
            ' Example: Xscale 64000 gives 64000/1000/32 = 2, shown as "2.000 m".
            lt51displaystr = VB6.Format(Xscale / 1000 / 32, "0.000") & " m"
        Else
            ' The resolution is the decimation's frequency step times the window's ENBW factor,
            ' divided by 32, then formatted in kHz.
            lt51displaystr = formatFREQ5(FreqRes(ConfigData(DECIMATION)) * WindowENBW(ConfigData(WINDOW)) / 32) & " kHz"
        End If
        fsize = gr.MeasureString(lt51displaystr, FontRS8)
        gr.DrawString(lt51displaystr, FontRS8, Brushes.White, 140 - fsize.Width / 2, LCD_Y_OFS + AVG_YOffset - 14)
        TestSaveString = TestSaveString & "FFT ResBW," & lt51displaystr & vbCrLf

        fsize = gr.MeasureString(LTypeStrings(GetTXRXMode), FontRS8)
        ' Interface and hook labels are centred 48 and 4 pixels left of the graph's right edge.
        gr.DrawString(LTypeStrings(GetTXRXMode), FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 48 - fsize.Width / 2, LCD_Y_OFS + AVG_YOffset - 14)
        TestSaveString = TestSaveString & "Interface," & LTypeStrings(GetTXRXMode) & vbCrLf
        fsize = gr.MeasureString(HookStrings(ConfigData(HOOK)), FontRS8)
        gr.DrawString(HookStrings(ConfigData(HOOK)), FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 4 - fsize.Width / 2, LCD_Y_OFS + AVG_YOffset - 14)
        TestSaveString = TestSaveString & "Hook Status," & HookStrings(ConfigData(HOOK)) & vbCrLf
        If LCDDisplay <> LCDDMMDISPLAY Then

            ' do Startpage or frequency value here
            If tservmode = TDRValue Then
                ' Zoom is 2 to the power of ConfigData(21), so 3 gives " 8x". This value and the
                ' terminal string are drawn but not added to the summary.
                lt51displaystr = Str(2 ^ ConfigData(HORIZZOOM)) & "x"
            Else
                lt51displaystr = TerminalStrings(ConfigData(TERMINALS))
            End If
            fsize = gr.MeasureString(lt51displaystr, FontRS8)
            ' The recorder view puts the terminal/zoom label further right (centred at 52 pixels
            ' left of the graph edge) than the other views (140 pixels left); a 24-pixel black
            ' patch sits behind it.
            If LCDDisplay = LCDRECORDERDISPLAY Then
                gr.FillRectangle(Brushes.Black, LCD_X_OFS + Num_X_Values - 64, GRAPH_Y_OFS + Num_Y_Values + 1, 24, 12)
                gr.DrawString(lt51displaystr, FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 64 + (12) - fsize.Width / 2, GRAPH_Y_OFS + Num_Y_Values)
            Else
                gr.FillRectangle(Brushes.Black, LCD_X_OFS + Num_X_Values - 140 - 12, GRAPH_Y_OFS + Num_Y_Values + 1, 24, 12)
                gr.DrawString(lt51displaystr, FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 140 - fsize.Width / 2, GRAPH_Y_OFS + Num_Y_Values)
            End If
            ' With a 240-point graph the centre frequency appears when any FILTER bit above bit 0
            ' is set; otherwise it appears when StartFreq is positive.
            If (Num_X_Values = 240) Then
                showCentreFreq = (ConfigData(FILTER) And 254) <> 0
            Else
                showCentreFreq = StartFreq > 0
            End If
            If showCentreFreq And tservmode <> TDRValue Then

                lt51displaystr = formatFREQ5(CenterFreq) & " kHz"
                fsize = gr.MeasureString(lt51displaystr, FontRS8)
                ' A 56-pixel black patch centred at 100 pixels left of the graph edge covers the
                ' previous value before the new one is drawn.
                gr.FillRectangle(Brushes.Black, LCD_X_OFS + (Num_X_Values - 100 - 28), GRAPH_Y_OFS + Num_Y_Values + 1, 56, 12)
                gr.DrawString(lt51displaystr, FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 100 - fsize.Width / 2, GRAPH_Y_OFS + Num_Y_Values)
                TestSaveString = TestSaveString & "Fcentre," & lt51displaystr & vbCrLf
            End If
        End If

        ' A True comparison acts as all bits set in VB's And, so this equals MEASMODE And DSPMODE
        ' outside the DMM display and is 0 inside it.
        If (ConfigData(MEASMODE) And DSPMODE And (LCDDisplay <> LCDDMMDISPLAY)) <> 0 Then
            If LCDDisplay <> LCDRECORDERDISPLAY Then 'not for save screen only view
                ' Only the low four bits of RANGEMSG are compared, so the upper bits do not affect
                ' which flag is shown.
                If (ConfigData(RANGEMSG) And &HF) = RXOVERLOADMSG Then
                    fsize = gr.MeasureString("OVLD", FontRS8)
                    gr.FillRectangle(Brushes.Black, LCD_X_OFS + Num_X_Values - 56 - 16, GRAPH_Y_OFS + Num_Y_Values + 1, 32, 12)
                    gr.DrawString("OVLD", FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 56 - fsize.Width / 2, GRAPH_Y_OFS + Num_Y_Values)
                ElseIf (ConfigData(RANGEMSG) And &HF) = ADJRXRANGEMSG Then
                    fsize = gr.MeasureString("RNG", FontRS8)
                    gr.FillRectangle(Brushes.Black, LCD_X_OFS + Num_X_Values - 56 - 16, GRAPH_Y_OFS + Num_Y_Values + 1, 32, 12)
                    gr.DrawString("RNG", FontRS8, Brushes.White, LCD_X_OFS + Num_X_Values - 56 - fsize.Width / 2, GRAPH_Y_OFS + Num_Y_Values)
                End If
            End If
        End If

        FontRS8.Dispose()
        FontBS8.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the 20-pixel logo in white lines, so it is only visible on the black title bar; xofs
    ''' and yofs are read but never changed.
    ''' </summary>
    Public Sub drawLogo(ByRef xofs As Integer, ByRef yofs As Integer, ByVal gr As Graphics)
        ' draw LT51 logo with variable x any y start as offset (Topleft of box)

        gr.DrawLine(Pens.White, xofs + (10), yofs + 1, xofs + 1, yofs + (10))
        ' Two nested diamonds centred on (10,10) are drawn one pixel apart, giving a
        ' two-pixel-thick outline.
        gr.DrawLine(Pens.White, xofs + 1, yofs + (10), xofs + (10), yofs + (19))
        gr.DrawLine(Pens.White, xofs + (10), yofs + (19), xofs + (19), yofs + (10))
        gr.DrawLine(Pens.White, xofs + (19), yofs + (10), xofs + (10), yofs + 1)

        gr.DrawLine(Pens.White, xofs + (10), yofs + 2, xofs + 2, yofs + (10))
        gr.DrawLine(Pens.White, xofs + 2, yofs + (10), xofs + (10), yofs + (18))
        gr.DrawLine(Pens.White, xofs + (10), yofs + (18), xofs + (18), yofs + (10))
        gr.DrawLine(Pens.White, xofs + (18), yofs + (10), xofs + (10), yofs + 2)

        gr.DrawRectangle(Pens.White, xofs + (9), yofs + 5, 2, 10)
        gr.DrawLine(Pens.White, xofs + (6), yofs + (10), xofs + (14), yofs + (10))
        gr.DrawLine(Pens.White, xofs + (6), yofs + 8, xofs + (6), yofs + (12))
        gr.DrawLine(Pens.White, xofs + (14), yofs + 8, xofs + (14), yofs + (12))
        ' This black line down x=10 splits the white 2×10 rectangle drawn above into two thin
        ' strokes.
        gr.DrawLine(Pens.Black, xofs + (10), yofs + 5, xofs + (10), yofs + (16))
    End Sub

End Module
