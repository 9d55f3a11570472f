' Builds the shared label and value tables of module Defs and provides two helpers that draw a
' tiny glyph. InitialiseTemplates fills the FreqRes step sizes, then turns each template's
' frequency breakpoints into step counts by dividing by one chosen FreqRes entry.
' InitialiseArraysByMSPRev reads LT51MSPRev, LT51MSPDate and LT51SerialNo, so those must be set
' before it is called. It writes the impedance, source, filter, service and gain labels, several
' ConfigString/ConfigValue slots, and the display sizes and flags. The drawing helpers only read
' their offsets and paint into an existing Graphics surface.
Partial Module Defs


    'ZValue strings

    'SourceValue strings



    Public Sub drawOhmBold(ByRef xofs As Integer, ByRef yofs As Integer, ByVal gr As Graphics)
        ' Draws a 6x6 black ring with a black bar two rows below it, then carves a white vertical
        ' gap at x+5 (rows 6 to 10) and a white 2x2 square inside the ring; everything stays
        ' within about 9x11 pixels of the offset.
        gr.DrawEllipse(Pens.Black, xofs + 2, yofs + 2, 6, 6)
        gr.DrawLine(Pens.Black, xofs + 2, yofs + 9, xofs + 8, yofs + 9)
        gr.DrawLine(Pens.White, xofs + 5, yofs + 10, xofs + 5, yofs + 6)
        gr.DrawRectangle(Pens.White, xofs + 4, yofs + 4, 2, 2)
    End Sub

    ''' <summary>
    ''' Mode 0 draws in black over whatever background is already there; any nonzero mode first
    ''' fills a 9x11 black box and draws the same ring and bar in white, giving an inverted glyph.
    ''' </summary>
    Public Sub drawOhmRegular(ByRef xofs As Integer, ByRef yofs As Integer, ByRef mode As Byte, ByVal gr As Graphics)
        If mode = 0 Then
            gr.DrawEllipse(Pens.Black, xofs + 2, yofs + 2, 6, 6)
            gr.DrawRectangle(Pens.Black, xofs + 2, yofs + 9, 6, 1)
        Else
            gr.FillRectangle(Brushes.Black, xofs, yofs, 9, 11)
            gr.DrawEllipse(Pens.White, xofs + 2, yofs + 2, 6, 6)
            gr.DrawRectangle(Pens.White, xofs + 2, yofs + 9, 6, 1)
        End If
        ' The notch strokes always use the colour opposite to the shape, so they cut the centre
        ' gap at x+5 (rows 6 to 10) and short gaps at x+3 and x+7 (rows 8 to 9).
        If mode = 0 Then
            gr.DrawLine(Pens.White, xofs + 5, yofs + 10, xofs + 5, yofs + 6)
            gr.DrawLine(Pens.White, xofs + 3, yofs + 9, xofs + 3, yofs + 8)
            gr.DrawLine(Pens.White, xofs + 7, yofs + 9, xofs + 7, yofs + 8)
        Else
            gr.DrawLine(Pens.Black, xofs + 5, yofs + 10, xofs + 5, yofs + 6)
            gr.DrawLine(Pens.Black, xofs + 3, yofs + 9, xofs + 3, yofs + 8)
            gr.DrawLine(Pens.Black, xofs + 7, yofs + 9, xofs + 7, yofs + 8)
        End If
    End Sub

    Public Sub InitialiseTemplates()

        ' Entry 0 stands apart; entries 1 to 10 halve from 10000, so FreqRes(3)=2500,
        ' FreqRes(4)=1250 and FreqRes(6)=312.5.
        FreqRes(0) = 130000
        FreqRes(1) = 10000
        FreqRes(2) = 10000 / 2 ^ 1
        FreqRes(3) = 10000 / 2 ^ 2
        FreqRes(4) = 10000 / 2 ^ 3
        FreqRes(5) = 10000 / 2 ^ 4
        FreqRes(6) = 10000 / 2 ^ 5
        FreqRes(7) = 10000 / 2 ^ 6
        FreqRes(8) = 10000 / 2 ^ 7
        FreqRes(9) = 10000 / 2 ^ 8
        FreqRes(10) = 10000 / 2 ^ 9



        ' Each template holds eight breakpoints, starting at 0, expressed as frequency divided by
        ' a FreqRes step; here 2200000/10000 gives 220.
        templateADSL2PLUSFreq(0) = 0
        templateADSL2PLUSFreq(1) = 80000 / FreqRes(1)
        templateADSL2PLUSFreq(2) = 200000 / FreqRes(1)
        templateADSL2PLUSFreq(3) = 300000 / FreqRes(1)
        templateADSL2PLUSFreq(4) = 400000 / FreqRes(1)
        templateADSL2PLUSFreq(5) = 600000 / FreqRes(1)
        templateADSL2PLUSFreq(6) = 1000000 / FreqRes(1)
        templateADSL2PLUSFreq(7) = 2200000 / FreqRes(1)

        ' The ADSL2 and ADSL tables use identical breakpoints.
        templateADSL2Freq(0) = 0
        templateADSL2Freq(1) = 40000 / FreqRes(1)
        templateADSL2Freq(2) = 100000 / FreqRes(1)
        templateADSL2Freq(3) = 150000 / FreqRes(1)
        templateADSL2Freq(4) = 200000 / FreqRes(1)
        templateADSL2Freq(5) = 300000 / FreqRes(1)
        templateADSL2Freq(6) = 500000 / FreqRes(1)
        templateADSL2Freq(7) = 1100000 / FreqRes(1)

        templateADSLFreq(0) = 0
        templateADSLFreq(1) = 40000 / FreqRes(1)
        templateADSLFreq(2) = 100000 / FreqRes(1)
        templateADSLFreq(3) = 150000 / FreqRes(1)
        templateADSLFreq(4) = 200000 / FreqRes(1)
        templateADSLFreq(5) = 300000 / FreqRes(1)
        templateADSLFreq(6) = 500000 / FreqRes(1)
        templateADSLFreq(7) = 1100000 / FreqRes(1)

        ' Each G.Lite breakpoint is half the matching ADSL one, e.g. 550000/10000 gives 55.
        templateADSLLiteFreq(0) = 0
        templateADSLLiteFreq(1) = 20000 / FreqRes(1)
        templateADSLLiteFreq(2) = 50000 / FreqRes(1)
        templateADSLLiteFreq(3) = 75000 / FreqRes(1)
        templateADSLLiteFreq(4) = 100000 / FreqRes(1)
        templateADSLLiteFreq(5) = 150000 / FreqRes(1)
        templateADSLLiteFreq(6) = 250000 / FreqRes(1)
        templateADSLLiteFreq(7) = 550000 / FreqRes(1)

        ' HDSL uses the finer 1250 step, so 292000/1250 is 233.6 before any conversion to the
        ' array's element type.
        templateHDSLFreq(0) = 0
        templateHDSLFreq(1) = 10000 / FreqRes(4)
        templateHDSLFreq(2) = 20000 / FreqRes(4)
        templateHDSLFreq(3) = 40000 / FreqRes(4)
        templateHDSLFreq(4) = 100000 / FreqRes(4)
        templateHDSLFreq(5) = 150000 / FreqRes(4)
        templateHDSLFreq(6) = 200000 / FreqRes(4)
        templateHDSLFreq(7) = 292000 / FreqRes(4)

        ' ISDN uses the 312.5 step: 50000/312.5 gives 160.
        templateISDNFreq(0) = 0
        templateISDNFreq(1) = 2000 / FreqRes(6)
        templateISDNFreq(2) = 3000 / FreqRes(6)
        templateISDNFreq(3) = 5000 / FreqRes(6)
        templateISDNFreq(4) = 10000 / FreqRes(6)
        templateISDNFreq(5) = 30000 / FreqRes(6)
        templateISDNFreq(6) = 40000 / FreqRes(6)
        templateISDNFreq(7) = 50000 / FreqRes(6)

        ' SHDSL uses the 2500 step: 480000/2500 gives 192.
        templateSHDSLFreq(0) = 0
        templateSHDSLFreq(1) = 40000 / FreqRes(3)
        templateSHDSLFreq(2) = 50000 / FreqRes(3)
        templateSHDSLFreq(3) = 80000 / FreqRes(3)
        templateSHDSLFreq(4) = 100000 / FreqRes(3)
        templateSHDSLFreq(5) = 160000 / FreqRes(3)
        templateSHDSLFreq(6) = 270000 / FreqRes(3)
        templateSHDSLFreq(7) = 480000 / FreqRes(3)

    End Sub


    Public Sub InitialiseArraysByMSPRev()

        ' Defaults that the revision branches below may partly overwrite; any slot a branch leaves
        ' alone keeps these values.
        ZStrings(0) = "100"
        ZStrings(1) = "135"
        ZStrings(2) = "600"
        ZStrings(3) = "600"

        SourceStrings(0) = "OFF"
        SourceStrings(1) = "SINE"
        If Val(Left(LT51MSPRev, 1)) >= 7 Then
            SourceStrings(1) = "SINE"
        End If

        ' Each impedance slot pairs a label with a constant; the revision branches below may later
        ' replace a value with 0, a small number or another constant.
        ConfigString(3) = "Z50"
        ConfigValue(3) = Z50

        ConfigString(4) = "Z75"
        ConfigValue(4) = Z75

        ConfigString(5) = "Z600"
        ConfigValue(5) = Z600

        ConfigString(108) = "Z125"
        ConfigValue(108) = Z125

        ConfigString(109) = "Z150"
        ConfigValue(109) = Z150

        ConfigString(114) = "Z965"
        ConfigValue(114) = Z965

        ConfigString(99) = "ZTN12"
        ConfigValue(99) = ZTN12

        ConfigString(100) = "Z900"
        ConfigValue(100) = Z900

        ConfigString(124) = "Z100"
        ConfigValue(124) = Z100

        ConfigString(126) = "Z135"
        ConfigValue(126) = Z135


        ' The revision string is read by position: character 1 is the major digit and character 3
        ' the minor digit. For example, "2.3" selects 50/75/TN12, sets ConfigValue(99)=2 and adds
        ' the G227TEL source. A string shorter than three characters matches no minor branch and
        ' keeps the defaults.
        If (Mid(LT51MSPRev, 1, 1) = "1" Or Mid(LT51MSPRev, 1, 1) = "2") Then
            If (Mid(LT51MSPRev, 3, 1) = "0") Then
                ZStrings(0) = "50"
                ZStrings(1) = "75"
                ZStrings(2) = "125"
                ConfigValue(108) = Z150
            ElseIf (Mid(LT51MSPRev, 3, 1) = "1") Then
                ZStrings(0) = "50"
                ZStrings(1) = "75"
                ZStrings(2) = "150"
            ElseIf (Mid(LT51MSPRev, 3, 1) = "2") Then
                ZStrings(0) = "75"
                ZStrings(1) = "125"
                ZStrings(2) = "150"
                ConfigValue(4) = 0
            ElseIf (Mid(LT51MSPRev, 3, 1) = "3") Then
                ZStrings(0) = "50"
                ZStrings(1) = "75"
                ZStrings(2) = "TN12"
                ConfigValue(99) = 2
                SourceStrings(2) = "G227TEL"
            ElseIf (Mid(LT51MSPRev, 3, 1) = "4") Then
                ZStrings(0) = "50"
                ZStrings(1) = "75"
                ZStrings(2) = "965"
            ElseIf (Mid(LT51MSPRev, 3, 1) = "5") Then
                ZStrings(0) = "75"
                ZStrings(1) = "135"
                ZStrings(2) = "900"
                ConfigValue(100) = 2
                ConfigValue(4) = 0
            End If
            ' Applies to every major 1 or 2 revision, whatever its minor digit.
            ConfigValue(5) = 3
        ElseIf (Mid(LT51MSPRev, 1, 3) = "3.2" Or Mid(LT51MSPRev, 1, 3) = "5.2") Then
            ZStrings(0) = "TN12"
            ZStrings(1) = "900"
            SourceStrings(2) = "G227TEL"
            SourceStrings(3) = "MTF4KHZ"
        ElseIf (Mid(LT51MSPRev, 3, 1) = "1" Or Mid(LT51MSPRev, 3, 1) = "2") Then
            ZStrings(0) = "50"
            ZStrings(1) = "75"
        ElseIf (Mid(LT51MSPRev, 3, 1) = "3" Or Mid(LT51MSPRev, 3, 1) = "4") Then
            ZStrings(0) = "75"
            ConfigValue(4) = 0
        ElseIf (Mid(LT51MSPRev, 3, 1) = "5") Then
            ZStrings(0) = "75"
            ZStrings(1) = "150"
            ConfigValue(4) = 0
            ConfigValue(109) = Z125
        ElseIf (Mid(LT51MSPRev, 3, 1) = "6") Then
            ZStrings(0) = "135"
            ZStrings(1) = "900"
            ConfigValue(126) = 0
        ElseIf (Mid(LT51MSPRev, 3, 1) = "7") Then
            ZStrings(0) = "TN12"
            ZStrings(1) = "75"
            SourceStrings(2) = "G227TEL"
            SourceStrings(3) = "MTF4KHZ"
        ElseIf (Mid(LT51MSPRev, 3, 1) = "8") Then
            ZStrings(0) = "75"
            ZStrings(1) = "125"
            ConfigValue(4) = 0
        End If

        If (LT51MSPRev = "3.4") Then
            NumConfigs = 50
        Else
            NumConfigs = 50
        End If

        ' Val returns 0 for an empty or non-numeric first character, so such a revision counts as
        ' major <= 2 and gets &H26.
        If (Val(Left(LT51MSPRev, 1)) <= 2 Or Val(Left(LT51MSPRev, 1)) >= 7 Or Mid(LT51MSPRev, 1, 3) = "5.1" Or Mid(LT51MSPRev, 1, 3) = "5.5") Then
            TDRValue = &H26
        Else
            TDRValue = &H22
        End If
        ConfigValue(31) = TDRValue

        ' The last two characters of the date act as a number with thresholds 19, 18 and 20. For
        ' example, "..19" gives MAGZ &H33, 240 X values and AFC off, while "..21" gives &H37, 240
        ' and AFC on.
        If (Val(Right(LT51MSPDate, 2)) > 19) Then
            MAGZValue = &H37
        Else
            MAGZValue = &H33
        End If

        ' The slot holds the sum of the date-chosen base and DMMMODE.
        ConfigValue(125) = MAGZValue + DMMMODE  'FLP_MAZEN

        If (Val(Right(LT51MSPDate, 2)) > 18) Then
            Num_X_Values = 240
        Else
            Num_X_Values = 232
        End If

        If (Val(Right(LT51MSPDate, 2)) > 20) Then
            AFCEnabled = True
        Else
            AFCEnabled = False
        End If


        ' A TFT display, with 200 rows instead of 160, is chosen for one specific serial number or
        ' any major '2' revision.
        If LT51SerialNo = "A51T1046" Or Left(LT51MSPRev, 1) = "2" Then
            TFTDisplay = True
            Num_Y_Values = 200
        Else
            TFTDisplay = False
            Num_Y_Values = 160
        End If


        FilterStrings(0) = "NO FIL"
        FilterStrings(1) = "PSOPH"
        ' The 240-column layout gives Graph_Space 512, GraphID_Ofs RESULT_OFS+480 and DSPValue_Ofs
        ' RESULT_OFS+496. The 232-column layout gives 480, RESULT_OFS+464 and RESULT_OFS+478. Only
        ' the 232 case fills filter labels 6 to 8.
        If (Num_X_Values = 240) Then
            MenuWidth = 56
            Graph_Space = 512
            GraphID_Ofs = RESULT_OFS + Graph_Space - 32
            DSPValue_Ofs = RESULT_OFS + Graph_Space - 16
            FilterStrings(2) = "25 Hz"
            FilterStrings(3) = "1.74 kHz"
            FilterStrings(4) = "3.1 kHz"
            FilterStrings(5) = "CENTRED"
        Else
            MenuWidth = 64
            Graph_Space = 480
            GraphID_Ofs = RESULT_OFS + Graph_Space - 16
            DSPValue_Ofs = RESULT_OFS + Graph_Space - 2
            FilterStrings(2) = "C-MSG"
            FilterStrings(3) = "3k LPF"
            FilterStrings(4) = "15k LPF"
            FilterStrings(5) = "ADSL G2"
            FilterStrings(6) = "ADSL G"
            FilterStrings(7) = "HDSL F"
            FilterStrings(8) = "ISDN E"
        End If

        ServiceStrings(0) = "ADSL2+/A"
        ServiceStrings(1) = "ADSL2+/I"
        ServiceStrings(2) = "ADSL2/A"
        ServiceStrings(3) = "ADSL2/I"
        ServiceStrings(4) = "ADSL2/L"
        ServiceStrings(5) = "ADSL/A"
        ServiceStrings(6) = "G.Lite"

        'get the filters right
        ConfigString(83) = "NOFILTER"
        ' Filter slots run from 83 to 91; LPF15K sits at 84, ahead of PSOPH, CMSG and LPF3K.
        ConfigValue(83) = NOFILTER
        ConfigString(85) = "PSOPH"
        ConfigValue(85) = PSOPH
        ConfigString(86) = "CMSG"
        ConfigValue(86) = CMSG
        ConfigString(87) = "LPF3K"
        ConfigValue(87) = LPF3K
        ConfigString(84) = "LPF15K"
        ConfigValue(84) = LPF15K

        ConfigString(88) = "ADSLG2"
        ConfigValue(88) = ADSLG2
        ConfigString(89) = "ADSLG"
        ConfigValue(89) = ADSLG
        ConfigString(90) = "HDSLF"
        ConfigValue(90) = HDSLF
        ConfigString(91) = "ISDNE"
        ConfigValue(91) = ISDNE

        'need to delay this until after we have the REV string
        If LT51MSPRev = "3.2" Or _
           LT51MSPRev = "3.3" Then

            ' "3.2" and "3.3" are tested before the generic major '3' branch, so they get only
            ' five gain steps (values 0 to 4) in 12 dB spacing.
            ConfigString(60) = "+30DB"
            ConfigValue(60) = 0
            ConfigString(61) = "+18DB"
            ConfigValue(61) = 1
            ConfigString(62) = "+6DB"
            ConfigValue(62) = 2
            ConfigString(63) = "-6DB"
            ConfigValue(63) = 3
            ' The gain steps fill config slots 60 to 64 here and, in the other branches, continue up
            ' to 67.
            ConfigString(64) = "-18DB"
            ConfigValue(64) = 4

        ElseIf Left(LT51MSPRev, 1) = "3" Or Left(LT51MSPRev, 1) = "4" Then
            ' Other major 3 and 4 revisions get eight 12 dB steps, from +30 to -54 dB, in slots 60
            ' to 67 with values 0 to 7.
            ConfigString(60) = "+30DB"
            ConfigValue(60) = 0
            ConfigString(61) = "+18DB"
            ConfigValue(61) = 1
            ConfigString(62) = "+6DB"
            ConfigValue(62) = 2
            ConfigString(63) = "-6DB"
            ConfigValue(63) = 3
            ConfigString(64) = "-18DB"
            ConfigValue(64) = 4
            ConfigString(65) = "-30DB"
            ConfigValue(65) = 5
            ConfigString(66) = "-42DB"
            ConfigValue(66) = 6
            ConfigString(67) = "-54DB"
            ConfigValue(67) = 7
        Else
            ' All other revisions use seven 10 dB steps, from +30 to -30 dB, in slots 60 to 66
            ' with values 0 to 6.
            ConfigString(60) = "+30DB"
            ConfigValue(60) = 0
            ConfigString(61) = "+20DB"
            ConfigValue(61) = 1
            ConfigString(62) = "+10DB"
            ConfigValue(62) = 2
            ConfigString(63) = "0DB"
            ConfigValue(63) = 3
            ConfigString(64) = "-10DB"
            ConfigValue(64) = 4
            ConfigString(65) = "-20DB"
            ConfigValue(65) = 5
            ConfigString(66) = "-30DB"
            ConfigValue(66) = 6

        End If

    End Sub


End Module
