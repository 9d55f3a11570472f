' Runs an instrument test script one line at a time and lets the user send LT51 commands from the
' form. parseInstrCommand picks a line's action from its leading keyword: it opens VISA sessions,
' sends commands to the LT51 or to a numbered instrument, sets the relative-mode flag, prompts the
' user, waits, or appends values to the debug text box. VISA sessions are kept in the vi slots,
' and SendINSTRCmd reads them, so a CONNECT:INSTR line must come before any INSTR line for the
' same slot. Nominal and Tolerance are set by SendINSTRCmd before checkTolerance reads them.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class frmLT51View
    ''' <summary>
    ''' Set to 1 once the default resource manager is open, so later CONNECT lines reuse defrm.
    ''' </summary>
    Dim VISAinterfaceOpen As Integer
    Dim defrm As Integer
    ''' <summary>
    ''' Session handles indexed by the single digit in CONNECT:INSTRn and INSTRn lines, slots 0 to
    ''' 4.
    ''' </summary>
    Dim vi(4) As Integer

    Dim DataRead As Single
    Dim RelMode As Boolean
    Dim ForStart As Single
    Dim DataStr As String
    ''' <summary>
    ''' Midpoint and half-width of the limit band from a "?:low:high" command.
    ''' </summary>
    Dim Nominal As Single
    Dim Tolerance As Single

	Friend WithEvents txtDebug As System.Windows.Forms.TextBox
	Friend WithEvents cbxLT51Cmd As System.Windows.Forms.ComboBox

