Imports LT51View

Public Class UploadTests
    Implements IClassFixture(Of SampleUnit)

    Private Shared Function W() As frmLT51View
        Return OnTab(Function(f) f.TabUpload)
    End Function

    ''' <summary>Chooses this entry of the Upload tab's Action box, as the user does.</summary>
    Friend Shared Sub ChooseAction(ByVal Action As String)
        OnUI(Sub()
                 W().cbxUpload.SelectedIndex = -1
                 W().cbxUpload.SelectedItem = Action
             End Sub)
    End Sub

    <Fact>
    Public Sub EachListShowsTheUnitsSavedTestsWithTheirDates()
        ChooseAction("Saved DMM Tests")
        OnUI(Sub() Assert.Equal({"DC/AC Voltage " & vbTab & "15-06-21" & vbTab & "10:30:00"}, W().lstSavedTests.Items.Cast(Of String)().ToArray()))
        ChooseAction("Saved Graph Tests")
        OnUI(Sub() Assert.Equal({"Level Noise   " & vbTab & "16-06-21" & vbTab & "11:45:30"}, W().lstSavedTests.Items.Cast(Of String)().ToArray()))
        ChooseAction("Saved Recorder Tests")
        OnUI(Sub() Assert.Equal({"17-06-21" & vbTab & "08:00:00"}, W().lstSavedTests.Items.Cast(Of String)().Select(Function(t) t.Substring(t.IndexOf(vbTab) + 1)).ToArray()))
    End Sub

    <Fact>
    Public Sub TheUnitsScreenIsUploadedAndDrawn()
        ChooseAction("Upload Screen")
        OnUI(Sub()
                 Assert.Equal(27, Defs.UploadScreenBytes)
                 Clipboard.Clear()
                 W().btnCopyImage.PerformClick()
                 Assert.True(Clipboard.ContainsImage())
                 Dim Shot As New Bitmap(W().picLCDScreen.Width, W().picLCDScreen.Height)
                 Defs.paint_LCDScreen(Graphics.FromImage(Shot))
                 ' The stand-in's screen holds a black box from (40, 120) to (80, 140).
                 Assert.Equal(Color.Black.ToArgb(), Shot.GetPixel(60, 130).ToArgb())
                 Assert.Equal(Color.White.ToArgb(), Shot.GetPixel(60, 150).ToArgb())
             End Sub)
    End Sub

    <Fact>
    Public Sub ADmmTestIsRecalledAndDrawnWithItsReadings()
        ChooseAction("Saved DMM Tests")
        Dim Csv As String = Path.GetFullPath("dmm.csv")
        OnUI(Sub()
                 W().lstSavedTests.SelectedIndex = 0
                 Assert.Equal(Defs.LCDDMMDISPLAY, Defs.LCDDisplay)
                 Assert.Equal(4850, Defs.DMMMeter(0))
                 Assert.Equal(&H41, Defs.ConfigData(0))
                 Assert.Equal(-1000, Defs.TxLevel)
                 W().btnSaveTest.PerformClick()
             End Sub, FileChosen(Csv))
        Dim Saved As String = File.ReadAllText(Csv)
        Assert.Contains("48.50", Saved)
        Assert.Contains("TxLevel,-10.00 dBm", Saved)
        ' A cancelled save writes nothing, not even to the file last used.
        File.WriteAllText(Csv, "kept")
        OnUI(Sub() W().btnSaveTest.PerformClick(), AddressOf Cancelled)
        Assert.Equal("kept", File.ReadAllText(Csv))
    End Sub

    <Fact>
    Public Sub AGraphTestIsDrawnAndTheMarkerAndValueListMoveTogether()
        ChooseAction("Saved Graph Tests")
        OnUI(Sub()
                 W().lstSavedTests.SelectedIndex = 0
                 Assert.Equal(Defs.LCDGRAPHDISPLAY, Defs.LCDDisplay)
                 Assert.Equal(-2000, Defs.GraphData(0))
                 Assert.Equal(240, W().lstGraphValues.Items.Count)
                 Assert.Equal("0.000 kHz" & vbTab & "-20.00 dBm", W().lstGraphValues.Items(0))
                 ' The saved marker is config MKR, 64 points in.
                 Assert.Equal(24 + 64, Defs.MkrPos)
                 W().btnRight.PerformClick()
                 Assert.Equal(65, W().lstGraphValues.SelectedIndex)
                 Assert.Equal(24 + 65, Defs.MkrPos)
                 W().btnEnd.PerformClick()
                 Assert.Equal(24 + 239, Defs.MkrPos)
                 W().btnRight.PerformClick()
                 Assert.Equal(24 + 239, Defs.MkrPos)
                 W().btnHome.PerformClick()
                 W().btnLeft.PerformClick()
                 Assert.Equal(24, Defs.MkrPos)
                 W().lstGraphValues.SelectedIndex = 10
                 Assert.Equal(34, Defs.MkrPos)
                 W().btnCopyValues.PerformClick()
                 Assert.StartsWith("0.000 kHz" & vbTab & "-20.00 dBm" & vbCrLf & "10.000 kHz", Clipboard.GetText())
             End Sub)
    End Sub
End Class

''' <summary>A unit holding more than 120 saved DMM tests, on COM7 for this class alone.</summary>
Public Class LongListTests
    <Fact>
    Public Sub ALongListIsShownTenAtATimeAndThePageButtonsStepThroughIt()
        ' With the sample's own DMM test first, test n stands at position n + 1 of 131.
        Dim Saved = Enumerable.Range(1, 130).Select(Function(n) String.Format("test 0 {0} 41 00 01-01-21 00:{1:00}:{2:00}", n, n \ 60, n Mod 60))
        Dim Socat = StandIn(SampleState() & String.Join(vbLf, Saved) & vbLf, 7)
        Try
            ChoosePort(7)
            UploadTests.ChooseAction("Saved DMM Tests")
            Dim W = MainWindow()
            Dim Times As Func(Of String()) = Function() W.lstSavedTests.Items.Cast(Of String)().Select(Function(t) t.Substring(t.LastIndexOf(vbTab) + 1)).ToArray()
            OnUI(Sub()
                     Assert.Equal({"10:30:00", "00:00:01", "00:00:02", "00:00:03", "00:00:04", "00:00:05", "00:00:06", "00:00:07", "00:00:08", "00:00:09"}, Times())
                     Assert.True(W.btnNextPage.Visible AndAlso W.btnPrevPage.Visible)
                     ' The first page is 131 - 120 = 11; Next steps it down 10 and no lower than 2.
                     W.btnNextPage.PerformClick()
                     Assert.Equal("00:00:01", Times()(0))
                     W.btnPrevPage.PerformClick()
                     Assert.Equal("00:00:11", Times()(0))
                     W.btnNextPage.PerformClick()
                     W.btnNextPage.PerformClick()
                     ' Below 10 Next wraps up to 2 + 103 = 105.
                     Assert.Equal({"00:01:44", "00:01:53"}, {Times()(0), Times()(9)})
                 End Sub)
        Finally
            StopStandIn(Socat)
        End Try
    End Sub
