' Reads the unit's calibration EEPROM into a hex text file and writes such a file back into the
' EEPROM. It also shows the battery voltage and saves the results as a PDF. Both file routines
' share CurrentFilename and file number 2, which each one's Finally block closes. Device traffic
' goes through TxPCEEPROMCMD and TxPCMEMWRITECMD, and replies are read from RxData.
Imports System.IO
Partial Public Class frmLT51View

    Public WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents txtBattVoltage As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Removes the first CRLF-ended line from txtDebug and returns it without the CRLF. txtDebug
    ''' must contain a CRLF, because IndexOf gives -1 otherwise.
    ''' </summary>
    Public Function NexttxtDebugLine() As String
        Dim LineEnd As Integer

        LineEnd = txtDebug.Text.IndexOf(vbCrLf)
        NexttxtDebugLine = txtDebug.Text.Substring(0, LineEnd)
        txtDebug.Text = txtDebug.Text.Substring(LineEnd + 2)
    End Function

    'Save the Results to PDF document
    Private Sub btnSavePDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePDF.Click
        savePDFFile()
    End Sub

    Private Sub btnBattVoltage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBattVoltage.Click


        TxPCMEMWRITECMD(Me, CONFIGLT51CMD, 0, 0, 0, 0)
        ' Byte 33 of the configuration reply holds the voltage less 3 V, in 10 mV steps. For
        ' example, 120 gives (120+300)/100 = 4.2, shown as "4.2 V".
        txtBattVoltage.Text = CStr(Val((CInt(Defs.RxData(33)) + 300) / 100)) & " V"
    End Sub

    Private Sub btnUploadCalValues_Click() Handles btnUploadCalValues.Click
        Dim myAddress As Integer
        Dim txtRxData As String
        Dim Myexception As Exception
        Dim j As Short

        Try
            ' If this listing file exists, the file is named and placed without asking. Otherwise
            ' the user picks it in a save dialog.
            If File.Exists("c:\a51\code\MSP430\a51.lst") = True Then
                CurrentFilename = "C:\A51\" & Defs.LT51SerialNo & ".cal"
            Else
                boxSaveFile.InitialDirectory = "C:\"
                boxSaveFile.FileName = Defs.LT51SerialNo & ".cal"
                ' Exit Sub inside Try still runs Finally, so a cancel also adds the "Finished"
                ' text and calls FileClose(2).
                If boxSaveFile.ShowDialog() = DialogResult.Cancel Then Exit Sub
                CurrentFilename = boxSaveFile.FileName
            End If
            txtInfo.Text = "Uploading Calibration Data into " & CurrentFilename & vbCrLf

            txtRxData = ""
            If OpenFile(CurrentFilename, "O", 2) = True Then
                myAddress = CALSTART
                ' Reads 64 single bytes from CALSTART upward. A byte whose read fails sync is left
                ' out, not padded, so the later bytes move up in the file.
                For j = &H0 To &H3F
                    TxPCEEPROMCMD(Me, EEPROMREADCMD, myAddress, 1)
                    If PCSYNCok = True Then
                        ' Print adds no line break, so all bytes go on one line, which is what
                        ' LineInput reads back.
                        Print(2, myHex(RxData(0)))
                        txtInfo.Text = txtInfo.Text & myHex(RxData(0))
                        txtRxData = txtRxData & myHex(RxData(0))
                    End If
                    myAddress = myAddress + 1
                Next j
            End If
        Catch Myexception
            MsgBox(Myexception.Message)
        Finally
            txtInfo.Text = txtInfo.Text & vbCrLf & "Finished Reading Calibration data"
            FileClose(2)
        End Try

    End Sub
    'Program the Unit using Calibration Values saved in Cal file
    Private Sub btnProgramCalValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramCalValues.Click
        Dim txtRxData As String
        Dim i As Integer
        Dim myData As Integer
        Dim j As Short
        Dim Myexception As Exception

        Try
            CurrentFilename = Defs.LT51SerialNo & ".cal"
            Open_File("CAL Files (*.cal)|*.cal")
            txtInfo.Text = "Programming Calibration Data from " & CurrentFilename & vbCrLf

            If OpenFile(CurrentFilename, "I", 2) = True Then
                ' Only the first line of the file is used.
                txtRxData = LineInput(2)

                ' The writes are bracketed by the unprotect and protect commands; keep that order.
                Call TxPCEEPROMCMD(Me, EEPROMUNPROTECTCMD, 0, 0)
                j = &H1
                ' j points at each address's character pair in the line, starting at 1 and
                ' stepping by 2.
                For i = CALSTART To &H193F
                    ' Each address takes the next two hex characters, so "3F" gives 63. Past the
                    ' end of the line, Mid returns "" and Val("&H") gives 0, so a short file
                    ' programs zeros. The frequency adjust values are written only when ticked.
                    myData = CInt(Val("&H" & Mid(txtRxData, j, 2)))
                    If chbProgFreqCalValues.Checked Or i < CALDDSCONSTADDR Or i > CALDSPFRQERRORADDR Then Call TxPCEEPROMCMD(Me, EEPROMWRITECMD, i, myData)
                    txtInfo.Text = txtInfo.Text & Mid(txtRxData, j, 2)
                    j = j + 2
                Next i
                TxPCEEPROMCMD(Me, EEPROMPROTECTCMD, 0, 0)
            End If
        Catch Myexception
            MsgBox(Myexception.Message)
        Finally
            txtInfo.Text = txtInfo.Text & vbCrLf & "Finished Programming Calibration data"
            FileClose(2)
        End Try
    End Sub


End Class
