Imports LT51View

Public Class RecorderFileTests
    ''' <summary>A recorder file as the LT51 writes it: header, count at &amp;H40, Int16 results from &amp;H44.</summary>
    Private Shared Function RecorderFile(ByVal Name As String, ByVal Count As Integer, ByVal Stored As Integer) As String
        ' The 16-character date and time header, then 10 zero bytes to make 26, then 38 config
        ' bytes make 64, so the count lands at &H40 and the results at &H44.
        Dim Bytes As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("17-06-2108:00:00"))
        Bytes.AddRange(New Byte(9) {})
        Dim Configs(37) As Byte
        Configs(0) = &H20
        Configs(36) = 1 ' RECINTERVAL: one sample every 2 s
        Bytes.AddRange(Configs)
        ' BitConverter writes the count in the machine's byte order.
        Bytes.AddRange(BitConverter.GetBytes(CUInt(Count)))
        ' Stored may be smaller than Count; the last test stores 1000 results against a count of
        ' 1024.
        For i As Integer = 0 To Stored - 1
            ' Sample i holds i * 10, which the list shows divided by 100, so sample 4 at 8 s reads
            ' 0.40.
            Bytes.AddRange(BitConverter.GetBytes(CShort(i * 10)))
        Next
        File.WriteAllBytes(Name, Bytes.ToArray())
        Return Name
    End Function

    <Fact>
    Public Sub ARecorderFileOpensZoomsAndSwitchesBetweenDateAndTimer()
        Dim w = OnTab(Function(f) f.TabUpload)
        OnUI(Sub() w.OpenRecorderFileToolStripMenuItem.PerformClick(), FileChosen(RecorderFile("rec.bin", 1024, 1024)))
        OnUI(Sub()
                 Assert.Equal(Defs.LCDRECORDERDISPLAY, Defs.LCDDisplay)
                 Assert.Equal(1024UI, Defs.NumRecorderResults)
                 Assert.True(w.btnZoomIn.Visible)
                 ' 1024 samples over 256 list entries gives four samples a column.
                 Assert.Equal(256, w.lstGraphValues.Items.Count)
                 ' Four samples a column, two seconds apart, from the elapsed start.
                 Assert.Equal("00d00h00m08s" & vbTab & "0.40", w.lstGraphValues.Items(1))
                 w.btnZoomIn.PerformClick()
                 Assert.Equal(1, CInt(Defs.RecZoom))
                 ' 152 = 24 + 128: the marker stays on list index 128, which after zooming is
                 ' sample 256 + 2 * 128 = 512.
                 Assert.Equal(152, Defs.MkrPos)
                 ' Two samples a column now, centred on the old marker column (128, sample 512).
                 Assert.Equal("00d00h08m32s" & vbTab & "25.60", w.lstGraphValues.Items(0))
                 w.btnZoomOut.PerformClick()
                 Assert.Equal(0, CInt(Defs.RecZoom))
                 Assert.Equal(0, Defs.RecGraphXStart)
                 w.optDateDisplay.Checked = True
                 Assert.Equal("17/06/21 08:00:08" & vbTab & "0.40", w.lstGraphValues.Items(1))
                 ' Timer display is put back because it was the mode in force before the switch,
                 ' and the shared Defs state outlives this test.
                 w.optTimerDisplay.Checked = True
             End Sub)
    End Sub

    <Fact>
    Public Sub ARecorderFileShorterThanItsCountIsReportedNotRead()
        ' Clearing first means only messages raised by this open are checked.
        Dialogs.Clear()
        OnUI(Sub() MainWindow().OpenRecorderFileToolStripMenuItem.PerformClick(), FileChosen(RecorderFile("short.bin", 1024, 1000)))
        Assert.Contains(Dialogs, Function(d) d.Contains("fewer than its 1024 results"))
    End Sub
End Class
