Option Strict Off
Option Explicit On

Imports System.Windows.Forms.Control
Imports System.IO.Ports
Imports System.Threading

Partial Module Defs


#Region "LT51 Definitions"

#Region " Measurment Mode Definitions "

    'measurement mode selection values


#End Region

#Region " Configuration Data LT51 Definitions "



#End Region

#End Region

#Region " Global Variables relating to LT51 "

#End Region
#Region "Communications Procedures"


#Region " SERIAL COMPUTER - LT51 COMMANDS "

    Public Sub TxPCMEMWRITECMD(ByVal obj As Object, ByRef Cmd As Byte, ByRef Data1 As Byte, ByRef _
    Data2 As Byte, ByRef Data3 As Byte, ByRef Data4 As Byte)

        Try
            If openCOMPort(obj) Then
                ' Both flags are cleared before sending so a result from an earlier exchange
                ' cannot end this wait.
                A51Responds = False
                obj.tmrComms.Enabled = False
                TimerExpired = False
                obj.tmrComms.Interval = 2000

                If Cmd = CONFIGLT51CMD Then
                    ' The whole configuration reply is expected at once; for example, 40 configs
                    ' and 100 X values need 178 bytes.
                    obj.SerialPortUSB.ReceivedBytesThreshold = NumConfigs + Num_X_Values + 38
                Else
                    obj.SerialPortUSB.ReceivedBytesThreshold = 1
                End If
                obj.SerialPortUSB.DiscardInBuffer()
                TxData(0) = 0
                TxData(1) = Cmd
                TxData(2) = Data1
                TxData(3) = Data2
                TxData(4) = Data3
                TxData(5) = Data4
                obj.SerialPortUSB.Write(TxData, 0, 6)

                ' The 2 s timeout is started only after the write, so it times the reply, not the
                ' port setup.
                obj.tmrComms.Enabled = True
                Do
                    Application.DoEvents()
                    If A51Responds Then
                        PCSYNCok = True
                        Exit Sub
                    End If
                Loop Until TimerExpired = True
                ' Reaching here means the timer ran out with no reply; the Catch clears PCSYNCok
                ' and rethrows, and Finally closes the port on every path, including the success
                ' exit.
                Throw New LT51Exception("Error:  Cannot find LT51, no response")
            End If

        Catch ex As Exception

            PCSYNCok = False
            Throw
        Finally
            obj.SerialPortUSB.Close()

        End Try

    End Sub

    Public Sub TxPCMEMREADCMD(ByVal obj As Object, ByRef Cmd As Byte, ByRef addrHi As Byte, ByRef addrLo As Byte, ByRef length As Byte)
        Dim Tries As Integer
        ' A zero length sends nothing and leaves PCSYNCok unchanged.
        If length = 0 Then
            Exit Sub
        End If
        Do
            Tries = Tries + 1

            If openCOMPort(obj) Then
                A51Responds = False
                obj.tmrComms.Enabled = False
                TimerExpired = False
                obj.tmrComms.Interval = 2000
                obj.tmrComms.Enabled = True
                obj.SerialPortUSB.DiscardInBuffer()
                obj.SerialPortUSB.ReceivedBytesThreshold = length
                TxData(0) = 0               'Clear
                TxData(1) = Cmd             'Set Command
                TxData(2) = addrHi          'Set Param 1
                TxData(3) = addrLo          'Set Param 2
                TxData(4) = length          'Set Param 3 
                TxData(5) = 0               'Set Param 4
                obj.SerialPortUSB.Write(TxData, 0, 6)

                Do
                    Application.DoEvents()
                    If A51Responds Then
                        PCSYNCok = True
                        obj.SerialPortUSB.Close()
                        Exit Sub
                    End If
                Loop Until TimerExpired = True
            End If


            ' An unanswered read is sent once more after a sync; the sync closes the port.
        Loop While SyncPCLink(obj) And Tries < 2
        PCSYNCok = False
        Throw New LT51Exception("Error:  Cannot find LT51, no response")

    End Sub

