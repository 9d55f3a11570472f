' Stand-in for the LT51 handheld line tester, which is a device: a console program that speaks the
' unit's serial protocol on standard input and output, run behind
'   socat PTY,link=COM7,raw,echo=0 EXEC:"mono LT51StandIn.exe <state file>"
' Every answer is computed from the state file it is started with and from what the program has
' written since (kept for the run).
'
' The protocol, as LT51View's routines send and read it (bytes; multi-byte values low byte first):
'   99                      PC sync (also after a lone 00): answer BB (ACKCMD)
'   00 cmd p1 p2 p3 p4      a PC command:
'     A1 MEMREAD     hi lo n          -> n bytes of RAM from hi*256+lo
'     A3 EEPROMWRITE hi lo v          -> BB; from 1800 (E2P_PROTECTED) only while unprotected
'     A4 EEPROMREAD  hi lo n          -> n bytes of EEPROM
'     A5 / A6        unprotect / protect the area from 1800 -> BB
'     A7 RECALLSAVELIST list          -> count, then per test 33 bytes: page, mode, parameter,
'                                        14 zero bytes, date (8), time (8); padded to at least 310
'                                        bytes (221 for list 2, the recorder list). A list of more
'                                        than 120 tests sends its first 10 and is kept: until list 0
'                                        or 1 is asked for, 2 and above ask for the 10 tests from
'                                        that position (1-based) on, their number first
'     A8 RECALLRESULT 0 0 page kind   -> the saved record of that page, 96 bytes (kind 0, DMM)
'                                        or 64 + graph space (kind 1: 512 for 240 points, else 480)
'     A9 MSPREV      0 0 n            -> micro revision (16 characters), DSP revision (16)
'     AB EEPROMWRITEBLOCK hi lo n     -> BB, then n*8 raw bytes written from hi*256+lo
'     AC CONFIGLT51                   -> 50 configs, the graph (240 points when the micro
'                                        date's year is past 18, else 232), then 38 bytes: centre
'                                        and Tx frequency (4 each), Tx level (2, hundredths of a
'                                        dBm), the three DMM readings (4 each, hundredths), the
'                                        start frequency (4) and 12 zero bytes
'     AD CONFIGSETTING slot value     -> BB;  AE TXLEVEL lo hi -> BB
'     AF TXFREQ / B0 CENTERFREQ 4 bytes -> BB
'     B1 B2 B3 READDATA1..3           -> 4 bytes, the reading in thousandths: READ1 the first DMM
'                                        reading, READ2 the Tx frequency while TXSOURCE (config
'                                        10) is on and else the second, READ3 the third
'     BC UPLOADSCREEN                 -> the screen records
'   9E 80 0 0 0 0           erase the Rx calibration table -> C0 (DSPCODE_ERASED), then 32 raw
'                           bytes are the new table
'   9E 00 n0 n1 n2 n3       erase the DSP code -> C0, then n raw bytes are the code -> C1 (DSPCODE_PROG)
'   9F 00 n0 n1 n2 n3       n raw bytes compared with the DSP code -> C1 when equal, else A0
'   80                      BSL sync -> 90 (BSL_ACK); after it a BSL frame:
'     80 cmd l1 l2 al ah ll lh [data] ckl ckh   (l1 = 4 + data bytes, checksum as AddChkSum)
'     10 TXPWORD: 32 bytes matching flash FFE0..FFFF unlock -> 90, else A0 (BSL_NAK)
'     12 TXBLK: data programmed into flash from the address, clearing bits only (unlocked only) -> 90
'     14 RXBLK: -> 80 00 n n, n bytes of flash, checksum;  1E RXID: 16 bytes of flash from 0FF0
'     16 ERASE (segment of 512), 18 MASSERASE (main flash 1100..FFFF) -> 90
'     1A LOADPC: the micro runs from the address, the BSL locks -> 90;  21 MEMOFFSET -> 90
'
' The state file is text, one item a line ('#' starts a comment), numbers hex where bytes:
'   micro <16 characters>     dsp <16 characters>
'   eeprom|ram|flash <address> <bytes>    config <50 bytes>    graph <points>    screen <bytes>
'   centerfreq|txfreq|txlevel|startfreq <decimal>    dmm <three decimals, hundredths>
'   test <list 0-2> <page> <mode> <parameter> <dd-mm-yy> <hh:mm:ss>    record <page> <bytes>
Module Program
    Const ACK As Byte = &HBB
    Const BSL_ACK As Byte = &H90
    Const BSL_NAK As Byte = &HA0

    Private Micro As String = "", Dsp As String = ""
    Private ReadOnly Eeprom(&H1FFF) As Byte
    Private ReadOnly Ram(&HFFFF) As Byte
    Private ReadOnly Flash As New Dictionary(Of Integer, Byte)
    Private ReadOnly Config(49) As Byte
    Private Graph As New List(Of Byte)
    Private Screen As New List(Of Byte)
    Private DspCode As Byte() = {}
    Private ReadOnly RxCal(31) As Byte
    Private CenterFreq, TxFreq, StartFreq As Integer, TxLevel As Short
    Private ReadOnly Dmm(2) As Integer
    Private ReadOnly Tests As New List(Of String())
    Private ReadOnly Records As New Dictionary(Of Integer, Byte())
    Private Unprotected, BslSynced, BslUnlocked As Boolean
    Private PagedList As Integer = -1 ' the list of more than 120 tests last sent, whose pages follow
    Private MemOffset As Integer

    Private Input As Stream, Output As Stream

    Sub Main(ByVal args As String())
        LoadState(args(0))
        Input = Console.OpenStandardInput()
        Output = Console.OpenStandardOutput()
        Do
            Dim b As Integer = Input.ReadByte()
            If b < 0 Then Exit Do
            Select Case b
                Case &H99
                    Send(ACK)
                Case 0
                    Dim Cmd As Byte = Take(1)(0)
                    If Cmd = &H99 Then Send(ACK) Else PcCommand(Cmd, Take(4))
                Case &H9E, &H9F
                    DspCommand(CByte(b), Take(5))
                Case &H80
                    If BslSynced Then
                        BslFrame()
                    Else
                        BslSynced = True
                        Send(BSL_ACK)
                    End If
            End Select
        Loop
    End Sub

    Private Function Take(ByVal n As Integer) As Byte()
        Dim Buffer(n - 1) As Byte
        Dim Got As Integer = 0
        While Got < n
            Dim r As Integer = Input.Read(Buffer, Got, n - Got)
            If r <= 0 Then End
            Got += r
        End While
        Return Buffer
    End Function

    Private Sub Send(ByVal ParamArray Bytes As Byte())
        Threading.Thread.Sleep(5) ' the unit's turnaround before it answers
        Output.Write(Bytes, 0, Bytes.Length)
        Output.Flush()
    End Sub

    Private Function Padded(ByVal Bytes As IEnumerable(Of Byte), ByVal Length As Integer) As Byte()
        Return Bytes.Concat(Enumerable.Repeat(CByte(0), Length)).Take(Length).ToArray()
    End Function

    Private Function GraphPoints() As Integer
        Return If(Val(Right(Micro, 2)) > 18, 240, 232)
    End Function

    Private Sub WriteEeprom(ByVal Address As Integer, ByVal Value As Byte)
        If Address >= &H1800 AndAlso Not Unprotected Then Exit Sub
        If Address <= Eeprom.Length - 1 Then Eeprom(Address) = Value
    End Sub

    Private Sub PcCommand(ByVal Cmd As Byte, ByVal p As Byte())
        Dim Address As Integer = p(0) * 256 + p(1)
        Select Case Cmd
            Case &HA1
                Send(Enumerable.Range(Address, p(2)).Select(Function(a) Ram(a And &HFFFF)).ToArray())
            Case &HA3
                WriteEeprom(Address, p(2))
                Send(ACK)
            Case &HA4
                Send(Enumerable.Range(Address, p(2)).Select(Function(a) Eeprom(a And &H1FFF)).ToArray())
            Case &HA5, &HA6
                Unprotected = (Cmd = &HA5)
                Send(ACK)
            Case &HA7
                Dim Paging As Boolean = PagedList >= 0 AndAlso p(0) >= 2
                If Not Paging Then PagedList = Math.Min(CInt(p(0)), 2)
                Dim InList = Tests.Where(Function(x) Val(x(0)) = PagedList).ToList()
                Dim Reply As New List(Of Byte)
                For Each t In InList.Skip(If(Paging, p(0) - 1, 0)).Take(If(Paging OrElse InList.Count > 120, 10, InList.Count))
                    Reply.AddRange({CByte(t(1)), CByte("&H" & t(2)), CByte("&H" & t(3))})
                    Reply.AddRange(New Byte(13) {})
                    Reply.AddRange(Padded(Text.Encoding.ASCII.GetBytes(t(4)), 8))
                    Reply.AddRange(Padded(Text.Encoding.ASCII.GetBytes(t(5)), 8))
                Next
                Reply.Insert(0, CByte(If(Paging, Reply.Count \ 33, InList.Count)))
                Send(Padded(Reply, Math.Max(Reply.Count, If(PagedList = 2, 221, 310))))
                If InList.Count <= 120 Then PagedList = -1
            Case &HA8
                Dim Record As Byte() = Nothing
                If Not Records.TryGetValue(p(2), Record) Then Record = {}
                Send(Padded(Record, If(p(3) = 0, 96, 64 + If(GraphPoints() = 240, 512, 480))))
            Case &HA9
                Send(Padded(Text.Encoding.ASCII.GetBytes(Micro.PadRight(16).Substring(0, 16) & Dsp.PadRight(16).Substring(0, 16)), p(2)))
            Case &HAB
                Send(ACK)
                Dim Block As Byte() = Take(p(2) * 8)
                For i As Integer = 0 To Block.Length - 1
                    WriteEeprom(Address + i, Block(i))
                Next
            Case &HAC
                Dim Reply As New List(Of Byte)(Config)
                Reply.AddRange(Padded(Graph, GraphPoints()))
                Reply.AddRange(BitConverter.GetBytes(CenterFreq))
                Reply.AddRange(BitConverter.GetBytes(TxFreq))
                Reply.AddRange(BitConverter.GetBytes(TxLevel))
                For Each d In Dmm
                    Reply.AddRange(BitConverter.GetBytes(d))
                Next
                Reply.AddRange(BitConverter.GetBytes(StartFreq))
                Send(Padded(Reply, 50 + GraphPoints() + 38))
            Case &HAD
                If p(0) < Config.Length Then Config(p(0)) = p(1)
                Send(ACK)
            Case &HAE
                TxLevel = BitConverter.ToInt16(p, 0)
                Send(ACK)
            Case &HAF
                TxFreq = BitConverter.ToInt32(p, 0)
                Send(ACK)
            Case &HB0
                CenterFreq = BitConverter.ToInt32(p, 0)
                Send(ACK)
            Case &HB1
                Send(BitConverter.GetBytes(Dmm(0) * 10))
            Case &HB2
                Send(BitConverter.GetBytes(If(Config(10) = 1, TxFreq * 1000, Dmm(1) * 10)))
            Case &HB3
                Send(BitConverter.GetBytes(Dmm(2) * 10))
            Case &HBC
                Send(Screen.ToArray())
        End Select
    End Sub

    Private Sub DspCommand(ByVal Cmd As Byte, ByVal p As Byte())
        If Cmd = &H9E AndAlso p(0) = &H80 Then
            Send(&HC0)
            Take(32).CopyTo(RxCal, 0)
            Exit Sub
        End If
        If Cmd = &H9E Then Send(&HC0)
        Dim Code As Byte() = Take(BitConverter.ToInt32(p, 1))
        If Cmd = &H9E Then
            DspCode = Code
            Send(&HC1)
        Else
            Send(If(Code.SequenceEqual(DspCode), CByte(&HC1), BSL_NAK))
        End If
    End Sub

    Private Function FlashByte(ByVal Address As Integer) As Byte
        Dim Value As Byte
        Return If(Flash.TryGetValue(Address, Value), Value, CByte(&HFF))
    End Function

    Private Sub BslFrame()
        BslSynced = False
        Dim Head As Byte() = Take(3)
        Dim Body As Byte() = Take(Head(1))
        Dim Check As Byte() = Take(2)
        Dim Frame As Byte() = New Byte() {&H80}.Concat(Head).Concat(Body).ToArray()
        Dim Lo As Byte = 0, Hi As Byte = 0
        For i As Integer = 0 To Frame.Length - 1 Step 2
            Lo = Lo Xor Frame(i)
            If i + 1 < Frame.Length Then Hi = Hi Xor Frame(i + 1)
        Next
        If (Not Lo And &HFF) <> Check(0) OrElse (Not Hi And &HFF) <> Check(1) Then
            Send(BSL_NAK)
            Exit Sub
        End If
        Dim Address As Integer = MemOffset + Body(0) + Body(1) * 256
        Dim Length As Integer = Body(2) + Body(3) * 256
        Dim Data As Byte() = Body.Skip(4).ToArray()
        Select Case Head(0)
            Case &H10
                BslUnlocked = Data.Length = 32 AndAlso Enumerable.Range(0, 32).All(Function(i) Data(i) = FlashByte(&HFFE0 + i))
                Send(If(BslUnlocked, BSL_ACK, BSL_NAK))
            Case &H12
                If Not BslUnlocked Then
                    Send(BSL_NAK)
                    Exit Sub
                End If
                For i As Integer = 0 To Data.Length - 1
                    Flash(Address + i) = FlashByte(Address + i) And Data(i) ' programming only clears bits
                Next
                Send(BSL_ACK)
            Case &H14, &H1E
                If Head(0) = &H1E Then Address = &HFF0 : Length = 16
                Dim Reply As New List(Of Byte) From {&H80, 0, CByte(Length), CByte(Length)}
                Reply.AddRange(Enumerable.Range(Address, Length).Select(Function(a) FlashByte(a)))
                Reply.AddRange(New Byte() {0, 0})
                Send(Reply.ToArray())
            Case &H16
                For a As Integer = Address And Not &H1FF To (Address Or &H1FF)
                    Flash.Remove(a)
                Next
                Send(BSL_ACK)
            Case &H18
                For Each a In Flash.Keys.Where(Function(k) k >= &H1100).ToList()
                    Flash.Remove(a)
                Next
                Send(BSL_ACK)
            Case &H1A
                BslUnlocked = False
                MemOffset = 0
                Send(BSL_ACK)
            Case &H21
                MemOffset = (Body(0) + Body(1) * 256) * &H10000
                Send(BSL_ACK)
            Case Else
                Send(BSL_NAK)
        End Select
    End Sub

    Private Function HexBytes(ByVal Words As IEnumerable(Of String)) As Byte()
        Return Words.Select(Function(w) CByte("&H" & w)).ToArray()
    End Function

    Private Sub LoadState(ByVal FileName As String)
        For Each Line In File.ReadAllLines(FileName)
            Dim Item As String = Line.Split("#"c)(0).Trim()
            If Item = "" Then Continue For
            Dim Words As String() = Item.Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim Rest As String = Item.Substring(Words(0).Length).Trim()
            Select Case Words(0).ToLower()
                Case "micro" : Micro = Line.Substring(Line.IndexOf("micro") + 6)
                Case "dsp" : Dsp = Line.Substring(Line.IndexOf("dsp") + 4)
                Case "eeprom" : HexBytes(Words.Skip(2)).CopyTo(Eeprom, CInt("&H" & Words(1)))
                Case "ram" : HexBytes(Words.Skip(2)).CopyTo(Ram, CInt("&H" & Words(1)))
                Case "flash"
                    Dim Bytes As Byte() = HexBytes(Words.Skip(2))
                    For i As Integer = 0 To Bytes.Length - 1
                        Flash(CInt("&H" & Words(1)) + i) = Bytes(i)
                    Next
                Case "config" : HexBytes(Words.Skip(1)).CopyTo(Config, 0)
                Case "graph" : Graph.AddRange(HexBytes(Words.Skip(1)))
                Case "screen" : Screen.AddRange(HexBytes(Words.Skip(1)))
                Case "centerfreq" : CenterFreq = CInt(Rest)
                Case "txfreq" : TxFreq = CInt(Rest)
                Case "txlevel" : TxLevel = CShort(Rest)
                Case "startfreq" : StartFreq = CInt(Rest)
                Case "dmm"
                    For i As Integer = 0 To 2
                        Dmm(i) = CInt(Words(i + 1))
                    Next
                Case "test" : Tests.Add(Words.Skip(1).ToArray())
                Case "record"
                    Dim Page As Integer = CInt(Words(1))
                    Dim Old As Byte() = Nothing
                    If Not Records.TryGetValue(Page, Old) Then Old = {}
                    Records(Page) = Old.Concat(HexBytes(Words.Skip(2))).ToArray()
            End Select
        Next
    End Sub
End Module
