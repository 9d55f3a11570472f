' Routines that talk to the LT51 over a serial port using module-level buffers (TxData, RxData,
' TxBlkOut, TxBlkLen, RxBlkIn) and flags (PCSYNCok, TimerExpired, ProgressPercent). SyncPCLink
' opens the port through openCOMPort, then repeatedly sends SYNCCMD until PCSYNCok turns True or
' its attempts run out. ConnectLT51 reads the serial number and revision text into RxData through
' TxPCEEPROMCMD, then calls InitialiseArraysByMSPRev. parseTXTFile reads a TI-TXT file line by
' line, packs hex bytes into TxBlkOut and hands each finished block to BSLAction, which programs
' or verifies it through BSLTxRx.
Imports System.IO
Imports System.IO.Ports
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module Defs
    'BSL Commands to LT51

    Public Function SyncPCLink(ByVal obj As Object) As Boolean
        Dim i As Short
        Dim comms As String
        Try
            ' The flag is cleared first so that only a reply during this call can end the sync
            ' loop early.
            PCSYNCok = False
            If openCOMPort(obj) Then
                obj.SerialPortUSB.ReceivedBytesThreshold = 1 '*** need to set byte Threshold so ReceivedBytesEvent can recognise a common length between in and our LT51
                ' A single zero byte is sent, and after a 50 ms wait all pending input is
                ' discarded, so sync attempts start with an empty receive buffer.
                TxData(0) = 0
                obj.SerialPortUSB.Write(TxData, 0, 1)
                CommsDelay(obj, 50)
                obj.SerialPortUSB.DiscardInBuffer()
                i = 0
                ' Up to 10 attempts, each with a 40 ms timer window, give roughly 400 ms before
                ' the sync is reported as failed.
                Do While i < 10
                    i = i + 1
                    obj.tmrComms.Enabled = False
                    TimerExpired = False
                    obj.tmrComms.Interval = 40
                    obj.tmrComms.Enabled = True
                    TxData(0) = SYNCCMD
                    obj.SerialPortUSB.Write(TxData, 0, 1)
                    Do
                        ' DoEvents lets queued events run while this loop spins, which is the only
                        ' way TimerExpired or PCSYNCok can change here.
                        System.Windows.Forms.Application.DoEvents()
                        If PCSYNCok Then
                            ' Exit Function still runs the Finally block, so the port is closed
                            ' and True is returned.
                            Exit Function
                        End If

                    Loop Until TimerExpired
                Loop
                i = 0
                comms = ""
                Do While i < obj.SerialPortUSB.BytesToRead
                    i = i + 1
                    comms = comms & Hex(RxData(i)) & " "
                Loop
                ' Reached only after all 10 attempts fail; the Finally block still closes the
                ' port, but the caller gets this exception rather than a False result.
                Throw New LT51Exception("Error:  Cannot find LT51, Sync Error")
            End If
        Finally
            If obj.SerialPortUSB.IsOpen Then
                obj.SerialPortUSB.Close()
            End If
            SyncPCLink = PCSYNCok
        End Try

    End Function

    Public Function openCOMPort(ByVal obj As Object) As Boolean
        Try
            ' Settings are applied only to a closed port; an already open port keeps its current
            ' settings and is reused as is.
            If Not obj.SerialPortUSB.IsOpen Then

                obj.SerialPortUSB.BaudRate = 9600
                obj.SerialPortUSB.DataBits = 8
                obj.SerialPortUSB.Parity = Parity.None
                obj.SerialPortUSB.StopBits = StopBits.One
                obj.SerialPortUSB.Handshake = Handshake.None
                ' The port name is built from SerialPort, so a value of 3 gives "COM3".
                obj.SerialPortUSB.PortName = "COM" & SerialPort
                obj.SerialPortUSB.RtsEnable = False
                obj.SerialPortUSB.DtrEnable = False
                obj.SerialPortUSB.ReceivedBytesThreshold = 1
                obj.SerialPortUSB.Open()
            End If
            ' This function returns True or rethrows; it never returns False.
            Return True
        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Sub ConnectLT51(ByVal obj As Object)
        Dim j As Short
        Dim n As Short

        Try
            obj.lblToolStrip.Text = "Connecting..."
            ' The serial number is two bytes, low byte first; RxData(0)=&HD2 and RxData(1)=&H04
            ' give 1234 and so "A51T1234".
            TxPCEEPROMCMD(obj, EEPROMREADCMD, E2P_SERIALNO, 2) ' Get Serial Number
            LT51SerialNo = "A51T" & VB6.Format(RxData(1) * 256 + RxData(0), "0000")
            obj.lblToolStrip.Text = "LT51: " & LT51SerialNo
            LT51MSPRev = ""
            LT51MSPDate = ""
            ' Of the 32 bytes returned, bytes 0-15 are the micro text (first 3 characters the
            ' revision, the other 13 the date) and bytes 16-31 the DSP text, split the same way.
            TxPCEEPROMCMD(obj, MSPREVCMD, 0, 32) ' Get MSPRev rev
            obj.lblToolStrip.Text = obj.lblToolStrip.Text & " Micro-"

            For j = 0 To 15
                obj.lblToolStrip.Text = obj.lblToolStrip.Text & Chr(RxData(j))

                If j < 3 Then
                    LT51MSPRev = LT51MSPRev & Chr(RxData(j))
                Else
                    LT51MSPDate = LT51MSPDate & Chr(RxData(j))
                End If
            Next j
            obj.lblToolStrip.Text = obj.lblToolStrip.Text & " DSP-"
            LT51DSPRev = ""
            LT51DSPDate = ""
            For n = 16 To 31

                obj.lblToolStrip.Text = obj.lblToolStrip.Text & Chr(RxData(n))
                If n < 19 Then
                    LT51DSPRev = LT51DSPRev & Chr(RxData(n))
                Else
                    LT51DSPDate = LT51DSPDate & Chr(RxData(n))
                End If
            Next n

            ' Only a micro revision starting with "3" changes FreqRes(0).
            If Left(LT51MSPRev, 1) = "3" Then
                FreqRes(0) = 20000.0
            End If
            ' Call initialisation  routines to set-up Tree Contents and array bounds
            InitialiseArraysByMSPRev()
        Catch ex As LT51Exception
            ' Only LT51Exception is caught here, and it just clears the status label; other
            ' exceptions still reach the caller.
            obj.lblToolStrip.Text = ""

        End Try

    End Sub
    Public Function parseTXTFile(ByVal obj As Object, ByRef filename As String, ByRef Action As Byte) As Byte
        Dim dataStr As String
        Dim dataStrLen As Byte
        Dim dataStrPos As Byte
        Dim dataperRec As Byte
        Dim byte1 As Byte
        Dim byteCountFile As Integer
        Dim byteCount As Integer
        Dim reclength As Integer
        Dim addrNow As Integer
        Try
            ' The extension check is case-sensitive, so a file named "CODE.TXT" is rejected.
            If Right(filename, 3) <> "txt" Then
                Throw New LT51Exception("Error:  Input file must be a TI-TXT file")
            End If

            If OpenFile(filename, "I", 1) Then

                reclength = FileLen(filename)

                addrNow = 0
                byteCountFile = 0
                byteCount = 0
                dataperRec = 0
                TxBlkLen = 0

                Do While Not EOF(1)
                    dataStr = LineInput(1)

                    ' Address line or end line signalled or 232 data bytes for the 128 word block received
                    If Left(dataStr, 1) = "@" Or Left(dataStr, 1) = "q" Or dataperRec >= 232 Then
                        ' Block to be programmed to LT51 (ignore start of file q line)
                        BSLAction(obj, addrNow, dataperRec, Action)
                        ' On the first "@" line dataperRec is still 0, so BSLAction sends nothing.
                        dataStrLen = 0
                        byteCount = byteCount + dataperRec

                        If Left(dataStr, 1) = "q" Then
                            Exit Do
                        End If
                        If Left(dataStr, 1) = "@" Then
                            ' The four hex digits after "@" become the block address, e.g. "@F000"
                            ' gives 61440; the 5 characters count toward progress.
                            addrNow = Val("&H" & Mid(dataStr, 2, 4)) ' Get address indicated by @ symbol
                            dataStrLen = 5 ' 4 hex digit address + @
                        Else
                            ' When the 232-byte limit ends a block, the next block continues at
                            ' the old address plus the bytes just sent.
                            addrNow = addrNow + dataperRec ' Increment address from previous address
                        End If
                        dataperRec = 0
                        TxBlkLen = 0
                    End If

                    ' Load data bytes received from next line
                    If Left(dataStr, 1) <> "@" Then
                        dataStrLen = Len(dataStr)
                        dataStrPos = 0
                        ' Each byte takes three characters ("XX "), so "3F 40 00" (length 8) reads
                        ' bytes at positions 0, 3 and 6, then stops at 9.
                        Do While (dataStrPos * 3) < dataStrLen
                            byte1 = CByte(Val("&H" & Mid(dataStr, dataStrPos * 3 + 1, 2)))
                            TxBlkOut(TxBlkLen) = byte1
                            TxBlkLen = TxBlkLen + 1
                            dataStrPos = dataStrPos + 1
                        Loop
                        'add the bytes  on this line to total bytes so far loaded. Treat address line as having 0 bytes (excl @xxxx) This allows us to stop processing this line later to check whether point of programming reached.
                        dataperRec = dataperRec + dataStrPos
                    End If
                    ' The extra 2 allows for the line ending, so the ratio to FileLen tracks how
                    ' much of the file has been consumed.
                    byteCountFile = byteCountFile + dataStrLen + 2
                    ProgressPercent = CSng(byteCountFile / reclength)
                    obj.picProgress.Refresh()

                Loop
                obj.txtInfo.Text = obj.txtInfo.Text & Str(byteCount) & " bytes "
                ' BSL_ACK is set only when OpenFile succeeds; otherwise the function returns the
                ' default Byte value.
                parseTXTFile = BSL_ACK

            End If

        Catch ex As Exception
            ' BSL_NAK is set but the exception is rethrown, so callers see the exception.
            parseTXTFile = BSL_NAK
            Throw
        Finally
            ' File number 1 is closed on every path, including errors.
            FileClose(1)
        End Try

    End Function
    Private Function BSLAction(ByVal obj As Object, ByRef addr As Integer, ByRef bytes As Byte, ByRef Action As Byte) As Byte
        Dim PacketsProcessed As Byte
        Try

            If bytes > 0 Then
                If Action = PROGRAM Then ' upload to Flash Memory
                    PacketsProcessed = 0
                    ' A failed block send is retried every second; after 10 failures the user is
                    ' asked, and Abort throws while Retry or Ignore resets the counter and keeps
                    ' trying.
                    Do While (PacketsProcessed < 10) And Not (BSLTxRx(obj, BSL_TXBLK, addr, bytes) = BSL_ACK)
                        PacketsProcessed = PacketsProcessed + 1
                        CommsDelay(obj, 1000)
                        If PacketsProcessed = 10 Then
                            If MsgBox("Comms Error!", vbAbortRetryIgnore Or vbCritical Or vbQuestion) = vbAbort Then
                                Throw New LT51Exception(" TXBLK Error !!")
                            End If
                            PacketsProcessed = 0
                        End If
                    Loop
                ElseIf Action = VERIFY Then ' compare RAM with File HEX data
                    If BSLTxRx(obj, BSL_RXBLK, addr, bytes) <> BSL_ACK Then
                        Throw New LT51Exception(" RXBLK Error !!")
                    End If
                    ' Mismatches at block addresses up to 512 are passed over; above that, the
                    ' first differing byte throws with its address, e.g. addr &HF000 at offset 2
                    ' gives "Error: &HF002".
                    For PacketsProcessed = 0 To bytes - 1
                        If RxBlkIn(PacketsProcessed) <> TxBlkOut(PacketsProcessed) Then
                            If addr > 512 Then
                                Throw New LT51Exception("Error: &H" & Hex(addr + PacketsProcessed))
                            End If
                        End If
                    Next
                End If
            End If


            ' BSL_ACK is also returned when bytes is 0 or Action is neither PROGRAM nor VERIFY.
            Return BSL_ACK
        Catch ex As Exception

            Throw
        End Try
    End Function

End Module
