' Renders the instrument's meter screen onto a Graphics surface and, at the same time, appends a
' CSV-style record of the shown values to TestSaveString. showDMMData reads the measurement mode
' and settings from ConfigData and draws the circuit diagram bitmap for that mode. It then
' overlays impedance, span, filter, range, transmit and readout text, using formatdB2mv and
' formatFREQ7 to turn raw integer readings into display strings. Readings arrive as scaled
' integers in DMMMeter: hundredths of a dB for levels, hertz for frequencies, and two 16-bit
' fields packed into one value in the DC voltage and impedance modes. formatFREQ5 follows the same
' scheme as formatFREQ7 but keeps fewer decimals above 100 kHz.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Text.RegularExpressions

Partial Module Defs


    ''' <summary>
    ''' Draws the whole meter page in a fixed order: base screen, diagram, receive-side labels, span
    ''' and filter, range flags, transmit settings, then the numeric readouts. Every value that is
    ''' drawn is also appended to TestSaveString as a "label,value" line.
    ''' </summary>
    Public Sub showDMMData(ByVal gr As Graphics)

        Dim ShowCenterFreq As Boolean
        Dim span As Integer
        Dim DMMDisplayFont As New Font("Helvetica", 11, FontStyle.Bold)
        Dim DMMDisplayFont2 As New Font("Helvetica", 18, FontStyle.Regular)
        Dim DMMDisplayPSmall As New Font("Helvetica", 8, FontStyle.Bold)
        Dim DMMDisplayFontSmall As New Font("Helvetica", 8, FontStyle.Regular)
        Dim strsize As SizeF
        strsize = New SizeF(0, 0)
        ' The bitmaps are loaded from paths relative to the working directory on every call and
        ' disposed at the end. A missing file makes the Bitmap constructor throw before anything
        ' is drawn.
        Dim bitmap1 As New Bitmap("LT51GUI_bridge.bmp")
        Dim bitmap2 As New Bitmap("LT51GUI_LCL.bmp")
        Dim bitmap3 As New Bitmap("LT51GUI_OFFHOOK.bmp")
        Dim OSBbitmap As New Bitmap("LT51GUI_OSB.bmp")
        Dim RTXBitmap As New Bitmap("LT51GUI_RTX.bmp")
        Dim TXRXBitmap As New Bitmap("LT51GUI_TXRX.bmp")
        Dim VDCBitmap As New Bitmap("LT51GUI_VDC.bmp")
        Dim span_bmap As New Bitmap("SpanBW.bmp")
        Dim CF_span_bmap As New Bitmap("SelectiveBW.bmp")
        Dim testmode As Byte
        Dim showoffhook As Boolean
        Dim x_ofs_tmp As Integer
        Dim y_ofs As Short
        Dim testmode_str As String
        Dim FormatStr As String


        ' Bit 7 is masked off the mode byte. When the bit tested by DSPMODE is set, bit 6 is
        ' cleared as well, so that testmode compares equal to constants such as OSB, LCL or PSD.
        testmode = ConfigData(MEASMODE) And &H7F
        showoffhook = testmode And DSPMODE
        If showoffhook Then
            testmode = testmode And &H3F
        End If
        ' Anchor points for the three readout rows: row 0 is the lowest (y 220) and row 2 the
        ' highest (y 162). Values are drawn right-aligned to x at y-20, and units start at x at
        ' y-10.
        DMM_x_ofs(0) = 232
        DMM_x_ofs(1) = 232
        DMM_x_ofs(2) = 200
        DMM_y_ofs(0) = 220
        DMM_y_ofs(1) = 191
        DMM_y_ofs(2) = 162

        ' Everything below is drawn after this call, so it paints over whatever the call leaves on
        ' the surface.
        Call UpdateScreen(gr)


        ' With Option Strict Off, each masked test counts as true when it is nonzero. Only one
        ' diagram is drawn, always at (0, 22).
        If testmode And BRIDGEMODE Then '   Input impedance bridging?
            gr.DrawImage(bitmap1, 0, 22)
        ElseIf testmode And BALMODE Then ' is it current measurement?
            If testmode = OSB Then
                gr.DrawImage(OSBbitmap, 0, 22)
            Else
                gr.DrawImage(bitmap2, 0, 22)
            End If
        Else
            ' When GetTXRXMode returns 0, ConfigData(11) = 1 picks the off-hook diagram.
            If GetTXRXMode() = 0 Then
                If ConfigData(HOOK) = OFFHOOK Then
                    gr.DrawImage(bitmap3, 0, 22)
                Else
                    gr.DrawImage(RTXBitmap, 0, 22)
                End If
            Else
                If testmode = DMM_VOLTAGE Then
                    gr.DrawImage(VDCBitmap, 0, 22)
                Else
                    gr.DrawImage(TXRXBitmap, 0, 22)
                End If

            End If
        End If

        gr.DrawLine(Pens.Black, 0, 0, 0, 239)


        ' This block uses the unmasked mode byte, so receive-side labels are skipped whenever the
        ' bridge bit is set.
        If (ConfigData(MEASMODE) And BRIDGEMODE) = 0 Then
            If GetZINTerm() = 0 And (GetTXRXMode() = 1) Then
                strsize = gr.MeasureString("HiZ", DMMDisplayFontSmall)
                ' A white box is painted first to blank that area of the diagram before "HiZ" is
                ' drawn, right-aligned to x 217.
                gr.FillRectangle(Brushes.White, 190, 45, 30, 14)
                gr.DrawString("HiZ", DMMDisplayFontSmall, Brushes.Black, 217 - strsize.Width, 45)
            End If

            If ConfigData(MEASMODE) = DMM_VOLTAGE And ConfigData(HOOK) = ONHOOK Then
                gr.DrawString("1 M", DMMDisplayFontSmall, Brushes.Black, 190, 62) 'draw ohm symbol for 1M input Z
                Call drawOhmRegular(208, 62, 0, gr)
            Else
                strsize = gr.MeasureString(ZStrings(GetZMode(ZRTX)), DMMDisplayFontSmall)

                ' TN12 has no ohm symbol, so it is right-aligned 10 px further over to fill the
                ' space the symbol would take.
                If ZStrings(GetZMode(ZRTX)) = "TN12" Then
                    gr.DrawString(ZStrings(GetZMode(ZRTX)), DMMDisplayFontSmall, Brushes.Black, 220 - strsize.Width, 65)
                Else
                    gr.DrawString(ZStrings(GetZMode(ZRTX)), DMMDisplayFontSmall, Brushes.Black, 210 - strsize.Width, 65)
                    Call drawOhmRegular(210, 65, 0, gr)
                End If
            End If
        End If


        ' At 240 points, a center frequency counts as shown for any filter code other than 0 or 1,
        ' because And &HFE clears only the low bit.
        If Num_X_Values = 240 Then
            ' if using MID RES
            ShowCenterFreq = (ConfigData(FILTER) And &HFE)
        Else
            ShowCenterFreq = (CenterFreq > 0)
        End If

        If Not (ConfigData(MEASMODE) = DMM_VOLTAGE) Then
            If ShowCenterFreq Then
                gr.DrawImage(CF_span_bmap, 176, 105)
            Else
                gr.DrawImage(span_bmap, 175, 105)
                ' Decimation settings above 7 scale the per-point resolution by 231 points instead
                ' of Num_X_Values.
                If ConfigData(DECIMATION) > 7 Then
                    span = (FreqRes(ConfigData(DECIMATION)) * 231)
                Else
                    span = (FreqRes(ConfigData(DECIMATION)) * Num_X_Values)
                End If
                FormatStr = formatFREQ2(span) & " kHz"
                strsize = gr.MeasureString(FormatStr, DMMDisplayFontSmall)
                gr.DrawString(FormatStr, DMMDisplayFontSmall, Brushes.Black, 260 - strsize.Width, 125)
                ' Commas are removed from the saved value so that thousands separators do not
                ' split the CSV field.
                TestSaveString = TestSaveString & "Span (kHz):," & Regex.Replace(FormatStr, ",", "") & vbNewLine

            End If
        End If

        If (ConfigData(MEASMODE) And DSPMODE) Then
            ' The filter name is drawn white on a black box, right-aligned to x 190, but never in
            ' TDR mode. The save line is still written even when the filter code is 0.
            If ConfigData(FILTER) <> 0 And testmode <> TDRValue Then
                FormatStr = FilterStrings(ConfigData(FILTER))
                strsize = gr.MeasureString(FormatStr, DMMDisplayFontSmall)
                gr.FillRectangle(Brushes.Black, 190 - strsize.Width - 1, 101, strsize.Width, 12)
                gr.DrawString(FormatStr, DMMDisplayFontSmall, Brushes.White, 190 - strsize.Width, 100)
            End If
            TestSaveString = TestSaveString & "Filter," & FilterStrings(ConfigData(FILTER)) & vbNewLine

            If LCDDisplay <> LCDRECORDERDISPLAY Then
                ' Low nibble 2 draws OVLD, 1 draws RNG, other values draw nothing.
                If (ConfigData(RANGEMSG) And 15) = RXOVERLOADMSG Then
                    strsize = gr.MeasureString("OVLD", DMMDisplayFontSmall)
                    gr.FillRectangle(Brushes.Black, 250 - strsize.Width - 1, 101, strsize.Width, 12)
                    gr.DrawString("OVLD", DMMDisplayFontSmall, Brushes.White, 250 - strsize.Width, 100)
                ElseIf (ConfigData(RANGEMSG) And 15) = ADJRXRANGEMSG Then
                    strsize = gr.MeasureString("RNG", DMMDisplayFontSmall)
                    gr.FillRectangle(Brushes.Black, 250 - strsize.Width - 1, 101, strsize.Width, 12)
                    gr.DrawString("RNG", DMMDisplayFontSmall, Brushes.White, 250 - strsize.Width, 100)
                End If
            End If
        End If

        ' draw ZTX ohm symbol
        strsize = gr.MeasureString(ZStrings(GetZMode(ZTX)), DMMDisplayFontSmall)
        ' The ZTX label position follows the diagram picked above: LCL, bridge or everything else.
        ' All three positions are offset by LCD_X_OFS and LCD_Y_OFS.
        If testmode = LCL Then
            x_ofs_tmp = 110 : y_ofs = 75
        Else
            If testmode And BRIDGEMODE Then
                x_ofs_tmp = 132 : y_ofs = 105
            Else
                x_ofs_tmp = 60 : y_ofs = 90
            End If
        End If
        If ZStrings(GetZMode(ZTX)) = "TN12" Then
            gr.DrawString(ZStrings(GetZMode(ZTX)), DMMDisplayFontSmall, Brushes.Black, LCD_X_OFS + x_ofs_tmp + 10 - strsize.Width, LCD_Y_OFS + y_ofs)
        Else
            gr.DrawString(ZStrings(GetZMode(ZTX)), DMMDisplayFontSmall, Brushes.Black, LCD_X_OFS + x_ofs_tmp - strsize.Width, LCD_Y_OFS + y_ofs)
            Call drawOhmRegular(LCD_X_OFS + x_ofs_tmp, LCD_Y_OFS + y_ofs, 0, gr)

        End If

        TestSaveString = TestSaveString & "ZTX," & ZStrings(GetZMode(ZTX)) & " Ohm" & vbNewLine

        ' "Tx" is completed by one branch, giving "Tx,OFF", "Tx, G227TEL" or "TxFreq,..." in the
        ' saved record.
        TestSaveString = TestSaveString & "Tx"
        ' The transmitter shows OFF when the source is off, or in PSD or far-end crosstalk modes.
        ' This applies only outside bridge mode (TDR counts as outside) and never in LCL or
        ' near-end crosstalk.
        If ((ConfigData(TXSOURCE) = OFF Or testmode = PSD Or testmode = FEXTALK) And ((testmode And BRIDGEMODE) = 0 Or testmode = TDRValue) And (testmode <> LCL) And (testmode <> NEXTALK)) Then
            gr.DrawString("OFF", DMMDisplayFontSmall, Brushes.Black, 45, 140)
            TestSaveString = TestSaveString & ",OFF" & vbNewLine
        ElseIf ConfigData(TXSOURCE) = G227TEL And (testmode And BRIDGEMODE) = 0 And (testmode <> LCL) Then
            gr.DrawString("G227 TEL", DMMDisplayFontSmall, Brushes.Black, 40, 140)
            TestSaveString = TestSaveString & ", G227TEL" & vbNewLine
        Else
            FormatStr = formatFREQ7(TxFreq)
            strsize = gr.MeasureString(FormatStr, DMMDisplayFontSmall)
            gr.DrawString(FormatStr, DMMDisplayFontSmall, Brushes.Black, 64 - strsize.Width, 140)
            TestSaveString = TestSaveString & "Freq," & Regex.Replace(FormatStr, ",", "") & " kHz" & vbNewLine
            gr.DrawString("kHz", DMMDisplayFontSmall, Brushes.Black, 64, 140)
            If ((testmode And BRIDGEMODE) = 0) Then
                ' TxLevel is in hundredths of a dBm: -1000 gives "-10.00".
                FormatStr = VB6.Format(TxLevel / 100, "0.00")
                strsize = gr.MeasureString(FormatStr, DMMDisplayFontSmall)
                gr.DrawString(FormatStr, DMMDisplayFontSmall, Brushes.Black, 64 - strsize.Width, 155)
                gr.DrawString("dBm", DMMDisplayFontSmall, Brushes.Black, 64, 155)
                TestSaveString = TestSaveString & "TxLevel," & FormatStr & " dBm" & vbNewLine
            End If
        End If



        If (ConfigData(MEASMODE) And DSPMODE) Then
            ' This test is stricter than the one above: only filter code 2 selects the
            ' center-frequency level, and in that case AFC chooses DMMMeter(2) over DMMMeter(1).
            If Num_X_Values = 240 Then
                ' if using MID RES
                ShowCenterFreq = (ConfigData(FILTER) = 2)
            Else
                ShowCenterFreq = (CenterFreq > 0)
            End If

            ' In MAGZ mode DMMMeter(0) is shown as kilohms with three decimals through formatFREQ7
            ' (1500 gives "1.500"). Other modes show a level in hundredths (-1234 gives "-12.34").
            If testmode = MAGZValue Then
                FormatStr = formatFREQ7(DMMMeter(0))
            ElseIf ShowCenterFreq Then
                If AFCEnabled Then
                    FormatStr = VB6.Format(DMMMeter(2) / 100, "0.00")
                Else
                    FormatStr = VB6.Format(DMMMeter(1) / 100, "0.00")
                End If
            Else
                FormatStr = VB6.Format(DMMMeter(0) / 100, "0.00")
            End If

            strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
            gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(1) - strsize.Width, DMM_y_ofs(1) - 20)

            strsize = gr.MeasureString("dBm", DMMDisplayPSmall)
            If testmode = MAGZValue Then
                gr.DrawString(" k", DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(1), DMM_y_ofs(1) - 10)
                Call drawOhmRegular(DMM_x_ofs(1) + 10, DMM_y_ofs(1) - 10, 0, gr)
                TestSaveString = TestSaveString & "MagZ," & FormatStr & vbNewLine
            Else
                gr.DrawString(getYAXISUnits(), DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(1) - 4, DMM_y_ofs(1) - 10)
                TestSaveString = TestSaveString & "RMS (" & getYAXISUnits() & ")," & FormatStr & vbNewLine
            End If
            ' Recomputed with the looser filter test, so the frequency row can show Fc even when
            ' the level row above used DMMMeter(0).
            If Num_X_Values = 240 Then
                ' if using MID RES
                ShowCenterFreq = (ConfigData(FILTER) And &HFE)
            Else
                ShowCenterFreq = (CenterFreq > 0)
            End If

            ' Row 2 shows the measured frequency from DMMMeter(1), unless a center frequency
            ' applies, in which case CenterFreq is shown and tagged " Fc".
            FormatStr = formatFREQ7(DMMMeter(1))
            If ShowCenterFreq Then
                FormatStr = formatFREQ7(CenterFreq)
            End If

            strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
            gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(2) + 30 - strsize.Width, DMM_y_ofs(2) - 20)
            strsize = gr.MeasureString(" kHz", DMMDisplayPSmall)
            If ShowCenterFreq Then
                gr.DrawString(" Fc", DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(2) + 30, DMM_y_ofs(2) - 14 - 10)
            End If
            gr.DrawString(" kHz", DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(2) + 30, DMM_y_ofs(2) - 10)
            TestSaveString = TestSaveString & "Freq (kHz)," & Regex.Replace(FormatStr, ",", "") & vbNewLine

            ' Distortion results go in row 0. DMMMeter(2) is in hundredths of a dB, and THD turns
            ' it into a percentage: 4000 gives 100*10^(-2) = "1.000" %.
            If ConfigData(DISTORTION) <> 0 Then
                If ConfigData(DISTORTION) = THD Then
                    testmode_str = "%"
                Else
                    testmode_str = "dB"
                End If
                strsize = gr.MeasureString(testmode_str, DMMDisplayPSmall)
                gr.DrawString(testmode_str, DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(0), DMM_y_ofs(0) - 10)
                ' display Level input from buffered meter data
                If ConfigData(DISTORTION) = THD Then
                    testmode_str = VB6.Format(100 * 10 ^ (-DMMMeter(2) / 2000), "0.000")
                Else
                    testmode_str = VB6.Format(DMMMeter(2) / 100, "0.00")
                End If

                strsize = gr.MeasureString(testmode_str, DMMDisplayFont2)
                gr.DrawString(testmode_str, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(0) - strsize.Width, DMM_y_ofs(0) - 20)
                If ConfigData(DISTORTION) <> 0 Then

                    If ConfigData(DISTORTION) = SNR Then
                        FormatStr = "S/N"
                    ElseIf ConfigData(DISTORTION) = SINAD Then
                        FormatStr = "S/ND"
                    ElseIf ConfigData(DISTORTION) = THD Then
                        FormatStr = "THD"
                    Else
                        FormatStr = "SFR"
                    End If
                    strsize = gr.MeasureString(FormatStr, DMMDisplayPSmall)
                    gr.DrawString(FormatStr, DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(0), DMM_y_ofs(0) - 14 - 10)
                End If
                ' The saved line reads, for example, "THD(%),1.000" or "S/N(dB),45.20".
                TestSaveString = TestSaveString & FormatStr & IIf(ConfigData(DISTORTION) = THD, "(%),", "(dB),") & testmode_str & vbNewLine
            End If


            ' Only the exact mode value &H60 also shows the level as a voltage in row 0.
            ' formatdB2mv writes the unit into testmode_str through its ByRef argument, and that
            ' unit is drawn beside the value.
            If ConfigData(MEASMODE) = &H60 Then

                If Num_X_Values = 240 Then
                    ' if using MID RES
                    ShowCenterFreq = (ConfigData(FILTER) = 2)
                Else
                    ShowCenterFreq = (CenterFreq > 0)
                End If

                If ShowCenterFreq Then
                    If AFCEnabled Then
                        FormatStr = formatdB2mv(testmode_str, DMMMeter(2), ZStrings(ConfigData(ZRTX)))
                    Else
                        FormatStr = formatdB2mv(testmode_str, DMMMeter(1), ZStrings(ConfigData(ZRTX)))
                    End If
                Else
                    FormatStr = formatdB2mv(testmode_str, DMMMeter(0), ZStrings(ConfigData(ZRTX)))
                End If
                strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
                gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(0) - strsize.Width, DMM_y_ofs(0) - 20)
                strsize = gr.MeasureString(testmode_str, DMMDisplayPSmall)
                gr.DrawString(testmode_str, DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(0), DMM_y_ofs(0) - 10)

                testmode_str = "RMS"
                strsize = gr.MeasureString(testmode_str, DMMDisplayPSmall)
                gr.DrawString(testmode_str, DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(0), DMM_y_ofs(0) - 14 - 10)

            End If

        Else
            ' A value of -1 in DMMMeter(0) means no reading, and nothing is drawn.
            If DMMMeter(0) <> -1 Then
                If ConfigData(MEASMODE) = DMM_VOLTAGE Then
                    ' display Selective meter data that is sent from the CPU regardless
                    ' of center frequency. 
                    x_ofs_tmp = DMMMeter(0) Mod 65536
                    If x_ofs_tmp > 32767 Then
                        x_ofs_tmp = x_ofs_tmp - 65536
                    End If
                    FormatStr = VB6.Format(x_ofs_tmp / 100, "0.00")
                    strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
                    gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(1) - strsize.Width, DMM_y_ofs(1) - 20)

                    strsize = gr.MeasureString("VDC", DMMDisplayPSmall)
                    gr.DrawString(" VDC", DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(1), DMM_y_ofs(1) - 10)
                    TestSaveString = TestSaveString & TerminalStrings(0) & " (VDC)," & FormatStr & vbNewLine

                    ' The division is floating point and the assignment to an Integer rounds it,
                    ' giving the upper field. For 78643700 (1200*65536+500), the DC value is 5.00
                    ' and the AC value is 1200, shown as "12.00".
                    x_ofs_tmp = (DMMMeter(0) / (65536))
                    FormatStr = VB6.Format(x_ofs_tmp / 100, "0.00")
                    strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
                    gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(2) + 32 - strsize.Width, DMM_y_ofs(2) - 20)

                    strsize = gr.MeasureString("VAC", DMMDisplayPSmall)
                    gr.DrawString(" VAC", DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(2) + 32, DMM_y_ofs(2) - 10)
                    TestSaveString = TestSaveString & TerminalStrings(0) & " (VAC)," & FormatStr & vbNewLine

                ElseIf ConfigData(MEASMODE) = DMM_IMPEDANCE Then ' capacitance test
                    ' In impedance mode the upper field is kilohms in thousandths (2500 gives
                    ' "2.500"), and 9999 is prefixed ">". Values below 500 are labelled series
                    ' ("s"), others parallel ("p").
                    x_ofs_tmp = (DMMMeter(0) / (65536))
                    FormatStr = VB6.Format(x_ofs_tmp / 1000, "0.000")
                    If (x_ofs_tmp = 9999) Then
                        FormatStr = ">" & FormatStr
                    End If
                    If x_ofs_tmp < 500 Then
                        ' The gap in the unit text leaves room for the ohm symbol that drawOhmBold
                        ' draws at x+10.
                        testmode_str = "k    s"
                        TestSaveString = TestSaveString & TerminalStrings(0) & " (kOhm s)," & Regex.Replace(FormatStr, ",", "") & vbNewLine
                    Else
                        testmode_str = "k    p"
                        TestSaveString = TestSaveString & TerminalStrings(0) & " (kOhm p)," & Regex.Replace(FormatStr, ",", "") & vbNewLine
                    End If
                    strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
                    gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(0) - strsize.Width, DMM_y_ofs(0) - 20)

                    strsize = gr.MeasureString(testmode_str, DMMDisplayPSmall)
                    gr.DrawString(" " & testmode_str, DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(0), DMM_y_ofs(0) - 10)
                    ' show capacitance measurement
                    x_ofs_tmp = DMMMeter(0) Mod 65536
                    FormatStr = VB6.Format(x_ofs_tmp / 1000, "0.000")
                    If (x_ofs_tmp = 9999) Then
                        FormatStr = ">" & FormatStr
                    ElseIf (x_ofs_tmp = 1) Then
                        FormatStr = "<" & FormatStr
                    End If
                    If x_ofs_tmp < 500 Then
                        testmode_str = "uF  s"
                        TestSaveString = TestSaveString & TerminalStrings(0) & " (uF s)," & Regex.Replace(FormatStr, ",", "") & vbNewLine
                    Else
                        testmode_str = "uF  p"
                        TestSaveString = TestSaveString & TerminalStrings(0) & " (uF p)," & Regex.Replace(FormatStr, ",", "") & vbNewLine
                    End If
                    strsize = gr.MeasureString(FormatStr, DMMDisplayFont2)
                    CurrentX = DMM_x_ofs(1) - 32 - strsize.Width
                    gr.DrawString(FormatStr, DMMDisplayFont2, Brushes.Black, DMM_x_ofs(1) - strsize.Width, DMM_y_ofs(1) - 20)

                    strsize = gr.MeasureString(testmode_str, DMMDisplayPSmall)
                    gr.DrawString(" " & testmode_str, DMMDisplayPSmall, Brushes.Black, DMM_x_ofs(1), DMM_y_ofs(1) - 10)

                    Call drawOhmBold(DMM_x_ofs(0) + 10, DMM_y_ofs(0) - 9, gr)
                End If
            End If
        End If

        ' The fonts and bitmaps are created on each call, so they are released here before
        ' returning.
        DMMDisplayFont.Dispose()
        DMMDisplayPSmall.Dispose()
        DMMDisplayFont2.Dispose()
        DMMDisplayFontSmall.Dispose()
        For Each LoadedBitmap As Bitmap In {bitmap1, bitmap2, bitmap3, OSBbitmap, RTXBitmap, TXRXBitmap, VDCBitmap, span_bmap, CF_span_bmap}
            LoadedBitmap.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Converts a level in hundredths of a dBm into an RMS voltage string for impedance Zstr, and
    ''' returns the matching unit through units.
    ''' </summary>
    Public Function formatdB2mv(ByRef units As String, ByVal level As Integer, ByVal Zstr As String) As String

        Dim ref_level As Integer
        Dim mVrms As Double

        ' ref_level is the voltage of 0 dBm into Zstr in microvolts, since the square root of 1 mW
        ' times 600 ohms is 0.774596 V. An impedance not listed leaves it 0, which yields "0" uV.
        If (Zstr = "600") Then
            ref_level = 774596
        ElseIf (Zstr = "50") Then
            ref_level = 223607
        ElseIf (Zstr = "75") Then
            ref_level = 273861
        ElseIf (Zstr = "150") Then
            ref_level = 387298
        ElseIf (Zstr = "125") Then
            ref_level = 353553
        ElseIf (Zstr = "100") Then
            ref_level = 316228
        ElseIf (Zstr = "135") Then
            ref_level = 367423
        ElseIf (Zstr = "900") Then
            ref_level = 948683
        ElseIf (Zstr = "TN12") Then
            ref_level = 942060
        End If

        ' 10^(level/2000) is the voltage ratio, because hundredths of a dB are divided by 100 and
        ' then by 20. The result is in microvolts despite the variable's name.
        mVrms = 10 ^ (level / 2000) * ref_level

        ' The thresholds pick a unit and decimals that keep about three or four digits. At 600
        ' ohms, level 0 gives 774596 uV, shown as "775" mV, and level -6000 gives 774.6 uV, shown
        ' as "775" uV.
        If mVrms < 1000 Then
            formatdB2mv = VB6.Format(mVrms, "0")
            units = "uV"
        ElseIf mVrms < 3160 Then
            formatdB2mv = VB6.Format(mVrms / 1000, "0.000")
            units = "mV"
        ElseIf mVrms < 31600 Then
            formatdB2mv = VB6.Format(mVrms / 1000, "0.00")
            units = "mV"
        ElseIf mVrms < 316000 Then
            formatdB2mv = VB6.Format(mVrms / 1000, "0.0")
            units = "mV"
        ElseIf mVrms < 1000000 Then
            formatdB2mv = VB6.Format(mVrms / 1000, "0")
            units = "mV"
        ElseIf mVrms < 3160000 Then
            formatdB2mv = VB6.Format(mVrms / 1000000, "0.000")
            units = "V"
        Else
            formatdB2mv = VB6.Format(mVrms / 1000000, "0.00")
            units = "V"
        End If
    End Function

    ''' <summary>
    ''' Formats a frequency in hertz as kilohms-free kHz text: 1004 gives "1.004" and 1500000 gives
    ''' "1,500.000". From 10 MHz upward the decimals are dropped, so 12345678 gives "12,346".
    ''' </summary>
    Public Function formatFREQ7(ByVal freq As Integer) As String
        If (freq < 10000) Then
            formatFREQ7 = VB6.Format(freq / 1000, "0.000")
        ElseIf (freq < 100000) Then
            formatFREQ7 = VB6.Format(freq / 1000, "00.000")
        ElseIf (freq < 1000000) Then
            formatFREQ7 = VB6.Format(freq / 1000, "000.000")
        ElseIf (freq < 10000000) Then
            formatFREQ7 = VB6.Format(freq / 1000, "0,000.000")
        Else
            formatFREQ7 = VB6.Format(freq / 1000, "0,000")
        End If
    End Function
    ''' <summary>
    ''' Works like formatFREQ7 but trims decimals from 100 kHz upward: 250000 gives "250.00" and
    ''' 1500000 gives "1,500.0".
    ''' </summary>
    Public Function formatFREQ5(ByVal freq As Integer) As String
        If (freq < 10000) Then
            formatFREQ5 = VB6.Format(freq / 1000, "0.000")
        ElseIf (freq < 100000) Then
            formatFREQ5 = VB6.Format(freq / 1000, "00.000")
        ElseIf (freq < 1000000) Then
            formatFREQ5 = VB6.Format(freq / 1000, "000.00")
        ElseIf (freq < 10000000) Then
            formatFREQ5 = VB6.Format(freq / 1000, "0,000.0")
        Else
            formatFREQ5 = VB6.Format(freq / 1000, "0,000")
        End If
    End Function
End Module