#Region "Instrument Command Tester"

    'Sends an INSTR Command Out
    'Format: {(1-4),,(command to send)}
    '1-4 = Instrument select number for Control Comms,Comms1,Comms2,Comms3
    'MAY use '!' to comment. {,, text}
    Private Sub parseInstrCommand(ByRef InputLine As String)

        Dim OutputText As String


        ' CONNECT:INSTR is tested before INSTR, because an INSTR test would also match it.
        If InStr(1, Mid$(InputLine, 1, 13), "CONNECT:INSTR", CompareMethod.Text) Then

            Dim rd As New VB6.FixedLengthString(200)

            Dim ResourceName As String

            If VISAinterfaceOpen = 0 Then
                Call viOpenDefaultRM(defrm)
                VISAinterfaceOpen = 1
            End If

            ' In "CONNECT:INSTR2,GPIB0::5::INSTR", character 14 is the slot "2", the resource name
            ' starts at character 16, and characters 9 to 14 ("INSTR2") label the reply in the
            ' debug box.
            ResourceName = Mid$(InputLine, 16)
            viOpen(defrm, ResourceName, 0, 0, vi(CByte(Mid$(InputLine, 14, 1))))

            ' Serial (ASRL) resources get no *RST or *IDN? query, and the reply text is only "COM
            ' port".
            If InStr(Mid$(InputLine, 16, 4), "ASRL", CompareMethod.Text) Then
                rd.Value = "COM port"
            Else
                viVPrintf(vi(CByte(Mid$(InputLine, 14, 1))), "*RST" & vbLf, 0)
                viVPrintf(vi(CByte(Mid$(InputLine, 14, 1))), "*IDN?" & vbLf, 0)
                viVScanf(vi(CByte(Mid$(InputLine, 14, 1))), "%t", rd.Value)
            End If

            txtDebug.SelectionStart = Len(txtDebug.Text)
            txtDebug.SelectedText = Mid$(InputLine, 9, 6) & "," & rd.Value & vbCrLf

        ElseIf InStr(1, Mid$(InputLine, 1, 4), "LT51", CompareMethod.Text) Then
            SendLT51Cmd(Mid$(InputLine, 6))
        ElseIf InStr(1, Mid$(InputLine, 1, 5), "INSTR", CompareMethod.Text) Then
            ' "INSTR1,MEAS?" takes slot 1 from character 6 and sends "MEAS?" from character 8.
            SendINSTRCmd((Mid$(InputLine, 8)), CByte(Mid$(InputLine, 6, 1)))
        ElseIf InStr(1, Mid$(InputLine, 1, 7), "RELMODE", CompareMethod.Text) Then

            If InStr(1, Mid$(InputLine, 9, 2), "ON", CompareMethod.Text) Then
                RelMode = True
            Else
                RelMode = False
            End If

        ElseIf InStr(1, Mid$(InputLine, 1, 10), "NEXTPROMPT", CompareMethod.Text) Then
            MsgBox(Mid$(InputLine, 12))

        ElseIf InStr(1, Mid$(InputLine, 1, 6), "INPUT", CompareMethod.Text) Then
            OutputText = InputBox(Mid$(InputLine, 7))
            printDebug(OutputText & ",")

        ElseIf InStr(1, Mid$(InputLine, 1, 5), "DELAY", CompareMethod.Text) Then
            Dim time As Integer
            time = Val(Mid$(InputLine, 7))
            CommsDelay(Me, time)

        ElseIf InStr(1, Mid$(InputLine, 1, 5), "PRINT", CompareMethod.Text) Then
            Dim str As String
            str = Mid$(InputLine, 7)
            If InStr(1, str, "NEWLINE", CompareMethod.Text) Then
                printDebug(vbCrLf)
            ElseIf InStr(1, str, "VALUE", CompareMethod.Text) Then
                ' The search starts at character 7, past "VALUE,". FORVBLEHZ and FORVBLEDB are
                ' tested before FORVBLE because each of them contains FORVBLE.
                If InStr(7, str, "FORVBLEHZ", CompareMethod.Text) Then
                    printDebug(VB6.Format(ForStart, "0") & " Hz" & ",")
                ElseIf InStr(7, str, "FORVBLEDB", CompareMethod.Text) Then
                    printDebug(VB6.Format(ForStart, "0") & " dBm" & ",")
                ElseIf InStr(7, str, "FORVBLE", CompareMethod.Text) Then
                    printDebug(VB6.Format(ForStart, "0") & ",")
                ElseIf InStr(7, str, "TXLEVEL", CompareMethod.Text) Then
                    ' TxLevel is held in hundredths, so 1250 prints as "12.50 dBm".
                    printDebug(VB6.Format(TxLevel / 100, "0.00") & " dBm" & ",")
                ElseIf InStr(7, str, "TXFREQ", CompareMethod.Text) Then
                    printDebug(VB6.Format(TxFreq, "0") & " Hz" & ",")
                ElseIf InStr(7, str, "CENTERFREQ", CompareMethod.Text) Then
                    printDebug(VB6.Format(CenterFreq, "0") & " Hz" & ",")
                Else
                    Dim configNum As Byte
                    Dim val As Byte
                    ' Any other name is looked up with findConfig, and the matching ConfigData
                    ' byte is printed.
                    configNum = findConfig(Mid$(str, 7))
                    val = ConfigData(configNum)
                    printDebug(VB6.Format(val, "") & ",")
                End If
            ElseIf InStr(1, str, "TEXT", CompareMethod.Text) Then
                ' Text starts after "TEXT,". The NEWLINE and VALUE tests run first and search the
                ' whole line, so they take priority.
                printDebug(Mid$(str, 6) & ",")
            End If
        Else
        End If
    End Sub
    Private Sub printDebug(ByVal str As String)
        ' Moving the caret to the end makes SelectedText append the text instead of replacing a
        ' selection.
        txtDebug.SelectionStart = Len(txtDebug.Text)
        txtDebug.SelectedText = str
    End Sub
    Private Sub printDebugRAM(ByVal str As String)
        txtDebugRAM.SelectionStart = Len(txtDebugRAM.Text)
        txtDebugRAM.SelectedText = str
    End Sub

    Private Sub SendINSTRCmd(ByVal StrCommand As String, ByVal instr As Byte)
        Dim StrData As New VB6.FixedLengthString(200)
        Dim al As Short
        Dim LookingForData As Boolean

        LookingForData = False
        ' "MEAS?:9.5:10.5" gives low 9.5 and high 10.5, so Tolerance = 0.5 and Nominal = 10.0.
        ' With no second colon, Tolerance keeps the low value and Nominal stays 0. In this mode
        ' the command actually sent is always READ?.
        If Mid$(StrCommand, 5, 1) = "?" And Mid$(StrCommand, 6, 1) = ":" Then
            Tolerance = Val(Mid$(StrCommand, 7))
            Nominal = 0
            For al = 7 To Len(StrCommand)
                If Mid$(StrCommand, al, 1) = ":" Then
                    Tolerance = (Val(Mid$(StrCommand, al + 1)) - Tolerance) / 2
                    Nominal = Val(Mid$(StrCommand, al + 1)) - Tolerance
                    ' Setting the counter to the length ends the loop after the first colon found.
                    al = Len(StrCommand)
                End If
            Next al
            StrCommand = "READ?"
            LookingForData = True
        End If
        viVPrintf(vi(instr), StrCommand & vbLf, 0)
        ' Only commands ending in "?" get a reply read, parsed with Val and printed to three
        ' decimals.
        If Microsoft.VisualBasic.Right(StrCommand, 1) = "?" Then
            viVScanf(vi(instr), "%t", StrData.Value)

            DataRead = Val(StrData.Value)
            updateRELData()
            printDebug(VB6.Format(DataRead, "0.000") & ",")
            If LookingForData Then
                checkTolerance()
            End If
        End If
    End Sub
    Private Sub checkTolerance()
        If (DataRead > (Nominal + Tolerance)) Or (DataRead < (Nominal - Tolerance)) Then
            ' Above a half-width of 5, the upper limit is printed; otherwise ± and the tolerance
            ' are printed, for example "< ±0.50". Readings outside the band get a "*** > " prefix.
            If Tolerance > 5 Then
                DataStr = "*** > " & VB6.Format(Nominal + Tolerance, "0.0")
            Else
                DataStr = "*** > " & Chr(177) & VB6.Format(Tolerance, "0.00")
            End If
        Else
            If Tolerance > 5 Then
                DataStr = "< " & VB6.Format(Nominal + Tolerance, "0.0")
            Else
                DataStr = "< " & Chr(177) & VB6.Format(Tolerance, "0.00")
            End If
        End If
        printDebug(DataStr & ",")
    End Sub


    ''' <summary>
    ''' Runs both when a list item is selected and when the Send button is clicked, so choosing an
    ''' item sends it at once.
    ''' </summary>
    Private Sub cbxLT51Cmd_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxLT51Cmd.SelectedIndexChanged, btnSendCmd.Click

        Try
            If Not (cbxLT51Cmd.Text = "") Then
                Dim UserInput As String
                UserInput = ""
                If cbxLT51Cmd.Text = "CENTERFREQ:" Or _
                cbxLT51Cmd.Text = "TXFREQ:" Or _
                cbxLT51Cmd.Text = "TXLEVEL:" Or _
                cbxLT51Cmd.Text = "BW:" Or _
                cbxLT51Cmd.Text = "SPAN:" Or _
                cbxLT51Cmd.Text = "MKR:" Or _
                cbxLT51Cmd.Text = "IPNOISETHRES:" Or _
                cbxLT51Cmd.Text = "HORIZOFS:" Or _
                cbxLT51Cmd.Text = "VERTOFS:" Or _
                cbxLT51Cmd.Text = "ERASE64KSECTOR:" Then
                    ' Commands ending in ":" take a typed value appended to them. If the prompt is
                    ' cancelled, the command is sent with nothing after it.
                    UserInput = InputBox("Enter Value:", cbxLT51Cmd.Text)
                End If
                SendLT51Cmd(cbxLT51Cmd.Text & UserInput)
                printDebug(vbCrLf)

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub


    Private Sub btnLT51Update_clicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnUpdateLT51.Click

        Try
                ' Exceptions from SendLT51Cmd are shown in a message box rather than passed on.
                SendLT51Cmd("CONFIG")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


#End Region

 End Class
