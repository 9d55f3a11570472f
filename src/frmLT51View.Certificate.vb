Imports System.IO
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Text


Partial Public Class frmLT51View



    ''' <summary>
    ''' Builds a two-page calibration certificate PDF by hand from the text in txtDebug and the
    ''' fields of frmCalibrationData. NexttxtDebugLine first cuts txtDebug down to read the date,
    ''' serial and version. frmCalibrationData is then shown so those and the other certificate
    ''' fields can be filled in. Objects 1 to 10 are written to file number 2 while each object's
    ''' start position is tracked for the cross-reference table. txtDebug is consumed as the method
    ''' goes and is emptied once the file is written.
    ''' </summary>
    Private Sub savePDFFile()

        Dim btPos As Integer
        Dim nextLine As String
        Dim pdfText As String
        Dim pageContent As String
        ' All positions are PDF points measured from the bottom-left of the 595 by 842 page set by
        ' the MediaBox, so a smaller y is lower on the page. Both pages share these x values: page
        ' 2 uses leftMargin, rightMargin, wideRightMargin, linePageX, leftTestColumn and refColumn
        ' as its six table columns and draws grid lines leftShift points to their left.
        Dim leftMargin As Integer = 75
        Dim rightMargin As Integer = 225
        Dim wideRightMargin As Integer = 320
        Dim linePageX As Integer = 375
        Dim leftTestColumn As Integer = 425
        Dim refColumn As Integer = 475
        Dim tolColumn As Integer = 525
        ' pageYmin is the baseline of both page footers; pageYmax is the heading row on page 2 and
        ' the top end of its vertical grid lines.
        Dim pageYmin As Integer = 6
        ' pageY is the current baseline, moved down as each row or label is added.
        Dim pageY As Integer
        Dim pageYmax As Integer = 800
        ' posYfont is the line step on page 1 and heightYfont the row height of the results table
        ' on page 2.
        Dim posYfont As Integer = 16
        Dim heightYfont As Integer = 12
        Dim leftShift As Integer = 5
        Dim offsets() As Integer
        Dim LineThickness As Integer = 3
        ' offsets(k) holds the position where object k+1 starts, and offsets(10) where the xref
        ' table starts. Each is the previous one plus the length of the text just written, so
        ' every Print must write exactly the string measured, one byte per character.
        ReDim offsets(11)

        Try
            ' "Test Date: ," is 12 characters long, so adding 12 leaves the text starting just
            ' after that marker, and the next NexttxtDebugLine returns the rest of that line.
            btPos = txtDebug.Text.IndexOf("Test Date: ,")
            txtDebug.Text = txtDebug.Text.Substring(btPos + 12) 'after 1st line of data
            nextLine = NexttxtDebugLine()
            ' The first 11 characters of that remainder are taken as the date; a shorter line
            ' makes Substring throw, and the Catch below shows the message.
            frmCalibrationData.txtCalDate.Text = nextLine.Substring(0, 11)
            nextLine = NexttxtDebugLine()
            ' The following line supplies the serial as the 9 characters from index 6 and the
            ' version as everything from index 15 on.
            frmCalibrationData.txtCalSerialNo.Text = nextLine.Substring(6, 9)
            frmCalibrationData.txtCalVersion.Text = nextLine.Substring(15)
            ' ShowDialog is modal, so the code below runs only after the form closes and reads
            ' whatever the user left in its text boxes, not the values just parsed.
            frmCalibrationData.ShowDialog()
            ' Dropping everything before the first "RTX" leaves the results table for page 2,
            ' starting with the line that holds it; if the marker is absent, Substring(-1) throws.
            btPos = txtDebug.Text.IndexOf("RTX") 'after 1st line of data
            txtDebug.Text = txtDebug.Text.Substring(btPos) 'after 1st line of data
            ' As in btnUploadCalValues_Click, the existence of this listing file picks the C:\A51\
            ' folder.
            If File.Exists("c:\a51\code\MSP430\a51.lst") Then
                ' The name is "C" plus the serial without its first character, so a serial of
                ' "A12345678" gives C12345678.pdf; an empty serial makes Substring(1) throw.
                CurrentFilename = "C:\A51\C" + frmCalibrationData.txtCalSerialNo.Text.Substring(1) + ".pdf"
            Else
                CurrentFilename = "C:\C" + frmCalibrationData.txtCalSerialNo.Text.Substring(1) + ".pdf"
            End If

            ' Nothing is written unless OpenFile reports success, and the Finally closes file 2
            ' either way.
            If OpenFile(CurrentFilename, "O", 2) Then '2=open for writing
                'Start with first five records
                'PDF Structure begins with Doc Catalog dictionary object &ends with trailer dictionary to specify where Doc Catalog is
                pdfText = "%PDF-1.4" & vbLf
                ' The header is 9 characters, "%PDF-1.4" plus vbLf, so object 1 begins at position
                ' 9.
                offsets(0) = pdfText.Length
                ' Print writes the string with no separator or line end added, which the running
                ' offset sums depend on.
                Print(2, pdfText)

                ' The catalog is the root the trailer names, pointing at the outline tree (object
                ' 2) and the page tree (object 3). This text is 65 characters, so object 2 starts
                ' at 9 + 65 = 74.
                pdfText = "1 0 obj" & vbLf & "<< /Type /Catalog" & vbLf & "/Outlines 2 0 R" & vbLf & "/Pages 3 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf
                offsets(1) = offsets(0) + pdfText.Length
                Print(2, pdfText)

                ' The outline tree is empty, with a count of 0.
                pdfText = "2 0 obj" & vbLf & "<< /Type /Outlines" & vbLf & "/Count 0" & vbLf & ">>" & vbLf & "endobj" & vbLf
                offsets(2) = offsets(1) + pdfText.Length
                Print(2, pdfText)

                ' The page tree lists page objects 5 and 7. Its MediaBox and Resources are
                ' inherited by both pages, which declare neither.
                pdfText = "3 0 obj" & vbLf & "<< /Type /Pages" & vbLf & "/Kids [5 0 R" & vbLf & "7 0 R]" & vbLf & "/Count 2" & vbLf & "/MediaBox [0 0 595 842]" & vbLf & "/Resources 4 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf
                offsets(3) = offsets(2) + pdfText.Length
                Print(2, pdfText)

                ' This resource dictionary maps the names F1 and F2 used in the content streams to
                ' font objects 9 and 10.
                pdfText = "4 0 obj" & vbLf & "<< /ProcSet [/PDF /Text]" & vbLf & "/Font << /F1 9 0 R " & vbLf & "/F2 10 0 R >>" & vbLf & ">>" & vbLf & "endobj" & vbLf
                offsets(4) = offsets(3) + pdfText.Length
                Print(2, pdfText)

                'Page 1 could have up to 50 results - even though at present maximum is 28
                pageY = 770
                ' The header band is drawn around pageY 770. "[] 0 d" sets a solid line and "0.5
                ' w" a half-point width. The rectangle then runs from x 70 to 520 and y 740 to
                ' 800, with a vertical divider at x 355.
                pageContent = "" 'clear content stream for 1st page
                pageContent = pageContent & "[] 0 d" & vbLf & "0.5 w" & vbLf & Str(leftMargin - leftShift) & " " & Str(pageY - 30) & " " & Str(tolColumn - leftMargin) & " 60 re" & vbLf & "S" & vbLf 'box around top
                pageContent = pageContent & Str(linePageX - 20) & " " & Str(pageY + 30) & " m" & vbLf
                pageContent = pageContent & Str(linePageX - 20) & " " & Str(pageY - 30) & " l" & vbLf & "S" & vbLf 'dash after contact info
                ' The logo is four one-point strokes forming a diamond with corners at (75,770),
                ' (99,746), (123,770) and (99,794), and the short strokes below sit inside it. Str
                ' gives non-negative numbers a leading space, which keeps each operand apart from
                ' the token before it.
                pageContent = pageContent & "1 w" & vbLf & Str(leftMargin) & " " & Str(pageY) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 24) & " " & Str(pageY - 24) & " l" & vbLf & "S" & vbLf
                pageContent = pageContent & Str(leftMargin + 24) & " " & Str(pageY - 24) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 48) & " " & Str(pageY) & " l" & vbLf & "S" & vbLf
                pageContent = pageContent & Str(leftMargin + 48) & " " & Str(pageY) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 24) & " " & Str(pageY + 24) & " l" & vbLf & "S" & vbLf
                pageContent = pageContent & Str(leftMargin + 24) & " " & Str(pageY + 24) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin) & " " & Str(pageY) & " l" & vbLf & "S" & vbLf 'logo
                pageContent = pageContent & Str(leftMargin + 12) & " " & Str(pageY - 6) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 12) & " " & Str(pageY + 6) & " l" & vbLf & "S" & vbLf 'unspooled tape reel
                pageContent = pageContent & Str(leftMargin + 21) & " " & Str(pageY - 15) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 21) & " " & Str(pageY + 15) & " l" & vbLf & "S" & vbLf 'unspooled tape reel
                pageContent = pageContent & Str(leftMargin + 27) & " " & Str(pageY - 15) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 27) & " " & Str(pageY + 15) & " l" & vbLf & "S" & vbLf 'unspooled tape reel
                pageContent = pageContent & Str(leftMargin + 36) & " " & Str(pageY - 6) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 36) & " " & Str(pageY + 6) & " l" & vbLf & "S" & vbLf 'unspooled tape reel
                pageContent = pageContent & Str(leftMargin + 12) & " " & Str(pageY) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 21) & " " & Str(pageY) & " l" & vbLf & "S" & vbLf 'unspooled tape reel
                pageContent = pageContent & Str(leftMargin + 27) & " " & Str(pageY) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 36) & " " & Str(pageY) & " l" & vbLf & "S" & vbLf 'unspooled tape reel
                ' This rule at y 770 runs from x 135 to 325, between the two title lines placed 7
                ' points above and 17 points below it.
                pageContent = pageContent & Str(leftMargin + 60) & " " & Str(pageY) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 250) & " " & Str(pageY) & " l" & vbLf & "S" & vbLf 'line under Certificate of Calibration Records
                ' Each text object sets its own font and size with Tf and an absolute start with
                ' Td, since BT resets the text position, so these blocks can be reordered freely.
                pageContent = pageContent & "BT" & vbLf & "/F1 16 Tf" & vbLf & Str(leftMargin + 60) & " " & Str(pageY + 7) & " Td" & vbLf & "(H TELDELIN INSTRUMENTS) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 16 Tf" & vbLf & Str(leftMargin + 60) & " " & Str(pageY - 17) & " Td" & vbLf & "(Records) Tj" & vbLf & "ET" & vbLf
                ' The contact block sits at x 375 on baselines 12 points apart, from 783 down to
                ' 747.
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX) & " " & Str(pageY + 13) & " Td" & vbLf & "(H Teldelin Instruments Pty Ltd) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX) & " " & Str(pageY + 1) & " Td" & vbLf & "(1 Example Street) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX) & " " & Str(pageY - 11) & " Td" & vbLf & "(Sampletown NSW 2000) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX) & " " & Str(pageY - 23) & " Td" & vbLf & "(Australia) Tj" & vbLf & "ET" & vbLf
                ' The title goes 80 points lower, at 690, and the first labelled row 48 points
                ' below that, at 642; each later row steps down posYfont, or twice that to leave a
                ' gap.
                pageY = pageY - 5 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 28 Tf" & vbLf & Str(leftMargin + 50) & " " & Str(pageY) & " Td" & vbLf & "(Certificate of Calibration) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - 3 * posYfont
                ' Each labelled row pairs an F2 label at leftMargin with an F1 value at
                ' rightMargin on the same baseline. Form values are placed inside ( ) as PDF
                ' literal strings, so they must keep any parentheses balanced and hold no
                ' backslashes for the stream to read as written.
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Certificate No:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(C" & frmCalibrationData.txtCalSerialNo.Text.Substring(1) & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Manufacturer:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Teldelin Instruments Pty Ltd) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Description:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Line Tester) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Model No:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(LT51) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Serial No:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCalSerialNo.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Version Info:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCalVersion.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - 2 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Calibration Date:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCalDate.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Temperature:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(23 +/- 2 degrees C) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Humidity:) Tj" & vbLf & "ET" & vbLf
                ' The nested parentheses here are balanced, which a PDF literal string accepts
                ' without escaping.
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "((20 to 80)% RH) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - 2 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(This certifies that the above product was calibrated to the Manufacturer's specification using a) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(procedure developed by H Teldelin Instruments.) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                ' The customer rows are added only when a name is entered; they take two extra
                ' 16-point steps, pushing every later row down by 32 points.
                If (frmCalibrationData.txtCustomerName.Text <> "") Then
                    pageY = pageY - posYfont
                    pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Customer:) Tj" & vbLf & "ET" & vbLf
                    pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCustomerName.Text & ") Tj" & vbLf & "ET" & vbLf
                    pageY = pageY - posYfont
                    pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCustomerAddress.Text & ") Tj" & vbLf & "ET" & vbLf
                End If
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Instrument Condition:) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(As Received:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtAsReceived.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(As Completed:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtAsCompleted.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Overall Calibration Result:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCalResult.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - 2 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Calibration Interval:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCalInterval.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageY - 2 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Measurement Uncertainty:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(All measurements, unless noted, meet a TUR of 3:1 or greater) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Traceability Information:) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(All measurements in this report are traceable to the International System of Units (SI) through a) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(national measurement institute covered by the CIPM MRA, by their reference to the following) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Test equipment, which are calibrated by a NATA or equivalent ISO/IEC 17025 accredited Organisation) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - 2 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Calibration Equipment Used:) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Model No) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Model Description) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(wideRightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Serial No) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX + 25) & " " & Str(pageY) & " Td" & vbLf & "(Cal Cert #) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(refColumn) & " " & Str(pageY) & " Td" & vbLf & "(Cal Date) Tj" & vbLf & "ET" & vbLf
                ' A 0.1-point rule is drawn 3 points under the equipment headings, from x 75 to
                ' 525.
                pageContent = pageContent & "0.1 w" & vbLf & Str(leftMargin) & " " & Str(pageY - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(tolColumn) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf
                ' 1.5 * 16 is 24, a whole number, so assigning the Double result to the Integer
                ' pageY loses nothing.
                pageY = pageY - 1.5 * posYfont
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(34410A) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Agilent DMM) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(wideRightMargin) & " " & Str(pageY) & " Td" & vbLf & "(MY47004761) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX + 25) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtEquipmentCalReportNo.Text & ") Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(refColumn) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtEquipmentCalDate.Text & ") Tj" & vbLf & "ET" & vbLf

                ' The signature block starts 80 points below the equipment row, with its rule 14
                ' points above the name's baseline.
                pageY = pageY - 5 * posYfont
                pageContent = pageContent & Str(leftMargin) & " " & Str(pageY + 14) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin + 100) & " " & Str(pageY + 14) & " l" & vbLf & "S" & vbLf 'line above signature
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Alex Morgan) Tj" & vbLf & "ET" & vbLf
                pageY = pageY - posYfont
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Managing Director) Tj" & vbLf & "ET" & vbLf
                ' The footer is placed at pageYmin, independent of how far pageY has moved.
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(refColumn) & " " & Str(pageYmin) & " Td" & vbLf & "(Page 1 of 2) Tj" & vbLf & "ET" & vbLf

                'Additional page requires new page object
                pdfText = "5 0 obj" & vbLf & "<< /Type /Page" & vbLf & "/Parent 3 0 R" & vbLf & "/Contents 6 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf
                ' This page object points to its content stream, object 6, which must be written
                ' next so that offsets(5) and offsets(6) stay in file order.
                offsets(5) = offsets(4) + pdfText.Length
                Print(2, pdfText)

                ' /Length is the character count of pageContent, which ends in vbLf just before
                ' endstream; the leading space Str adds is read as whitespace.
                pdfText = "6 0 obj" & vbLf & "<< /Length " & Str(pageContent.Length) & " >>" & vbLf & "stream" & vbLf & pageContent & "endstream" & vbLf & "endobj" & vbLf
                offsets(6) = offsets(5) + pdfText.Length
                Print(2, pdfText)

                'Page 2 could have up to 100 results - even though at present maximum is 48
                pageContent = ""
                ' Page 2 opens with a heading row at y 800, and the column titles follow 12 points
                ' lower, at 788.
                pageY = pageYmax
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Certificate Number:) Tj" & vbLf & "ET" & vbLf
                ' The certificate number is built the same way as on page 1 and in the file name.
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin + 100) & " " & Str(pageY) & " Td" & vbLf & "(C" & frmCalibrationData.txtCalSerialNo.Text.Substring(1) & ") Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F2 11 Tf" & vbLf & Str(linePageX + 40) & " " & Str(pageY) & " Td" & vbLf & "(Test Date:) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX + 90) & " " & Str(pageY) & " Td" & vbLf & "(" & frmCalibrationData.txtCalDate.Text & ") Tj" & vbLf & "ET" & vbLf
                pageY = pageYmax - heightYfont
                ' The title band is a 450 by 12 rectangle from y 785 to 797. "B" fills and strokes
                ' it with the current fill colour, black by default. "1 g" then switches the fill
                ' to white so the titles show white on the band, and "0 g" afterwards restores
                ' black for the data rows.
                pageContent = pageContent & "0.1 w" & vbLf & Str(leftMargin - leftShift) & " " & Str(pageY - LineThickness) & " " & Str(tolColumn - leftMargin) & " " & Str(heightYfont) & " re" & vbLf & "B" & vbLf 'start with box around column titles
                pageContent = pageContent & "1 g" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "(Test) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Variable) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(wideRightMargin) & " " & Str(pageY) & " Td" & vbLf & "(Result1) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX) & " " & Str(pageY) & " Td" & vbLf & "(Tol1) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftTestColumn) & " " & Str(pageY) & " Td" & vbLf & "(Result2) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(refColumn) & " " & Str(pageY) & " Td" & vbLf & "(Tol2) Tj" & vbLf & "ET" & vbLf
                pageContent = pageContent & "0 g" & vbLf

                ' Each pass takes one CRLF-terminated line of results. A remainder under five
                ' characters, such as a lone trailing CRLF, ends the loop. Any remainder of five
                ' or more characters must still contain a CRLF, because NexttxtDebugLine needs
                ' one.
                Do While txtDebug.Text.Length >= 5
                    nextLine = NexttxtDebugLine()
                    ' Only comma-terminated fields are drawn, up to six per line, at the six
                    ' column x positions, and text after the last comma is not drawn. For example,
                    ' "A,B,C,D,E,F,G" draws A to F, while "A,B" draws only A.
                    btPos = nextLine.IndexOf(",")
                    ' The row advances 12 points only when the line has at least one comma; a line
                    ' with none adds no text but still draws its underline at the current pageY.
                    If btPos >= 0 Then
                        pageY = pageY - heightYfont
                        ' The "0 g" inside this text object sets black for the first column
                        ' regardless of the fill colour left from earlier.
                        pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftMargin) & " " & Str(pageY) & " Td" & vbLf & "0 g" & vbLf & "(" & nextLine.Substring(0, btPos) & ") Tj" & vbLf & "ET" & vbLf
                        nextLine = nextLine.Substring(btPos + 1)
                    End If
                    btPos = nextLine.IndexOf(",")
                    If btPos >= 0 Then
                        pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(rightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & nextLine.Substring(0, btPos) & ") Tj" & vbLf & "ET" & vbLf
                        nextLine = nextLine.Substring(btPos + 1)
                    End If
                    btPos = nextLine.IndexOf(",")
                    If btPos >= 0 Then
                        pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(wideRightMargin) & " " & Str(pageY) & " Td" & vbLf & "(" & nextLine.Substring(0, btPos) & ") Tj" & vbLf & "ET" & vbLf
                        nextLine = nextLine.Substring(btPos + 1)
                    End If
                    btPos = nextLine.IndexOf(",")
                    If btPos >= 0 Then
                        pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(linePageX) & " " & Str(pageY) & " Td" & vbLf & "(" & nextLine.Substring(0, btPos) & ") Tj" & vbLf & "ET" & vbLf
                        nextLine = nextLine.Substring(btPos + 1)
                    End If
                    btPos = nextLine.IndexOf(",")
                    If btPos >= 0 Then
                        pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(leftTestColumn) & " " & Str(pageY) & " Td" & vbLf & "(" & nextLine.Substring(0, btPos) & ") Tj" & vbLf & "ET" & vbLf
                        nextLine = nextLine.Substring(btPos + 1)
                    End If
                    btPos = nextLine.IndexOf(",")
                    If btPos >= 0 Then
                        pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(refColumn) & " " & Str(pageY) & " Td" & vbLf & "(" & nextLine.Substring(0, btPos) & ") Tj" & vbLf & "ET" & vbLf
                        nextLine = nextLine.Substring(btPos + 1)
                    End If

                    ' Each row is underlined 3 points below its baseline from x 70 to 520, the
                    ' same width as the title band.
                    pageContent = pageContent & Str(leftMargin - leftShift) & " " & Str(pageY - LineThickness) & " m" & vbLf
                    pageContent = pageContent & Str(tolColumn - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf
                Loop


                ' Seven vertical grid lines run from 797, the top of the title band, down to the
                ' underline of the last row, so their length follows the number of rows read. Each
                ' sits leftShift points left of its column's text.
                pageContent = pageContent & Str(leftMargin - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(leftMargin - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line before 1st column

                pageContent = pageContent & Str(rightMargin - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(rightMargin - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line between 1st and 2nd column

                pageContent = pageContent & Str(wideRightMargin - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(wideRightMargin - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line between 2nd and 3rd column

                pageContent = pageContent & Str(linePageX - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(linePageX - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line between 3rd and 4th column

                pageContent = pageContent & Str(leftTestColumn - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(leftTestColumn - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line between 4th and 5th column

                pageContent = pageContent & Str(refColumn - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(refColumn - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line between 5th and 6th column

                pageContent = pageContent & Str(tolColumn - leftShift) & " " & Str(pageYmax - LineThickness) & " m" & vbLf
                pageContent = pageContent & Str(tolColumn - leftShift) & " " & Str(pageY - LineThickness) & " l" & vbLf & "S" & vbLf 'line after 6th column


                ' The footer uses the same position as on page 1.
                pageContent = pageContent & "BT" & vbLf & "/F1 10 Tf" & vbLf & Str(refColumn) & " " & Str(pageYmin) & " Td" & vbLf & "(Page 2 of 2) Tj" & vbLf & "ET" & vbLf

                'Additional page requires new page object
                pdfText = "7 0 obj" & vbLf & "<< /Type /Page" & vbLf & "/Parent 3 0 R" & vbLf & "/Contents 8 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf
                ' Object 7 is the second page listed in the page tree's Kids, and its content
                ' stream is object 8.
                offsets(7) = offsets(6) + pdfText.Length
                Print(2, pdfText)

                'Content stream has nothing to do with pagination - contains layout and content for given page
                pdfText = "8 0 obj" & vbLf & "<< /Length " & Str(pageContent.Length) & " >>" & vbLf & "stream" & vbLf & pageContent & "endstream" & vbLf & "endobj" & vbLf
                ' Object 8 follows object 7 directly, so its start is the end of the page object
                ' just written.
                offsets(8) = offsets(7) + pdfText.Length
                Print(2, pdfText)


                ' F1 is Helvetica and F2 Times-Bold, both standard Type 1 fonts that need no
                ' embedded font data, and MacRoman encoding maps the text bytes.
                pdfText = "9 0 obj" & vbLf & "<< /Type /Font" & vbLf & "/Subtype /Type1" & vbLf & "/Name /F1" & vbLf & "/BaseFont /Helvetica" & vbLf & "/Encoding /MacRomanEncoding" & vbLf & ">>" & vbLf & "endobj" & vbLf
                offsets(9) = offsets(8) + pdfText.Length
                Print(2, pdfText)

                pdfText = "10 0 obj" & vbLf & "<< /Type /Font" & vbLf & "/Subtype /Type1" & vbLf & "/Name /F2" & vbLf & "/BaseFont /Times-Bold" & vbLf & "/Encoding /MacRomanEncoding" & vbLf & ">>" & vbLf & "endobj" & vbLf
                offsets(10) = offsets(9) + pdfText.Length
                Print(2, pdfText)


                ' The table covers 11 entries: object 0 as the free-list head with generation
                ' 65535, then objects 1 to 10. Formatting with ten zeros pads each position, so 9
                ' becomes 0000000009.
                pdfText = "xref" & vbLf & "0 11" & vbLf & "0000000000 65535 f" & vbLf
                ' offsets(0) to offsets(9) are the starts of objects 1 to 10 in order, so each
                ' line lands on its object's number.
                pdfText = pdfText & Format(offsets(0), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(1), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(2), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(3), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(4), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(5), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(6), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(7), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(8), "0000000000") & " 00000 n" & vbLf
                pdfText = pdfText & Format(offsets(9), "0000000000") & " 00000 n" & vbLf
                Print(2, pdfText)

                ' The trailer's size of 11 matches the xref count and names object 1 as the root.
                ' startxref is offsets(10), the position just after object 10 where "xref" begins,
                ' written unpadded with the "#" format.
                Print(2, "trailer" & vbLf & "<< /Size 11" & vbLf & "/Root 1 0 R" & vbLf & ">>" & vbLf & "startxref " & vbLf & Format(offsets(10), "#") & vbLf & "%%EOF")

                ' Clearing txtDebug marks the results as used, and printDebug then records the
                ' saved file name.
                txtDebug.Text = ""
                printDebug("Debug saved as Calibration Certificate " + CurrentFilename + vbCrLf)

            End If

        Catch ex As Exception
            ' Any exception, including a Substring on missing text while parsing, is shown in a
            ' message box.
            MsgBox(ex.Message)
        Finally
            ' File number 2 is closed on every path, including when OpenFile failed or a step
            ' threw.
            FileClose(2)
        End Try

    End Sub 'savePDFFile


End Class