#End Region
#Region "LT51 Procedures"

    Public Sub TxPCUPLOADSCREENCMD(ByVal OBJ As Object)
        Dim t1 As Single
        Dim t2 As Single
        Dim TimerSamples As Single


        UploadScreenBytes = 0
        If Not SyncPCLink(OBJ) Then Exit Sub

        PCSYNCok = True
        'sync pc link to lt51
        A51Responds = False

        If TFTDisplay = True Then
            ' These are the expected upload times in seconds; Microsoft.VisualBasic.Timer counts
            ' seconds since midnight.
            TimerSamples = 13
        Else
            TimerSamples = 12
        End If

        t2 = Microsoft.VisualBasic.Timer
        OBJ.SerialPortUSB.Open()
        Try
            OBJ.SerialPortUSB.DiscardInBuffer()
            OBJ.SerialPortUSB.ReceivedBytesThreshold = MAXUPLOADBYTES

            TxData(0) = 0
            TxData(1) = UPLOADSCREENCMD
            TxData(2) = 0
            TxData(3) = 0
            TxData(4) = 1
            TxData(5) = 0
            OBJ.SerialPortUSB.Write(TxData, 0, 6)
            OBJ.picLCDScreen.Visible = False
            OBJ.picProgress.Visible = True
            OBJ.lblProgress.Visible = True


            Do
                t1 = Microsoft.VisualBasic.Timer - t2
                ' ProgressPercent is a fraction from 0 to 1, not a percent; 6.5 s into a TFT upload
                ' gives 0.5.
                ProgressPercent = t1 / TimerSamples
                OBJ.picProgress.Refresh()
                Application.DoEvents()
                ' After 20% of the expected time (2.6 s for TFT), a lone waiting byte ends the wait
                ' early.
                If ProgressPercent > 0.2 Then
                    If OBJ.SerialPortUSB.BytesToRead = 1 Then
                        ' Pushing t1 past TimerSamples is what ends the loop.
                        t1 = TimerSamples + 1
                    End If
                End If
            Loop Until t1 > TimerSamples

            OBJ.picProgress.Visible = False
            ProgressPercent = 0
            OBJ.lblProgress.Visible = False
            OBJ.picLCDScreen.Visible = True

            UploadScreenBytes = OBJ.SerialPortUSB.BytesToRead
            ' UploadScreenData must hold every byte waiting, up to MAXUPLOADBYTES (11,000).
            OBJ.SerialPortUSB.Read(UploadScreenData, 0, UploadScreenBytes)
            TxData(0) = 0
            TxData(1) = READDATA1CMD
            TxData(2) = 0
            TxData(3) = 0
            TxData(4) = 1
            TxData(5) = 0
            OBJ.SerialPortUSB.Write(TxData, 0, 6)

            CommsDelay(OBJ, 100)

        Finally
            OBJ.SerialPortUSB.Close()
        End Try

        LCDDisplay = LCDSCREENDISPLAY
        ' A reply of one byte or less leaves the old picture.
        If UploadScreenBytes > 1 Then OBJ.picLCDScreen.Refresh()


    End Sub

