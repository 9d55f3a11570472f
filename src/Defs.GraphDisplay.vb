' ShowGraphData redraws the whole graph panel on the given Graphics: first UpdateScreen, then the
' dotted grid, the plot border and the marker line, then axis labels, readouts and the GraphData
' trace. The layout is picked by whether GRAPHMODE is CRO or the low seven bits of MEASMODE equal
' TDRValue, which gives a distance/voltage layout, and otherwise by a frequency layout driven by
' StartFreq, FreqRes and DMMMeter. The first character of LT51MSPRev and TFTDisplay change the
' scaling in both layouts. The routine writes module-level state that other code can read: YStart,
' Yscale, XStart, Xscale, StopFreq, OldMkrPos and text appended to TestSaveString. In LOADCOILS
' mode on the non-TFT display, it also overwrites ConfigData(DECIMATION).
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module Defs

    Sub ShowGraphData(ByVal gr As Graphics)
        ' These are Short, so when a Double result from "/" is assigned it is rounded to the
        ' nearest value, with ties going to even. A result outside -32768..32767 throws
        ' OverflowException.
        Dim xtmp, i, ytmp, ytmp2, xtmp2 As Short
        Dim pn As Pen
        Dim t As Integer
        Dim valuestr, labelstr As String
        Dim fontsmall As New Font("Helvetica", 7, FontStyle.Regular)
        Dim fontreg = New Font("Helvetica", 8, FontStyle.Regular)
        Dim fontbold = New Font("Helvetica", 8, FontStyle.Bold)
        Dim sz As New SizeF

        ' Everything below is drawn after UpdateScreen returns, so it lands on top of whatever
        ' that call painted.
        UpdateScreen(gr)

        pn = New Pen(Color.Black)
        pn.DashStyle = Drawing2D.DashStyle.Dot

        If TFTDisplay Then
            For i = 1 To 4
                ' GRAPH_X_OFS (24) is the plot's left x edge and GRAPH_Y_OFS (36) its top y. The TFT grid
                ' lines are 40 px apart; the other grid uses 20 px rows and 16 px columns.
                gr.DrawLine(pn, GRAPH_X_OFS, GRAPH_Y_OFS + i * 40, GRAPH_X_OFS + Num_X_Values, GRAPH_Y_OFS + i * 40)
            Next i
            For i = 1 To 5
                gr.DrawLine(pn, GRAPH_X_OFS + i * 40, GRAPH_Y_OFS, GRAPH_X_OFS + i * 40, GRAPH_Y_OFS + Num_Y_Values)
            Next i
        Else
            For i = 1 To 7
                gr.DrawLine(pn, GRAPH_X_OFS, GRAPH_Y_OFS + i * 20, GRAPH_X_OFS + Num_X_Values, GRAPH_Y_OFS + i * 20)
            Next i
            For i = 1 To 14
                gr.DrawLine(pn, GRAPH_X_OFS + i * 16, GRAPH_Y_OFS, GRAPH_X_OFS + i * 16, GRAPH_Y_OFS + Num_Y_Values)
            Next i
        End If

        ' Solid top, bottom and left plot edges are drawn over the dotted grid.
        gr.DrawLine(Pens.Black, GRAPH_X_OFS, GRAPH_Y_OFS, GRAPH_X_OFS + Num_X_Values, GRAPH_Y_OFS)
        gr.DrawLine(Pens.Black, GRAPH_X_OFS, GRAPH_Y_OFS + Num_Y_Values, GRAPH_X_OFS + Num_X_Values, GRAPH_Y_OFS + Num_Y_Values)
        gr.DrawLine(Pens.Black, GRAPH_X_OFS, GRAPH_Y_OFS, GRAPH_X_OFS, GRAPH_Y_OFS + Num_Y_Values)
        ' The previous marker is overdrawn in white, and then the new dashed marker is drawn.
        ' Storing MkrPos in OldMkrPos lets the next call erase this one, so OldMkrPos must not be
        ' changed elsewhere between calls.
        gr.DrawLine(Pens.White, OldMkrPos, GRAPH_Y_OFS, OldMkrPos, GRAPH_Y_OFS + Num_Y_Values)
        pn.DashStyle = Drawing2D.DashStyle.Dash
        gr.DrawLine(pn, MkrPos, GRAPH_Y_OFS, MkrPos, GRAPH_Y_OFS + Num_Y_Values)
        OldMkrPos = MkrPos
        ' "And 127" clears bit 7 of MEASMODE before the compare, so a mode with that bit set still
        ' selects this layout.
        If (ConfigData(GRAPHMODE) = CRO) Or ((ConfigData(MEASMODE) And 127) = TDRValue) Then
            If Mid(LT51MSPRev, 1, 1) = "3" Then
                ' LT51MSPRev starting with "3" uses shift scaling. For example, VERTOFS 10 and
                ' VERTZOOM 1 give YStart (10<<3)>>1 = 40 and Yscale 16>>1 = 8.
                YStart = ConfigData(VERTOFS) << 3
                Yscale = &H10
                YStart = YStart >> ConfigData(VERTZOOM)
                Yscale = Yscale >> ConfigData(VERTZOOM)
            Else
                ' Other revisions centre the trace. With VERTOFS 16, YStart is Num_Y_Values/2 at
                ' any zoom, and each step away from 16 moves it by VERTZOOM. Yscale is
                ' Num_Y_Values shifted right by 2*VERTZOOM+1, so zoom 0 halves it and zoom 1
                ' divides it by 8.
                YStart = Num_Y_Values / 2 - (ConfigData(VERTOFS) - 16) * ConfigData(VERTZOOM)
                Yscale = Num_Y_Values >> (((ConfigData(VERTZOOM) * 2) + 1) And 15)
            End If
            If (ConfigData(MEASMODE) And 127) = TDRValue Then
                If Mid(LT51MSPRev, 1, 1) = "4" Or Mid(LT51MSPRev, 1, 1) = "5" Then
                    ' The base value depends on the revision. It is multiplied by PVFCONFIG and
                    ' then doubled once per step that TDRRANGE exceeds HORIZZOOM. For example,
                    ' revision "4" with PVFCONFIG 2, TDRRANGE 3 and HORIZZOOM 1 gives 361*2<<2 =
                    ' 2888.
                    Xscale = 361 'mm
                Else
                    Xscale = 469 'mm
                End If
                Xscale = Xscale * ConfigData(PVFCONFIG)
                Xscale = Xscale << (ConfigData(TDRRANGE) - ConfigData(HORIZZOOM))
                ' updateLT51ConfigInfo runs only in the TDRValue case, after Xscale has its final
                ' value.
                Call updateLT51ConfigInfo(gr)
            Else
            End If
            ' XStart is the distance at the left edge. For example, HORIZOFS 2 with Xscale 2888
            ' gives 2*6*2888/32 = 1083 on revisions "4" and "5", and 2*15*2888/32 = 2707.5
            ' otherwise.
            If Mid(LT51MSPRev, 1, 1) = "4" Or Mid(LT51MSPRev, 1, 1) = "5" Then
                XStart = ConfigData(HORIZOFS) * 3 * 2 * Xscale / 32
            Else
                XStart = ConfigData(HORIZOFS) * 3 * 5 * Xscale / 32
            End If
            If Mid(LT51MSPRev, 1, 1) = "3" Then
                ' Nine labels are drawn 20 px apart from y 29 and right-aligned at GRAPH_X_OFS+2.
                ' For example, with YStart 40 and Yscale 8, label i=1 is (40-16)/100, which shows
                ' as "0.24".
                For i = 0 To 8
                    valuestr = VB6.Format((YStart - (Yscale * i * 20) / 10) / 100, "0.00")
                    sz = gr.MeasureString(valuestr, fontsmall)
                    gr.DrawString(valuestr, fontsmall, Brushes.Black, GRAPH_X_OFS - sz.Width + 2, 29 + i * 20)
                Next i

            Else
                ' Instead of numbers, other revisions draw an 8 px wide black bar spanning
                ' YStart±Yscale below GRAPH_Y_OFS.
                gr.FillRectangle(Brushes.Black, 8, GRAPH_Y_OFS + YStart - Yscale, 8, Yscale * 2)

            End If
            If (ConfigData(MEASMODE) And 127) = TDRValue Then
                gr.DrawString(VB6.Format(XStart / 1000, "0.000") & " m", fontreg, Brushes.Black, GRAPH_X_OFS, GRAPH_Y_OFS + Num_Y_Values)
                ' Each column covers Xscale/32, so the right label is the distance at the last
                ' column, index Num_X_Values-1. Assigning to the Integer t rounds the value.
                t = XStart + (Num_X_Values - 1) * Xscale / 32
                valuestr = formatFREQ5(t) & " m"
            Else
                ' Outside TDRValue mode, an empty string is measured and drawn at the right label
                ' position.
                valuestr = ""
            End If
            sz = gr.MeasureString(valuestr, fontreg)
            gr.DrawString(valuestr, fontreg, Brushes.Black, GRAPH_X_OFS + Num_X_Values - sz.Width, GRAPH_Y_OFS + Num_Y_Values)

            If (ConfigData(MEASMODE) And 127) = TDRValue Then
                gr.DrawString("Mkr:", fontreg, Brushes.Black, 100, GRAPH_Y_OFS + Num_Y_Values + 14)
                ' The marker distance uses the same per-column step as the axis, and MkrPos -
                ' GRAPH_X_OFS is the column index.
                t = XStart + (MkrPos - GRAPH_X_OFS) * Xscale / 32
                valuestr = formatFREQ5(t)
                sz = gr.MeasureString(valuestr, fontbold)
                gr.DrawString(valuestr, fontbold, Brushes.Black, 167 - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
                gr.DrawString(" m", fontreg, Brushes.Black, 167, GRAPH_Y_OFS + Num_Y_Values + 14)
                ' Any commas in the formatted number are removed so the value stays one field in
                ' this comma-separated line.
                TestSaveString = TestSaveString + "Mkr (m)," & Regex.Replace(valuestr, ",", "") & vbCrLf
                If Mid(LT51MSPRev, 1, 1) = "3" Then
                    ' GraphData is indexed by MkrPos - 24, so MkrPos must lie in 24 .. 24 +
                    ' Num_X_Values - 1, or this throws IndexOutOfRangeException. The same rule
                    ' applies wherever MkrPos - GRAPH_X_OFS is used below.
                    valuestr = VB6.Format((YStart - (((Num_Y_Values - GraphData(MkrPos - GRAPH_X_OFS)) * Yscale)) / 10) / 100, "0.00")
                    sz = gr.MeasureString(valuestr, fontbold)
                    gr.DrawString(valuestr, fontbold, Brushes.Black, GRAPH_X_OFS + Num_X_Values - sz.Width - 9, GRAPH_Y_OFS + Num_Y_Values + 14)
                    gr.DrawString("V", fontreg, Brushes.Black, GRAPH_X_OFS + Num_X_Values - 10, GRAPH_Y_OFS + Num_Y_Values + 14)
                    TestSaveString = TestSaveString + "Mkr (V)," & valuestr & vbCrLf
                End If
            Else
            End If

            If (ConfigData(MEASMODE) And 127) = TDRValue Then
                ' The CSV header line is completed by the getYAXISUnits text and line break on the
                ' next statement, which runs in every mode of this layout.
                TestSaveString = TestSaveString + "Distance (m), V"
            Else
            End If

            TestSaveString = TestSaveString + getYAXISUnits() + vbCrLf
            ' GraphData(i) is a height in pixels above the bottom edge, so 0 plots on the bottom
            ' line and Num_Y_Values on the top line. Each column is joined to the next one, so the
            ' last column only supplies an end point.
            For i = 0 To Num_X_Values - 1


                ytmp = Num_Y_Values - GraphData(i)
                xtmp = GRAPH_X_OFS + i
                ytmp = GRAPH_Y_OFS + ytmp
                ytmp = ClipPoint(ytmp)

                If i < Num_X_Values - 1 Then
                    xtmp2 = GRAPH_X_OFS + i + 1
                    ytmp2 = Num_Y_Values - GraphData(i + 1)
                    ytmp2 = GRAPH_Y_OFS + ytmp2
                    ytmp2 = ClipPoint(ytmp2)
                    gr.DrawLine(Pens.Black, xtmp, ytmp, xtmp2, ytmp2)

                End If

                If (ConfigData(MEASMODE) And 127) = TDRValue Then
                    ' One CSV row is written per column: the distance XStart + i*Xscale/32 divided
                    ' by 1000, then the value from the same formula as the marker voltage.
                    TestSaveString = TestSaveString & VB6.Format((XStart + i * Xscale / 32) / 1000, "") & ","
                    TestSaveString = TestSaveString & VB6.Format((YStart - ((Num_Y_Values - GraphData(i)) * Yscale) / 10) / 100, "0.00") & vbCrLf
                Else
                End If

            Next i

        Else
            ' In this layout, values are in hundredths because the labels divide by 100, so 3000
            ' is shown as 30.
            If Left(LT51MSPRev, 1) = "3" Then
                YStart = 3000
            Else
                YStart = 4000
            End If

            ' On TFT, each ConfigData(36) step raises YStart by 1000 and each RXRANGE step lowers
            ' it. Otherwise both lower it. For example, a base of 4000 with RXRANGE 2 and
            ' ConfigData(36) 1 gives 3000 on TFT and 1000 otherwise. Counts of zero or below leave
            ' YStart as it is.
            If TFTDisplay Then 'Handle TFT Display differently
                i = ConfigData(36)
                While (i > 0)
                    i = i - 1
                    YStart = YStart + 1000
                End While
                i = ConfigData(RXRANGE)
                While (i > 0)
                    i = i - 1
                    YStart = YStart - 1000
                End While
            Else
                i = ConfigData(RXRANGE) + ConfigData(36)
                While (i > 0)
                    i = i - 1
                    YStart = YStart - 1000
                End While
            End If
            ' If any BRIDGEMODE bit is set, TxLevel is subtracted. A MEASMODE exactly equal to
            ' SELOSS then forces YStart to 0.
            If ((ConfigData(MEASMODE) And BRIDGEMODE) <> 0) Then
                YStart = YStart - TxLevel
                If ConfigData(MEASMODE) = SELOSS Then YStart = 0
            End If


            If TFTDisplay Then
                ' TFT labels are 40 px apart, and each step is Yscale*4. With 500 that is 20
                ' units, so YStart 3000 gives 30, 10, -10 and so on. In MAGZ mode, Yscale 5 and
                ' YStart 100 give 1.00, 0.80, 0.60 and so on.
                Yscale = 500
                If ((ConfigData(MEASMODE) And 63) = MAGZValue) Then
                    Yscale = 5
                    YStart = 100
                End If
                For i = 0 To 5
                    If ((ConfigData(MEASMODE) And 63) = LOADCOILS Or (ConfigData(MEASMODE) And 63) = MAGZValue) Then
                        valuestr = VB6.Format((YStart - Yscale * i * 4) / 100, "0.00")
                    ElseIf (ConfigData(MEASMODE) And 12) <> 0 Then
                        valuestr = VB6.Format((Yscale * i * 4 - YStart) / 100, "0")
                    Else
                        valuestr = VB6.Format((YStart - Yscale * i * 4) / 100, "0")
                    End If
                    sz = gr.MeasureString(valuestr, fontreg)
                    ' "(i = 0)" is True (-1) only on the first label, so the bitwise And is
                    ' nonzero only when ConfigData(36) is nonzero and i is 0. That label is drawn
                    ' white on a black box.
                    If (ConfigData(36) And (i = 0)) Then
                        gr.FillRectangle(Brushes.Black, 0, 29, GRAPH_X_OFS, sz.Height)
                        gr.DrawString(valuestr, fontreg, Brushes.White, GRAPH_X_OFS - sz.Width + 2, 29 + i * 40)
                    Else
                        gr.DrawString(valuestr, fontreg, Brushes.Black, GRAPH_X_OFS - sz.Width + 2, 29 + i * 40)
                    End If
                Next i
            Else
                ' After subtracting WindowPSDBW, 301 is taken off for each step that DECIMATION
                ' lies below 10. For example, DECIMATION 7 removes 903, and 10 or more removes
                ' nothing.
                If ConfigData(MEASMODE) = PSD Then ' PSD Window Correction
                    YStart = YStart - WindowPSDBW(ConfigData(WINDOW))
                    i = ConfigData(DECIMATION)
                    While (i < 10)
                        i = i + 1
                        YStart = YStart - 301
                    End While
                End If
                Yscale = 500

                ' For example, VERTZOOM 1 gives Yscale 20 and YStart 320, so the labels run 3.20,
                ' 2.80 and so on. Forcing DECIMATION to 9 is a lasting write that also sets the
                ' FreqRes entry used for StopFreq and the marker below.
                If ((ConfigData(MEASMODE) And &H3F) = LOADCOILS) Then
                    Yscale = 40 >> ConfigData(VERTZOOM)
                    YStart = Yscale << 4
                    ConfigData(DECIMATION) = 9
                End If
                ' With Yscale 10, YStart is 160, so the nine labels run from 1.60 down to 0.00 at
                ' i=8.
                If ((ConfigData(MEASMODE) And 63) = MAGZValue) Then
                    Yscale = 10
                    YStart = Yscale << 4
                End If

                ' Labels are 20 px apart with a step of Yscale*2, which is 10 units when Yscale is
                ' 500.
                For i = 0 To 8
                    If ((ConfigData(MEASMODE) And &H3F) = LOADCOILS Or (ConfigData(MEASMODE) And 63) = MAGZValue) Then
                        valuestr = VB6.Format((YStart - Yscale * i * 2) / 100, "0.00")
                    ElseIf (ConfigData(MEASMODE) And &HC) <> 0 Then
                        valuestr = VB6.Format((Yscale * i * 2 - YStart) / 100, "0")
                    Else
                        valuestr = VB6.Format((YStart - Yscale * i * 2) / 100, "0")
                    End If
                    sz = gr.MeasureString(valuestr, fontreg)
                    If (ConfigData(36) And (i = 0)) Then
                        gr.FillRectangle(Brushes.Black, 0, 29, GRAPH_X_OFS, sz.Height)
                        gr.DrawString(valuestr, fontreg, Brushes.White, GRAPH_X_OFS - sz.Width + 2, 29 + i * 20)
                    Else
                        gr.DrawString(valuestr, fontreg, Brushes.Black, GRAPH_X_OFS - sz.Width + 2, 29 + i * 20)
                    End If
                Next i
            End If
            gr.DrawString(formatFREQ5(StartFreq) & " kHz", fontreg, Brushes.Black, GRAPH_X_OFS, GRAPH_Y_OFS + Num_Y_Values)
            ' Each column is FreqRes(DECIMATION) wide, so StopFreq, a module-level value set here,
            ' is the frequency just past the last column.
            StopFreq = StartFreq + FreqRes(ConfigData(DECIMATION)) * Num_X_Values
            valuestr = formatFREQ5(StopFreq) & " kHz"
            sz = gr.MeasureString(valuestr, fontreg)
            gr.DrawString(valuestr, fontreg, Brushes.Black, GRAPH_X_OFS + Num_X_Values - sz.Width, GRAPH_Y_OFS + Num_Y_Values)

            If (ConfigData(MEASMODE) And 63) = LOADCOILS Then
                gr.DrawString("Load Coils", fontreg, Brushes.Black, 0, GRAPH_Y_OFS + Num_Y_Values + 14)
                valuestr = VB6.Format(DMMMeter(0), "0")
                ' The placeholder is shown only when both DMMMeter(0) and DMMMeter(1) are -1. The
                ' MAGZ branch checks only DMMMeter(0).
                If (DMMMeter(0) = -1) And (DMMMeter(1) = -1) Then valuestr = "---.--"
                sz = gr.MeasureString(valuestr, fontbold)
                gr.DrawString(valuestr, fontbold, Brushes.Black, 80 - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
                TestSaveString = TestSaveString & "Load Coils," & valuestr & vbCrLf
                gr.DrawString("Mkr:", fontreg, Brushes.Black, 100, GRAPH_Y_OFS + Num_Y_Values + 14)
            ElseIf (ConfigData(MEASMODE) And 63) = MAGZValue Then


                gr.DrawString("MAGZ", fontreg, Brushes.Black, 0, GRAPH_Y_OFS + Num_Y_Values + 14)
                valuestr = VB6.Format(DMMMeter(0) / 1000, "0.000")
                If (DMMMeter(0) = -1) Then valuestr = "-.---"
                sz = gr.MeasureString(valuestr, fontbold)
                gr.DrawString(valuestr, fontbold, Brushes.Black, 80 - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)

                gr.DrawString("k", fontreg, Brushes.Black, 78, GRAPH_Y_OFS + Num_Y_Values + 14)
                Call drawOhmRegular(84, GRAPH_Y_OFS + Num_Y_Values + 14, 0, gr)

                TestSaveString = TestSaveString & "MAGZ," & valuestr & " kOhm" & vbCrLf

                gr.DrawString("Mkr", fontreg, Brushes.Black, 105, GRAPH_Y_OFS + Num_Y_Values + 14)
            Else
                gr.DrawString(" RMS", fontreg, Brushes.Black, 0, GRAPH_Y_OFS + Num_Y_Values + 14)
                valuestr = VB6.Format(DMMMeter(0) / 100, "0.00")
                If (DMMMeter(0) = -1) And (DMMMeter(1) = -1) Then valuestr = "---.--"
                sz = gr.MeasureString(valuestr, fontbold)
                gr.DrawString(valuestr, fontbold, Brushes.Black, 80 - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
                TestSaveString = TestSaveString & "RMS: " & valuestr & getYAXISUnits() & vbCrLf
                ' The label after the RMS value gives the units plus either the active DISTORTION
                ' name or "Mkr". A DISTORTION value matching none of the four names adds nothing.
                valuestr = getYAXISUnits()
                If ConfigData(DISTORTION) <> 0 Then
                    If ConfigData(DISTORTION) = SNR Then
                        valuestr = valuestr & " SNR"
                    ElseIf ConfigData(DISTORTION) = SINAD Then
                        valuestr = valuestr & " SINAD"
                    ElseIf ConfigData(DISTORTION) = THD Then
                        valuestr = valuestr & " THD"
                    ElseIf ConfigData(DISTORTION) = SFDR Then
                        valuestr = valuestr & " SFDR"
                    End If
                Else
                    valuestr = valuestr & " Mkr"
                End If

                gr.DrawString(valuestr, fontreg, Brushes.Black, 80, GRAPH_Y_OFS + Num_Y_Values + 14)
            End If

            ' The marker frequency is StartFreq plus one FreqRes step per column from the left
            ' edge. For example, 100 + 2*50 = 200 for a marker 50 columns in.
            t = StartFreq + FreqRes(ConfigData(DECIMATION)) * (MkrPos - GRAPH_X_OFS)
            valuestr = formatFREQ5(t)
            sz = gr.MeasureString(valuestr, fontbold)
            gr.DrawString(valuestr, fontbold, Brushes.Black, 170 - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
            gr.DrawString("kHz", fontreg, Brushes.Black, 170, GRAPH_Y_OFS + Num_Y_Values + 14)
            ' This CSV line ends in a comma, and exactly one of the branches below adds the value
            ' and the line break.
            TestSaveString = TestSaveString + "Mkr," & valuestr & " kHz,"

            If ConfigData(DISTORTION) <> 0 Then
                valuestr = VB6.Format(GraphData(0) / 100, "0.00")
                If ConfigData(DISTORTION) = SNR Then
                    labelstr = "SNR: "
                ElseIf ConfigData(DISTORTION) = SINAD Then
                    labelstr = "SINAD: "
                ElseIf ConfigData(DISTORTION) = THD Then
                    labelstr = "THD: "
                Else
                    ' Any DISTORTION value other than SNR, SINAD or THD is labelled SFDR. In
                    ' distortion mode, the value comes from GraphData(0), not from the marker
                    ' column.
                    labelstr = "SFDR: "
                End If
                TestSaveString = TestSaveString + labelstr & valuestr & " dB" & vbCrLf
            ElseIf LCDDisplay = LCDCRODISPLAY Then
                valuestr = VB6.Format(DMMMeter(2) / 100, "0.00")
                labelstr = getYAXISUnits()
                TestSaveString = TestSaveString & valuestr & labelstr & vbCrLf
            Else
                If ((ConfigData(MEASMODE) And 63) = LOADCOILS) Then
                    valuestr = VB6.Format((GraphData(MkrPos - GRAPH_X_OFS) * Yscale) / 10 / 100, "0.00")
                    labelstr = " kOhm"
                ElseIf ((ConfigData(MEASMODE) And 63) = MAGZValue) Then
                    valuestr = VB6.Format((GraphData(MkrPos - GRAPH_X_OFS) / 1000), "0.000")
                    labelstr = " kOhm"
                Else
                    valuestr = VB6.Format(GraphData(MkrPos - GRAPH_X_OFS) / 100, "0.00")
                    labelstr = getYAXISUnits()
                End If
                TestSaveString = TestSaveString & valuestr & labelstr & vbCrLf
            End If
            ' The placeholder replaces only the on-screen text. The number appended to
            ' TestSaveString above is kept.
            If DMMMeter(2) = -1 And DMMMeter(1) = -1 Then
                valuestr = "---.--"
            End If
            ' The width is measured with the units appended, so the value ends to the left of the
            ' units text that is right-aligned at the plot edge just after it.
            sz = gr.MeasureString(valuestr & getYAXISUnits(), fontbold)
            gr.DrawString(valuestr, fontbold, Brushes.Black, GRAPH_X_OFS + Num_X_Values - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
            sz = gr.MeasureString(getYAXISUnits(), fontreg)
            If ConfigData(DISTORTION) <> 0 Then
                ' " rdB" is placed using the measured width of the getYAXISUnits text, not its own
                ' width.
                gr.DrawString(" rdB", fontreg, Brushes.Black, GRAPH_X_OFS + Num_X_Values - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
            ElseIf ((ConfigData(MEASMODE) And 63) = LOADCOILS) Or ((ConfigData(MEASMODE) And 63) = MAGZValue) Then
                gr.DrawString("k", fontreg, Brushes.Black, GRAPH_X_OFS + Num_X_Values - 16, GRAPH_Y_OFS + Num_Y_Values + 14)
                Call drawOhmRegular(GRAPH_X_OFS + Num_X_Values - 10, GRAPH_Y_OFS + Num_Y_Values + 14, 0, gr)
            Else
                gr.DrawString(getYAXISUnits(), fontreg, Brushes.Black, GRAPH_X_OFS + Num_X_Values - sz.Width, GRAPH_Y_OFS + Num_Y_Values + 14)
            End If

            For i = 0 To Num_X_Values - 1

                ' LOADCOILS and the CRO LCD display plot GraphData as raw pixel heights, as in the
                ' first layout. All other modes scale the data first.
                If ((ConfigData(MEASMODE) And &H3F) = LOADCOILS) Or LCDDisplay = LCDCRODISPLAY Then
                    ytmp = Num_Y_Values - GraphData(i)
                    xtmp = GRAPH_X_OFS + i
                    ytmp = GRAPH_Y_OFS + ytmp
                    ytmp = ClipPoint(ytmp)

                    If i < Num_X_Values - 1 Then
                        xtmp2 = GRAPH_X_OFS + i + 1
                        ytmp2 = Num_Y_Values - GraphData(i + 1)
                        ytmp2 = GRAPH_Y_OFS + ytmp2
                        ytmp2 = ClipPoint(ytmp2)
                        gr.DrawLine(Pens.Black, xtmp, ytmp, xtmp2, ytmp2)

                    End If
                Else
                    If ((ConfigData(MEASMODE) And &H3F) = MAGZValue) Then
                        If TFTDisplay Then
                            ' MAGZ values are reduced by 5 on TFT and by 10 otherwise before being
                            ' measured up from the bottom edge.
                            ytmp = Num_Y_Values - GraphData(i) / 5
                        Else
                            ytmp = Num_Y_Values - GraphData(i) / 10
                        End If
                    Else
                        If ((ConfigData(MEASMODE) And &HC) <> 0) Then
                            If (ConfigData(MEASMODE) = SELOSS) Then
                                ' (YStart - g)*2/100 gives 50 data units per pixel, matching the
                                ' label spacing. For example, YStart 4000 and g 3000 plot 20 px
                                ' below the top. Bit-2/3 modes other than SELOSS add instead,
                                ' matching their sign-flipped labels.
                                ytmp = (YStart - GraphData(i)) * 2 / 100
                            Else
                                ytmp = (GraphData(i) + YStart) * 2 / 100
                            End If
                        Else
                            ytmp = (YStart - GraphData(i)) * 2 / 100
                        End If
                    End If

                    xtmp = GRAPH_X_OFS + i
                    ytmp = GRAPH_Y_OFS + ytmp
                    ytmp = ClipPoint(ytmp)

                    ' The next point is computed with the same mode rules, so both ends of the
                    ' segment use one scale.
                    If i < Num_X_Values - 1 Then
                        xtmp2 = GRAPH_X_OFS + i + 1
                        If ((ConfigData(MEASMODE) And 63) = MAGZValue) Then
                            If TFTDisplay Then
                                ytmp2 = Num_Y_Values - GraphData(i + 1) / 5
                            Else
                                ytmp2 = Num_Y_Values - GraphData(i + 1) / 10
                            End If
                        Else
                            If ((ConfigData(MEASMODE) And &HC) <> 0) Then
                                If (ConfigData(MEASMODE) = SELOSS) Then
                                    ytmp2 = (YStart - GraphData(i + 1)) * 2 / 100
                                Else
                                    ytmp2 = (GraphData(i + 1) + YStart) * 2 / 100
                                End If
                            Else
                                ytmp2 = (YStart - GraphData(i + 1)) * 2 / 100
                            End If
                        End If
                        ytmp2 = GRAPH_Y_OFS + ytmp2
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
