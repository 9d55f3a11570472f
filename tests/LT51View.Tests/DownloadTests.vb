Imports LT51View

''' <summary>
''' The class shares one SampleUnit fixture, so memory programmed by one test stays in the unit for
''' the next.
''' </summary>
Public Class DownloadTests
    Implements IClassFixture(Of SampleUnit)

    Private Shared Function W() As frmLT51View
        Return OnTab(Function(f) f.TabDownload)
    End Function

    ''' <summary>
    ''' The file is chosen in a step of its own, so FileChosen answers only the open dialog. Message
    ''' boxes raised while programming get their first button.
    ''' </summary>
    Private Shared Sub ProgramMicro(ByVal FileName As String, ByVal Verify As Boolean)
        OnUI(Sub() W().btnSelectMicroCode.PerformClick(), FileChosen(FileName))
        OnUI(Sub()
                 W().chbVerifyMicro.Checked = Verify
                 W().btnProgramMicro.PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub ATiTxtAndAnIntelHexFileProgramAndVerify()
        ' A TI-TXT file: "@" lines set the address, hex lines carry bytes, and "q" ends the file.
        ' That gives 8 bytes at F000 plus 2 at FFFE, 10 in all.
        File.WriteAllText("micro.txt", "@F000" & vbCrLf & "31 40 00 0A B2 40 80 5A" & vbCrLf & "@FFFE" & vbCrLf & "00 F0" & vbCrLf & "q" & vbCrLf)
        ProgramMicro("micro.txt", True)
        OnUI(Sub() Assert.EndsWith("bytes programmed, verifying  10 bytes OK" & vbCrLf, W().txtInfo.Text))
        ' The start address record (type 5) carries no program data.
        File.WriteAllText("micro.hex", ":04F000003140000A91" & vbCrLf & ":0400000500F0000007" & vbCrLf & ":02FFFE0000F011" & vbCrLf & ":00000001FF" & vbCrLf)
        ' An Intel HEX file with 4 data bytes at F000 and 2 at FFFE, ending with the end-of-file
        ' record, so 6 bytes are verified.
        ProgramMicro("micro.hex", True)
        OnUI(Sub()
                 Assert.EndsWith("verifying  6 bytes OK" & vbCrLf, W().txtInfo.Text)
                 ' Reset loads the program counter from the reset vector just programmed.
                 W().btnResetMicro.PerformClick()
                 Assert.EndsWith("Micro reset" & vbCrLf, W().txtInfo.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub AnOddByteCountWithATrailingSpaceAndABlankLineProgramsJustItsBytes()
        ' The trailing space must not count as an empty fourth byte, and the blank line adds none,
        ' so 3 bytes are programmed.
        File.WriteAllText("odd.txt", "@F000" & vbCrLf & "31 40 00 " & vbCrLf & vbCrLf & "q" & vbCrLf)
        ProgramMicro("odd.txt", True)
        OnUI(Sub() Assert.EndsWith(" 3 bytes programmed, verifying  3 bytes OK" & vbCrLf, W().txtInfo.Text))
    End Sub

    <Fact>
    Public Sub AByteTheUnitDoesNotHoldFailsVerifyWithItsAddress()
        ' Information memory at 1000 holds 00 and a mass erase leaves it: programming cannot set bits.
        File.WriteAllText("info.txt", "@1000" & vbCrLf & "00 5A" & vbCrLf & "q" & vbCrLf)
        ' Emptied so that Last gives this run's error.
        Dialogs.Clear()
        ProgramMicro("info.txt", True)
        ' 00 at 1000 matches what the unit holds, but 5A at 1001 does not, so the first mismatch
        ' reported is 1001.
        Assert.Equal("Error: &H1001", Dialogs.Last())
    End Sub

    <Fact>
    Public Sub DspCodeProgramsAndVerifiesAndAutoUpdateRunsBoth()
        ' 300 bytes running 0 to 250 and then 0 to 48, so verification compares bytes that differ
        ' from one another.
        File.WriteAllBytes("dsp.ldr", Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 251)).ToArray())
        File.WriteAllText("micro2.txt", "@F000" & vbCrLf & "31 40" & vbCrLf & "q" & vbCrLf)
        OnUI(Sub() W().btnSelectDSPCode.PerformClick(), FileChosen("dsp.ldr"))
        OnUI(Sub() W().btnSelectMicroCode.PerformClick(), FileChosen("micro2.txt"))
        OnUI(Sub()
                 W().chbVerifyDSP.Checked = True
                 W().chbVerifyMicro.Checked = True
                 W().btnProgramDSP.PerformClick()
                 Assert.EndsWith(" 300 bytes OK" & vbCrLf, W().txtInfo.Text)
                 ' The pattern is anchored at "^", so auto update must clear the info box before
                 ' programming the micro and then the DSP.
                 W().btnAutoUpdate.PerformClick()
                 Assert.Matches("^Programming .*micro2.txt\r\n 2 bytes programmed, verifying  2 bytes OK\r\nProgramming DSP .*dsp.ldr\r\n 300 bytes OK\r\n$", W().txtInfo.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub CalibrationValuesUploadShowAndProgramBack()
        File.Delete("c:\a51\code\MSP430\a51.lst")
        File.Delete("A51T1234.cal")
        OnUI(Sub() W().btnUploadCalValues.PerformClick(), AddressOf Cancelled)
        Assert.False(File.Exists("A51T1234.cal"))
        OnUI(Sub() W().btnUploadCalValues.PerformClick(), FileChosen("A51T1234.cal"))
        Dim Cal As String = File.ReadAllText("A51T1234.cal")
        ' The sample unit's 64 calibration bytes, 10 through 4F, are saved as 128 hex characters
        ' with no separators.
        Assert.Equal(String.Concat(Enumerable.Range(&H10, 64).Select(Function(b) b.ToString("X2"))), Cal)
        OnUI(Sub() W().btnShowCalValues.PerformClick(), FileChosen("A51T1234.cal"))
        ' Val converts the hex literal to 4368, the decimal form the info box shows.
        OnUI(Sub() Assert.Contains("VDCPOS" & vbTab & vbTab & Val("&H1110"), W().txtInfo.Text))
        ' Unticked, the frequency adjust values (1931 to 1935) stay as the unit has them; ticked, they are written too.
        Dim Edited As String = "7E" & Cal.Substring(2, 96) & "FFFFFFFFFF" & Cal.Substring(108)
        File.WriteAllText("new.cal", Edited)
        For Each Ticked As Boolean In {False, True}
            OnUI(Sub()
                     W().chbProgFreqCalValues.Checked = Ticked
                     W().btnProgramCalValues.PerformClick()
                 End Sub, FileChosen("new.cal"))
            OnUI(Sub() W().btnUploadCalValues.PerformClick(), FileChosen("again.cal"))
            ' Unticked, only byte 0 changes, and the frequency values come back as the unit had
            ' them.
            Assert.Equal(If(Ticked, Edited, "7E" & Cal.Substring(2)), File.ReadAllText("again.cal"))
        Next
        Dim Factory = OnTab(Function(f) f.TabFactory)
        OnUI(Sub()
                 Factory.txtEepromAddress.Text = "1900"
                 ' The value 7E read at EEPROM address 1900 shows that the calibration block
                 ' starts there.
                 Factory.btnEepromRead.PerformClick()
                 Assert.Equal("7E", Factory.lblEepromValue.Text)
             End Sub)
    End Sub
End Class
