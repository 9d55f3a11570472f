Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class frmLT51View

    ''' <summary>
    ''' The reading each source gave while relative mode was off: 0 for the instruments, 1 to 3
    ''' for READ1 to READ3.
    ''' </summary>
    Dim RelData(3) As Single

    Private Sub frmLT51View_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseConfigArrays()
        InitialiseTemplates()
        cbxUSBPort.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
    End Sub

    Private Sub tmrComms_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrComms.Tick
        ' Ends the wait that started the timer.
        tmrComms.Enabled = False
        TimerExpired = True
    End Sub

    ''' <summary>
    ''' Takes the waiting reply into RxData and sets the flags the waits in Defs poll: every reply
    ''' sets A51Responds, the sync acknowledge sets PCSYNCok and the DSP codes their own flags.
    ''' </summary>
    Private Sub SerialPortUSB_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPortUSB.DataReceived
        Try
            SerialPortUSB.Read(RxData, 0, Math.Min(SerialPortUSB.BytesToRead, RxData.Length))
        Catch ex As InvalidOperationException
            Exit Sub ' the port closed as the reply came in
        End Try
        Select Case RxData(0)
            Case ACKCMD
                PCSYNCok = True
            Case DSPCODE_ERASED
                DSPEraseOk = True
            Case DSPCODE_PROG
                DSPProgOk = True
        End Select
        A51Responds = True
    End Sub

    Private Sub cbxUSBPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxUSBPort.SelectedIndexChanged
        Try
            SerialPort = CByte(Mid(cbxUSBPort.Text, 4))
            ConnectLT51(Me)
            If lblToolStrip.Text = "" Then MsgBox("Error:  Cannot find LT51 on " & cbxUSBPort.Text)
        Catch ex As Exception
            lblToolStrip.Text = ""
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ConfigValue of the first ConfigString entry with this name: the ConfigData slot
    ''' for a setting name, the value for an option.
    ''' </summary>
    Private Function findConfig(ByVal Name As String) As Byte
        For i As Integer = 0 To ConfigString.Length - 1
            If String.Equals(ConfigString(i), Name.Trim(), StringComparison.OrdinalIgnoreCase) Then Return ConfigValue(i)
        Next
        Throw New LT51Exception("Error:  " & Name & " is not an LT51 setting")
    End Function

    ''' <summary>
    ''' With relative mode off a reading becomes its source's reference; with it on, the reading
    ''' is given relative to that reference.
    ''' </summary>
    Private Sub updateRELData(Optional ByVal Source As Integer = 0)
        If RelMode Then
            DataRead = DataRead - RelData(Source)
        Else
            RelData(Source) = DataRead
        End If
    End Sub

    ''' <summary>
    ''' Sends one command of the LT51 command language (cbxLT51Cmd's list and the LT51: lines):
    ''' CONFIG reads the unit's configuration, graph and readings; READ1 to READ3 print a reading,
    ''' checked against ":limit[:limit]" when given; TXLEVEL:, TXFREQ: and CENTERFREQ: take numbers;
    ''' every other SETTING:OPTION is looked up in the ConfigString and ConfigValue tables. Of three
    ''' parts the last two name the setting and its option.
    ''' </summary>
    Public Sub SendLT51Cmd(ByVal Command As String)
        Dim Parts() As String = Command.Trim().Split(":"c)
        Dim Bytes() As Byte
        Select Case Parts(0).ToUpper()
            Case "CONFIG"
                TxPCMEMWRITECMD(Me, CONFIGLT51CMD, 0, 0, 0, 0)
                Dim Ofs As Integer = NumConfigs + Num_X_Values
                Array.Copy(RxData, ConfigData, Math.Min(CInt(NumConfigs), ConfigData.Length))
                For i As Integer = 0 To Num_X_Values - 1
                    GraphData(i) = RxData(NumConfigs + i)
                Next
                CenterFreq = BitConverter.ToInt32(RxData, Ofs)
                TxFreq = BitConverter.ToInt32(RxData, Ofs + 4)
                TxLevel = BitConverter.ToInt16(RxData, Ofs + 8)
                For i As Integer = 0 To 2
                    DMMMeter(i) = BitConverter.ToInt32(RxData, Ofs + 10 + 4 * i)
                Next
                StartFreq = BitConverter.ToInt32(RxData, Ofs + 22)
                MkrPos = GRAPH_X_OFS + ConfigData(MKR)
                picConfigScreen.Refresh()
            Case "READ1", "READ2", "READ3"
                Dim Source As Integer = Val(Mid(Parts(0), 5))
                TxPCMEMREADCMD(Me, READDATA1CMD + Source - 1, 0, 0, 4)
                DataRead = BitConverter.ToInt32(RxData, 0) / 1000
                updateRELData(Source)
                printDebug(VB6.Format(DataRead, "0.000") & ",")
                If Parts.Length > 1 Then
                    ' The limits as SendINSTRCmd reads them: one gives ±Tolerance around 0, two
                    ' give the range between them.
                    Tolerance = Val(Parts(1))
                    Nominal = 0
                    If Parts.Length > 2 Then
                        Tolerance = (Val(Parts(2)) - Tolerance) / 2
                        Nominal = Val(Parts(2)) - Tolerance
                    End If
                    checkTolerance()
                End If
            Case "TXLEVEL"
                TxLevel = CShort(Val(Parts(1)) * 100)
                Bytes = BitConverter.GetBytes(TxLevel)
                TxPCMEMWRITECMD(Me, CONFIGTXLEVELCMD, Bytes(0), Bytes(1), 0, 0)
            Case "TXFREQ"
                TxFreq = Val(Parts(1))
                Bytes = BitConverter.GetBytes(TxFreq)
                TxPCMEMWRITECMD(Me, CONFIGTXFREQCMD, Bytes(0), Bytes(1), Bytes(2), Bytes(3))
            Case "CENTERFREQ"
                CenterFreq = Val(Parts(1))
                Bytes = BitConverter.GetBytes(CenterFreq)
                TxPCMEMWRITECMD(Me, CONFIGCENTERFREQCMD, Bytes(0), Bytes(1), Bytes(2), Bytes(3))
            Case Else
                Dim Slot As Byte
                Dim Value As Integer
                Dim Opt As String = Parts(Parts.Length - 1).Trim()
                Try
                    If Parts.Length < 2 Then Throw New LT51Exception("Error:  " & Command & " is not an LT51 command")
                    Slot = findConfig(Parts(Parts.Length - 2))
                    If Not IsNumeric(Opt) Then Value = findConfig(Opt)
                Catch ex As LT51Exception
                    ' Reported, and nothing is sent: a calibration goes on with its next line.
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
                If IsNumeric(Opt) AndAlso Slot = DECIMATION Then
                    ' A bandwidth in Hz: the finest resolution whose graph still spans it.
                    Value = 0
                    While Value < MAXDECIMATION AndAlso FreqRes(Value + 1) * Num_X_Values >= Val(Opt)
                        Value = Value + 1
                    End While
                ElseIf IsNumeric(Opt) Then
                    Value = CByte(Val(Opt))
                End If
                TxPCMEMWRITECMD(Me, CONFIGSETTINGCMD, Slot, Value, 0, 0)
                ConfigData(Slot) = Value
        End Select
    End Sub

    ''' <summary>
    ''' Lists the plotted values of the graph or recorder on show, one item per marker position:
    ''' item i is the column at MkrPos GRAPH_X_OFS + i.
    ''' </summary>
    Public Sub UpdateGraphValues()
        Dim Sample As Integer
        lstGraphValues.Items.Clear()
        If LCDDisplay = LCDRECORDERDISPLAY Then
            For i As Integer = 0 To NUM_X_RECVALUES - 1
                Sample = Int(RecGraphXStart + RecGraphXScale * i)
                If Sample >= NumRecorderResults Then Exit For
                lstGraphValues.Items.Add(DisplayDateTime(StartYear, StartMonth, StartDay, Sample * RecSamplingInterval(ConfigData(RECINTERVAL))) & vbTab & _
                    VB6.Format(BitConverter.ToInt16(RecResultArray, 2 * Sample) / 100, "0.00"))
            Next
        ElseIf LCDDisplay = LCDGRAPHDISPLAY Then
            For i As Integer = 0 To Num_X_Values - 1
                lstGraphValues.Items.Add(formatFREQ5(StartFreq + FreqRes(ConfigData(DECIMATION)) * i) & " kHz" & vbTab & _
                    VB6.Format(GraphData(i) / 100, "0.00") & getYAXISUnits())
            Next
        End If
        lstGraphValues.Visible = lstGraphValues.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Reads an LT51 recorder .bin file: the saved-test header (date, time, frequencies, level and
    ''' configs), the 4-byte count at FLASHCOUNT_OFS and the Int16 results from FLASHRESULT_OFS.
    ''' </summary>
    Public Sub Read_RecorderFile(ByVal FileName As String)
        Try
            Dim Record() As Byte = System.IO.File.ReadAllBytes(FileName)
            If Record.Length < FLASHRESULT_OFS Then Throw New LT51Exception("Error:  " & FileName & " is not an LT51 recorder file")
            Dim Count As UInt32 = BitConverter.ToUInt32(Record, FLASHCOUNT_OFS)
            If Record.Length < FLASHRESULT_OFS + 2L * Count Then
                Throw New LT51Exception("Error:  " & FileName & " holds fewer than its " & Count & " results")
            End If
            Dim Header As String = System.Text.Encoding.ASCII.GetString(Record, 0, HEADER_SPACE)
            StartDay = Val(Mid(Header, DAY_OFS + 1, 2))
            StartMonth = Val(Mid(Header, MONTH_OFS + 1, 2))
            StartYear = Val(Mid(Header, YEAR_OFS + 1, 2))
            StartHrs = Val(Mid(Header, HOURS_OFS + 1, 2))
            StartMins = Val(Mid(Header, MINUTES_OFS + 1, 2))
            StartSecs = Val(Mid(Header, SECONDS_OFS + 1, 2))
            StartTime = StartHrs * 3600 + StartMins * 60 + StartSecs
            CenterFreq = BitConverter.ToInt32(Record, CENTERFREQ_OFS)
            TxFreq = BitConverter.ToInt32(Record, TXFREQ_OFS)
            TxLevel = BitConverter.ToInt16(Record, TXLEVEL_OFS)
            Array.Copy(Record, CONFIG_OFS, ConfigData, 0, NUM_SAVE_CONFIGS)
            NumRecorderResults = Count
            ReDim RecResultArray(2 * Count + 1)
            Array.Copy(Record, FLASHRESULT_OFS, RecResultArray, 0, 2 * Count)
            LCDDisplay = LCDRECORDERDISPLAY
            RecZoom = 0
            RecGraphXStart = 0
            RecGraphXScale = NumRecorderResults / NUM_X_RECVALUES
            MkrPos = 152
            UpdateGraphValues()
            picLCDScreen.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub picLCDScreen_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picLCDScreen.Paint
        Try
            paint_LCDScreen(e.Graphics)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub picProgress_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picProgress.Paint
        UpdateStatus(picProgress, e)
    End Sub

    ''' <summary>
    ''' The Upload tab's actions: the unit's screen, then the DMM, graph and recorder lists, whose
    ''' numbers DMMLIST, GRAPHLIST and RECORDERLIST follow the item order.
    ''' </summary>
    Private Sub cbxUpload_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxUpload.SelectedIndexChanged
        Try
            If cbxUpload.SelectedIndex = 0 Then
                TxPCUPLOADSCREENCMD(Me)
            ElseIf cbxUpload.SelectedIndex > 0 Then
                TxPCRECALLSAVELISTCMD(Me, CByte(cbxUpload.SelectedIndex - 1))
                UploadResults(Me)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recalls the chosen saved test and takes its record apart: the header (CENTERFREQ_OFS,
    ''' TXFREQ_OFS, TXLEVEL_OFS, the configs from CONFIG_OFS), then a DMM test's three readings
    ''' from RESULT_OFS, or a graph's points from RESULT_OFS and its readings from DSPValue_Ofs.
    ''' </summary>
    Private Sub lstSavedTests_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSavedTests.SelectedIndexChanged
        Try
            If lstSavedTests.SelectedIndex < 0 Then Exit Sub
            Selectedtest = lstSavedTests.SelectedIndex + 1
            TxPCRECALLRESULTCMD(Me, Selectedtest)
            CenterFreq = BitConverter.ToInt32(RxData, CENTERFREQ_OFS)
            TxFreq = BitConverter.ToInt32(RxData, TXFREQ_OFS)
            TxLevel = BitConverter.ToInt16(RxData, TXLEVEL_OFS)
            Array.Copy(RxData, CONFIG_OFS, ConfigData, 0, NUM_SAVE_CONFIGS)
            ' The same test TxPCRECALLRESULTCMD makes to choose the record's size.
            If SavedTestListMeasMode(Selectedtest) And DMMMODE Then
                For i As Integer = 0 To 2
                    DMMMeter(i) = BitConverter.ToInt32(RxData, RESULT_OFS + 4 * i)
                Next
                LCDDisplay = LCDDMMDISPLAY
            Else
                For i As Integer = 0 To Num_X_Values - 1
                    GraphData(i) = BitConverter.ToInt16(RxData, RESULT_OFS + 2 * i)
                Next
                For i As Integer = 0 To 2
                    DMMMeter(i) = If(DSPValue_Ofs + 4 * i + 4 <= RESULT_OFS + Graph_Space, BitConverter.ToInt32(RxData, DSPValue_Ofs + 4 * i), -1)
                Next
                StartFreq = If(CenterFreq > 0, CenterFreq - FreqRes(ConfigData(DECIMATION)) * Num_X_Values / 2, 0)
                MkrPos = GRAPH_X_OFS + ConfigData(MKR)
                LCDDisplay = LCDGRAPHDISPLAY
            End If
            UpdateGraphValues()
            picLCDScreen.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub lstGraphValues_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstGraphValues.SelectedIndexChanged
        If lstGraphValues.SelectedIndex < 0 Then Exit Sub
        MkrPos = GRAPH_X_OFS + lstGraphValues.SelectedIndex
        picLCDScreen.Refresh()
    End Sub

    ''' <summary>&lt;&lt;, &lt;, &gt; and &gt;&gt; move the marker to the first, previous, next and last value.</summary>
    Private Sub btnMarker_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHome.Click, btnLeft.Click, btnRight.Click, btnEnd.Click
        Dim Index As Integer = MkrPos - GRAPH_X_OFS
        If sender Is btnHome Then Index = 0
        If sender Is btnLeft Then Index = Index - 1
        If sender Is btnRight Then Index = Index + 1
        If sender Is btnEnd Then Index = lstGraphValues.Items.Count - 1
        lstGraphValues.SelectedIndex = Math.Max(0, Math.Min(lstGraphValues.Items.Count - 1, Index))
    End Sub

    Private Sub btnCopyValues_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyValues.Click
        Clipboard.SetText(String.Join(vbCrLf, lstGraphValues.Items.Cast(Of String)()))
    End Sub

    ''' <summary>Draws the picture's screen into a bitmap through its own paint routine.</summary>
    Private Function ScreenImage(ByVal pic As PictureBox, ByVal Paint As Action(Of Graphics)) As Bitmap
        Dim Image As New Bitmap(pic.Width, pic.Height)
        Using gr As Graphics = Graphics.FromImage(Image)
            gr.Clear(pic.BackColor)
            Paint(gr)
        End Using
        Return Image
    End Function

    Private Sub btnCopyImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyImage.Click
        Clipboard.SetImage(ScreenImage(picLCDScreen, AddressOf paint_LCDScreen))
    End Sub

    Private Sub btnCopyConfigImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyConfigImg.Click
        Clipboard.SetImage(ScreenImage(picConfigScreen, AddressOf paint_ConfigScreen))
    End Sub

    ''' <summary>Writes the values of the test on show, as its drawing lists them, to a CSV file.</summary>
    Private Sub btnSaveTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveTest.Click
        Try
            ' Cleared first, so that a cancelled dialog leaves it empty and writes nothing.
            CurrentFilename = ""
            Save_File()
            If CurrentFilename = "" Then Exit Sub
            TestSaveString = ""
            ScreenImage(picLCDScreen, AddressOf paint_LCDScreen).Dispose()
            System.IO.File.WriteAllText(CurrentFilename, TestSaveString)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub picConfigScreen_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picConfigScreen.Paint
        Try
            paint_ConfigScreen(e.Graphics)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCmdFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCmdFile.Click
        Open_File("LT51 Command Files (*.txt)|*.txt|All Files (*.*)|*.*")
        txtCmdFile.Text = CurrentFilename
    End Sub

    ''' <summary>Passes each line of the command file to parseInstrCommand until the end or Cancel.</summary>
    Private Sub btnRunCmdFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunCmdFile.Click
        ComPortCancel = False
        Try
            For Each CmdLine As String In System.IO.File.ReadAllLines(txtCmdFile.Text)
                Application.DoEvents()
                If ComPortCancel Then Exit For
                parseInstrCommand(CmdLine)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCancelCmds_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelCmds.Click
        ComPortCancel = True
    End Sub

    Private Sub btnSelectMicroCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectMicroCode.Click
        Open_File("TI-TXT Files (*.txt)|*.txt|Intel HEX Files (*.hex)|*.hex")
        txtMicroCodeFile.Text = CurrentFilename
    End Sub

    Private Sub btnSelectDSPCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectDSPCode.Click
        Open_File("DSP Files (*.ldr)|*.ldr|All Files (*.*)|*.*")
        txtDSPCodeFile.Text = CurrentFilename
    End Sub

    ''' <summary>The two Program buttons, and Auto Update: the chosen micro file, then the DSP file.</summary>
    Private Sub btnProgram_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProgramMicro.Click, btnProgramDSP.Click, btnAutoUpdate.Click
        Try
            If sender IsNot btnProgramDSP Then ProgramMicro()
            If sender IsNot btnProgramMicro Then ProgramDSP()
        Catch ex As Exception
            txtInfo.Text = txtInfo.Text & ex.Message
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Programs the micro through its bootstrap loader: mass erase, the erased chip's password
    ''' (32 bytes of FF), then the file's blocks; with Verify ticked the blocks are read back.
    ''' </summary>
    Private Sub ProgramMicro()
        txtInfo.Text = "Programming " & txtMicroCodeFile.Text & vbCrLf
        openCOMPort(Me)
        Try
            If BSLTxRx(Me, BSL_MASSERASE, &HFFFE, 0) <> BSL_ACK Then Throw New LT51Exception("Error:  Cannot erase the micro")
            For i As Integer = 0 To 31
                TxBlkOut(i) = &HFF
            Next
            TxBlkLen = 32
            If BSLTxRx(Me, BSL_TXPWORD, &HFFE0, 32) <> BSL_ACK Then Throw New LT51Exception("Error:  Password not accepted")
            MicroFile(PROGRAM)
            If chbVerifyMicro.Checked Then
                txtInfo.Text = txtInfo.Text & "programmed, verifying "
                MicroFile(VERIFY)
            End If
        Finally
            ProgressPercent = 0
            SerialPortUSB.Close()
        End Try
        txtInfo.Text = txtInfo.Text & "OK" & vbCrLf
    End Sub

    Private Sub MicroFile(ByVal Action As Byte)
        If LCase(Microsoft.VisualBasic.Right(txtMicroCodeFile.Text, 4)) = ".hex" Then
            parseHEXFile(Me, System.IO.File.OpenRead(txtMicroCodeFile.Text), Action, FileLen(txtMicroCodeFile.Text))
        Else
            parseTXTFile(Me, txtMicroCodeFile.Text, Action)
        End If
    End Sub

    ''' <summary>Reset: loads the micro's program counter with its reset vector.</summary>
    Private Sub btnResetMicro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetMicro.Click
        Try
            openCOMPort(Me)
            Try
                If BSLTxRx(Me, BSL_RXBLK, &HFFFE, 2) <> BSL_ACK Then Throw New LT51Exception("Error:  Cannot read the reset vector")
                If BSLTxRx(Me, BSL_LOADPC, RxBlkIn(0) + RxBlkIn(1) * 256, 0) <> BSL_ACK Then Throw New LT51Exception("Error:  Reset refused")
            Finally
                SerialPortUSB.Close()
            End Try
            txtInfo.Text = txtInfo.Text & "Micro reset" & vbCrLf
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Programs the DSP code as ProgCalFreqResp programs its table: PROGDSPCMD with the code's
    ''' length, DSPCODE_ERASED, the code, DSPCODE_PROG; with Verify ticked VERIFYDSPCMD and the code
    ''' again must be answered with DSPCODE_PROG.
    ''' </summary>
    Private Sub ProgramDSP()
        Dim Code() As Byte = System.IO.File.ReadAllBytes(txtDSPCodeFile.Text)
        txtInfo.Text = txtInfo.Text & "Programming DSP " & txtDSPCodeFile.Text & vbCrLf
        SendDSPCode(PROGDSPCMD, Code, "Error:  DSP not programmed")
        If chbVerifyDSP.Checked Then SendDSPCode(VERIFYDSPCMD, Code, "Error:  DSP code differs from " & txtDSPCodeFile.Text)
        txtInfo.Text = txtInfo.Text & Str(Code.Length) & " bytes OK" & vbCrLf
    End Sub

    Private Sub SendDSPCode(ByVal Cmd As Byte, ByVal Code() As Byte, ByVal Failure As String)
        openCOMPort(Me)
        Try
            SerialPortUSB.ReceivedBytesThreshold = 1
            SerialPortUSB.DiscardInBuffer()
            DSPEraseOk = False
            DSPProgOk = False
            tmrComms.Enabled = False
            TimerExpired = False
            tmrComms.Interval = 10000
            tmrComms.Enabled = True
            TxData(0) = Cmd
            TxData(1) = 0
            BitConverter.GetBytes(Code.Length).CopyTo(TxData, 2)
            SerialPortUSB.Write(TxData, 0, 6)
            If Cmd = PROGDSPCMD Then
                Do
                    Application.DoEvents()
                    If TimerExpired Then Throw New LT51Exception(" Timeout: LT51 Response")
                Loop Until DSPEraseOk
            End If
            A51Responds = False
            SerialPortUSB.Write(Code, 0, Code.Length)
            Do
                Application.DoEvents()
                If TimerExpired Then Throw New LT51Exception(Failure)
            Loop Until A51Responds
            If Not DSPProgOk Then Throw New LT51Exception(Failure)
        Finally
            tmrComms.Enabled = False
            SerialPortUSB.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Model, PCB Rev and Build Opt.: the chosen entry's number is written to its protected byte
    ''' the way txtPCBRevValue_Leave writes the PCB rev, and its label shows what the unit now holds.
    ''' The entry is read from SelectedItem: Windows updates Text only after this event.
    ''' </summary>
    Private Sub cbxFactory_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxModel.SelectionChangeCommitted, cbxPCBRev.SelectionChangeCommitted, cbxOpt.SelectionChangeCommitted
        Dim Box As ComboBox = sender
        Dim Address As Short = If(Box Is cbxModel, E2P_MODEL, If(Box Is cbxPCBRev, E2P_PCBREV, E2P_BUILDOPT))
        Try
            TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)
            TxPCEEPROMCMD(Me, EEPROMWRITECMD, Address, Val(Box.SelectedItem))
            TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)
            TxPCEEPROMCMD(Me, EEPROMREADCMD, Address, 1)
            If Box Is cbxModel Then lblModelValue.Text = myHex(RxData(0))
            If Box Is cbxPCBRev Then lblPCBRevValue.Text = VB6.Format(RxData(0), "00")
            If Box Is cbxOpt Then lblBuildOptValue.Text = myHex(RxData(0))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>Writes the test templates of every service that has an E2P_TEMPLATES address.</summary>
    Private Sub btnProgTemplates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProgTemplates.Click
        Try
            InitialiseTemplates()
            TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)
            ProgTemplate(Me, templateADSL2PLUSFreq, templateADSL2PLUSNoise, templateADSL2PLUSRLoss, templateADSL2PLUSLCL, templateADSL2PLUSILoss, templateADSL2PLUSNEXT, templateADSL2PLUSFEXT, E2P_TEMPLATES_ADSL2PLUS)
            ProgTemplate(Me, templateADSL2Freq, templateADSL2Noise, templateADSL2RLoss, templateADSL2LCL, templateADSL2ILoss, templateADSL2NEXT, templateADSL2FEXT, E2P_TEMPLATES_ADSL2)
            ProgTemplate(Me, templateADSLFreq, templateADSLNoise, templateADSLRLoss, templateADSLLCL, templateADSLILoss, templateADSLNEXT, templateADSLFEXT, E2P_TEMPLATES_ADSL)
            ProgTemplate(Me, templateSHDSLFreq, templateSHDSLNoise, templateSHDSLRLoss, templateSHDSLLCL, templateSHDSLILoss, templateSHDSLNEXT, templateSHDSLFEXT, E2P_TEMPLATES_SHDSL)
            ProgTemplate(Me, templatePOTSFreq, templatePOTSNoise, templatePOTSRLoss, templatePOTSLCL, templatePOTSILoss, templatePOTSNEXT, templatePOTSFEXT, E2P_TEMPLATES_POTS)
            TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>Clear RX Cal and Clear TX Cal: the clearing steps the two calibrations begin with.</summary>
    Private Sub btnClearCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearRxCal.Click, btnClearTxCal.Click
        Dim Rx As Boolean = sender Is btnClearRxCal
        Try
            txtDebugRAM.Text = "Clearing Calibration values....." + vbNewLine
            For FreqResp As Integer = 0 To 31
                If Rx Then CalRxFreqResponse(FreqResp) = 0 Else CalTxFreqResponse(FreqResp) = 64
            Next
            ProgCalFreqResp(Me, If(Rx, RXCAL, TXCAL))
            printDebugRAM("Finished" + vbNewLine)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