#End Region

    Public Sub UploadResults(ByVal obj As Object)
        Dim SavedTestListHdrIndex As Short
        Dim FirstDataIndex As Short
        Dim StrLstSave As String
        Dim i As Short

        If PCSYNCok Then
            ' Only the list bit, bit 7, is set, so the mode helpers below see p = 0.
            ConfigData(MEASMODE) = LISTMODE
            obj.lstSavedTests.Items.Clear()

            NumSavedTests = RxData(0)

            ' With more than 120 tests, only 10 are listed and paging starts at count - 120; for
            ' example, 130 saved tests give FirstResultPage 10.
            If NumSavedTests > 120 Then
                obj.btnPrevPage.Visible = True
                obj.btnNextPage.Visible = True
                FirstResultPage = NumSavedTests - 120
                CurrentResultPage = FirstResultPage
                NumSavedTests = 10
            End If

            For SavedTestListHdrIndex = 1 To NumSavedTests
                SavedTestListNumResults(SavedTestListHdrIndex) = 0
                ' Each saved-test header is 33 bytes, after the count byte at
                ' RxData(0): page at +1, mode at +2, parameter at +3. For entry 2, that is
                ' RxData(34), RxData(35) and RxData(36).
                SavedTestListPage(SavedTestListHdrIndex) = RxData(1 + ((SavedTestListHdrIndex - 1) * 33))
                SavedTestListMeasMode(SavedTestListHdrIndex) = RxData(2 + ((SavedTestListHdrIndex - 1) * 33))
                ' The date is 8 bytes from byte 18 and the time is the next 8. For entry 1 that
                ' is RxData(18..25) and RxData(26..33); for entry 2 it is RxData(51..58) and
                ' RxData(59..66).
                FirstDataIndex = 18 + ((SavedTestListHdrIndex - 1) * 33)
                SavedTestListDate(SavedTestListHdrIndex) = ""
                SavedTestListTime(SavedTestListHdrIndex) = ""
                For i = 0 To 7
                    ' Only characters from "-" to ":" are kept ("-", ".", "/", digits, ":"); any
                    ' other byte is dropped, so a string can come out shorter than 8.
                    If Chr(RxData(FirstDataIndex)) >= "-" And _
                        Chr(RxData(FirstDataIndex)) <= ":" Then
                        SavedTestListDate(SavedTestListHdrIndex) = SavedTestListDate(SavedTestListHdrIndex) & _
                            Chr(RxData(FirstDataIndex))
                    End If
                    If Chr(RxData(FirstDataIndex + 8)) >= "-" And _
                        Chr(RxData(FirstDataIndex + 8)) <= ":" Then
                        SavedTestListTime(SavedTestListHdrIndex) = SavedTestListTime(SavedTestListHdrIndex) & _
                            Chr(RxData(FirstDataIndex + 8))
                    End If
                    FirstDataIndex = FirstDataIndex + 1
                Next
                ' Both slots take the last listed entry's parameter, so GetZINTerm's 4-wire check
                ' afterwards reflects that test.
                ConfigData(OHMS) = RxData(3 + ((SavedTestListHdrIndex - 1) * 33))
                ConfigData(DISTORTION) = RxData(3 + ((SavedTestListHdrIndex - 1) * 33))
                StrLstSave = "01234567890123"
                ' LSet pads or cuts the mode name to 14 characters, the length of the sample
                ' string, so the tab-separated columns line up.
                StrLstSave = LSet(FindTestString(SavedTestListMeasMode(SavedTestListHdrIndex)), Len(StrLstSave))
                obj.lstSavedTests.Items.Add(StrLstSave & vbTab & SavedTestListDate(SavedTestListHdrIndex) & vbTab & _
                    SavedTestListTime(SavedTestListHdrIndex))
            Next

            obj.lstSavedTests.Visible = True

            MainMenuText(1) = "Saved"
            SubMenuText(1) = "Graphs"
            MainMenuText(2) = "Saved"
            SubMenuText(2) = "DMM"
            MainMenuText(3) = "Show"
            SubMenuText(3) = "Details"
            MainMenuText(4) = "Show"
            SubMenuText(4) = "Splash"
            MainMenuText(5) = "Exit"
            SubMenuText(5) = ""


        End If

    End Sub

    Public Function GetZMode(ByRef z As Byte) As Byte
        Dim p As Byte

        p = ConfigData(0) And &H7F  'mask out bit 7 LUI bit
        ' Bit 5 marks a vector parameter. Masking with &H3F only clears bit 6, so "5" (&H35) is
        ' unchanged and "G" (&H47, bit 5 clear) is never masked.
        If Not (p And &H20) = 0 Then 'if vector parameter, Z mode defined by lower 2 parameter bits
            p = p And &H3F
        End If
        If p = 71 Then                      '"G"
            GetZMode = 2                   'high impedance mode
        ElseIf p = 53 Then                      '"5"
            GetZMode = 0                   'low impedance mode
        Else
            GetZMode = ConfigData(z)        'param defines Z mode
        End If


    End Function

    Public Function GetZINTerm() As Byte
        Dim p As Byte

        p = ConfigData(0) And &H7F  'mask out bit 7 LUI bit
        If Not (p And &H20) = 0 Then 'if vector parameter, Z mode defined by lower 2 parameter bits
            p = p And &H3F
        End If

        ' Single-ended wiring overrides every mode test below.
        If ConfigData(11) = 1 Then         'if single ended 
            GetZINTerm = 1                  'single ended in term = AnalogIn/-
            Exit Function
        End If
        If p = 66 And ConfigData(15) = 0 Then       '"B"      'if 4-wire Z mode
            If ConfigData(2) = 2 Then                           'if 4 Test leads
                GetZINTerm = 0                      'series DC current injection, voltage at 5 and 6 
            Else                                                '3 test leads
                GetZINTerm = 1                     'current injection, voltage at 6 and 3  
            End If
            Exit Function
        End If
        If p = 66 Or p = 33 Or p = 65 Then '"B" or "A"   series DC current injection, voltage at 5 and 6 
            GetZINTerm = 0
            Exit Function
        End If
        If p And 12 Or p = 48 Or p = 49 Or p = 50 Or p = TDRValue Then
            GetZINTerm = 1
            Exit Function
        End If
        If GetTXRXMode() = 1 Or p = 64 Then  'in Generator or Flash Tester mode
            GetZINTerm = ConfigData(8)      'Gen/flash ouput source in term
            Exit Function
        End If
        GetZINTerm = 0                  'default

    End Function

    Public Function GetTXRXMode() As Byte
        Dim p As Byte

        p = ConfigData(0) And &H7F  'mask out bit 7 LUI bit
        ' Return TX Mode as specified by the config data
        If Not (p And &H20) = 0 Then 'if vector parameter, TX mode defined by lower 2 parameter bits
            p = p And &H3F
        End If

        If p = 32 Or p = 65 Or p = 35 Then '" " or "A" or "#"
            ' Single-ended forces receive, even for "A".
            If ConfigData(11) = 1 Then
                GetTXRXMode = 0
            Else
                If p = 65 Then       '"A"
                    GetTXRXMode = 1                         'Transmit
                Else
                    GetTXRXMode = ConfigData(9)             'Specified by param 9
                End If
            End If
        ElseIf p = 64 Then                '64 = @
            GetTXRXMode = ConfigData(9)             'Specified by param 9
        ElseIf p = 67 Or p = MAGZValue Then              '"C"
            GetTXRXMode = 0                                 'Receive
        Else
            GetTXRXMode = 1                         'Transmit
        End If

    End Function

#End Region

End Module
