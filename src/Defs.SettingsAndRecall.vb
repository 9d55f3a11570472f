' Builds the lookup tables that pair setting and option names with ConfigData slot numbers and
' stored values, and turns a measurement mode into a test title or a y-axis unit label. The three
' Tx routines each send one six-byte command over obj.SerialPortUSB. Each one opens the port,
' restarts obj.tmrComms, clears the input buffer and sets ReceivedBytesThreshold to the expected
' reply size. It then writes TxData and pumps events until A51Responds or TimerExpired becomes
' true. TxData, A51Responds, TimerExpired and PCSYNCok are module-level state shared by all three,
' so exchanges must not overlap, and every path closes the port in Finally.
Option Strict Off
Option Explicit On

Partial Module Defs

    ''' <summary>
    ''' Each setting-name entry is followed by its option entries. The name's value matches the
    ''' ConfigData slot the code reads for it (MEAS 0, OHMS &amp;HF, DISTORTION &amp;H1F), and
    ''' each option's value is what that slot holds. Some values come from named constants, so
    ''' changing one of those constants changes the entries that use it.
    ''' </summary>
    Sub InitialiseConfigArrays()

        ' TDRValue and MAGZValue are assigned at run time rather than declared as constants, so
        ' getYAXISUnits and FindTestString only recognise the TDR and MAGZ modes after this
        ' routine has run.
        TDRValue = &H26
        MAGZValue = &H37

        ' Each display-string index matches the option value of the corresponding entry further
        ' down: RTX is 0 and TX-RX is 1 here and in the INTERFACE options, ONHOOK 0 and OFFHOOK 1
        ' under HOOK, and AB 0, AG 1, BG 2 under TERMINALS.
        LTypeStrings(0) = "RTX"
        LTypeStrings(1) = "TX-RX"

        HookStrings(0) = "On-Hook"
        HookStrings(1) = "Off-Hook"

        TerminalStrings(0) = "b-a"
        TerminalStrings(1) = "a-g"
        TerminalStrings(2) = "b-g"

        ' Six gauge labels at indices 0 to 5, the last of which is the Custom choice.
        GaugeStrings(0) = "19 / 0.9"
        GaugeStrings(1) = "22 / 0.63"
        GaugeStrings(2) = "24 / 0.5"
        GaugeStrings(3) = "26 / 0.4"
        GaugeStrings(4) = "28 / 0.32"
        GaugeStrings(5) = "Custom"

        ' Indices have gaps (3 to 5, 49 to 58, 83 to 91, 99, 100, 108, 109, 114, 124 and 126 are
        ' never set here), so any code walking ConfigString must tolerate unset entries.
        ConfigString(1) = "ZRTX"
        ConfigValue(1) = &H6
        ConfigString(2) = "ZTX"
        ConfigValue(2) = &H7

        ' A setting name carries the ConfigData slot number, here 9, and the option entries after
        ' it carry the values that slot may hold: 0 for RTX, 1 for TX-RX.
        ConfigString(6) = "INTERFACE"
        ConfigValue(6) = 9
        ConfigString(7) = "RTX"
        ConfigValue(7) = 0
        ConfigString(8) = "TX-RX"
        ConfigValue(8) = 1

        ConfigString(9) = "TXSOURCE"
        ConfigValue(9) = &HA
        ConfigString(10) = "OFF"
        ConfigValue(10) = 0
        ConfigString(11) = "ON"
        ConfigValue(11) = 1
        ConfigString(12) = "SWEEPING"
        ConfigValue(12) = 5
        ' INPUT starts a new group inside the run of entries, pointing at slot &H8 with TERM 1 and
        ' HIZ 0, so grouping depends only on array position.
        ConfigString(13) = "INPUT"
        ConfigValue(13) = &H8
        ConfigString(14) = "TERM"
        ConfigValue(14) = 1
        ConfigString(15) = "HIZ"
        ConfigValue(15) = 0

        ConfigString(16) = "HOOK"
        ConfigValue(16) = &HB
        ConfigString(17) = "ONHOOK"
        ConfigValue(17) = 0
        ConfigString(18) = "OFFHOOK"
        ConfigValue(18) = 1

        ConfigString(19) = "AUTORANGE"
        ConfigValue(19) = &H11
        ConfigString(20) = "LVLONLY"
        ConfigValue(20) = 1
        ConfigString(21) = "LVLBW"
        ConfigValue(21) = 2
        ConfigString(22) = "TERMINALS"
        ConfigValue(22) = 2
        ConfigString(23) = "AB"
        ConfigValue(23) = &H0
        ConfigString(24) = "AG"
        ConfigValue(24) = 1
        ConfigString(25) = "BG"
        ConfigValue(25) = 2
        ' MEAS has value 0, the slot holding the measurement mode; the entries after it are mode
        ' codes, several taken from named constants such as PSD and SELOSS.
        ConfigString(26) = "MEAS"
        ConfigValue(26) = 0

        ConfigString(27) = "LEVSPCTM"
        ConfigValue(27) = &H20
        ConfigString(28) = "RLOSS"
        ConfigValue(28) = &H34
        ConfigString(29) = "PSD"
        ConfigValue(29) = PSD
        ConfigString(30) = "LCL"
        ConfigValue(30) = &H38
        ConfigString(31) = "TDR"
        ConfigValue(31) = &H26
        ConfigString(32) = "LOADCOILS"
        ConfigValue(32) = &H35
        ConfigString(33) = "NEXT"
        ConfigValue(33) = 48
        ConfigString(34) = "FEXT"
        ConfigValue(34) = 49
        ConfigString(35) = "ILOSS"
        ConfigValue(35) = &H32
        ConfigString(36) = "OSB"
        ConfigValue(36) = &H28
        ConfigString(37) = "RMSFREQ"
        ConfigValue(37) = &H60
        ConfigString(38) = "VOLTAGE"
        ConfigValue(38) = &H41
        ConfigString(39) = "RESISTANCE"
        ConfigValue(39) = &H42
        ConfigString(40) = "IMPEDANCE"
        ConfigValue(40) = &H47

        ConfigString(41) = "GAUGE"
        ConfigValue(41) = &HE
        ConfigString(42) = "AC"
        ConfigValue(42) = 1
        ConfigString(43) = "DC"
        ConfigValue(43) = 0
        ConfigString(44) = "OHMS"
        ConfigValue(44) = &HF
        ConfigString(45) = "DCR"
        ConfigValue(45) = 1
        ConfigString(46) = "LEAKAGE"
        ConfigValue(46) = 0
        ConfigString(47) = "BW"
        ConfigValue(47) = 4

        ' RXRANGE options step down 10 dB per stored value, from +30DB stored as 0 to -30DB stored
        ' as 6, with -54DB as 7; for example -10DB is stored as 4.
        ConfigString(59) = "RXRANGE"
        ConfigValue(59) = 3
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
        ConfigString(67) = "-54DB"
        ConfigValue(67) = 7
        ConfigString(68) = "AVERAGING"
        ConfigValue(68) = &H1C
        ConfigString(69) = "AUTOOFF"
        ConfigValue(69) = 48
        ConfigString(70) = "VERTZOOM"
        ConfigValue(70) = &H13
        ConfigString(71) = "VERTOFS"
        ConfigValue(71) = VERTOFS
        ConfigString(72) = "HORIZZOOM"
        ConfigValue(72) = HORIZZOOM
        ConfigString(73) = "HORIZOFS"
        ConfigValue(73) = HORIZOFS
        ConfigString(74) = "TDRRANGE"
        ConfigValue(74) = &H17
        ConfigString(75) = "TDRWIDTH"
        ConfigValue(75) = TDRWIDTH
        ConfigString(76) = "MKR"
        ConfigValue(76) = 12
        ConfigString(77) = "DISTORTION"
        ConfigValue(77) = &H1F
        ConfigString(78) = "RFL"
        ConfigValue(78) = 2
        ConfigString(79) = "LOOP"
        ConfigValue(79) = 1
        ConfigString(80) = "IPNOISETHRES"
        ConfigValue(80) = IPNOISETHRES
        ConfigString(81) = "LOOP"
        ConfigValue(81) = 2
        ConfigString(82) = "FILTER"
        ConfigValue(82) = 13
        ConfigString(92) = "SNR"
        ConfigValue(92) = 2
        ConfigString(93) = "THD"
        ConfigValue(93) = 1
        ConfigString(94) = "SINAD"
        ConfigValue(94) = 3
        ConfigString(95) = "SFDR"
        ConfigValue(95) = 4
        ConfigString(96) = "AVGON"
        ConfigValue(96) = 1
        ConfigString(97) = "PKHOLDON"
        ConfigValue(97) = 2
        ConfigString(98) = "INSULATION"
        ConfigValue(98) = 0
        ConfigString(101) = "SINE"
        ConfigValue(101) = 1
        ConfigString(102) = "G227TEL"
        ConfigValue(102) = &H2
        ConfigString(103) = "RESBW"
        ConfigValue(103) = &H25
        ConfigString(104) = "FLATTOP"
        ConfigValue(104) = 0
        ConfigString(105) = "HANNING"
        ConfigValue(105) = 1
        ConfigString(106) = "KAISER3"
        ConfigValue(106) = 2
        ConfigString(107) = "HARRIS"
        ConfigValue(107) = 3
        ConfigString(110) = "IPNOISE"
        ConfigValue(110) = &H23
        ' SPAN is written out of index order, but only its index 48 decides where it sits among
        ' the entries, not where the statement appears.
        ConfigString(48) = "SPAN"
        ConfigValue(48) = 4
        ConfigString(111) = "RBWFILTER"
        ConfigValue(111) = 9
        ConfigString(112) = "NUMOFAVGS"
        ConfigValue(112) = &H20
        ConfigString(113) = "MTF4KHZ"
        ConfigValue(113) = 3
        ConfigString(115) = "RINGER"
        ConfigValue(115) = &H2B
        ConfigString(116) = "RECINTERVAL"
        ConfigValue(116) = &H24
        ConfigString(117) = "RECORDERMODE"
        ConfigValue(117) = &H2D
        ConfigString(118) = "RECRUNNING"
        ConfigValue(118) = &H2E

        ConfigString(119) = "CALVDC"
        ConfigValue(119) = &H27
        ConfigString(120) = "IPHASE"
        ConfigValue(120) = &H2
        ConfigString(121) = "QPHASE"
        ConfigValue(121) = &H3
        ConfigString(122) = "SELOSS"
        ConfigValue(122) = SELOSS

        ConfigString(123) = "BITRATE"
        ConfigValue(123) = &H33
        ConfigString(125) = "MAGZ"
        ' MAGZ is stored as MAGZValue plus the DMMMODE bit, so the same mode is written with the
        ' extra bit set. Readers mask bits off before comparing, as getYAXISUnits and
        ' FindTestString do.
        ConfigValue(125) = MAGZValue + DMMMODE

        ConfigString(127) = "BW25HZ"
        ConfigValue(127) = &H2
        ConfigString(128) = "BW1K74HZ"
        ConfigValue(128) = &H3
        ConfigString(129) = "BW3K1HZ"
        ConfigValue(129) = &H4
        ConfigString(130) = "BWZOOM"
        ConfigValue(130) = &H5

    End Sub

    ''' <summary>
    ''' Reads the current mode from ConfigData(MEASMODE) with bit 7 dropped, then lets Select Case
    ''' True take the first case that holds, top to bottom. Order therefore decides ties, for
    ''' example TDR gets " V" before the dB test is reached.
    ''' </summary>
    Function getYAXISUnits() As String

        Dim B_Type As Byte

        B_Type = ConfigData(MEASMODE) And &H7F

        Select Case True
            Case B_Type = DMM_VOLTAGE
                getYAXISUnits = " VDC"
            Case B_Type = TDRValue
                getYAXISUnits = " V"
            ' Masking with &HBF also clears bit 6, so a stored &H37 and &H77 both match MAGZValue
            ' (&H37) and give kOhms.
            Case B_Type = DMM_RESISTANCE Or (B_Type And &HBF) = MAGZValue
                getYAXISUnits = " kOhms"
            Case B_Type = PSD
                getYAXISUnits = " dHz"
            Case B_Type And &HC Or B_Type = NEXTALK Or B_Type = FEXTALK Or B_Type = ILOSS
                getYAXISUnits = " dB"
            ' When no earlier case holds, ConfigData(36) values 1 to 4 pick " dB10+" through "
            ' dB40+"; otherwise the result falls to " dBm".
            Case TFTDisplay And ConfigData(36)
                Select Case ConfigData(36)
                    Case 1 : getYAXISUnits = " dB10+"
                    Case 2
                        getYAXISUnits = " dB20+"
                    Case 3
                        getYAXISUnits = " dB30+"
                    Case 4
                        getYAXISUnits = " dB40+"
                End Select
            Case Else
                getYAXISUnits = " dBm"
        End Select

    End Function

    'Purpose    : To find out the test name based on the MeasMode
    Function FindTestString(LT51Mode As Byte) As String

        ' When the DSPMODE bit is present, the top two bits are cleared; otherwise only bit 7 is.
        ' For example, masking with &H3F turns &H77 into &H37, which then matches the MAGZValue
        ' case.
        If (LT51Mode And DSPMODE) Then
            LT51Mode = LT51Mode And &H3F
        Else
            LT51Mode = LT51Mode And &H7F
        End If

        Select Case LT51Mode

            Case TRACETONE
                FindTestString = "Tracing Tone"
            Case IPNOISE
                FindTestString = "Impulse Noise"
            Case LEVSPCTM
                ' The level-spectrum mode has two titles; a non-zero ConfigData(DISTORTION)
                ' selects "Distortion".
                If ConfigData(DISTORTION) Then
                    FindTestString = "Distortion"
                Else
                    FindTestString = "Level Noise"
                End If
            Case RLOSS
                FindTestString = "Return Loss"
            Case ILOSS
                FindTestString = "DE Loss"
            Case PSD
                FindTestString = "PSD Noise"
            Case LOADCOILS
                FindTestString = "Load Coils"
            Case LCL
                FindTestString = "LCL Balance"
            Case OSB
                FindTestString = "OS Balance"
            Case NEXTALK
                FindTestString = "NEXT Loss"
            Case FEXTALK
                FindTestString = "FE X-Talk"
            Case SELOSS
                FindTestString = "SE Loss"
            Case MAGZValue
                ' The third character of LT51MSPRev chooses the title; a string shorter than three
                ' characters gives an empty Mid$ result and so "Impedance".
                If Mid$(LT51MSPRev, 3, 1) = "0" Then
                    FindTestString = "DSL Bit-Rate"
                Else
                    FindTestString = "Impedance"
                End If

            Case DMM_VOLTAGE
                FindTestString = "DC/AC Voltage"
            Case DMM_RESISTANCE
                ' ConfigData(OHMS) values 0, 1 and 2 line up with the INSULATION, LOOP and RFL
                ' option values in the config table; any other value gives the generic
                ' "Resistance".
                Select Case ConfigData(OHMS)
                    Case 0
                        FindTestString = "Insulation"
                    Case 1
                        FindTestString = "Loop Ohms"
                    Case 2
                        FindTestString = "RFL"
                    Case Else
                        FindTestString = "Resistance"
                End Select
            Case DMM_IMPEDANCE
                FindTestString = "AC Impedance"
            Case TDRValue
                FindTestString = "TDR"
            Case DSLOSS
                FindTestString = "DSLAM Loss"
            ' Unrecognised modes return an empty string, which callers can test to skip labelling.
            Case Else
                FindTestString = ""
        End Select

    End Function

    ''' <summary>
    ''' Returns the larger of two shorts; on a tie pt2 is returned, which is the same value.
    ''' </summary>
    Function maxPt(pt1 As Short, pt2 As Short) As Short

        If pt1 > pt2 Then maxPt = pt1 Else maxPt = pt2

    End Function

    ''' <summary>
    ''' Returns the smaller of two shorts; on a tie pt1 is returned.
    ''' </summary>
    Function minPt(pt1 As Short, pt2 As Short) As Short

        If pt1 > pt2 Then minPt = pt2 Else minPt = pt1

    End Function

    ''' <summary>
    ''' Asks the device to send back the saved result stored at SavedTestListPage(Selectedtest);
    ''' this routine only waits for the reply to arrive. If openCOMPort returns False, nothing is
    ''' sent and the routine returns quietly with PCSYNCok unchanged.
    ''' </summary>
    Sub TxPCRECALLRESULTCMD(ByVal obj As Object, ByRef Selectedtest As Byte)

        '*************************************************
        'purpose    : To send the PC Command 
        'where      : Used in
        'created    : 16-04-2008
        'inputs     : obj as object
        '           : Selectedtest
        'outputs    : 
        '*************************************************

        Try
            If openCOMPort(obj) Then
                A51Responds = False
                ' The timer is disabled before the flag is cleared and the timer re-enabled, so a
                ' tick from an earlier exchange cannot end this one. The 5 * 400 interval gives a
                ' 2000 ms timeout counted from here.
                obj.tmrComms.Enabled = False
                TimerExpired = False
                obj.tmrComms.Interval = 5 * 400
                obj.tmrComms.Enabled = True

                ' Stale bytes are dropped so that ReceivedBytesThreshold counts only bytes
                ' belonging to this reply.
                obj.SerialPortUSB.DiscardInBuffer()

                ' The DMMMODE bit of the saved mode picks both the reply size the port waits for
                ' and the flag sent in byte 5.
                If SavedTestListMeasMode(Selectedtest) And DMMMODE Then
                    obj.SerialPortUSB.ReceivedBytesThreshold = 96
                    TxData(5) = 0
                Else
                    ' The non-DMM reply is expected to be RESULT_OFS bytes of header plus
                    ' Graph_Space bytes of graph data.
                    obj.SerialPortUSB.ReceivedBytesThreshold = RESULT_OFS + Graph_Space
                    TxData(5) = 1
                End If

                ' Frame layout: byte 0 is always 0, byte 1 the command, bytes 2 and 3 unused here,
                ' byte 4 the saved page and byte 5 the flag chosen above; exactly six bytes are
                ' written.
                TxData(0) = 0
                TxData(1) = RECALLRESULTCMD
                TxData(2) = 0
                TxData(3) = 0
                TxData(4) = SavedTestListPage(Selectedtest)
                obj.SerialPortUSB.Write(TxData, 0, 6)

                ' Busy-waits without sleeping; Application.DoEvents lets the timer tick and the
                ' serial receive handler run so they can set TimerExpired or A51Responds.
                While True

                    Application.DoEvents()
                    If A51Responds Then
                        PCSYNCok = True
                        Exit Sub
                    End If

                    If TimerExpired Then Exit While

                End While

                ' Reached only after the timer expires with no reply, so a timeout surfaces as an
                ' exception rather than a return value.
                Throw New LT51Exception("Error:  Cannot find LT51, no response")

            End If
        Catch e As Exception
            ' Every failure, including the timeout thrown above, clears PCSYNCok and is rethrown
            ' unchanged, and Finally closes the port even after the successful Exit Sub.
            PCSYNCok = False
            Throw
        Finally
            obj.SerialPortUSB.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Requests a list of saved entries, with list naming which one in byte 2. The expected reply
    ''' is 221 bytes for RECORDERLIST and 310 bytes for any other list, and it uses the same timeout
    ''' and wait loop as the result recall.
    ''' </summary>
    Sub TxPCRECALLSAVELISTCMD(ByVal obj As Object, ByRef list As Byte)
        Try
            '*************************************************
            'purpose    : To send the PC Command 
            'where      : Used in
            'created    : 16-04-2008
            'inputs     : obj as object
            'outputs    : 
            '*************************************************

            If openCOMPort(obj) Then
                A51Responds = False
                obj.tmrComms.Enabled = False
                TimerExpired = False
                obj.tmrComms.Interval = 5 * 400
                obj.tmrComms.Enabled = True

                obj.SerialPortUSB.DiscardInBuffer()

                If list = RECORDERLIST Then
                    obj.SerialPortUSB.ReceivedBytesThreshold = 221
                Else
                    obj.SerialPortUSB.ReceivedBytesThreshold = 310
                End If
                TxData(0) = 0
                TxData(1) = RECALLSAVELISTCMD
                TxData(2) = list
                TxData(3) = 0
                TxData(4) = 0
                TxData(5) = 0
                obj.SerialPortUSB.Write(TxData, 0, 6)

                While True

                    Application.DoEvents()
                    If A51Responds Then
                        PCSYNCok = True
                        Exit Sub
                    End If

                    If TimerExpired Then Exit While

                End While

                Throw New LT51Exception("Error:  Cannot find LT51, no response")

            End If
        Catch e As Exception
            PCSYNCok = False
            Throw
        Finally
            obj.SerialPortUSB.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Sends an EEPROM or revision command. addr is split high byte first, so an addr of 300 gives
    ''' addrHi 1 and addrLo 44 in bytes 2 and 3, and dataLen goes in byte 4.
    ''' </summary>
    Sub TxPCEEPROMCMD(ByVal obj As Object, ByRef Cmd As Byte, ByRef addr As Short, ByRef dataLen As Byte)
        '*************************************************
        'purpose    : 
        'where      : Used in
        'created    : 28-1-08
        'inputs     : 
        'outputs    : 
        '*************************************************
        Dim addrHi, addrLo As Byte

        Try

            addrHi = addr \ 256
            addrLo = addr And 255

            If openCOMPort(obj) Then
                ' Read and revision commands wait for dataLen reply bytes; every other command
                ' waits for a single byte. A dataLen of 0 on a read is rejected by SerialPort,
                ' because ReceivedBytesThreshold must be positive, and that exception goes through
                ' the Catch below.
                If Cmd = EEPROMREADCMD Or Cmd = MSPREVCMD Then
                    obj.SerialPortUSB.ReceivedBytesThreshold = dataLen
                Else
                    obj.SerialPortUSB.ReceivedBytesThreshold = 1
                End If

                A51Responds = False
                obj.tmrComms.Enabled = False
                TimerExpired = False
                obj.tmrComms.Interval = 5 * 400
                obj.tmrComms.Enabled = True

                obj.SerialPortUSB.DiscardInBuffer()


                TxData(0) = 0
                TxData(1) = Cmd
                TxData(2) = addrHi
                TxData(3) = addrLo
                TxData(4) = dataLen
                TxData(5) = 0
                obj.SerialPortUSB.Write(TxData, 0, 6)

                ' The wait loop and exit handling match the other two routines: success sets
                ' PCSYNCok, and a timeout throws.
                While True

                    Application.DoEvents()
                    If A51Responds Then
                        PCSYNCok = True
                        Exit Sub
                    End If

                    If TimerExpired Then Exit While

                End While

                Throw New LT51Exception("Error:  Cannot find LT51, no response")

            End If
        Catch e As Exception
            PCSYNCok = False
            Throw
        Finally
            obj.SerialPortUSB.Close()
        End Try

    End Sub

End Module
