Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO.Ports

Partial Module Defs

  'Commands to the BSL processor

  Public Function parseHEXFile(ByVal obj As Object, ByRef fileStream As System.IO.Stream, ByRef Action As Byte, ByVal CodeLen As Long) As Byte
    Dim txtStream As System.IO.StreamReader
    Dim RecLen, i As Byte
    Dim Indx As Integer
    Dim DataWord As Byte
    Dim LineOfText As String
    Dim BytesSent, BytesRead As Integer
    Dim RecType As Byte
    Dim RecAddr As Integer


    Try
      'Create an instance of StreamReader to read from a file
      txtStream = New System.IO.StreamReader(fileStream)

      'Read from the input file. Do until file end
      BytesSent = 0
      Indx = 0
      BytesRead = 0
      TxBlkLen = 0
      Do While txtStream.EndOfStream <> True
        LineOfText = txtStream.ReadLine

        'Do only if first char is :. Start of an Intel .hex record
        If VB.Left(LineOfText, 1) = ":" Then
          'Extract the the record length
          RecLen = VB.Val("&H" & VB.Mid(LineOfText, 2, 2))
          RecAddr = VB.Val("&H" & VB.Mid(LineOfText, 4, 4))
          RecType = VB.Val("&H" & VB.Mid(LineOfText, 8, 2))

          ' A block is flushed before this record is added if it has reached 232 bytes, if the
          ' record is not data (so data before a segment switch or end of file goes out first), or
          ' if the record's address doesn't follow on from the block. The check runs before
          ' appending, so a block can grow past 232, e.g. 231 + 16 = 247 bytes.
          If (TxBlkLen >= 232) Or (RecType <> 0) Or (RecAddr <> BytesSent + TxBlkLen) Then
            'Send block
            BSLAction(obj, BytesSent, TxBlkLen, Action)
            BytesRead += TxBlkLen
            ' The next block starts at this record's address.
            BytesSent = RecAddr
            TxBlkLen = 0
          End If

          If RecType = 1 Then
            obj.txtInfo.Text = obj.txtInfo.Text & Str(BytesRead) & " bytes "
          ElseIf RecType = 2 Then
            obj.txtInfo.Text = obj.txtInfo.Text & Str(BytesRead) & " bytes, Mem > 64k:"
            ' A type 2 record starts a new segment, so the byte count restarts from zero.
            BytesRead = 0
            If BSLTxRx(obj, BSL_MEMOFFSET, 0, 1) <> BSL_ACK Then
              Throw New LT51Exception("Error: MEMOFFSET command not recognised")
            End If
          ElseIf RecType = 3 Or RecType = 4 Or RecType = 5 Then
            'Do until EOF; the start and extended linear address records carry no program data
          Else
            'Extract the the data into TxBlkOut() of length RecLen
            If RecLen Then
              For i = 1 To RecLen
                ' Data starts at column 10, after ":", length, address and type (1+2+4+2 chars),
                ' so byte i sits at column 8 + 2i; i=1 gives 10.
                DataWord = VB.Val("&H" & VB.Mid(LineOfText, (8 + (i * 2)), 2))
                TxBlkOut(TxBlkLen) = DataWord
                TxBlkLen = TxBlkLen + 1
              Next
            End If
          End If
        End If
        'maintain a running count for screen update
        'Indx, here, counts chars, including ":", cr, lf
        Indx = Indx + (RecLen * 2) + 13
        ' Each record is counted as 13 fixed chars (":", length, address, type, checksum, CR, LF)
        ' plus 2 per data byte. A 16-byte record adds 45, so CodeLen must be the file size in
        ' chars for this to run from 0 to 1.
        ProgressPercent = Indx / CodeLen
        obj.picProgress.Refresh()
      Loop

      parseHEXFile = BSL_ACK

    Catch ex As Exception 'Error
      parseHEXFile = BSL_NAK
      Throw

    Finally
      ' Both streams are closed even on error, so the caller's stream can't be used after this.
      txtStream.Dispose()
      fileStream.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Sends a single 0x80 byte and waits up to 100 ms for an ACK, three times in all. It returns
  ''' &amp;HA0 if none comes.
  ''' </summary>
  Private Function BSLSync(ByVal obj As Object) As Byte

    Dim Retries As Byte

    Retries = 1
    Do
      TimerExpired = False
      obj.tmrComms.Interval = 100
      obj.tmrComms.Enabled = True
      obj.SerialPortUSB.DiscardInBuffer()
      obj.SerialPortUSB.ReceivedBytesThreshold = 1

      'Set A51Responds to show that LT51 has not yet responded to the serial string
      A51Responds = False

      'The first character sent to the LT51 must be 0x80 to sync the serial port to the 6813.
      TxData(0) = BSL_SYNC

      obj.SerialPortUSB.Write(TxData, 0, 1)

      Do
        System.Windows.Forms.Application.DoEvents()

        If A51Responds Then
          If RxData(0) = BSL_ACK Then
            BSLSync = BSL_ACK
            obj.tmrComms.Enabled = False
            Exit Function
          End If
        End If
      Loop Until TimerExpired
      Retries = Retries + 1
    Loop Until Retries > 3
    obj.txtInfo.Text = obj.txtInfo.Text & "Sync Err "
    BSLSync = BSL_NAK
  End Function

  '****************************************************************************
  'Sets up the data for transfer and calls the low level comms routine
  '****************************************************************************
  'TxBlk() command symbol is an extension of Cmd
  'TxBlkLen is the length of the TxBlk() array
  'RxBlk() is an extension of RxData() and is the data being received
  'HEXSerialStr  is built up from the data being sent, without addresses
  'An HEX record is built up of Type, Length (in bytes), Address, Data  -- 1+1+4+nBytes
  'This is necessary because we need to pass more than one HEX record in some instances
  'the length shows in the top byte, x of the 256*x+ DataLen count.
  'DataLen is the data length in the lower byte, 256*x+ DataLen count.

  Public Function BSLTxRx(ByVal obj As Object, ByRef Cmd As Byte, ByRef addr As Integer, ByRef length As Byte) As Byte

    Dim MSB As Byte
    Dim LSB As Byte
    Dim Cntr As Integer
    Dim j As Integer

    ' Every command is preceded by a sync.
    If BSLSync(obj) <> BSL_ACK Then
      BSLTxRx = BSL_NAK
      Exit Function
    End If

    'build up the transmit data
    TxData(0) = BSL_SYNC

    TxData(1) = Cmd

    'Calc and add the data count
    Select Case Cmd
      Case BSL_RXBLK, BSL_ERASE, BSL_MASSERASE, BSL_LOADPC, BSL_RXID, BSL_MEMOFFSET
        ' The count byte is sent twice. For TXBLK it covers the 4 header bytes from TxData(4) plus
        ' the data, e.g. 232 data bytes give 236.
        TxData(2) = 4
        TxData(3) = 4
      Case BSL_TXPWORD
        TxData(2) = 36
        TxData(3) = 36
      Case BSL_TXBLK
        TxData(2) = length + 4
        TxData(3) = length + 4
    End Select
    ' The address goes out low byte first, e.g. &H1940 gives &H40, then &H19.
    LSB = addr And &HFF
    MSB = (addr And &HFF00) / 256 And &HFF
    TxData(4) = LSB
    TxData(5) = MSB
    Select Case Cmd
      Case BSL_MASSERASE, BSL_RXID
        TxData(6) = 6
        TxData(7) = &HA5 'EEPROMUNPROTECTCMD
      Case BSL_ERASE
        TxData(6) = 2
        TxData(7) = &HA5 'EEPROMUNPROTECTCMD
      Case BSL_TXPWORD, BSL_TXBLK, BSL_RXBLK, BSL_LOADPC
        TxData(6) = length
        TxData(7) = 0
      Case BSL_MEMOFFSET
        TxData(6) = length
        TxData(7) = 0
    End Select
    If Cmd = BSL_TXBLK Or Cmd = BSL_TXPWORD Then '(&H12, &H10 respectively)
      'Fill up the Data Block (TxBlkOut() is an extension of TxData())
      For Cntr = 0 To TxBlkLen - 1
        TxData(8 + Cntr) = TxBlkOut(Cntr)
      Next
    Else
      ' Non-data commands reset the shared TxBlkLen, so the checksum and the write cover only the
      ' 8-byte header.
      TxBlkLen = 0
    End If

    AddChkSum()
    obj.SerialPortUSB.Write(TxData, 0, 8 + TxBlkLen + 2)

    A51Responds = False
    obj.SerialPortUSB.ReceivedBytesThreshold = 1
    If Cmd = BSL_RXBLK Then
      ' The data-received event waits for the whole reply, 6 header and checksum bytes plus the
      ' data.
      obj.SerialPortUSB.ReceivedBytesThreshold = 6 + length
    End If

    If Cmd = BSL_RXID Then
      ' A threshold of 22 bytes, and 16 bytes to copy. Length is ByRef, so the caller's value
      ' becomes 16.
      obj.SerialPortUSB.ReceivedBytesThreshold = 22
      length = 16
    End If

    TimerExpired = False
    obj.tmrComms.Interval = 1000
    obj.tmrComms.Enabled = True
    Do
      System.Windows.Forms.Application.DoEvents()
      If TimerExpired Then
        Return BSL_NAK
      End If
    Loop Until A51Responds
    obj.tmrComms.Enabled = False

    If Cmd = BSL_RXBLK Or Cmd = BSL_RXID Then
      For j = 0 To length - 1
        ' Payload starts after the 4-byte reply header.
        RxBlkIn(j) = RxData(4 + j)
      Next
      Return BSL_ACK
    Else
      If RxData(0) = BSL_NAK Then
        obj.txtInfo.Text = obj.txtInfo.Text & "NAK Err "
      End If
      Return RxData(0)
    End If

  End Function


  Private Sub AddChkSum()
    Dim Words, i As Short
    Dim LwrChkSumL As Byte = 0
    Dim UprChkSumL As Byte

    UprChkSumL = 0
    ' Even bytes are XORed into the low checksum and odd bytes into the high one, over header and
    ' data. With TxBlkLen 0, Words is 3 and bytes 0 to 7 are covered. An odd count ends with a low
    ' byte whose high partner is taken as 0.
    TxData(8 + TxBlkLen) = 0
    Words = (8 + TxBlkLen + 1) \ 2 - 1

    For i = 0 To Words
      LwrChkSumL = LwrChkSumL Xor TxData((i * 2))
      UprChkSumL = UprChkSumL Xor TxData((i * 2) + 1)
    Next

    LwrChkSumL = Not LwrChkSumL
    UprChkSumL = Not UprChkSumL
    ' The checksum follows the data, which gives the frame length of 8 + TxBlkLen + 2.
    TxData((8 + TxBlkLen)) = LwrChkSumL
    TxData((8 + TxBlkLen + 1)) = UprChkSumL

  End Sub

  Public Function CWord(ByRef Word As String) As Integer
    Dim Temp As Integer
    ' The last char is the high byte and the first char is the low byte, e.g. "AB" gives 66*256+65
    ' = 16961.
    Temp = Asc(VB.Right(Word, 1))
    Temp = Temp * 256 '&H100
    Temp = Temp + Asc(Word)
    Return Temp
  End Function

  '****************************************************************************
  'Programs the Tx & Rx coeffs into calibrate SRAM ready for a calibrate cycle
  '****************************************************************************
  Public Sub ProgCalFreqResp(ByVal obj As Object, ByVal Type As Byte)
    Dim Cnt, Cnt1 As Byte

    If Type = TXCAL Then
      TxPCEEPROMCMD(obj, EEPROMUNPROTECTCMD, 0, 1)
      TxPCEEPROMCMD(obj, EEPROMWRITEBLOCKCMD, CALTXRESPADDR, &H4)

      'Next manually update the CAL TX data table in A51
      'This uses, as source of data, the vb CalTxFreqResponse data array
      For Cnt = 0 To 31
        If CalTxFreqResponse(Cnt) >= 0 Then
          TxData(Cnt) = CalTxFreqResponse(Cnt)
        Else
          ' Negative values become their two's-complement byte, e.g. -3 gives 253.
          TxData(Cnt) = CalTxFreqResponse(Cnt) + &H100
        End If
      Next
    Else
      'Type=1: Erase the CALCOEF section, then send the CAL RX data table
      obj.SerialPortUSB.Open()
      obj.SerialPortUSB.ReceivedBytesThreshold = 1
      obj.SerialPortUSB.DiscardInBuffer()
      DSPEraseOk = False
      DSPProgOk = False
      obj.tmrComms.Enabled = False
      TimerExpired = False
      obj.tmrComms.Interval = 10000  ' 10 secs to erase all EEPROM
      obj.tmrComms.Enabled = True
      TxData(0) = PROGDSPCMD
      TxData(1) = &H80
      TxData(2) = 0
      TxData(3) = 0
      TxData(4) = 0
      TxData(5) = 0
      obj.SerialPortUSB.Write(TxData, 0, 6)
      Do
        System.Windows.Forms.Application.DoEvents()
        If TimerExpired Then
          obj.SerialPortUSB.Close()
          Throw New Exception(" Timeout: LT51 Response")
        End If
      Loop Until DSPEraseOk

      For Cnt1 = 0 To 31
        TxData(Cnt1) = CalRxFreqResponse(Cnt1)
      Next


    End If  'if type <> 0

    ' In both branches TxData(0..31) is sent raw, with no header or checksum.
    obj.SerialPortUSB.Close()
    obj.SerialPortUSB.Open()
    obj.SerialPortUSB.Write(TxData, 0, 32)
    ' The port must not close until the output buffer has emptied.
    Do
      Application.DoEvents()
    Loop While obj.SerialPortUSB.BytesToWrite <> 0  'Wait for all data to be written
    CommsDelay(obj, 50)
    obj.SerialPortUSB.Close()

    If Type = TXCAL Then
      ' This protects the EEPROM again after the unprotect sent at the start of Type 0.
      TxPCEEPROMCMD(obj, EEPROMPROTECTCMD, 0, 1)  'EEPROM Write protect
    End If

  End Sub

End Module
