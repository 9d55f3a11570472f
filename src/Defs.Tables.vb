' Holds shared program state as public module fields: fixed-size transfer buffers, parallel string
' and value arrays, per-service limit templates, baseline and calibration curves, and small lookup
' tables, plus two small helpers. Because the fields are public module members, any code in the
' program reads and writes them directly, with no locking or call order enforced here. Arrays
' declared with a bound are allocated zero-filled when the module initializes, while unsized
' arrays stay Nothing until something assigns them. myHex formats one byte as text, and OpenFile
' maps a one-letter mode onto the legacy FileOpen call.
Option Strict Off
Option Explicit On

Partial Module Defs

    Public HiliteColor As System.Drawing.Color = System.Drawing.Color.Red

    ''' <summary>
    ''' A VB bound is the last index, not the count, so UploadScreenData(11000) holds 11001 bytes
    ''' (0..11000). The same holds for every bounded array below: TxData has 1025 entries and RxData
    ''' has 577.
    ''' </summary>
    Public UploadScreenData(11000) As Byte
    Public TxData(1024) As Byte ' {1024}
    Public RxData(576) As Byte
    Public TxBlkOut(256) As Byte
    Public RxBlkIn(256) As Byte
    Public ScreenCMD(100) As String
    Public GraphData(240) As Short
    ''' <summary>
    ''' ConfigData(49) has indices 0..49, which is 50 bytes. ConfigDataMax on the next line lists
    ''' exactly 50 values, so one index addresses the same position in both arrays.
    ''' </summary>
    Public ConfigData(49) As Byte '{49}
    Public ConfigDataMax() As Byte = {255, 4, 2, 7, 10, 1, 3, 3, 2, 1, 3, 1, 255, 9, 5, 3, 1, 2, 2, 3, 31, 5, 239, 5, 5, 255, 14, 100, 2, 255, 255, 4, 5, 255, 4, 1, 255, 4, 1, 3, 5, 1, 1, 1, 1, 1, 1, 1, 1, 1}
    Public RecSamplingInterval() As Byte = {1, 2, 5, 10, 60}
    ''' <summary>
    ''' 422 signed samples, indices 0..421, stored as Short. Every value, from -1726 to 1057, fits
    ''' that type's range.
    ''' </summary>
    Public FDRBaseLine() As Short = {1057, 896, 726, 558, 403, 268, 158, 76, 21, -6,
        -17, -14, -5, 0, 7, -1, -14, -46, -88, -140,
        -194, -249, -297, -338, -366, -384, -390, -387, -377, -365,
        -354, -347, -347, -354, -372, -394, -423, -453, -483, -509,
        -530, -545, -552, -552, -548, -537, -527, -517, -511, -509,
        -511, -519, -531, -549, -564, -580, -595, -606, -611, -614,
        -612, -607, -596, -587, -578, -570, -567, -564, -565, -568,
        -573, -577, -584, -586, -589, -589, -587, -582, -576, -570,
        -564, -560, -555, -552, -553, -555, -558, -561, -565, -568,
        -569, -570, -569, -566, -560, -557, -551, -546, -542, -540,
        -539, -539, -541, -545, -549, -553, -555, -558, -559, -559,
        -558, -555, -553, -550, -547, -546, -546, -547, -549, -552,
        -555, -560, -563, -566, -568, -567, -567, -564, -561, -557,
        -552, -547, -542, -538, -534, -531, -527, -525, -522, -520,
        -520, -515, -511, -507, -502, -499, -494, -489, -490, -480,
        -477, -473, -469, -470, -468, -466, -463, -462, -461, -458,
        -457, -454, -451, -448, -446, -444, -443, -442, -442, -442,
        -444, -444, -446, -447, -446, -448, -447, -446, -444, -444,
        -443, -441, -440, -438, -438, -438, -437, -437, -437, -437,
        -436, -435, -433, -432, -429, -426, -492, -485, -481, -477,
        -474, -469, -466, -463, -459, -455, -453, -449, -441, -435,
        -430, -1726, -1554, -1427, -1344, -1298, -1279, -1283, -1297, -1315,
        -1330, -1334, -1325, -1298, -1257, -1202, -1138, -1071, -1005, -945,
        -896, -860, -837, -826, -825, -828, -835, -839, -839, -831,
        -814, -787, -753, -716, -676, -638, -605, -578, -559, -548,
        -544, -547, -552, -559, -565, -566, -563, -554, -539, -520,
        -498, -474, -453, -432, -417, -407, -402, -401, -402, -408,
        -414, -418, -421, -419, -415, -406, -396, -382, -368, -354,
        -337, -331, -323, -317, -313, -312, -311, -308, -307, -302,
        -297, -288, -279, -267, -255, -244, -233, -223, -216, -210,
        -206, -203, -201, -199, -197, -194, -191, -184, -177, -168,
        -158, -147, -137, -128, -120, -113, -108, -104, -102, -99,
        -98, -96, -94, -90, -86, -80, -74, -67, -60, -54,
        -48, -43, -39, -38, -37, -38, -39, -40, -42, -43,
        -44, -44, -42, -41, -39, -35, -32, -29, -25, -22,
        -19, -18, -15, -12, -11, -8, -7, -3, 0, -1,
        9, 13, 19, 24, 29, 35, 40, 45, 48, 53,
        57, 61, 65, 69, 73, 79, 85, 91, 96, 102,
        108, 112, 117, 121, 125, 128, 130, 132, 135, 136,
        139, 140, 143, 146, 149, 151, 154, 158, 159, 161,
        163, 164, 165, 165, 165, 164, 164, 163, 165, 164,
        165, 166, 168, 169, 170, 172, 174, 177, 179, 181,
        183, 187}
    ''' <summary>
    ''' These two arrays, and CenterFrequencyEntries below, are declared without a size and stay
    ''' Nothing until assigned or ReDim'd. Indexing them earlier throws NullReferenceException.
    ''' </summary>
    Public BodeBaseLine() As Short
    Public TxGraphBaseLine() As Short
    Public Const MaxMove As Short = 100
    Public Const MaxPhase As Short = 180
    ''' <summary>
    ''' Together with MinTxPwr, this bounds the range to -80..20, a span of 100.
    ''' </summary>
    Public Const MaxTxPwr As Short = 20
    Public Const MinTxPwr As Short = -80
    Public ChangeFreq As Boolean
    Public FreqRes(10) As Single
    Public CenterFrequencyEntries() As Integer
    ''' <summary>
    ''' ConfigString and ConfigValue share the bound 150, so each has 151 slots and one index can
    ''' address both.
    ''' </summary>
    Public ConfigString(150) As String '{150}
    Public ConfigValue(150) As Byte '{150}
    Public FilterStrings(9) As String '{9}
    Public ServiceStrings(16) As String '{16}
    Public DMMMeter(2) As Integer '{2}
    Public ZStrings(4) As String '{4}
    Public SourceStrings(4) As String '{4}
    Public GaugeStrings(5) As String '{5)
    Public LTypeStrings(1) As String '{1}
    Public HookStrings(1) As String '{1}
    Public TerminalStrings(2) As String '{2}
    Public CursorIsVisible As Boolean
    Public HideCursor As Boolean
    ''' <summary>
    ''' DMM_x_ofs, DMM_y_ofs and DMMMeter each have bound 2, giving three entries at indices 0..2.
    ''' </summary>
    Public DMM_x_ofs(2) As Short
    Public DMM_y_ofs(2) As Short
    Public MainMenuText(5) As String
    Public SubMenuText(5) As String
    ''' <summary>
    ''' The five SavedTestList arrays share bound 128, so each holds the 129 entries noted in the
    ''' comments. One index describes a single saved test across all five.
    ''' </summary>
    Public SavedTestListPage(128) As Byte '129
    Public SavedTestListMeasMode(128) As Byte '129
    Public SavedTestListDate(128) As String '129
    Public SavedTestListTime(128) As String '129
    Public SavedTestListNumResults(128) As UInteger '129
    ''' <summary>
    ''' Bound 31 gives 32 entries, indices 0..31. The Tx table is signed (SByte, -128..127), while
    ''' the Rx table is unsigned (Byte, 0..255).
    ''' </summary>
    Public CalTxFreqResponse(31) As SByte ' 31
    Public CalRxFreqResponse(31) As Byte ' 31
    ''' <summary>
    ''' Index 0 is January. February is fixed at 28, so the table alone does not account for leap
    ''' years.
    ''' </summary>
    Public MonthTable() As Byte = {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
    ''' <summary>
    ''' WindowENBW and WindowPSDBW list their constants in the same five-window order, so one window
    ''' index selects matching entries from both.
    ''' </summary>
    Public WindowENBW() As Short = {FLATTOPENBW, HANNINGENBW, KAISER3ENBW, HARRISENBW, RECTANGENBW}  'effective noise bandwidth in Hz
    Public WindowPSDBW() As Short = {FLATTOPPSDBW, HANNINGPSDBW, KAISER3PSDBW, HARRISPSDBW, RECTANGPSDBW}  'peak signal detect bandwidth in Hz

    ''' <summary>
    ''' Each Freq array starts all zero because only its bound is given, so it must be filled before
    ''' use. The other arrays in each group have eight initialized values, matching the bound of 7
    ''' here.
    ''' </summary>
    Public templateADSL2PLUSFreq(7) As Byte
    Public templateADSL2PLUSNoise() As Byte = {63, 63, 63, 63, 53, 53, 53, 53}
    Public templateADSL2PLUSRLoss() As Byte = {8, 10, 13, 15, 15, 15, 15, 15}
    Public templateADSL2PLUSLCL() As Byte = {40, 40, 40, 40, 40, 40, 40, 40}
    Public templateADSL2PLUSILoss() As Byte = {27, 31, 35, 38, 41, 47, 58, 84}
    Public templateADSL2PLUSNEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSL2PLUSFEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    ''' <summary>
    ''' The ADSL2 and ADSL groups below hold the same values as the ADSL2PLUS group above.
    ''' </summary>
    Public templateADSL2Freq(7) As Byte
    Public templateADSL2Noise() As Byte = {63, 63, 63, 63, 53, 53, 53, 53}
    Public templateADSL2RLoss() As Byte = {8, 10, 13, 15, 15, 15, 15, 15}
    Public templateADSL2LCL() As Byte = {40, 40, 40, 40, 40, 40, 40, 40}
    Public templateADSL2ILoss() As Byte = {27, 31, 35, 38, 41, 47, 58, 84}
    Public templateADSL2NEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSL2FEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLFreq(7) As Byte
    Public templateADSLNoise() As Byte = {63, 63, 63, 63, 53, 53, 53, 53}
    Public templateADSLRLoss() As Byte = {8, 10, 13, 15, 15, 15, 15, 15}
    Public templateADSLLCL() As Byte = {40, 40, 40, 40, 40, 40, 40, 40}
    Public templateADSLILoss() As Byte = {27, 31, 35, 38, 41, 47, 58, 84}
    Public templateADSLNEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLFEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLLiteFreq(7) As Byte
    Public templateADSLLiteNoise() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLLiteRLoss() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLLiteLCL() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLLiteILoss() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLLiteNEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateADSLLiteFEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateSHDSLFreq(8) As Byte
    Public templateSHDSLNoise() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateSHDSLRLoss() As Byte = {10, 14, 15, 15, 15, 15, 15, 15}
    Public templateSHDSLLCL() As Byte = {45, 45, 45, 40, 40, 40, 40, 40}
    Public templateSHDSLILoss() As Byte = {29, 38, 38, 47, 47, 56, 70, 78}
    Public templateSHDSLNEXT() As Byte = {65, 65, 60, 60, 60, 60, 60, 60}
    Public templateSHDSLFEXT() As Byte = {65, 65, 60, 60, 60, 60, 60, 60}
    Public templatePOTSFreq(7) As Byte
    Public templatePOTSNoise() As Byte = {60, 60, 60, 60, 60, 60, 60, 60}
    Public templatePOTSRLoss() As Byte = {5, 5, 5, 5, 5, 5, 5, 5}
    Public templatePOTSLCL() As Byte = {40, 40, 40, 40, 40, 40, 40, 40}
    Public templatePOTSILoss() As Byte = {15, 15, 15, 15, 15, 15, 15, 15}
    Public templatePOTSNEXT() As Byte = {50, 50, 50, 50, 50, 50, 50, 50}
    Public templatePOTSFEXT() As Byte = {50, 50, 50, 50, 50, 50, 50, 50}
    Public templateHDSLFreq(7) As Byte
    Public templateHDSLNoise() As Byte = {70, 70, 70, 70, 70, 70, 70, 70}
    Public templateHDSLRLoss() As Byte = {6, 7, 9, 10, 15, 15, 15, 15}
    Public templateHDSLLCL() As Byte = {40, 40, 40, 40, 40, 40, 40, 40}
    Public templateHDSLILoss() As Byte = {10, 15, 18, 21, 25, 27, 28, 31}
    Public templateHDSLNEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateHDSLFEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateISDNFreq(7) As Byte
    Public templateISDNNoise() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateISDNRLoss() As Byte = {3, 4, 5, 6, 7, 9, 10, 15}
    Public templateISDNLCL() As Byte = {40, 40, 40, 40, 40, 40, 40, 40}
    Public templateISDNILoss() As Byte = {11, 13, 15, 18, 22, 32, 36, 38}
    Public templateISDNNEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    Public templateISDNFEXT() As Byte = {65, 65, 65, 65, 65, 65, 65, 65}
    ''' <summary>
    ''' In VB.NET the single As clause applies to both names, so myKeycode and myModifiers are both
    ''' Short.
    ''' </summary>
    Public myKeycode, myModifiers As Short
    Public Const HP3589A_NUM_DATA_POINTS As Short = 30
    ''' <summary>
    ''' Exactly 30 values, indices 0..29, matching the point-count constant above.
    ''' </summary>
    Public HP3589ATxResponse() As Single = {0, -0.06, 0, -0.08, -0.13, -0.14, -0.14, -0.14, -0.15, -0.18, -0.2, -0.23, -0.27, -0.3, -0.33, -0.36, -0.39, -0.42, -0.44, -0.47, -0.49, -0.52, -0.54, -0.57, -0.59, -0.6, -0.62, -0.64, -0.66, -0.67}

    ''' <summary>
    ''' Pads a leading zero because Hex omits one. For example, 10 gives "A" from Hex and becomes
    ''' "0A", while 171 gives "AB" unchanged. Since a Byte is at most 255 ("FF"), the result is
    ''' always two uppercase hex digits. The value is passed ByRef but is never modified.
    ''' </summary>
    Public Function myHex(ByRef Value As Byte) As String
        If Value < 16 Then
            myHex = "0" & Hex(Value)
        Else
            myHex = Hex(Value)
        End If
    End Function

    ''' <summary>
    ''' Returns True only after the selected FileOpen call completes. The caller supplies the file
    ''' number, for example from FreeFile, and must release it later with FileClose.
    ''' </summary>
    Public Function OpenFile(ByRef filename As String, ByRef mode As String, ByRef FileNum As Short) As Boolean
        ' The Catch rethrows the original exception, so an open failure reaches the caller as an
        ' exception and this function never returns False.
        Try
            If mode = "I" Then
                FileOpen(FileNum, filename, OpenMode.Input)
            ElseIf mode = "O" Then
                FileOpen(FileNum, filename, OpenMode.Output)
            ElseIf mode = "A" Then
                FileOpen(FileNum, filename, OpenMode.Append)
            ElseIf mode = "B" Then
                FileOpen(FileNum, filename, OpenMode.Binary)
            End If
            OpenFile = True
        Catch ex As Exception
            Throw
        End Try
    End Function
End Module
