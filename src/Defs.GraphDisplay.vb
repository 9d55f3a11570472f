Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module Defs

    ''' <summary>
    ''' Draws one full graph frame and appends the plotted values as comma-separated lines to
    ''' TestSaveString. It never clears TestSaveString, so the caller resets it between saves.
    ''' ConfigData(0) selects the mode, and the first character of LT51MSPRev selects the scaling
    ''' rules.
    ''' </summary>
    Sub ShowGraphData(ByVal gr As Graphics)
        ' These are Short, so a computed coordinate outside -32768..32767 raises OverflowException
        ' on assignment.
        Dim xtmp, i, ytmp, ytmp2, xtmp2 As Short
        Dim pn As Pen
        Dim t As Integer
        Dim porting, porting2 As String
        Dim fontsmall As New Font("Helvetica", 7, FontStyle.Regular)
        Dim fontreg = New Font("Helvetica", 8, FontStyle.Regular)
        Dim fontbold = New Font("Helvetica", 8, FontStyle.Bold)
        Dim sz As New SizeF

        UpdateScreen(gr)

        pn = New Pen(Color.Black)
        pn.DashStyle = Drawing2D.DashStyle.Dot

        If TFTDisplay Then
            For i = 1 To 4
                ' BSL_MASSERASE (24) is the plot's left x edge and 36 is its top y. The TFT grid
                ' lines are 40 px apart; the other grid uses 20 px rows and 16 px columns.
                gr.DrawLine(pn, BSL_MASSERASE, 36 + i * 40, BSL_MASSERASE + Num_X_Values, 36 + i * 40)
            Next i
            For i = 1 To 5
                gr.DrawLine(pn, BSL_MASSERASE + i * 40, 36, BSL_MASSERASE + i * 40, 36 + Num_Y_Values)
            Next i
        Else
            For i = 1 To 7
                gr.DrawLine(pn, BSL_MASSERASE, 36 + i * BSL_RXBLK, BSL_MASSERASE + Num_X_Values, 36 + i * BSL_RXBLK)
            Next i
            For i = 1 To 14
                gr.DrawLine(pn, BSL_MASSERASE + i * BSL_TXPWORD, 36, BSL_MASSERASE + i * BSL_TXPWORD, 36 + Num_Y_Values)
            Next i
        End If

        gr.DrawLine(Pens.Black, BSL_MASSERASE, 36, BSL_MASSERASE + Num_X_Values, 36)
        gr.DrawLine(Pens.Black, BSL_MASSERASE, 36 + Num_Y_Values, BSL_MASSERASE + Num_X_Values, 36 + Num_Y_Values)
        gr.DrawLine(Pens.Black, BSL_MASSERASE, 36, BSL_MASSERASE, 36 + Num_Y_Values)
        ' Order matters here. The previous marker is first painted over in white, then the new
        ' dashed marker is drawn, and only then is OldMkrPos updated.
        gr.DrawLine(Pens.White, OldMkrPos, 36, OldMkrPos, 36 + Num_Y_Values)
        pn.DashStyle = Drawing2D.DashStyle.Dash
        gr.DrawLine(pn, MkrPos, 36, MkrPos, 36 + Num_Y_Values)
        OldMkrPos = MkrPos
        ' The time-domain (cable length) branch runs when ConfigData(16) is 1 or the low 7 bits of
        ' the mode byte equal TDRValue.
        If (ConfigData(BSL_TXPWORD) = 1) Or ((ConfigData(0) And 127) = TDRValue) Then
            If Mid(LT51MSPRev, 1, 1) = "3" Then
                ' Example: ConfigData(20) = 100 and ConfigData(19) = 1 give YStart = 800 >> 1 =
                ' 400 and Yscale = 16 >> 1 = 8.
                YStart = ConfigData(BSL_RXBLK) << 3
                Yscale = &H10
                YStart = YStart >> ConfigData(19)
                Yscale = Yscale >> ConfigData(19)
            Else
                YStart = Num_Y_Values / 2 - (ConfigData(BSL_RXBLK) - 16) * ConfigData(19)
                ' The shift count is masked to 0..15. Example: Num_Y_Values = 160 and
                ' ConfigData(19) = 1 give a shift of 3, so Yscale = 20.
                Yscale = Num_Y_Values >> (((ConfigData(19) * 2) + 1) And 15)
            End If
            If (ConfigData(0) And 127) = TDRValue Then
                If Mid(LT51MSPRev, 1, 1) = "4" Or Mid(LT51MSPRev, 1, 1) = "5" Then
                    Xscale = 361 'mm
                Else
                    Xscale = 469 'mm
                End If
                ' Example: 361 * ConfigData(27) = 2 gives 722, and a shift of ConfigData(23) -
                ' ConfigData(21) = 1 gives 1444.
                Xscale = Xscale * ConfigData(27)
                Xscale = Xscale << (ConfigData(23) - ConfigData(E2P_GRAPH_STARTPAGE))
                Call updateLT51ConfigInfo(gr)
            Else
            End If
            If Mid(LT51MSPRev, 1, 1) = "4" Or Mid(LT51MSPRev, 1, 1) = "5" Then
                ' Example: ConfigData(22) = 4 and Xscale = 1444 give 4 * 6 * 1444 / 32 = 1083 mm.
                XStart = ConfigData(BSL_ERASE) * 3 * 2 * Xscale / 32
            Else
                XStart = ConfigData(BSL_ERASE) * 3 * 5 * Xscale / 32
            End If
            If Mid(LT51MSPRev, 1, 1) = "3" Then
                For i = 0 To 8
                    ' Nine labels, 20 px apart. Example: YStart 400 and Yscale 8 give 4.00, then
                    ' 3.84, 3.68 and so on.
                    porting = VB6.Format((YStart - (Yscale * i * BSL_RXBLK) / 10) / 100, "0.00")
                    sz = gr.MeasureString(porting, fontsmall)
                    gr.DrawString(porting, fontsmall, Brushes.Black, 24 - sz.Width + 2, 29 + i * BSL_RXBLK)
                Next i

            Else
                ' On other revisions a black bar at the left edge marks the band from YStart -
                ' Yscale down over 2 * Yscale pixels.
                gr.FillRectangle(Brushes.Black, 8, 36 + YStart - Yscale, 8, Yscale * 2)

            End If
            If (ConfigData(0) And 127) = TDRValue Then
                gr.DrawString(VB6.Format(XStart / 1000, "0.000") & " m", fontreg, Brushes.Black, 24, 36 + Num_Y_Values)
                t = XStart + (Num_X_Values - 1) * Xscale / 32
                porting = formatFREQ5(t) & " m"
            Else
                porting = ""
            End If
            sz = gr.MeasureString(porting, fontreg)
            gr.DrawString(porting, fontreg, Brushes.Black, BSL_MASSERASE + Num_X_Values - sz.Width, 36 + Num_Y_Values)

            If (ConfigData(0) And 127) = TDRValue Then
                gr.DrawString("Mkr:", fontreg, Brushes.Black, 100, 36 + Num_Y_Values + 14)
                t = XStart + (MkrPos - 0 - BSL_MASSERASE) * Xscale / 32
                porting = formatFREQ5(t)
                sz = gr.MeasureString(porting, fontbold)
                gr.DrawString(porting, fontbold, Brushes.Black, 167 - sz.Width, 36 + Num_Y_Values + 14)
                gr.DrawString(" m", fontreg, Brushes.Black, 167, 36 + Num_Y_Values + 14)
                ' Commas are stripped from the distance so that it stays a single CSV field.
                TestSaveString = TestSaveString + "Mkr (m)," & Regex.Replace(porting, ",", "") & vbCrLf
                If Mid(LT51MSPRev, 1, 1) = "3" Then
                    ' GraphData is indexed by MkrPos - 24, so MkrPos must lie in 24 .. 24 +
                    ' Num_X_Values - 1, or this throws IndexOutOfRangeException. The same rule
                    ' applies wherever MkrPos - BSL_MASSERASE is used below.
                    porting = VB6.Format((YStart - (((Num_Y_Values - GraphData(MkrPos - 0 - BSL_MASSERASE)) * Yscale)) / 10) / 100, "0.00")
                    sz = gr.MeasureString(porting, fontbold)
                    gr.DrawString(porting, fontbold, Brushes.Black, BSL_MASSERASE + Num_X_Values - sz.Width - 9, 36 + Num_Y_Values + 14)
                    gr.DrawString("V", fontreg, Brushes.Black, BSL_MASSERASE + Num_X_Values - 10, 36 + Num_Y_Values + 14)
                    TestSaveString = TestSaveString + "Mkr (V)," & porting & vbCrLf
                End If
            Else
            End If

            If (ConfigData(0) And 127) = TDRValue Then
                TestSaveString = TestSaveString + "Distance (m), V"
            Else
            End If

            TestSaveString = TestSaveString + getYAXISUnits() + vbCrLf
            For i = 0 To Num_X_Values - 1


                ' GraphData holds heights in pixels above the plot bottom, so the value is flipped
                ' into screen y.
                ytmp = Num_Y_Values - GraphData(i)
                xtmp = BSL_MASSERASE + i
                ytmp = 36 + ytmp
                ytmp = ClipPoint(ytmp)

                ' The last point has no successor, so N points give N - 1 segments. If
                ' Num_X_Values is 0, nothing is drawn.
                If i < Num_X_Values - 1 Then
                    xtmp2 = BSL_MASSERASE + i + 1
                    ytmp2 = Num_Y_Values - GraphData(i + 1)
                    ytmp2 = 36 + ytmp2
                    ytmp2 = ClipPoint(ytmp2)
                    gr.DrawLine(Pens.Black, xtmp, ytmp, xtmp2, ytmp2)

                End If

                If (ConfigData(0) And 127) = TDRValue Then
                    TestSaveString = TestSaveString & VB6.Format((XStart + i * Xscale / 32) / 1000, "") & ","
                    TestSaveString = TestSaveString & VB6.Format((YStart - ((Num_Y_Values - GraphData(i)) * Yscale) / 10) / 100, "0.00") & vbCrLf
                Else
                End If

            Next i

        Else
            ' In the frequency modes, YStart and the labels are in hundredths: 4000 is shown as
            ' 40.
            If Left(LT51MSPRev, 1) = "3" Then
                YStart = 3000
            Else
                YStart = 4000
            End If

            ' On TFT, ConfigData(36) raises the top by 10 per step and ConfigData(3) lowers it.
            ' Otherwise both lower it. Example: 4000 with ConfigData(3) = 1 gives 3000.
            If TFTDisplay Then 'Handle TFT Display differently
                i = ConfigData(36)
                While (i > 0)
                    i = i - 1
                    YStart = YStart + 1000
                End While
                i = ConfigData(3)
                While (i > 0)
                    i = i - 1
                    YStart = YStart - 1000
                End While
            Else
                i = ConfigData(3) + ConfigData(36)
                While (i > 0)
                    i = i - 1
                    YStart = YStart - 1000
                End While
            End If
            ' With bit 2 set, TxLevel is subtracted. Mode value 20 exactly overrides this to 0.
            If ((ConfigData(0) And 4) <> 0) Then
                YStart = YStart - TxLevel
                If ConfigData(0) = BSL_RXBLK Then YStart = 0
            End If


            If TFTDisplay Then
                Yscale = 500
                If ((ConfigData(0) And 63) = MAGZValue) Then
                    Yscale = 5
                    YStart = 100
                End If
                ' Six labels, 40 px apart, stepping Yscale * 4. For example, 500 * 4 = 2000 is 20
                ' units per 40 px.
                For i = 0 To 5
                    If ((ConfigData(0) And 63) = &H35 Or (ConfigData(0) And 63) = MAGZValue) Then
                        porting = VB6.Format((YStart - Yscale * i * 4) / 100, "0.00")
                    ElseIf (ConfigData(0) And 12) <> 0 Then
                        ' With bit 2 or 3 set, the label sign is reversed, so values grow
                        ' downward.
                        porting = VB6.Format((Yscale * i * 4 - YStart) / 100, "0")
                    Else
                        porting = VB6.Format((YStart - Yscale * i * 4) / 100, "0")
                    End If
                    sz = gr.MeasureString(porting, fontreg)
                    ' With Option Strict Off, (i = 0) becomes -1 (all bits set) or 0, so the And
                    ' is nonzero only for the top label when ConfigData(36) is nonzero. That label
                    ' is then drawn white on a black box.
                    If (ConfigData(36) And (i = 0)) Then
                        gr.FillRectangle(Brushes.Black, 0, 29, 24, sz.Height)
                        gr.DrawString(porting, fontreg, Brushes.White, 24 - sz.Width + 2, 29 + i * 40)
                    Else
                        gr.DrawString(porting, fontreg, Brushes.Black, 24 - sz.Width + 2, 29 + i * 40)
                    End If
                Next i
            Else
                ' This block applies only when the mode value is 33. ConfigData(4) below 10 lowers
                ' YStart by 301 (3.01 shown) per step. Example: ConfigData(4) = 7 gives -903.
                If ConfigData(0) = BSL_MEMOFFSET Then ' PSD Window Correction
                    YStart = YStart - WindowPSDBW(ConfigData(37))
                    i = ConfigData(4)
                    While (i < 10)
                        i = i + 1
                        YStart = YStart - 301
                    End While
                End If
                Yscale = 500

                If ((ConfigData(0) And &H3F) = &H35) Then
                    ' Load-coil mode writes ConfigData(4) = 9. That change stays in the shared
                    ' array after this call, and the FreqRes(ConfigData(4)) lookups below then
                    ' always use index 9 in this mode.
                    Yscale = 40 >> ConfigData(19)
                    YStart = Yscale << 4
                    ConfigData(4) = 9
                End If
                If ((ConfigData(0) And 63) = MAGZValue) Then
                    Yscale = 10
                    YStart = Yscale << 4
                End If

                ' Nine labels, 20 px apart, stepping Yscale * 2. For example, 500 * 2 = 1000 is 10
                ' units per 20 px.
                For i = 0 To 8
                    If ((ConfigData(0) And &H3F) = &H35 Or (ConfigData(0) And 63) = MAGZValue) Then
                        porting = VB6.Format((YStart - Yscale * i * 2) / 100, "0.00")
                    ElseIf (ConfigData(0) And &HC) <> 0 Then
                        porting = VB6.Format((Yscale * i * 2 - YStart) / 100, "0")
                    Else
                        porting = VB6.Format((YStart - Yscale * i * 2) / 100, "0")
                    End If
                    sz = gr.MeasureString(porting, fontreg)
                    If (ConfigData(36) And (i = 0)) Then
                        gr.FillRectangle(Brushes.Black, 0, 29, 24, sz.Height)
                        gr.DrawString(porting, fontreg, Brushes.White, 24 - sz.Width + 2, 29 + i * BSL_RXBLK)
                    Else
                        gr.DrawString(porting, fontreg, Brushes.Black, 24 - sz.Width + 2, 29 + i * BSL_RXBLK)
                    End If
                Next i
            End If
            gr.DrawString(formatFREQ5(StartFreq) & " kHz", fontreg, Brushes.Black, 24, 36 + Num_Y_Values)
            ' The Single result is converted to Integer. Example: StartFreq 0, FreqRes 4.3125 and
            ' 320 points give 1380.
            StopFreq = StartFreq + FreqRes(ConfigData(4)) * (Num_X_Values + 0)
            porting = formatFREQ5(StopFreq) & " kHz"
            sz = gr.MeasureString(porting, fontreg)
            gr.DrawString(porting, fontreg, Brushes.Black, BSL_MASSERASE + Num_X_Values - sz.Width, 36 + Num_Y_Values)

            If (ConfigData(0) And 63) = &H35 Then
                gr.DrawString("Load Coils", fontreg, Brushes.Black, 0, 36 + Num_Y_Values + 14)
                porting = VB6.Format(DMMMeter(0), "0")
                ' A reading of -1 in both DMMMeter(0) and DMMMeter(1) is shown as dashes.
                If (DMMMeter(0) = -1) And (DMMMeter(1) = -1) Then porting = "---.--"
                sz = gr.MeasureString(porting, fontbold)
                gr.DrawString(porting, fontbold, Brushes.Black, 80 - sz.Width, 36 + Num_Y_Values + 14)
                TestSaveString = TestSaveString & "Load Coils," & porting & vbCrLf
                gr.DrawString("Mkr:", fontreg, Brushes.Black, 100, 36 + Num_Y_Values + 14)
            ElseIf (ConfigData(0) And 63) = MAGZValue Then


                gr.DrawString("MAGZ", fontreg, Brushes.Black, 0, 36 + Num_Y_Values + 14)
                porting = VB6.Format(DMMMeter(0) / 1000, "0.000")
                If (DMMMeter(0) = -1) Then porting = "-.---"
                sz = gr.MeasureString(porting, fontbold)
                gr.DrawString(porting, fontbold, Brushes.Black, 80 - sz.Width, 36 + Num_Y_Values + 14)

                gr.DrawString("k", fontreg, Brushes.Black, 78, 36 + Num_Y_Values + 14)
                Call drawOhmRegular(84, 36 + Num_Y_Values + 14, 0, gr)

                TestSaveString = TestSaveString & "MAGZ," & porting & " kOhm" & vbCrLf

                gr.DrawString("Mkr", fontreg, Brushes.Black, 105, 36 + Num_Y_Values + 14)
            Else
                gr.DrawString(" RMS", fontreg, Brushes.Black, 0, 36 + Num_Y_Values + 14)
                porting = VB6.Format(DMMMeter(0) / 100, "0.00")
                If (DMMMeter(0) = -1) And (DMMMeter(1) = -1) Then porting = "---.--"
                sz = gr.MeasureString(porting, fontbold)
                gr.DrawString(porting, fontbold, Brushes.Black, 80 - sz.Width, 36 + Num_Y_Values + 14)
                TestSaveString = TestSaveString & "RMS: " & porting & getYAXISUnits() & vbCrLf
                porting = getYAXISUnits()
                If ConfigData(31) <> 0 Then
                    If ConfigData(31) = SNR Then
                        porting = porting & " SNR"
                    ElseIf ConfigData(31) = SINAD Then
                        porting = porting & " SINAD"
                    ElseIf ConfigData(31) = THD Then
                        porting = porting & " THD"
                    ElseIf ConfigData(31) = SFDR Then
                        porting = porting & " SFDR"
                    End If
                Else
                    porting = porting & " Mkr"
                End If

                gr.DrawString(porting, fontreg, Brushes.Black, 80, 36 + Num_Y_Values + 14)
            End If

            t = StartFreq + FreqRes(ConfigData(4)) * (0 + (MkrPos - 0 - BSL_MASSERASE))
            porting = formatFREQ5(t)
            sz = gr.MeasureString(porting, fontbold)
            gr.DrawString(porting, fontbold, Brushes.Black, 170 - sz.Width, 36 + Num_Y_Values + 14)
            gr.DrawString("kHz", fontreg, Brushes.Black, 170, 36 + Num_Y_Values + 14)
            ' This line is left open without a newline; the marker value appended below completes
            ' it.
            TestSaveString = TestSaveString + "Mkr," & porting & " kHz,"

            If ConfigData(31) <> 0 Then
                ' When ConfigData(31) selects SNR, SINAD, THD or SFDR, the value comes from
                ' GraphData(0), not from the marker position.
                porting = VB6.Format(GraphData(0) / 100, "0.00")
                If ConfigData(31) = SNR Then
                    porting2 = "SNR: "
                ElseIf ConfigData(31) = SINAD Then
                    porting2 = "SINAD: "
                ElseIf ConfigData(31) = THD Then
                    porting2 = "THD: "
                Else
                    porting2 = "SFDR: "
                End If
                TestSaveString = TestSaveString + porting2 & porting & " dB" & vbCrLf
            ElseIf LCDDisplay = 4 Then
                porting = VB6.Format(DMMMeter(2) / 100, "0.00")
                porting2 = getYAXISUnits()
                TestSaveString = TestSaveString & porting & porting2 & vbCrLf
            Else
                If ((ConfigData(0) And 63) = &H35) Then
                    porting = VB6.Format((GraphData(MkrPos - 0 - BSL_MASSERASE) * Yscale) / 10 / 100, "0.00")
                    porting2 = " kOhm"
                ElseIf ((ConfigData(0) And 63) = MAGZValue) Then
                    porting = VB6.Format((GraphData(MkrPos - 0 - BSL_MASSERASE) / 1000), "0.000")
                    porting2 = " kOhm"
                Else
                    porting = VB6.Format(GraphData(MkrPos - 0 - BSL_MASSERASE) / 100, "0.00")
                    porting2 = getYAXISUnits()
                End If
                TestSaveString = TestSaveString & porting & porting2 & vbCrLf
            End If
            ' This only changes what is drawn. The saved text above already holds the numeric
            ' marker value.
            If DMMMeter(2) = -1 And DMMMeter(1) = -1 Then
                porting = "---.--"
            End If
            ' The number is measured together with its units so that it ends where the units text
            ' begins.
            sz = gr.MeasureString(porting & getYAXISUnits(), fontbold)
            gr.DrawString(porting, fontbold, Brushes.Black, BSL_MASSERASE + Num_X_Values - sz.Width, 36 + Num_Y_Values + 14)
            sz = gr.MeasureString(getYAXISUnits(), fontreg)
            If ConfigData(31) <> 0 Then
                gr.DrawString(" rdB", fontreg, Brushes.Black, BSL_MASSERASE + Num_X_Values - sz.Width, 36 + Num_Y_Values + 14)
            ElseIf ((ConfigData(0) And 63) = &H35) Or ((ConfigData(0) And 63) = MAGZValue) Then
                gr.DrawString("k", fontreg, Brushes.Black, BSL_MASSERASE + Num_X_Values - BSL_TXPWORD, 36 + Num_Y_Values + 14)
                Call drawOhmRegular(BSL_MASSERASE + Num_X_Values - 10, 36 + Num_Y_Values + 14, 0, gr)
            Else
                gr.DrawString(getYAXISUnits(), fontreg, Brushes.Black, BSL_MASSERASE + Num_X_Values - sz.Width, 36 + Num_Y_Values + 14)
            End If

            For i = 0 To Num_X_Values - 1

                If ((ConfigData(0) And &H3F) = &H35) Or LCDDisplay = 4 Then
                    ytmp = Num_Y_Values - GraphData(i)
                    xtmp = BSL_MASSERASE + i
                    ytmp = 36 + ytmp
                    ytmp = ClipPoint(ytmp)

                    If i < Num_X_Values - 1 Then
                        xtmp2 = BSL_MASSERASE + i + 1
                        ytmp2 = Num_Y_Values - GraphData(i + 1)
                        ytmp2 = 36 + ytmp2
                        ytmp2 = ClipPoint(ytmp2)
                        gr.DrawLine(Pens.Black, xtmp, ytmp, xtmp2, ytmp2)

                    End If
                Else
                    If ((ConfigData(0) And &H3F) = MAGZValue) Then
                        If TFTDisplay Then
                            ' MAGZ samples are divided by 5 on TFT and by 10 otherwise before
                            ' being flipped like pixel heights.
                            ytmp = Num_Y_Values - GraphData(i) / 5
                        Else
                            ytmp = Num_Y_Values - GraphData(i) / 10
                        End If
                    Else
                        If ((ConfigData(0) And &HC) <> 0) Then
                            If (ConfigData(0) = BSL_RXBLK) Then
                                ' Example: YStart 4000 and a value of 3000 give (1000 * 2) / 100 =
                                ' 20 px below the top. That matches 10 label units per 20 px.
                                ytmp = (YStart - GraphData(i)) * 2 / 100
                            Else
                                ' With bit 2 or 3 set, values are added rather than subtracted.
                                ' Mode value 20 is the exception and keeps the subtraction.
                                ytmp = (GraphData(i) + YStart) * 2 / 100
                            End If
                        Else
                            ytmp = (YStart - GraphData(i)) * 2 / 100
                        End If
                    End If

                    xtmp = BSL_MASSERASE + i
                    ytmp = 36 + ytmp
                    ytmp = ClipPoint(ytmp)

                    If i < Num_X_Values - 1 Then
                        xtmp2 = BSL_MASSERASE + i + 1
                        If ((ConfigData(0) And 63) = MAGZValue) Then
                            If TFTDisplay Then
                                ytmp2 = Num_Y_Values - GraphData(i + 1) / 5
                            Else
                                ytmp2 = Num_Y_Values - GraphData(i + 1) / 10
                            End If
                        Else
                            If ((ConfigData(0) And &HC) <> 0) Then
                                If (ConfigData(0) = BSL_RXBLK) Then
                                    ytmp2 = (YStart - GraphData(i + 1)) * 2 / 100
                                Else
                                    ytmp2 = (GraphData(i + 1) + YStart) * 2 / 100
                                End If
                            Else
                                ytmp2 = (YStart - GraphData(i + 1)) * 2 / 100
                            End If
                        End If
                        ytmp2 = 36 + ytmp2
                        ytmp2 = ClipPoint(ytmp2)
                        gr.DrawLine(Pens.Black, xtmp, ytmp, xtmp2, ytmp2)

                    End If
                End If
            Next i
        End If

        ' The three fonts and the pen are created on every call and are released here.
        fontsmall.Dispose()
        fontreg.Dispose()
        fontbold.Dispose()
        pn.Dispose()
    End Sub

End Module
