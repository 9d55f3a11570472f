Imports System.IO.Ports
Imports Microsoft.VisualBasic.VBMath
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime


Partial Public Class frmLT51View

    ''' <summary>
    ''' Reads the first line of the chosen calibration file and lists each field as a label and
    ''' a decoded value. The field layout depends on the hardware revision, and the revision is
    ''' read from the file name, not from the file contents.
    ''' </summary>
    Private Sub btnShowCalValues_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowCalValues.Click
        Dim Line As String, SubStr As String

        Try
            ' The default name is built from the unit's serial number before the file dialog
            ' is shown.
            CurrentFilename = LT51SerialNo & ".cal"
            Open_File("CAL Files (*.cal)|*.cal")
            txtInfo.Text = "Showing Calibration Data from " & CurrentFilename & vbCrLf

            ' File number 2 must match the LineInput and the FileClose in Finally.
            If (OpenFile(CurrentFilename, "I", 2)) Then
                ' The whole calibration record is this one line of hex text, two characters
                ' per byte. Mid positions are 1-based, so byte n starts at character 2n-1.
                Line = LineInput(2)
                ' The raw line is shown first so the decoded values can be checked against it.
                txtInfo.Text = txtInfo.Text & vbCrLf & Line & vbCrLf & vbCrLf

                'check for a revision B LT51
                SubStr = Mid(Strings.Right(CurrentFilename, 8), 1, 4)
                ' Takes the four characters before ".cal", for example "0935.cal" gives 935,
                ' which uses the revision B layout. Val reads only leading digits, so a name
                ' without them gives 0 and falls back to the older layout. In both layouts,
                ' multi-byte fields are stored low byte first and rebuilt by putting the later
                ' pair in front. For example "3412" becomes "&h1234", which is 4660, and
                ' DDSCONST reverses four pairs the same way. Signed level and loss bytes are
                ' shown divided by 100. Revision B has no OHMSLO block, so every field it
                ' shares with the older layout starts 24 characters earlier. It uses sense
                ' levels 50, 75, 125 and 600 in place of 100, 135 and 600, and it adds the
                ' MAGZ words at the end.
                If Val(SubStr) >= 932 Then
                    'VDC Modulation Positive Reading 
                    txtInfo.Text = (txtInfo.Text & "VDCPOS" & vbTab & vbTab) & Val("&h" & Mid(Line, 3, 2) & Mid(Line, 1, 2)) & vbCrLf
                    'VDC Modulation Negative Reading 
                    txtInfo.Text = (txtInfo.Text & "VDCNEG" & vbTab & vbTab) & Val("&h" & Mid(Line, 7, 2) & Mid(Line, 5, 2)) & vbCrLf

                    'The Modulation Levels
                    'Binary is 2's compliment with bit 7 set as -128 dB
                    ' The default is the 0dB reference level (0.775 Vrms with 50 ohm source impedance)
                    ' each subsequent bit halves the reference level (moves down -6dB)
                    'RXLVLRNG30DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG30DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 9, 2)) / 100 & vbCrLf
                    'RXLVLRNG20DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG20DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 11, 2)) / 100 & vbCrLf
                    'RXLVLRNG10DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG10DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 13, 2)) / 100 & vbCrLf
                    'RXLVLRNG0DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG0DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 15, 2)) / 100 & vbCrLf
                    'RXLVLRNG-10DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG-10DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 17, 2)) / 100 & vbCrLf
                    'RXLVLRNG-20DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG-20DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 19, 2)) / 100 & vbCrLf
                    'RXLVLRNG-30DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG-30DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 21, 2)) / 100 & vbCrLf
                    'NOT USED:-54DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "NOT USED:-54DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 23, 2)) / 100 & vbCrLf

                    ' Receive level at Sense Level of 50
                    txtInfo.Text = (txtInfo.Text & "RXLVL50" & vbTab & vbTab) & (SignedByteVal("&h" & Mid(Line, 25, 2)) / 100) & vbCrLf
                    ' Receive level at Sense Level of 75
                    txtInfo.Text = (txtInfo.Text & "RXLVL75" & vbTab & vbTab) & (SignedByteVal("&h" & Mid(Line, 27, 2)) / 100) & vbCrLf
                    ' Receive level at Sense Level of 125
                    txtInfo.Text = (txtInfo.Text & "RXLVL125" & vbTab) & (SignedByteVal("&h" & Mid(Line, 29, 2)) / 100) & vbCrLf
                    ' Receive level at Sense Level of 600
                    txtInfo.Text = (txtInfo.Text & "RXLVL600" & vbTab) & (SignedByteVal("&h" & Mid(Line, 31, 2)) / 100) & vbCrLf

                    ' Transmit level at Sense Level of 50
                    txtInfo.Text = (txtInfo.Text & "TXLVL50" & vbTab & vbTab) & (SignedByteVal("&h" & Mid(Line, 33, 2)) / 100) & vbCrLf
                    ' Transmit level at Sense Level of 75
                    txtInfo.Text = (txtInfo.Text & "TXLVL75" & vbTab & vbTab) & (SignedByteVal("&h" & Mid(Line, 35, 2)) / 100) & vbCrLf
                    ' Transmit level at Sense Level of 125
                    txtInfo.Text = (txtInfo.Text & "TXLVL125" & vbTab) & (SignedByteVal("&h" & Mid(Line, 37, 2)) / 100) & vbCrLf
                    ' Transmit level at Sense Level of 600
                    txtInfo.Text = (txtInfo.Text & "TXLVL600" & vbTab) & (SignedByteVal("&h" & Mid(Line, 39, 2)) / 100) & vbCrLf

                    'AC Loop OMHS termination 
                    txtInfo.Text = (txtInfo.Text & "ACOHMS" & vbTab & vbTab) & Val("&h" & Mid(Line, 43, 2) & Mid(Line, 41, 2)) & vbCrLf

                    'DC LOOP 10M OHMS termination
                    txtInfo.Text = (txtInfo.Text & "10MOHMS" & vbTab) & Val("&h" & Mid(Line, 47, 2) & Mid(Line, 45, 2)) & vbCrLf

                    'Return Loss into 50 Ohms
                    txtInfo.Text = (txtInfo.Text & "RLOSS50" & vbTab) & (SignedByteVal("&h" & Mid(Line, 49, 2)) / 100) & vbCrLf
                    'Return Loss into 75 Ohms 
                    txtInfo.Text = (txtInfo.Text & "RLOSS75" & vbTab) & (SignedByteVal("&h" & Mid(Line, 51, 2)) / 100) & vbCrLf
                    'Return Loss into 125 Ohms
                    txtInfo.Text = (txtInfo.Text & "RLOSS125" & vbTab) & (SignedByteVal("&h" & Mid(Line, 53, 2)) / 100) & vbCrLf
                    'Return Loss into 600 Ohms
                    txtInfo.Text = (txtInfo.Text & "RLOSS600" & vbTab) & (SignedByteVal("&h" & Mid(Line, 55, 2)) / 100) & vbCrLf

                    'DAC used with Feedback R values for the IMPEDENCE RETURN LOSS
                    'IMPEDENCE RETURN LOSS 50
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS50" & vbTab) & Val("&h" & Mid(Line, 57, 2)) & vbCrLf
                    'IMPEDENCE RETURN LOSS 75
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS75" & vbTab) & Val("&h" & Mid(Line, 59, 2)) & vbCrLf
                    'IMPEDENCE RETURN LOSS 125
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS125" & vbTab) & Val("&h" & Mid(Line, 61, 2)) & vbCrLf
                    'IMPEDENCE RETURN LOSS 600
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS600" & vbTab) & Val("&h" & Mid(Line, 63, 2)) & vbCrLf

                    'DAC used with Feedback R values for the RXLEVEL CHANGE
                    ' RXLEVEL CHANGE Sense 50
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS50" & vbTab) & Val("&h" & Mid(Line, 65, 2)) & vbCrLf
                    ' RXLEVEL CHANGE Sense 75
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS75" & vbTab) & Val("&h" & Mid(Line, 67, 2)) & vbCrLf
                    ' RXLEVEL CHANGE Sense 125
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS125" & vbTab) & Val("&h" & Mid(Line, 69, 2)) & vbCrLf
                    ' RXLEVEL CHANGE Sense 600
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS600" & vbTab) & Val("&h" & Mid(Line, 71, 2)) & vbCrLf

                    'DAC used with Feedback R values for IMPEDENCE LONG LOOP
                    ' IMPEDENCE LONG LOOP Sense 50
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL50" & vbTab) & Val("&h" & Mid(Line, 73, 2)) & vbCrLf
                    ' IMPEDENCE LONG LOOP Sense 75
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL75" & vbTab) & Val("&h" & Mid(Line, 75, 2)) & vbCrLf
                    ' IMPEDENCE LONG LOOP Sense 125
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL125" & vbTab) & Val("&h" & Mid(Line, 77, 2)) & vbCrLf
                    ' IMPEDENCE LONG LOOP Sense 600
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL600" & vbTab) & Val("&h" & Mid(Line, 79, 2)) & vbCrLf

                    'CONTRAST
                    txtInfo.Text = (txtInfo.Text & "CONTRAST" & vbTab) & Val("&h" & Mid(Line, 81, 2)) & vbCrLf

                    'DDSCONST
                    txtInfo.Text = txtInfo.Text & "DDSCONST" & vbTab & Val("&h" & Mid(Line, 89, 2) & Mid(Line, 87, 2) & Mid(Line, 85, 2) & Mid(Line, 83, 2)) & vbCrLf

                    'DSPFRQERR
                    txtInfo.Text = (txtInfo.Text & "DSPFRQERR" & vbTab) & Val("&h" & Mid(Line, 91, 2)) & vbCrLf

                    'MAGZ50
                    txtInfo.Text = (txtInfo.Text & "MAGZ50" & vbTab & vbTab) & Val("&h" & Mid(Line, 95, 2) & Mid(Line, 93, 2)) & vbCrLf
                    'MAGZ75
                    txtInfo.Text = (txtInfo.Text & "MAGZ75" & vbTab & vbTab) & Val("&h" & Mid(Line, 99, 2) & Mid(Line, 97, 2)) & vbCrLf
                    'MAGZ125
                    txtInfo.Text = (txtInfo.Text & "MAGZ125" & vbTab) & Val("&h" & Mid(Line, 103, 2) & Mid(Line, 101, 2)) & vbCrLf
                    'MAGZ600
                    txtInfo.Text = (txtInfo.Text & "MAGZ600" & vbTab) & Val("&h" & Mid(Line, 107, 2) & Mid(Line, 105, 2)) & vbCrLf

                Else

                    'OHMS LO
                    txtInfo.Text = (txtInfo.Text & "OHMSLO" & vbTab & vbTab) & Mid$(Line, 1, 24) & vbCrLf
                    'VDC Modulation Positive Reading 
                    txtInfo.Text = (txtInfo.Text & "VDCPOS" & vbTab & vbTab) & Val("&h" & Mid(Line, 27, 2) & Mid(Line, 25, 2)) & vbCrLf
                    'VDC Modulation Negative Reading 
                    txtInfo.Text = (txtInfo.Text & "VDCNEG" & vbTab & vbTab) & Val("&h" & Mid(Line, 31, 2) & Mid(Line, 29, 2)) & vbCrLf

                    'The Modulation Levels
                    'Binary is 2's compliment with bit 7 set as -128 dB
                    ' The default is the 0dB reference level (0.775 Vrms with 50 ohm source impedance)
                    ' each subsequent bit halves the reference level (moves down -6dB)
                    'RXLVLRNG30DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG30DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 33, 2)) / 100 & vbCrLf
                    'RXLVLRNG20DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG20DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 35, 2)) / 100 & vbCrLf
                    'RXLVLRNG10DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG10DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 37, 2)) / 100 & vbCrLf
                    'RXLVLRNG0DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG0DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 39, 2)) / 100 & vbCrLf
                    'RXLVLRNG-10DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG-10DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 41, 2)) / 100 & vbCrLf
                    'RXLVLRNG-20DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG-20DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 43, 2)) / 100 & vbCrLf
                    'RXLVLRNG-30DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "RXLVLRNG-30DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 45, 2)) / 100 & vbCrLf
                    'NOT USED:-54DB terminated at 50 ohms
                    txtInfo.Text = (txtInfo.Text & "NOT USED:-54DB" & vbTab) & SignedByteVal("&h" & Mid(Line, 47, 2)) / 100 & vbCrLf

                    ' Receive level at Sense Level of 100
                    txtInfo.Text = (txtInfo.Text & "RXLVL100" & vbTab) & (SignedByteVal("&h" & Mid(Line, 49, 2)) / 100) & vbCrLf
                    ' Receive level at Sense Level of 135
                    txtInfo.Text = (txtInfo.Text & "RXLVL135" & vbTab) & (SignedByteVal("&h" & Mid(Line, 51, 2)) / 100) & vbCrLf
                    ' Receive level at Sense Level of 600
                    txtInfo.Text = (txtInfo.Text & "RXLVL600" & vbTab) & (SignedByteVal("&h" & Mid(Line, 53, 2)) / 100) & vbCrLf

                    ' Transmit level at Sense Level of 100
                    txtInfo.Text = (txtInfo.Text & "TXLVL100" & vbTab) & (SignedByteVal("&h" & Mid(Line, 55, 2)) / 100) & vbCrLf
                    ' Transmit level at Sense Level of 135
                    txtInfo.Text = (txtInfo.Text & "TXLVL135" & vbTab) & (SignedByteVal("&h" & Mid(Line, 57, 2)) / 100) & vbCrLf
                    ' Transmit level at Sense Level of 600
                    txtInfo.Text = (txtInfo.Text & "TXLVL600" & vbTab) & (SignedByteVal("&h" & Mid(Line, 59, 2)) / 100) & vbCrLf

                    'AC Loop OMHS termination 
                    txtInfo.Text = (txtInfo.Text & "ACOHMS" & vbTab & vbTab) & Val("&h" & Mid(Line, 63, 2) & Mid(Line, 61, 2)) & vbCrLf

                    'DC LOOP 10M OHMS termination
                    txtInfo.Text = (txtInfo.Text & "10MOHMS" & vbTab) & Val("&h" & Mid(Line, 67, 2) & Mid(Line, 65, 2)) & vbCrLf

                    'Return Loss into 100 Ohms
                    txtInfo.Text = (txtInfo.Text & "RLOSS100" & vbTab) & (SignedByteVal("&h" & Mid(Line, 69, 2)) / 100) & vbCrLf
                    'Return Loss into 135 Ohms 
                    txtInfo.Text = (txtInfo.Text & "RLOSS135" & vbTab) & (SignedByteVal("&h" & Mid(Line, 71, 2)) / 100) & vbCrLf
                    'Return Loss into 600 Ohms
                    txtInfo.Text = (txtInfo.Text & "RLOSS600" & vbTab) & (SignedByteVal("&h" & Mid(Line, 73, 2)) / 100) & vbCrLf

                    'DAC used with Feedback R values for the IMPEDENCE RETURN LOSS
                    'IMPEDENCE RETURN LOSS 100
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS100" & vbTab) & Val("&h" & Mid(Line, 75, 2)) & vbCrLf
                    'IMPEDENCE RETURN LOSS 135
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS135" & vbTab) & Val("&h" & Mid(Line, 77, 2)) & vbCrLf
                    'IMPEDENCE RETURN LOSS 600
                    txtInfo.Text = (txtInfo.Text & "DACIMRLOSS600" & vbTab) & Val("&h" & Mid(Line, 79, 2)) & vbCrLf

                    'DAC used with Feedback R values for the RXLEVEL CHANGE
                    ' RXLEVEL CHANGE Sense 100
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS100" & vbTab) & Val("&h" & Mid(Line, 81, 2)) & vbCrLf
                    ' RXLEVEL CHANGE Sense 135
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS135" & vbTab) & Val("&h" & Mid(Line, 83, 2)) & vbCrLf
                    ' RXLEVEL CHANGE Sense 600
                    txtInfo.Text = (txtInfo.Text & "DACRERLOSS600" & vbTab) & Val("&h" & Mid(Line, 85, 2)) & vbCrLf

                    'DAC used with Feedback R values for IMPEDENCE LONG LOOP
                    ' IMPEDENCE LONG LOOP Sense 100
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL100" & vbTab) & Val("&h" & Mid(Line, 87, 2)) & vbCrLf
                    ' IMPEDENCE LONG LOOP Sense 135
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL135" & vbTab) & Val("&h" & Mid(Line, 89, 2)) & vbCrLf
                    ' IMPEDENCE LONG LOOP Sense 600
                    txtInfo.Text = (txtInfo.Text & "DACIMLCL600" & vbTab) & Val("&h" & Mid(Line, 91, 2)) & vbCrLf

                    'CONTRAST
                    txtInfo.Text = (txtInfo.Text & "CONTRAST" & vbTab) & Val("&h" & Mid(Line, 93, 2)) & vbCrLf

                    'DDSCONST
                    txtInfo.Text = txtInfo.Text & "DDSCONST" & vbTab & Val("&h" & Mid(Line, 105, 2) & Mid(Line, 103, 2) & Mid(Line, 101, 2) & Mid(Line, 99, 2)) & vbCrLf

                    'DSPFRQERR
                    txtInfo.Text = (txtInfo.Text & "DSPFRQERR" & vbTab) & Val("&h" & Mid(Line, 107, 2)) & vbCrLf
                End If
            End If

        Catch ex As Exception
            ' Any error while opening or decoding, including a byte out of range in
            ' SignedByteVal, ends the listing here. The lines already added stay on screen.
            MsgBox(ex.Message)
        Finally
            ' Runs on every path, so this closing line appears even after an error or when the
            ' file did not open.
            txtInfo.Text = txtInfo.Text & vbCrLf & "Finished showing Calibration data"
            ' Runs even when OpenFile returned False, so file number 2 may not be open at this
            ' point.
            FileClose(2)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a two-digit hex string such as "&amp;hFE" into a two's complement signed byte.
    ''' "&amp;h00" to "&amp;h7F" give 0 to 127, and "&amp;h80" to "&amp;hFF" give -128 to -1.
    ''' For example "&amp;hFE" is 254, and 254 - 256 gives -2, which the caller shows as -0.02.
    ''' A value above 255 overflows CSByte and throws.
    ''' </summary>
    Function SignedByteVal(ByVal str As String) As SByte
        ' 128 is the first value with bit 7 set, so it is the first one that reads as
        ' negative.
        If Val(str) < 128 Then
            SignedByteVal = CSByte(Val(str))
        Else
            ' Subtracting 256 moves the range 128..255 to -128..-1.
            SignedByteVal = CSByte(Val(str) - 256)
        End If
    End Function


    ''' <summary>
    ''' Steps the result page index down by 10, wrapping below 10 and never going under 2, then
    ''' fetches that page from the unit.
    ''' </summary>
    Private Sub btnNextPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNextPage.Click
        'the +113-10 is used to get past 122 and back to 2 when it's running through the uploads
        If CurrentResultPage < 10 Then
            ' For an index under 10, adding 113 and then subtracting 10 is a net step of +103.
            ' For example 5 becomes 108.
            CurrentResultPage = CurrentResultPage + 113
            CurrentResultPage = CurrentResultPage - 10
        Else
            ' For example 20 becomes 10. An index of 10 or 11 drops below 2 here and is then
            ' raised to 2.
            CurrentResultPage = CurrentResultPage - 10
        End If

        ' 2 is the lowest index ever sent to the unit.
        If CurrentResultPage < 2 Then CurrentResultPage = 2

        ' The page has to be sent before UploadResults, which reads from the pointer saved in
        ' NV.
        TxPCRECALLSAVELISTCMD(Me, CurrentResultPage)
        'this uploads the results from the read pointer saved in NV
        UploadResults(Me)
    End Sub

    ''' <summary>
    ''' Steps the result page index up by 10, wrapping past 113, and fetches that page from the
    ''' unit.
    ''' </summary>
    Private Sub btnPrevPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevPage.Click
        CurrentResultPage = CurrentResultPage + 10
        ' For example 108 becomes 118, which wraps to 5. 113 itself does not wrap.
        If CurrentResultPage > 113 Then CurrentResultPage = CurrentResultPage - 113
        ' After a wrap the result can be 0 or 1, for example 104 becomes 114 and then 1. It is
        ' raised to 2 so the lowest index sent matches the other button.
        If CurrentResultPage < 2 Then CurrentResultPage = 2
        ' As in the other button, the page has to be sent before the upload.
        TxPCRECALLSAVELISTCMD(Me, CurrentResultPage)
        'this uploads the results from the read pointer saved in NV
        UploadResults(Me)
    End Sub

End Class