End Class

''' <summary>
''' A unit that also holds an S/ND DMM test, a TDR graph and an impedance graph (copies of the
''' sample's tests in other modes), on COM7 for this class alone.
''' </summary>
Public Class OtherModesTests
    Implements IDisposable
    Private ReadOnly Socat As Diagnostics.Process

    ''' <summary>A saved test on Page: the sample's record on FromPage with its bytes edited (old, new, ...).</summary>
    Private Shared Function SavedTest(ByVal List As Integer, ByVal Page As Integer, ByVal Mode As String, ByVal FromPage As Integer, ByVal ParamArray Edits As String()) As String
        Dim Record As String = String.Join(vbLf, SampleState().Split(CChar(vbLf)).Where(Function(l) l.StartsWith("record " & FromPage & " ")))
        For e As Integer = 0 To Edits.Length - 1 Step 2
            Record = Record.Replace(Edits(e), Edits(e + 1))
        Next
        Return String.Format("test {0} {1} {2} 00 16-06-21 11:45:30", List, Page, Mode) & vbLf & Record.Replace("record " & FromPage & " ", "record " & Page & " ") & vbLf
    End Function

    Public Sub New()
        ' Config 0 is the mode; config 31 picks the secondary reading, 3 for S/ND.
        Socat = StandIn(SampleState() &
            SavedTest(0, 2, "60", 1, "18 FC 41", "18 FC 60", "record 1 00 00 00 00 00 01 00 00 00 00", "record 1 00 00 00 00 00 01 00 00 00 03") &
            SavedTest(1, 22, "22", 21, "3A 33 30 00 00 00 00 00 00 00 00 00 00 20", "3A 33 30 00 00 00 00 00 00 00 00 00 00 22") &
            SavedTest(1, 23, "37", 21, "3A 33 30 00 00 00 00 00 00 00 00 00 00 20", "3A 33 30 00 00 00 00 00 00 00 00 00 00 37"), 7)
        ChoosePort(7)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopStandIn(Socat)
    End Sub

    Private Shared Sub Recall(ByVal List As String, ByVal Index As Integer)
        UploadTests.ChooseAction(List)
        OnUI(Sub() MainWindow().lstSavedTests.SelectedIndex = Index)
    End Sub

    Private Shared Function SavedCsv() As String
        Dim Csv As String = Path.GetFullPath("other.csv")
        OnUI(Sub() MainWindow().btnSaveTest.PerformClick(), FileChosen(Csv))
        Return File.ReadAllText(Csv)
    End Function

    <Fact>
    Public Sub AnSndReadingIsSavedInDbAsTheUnitShowsIt()
        Recall("Saved DMM Tests", 1)
        Assert.Contains("S/ND(dB),12.34", SavedCsv())
    End Sub

    <Fact>
    Public Sub ATdrGraphSavesTheDistancesOfItsScaleAndAnImpedanceGraphListsKOhms()
        Recall("Saved Graph Tests", 1)
        ' 240 points over 361 mm / 32 a point: the last at 2.696 m, as the screen's scale ends.
        Assert.Contains(vbCrLf & "2.69621875,", SavedCsv())
        Recall("Saved Graph Tests", 2)
        OnUI(Sub() Assert.EndsWith(" kOhms", CStr(MainWindow().lstGraphValues.Items(0))))
    End Sub
End Class

''' <summary>A unit with the TFT display (micro 2.x), on COM7 for this class alone.</summary>
Public Class TftScreenTests
    <Fact>
    Public Sub TheRightHandPanelOfAnUploadedTftScreenStaysWhite()
        ' Its screen: one black line from (40, 200) to (80, 200) in the TFT record layout.
        Dim State As String = String.Join(vbLf, SampleState().Split(CChar(vbLf)).Where(Function(l) Not l.StartsWith("screen "))).Replace("micro 4.2 ", "micro 2.2 ")
        Dim Socat = StandIn(State & vbLf & "screen 02 00 28 00 C8 00 50 00 C8 00 01" & vbLf, 7)
        Try
            ChoosePort(7)
            UploadTests.ChooseAction("Upload Screen")
            Dim W = MainWindow()
            OnUI(Sub()
                     Dim Shot As New Bitmap(W.picLCDScreen.Width, W.picLCDScreen.Height)
                     Defs.paint_LCDScreen(Graphics.FromImage(Shot))
                     Assert.Equal(Color.Black.ToArgb(), Shot.GetPixel(60, 200).ToArgb())
                     Assert.Equal(Color.White.ToArgb(), Shot.GetPixel(400, 100).ToArgb())
                 End Sub)
        Finally
            StopStandIn(Socat)
        End Try
    End Sub
End Class
