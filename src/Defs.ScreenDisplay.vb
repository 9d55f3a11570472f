' Renders an uploaded screen image onto a Graphics surface. It first paints a fixed background,
' then walks UploadScreenData from index 0 to UploadScreenBytes - 1 as a run of variable-length
' drawing commands. Each record starts with a command byte, and its handler reads its own header,
' draws glyphs, a bitmap, a sample graph, lines or blocks, then moves usPtr past the record so the
' next pass lands on the next command byte. TFTDisplay selects between two screen layouts and two
' record formats, with two-byte coordinates on the TFT side. Any error clears UploadScreenBytes
' and is rethrown, while the Finally block redraws frame lines over whatever the commands painted
' and disposes the pixel bitmaps.
Imports System.Drawing.Drawing2D

Partial Module Defs
    '
    '


    Public Sub showScreenData(ByVal gr As Graphics)
        ' usPtr is the read index into UploadScreenData; at the top of each loop pass it points at
        ' a command byte.
        Dim usPtr As Short
        ' One-pixel black and white bitmaps are stamped with DrawImageUnscaled to set single
        ' pixels; both are disposed in the Finally block.
        Dim blackPt, whitePt As Bitmap
        ' lastLine holds the Y of the latest solid horizontal line from GRAPH_X_OFS to 256. Zero
        ' means none, so a qualifying line at Y 0 is never redrawn.
        Dim lastLine As Short
        Dim x, i As Short
        '
        blackPt = New Bitmap(1, 1)
        whitePt = New Bitmap(1, 1)
        Call blackPt.SetPixel(0, 0, Color.Black)
        Call whitePt.SetPixel(0, 0, Color.White)
        '
        Try
            '
            If TFTDisplay Then
                '
                '
                'Background
                Call gr.FillRectangle(Brushes.White, 8, 0, 447, 319)
                ' A 447 by 319 outline covers 448 by 320 pixels under GDI+ pen rules, starting at
                ' X 8, which is the full TFT area.
                Call gr.DrawRectangle(Pens.Black, 8, 0, 447, 319)
                ' Black top bar, 22 pixels high, spanning the graph area plus 88 pixels.
                Call gr.FillRectangle(Brushes.Black, 8, 0, GRAPH_X_OFS + Num_X_Values + 88, 22)
                ' A white box with a black outline and a short vertical tick at X 354 is painted
                ' into the top bar. The same shape sits at X 212 on the smaller layout.
                Call gr.FillRectangle(Brushes.White, 316, 3, 40, 16)
                Call gr.DrawRectangle(Pens.Black, 317, 4, 36, 13)
                Call gr.DrawLine(Pens.Black, 354, 8, 354, 13)
                ' drawLogo is called after the bar, so whatever it draws lands on top of it.
                Call drawLogo(0, 0, gr)
                ' Black bottom bar from Y 306, 13 high, ending on the frame's bottom edge at 319.
                Call gr.FillRectangle(Brushes.Black, 8, 306, GRAPH_X_OFS + Num_X_Values + 88, 13)
                '
                Call gr.FillRectangle(Brushes.White, 360, 0, 95, 319)
            Else
                ' The non-TFT layout is 320 by 240 from X 0. Its header and footer bars span
                ' exactly GRAPH_X_OFS + Num_X_Values, which is where the Finally block draws the
                ' panel separator.
                Call gr.FillRectangle(Brushes.White, 0, 0, 319, 239)
                Call gr.DrawRectangle(Pens.Black, 0, 0, 319, 239)
                Call gr.FillRectangle(Brushes.Black, 0, 0, GRAPH_X_OFS + Num_X_Values, 22)
                Call gr.FillRectangle(Brushes.White, 212, 3, 40, 16)
                Call gr.DrawRectangle(Pens.Black, 213, 4, 36, 13)
                Call gr.DrawLine(Pens.Black, 250, 8, 250, 13)
                Call drawLogo(0, 0, gr)
                ' The footer at Y 226 with height 13 ends at 239, the bottom frame edge.
                Call gr.FillRectangle(Brushes.Black, 0, 226, GRAPH_X_OFS + Num_X_Values, 13)

            End If
            '
            '
            '
            lastLine = 0                    ' If no LINE statement, then don't draw
            ' Parsing starts at index 0. An empty buffer still enters the loop once and fails the
            ' length check below, so a call with nothing to show throws.
            usPtr = 0
            Do
                ' Every record needs the command byte plus two more bytes. The font, image and
                ' graph handlers check their full length separately.
                If (usPtr + 2 > UploadScreenBytes - 1) Then Throw New LT51Exception("Error: Insufficient UploadScreen bytes")
                '
                Select Case UploadScreenData(usPtr + 0)       ' zero ptr is the Command
                    ' Text glyph stored column by column. The header is command, column count, row
                    ' count, X in 8-pixel units, then Y as one byte, or as two bytes on TFT. Glyph
                    ' data follows, with fontY bytes per 8-pixel column.
                    Case PCDRAWFONT
                        Dim fontPtr As Short                           ' Activates the FONT loading
                        Dim mask, fontY, fontChar As Short
                        Dim fontByte As Byte

                        '
                        '
                        '
                        fontChar = UploadScreenData(usPtr + 1)              ' (33-127)
                        '
                        fontY = UploadScreenData(usPtr + 2)                 ' Y start
                        '
                        If TFTDisplay Then
                            ' With the 6-byte TFT header, the last data byte sits at usPtr + 5 +
                            ' fontChar * fontY, so this rejects a record that runs past the
                            ' buffer. For example, usPtr 0 with 2 columns of 8 rows needs indices
                            ' 0 to 21.
                            If (usPtr + (fontY * fontChar) + 5 > UploadScreenBytes - 1) Then Throw New LT51Exception("Error: Insufficient FONT bytes")
                            fontPtr = usPtr + 6 ' Skip the headers and start of font data
                        Else
                            ' Same bound with the 5-byte header, so the last data byte is at usPtr
                            ' + 4 + fontChar * fontY.
                            If (usPtr + (fontY * fontChar) + 4 > UploadScreenBytes - 1) Then Throw New LT51Exception("Error: Insufficient FONT bytes")
                            fontPtr = usPtr + 5 ' Skip the headers and start of font data
                        End If

                        ' X is in 8-pixel units and starts one pixel to the left, because the mask
                        ' loop increments before drawing. An X byte of 3 puts the first pixel at
                        ' 24. No LCD_X_OFS is added here.
                        CurrentX = (UploadScreenData(usPtr + 3) * 8) - 1
                        For x = 0 To fontChar - 1               ' for each column in the font, x= column
                            If TFTDisplay Then
                                ' Reset for every column so each column starts at the same top
                                ' row. The TFT Y is two bytes, usPtr + 4 then usPtr + 5, joined as
                                ' hex text through myHex and parsed with CUShort. Y marks the row
                                ' just below the glyph: with fontY 8 and Y 20, rows LCD_Y_OFS + 12
                                ' through LCD_Y_OFS + 19 are drawn.
                                CurrentY = LCD_Y_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 4)) + myHex(UploadScreenData(usPtr + 5))) - fontY - 1
                            Else
                                CurrentY = (LCD_Y_OFS + UploadScreenData(usPtr + 4)) - fontY - 1
                            End If
                            '
                            '
                            For i = 0 To fontY - 1              ' i = font y values (do all 8 or 10 Y values in the one X column)
                                '
                                CurrentY = CurrentY + 1
                                ' fontPtr runs straight through the data, so all row bytes of one
                                ' column come before those of the next column.
                                fontByte = UploadScreenData(fontPtr)
                                '
                                '
                                '
                                For mask = 7 To 0 Step -1
                                    CurrentX = CurrentX + 1
                                    ' Bits are tested from most to least significant by comparing
                                    ' with 2 ^ mask and subtracting it when set. For a byte of 160
                                    ' the pixels come out black, white, black, then five white.
                                    If (fontByte >= 2 ^ mask) Then
                                        '
                                        Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                        '
                                        fontByte = fontByte - (2 ^ mask)
                                    Else
                                        '
                                        Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                    End If
                                Next mask
                                ' Moves back to the column's left edge so the next row is drawn
                                ' under the same 8 pixels.
                                CurrentX = CurrentX - 8
                                fontPtr = fontPtr + 1
                            Next i  ' do the next "X" value
                            '
                            CurrentX = CurrentX + 8             ' Scroll on by 8
                        Next x  ' do the next "Y" value
                        '
                        'Now we have a font to write, bump the ptr and move on
                        '
                        If TFTDisplay Then
                            ' Skips the header and glyph data together, landing on the next
                            ' command byte.
                            usPtr = usPtr + (fontChar * fontY) + 6      ' point to the next command
                        Else
                            usPtr = usPtr + (fontChar * fontY) + 5      ' point to the next command
                        End If
                        '
                    Case PCDRAWFONTBIG
                        ' The big glyph record has the same header as PCDRAWFONT. Its data is
                        ' stored row by row, fontChar bytes per row, and Y marks the top row
                        ' rather than the row below.
                        Dim fontPtr As Short                           ' Activates the FONT loading
                        Dim mask, fontY, fontChar As Short
                        Dim fontByte As Byte

                        '
                        fontChar = UploadScreenData(usPtr + 1)              ' (33-127)
                        '
                        fontY = UploadScreenData(usPtr + 2)                 ' Y start
                        fontPtr = usPtr + 5                                 ' Skip the headers and start of font data

                        If TFTDisplay Then
                            ' Same bound as the TFT font check: data ends at usPtr + 5 + fontChar
                            ' * fontY.
                            If (usPtr + (fontY * fontChar) + 5 > UploadScreenBytes - 1) Then Throw New LT51Exception("Error:  Insufficient BIGFONT bytes")

                            ' Y is the glyph's top row, and rows go downward one per outer pass.
                            CurrentY = LCD_Y_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 4)) + myHex(UploadScreenData(usPtr + 5)))
                            fontPtr = usPtr + 6         ' Skip the headers and start of font data
                        Else
                            If (usPtr + (fontY * fontChar) + 4 > UploadScreenBytes - 1) Then Throw New LT51Exception("Error:  Insufficient BIGFONT bytes")

                            CurrentY = LCD_Y_OFS + UploadScreenData(usPtr + 4)
                            fontPtr = usPtr + 5         ' Skip the headers and start of font data
                        End If

                        ' The outer loop walks rows. X is reset to the left edge on each row while
                        ' fontPtr keeps advancing, so the bytes of one row are consecutive.
                        For i = 0 To fontY - 1              ' i = font y values (do all 8 or 10 Y values in the one X column)
                            '
                            CurrentX = (UploadScreenData(usPtr + 3) * 8) - 1
                            For x = 0 To fontChar - 1               ' for each column in the font, x= column
                                fontByte = UploadScreenData(fontPtr)
                                For mask = 7 To 0 Step -1
                                    CurrentX = CurrentX + 1
                                    '
                                    If (fontByte >= 2 ^ mask) Then
                                        '
                                        Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                        '
                                        fontByte = fontByte - (2 ^ mask)
                                    Else
                                        '
                                        Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                    End If
                                Next mask
                                fontPtr = fontPtr + 1
                                'do the next "X" value
                            Next x
                            'Do next "Y" value
                            CurrentY = CurrentY + 1
                        Next i
                        '
                        'Now we have a font to write, bump the ptr and move on
                        '
                        If TFTDisplay Then
                            usPtr = usPtr + (fontChar * fontY) + 6   ' point to the next command
                        Else
                            usPtr = usPtr + (fontChar * fontY) + 5   ' point to the next command
                        End If
                        '
                    Case PCDRAWIMAGE
                        ' The image record uses a 5-byte header on both layouts: command, bytes
                        ' per row, row count, X in 8-pixel units and a one-byte Y. Then come fontY
                        ' rows of fontChar bytes, each byte covering 8 pixels.
                        Dim fontPtr As Short                           ' Activates the FONT loading
                        Dim mask, fontY, fontChar As Short
                        Dim fontByte As Byte
                        '
                        fontChar = UploadScreenData(usPtr + 1)              ' (1-128)
                        fontY = UploadScreenData(usPtr + 2)                 ' Y
                        '
                        If (usPtr + (fontY * fontChar) + 4 > UploadScreenBytes - 1) Then Throw New Exception("Error:  Insufficient IMAGE bytes")
                        fontPtr = usPtr + 5                                 ' Skip the headers and start of font data
                        ' Rows are drawn upward from the bottom. With Y 10 and fontY 4, data rows
                        ' go to LCD_Y_OFS + 13, 12, 11 and 10 in turn, so the first stored row is
                        ' the bottom one. Unlike the glyph cases, the image X adds LCD_X_OFS.
                        CurrentY = LCD_Y_OFS + (UploadScreenData(usPtr + 4) + fontY) - 1        ' Y start
                        '
                        For i = 0 To fontY - 1              ' To each row in the font, i = row
                            '
                            CurrentX = LCD_X_OFS + (UploadScreenData(usPtr + 3) * 8) - 1
                            For x = 0 To fontChar - 1               ' for each column in the font, x= column
                                fontByte = UploadScreenData(fontPtr)
                                For mask = 7 To 0 Step -1  ' for each column in the font 1 byte (8 bits) = 8 pixels
                                    CurrentX = CurrentX + 1
                                    If (fontByte >= 2 ^ mask) Then
                                        '
                                        Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                        '
                                        fontByte = fontByte - (2 ^ mask)
                                    Else
                                        '
                                        Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                    End If
                                Next mask
                                fontPtr = fontPtr + 1
                                'do the next "X" value
                            Next x
                            'Do next "Y" value
                            CurrentY = CurrentY - 1
                        Next i
                        '
                        ' Bump the Font Ptr
                        '
                        usPtr = usPtr + (fontChar * fontY) + 5   ' point to the next command
                        '
                    Case PCDRAWGRAPH
                        ' The graph record is the command byte followed by Num_X_Values samples,
                        ' one per pixel column, and is consumed as Num_X_Values + 1 bytes.
                        Dim frmX, toX, frmY, toY As Short
                        '
                        ' Draw the Stat Test Graph
                        '
                        If (usPtr + Num_X_Values) > UploadScreenBytes - 1 Then Throw New LT51Exception("Error:  Insufficient DRAWGRAPH bytes")
                        ' Samples sit at usPtr + 1 through usPtr + Num_X_Values, and each one is
                        ' joined to the next by a line. The last sample serves only as an end
                        ' point, so i < Num_X_Values keeps reads inside the record.
                        For i = 1 To Num_X_Values
                            If TFTDisplay Then
                                ' The TFT graph uses a fixed left edge of 72 and a top of 64
                                ' rather than GRAPH_X_OFS and GRAPH_Y_OFS.
                                frmX = 72 + (i - 1)
                                ' Screen Y grows downward, so subtracting the sample from
                                ' Num_Y_Values puts larger samples higher. Adding 64 then
                                ' shifts the plot down. For example, Num_Y_Values 100 and sample
                                ' 30 give 70 + 64 = 134.
                                frmY = (Num_Y_Values) - UploadScreenData(usPtr + i)
                                frmY = 64 + frmY
                                If i < Num_X_Values Then
                                    toX = 72 + i
                                    toY = (Num_Y_Values) - UploadScreenData((usPtr + i) + 1)
                                    toY = 64 + toY
                                    '
                                    Call gr.DrawLine(Pens.Black, frmX, frmY, toX, toY)
                                End If
                            Else
                                ' Same mapping on the small layout with GRAPH_X_OFS and
                                ' GRAPH_Y_OFS as the origin, so sample i goes to column
                                ' GRAPH_X_OFS + i - 1.
                                frmX = GRAPH_X_OFS + (i - 1)
                                frmY = (Num_Y_Values) - UploadScreenData(usPtr + i)
                                frmY = GRAPH_Y_OFS + frmY
                                If i < Num_X_Values Then
                                    toX = GRAPH_X_OFS + i
                                    toY = (Num_Y_Values) - UploadScreenData((usPtr + i) + 1)
                                    toY = GRAPH_Y_OFS + toY
                                    '
                                    Call gr.DrawLine(Pens.Black, frmX, frmY, toX, toY)
                                End If
                            End If
                        Next i
                        usPtr = usPtr + Num_X_Values + 1
                        '
                    Case PCDRAWLINE, PCDRAWBLOCK                        ' LINE = 10 bytes, COMMENT = 9 bytes
                        ' TFT records take 11 bytes: command, then X1, Y1, X2 and Y2 as two-byte
                        ' values, a style byte at usPtr + 9 and a colour byte at usPtr + 10. The
                        ' small layout uses 9 bytes with one-byte Y values, style at usPtr + 7 and
                        ' colour at usPtr + 8. A colour byte of 0 draws in white to erase.
                        Dim lineX1, lineY1, lineX2, lineY2 As Short

                        '
                        ' Doing a line, box or Fill
                        '
                        If TFTDisplay Then
                            '
                            lineX1 = LCD_X_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 1)) + myHex(UploadScreenData(usPtr + 2)))
                            ' Each coordinate is two bytes joined as hex text, as for the font Y.
                            ' The LCD offsets are added here, so the comparisons below, including
                            ' the GRAPH_X_OFS and 256 test, work on screen positions.
                            lineY1 = LCD_Y_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 3)) + myHex(UploadScreenData(usPtr + 4)))
                            lineX2 = LCD_X_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 5)) + myHex(UploadScreenData(usPtr + 6)))
                            lineY2 = LCD_Y_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 7)) + myHex(UploadScreenData(usPtr + 8)))
                            '
                            If UploadScreenData(usPtr + 10) = 0 Then
                                ' Fill with white = erase
                                If UploadScreenData(usPtr) = PCDRAWLINE Then
                                    Call gr.DrawLine(Pens.White, lineX1, lineY1, lineX2, lineY2)
                                Else
                                    ' DrawRectangle covers one more pixel to the right and below
                                    ' than FillRectangle of the same size, so using both fills the
                                    ' area through X2 and Y2 inclusive.
                                    Call gr.DrawRectangle(Pens.White, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                    Call gr.FillRectangle(Brushes.White, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                End If
                            Else
                                ' Only vertical and horizontal lines are drawn in black. A record
                                ' whose ends differ in both X and Y is consumed without drawing.
                                If UploadScreenData(usPtr) = PCDRAWLINE Then
                                    '
                                    ' Drawing a line
                                    '
                                    If lineX1 = lineX2 Then
                                        '
                                        ' VERTICAL LINE
                                        '
                                        CurrentX = lineX1
                                        CurrentY = minPt(lineY1, lineY2)            'Point(s) to draw the dot or dash
                                        ' Style 2 draws dots only, with no solid stroke: one pixel
                                        ' every 3 rows strictly between the ends. From Y 10 to 22,
                                        ' dots land at 13, 16 and 19.
                                        If UploadScreenData(usPtr + 9) = 2 Then     'point
                                            Do While CurrentY + 3 < maxPt(lineY1, lineY2)
                                                CurrentY = CurrentY + 3
                                                Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                            Loop
                                        Else
                                            ' Any other style draws a solid line. Style 1 then
                                            ' punches white pixels every 4 rows starting 5 past
                                            ' the top, so a line from 10 to 22 gets gaps at 15 and
                                            ' 19 and appears dashed.
                                            Call gr.DrawLine(Pens.Black, lineX1, lineY1, lineX2, lineY2)
                                            CurrentX = lineX1
                                            CurrentY = minPt(lineY1, lineY2) + 1            'Point(s) to draw the dot or dash
                                            If UploadScreenData(usPtr + 9) = 1 Then     'point
                                                Do While CurrentY + 4 < maxPt(lineY1, lineY2)
                                                    CurrentY = CurrentY + 4
                                                    Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                                Loop
                                            End If
                                        End If
                                    ElseIf lineY1 = lineY2 Then
                                        '
                                        ' HORIZONTAL Line
                                        '
                                        CurrentX = minPt(lineX1, lineX2)
                                        CurrentY = lineY1            'Point(s) to draw the dot or dash
                                        ' Horizontal dotted style, with the same 3-pixel spacing
                                        ' as the vertical case but along X.
                                        If UploadScreenData(usPtr + 9) = 2 Then     'point
                                            Do While CurrentX + 3 < maxPt(lineX1, lineX2)
                                                CurrentX = CurrentX + 3
                                                Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                            Loop
                                        Else
                                            ' Solid horizontal line. Style 1 then breaks it with
                                            ' white pixels every 4 columns, as in the vertical
                                            ' case.
                                            Call gr.DrawLine(Pens.Black, lineX1, lineY1, lineX2, lineY2)
                                            ' A solid horizontal line from GRAPH_X_OFS to 256 is
                                            ' remembered so the Finally can draw it again on top.
                                            ' Only the last such line is kept.
                                            If lineX1 = GRAPH_X_OFS And lineX2 = 256 Then
                                                lastLine = lineY1
                                            End If
                                            CurrentX = minPt(lineX1, lineX2) + 1            'Point(s) to draw the dot or dash
                                            CurrentY = lineY1
                                            If UploadScreenData(usPtr + 9) = 1 Then     'point
                                                Do While CurrentX + 4 < maxPt(lineX1, lineX2)
                                                    CurrentX = CurrentX + 4
                                                    Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                                Loop
                                            End If
                                        End If
                                    End If
                                Else
                                    '
                                    ' Drawing a filled RECTANGLE
                                    '
                                    Call gr.DrawRectangle(Pens.Black, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                    Call gr.FillRectangle(Brushes.Black, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                End If
                            End If
                            '
                            usPtr = usPtr + 10 + 1    ' point to the next command
                        Else
                            '
                            'Non TFT Display
                            '
                            '
                            lineX1 = LCD_X_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 1)) + myHex(UploadScreenData(usPtr + 2)))
                            ' The small layout reads each Y as a single byte, so the later fields
                            ' shift: X2 starts at usPtr + 4 and Y2 is at usPtr + 6.
                            lineY1 = LCD_Y_OFS + UploadScreenData(usPtr + 3)
                            lineX2 = LCD_X_OFS + CUShort("&H" + myHex(UploadScreenData(usPtr + 4)) + myHex(UploadScreenData(usPtr + 5)))
                            lineY2 = LCD_Y_OFS + UploadScreenData(usPtr + 6)
                            '
                            If UploadScreenData(usPtr + 8) = 0 Then
                                ' Fill with white = erase
                                If UploadScreenData(usPtr) = PCDRAWLINE Then
                                    Call gr.DrawLine(Pens.White, lineX1, lineY1, lineX2, lineY2)
                                Else
                                    Call gr.DrawRectangle(Pens.White, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                    Call gr.FillRectangle(Brushes.White, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                End If
                            Else
                                ' Same line, dot, dash and block rules as the TFT branch, with the
                                ' style byte at usPtr + 7.
                                If UploadScreenData(usPtr) = PCDRAWLINE Then
                                    '
                                    ' Drawing a line
                                    '
                                    If lineX1 = lineX2 Then
                                        '
                                        ' VERTICAL LINE
                                        '
                                        CurrentX = lineX1
                                        CurrentY = minPt(lineY1, lineY2)            'Point(s) to draw the dot or dash
                                        If UploadScreenData(usPtr + 7) = 2 Then     'point
                                            Do While CurrentY + 3 < maxPt(lineY1, lineY2)
                                                CurrentY = CurrentY + 3
                                                Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                            Loop
                                        Else
                                            Call gr.DrawLine(Pens.Black, lineX1, lineY1, lineX2, lineY2)
                                            CurrentX = lineX1
                                            CurrentY = minPt(lineY1, lineY2) + 1            'Point(s) to draw the dot or dash
                                            If UploadScreenData(usPtr + 7) = 1 Then     'point
                                                Do While CurrentY + 4 < maxPt(lineY1, lineY2)
                                                    CurrentY = CurrentY + 4
                                                    Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                                Loop
                                            End If
                                        End If
                                    ElseIf lineY1 = lineY2 Then
                                        '
                                        ' HORIZONTAL Line
                                        '
                                        CurrentX = minPt(lineX1, lineX2)
                                        CurrentY = lineY1            'Point(s) to draw the dot or dash
                                        If UploadScreenData(usPtr + 7) = 2 Then     'point
                                            Do While CurrentX + 3 < maxPt(lineX1, lineX2)
                                                CurrentX = CurrentX + 3
                                                Call gr.DrawImageUnscaled(blackPt, CurrentX, CurrentY)
                                            Loop
                                        Else
                                            Call gr.DrawLine(Pens.Black, lineX1, lineY1, lineX2, lineY2)
                                            ' Same lastLine rule as the TFT branch: only a solid
                                            ' line from GRAPH_X_OFS to 256 is remembered, and the
                                            ' latest one wins.
                                            If lineX1 = GRAPH_X_OFS And lineX2 = 256 Then
                                                lastLine = lineY1
                                            End If
                                            CurrentX = minPt(lineX1, lineX2) + 1            'Point(s) to draw the dot or dash
                                            CurrentY = lineY1
                                            If UploadScreenData(usPtr + 7) = 1 Then     'point
                                                Do While CurrentX + 4 < maxPt(lineX1, lineX2)
                                                    CurrentX = CurrentX + 4
                                                    Call gr.DrawImageUnscaled(whitePt, CurrentX, CurrentY)
                                                Loop
                                            End If
                                        End If
                                    End If
                                Else
                                    '
                                    ' Drawing a filled RECTANGLE
                                    '
                                    Call gr.DrawRectangle(Pens.Black, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                    Call gr.FillRectangle(Brushes.Black, lineX1, lineY1, lineX2 - lineX1, lineY2 - lineY1)
                                End If
                            End If
                            '
                            usPtr = usPtr + 8 + 1    ' point to the next command
                        End If
                        '
                        '
                    Case Else
                        ' An unknown command byte ends parsing, because the length of its record,
                        ' and so the position of the next command, can't be known.
                        Throw New LT51Exception("Error:  Unrecognised Data type")
                End Select
                '
            Loop While usPtr <= UploadScreenBytes - 1
        Catch ex As Exception
            ' Clearing the byte count marks the buffer unusable, so a later call before it is
            ' refilled throws at the first length check. Throw rethrows the original exception
            ' unchanged.
            UploadScreenBytes = 0
            Throw
        Finally
            ' This runs after success and after failure, so a partly drawn screen still gets its
            ' frame. The remembered graph line is redrawn so later commands that painted over it
            ' don't hide it.
            If lastLine <> 0 Then
                Call gr.DrawLine(Pens.Black, GRAPH_X_OFS, lastLine, 256, lastLine)
            End If
            If TFTDisplay Then
                ' The frame is redrawn because commands may have painted over its edges. The left
                ' edge line runs to 320, one past the frame's bottom.
                Call gr.DrawRectangle(Pens.Black, 8, 0, 447, 319)
                Call gr.DrawLine(Pens.Black, 8, 0, 8, 320)
                ' On the TFT layout the separator sits 96 right of GRAPH_X_OFS + Num_X_Values.
                Call gr.DrawLine(Pens.Black, GRAPH_X_OFS + Num_X_Values + 96, 0, GRAPH_X_OFS + Num_X_Values + 96, 319)
                Call gr.DrawLine(Pens.Black, 455, 0, 455, 319)
                ' Four dividers split the right panel into bands 64 pixels apart, at LCD_Y_OFS +
                ' 64, 128, 192 and 256, running from the separator to X 455.
                For i = 1 To 4
                    Call gr.DrawLine(Pens.Black, GRAPH_X_OFS + Num_X_Values + 96, LCD_Y_OFS + (64 * i), 455, LCD_Y_OFS + (64 * i))
                Next i
            Else
                Call gr.DrawRectangle(Pens.Black, 0, 0, 319, 239)
                Call gr.DrawLine(Pens.Black, 0, 0, 0, 240)
                ' The separator sits at the graph's right edge, matching the end of the header and
                ' footer bars.
                Call gr.DrawLine(Pens.Black, GRAPH_X_OFS + Num_X_Values, 0, GRAPH_X_OFS + Num_X_Values, 239)
                Call gr.DrawLine(Pens.Black, 319, 0, 319, 239)
                ' Dividers every 48 pixels, at LCD_Y_OFS + 48, 96, 144 and 192, running from the
                ' separator to X 319.
                For i = 1 To 4
                    Call gr.DrawLine(Pens.Black, GRAPH_X_OFS + Num_X_Values, LCD_Y_OFS + (48 * i), 319, LCD_Y_OFS + (48 * i))
                Next i
            End If
            ' Disposed here so both bitmaps are released whether parsing finished or threw.
            Call blackPt.Dispose()
            Call whitePt.Dispose()
        End Try
    End Sub

End Module
