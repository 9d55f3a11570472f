' Draws the recorder's stored readings as a scrollable, zoomable line graph, formats sample times
' as calendar dates or elapsed durations, writes measurement template tables to a device over a
' serial port, and paints a percentage progress bar. ShowRecGraphData reads signed 16-bit readings
' in hundredths from RecResultArray, scales them to the plot height and labels its time axis
' through DisplayDateTime, which uses DaysInMonth and IsLeapYear for calendar rollover. The graph
' reads shared view state (RecGraphXStart, RecGraphXScale, MkrPos) and updates OldMkrPos so the
' next redraw can erase the previous marker. ProgTemplate fills the shared TxData buffer before
' sending it.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.Ports


Partial Module Defs
    Enum SignType
        NEG
        POS
    End Enum
    ''' <summary>
    ''' Values run from &amp;H1 to &amp;HB in declaration order, so each key's code is its position
    ''' plus one.
    ''' </summary>
    Enum FunctionKeys
        f1Measurement = &H1
        f2Autotest = &H2
        f3DMM = &H3
        f4POTS = &H4
        f5TDR = &H5
        f6Meter = &H6
        f7Send = &H7
        f8Marker = &H8
        f9Display = &H9
        f10Utility = &HA
        f10RecallTest = &HB
    End Enum
    ''' <summary>
    ''' none is 0, so s1 to s5 take the values 1 to 5.
    ''' </summary>
    Enum SelectKeys
        none
        s1
        s2
        s3
        s4
        s5
    End Enum
    Enum DirectionType
        up
        down
    End Enum


    ''' <summary>
    ''' Renders 256 plot columns, each taking the sample at RecGraphXStart + RecGraphXScale *
    ''' column, so a larger RecGraphXScale spans more samples across the same width.
    ''' </summary>
    Public Sub ShowRecGraphData(ByVal gr As Graphics)
        Dim i As Integer
        Dim x1 As Short, x2 As Short
        Dim YVal As Single, y1 As Single, y2 As Single
        Dim ymin As Single, ymax As Single, yscale As Single
        Dim RecgraphPen As Pen
        Dim Tmp As String
        Dim TextFont As Font = New Font("Helvetica", 7, FontStyle.Regular)      ' create a new font
        Dim SmallFont As Font = New Font("Helvetica", 8, FontStyle.Regular)      ' create a new font
        Dim BigFont As Font = New Font("Helvetica", 8, FontStyle.Bold)
        Dim sz As New SizeF

        updateTitle(gr)
        updateBattery(gr)
        drawLogo(0, 0, gr)
        updateRTC(gr)
        updateLT51ConfigInfo(gr)
        updateTXSTATUSInfo(gr)

        gr.FillRectangle(Brushes.Black, 256, 225, 64, 15)
        gr.FillRectangle(Brushes.Black, 256, 0, 64, 22)

        ' Starts the extremes at the opposite ends of the Int16 range divided by 100, so the first
        ' reading replaces both.
        ymax = -327.67
        ymin = 327.66
        For i = 0 To NumRecorderResults - 1
            YVal = BitConverter.ToInt16(RecResultArray, 2 * i) / 100
            If YVal > ymax Then
                ymax = YVal
            End If
            If YVal < ymin Then
                ymin = YVal
            End If
        Next
        ' Zoom out is offered only while RecZoom is above zero, and zoom in only while each column
        ' still covers more than one sample.
        If RecZoom > 0 Then
            frmLT51View.btnZoomOut.Enabled = True
        Else
            frmLT51View.btnZoomOut.Enabled = False
        End If

        If RecGraphXScale > 1.0 Then
            frmLT51View.btnZoomIn.Enabled = True
        Else
            frmLT51View.btnZoomIn.Enabled = False
        End If


        ' A flat trace would make the range zero and the next division infinite, so the range is
        ' widened to 0.01.
        If ymax = ymin Then
            ymin = ymin - 0.01
        End If

        ' Pixels per unit: with ymax 12.5 and ymin 10.5, yscale is Num_Y_Values / 2, so ymin lands
        ' on the bottom edge and ymax on the top.
        yscale = Num_Y_Values / (ymax - ymin)
        RecgraphPen = New Pen(Color.Black)
        RecgraphPen.DashStyle = Drawing2D.DashStyle.Dot
        For i = 0 To 4
            gr.DrawLine(RecgraphPen, RECGRAPH_X_OFS, RECGRAPH_Y_OFS + i * 40, 280, RECGRAPH_Y_OFS + i * 40)
        Next i
        gr.FillRectangle(Brushes.White, RECGRAPH_X_OFS, RECGRAPH_Y_OFS + Num_Y_Values + 15, 256, 12)
        gr.DrawRectangle(Pens.Blue, RECGRAPH_X_OFS, RECGRAPH_Y_OFS + Num_Y_Values + 15, 256, 12)

        ' The blue part of the scroll bar shows the visible window within all samples: with 1024
        ' results, start 256 and scale 1, it begins 64 pixels in and is 256*256\1024 = 64 pixels
        ' wide.
        gr.FillRectangle(Brushes.Blue, RECGRAPH_X_OFS + RecGraphXStart * 256 \ NumRecorderResults, RECGRAPH_Y_OFS + Num_Y_Values + 15, RecGraphXScale * 256 * 256 \ NumRecorderResults, 12)

        gr.DrawRectangle(Pens.Black, 23, RECGRAPH_Y_OFS, 257, Num_Y_Values)
        ' Draws over the previous marker in white before drawing the new dashed one, so the old
        ' position must come from the prior call.
        gr.DrawLine(Pens.White, OldMkrPos, RECGRAPH_Y_OFS, OldMkrPos, RECGRAPH_Y_OFS + Num_Y_Values)
        RecgraphPen.DashStyle = Drawing2D.DashStyle.Dash
        gr.DrawLine(RecgraphPen, MkrPos, RECGRAPH_Y_OFS, MkrPos, RECGRAPH_Y_OFS + Num_Y_Values)


        OldMkrPos = MkrPos


        sz = gr.MeasureString(getYAXISUnits, SmallFont)
        gr.DrawString(getYAXISUnits, SmallFont, Brushes.Black, 282, 24 + Num_Y_Values + 20)
        YVal = ymax

        ' Labels step down from ymax by 40 / yscale units per grid line, matching the 40-pixel
        ' spacing.
        For i = 0 To 4
            Tmp = VB6.Format(YVal, "0.00")
            sz = gr.MeasureString(Tmp, SmallFont)
            gr.DrawString(Tmp, SmallFont, Brushes.Black, 280, 29 + i * 40)
            YVal = YVal - (40 / yscale)
        Next i
        ' The axis ends show the time of the first and last visible samples, as the sample index
        ' multiplied by the configured sampling interval in seconds.
        gr.DrawString(DisplayDateTime(StartYear, StartMonth, StartDay, RecGraphXStart * RecSamplingInterval(ConfigData(RECINTERVAL))), SmallFont, Brushes.Black, RECGRAPH_X_OFS, RECGRAPH_Y_OFS + Num_Y_Values)
        Tmp = DisplayDateTime(StartYear, StartMonth, StartDay, (RecGraphXStart + RecGraphXScale * 256) * RecSamplingInterval(ConfigData(RECINTERVAL)))
        sz = gr.MeasureString(Tmp, SmallFont)
        gr.DrawString(Tmp, SmallFont, Brushes.Black, 280 - sz.Width, RECGRAPH_Y_OFS + Num_Y_Values)

        For i = 0 To 255
            If RecGraphXStart + RecGraphXScale * i < NumRecorderResults Then
                ' The integer division turns a fractional sample position into a whole index, so
                ' the byte offset is even and lines up with one Int16 reading.
                YVal = Num_Y_Values - ((BitConverter.ToInt16(RecResultArray, ((2 * (RecGraphXStart + RecGraphXScale * i)) \ 2) * 2) / 100) - ymin) * yscale
                x1 = RECGRAPH_X_OFS + i
                y1 = RECGRAPH_Y_OFS + YVal
            Else
                y1 = 0
            End If
            y1 = ClipPoint(y1)
            If i < 255 Then
                If RecGraphXStart + RecGraphXScale * (i + 1) < NumRecorderResults Then
                    x2 = RECGRAPH_X_OFS + (i + 1)
                    y2 = Num_Y_Values - ((BitConverter.ToInt16(RecResultArray, ((2 * (RecGraphXStart + RecGraphXScale * (i + 1))) \ 2) * 2) / 100) - ymin) * yscale
                    y2 = RECGRAPH_Y_OFS + y2
                    y2 = ClipPoint(y2)
                Else
                    y2 = 0
                End If
                gr.DrawLine(Pens.Blue, x1, y1, x2, y2)
            End If
        Next i

        TextFont.Dispose()
        SmallFont.Dispose()
        BigFont.Dispose()
        RecgraphPen.Dispose()
    End Sub
    ''' <summary>
    ''' time is seconds from the start of the recording; the result is either a calendar stamp
    ''' "dd/mm/yy hh:mm:ss" or a duration "DDdHHhMMmSSs".
    ''' </summary>
    Public Function DisplayDateTime(ByVal yy As Byte, ByVal mm As Byte, ByVal dd As Byte, ByVal time As Integer) As String
        Dim Tmp As String
        Dim hh As Byte, mins As Byte, secs As Byte

        If frmLT51View.optDateDisplay.Checked Then
            ' StartTime is added before whole days are taken out, so a start late in the day rolls
            ' into the next date, and then month and year as needed.
            time = time + StartTime

            While time >= 86400
                time = time - 86400
                dd = dd + 1
                If dd > DaysInMonth(mm, yy) Then
                    dd = 1
                    mm = mm + 1
                    If mm > 12 Then
                        yy = yy + 1
                        mm = 1
                    End If
                End If
            End While
        Else
            ' Elapsed mode counts days from zero: 90061 seconds gives 1 day and 3661 seconds left,
            ' shown as 01d01h01m01s.
            dd = 0

            While time >= 86400
                time = time - 86400
                dd = dd + 1
            End While

        End If
        ' By this point time is below 86400, so hh stays within 0 to 23.
        hh = time \ 3600
        time = time - (hh * 3600)
        mins = time \ 60
        secs = time - (mins * 60)
        If frmLT51View.optDateDisplay.Checked Then
            Tmp = ""
            Tmp = Tmp & VB6.Format(dd, "00") + "/"
            Tmp = Tmp & VB6.Format(mm, "00") + "/"
            Tmp = Tmp & VB6.Format(yy, "00") + " "
            Tmp = Tmp & VB6.Format(hh, "00") + ":" + VB6.Format(mins, "00") + ":" + VB6.Format(secs, "00")
        Else
            Tmp = VB6.Format(dd, "00") + "d" + VB6.Format(hh, "00") + "h" + VB6.Format(mins, "00") + "m" + VB6.Format(secs, "00") + "s"
        End If

        Return (Tmp)
    End Function
    Public Function DaysInYear(ByVal yy As Short) As Short

        If IsLeapYear(yy) Then
            Return (366)
        Else
            Return (365)
        End If

    End Function
    ''' <summary>
    ''' Any year divisible by 4 is a leap year, with no century rule, so the two-digit year 0 counts
    ''' as leap.
    ''' </summary>
    Public Function IsLeapYear(ByVal yy As Byte) As Boolean

        Return (((yy Mod 4) = 0))

    End Function
    ''' <summary>
    ''' mm must be 1 to 12 because it indexes MonthTable at mm - 1; February in a leap year returns
    ''' 29 before the table is used.
    ''' </summary>
    Public Function DaysInMonth(ByVal mm As Byte, ByVal yy As Byte) As Byte
        If mm = 2 And IsLeapYear(yy) Then
            Return (29)
        Else
            Return (MonthTable(mm - 1))
        End If
    End Function
    ''' <summary>
    ''' Sends the EEPROM write command first, then a 96-byte block of six 16-byte tables, each
    ''' holding eight frequency indices followed by eight values.
    ''' </summary>
    Public Sub ProgTemplate(ByVal obj As Object, ByVal Freq() As Byte, ByVal Noise() As Byte, ByVal RLoss() As Byte, ByVal LCL() As Byte, ByVal ILoss() As Byte, ByVal NEXTALK() As Byte, ByVal FEXTALK() As Byte, ByVal addr As Short)
        Dim i As Byte
        TxPCEEPROMCMD(obj, EEPROMWRITEBLOCKCMD, addr, 12)
        ' Clamps each frequency to the last valid X index; arrays are passed by reference, so the
        ' caller's Freq array is changed too.
        For i = 0 To 7
            If Freq(i) >= Num_X_Values Then
                Freq(i) = Num_X_Values - 1
            End If
            ' Each table repeats the same eight frequencies, followed in turn by Noise, RLoss,
            ' LCL, ILoss, NEXTALK and FEXTALK.
            TxData(i + &H0) = Freq(i)
            TxData(i + &H8) = Noise(i)
            TxData(i + &H10) = Freq(i)
            TxData(i + &H18) = RLoss(i)
            TxData(i + &H20) = Freq(i)
            TxData(i + &H28) = LCL(i)
            TxData(i + &H30) = Freq(i)
            TxData(i + &H38) = ILoss(i)
            TxData(i + &H40) = Freq(i)
            TxData(i + &H48) = NEXTALK(i)
            TxData(i + &H50) = Freq(i)
            TxData(i + &H58) = FEXTALK(i)
        Next i
        ' The port is opened here and closed at the end, even when a write fails, so it must be
        ' closed on entry. SerialPort.Open throws on an already open port.
        obj.SerialPortUSB.Open()
        Try
            obj.SerialPortUSB.Write(TxData, 0, 96)
            ' Keeps the UI responsive while waiting for the output buffer to drain, so the port is
            ' not closed before all 96 bytes have gone out.
            Do
                Application.DoEvents()

            Loop While (obj.SerialPortUSB.BytesToWrite <> 0)
            CommsDelay(obj, 50)

        Finally
            obj.SerialPortUSB.Close()
        End Try
    End Sub

    ''' <summary>
    ''' ProgressPercent is a fraction from 0 to 1, and the bar is drawn with the Graphics of the
    ''' paint event it is given.
    ''' </summary>
    Public Sub UpdateStatus(ByRef pic As PictureBox, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Str As String
        Dim xpos As Short, ypos As Short
        Dim TextFont As Font = New Font("MS Sans Serif", 8, FontStyle.Regular)      ' create a new font
        Dim sz As New SizeF

        pic.Visible = True
        pic.ForeColor = Color.DarkBlue
        pic.BackColor = Color.White


        ' Rounds to the nearest whole percent: 0.456 becomes Int(46.1), shown as "46%".
        Str = VB6.Format(Int(100 * ProgressPercent + 0.5), "") + "%"
        sz = e.Graphics.MeasureString(Str, TextFont)
        xpos = pic.Width / 2
        ypos = pic.Height / 2 - sz.Height / 2

        e.Graphics.FillRectangle(Brushes.White, xpos, ypos, sz.Width, sz.Height)
        If ProgressPercent > 0 Then
            e.Graphics.FillRectangle(Brushes.DarkBlue, 0, 0, pic.Width * ProgressPercent, pic.Height)
        Else
            e.Graphics.FillRectangle(Brushes.White, 0, 0, pic.Width, pic.Height)
        End If
        ' Past halfway, the text is drawn in white just left of centre, over the dark fill;
        ' otherwise it is drawn in dark blue just right of centre, over the white.
        If ProgressPercent > 0.5 Then
            e.Graphics.DrawString(Str, TextFont, Brushes.White, xpos - sz.Width, ypos)
        Else
            e.Graphics.DrawString(Str, TextFont, Brushes.DarkBlue, xpos, ypos)
        End If
        TextFont.Dispose()
    End Sub
End Module
