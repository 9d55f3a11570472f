' A form for inspecting a connected device's RAM symbols and its factory EEPROM settings. The
' symbol list is built from a listing file, one format for each sort order, and picking an entry
' sends a memory read whose bytes are prepended to txtDebugRAM. Every device call is followed by a
' PCSYNCok check before RxData is read. Writes to the protected EEPROM area are wrapped in
' unprotect and protect commands. Selecting the Factory tab reloads the list, fills the combo
' boxes and reads the stored model, PCB Rev, build options and serial number.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class frmLT51View
    ''' <summary>
    ''' Shared by Open_File and Save_File: it seeds each dialog's default name and receives the name
    ''' the dialog returns.
    ''' </summary>
    Dim CurrentFilename As String ' name of current file

    ''' <summary>
    ''' Controls declared WithEvents so the Handles clauses below can attach to them.
    ''' </summary>
    Friend WithEvents boxOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents boxSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtDebugRAM As System.Windows.Forms.TextBox
    Friend WithEvents lblBuildOptValue As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoValue As System.Windows.Forms.Label
    Friend WithEvents lblModelValue As System.Windows.Forms.Label
    Friend WithEvents lblPCBRevValue As System.Windows.Forms.Label
    Friend WithEvents txtSerialNoValue As System.Windows.Forms.TextBox
    Friend WithEvents cbxOpt As System.Windows.Forms.ComboBox
    Friend WithEvents cbxPCBRev As System.Windows.Forms.ComboBox
    Friend WithEvents cbxModel As System.Windows.Forms.ComboBox
    Friend WithEvents optSortName As System.Windows.Forms.RadioButton
    Friend WithEvents optSortAddress As System.Windows.Forms.RadioButton
    Friend WithEvents lstSymbols As System.Windows.Forms.ListBox
    Friend WithEvents lblEepromValue As System.Windows.Forms.Label
    Friend WithEvents txtEepromValue As System.Windows.Forms.TextBox
    Friend WithEvents txtEepromAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtPCBRevValue As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Parses page, start and length out of the selected list text, reads that memory and prepends
    ''' a formatted dump to txtDebugRAM, so the newest read appears at the top.
    ''' </summary>
    Private Sub lstSymbols_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSymbols.SelectedIndexChanged

        Dim TheSymbol As String
        Dim Symbol_StartPage As Byte
        Dim Symbol_Page As Byte
        Dim Symbol_Offset As Short
        Dim Symbol_Bytes As Byte
        Dim OutputString As String

        Try
            ' The layout of this text depends on which sort option built the list, so both
            ' branches below must match the Items.Add formats in the two CheckedChanged handlers.
            TheSymbol = lstSymbols.Text
            OutputString = TheSymbol & " :" & vbNewLine

            ' read symbols RAM
            If optSortAddress.Checked Then
                ' sorted by address
                Symbol_Bytes = Val("&H" & Mid(TheSymbol, 8, 2))
                Symbol_Page = Val("&H" & Microsoft.VisualBasic.Left(TheSymbol, 2))
                Symbol_StartPage = Val("&H" & Mid(TheSymbol, 3, 2))
            Else ' sorted by name
                ' Name-sorted items look like "name  1C04  010". The loop stops on the first
                ' space, and the name part must contain no space for the later offsets to land.
                Symbol_Offset = 0
                Do
                    Symbol_Offset = Symbol_Offset + 1
                Loop While Mid(TheSymbol, Symbol_Offset, 1) <> " "
                ' Offset now points at the second separator space. For "count  1C04  010" it is 7,
                ' so the page is at 8, the start at 10 and the size digits at 15.
                Symbol_Offset = Symbol_Offset + 1
                ' get bytes
                Symbol_Bytes = Val("&H" & Mid(TheSymbol, Symbol_Offset + 8, 2))
                Symbol_Page = Val("&H" & Mid(TheSymbol, Symbol_Offset + 1, 2))
                Symbol_StartPage = Val("&H" & Mid(TheSymbol, Symbol_Offset + 3, 2))
            End If

            TxPCMEMREADCMD(Me, MEMREADCMD, Symbol_Page, Symbol_StartPage, Symbol_Bytes)

            ' When PCSYNCok is false, only the header line is prepended and RxData is not read.
            If PCSYNCok Then

                Symbol_Offset = 0

                Select Case Symbol_Bytes
                    ' Two- and four-byte symbols are printed from the highest received byte down,
                    ' as a single value. Any other length is dumped in received order.
                    Case 2
                        OutputString = OutputString & myHex(RxData(1)) & myHex(RxData(0)) & " "
                    Case 4
                        OutputString = OutputString & myHex(RxData(3)) & myHex(RxData(2)) & myHex(RxData(1)) & myHex(RxData(0)) & " "
                    Case Else
                        While (Symbol_Offset < Symbol_Bytes)
                            OutputString = OutputString & myHex(RxData(Symbol_Offset)) & " "
                            ' Breaks the dump after every 16th byte.
                            If ((Symbol_Offset + 1) Mod 16 = 0) Then
                                OutputString = OutputString & vbNewLine
                            End If
                            Symbol_Offset = Symbol_Offset + 1
                        End While
                End Select
                OutputString = OutputString & vbNewLine & vbNewLine
            End If
            txtDebugRAM.Text = OutputString & txtDebugRAM.Text

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds lstSymbols in address-first order. Both radio buttons raise CheckedChanged on a
    ''' toggle, so the reload runs only for the one becoming checked.
    ''' </summary>
    Private Sub optSortAddress_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSortAddress.CheckedChanged
        Dim CurrentListItem As String
        Dim TheSymbolName As String
        Try
            ' eventSender is late-bound here, which Option Strict Off allows.
            If eventSender.checked Then
                Dim SourceFileName As String
                Dim SourceFileMode As String
                Dim SourceFileNumber As Short
                SourceFileName = "c:\a51\code\MSP430\a51.lst"
                SourceFileMode = "I"
                ' OpenFile is given file number 1, and the EOF, LineInput and FileClose calls
                ' below use that literal number, so the two must stay in step.
                SourceFileNumber = 1
                If OpenFile(SourceFileName, SourceFileMode, SourceFileNumber) Then
                    lstSymbols.Items.Clear()
                    While Not EOF(1) ' Loop until end of file.
                        CurrentListItem = LineInput(1) ' Read line into variable.
                        ' The five characters at column 18 hold the section tag. Only .bss and
                        ' .data lines become list entries, and all other lines are skipped.
                        TheSymbolName = Mid(CurrentListItem, 18, 5)
                        If Microsoft.VisualBasic.Left(TheSymbolName, 4) = ".bss" Then
                            lstSymbols.Items.Add(Mid(CurrentListItem, 5, 4) & "  " & Mid(CurrentListItem, 28, 3) & "  " & Mid(CurrentListItem, 32))
                        Else ' check for ".data"
                            If TheSymbolName = ".data" Then
                                ' On .data lines the size and name fields sit one column further
                                ' right than on .bss lines, hence 29 and 33 instead of 28 and 32.
                                lstSymbols.Items.Add(Mid(CurrentListItem, 5, 4) & "  " & Mid(CurrentListItem, 29, 3) & "  " & Mid(CurrentListItem, 33))
                            End If
                        End If
                    End While
                End If
            End If
        Catch exc As Exception
            MsgBox(exc.Message)
        Finally
            FileClose(1) ' Close file.
        End Try
    End Sub

    ''' <summary>
    ''' Same listing scan as the address sort, but each entry puts the name first, then the address
    ''' and size, which lstSymbols_SelectedIndexChanged parses by locating the first space.
    ''' </summary>
    Private Sub optSortName_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSortName.CheckedChanged
        Dim CurrentListItem As String
        Dim TheSymbolName As String
        Try
            If eventSender.checked Then
                Dim SourceFileName As String
                Dim SourceFileMode As String
                Dim SourceFileNumber As Short
                SourceFileName = "c:\a51\code\MSP430\a51.lst"
                SourceFileMode = "I"
                SourceFileNumber = 1
                If OpenFile(SourceFileName, SourceFileMode, SourceFileNumber) Then
                    lstSymbols.Items.Clear()
                    While Not EOF(1) ' Loop until end of file.
                        CurrentListItem = LineInput(1) ' Read line into variable.
                        TheSymbolName = Mid(CurrentListItem, 18, 5)
                        If Microsoft.VisualBasic.Left(TheSymbolName, 4) = ".bss" Then
                            lstSymbols.Items.Add(Mid(CurrentListItem, 32) & "  " & Mid(CurrentListItem, 5, 4) & "  " & Mid(CurrentListItem, 28, 3))
                        Else ' check for ".data"
                            If TheSymbolName = ".data" Then
                                lstSymbols.Items.Add(Mid(CurrentListItem, 33) & "  " & Mid(CurrentListItem, 5, 4) & "  " & Mid(CurrentListItem, 29, 3))
                            End If
                        End If
                    End While
                End If
            End If
        Catch exc As Exception
            MsgBox(exc.Message)
        Finally
            FileClose(1) ' Close file.
        End Try
    End Sub

    Private Sub txtPCBRevValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPCBRevValue.Leave
        ' PCBRev change
        Try
            ' Unprotect and protect bracket every write to the protected area; the write must sit between
            ' them.
            TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)

            ' Pads the entry to two digits, so "5" becomes "05", and Val then writes the byte 5.
            txtPCBRevValue.Text = VB6.Format(txtPCBRevValue.Text, "00")
            TxPCEEPROMCMD(Me, EEPROMWRITECMD, E2P_PCBREV, Val(txtPCBRevValue.Text))

            TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the serial number as two bytes, low byte first, then reads both back so the label
    ''' shows what the EEPROM actually holds.
    ''' </summary>
    Private Sub txtSerialNoValue_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSerialNoValue.Leave
        ' write Serial No to EEPROM first
        Dim WriteData As Byte
        Try
            TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)

            txtSerialNoValue.Text = VB6.Format(txtSerialNoValue.Text, "00000")
            ' For 12345 (&H3039) the low byte is &H39 (57) and the high byte, below, is 12345 \
            ' 256 = 48. Values above 65535 lose their upper bits: 70000 is stored as 112 and 17
            ' and reads back as 04464.
            WriteData = Val(txtSerialNoValue.Text) And 255

            TxPCEEPROMCMD(Me, EEPROMWRITECMD, E2P_SERIALNO, WriteData)

            WriteData = (Val(txtSerialNoValue.Text) \ 256) And 255
            TxPCEEPROMCMD(Me, EEPROMWRITECMD, E2P_SERIALNO + 1, WriteData)

            TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)

            ' The read-back happens after protection is restored, so the label reflects the
            ' committed value.
            TxPCEEPROMCMD(Me, EEPROMREADCMD, E2P_SERIALNO, 2)

            If PCSYNCok Then
                lblSerialNoValue.Text = VB6.Format(((RxData(1) * 256) + RxData(0)), "00000")
            End If

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The address box is parsed as hex through the "&amp;h" prefix, so "1800" means 6144. A single
    ''' byte is read and shown in hex.
    ''' </summary>
    Private Sub cmdRead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEepromRead.Click
        ' read eeprom at address and display results
        Try
            TxPCEEPROMCMD(Me, EEPROMREADCMD, Val("&h" & txtEepromAddress.Text), 1)

            If PCSYNCok Then lblEepromValue.Text = Format(Hex(RxData(0)), "")
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The address is hex but the value is parsed as decimal, so entering "20" writes &amp;H14. The
    ''' protect bracket is used only when the address is in the protected range.
    ''' </summary>
    Private Sub cmdWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEepromWrite.Click
        ' write to eeprom at address
        Try
            ' E2P_PROTECTED is &H1800, where the protected area starts; the model, PCB Rev, build options
            ' and serial number live at &H1800-&H1804.
            If Val("&h" & txtEepromAddress.Text) >= E2P_PROTECTED Then
                ' Answering No leaves the EEPROM untouched and skips the read-back.
                If MsgBox("Writing to Protected Area. Do you want to continue?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
                TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 0)
            End If

            TxPCEEPROMCMD(Me, EEPROMWRITECMD, Val("&h" & txtEepromAddress.Text), Val(txtEepromValue.Text))

            If Val("&h" & txtEepromAddress.Text) >= E2P_PROTECTED Then TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 0)

            ' Re-reads the same address so lblEepromValue shows the byte as stored after the
            ' write.
            cmdRead_Click(Me, New System.EventArgs())

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes 255 to E2P_POWERDOWN inside the protect bracket, then tells the user to remove power.
    ''' </summary>
    Private Sub btnResetLT51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetLT51.Click
        ' need to lock out serial shell, PCB Rev is in protected area
        Try
            TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 1)

            ' &HFF goes into the protected area at &H183C, so it uses the same unprotect/protect bracket.
            TxPCEEPROMCMD(Me, EEPROMWRITECMD, E2P_POWERDOWN, 255)

            TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 1)

            MsgBox("Disconnect Power to LT51 - do NOT use ON/OFF button")

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ' Under Mono a TabPage raises Enter on every focus move inside it, so the entry routine runs
    ' when the tab control selects the Factory tab.
    Private Sub TabCtlOpts_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabCtlOpts.Selected
        If e.TabPage Is TabFactory Then TabFactory_Enter(sender, e)
    End Sub

    ''' <summary>
    ''' Has no Handles clause and runs only when TabCtlOpts_Selected calls it.
    ''' </summary>
    Private Sub TabFactory_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            frmPrompt.lblPrompt.Text = "Retrieving Factory settings from LT51...."
            frmPrompt.Text = "LT51View Factory Settings"
            frmPrompt.btnCancel.Visible = False
            frmPrompt.btnSkip.Visible = False
            frmPrompt.btnContinue.Visible = False
            frmPrompt.Height = 80
            frmPrompt.Show()

            ' Lets the prompt paint before the blocking device reads below.
            System.Windows.Forms.Application.DoEvents()

            ' Setting Checked may already raise the handler, but the explicit call ensures the
            ' list is reloaded even when the address sort was already selected.
            optSortAddress.Checked = True
            optSortName.Checked = False
            optSortAddress_CheckedChanged(optSortAddress, e)

            ' Clearing first keeps repeated tab visits from duplicating the combo entries.
            cbxModel.Items.Clear()
            cbxPCBRev.Items.Clear()
            cbxOpt.Items.Clear()

            cbxModel.Items.Add("0 - Model0c")

            cbxPCBRev.Items.Add("01 - Rev0e")
            cbxPCBRev.Items.Add("10 - Rev1a")
            cbxPCBRev.Items.Add("20 - Rev2")
            cbxPCBRev.Items.Add("21 - Rev2-PLC,50-75-600")
            cbxPCBRev.Items.Add("24 - Rev2-PLC,75-135-600")
            cbxPCBRev.Items.Add("30 - Rev3")
            cbxPCBRev.Items.Add("31 - Rev3-PLC,50-75-600")
            cbxPCBRev.Items.Add("32 - Rev3-PCM,600-900-TN12")
            cbxPCBRev.Items.Add("33 - Rev3-FB,100-135-600")
            cbxPCBRev.Items.Add("34 - Rev3-PLC,75-135-600")
            cbxPCBRev.Items.Add("40 - Rev4")
            cbxPCBRev.Items.Add("41 - Rev4-PLC,50-75-600")
            cbxPCBRev.Items.Add("44 - Rev4-AD9649,75-135-600")

            cbxOpt.Items.Add("0 - AD5444/LT2246")
            cbxOpt.Items.Add("1 - DAC7811/LT2246")
            cbxOpt.Items.Add("2 - AD5444/AD9649")
            cbxOpt.Items.Add("3 - DAC7811/AD9649")

            cbxPCBRev.Items.Add("50 - Rev5-DSL,100-135-600")
            cbxPCBRev.Items.Add("51 - Rev5-PLC,50-75-600")
            cbxPCBRev.Items.Add("52 - Rev5-PCM,600-900-TN12")
            cbxPCBRev.Items.Add("55 - Rev5-PLC,50-75-600")
            cbxPCBRev.Items.Add("61 - Rev6-PLC,50-75-600")

            cbxPCBRev.Items.Add("70 - Rev7-DSL,100-135-600")
            cbxPCBRev.Items.Add("71 - Rev7-PLC,50-75-600")
            cbxPCBRev.Items.Add("72 - Rev7-PLC,50-75-600+RFL")
            cbxPCBRev.Items.Add("73 - Rev7-PLC,75-135-600")
            cbxPCBRev.Items.Add("74 - Rev7-PLC,75-135-600+RFL")

            ' get current Model
            TxPCEEPROMCMD(Me, EEPROMREADCMD, E2P_MODEL, 1)

            ' Model and build options are shown in hex. PCB Rev is shown as two decimal digits,
            ' matching how txtPCBRevValue_Leave writes it.
            If PCSYNCok Then lblModelValue.Text = myHex(RxData(0))

            ' get current PCB Rev
            TxPCEEPROMCMD(Me, EEPROMREADCMD, E2P_PCBREV, 1)

            If PCSYNCok Then lblPCBRevValue.Text = VB6.Format(RxData(0), "00")

            ' get current Build options
            TxPCEEPROMCMD(Me, EEPROMREADCMD, E2P_BUILDOPT, 1)

            If PCSYNCok Then lblBuildOptValue.Text = myHex(RxData(0))


            ' The serial number is assembled from two bytes, low byte first, as
            ' txtSerialNoValue_Leave stores it.
            TxPCEEPROMCMD(Me, EEPROMREADCMD, E2P_SERIALNO, 2)

            If PCSYNCok Then
                lblSerialNoValue.Text = VB6.Format(((RxData(1) * 256) + RxData(0)), "00000")
            End If

        Catch exc As Exception
            MsgBox(exc.Message)
        Finally
            ' Runs even after a failed read, so the prompt never stays on screen. Each visit sets
            ' its properties again before showing it.
            frmPrompt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Records the chosen path in CurrentFilename without opening the file. The dialog result is
    ''' not checked, so after Cancel the name set beforehand is kept.
    ''' </summary>
    Public Sub Open_File(ByVal filefilter As String)
        Try
            boxOpenFile.InitialDirectory = "C:\A51"
            boxOpenFile.FileName = CurrentFilename
            boxOpenFile.Filter = filefilter


            boxOpenFile.ShowDialog()

            CurrentFilename = boxOpenFile.FileName
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Open_File but with a fixed CSV filter. It only records the chosen name and writes
    ''' nothing.
    ''' </summary>
    Public Sub Save_File()
        Try
            boxSaveFile.InitialDirectory = "C:\A51"
            boxSaveFile.FileName = CurrentFilename
            boxSaveFile.Filter = "Comma Separated Files (*.csv)|*.csv"

            boxSaveFile.ShowDialog()
            CurrentFilename = boxSaveFile.FileName
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

End Class
