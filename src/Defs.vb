' Gathers the program's shared constants and global state in one module. It holds numeric codes
' for analyzer filters, decimation, configuration slots, DSP functions and bootstrap commands;
' byte offsets and addresses that lay out EEPROM and flash storage; and screen coordinates.
' Because it is a Module, every member is reachable program-wide without qualification. The Public
' fields start at their type defaults (zero, False or Nothing) until other code assigns them. Many
' constants depend on one another only through hand-computed arithmetic, so changing one offset or
' size means rechecking the neighbours derived from it.
Partial Module Defs

    ''' <summary>
    ''' Like every reference-type field in this module, this stays Nothing until some code assigns
    ''' it.
    ''' </summary>
    Public LT51Ex As LT51Exception

#Region "Testing Declares"
    ''' <summary>
    ''' Window selectors 0 to 4. Each window also has a COR, SMEARING, ENBW and PSDBW constant
    ''' sharing its name prefix. Those families are matched by name, not by index, because no array
    ''' ties them to these numbers.
    ''' </summary>
    Public Const FLATTOP As Short = 0
    Public Const HANNING As Short = 1
    Public Const KAISER3 As Short = 2
    Public Const HARRIS As Short = 3
    Public Const RECTANG As Short = 4
    ''' <summary>
    ''' Within each family below, values fall in the order flat top, Harris, Kaiser3, Hanning,
    ''' rectangular. That differs from the selector order above, where Hanning is 1 and Harris is 3.
    ''' </summary>
    Public Const FLATTOPCOR As Short = 1356
    Public Const HARRISCOR As Short = 890
    Public Const KAISER3COR As Short = 789
    Public Const HANNINGCOR As Short = 600
    Public Const RECTANGCOR As Short = 0
    Public Const FLATTOPSMEARING As Single = 5.9
    Public Const HARRISSMEARING As Single = 3.02
    Public Const KAISER3SMEARING As Single = 2.54
    Public Const HANNINGSMEARING As Single = 1.76
    Public Const RECTANGSMEARING As Single = 0
    ''' <summary>
    ''' Relative to RECTANGENBW (32), the other entries are Hanning 48/32 = 1.5, Kaiser3 57/32 ≈
    ''' 1.78, Harris 64/32 = 2.0 and flat top 124/32 = 3.875 times as large.
    ''' </summary>
    Public Const FLATTOPENBW As Short = 124
    Public Const HARRISENBW As Short = 64
    Public Const KAISER3ENBW As Short = 57
    Public Const HANNINGENBW As Short = 48
    Public Const RECTANGENBW As Short = 32
    Public Const FLATTOPPSDBW As Short = 1880
    Public Const HARRISPSDBW As Short = 1593
    Public Const KAISER3PSDBW As Short = 1545
    Public Const HANNINGPSDBW As Short = 1467
    Public Const RECTANGPSDBW As Short = 1291


    Public Const BAL_TXLEVEL As Short = &H0     '0        'default level is 0dBm    0x62
    Public Const IMP_TXLEVEL As Short = -600   '-60.0dbm  'default level is -60dBm  0x62
    Public Const IMP_TXFREQ As Short = 1000   '1 kHz                              0000 0011 1110 1000
    ''' <summary>
    ''' 30,000,000 is above the Short range of 32,767, so this and MAXCENTERFREQ, which has the same
    ''' value, are declared Integer.
    ''' </summary>
    Public Const MAXTXFREQ As Integer = 30000000


#Region "Analyzer Modes"
    Public Const MAXCENTERFREQ As Integer = 30000000
    ''' <summary>
    ''' Several filter codes share values: PSOPH and CMSG are both 1, LPF3K equals BW1K74HZ, LPF15K
    ''' equals BW3K1HZ, and ADSLG2 equals BWZOOM. A stored filter number therefore only has meaning
    ''' alongside the mode it was set in. CENTREDBW (254) lies outside the 0 to 9 run that MAXFILTER
    ''' bounds.
    ''' </summary>
    Public Const NOFILTER As Short = 0
    Public Const PSOPH As Short = 1     'PSD weighted filtering
    Public Const CMSG As Short = 1 'C message weighting
    Public Const BW25HZ As Short = 2     '25Hz bandpass filter
    Public Const BW1K74HZ As Short = 3     '1.74kHz bandpass filter'
    Public Const BW3K1HZ As Short = 4     '3.1kHz bandpass filter'
    Public Const BWZOOM As Short = 5
    Public Const CENTREDBW As Short = 254
    Public Const LPF3K As Short = 3
    Public Const LPF15K As Short = 4
    Public Const ADSLG2 As Short = 5
    Public Const ADSLG As Short = 6      'G.992.1 filters
    Public Const HDSLF As Short = 7      'HDSL 10dB bandwidth filtering
    Public Const ISDNE As Short = 8      'ISDN 20dB bandwidth weighting          
    Public Const RBWFILTER As Short = 9
#End Region
#Region "Decimation Values"
    ''' <summary>
    ''' Each code k here decimates by 2^k. For example, DEC_BY_16 is 4 because 2^4 = 16, and
    ''' MAXDECIMATION equals DEC_BY_1024 at 10.
    ''' </summary>
    Public Const NODECIMATION As Short = 0
    Public Const DEC_BY_2 As Short = 1
    Public Const DEC_BY_4 As Short = 2
    Public Const DEC_BY_8 As Short = 3
    Public Const DEC_BY_16 As Short = 4
    Public Const DEC_BY_32 As Short = 5
    Public Const DEC_BY_64 As Short = 6
    Public Const DEC_BY_128 As Short = 7
    Public Const DEC_BY_256 As Short = 8
    Public Const DEC_BY_512 As Short = 9
    Public Const DEC_BY_1024 As Short = 10
    Public Const MAXDECIMATION As Short = 10
    Public Const IGNOREBINS As Short = 0
    ''' <summary>
    ''' NUM_POINTS is 2^FFTN, 2^10 = 1024, so changing one without the other breaks that pairing.
    ''' </summary>
    Public Const NUM_POINTS As Short = 1024
    Public Const FFTN As Short = 10
    ''' <summary>
    ''' An FFT of NUM_POINTS samples at SAMPLE_RATE has bins 20,480,000 / 1024 = 20,000 Hz apart.
    ''' Decimating by 2^k divides that spacing by 2^k, so DEC_BY_1024 gives about 19.53 Hz.
    ''' </summary>
    Public Const SAMPLE_RATE As Integer = 20480000
    Public Const HISAMPLE_RATE As Integer = 66560000
    Public Const HOFS_JUMP As Integer = 3
    Public Const LVL1_PROTECT As Integer = 4
#End Region
#End Region
#Region "EEPROM Memory Assignments"
#Region "Test Results"

    ''' <summary>
    ''' The day, month and year are stored as two-character text fields with separator bytes between
    ''' them: day at 0–1, dash at 2, month at 3–4, dash at 5, year at 6–7.
    ''' </summary>
    Public Const BASE_SAVE_ADDRESS As Short = &H0
    Public Const DATE_OFS As Short = 0
    Public Const DAY_OFS As Short = 0
    Public Const FIRSTDASH_OFS As Short = 2
    Public Const MONTH_OFS As Short = 3
    Public Const SECONDDASH_OFS As Short = 5
    Public Const YEAR_OFS As Short = 6
    ''' <summary>
    ''' The time fields follow the same pattern: hours at 8–9, colon at 10, minutes at 11–12, colon
    ''' at 13, seconds at 14–15. The whole date and time block is HEADER_SPACE, 16 bytes.
    ''' </summary>
    Public Const TIME_OFS As Short = 8
    Public Const HOURS_OFS As Short = 8
    Public Const MINUTES_OFS As Short = 11
    Public Const SECONDS_OFS As Short = 14
    Public Const FIRSTCOLON_OFS As Short = 10
    Public Const SECONDCOLON_OFS As Short = 13
    ''' <summary>
    ''' From these offsets, the center frequency takes 4 bytes (16–19), the TX frequency 4 bytes
    ''' (20–23) and the TX level 2 bytes (24–25). TXCONFIG_SPACE, 6, is that 4 + 2.
    ''' </summary>
    Public Const CENTERFREQ_OFS As Short = 16
    Public Const TXFREQ_OFS As Short = 20
    Public Const TXLEVEL_OFS As Short = 24
    Public Const CONFIG_OFS As Short = 26
    ''' <summary>
    ''' RESULT_OFS is CONFIG_OFS plus NUM_SAVE_CONFIGS: 26 + 38 = 64. Adding saved configuration
    ''' slots would overrun the result area unless this moves too.
    ''' </summary>
    Public Const RESULT_OFS As Short = 64
    Public Const HEADER_SPACE As Short = 16
    Public Const TXCONFIG_SPACE As Short = 6
    Public Const CONFIG_SPACE As Short = 42
    Public Const DMM_SPACE As Short = 32
    Public Const DMMID_OFS As Integer = 80
    Public Const DMM_PAGES As Integer = 3


#End Region
#End Region
#Region "DAC Device Declares"
    ''' <summary>
    ''' DACTYPE equals DAC7811 (1) rather than AD5444 (0), so comparisons of DACTYPE against these
    ''' two select the DAC7811 branch.
    ''' </summary>
    Public Const DACTYPE As Integer = 1
    Public Const DAC7811 As Integer = 1
    Public Const AD5444 As Integer = 0
    Public Const DRAMFITTED As Integer = 2
#End Region

    Public Const MAXDTMFDIGITS As Short = 16


#Region "DSP Flash Memory Assignments"
#Region "Flash Recorder Storage Memory Assignments"
    ''' <summary>
    ''' Recorder data in flash is addressed from this base, 65,536 bytes in. The count and the
    ''' results below are offsets from it.
    ''' </summary>
    Public Const FLASHRECORDER_START As Integer = &H10000    '256k Block Erase   'sets start at begining of 3rd Memory Block

    Public Const FLASHCOUNT_OFS As Integer = &H40
    ''' <summary>
    ''' The result area begins at &amp;H44 (68), leaving exactly 4 bytes for the count at &amp;H40.
    ''' This matches the 4-byte UInt32 NumRecorderResults.
    ''' </summary>
    Public Const FLASHRESULT_OFS As Integer = FLASHCOUNT_OFS + 4
    ''' <summary>
    ''' 220,000 is beyond the UShort range of 65,535, which is why counts of recorder results use
    ''' Integer or UInt32.
    ''' </summary>
    Public Const MAX_RECORDERRESULTS As Integer = 220000
    Public Const SECTOR_RECORDERRESULTS As Integer = 2014
    Public Const NUMFLASHRECORDS As Integer = 113


#End Region
#End Region
#Region "EEPROM Macro Definitions"

    ''' <summary>
    ''' 192 save pages of 32 bytes fill 192 × 32 = 6144 = &amp;H1800 bytes. The protected area
    ''' therefore starts directly after the last save page, and enlarging MAX_SAVE_PAGES or
    ''' NUM_PAGE_BYTES would overlap it.
    ''' </summary>
    Public Const E2P_PROTECTED As Integer = &H1800        'must write E2P_PROTECTED to get to these addresses
    Public Const E2P_MODEL As Short = &H1800
    Public Const E2P_PCBREV As Short = &H1801
    Public Const E2P_BUILDOPT As Short = &H1802
    ''' <summary>
    ''' The serial number spans two bytes, &amp;H1803 and &amp;H1804, because MSPREV starts at
    ''' &amp;H1805.
    ''' </summary>
    Public Const E2P_SERIALNO As Short = &H1803
    Public Const E2P_MSPREV As Short = &H1805
    Public Const E2P_DSPREV As Short = &H1806
    ''' <summary>
    ''' The DMM and graph page markers each take four consecutive bytes, matching
    ''' NUM_PAGEADDR_BYTES.
    ''' </summary>
    Public Const E2P_DMMPAGE0 As Short = &H1820
    Public Const E2P_DMMPAGE1 As Short = &H1821
    Public Const E2P_DMMPAGE2 As Short = &H1822
    Public Const E2P_DMMPAGE3 As Short = &H1823
    Public Const E2P_GRAPHPAGE0 As Short = &H1824
    Public Const E2P_GRAPHPAGE1 As Short = &H1825
    Public Const E2P_GRAPHPAGE2 As Short = &H1826
    Public Const E2P_GRAPHPAGE3 As Short = &H1827
    ''' <summary>
    ''' DMM pages run 0 to 20 (21 pages) and graph pages run 21 to 190 (170 pages). The first graph
    ''' page sits directly after the last DMM page, and together they use 191 of the 192 in
    ''' MAX_SAVE_PAGES.
    ''' </summary>
    Public Const MAX_DMM_PAGES As Short = 21
    Public Const MAX_GRAPH_PAGES As Short = 170
    Public Const E2P_DMM_STARTPAGE As Short = &H0
    Public Const E2P_DMM_ENDPAGE As Short = 20
    Public Const E2P_GRAPH_STARTPAGE As Integer = 21
    Public Const E2P_GRAPH_ENDPAGE As Integer = 190
    Public Const MAX_SAVE_PAGES As Short = 192
    Public Const NUM_PAGEADDR_BYTES As Short = 4
    Public Const NUM_PAGE_BYTES As Short = 32


    ''' <summary>
    ''' These four settings are spaced 4 bytes apart, from &amp;H1830 to &amp;H183C.
    ''' </summary>
    Public Const E2P_CENTERFREQ As Short = &H1830
    Public Const E2P_TXFREQ As Short = &H1834
    Public Const E2P_TXLEVEL As Short = &H1838
    Public Const E2P_POWERDOWN As Short = &H183C
    ''' <summary>
    ''' The configuration block spans &amp;H1840 to &amp;H187F, 64 bytes, which holds NUM_CONFIGS
    ''' (50) one-byte slots with 14 bytes left over.
    ''' </summary>
    Public Const E2P_CONFIGS As Short = &H1840
    Public Const E2P_AUTOTESTSTATUS As Short = &H1880
#Region "LT51 Calibration"
    ''' <summary>
    ''' The ohms calibration occupies &amp;H1900 to &amp;H190B, 12 bytes. That is two bytes for each
    ''' of the six ranges CAL200 through CALSHORT (0 to 5).
    ''' </summary>
    Public Const CALSTART As Short = &H1900
    Public Const CALOHMADDR As Integer = &H1900 'Ohms Cal
    ''' <summary>
    ''' The positive and negative DC-volt values are two bytes each, indexed by CALVDCPOS (0) and
    ''' CALVDCNEG (1).
    ''' </summary>
    Public Const CALVDCPOSADDR As Short = &H190C  'DCV POS 
    Public Const CALVDCNEGADDR As Short = &H190E  'DCV NEG
    ''' <summary>
    ''' The ranging table spans &amp;H1910 to &amp;H1917, 8 bytes, the same count as NUM_RXRANGES.
    ''' </summary>
    Public Const CALRXLVLRNGADDR As Short = &H1910 'RX Level Ranging
    Public Const CALRXLVLADDR As Short = &H1918   'RX Level Const
    Public Const CALTXLVLADDR As Short = &H191B   'Tx Level Const
    Public Const CALACOHMSADDR As Short = &H191E   'ACOhms
    Public Const CALOHMS10MADDR As Short = &H1920
    Public Const CALRLOSSADDR As Short = &H1922
    Public Const CALDACIMRLOSSADDR As Short = &H1925
    Public Const CALDACRERLOSSADDR As Short = &H1928
    Public Const CALDACIMLCLADDR As Short = &H192B
    Public Const CALCNTRSTADDR As Short = &H192E
    Public Const CALOHMS10KADDR As Short = &H192F
    Public Const CALDDSCONSTADDR As Short = &H1931
    Public Const CALDSPFRQERRORADDR As Short = &H1935
    ''' <summary>
    ''' The TX response block spans from &amp;H1940 up to E2P_TEMPLATES, 192 bytes.
    ''' </summary>
    Public Const CALTXRESPADDR As Short = &H1940
#End Region
    ''' <summary>
    ''' Each service's templates take NUM_SERVICE_TEMPLATES × NUM_TEMPLATE_BYTES = 6 × 16 = 96 bytes
    ''' (&amp;H60). That is why ADSL2PLUS, ADSL2, ADSL, SHDSL and POTS start &amp;H60 apart.
    ''' </summary>
    Public Const E2P_TEMPLATES As Short = &H1A00
    Public Const NUM_TEMPLATE_BYTES As Short = 16
    Public Const NUM_SERVICE_TEMPLATES As Short = 6
    Public Const E2P_TEMPLATES_ADSL2PLUS As Integer = &H1A00
    Public Const E2P_TEMPLATES_ADSL2 As Short = &H1A60
    Public Const E2P_TEMPLATES_ADSL As Short = &H1AC0
    Public Const E2P_TEMPLATES_SHDSL As Short = &H1B20
    Public Const E2P_TEMPLATES_POTS As Short = &H1B80
    ''' <summary>
    ''' The POTS block is given 192 bytes (&amp;H1B80 to &amp;H1C3F) before the DMM templates. The
    ''' DMM templates then get 96 bytes up to the phone number.
    ''' </summary>
    Public Const E2P_DMMTEMPLATES As Short = &H1C40
    ''' <summary>
    ''' The phone number field is 16 bytes, ending where ICORRECTIONS starts at &amp;H1CB0.
    ''' </summary>
    Public Const E2P_TELNUMBER As Short = &H1CA0
    Public Const E2P_ICORRECTIONS As Short = &H1CB0
    Public Const E2P_QCORRECTIONS As Short = &H1E54
    Public Const E2P_NEXTAVAILABLE As Short = &H1FD0
    Public Const NUM_FDRPOINTS As Short = 210

#End Region
#Region "Cal constants"
    ''' <summary>
    ''' 32,768 is 2^15, one more than the largest Short. This default, like CALDEFAULT_VDC,
    ''' therefore has to be Integer.
    ''' </summary>
    Public Const CALDEFAULT_OHM As Integer = 32768
    Public Const CALDEFAULT_VDC As Integer = 32153
    Public Const CALDEFAULT_LVL As Integer = 0
    Public Const CALDEFAULT_OHMSHI As Short = 1100
    Public Const CALDEFAULT_ACOHMS As Short = 13600

#End Region
#Region "Bootstrap ASCII codes"
    ''' <summary>
    ''' The command codes each fit in one byte. PROGDSPCMD and VERIFYDSPCMD are consecutive
    ''' (&amp;H9E, &amp;H9F), as are the EEPROM and READDATA groups.
    ''' </summary>
    Public Const WAITFORCMD As Integer = 0
    Public Const RXDATABLOCK As Integer = &HEE
    Public Const MASTERCMD As Integer = &H88
    Public Const SLAVECMD As Integer = &H77
    Public Const DISCONNECTCMD As Integer = &H66
    Public Const SYNCCMD As Integer = &H99
    Public Const PROGDSPCMD As Integer = &H9E
    Public Const VERIFYDSPCMD As Integer = &H9F
    Public Const KEYCMD As Integer = &HA0
    Public Const MEMREADCMD As Integer = &HA1
    Public Const MEMWRITECMD As Integer = &HA2
    Public Const EEPROMWRITECMD As Integer = &HA3
    Public Const EEPROMREADCMD As Integer = &HA4
    Public Const EEPROMUNPROTECTCMD As Integer = &HA5
    Public Const EEPROMPROTECTCMD As Integer = &HA6
    Public Const RECALLSAVELISTCMD As Integer = &HA7
    Public Const RECALLRESULTCMD As Integer = &HA8
    Public Const MSPREVCMD As Integer = &HA9
    Public Const DSPCHIPIDCMD As Integer = &HAA
    Public Const EEPROMWRITEBLOCKCMD As Integer = &HAB
    Public Const CONFIGLT51CMD As Integer = &HAC
    Public Const CONFIGSETTINGCMD As Integer = &HAD
    Public Const CONFIGTXLEVELCMD As Integer = &HAE
    Public Const CONFIGTXFREQCMD As Integer = &HAF
    Public Const CONFIGCENTERFREQCMD As Integer = &HB0
    Public Const READDATA1CMD As Integer = &HB1
    Public Const READDATA2CMD As Integer = &HB2
    Public Const READDATA3CMD As Integer = &HB3
    Public Const ACKCMD As Integer = &HBB
    Public Const UPLOADSCREENCMD As Integer = &HBC
    Public Const WAITFORLCDSYNC As Integer = &HBD
    Public Const DSPCODE_ERASED As Integer = &HC0
    Public Const DSPCODE_PROG As Integer = &HC1
    ''' <summary>
    ''' 11,000 fits in a Short, but it is declared Integer to match UploadScreenBytes.
    ''' </summary>
    Public Const MAXUPLOADBYTES As Integer = 11000
    ''' <summary>
    ''' A 16-byte receive buffer holds three complete 5-byte commands (15 bytes) with one byte to
    ''' spare.
    ''' </summary>
    Public Const PCCMD_SIZE As Short = 5
    Public Const PC_RX_BUF_SIZE As Short = 16
#End Region
#Region "PC reroute codes"
    Public Const PCDRAWFONT As Short = &H0
    Public Const PCDRAWFONTBIG As Short = &H1
    Public Const PCDRAWLINE As Short = &H2
    Public Const PCDRAWBLOCK As Short = &H3
    Public Const PCDRAWGRAPH As Short = &H4
    Public Const PCDRAWIMAGE As Short = &H5
#End Region
#Region "Config Parameter Values"
    ''' <summary>
    ''' Configuration slot indices run from 0 to 49, and NUM_CONFIGS (50) is the slot count. The
    ''' index doubles as the byte offset into E2P_CONFIGS and CONFIG_OFS.
    ''' </summary>
    Public Const MEASMODE As Short = 0
    Public Const DMMFUNC As Short = 1
    Public Const TERMINALS As Short = 2
    Public Const RXRANGE As Short = 3
    Public Const DECIMATION As Short = 4
    Public Const SWEEPING As Short = 5
    Public Const ZRTX As Short = 6
    Public Const ZTX As Short = 7
    Public Const INPUTZ As Short = 8
    Public Const LTYPE As Short = 9
    Public Const TXSOURCE As Short = 10
    Public Const HOOK As Short = 11
    Public Const MKR As Short = 12
    Public Const FILTER As Short = 13
    Public Const GAUGE As Short = 14
    Public Const OHMS As Short = 15
    Public Const GRAPHMODE As Short = 16
    Public Const AUTORANGE As Short = 17
    Public Const RANGEMSG As Short = 18
    Public Const VERTZOOM As Short = 19
    Public Const VERTOFS As Short = 20
    Public Const HORIZZOOM As Short = 21
    Public Const HORIZOFS As Short = 22
    Public Const TDRRANGE As Short = 23
    Public Const TDRWIDTH As Short = 24
    Public Const AUTOTEST As Short = 25
    Public Const SERVICE As Short = 26
    Public Const PVFCONFIG As Short = 27
    Public Const AVERAGING As Short = 28
    Public Const MKRFUNC As Short = 29
    Public Const IPNOISETHRES As Short = 30
    Public Const DISTORTION As Short = 31
    Public Const NUMOFAVGS As Short = 32
    Public Const BATTSTATUS As Short = 33
    Public Const SWEEPSIZE As Short = 34
    Public Const SAVEID As Short = 35
    Public Const RECINTERVAL As Short = 36
    ''' <summary>
    ''' WINDOW and OVEN share slot 37, so writing either one changes the same configuration byte.
    ''' </summary>
    Public Const WINDOW As Short = 37
    Public Const OVEN As Short = 37
    ''' <summary>
    ''' Only slots 0 to 37 fall below NUM_SAVE_CONFIGS. AUTOANSWER shares the value 38 and is the
    ''' first slot past the saved range.
    ''' </summary>
    Public Const NUM_SAVE_CONFIGS As Short = 38
    Public Const AUTOANSWER As Short = 38
    Public Const CALVDC As Short = 39
    Public Const CALDCOHMS As Short = 40
    Public Const AXISTYPE As Short = 41
    Public Const ENABLEMASTER As Short = 42
    Public Const RINGER As Short = 43
    Public Const DCLINEFEED As Short = 44
    Public Const RECORDERMODE As Short = 45
    Public Const RECRUNNING As Short = 46
    Public Const TALKMODE As Short = 47
    Public Const AUTOOFF As Short = 48
    Public Const PEAKTRK As Short = 49
    Public Const NUM_CONFIGS As Short = 50
    ''' <summary>
    ''' Both revision counts equal NUM_CONFIGS, so all three give the same slot count.
    ''' </summary>
    Public Const NUM_CONFIGS_REV34 As Short = 50
    Public Const NUM_CONFIGS_REV20 As Short = 50
    Public Const MAIN_MENU As Short = 0
    Public Const SUB_MENU As Short = 1
    Public Const MAX_MENUS_PAGE As Short = 5
    ''' <summary>
    ''' The impedance codes reuse 0, 1 and 2 across different impedances. For example, Z50, Z100 and
    ''' ZTN12 are all 0, so the value only identifies an impedance together with its context.
    ''' </summary>
    Public Const Z50 As Short = 0
    Public Const Z75 As Short = 1
    Public Const Z100 As Short = 0
    Public Const Z125 As Short = 1
    Public Const Z135 As Short = 1
    Public Const Z150 As Short = 2
    Public Const Z600 As Short = 2
    Public Const Z900 As Short = 1
    Public Const ZTN12 As Short = 0
    Public Const Z965 As Short = 2
    Public Const NUM_IMPEDANCES As Short = 4
    Public Const THD As Short = 1
    Public Const SNR As Short = 2
    Public Const SINAD As Short = 3
    Public Const SFDR As Short = 4
    Public Const OFF As Short = 0
    Public Const ONN As Short = 1
    Public Const SINE As Short = 1
    Public Const G227TEL As Short = 2
    Public Const MTF4KHZ As Short = 3
    Public Const ZBRIDGING As Short = 0
    Public Const ZTERMINATE As Short = 1
    Public Const ZLOOPING As Short = 2
    Public Const STARTTEST As Short = 1
    Public Const DETAILS As Short = 2
    Public Const TOGGLE As Short = 3
    Public Const STOPTEST As Short = 4
    ''' <summary>
    ''' These are bit flags. TESTRUNNING (&amp;HC0) is TESTSTARTED (&amp;H80) plus bit &amp;H40, so
    ''' a check of the &amp;H80 bit is true for both. TESTRECALLED uses the separate bit &amp;H20.
    ''' </summary>
    Public Const TESTRUNNING As Integer = &HC0  '192
    Public Const TESTSTARTED As Integer = &H80   '128
    Public Const TESTRECALLED As Integer = &H20  '32
    Public Const AUTOTESTLOOPS As Short = 20
    Public Const NUM_TEMPLATE_STEPS As Short = 8
    Public Const MAXRECALLEDTESTS As Short = 10
    Public Const NUMAUTOTESTS As Short = 9
    Public Const DMMLIST As Short = 0
    Public Const GRAPHLIST As Short = 1
    Public Const RECORDERLIST As Short = 2
    Public Const FFT As Short = 0
    Public Const CRO As Short = 1
    Public Const ADSL2PLUS As Short = 0
    Public Const ADSL2 As Short = 1
    Public Const ADSL As Short = 2
    Public Const ADSLGLITE As Short = 3
    Public Const POTS As Short = 4
    Public Const NUM_SERVICES As Short = 15
    Public Const L2WIRE As Short = 0
    Public Const L4WIRE As Short = 1
    Public Const ONHOOK As Short = 0
    Public Const OFFHOOK As Short = 1
    Public Const LVLONLY As Short = 1
    Public Const LVLBW As Short = 2
    ''' <summary>
    ''' The underscore set covers codes 0 to 7, and its names step 12 dB apart, which gives the 8
    ''' entries that NUM_RXRANGES counts. The set without the underscore has only 7 codes, 0 to 6,
    ''' with names 10 dB apart.
    ''' </summary>
    Public Const RXNEG54DB_ As Short = 7
    Public Const RXNEG42DB_ As Short = 6
    Public Const RXNEG30DB_ As Short = 5
    Public Const RXNEG18DB_ As Short = 4
    Public Const RXNEG6DB_ As Short = 3
    Public Const RX6DB_ As Short = 2
    Public Const RX18DB_ As Short = 1
    Public Const RX30DB_ As Short = 0
    Public Const RXNEG30DB As Short = 6
    Public Const RXNEG20DB As Short = 5
    Public Const RXNEG10DB As Short = 4
    Public Const RX0DB As Short = 3
    Public Const RX10DB As Short = 2
    Public Const RX20DB As Short = 1
    Public Const RX30DB As Short = 0
    Public Const NUM_RXRANGES As Short = 8
    Public Const DC As Short = 0
    Public Const AC As Short = 1
    Public Const LEAKAGE As Short = 0
    Public Const LOOPOHMS As Short = 1
    Public Const DCR As Short = 1
    Public Const RFL As Short = 2
    Public Const UNKNOWN_OHMS As Short = 3
    ''' <summary>
    ''' 9,999,999 exceeds the Short range, so this is Integer.
    ''' </summary>
    Public Const MAX_LEAKAGE As Integer = 9999999
    Public Const THYCOMPLO As Short = 3
    Public Const THYCOMPHI As Short = 38
    ''' <summary>
    ''' Pair indices 0, 1 and 2 line up with the reset bits below: 1 shifted left by AB, AG or BG
    ''' gives RST_DMM_AB, RST_DMM_AG or RST_DMM_BG.
    ''' </summary>
    Public Const AB As Short = 0
    Public Const AG As Short = 1
    Public Const BG As Short = 2

#End Region
#Region "Reset Accumulators"
    ''' <summary>
    ''' Each reset value is one bit, so several can be combined with Or. For example, RST_DMM_AB Or
    ''' RST_AVERAGING = &amp;H9.
    ''' </summary>
    Public Const RST_DMM_AB As Byte = &H1
    Public Const RST_DMM_AG As Byte = &H2
    Public Const RST_DMM_BG As Byte = &H4
    Public Const RST_AVERAGING As Byte = &H8
    Public Const RST_IPN_COUNT As Byte = &H10
    Public Const RST_TRACETONE As Byte = &H20
#End Region
#Region "Overload Triggers"
    ''' <summary>
    ''' MAXCALOHMS (5) equals CALSHORT, the last of these six ohms calibration indices.
    ''' </summary>
    Public Const CAL200 As Short = 0
    Public Const CAL2K As Short = 1
    Public Const CAL20K As Short = 2
    Public Const CAL200K As Short = 3
    Public Const CAL2M As Short = 4
    Public Const CALSHORT As Short = 5
    Public Const CALVDCPOS As Short = 0
    Public Const CALVDCNEG As Short = 1
    Public Const IPHASE As Short = 2
    Public Const QPHASE As Short = 3
    Public Const AVGON As Short = 1
    Public Const PKHOLDON As Short = 2
    Public Const ADJRXRANGEMSG As Short = 1
    Public Const RXOVERLOADMSG As Short = 2
    Public Const RMSFREQ As Short = 0
    Public Const VOLTAGE As Short = 1
    Public Const RESISTANCE As Short = 2
    Public Const IMPEDANCE As Short = 3
    Public Const ADJLEAKAGE As Short = 4
#End Region
#Region "DMM Mode flag declares"
    ''' <summary>
    ''' Each mode is a single bit from &amp;H80 down to &amp;H04, so modes can be combined with Or
    ''' and tested with And.
    ''' </summary>
    Public Const LISTMODE As Byte = &H80
    Public Const DMMMODE As Byte = &H40
    Public Const DSPMODE As Byte = &H20
    Public Const SWEPTMODE As Byte = &H10
    Public Const BALMODE As Byte = &H8
    Public Const BRIDGEMODE As Byte = &H4
#End Region
#Region "DSPFunctions"
    ''' <summary>
    ''' The function codes carry the mode bits. Codes from &amp;H20 to &amp;H39 have the DSPMODE bit
    ''' &amp;H20 set, the DMM_ codes and TRACETONE have the DMMMODE bit &amp;H40 set, and SELOSS
    ''' (&amp;H14) has the SWEPTMODE bit &amp;H10.
    ''' </summary>
    Public Const LEVSPCTM As Byte = &H20
    Public Const PSD As Byte = &H21
    Public Const TDR As Byte = &H26
    Public Const DSLOSS As Byte = &H22
    Public Const IPNOISE As Byte = &H23
    ''' <summary>
    ''' BITRATE and MAGZ share &amp;H33, so a comparison against either name matches both.
    ''' </summary>
    Public Const BITRATE As Byte = &H33
    Public Const MAGZ As Byte = &H33
    Public Const RLOSS As Byte = &H34
    Public Const LOADCOILS As Byte = &H35
    Public Const LCL As Byte = &H38
    Public Const ILIL As Byte = &H39
    Public Const NEXTALK As Byte = &H30
    Public Const FEXTALK As Byte = &H31
    Public Const ILOSS As Byte = &H32
    Public Const OSB As Byte = &H28
    Public Const DMM_VOLTAGE As Byte = &H41
    Public Const DMM_RESISTANCE As Byte = &H42
    Public Const DMM_IMPEDANCE As Byte = &H47
    Public Const SELOSS As Byte = &H14
    Public Const DMM_SLAVE As Byte = &H40
    Public Const TRACETONE As Byte = &H43
#End Region


#Region "Box Coords"

    ''' <summary>
    ''' The three boxes are each 136 × 34. AG spans Y 70–104, AB spans 113–147 and BG spans 156–190,
    ''' leaving a 9-pixel gap between neighbours. AB is shifted right to X 112–248, while AG and BG
    ''' share X 24–160.
    ''' </summary>
    Public Const BOX_X_LENGTH As Short = 136
    Public Const BOX_Y_LENGTH As Short = 34
    Public Const AG_BOX_Y_MIN As Short = 70
    Public Const AG_BOX_Y_MAX As Integer = AG_BOX_Y_MIN + BOX_Y_LENGTH
    Public Const AG_BOX_X_MIN As Short = 24
    Public Const AG_BOX_X_MAX As Integer = AG_BOX_X_MIN + BOX_X_LENGTH
    Public Const BG_BOX_Y_MIN As Short = 156
    Public Const BG_BOX_Y_MAX As Integer = BG_BOX_Y_MIN + BOX_Y_LENGTH
    Public Const BG_BOX_X_MIN As Short = 24
    Public Const BG_BOX_X_MAX As Integer = BG_BOX_X_MIN + BOX_X_LENGTH
    Public Const AB_BOX_Y_MIN As Short = 113
    Public Const AB_BOX_Y_MAX As Integer = AB_BOX_Y_MIN + BOX_Y_LENGTH
    Public Const AB_BOX_X_MIN As Short = 112
    Public Const AB_BOX_X_MAX As Integer = AB_BOX_X_MIN + BOX_X_LENGTH
    ''' <summary>
    ''' The result and units widths add up to 96 + 32 = 128, which fits within BOX_X_LENGTH (136).
    ''' </summary>
    Public Const DMMRESULTLEN As Short = 96
    Public Const DMMUNITSLEN As Short = 32
    ''' <summary>
    ''' Each result position is 104 pixels right of its box's left edge (24 + 104 = 128, 112 + 104 =
    ''' 216). Its Y equals that box's bottom edge, such as 70 + 34 = 104 for AG.
    ''' </summary>
    Public Const AG_RESULT_X_OFS As Short = 128
    Public Const BG_RESULT_X_OFS As Short = 128
    Public Const AB_RESULT_X_OFS As Short = 216
    Public Const AG_RESULT_Y_OFS As Short = 104
    Public Const BG_RESULT_Y_OFS As Short = 190
    Public Const AB_RESULT_Y_OFS As Short = 147
    Public Const DMM_LINE_X_OFS As Short = 30
    Public Const DMM_LINE_Y_OFS As Short = 20

#End Region
#Region "Bootstrap State Machine"
    Public Const BSL_SYNC As Integer = &H80
    Public Const BSL_ACK As Integer = &H90
    Public Const BSL_NAK As Integer = &HA0
    Public Const BSL_TXPWORD As Integer = &H10
    Public Const BSL_TXBLK As Integer = &H12
    Public Const BSL_RXBLK As Integer = &H14
    Public Const BSL_RXID As Integer = &H1E
    Public Const BSL_ERASE As Integer = &H16
    Public Const BSL_MASSERASE As Integer = &H18
    Public Const BSL_LOADPC As Integer = &H1A
    Public Const BSL_BAUDRATE As Integer = &H20
    Public Const BSL_MEMOFFSET As Integer = &H21
    ''' <summary>
    ''' PROGRAM and VERIFY give the pass as 0 or 1 and share no value with the command codes above.
    ''' </summary>
    Public Const PROGRAM As Short = 0
    Public Const VERIFY As Short = 1
#End Region
#Region "LCD Definitions"

    Public Const LCD_Y_OFS As Short = 0
    Public Const LCD_X_OFS As Short = 0
    Public Const GRAPH_Y_OFS As Short = 36
    Public Const GRAPH_X_OFS As Short = 24
    Public Const RECGRAPH_Y_OFS As Short = 36
    Public Const RECGRAPH_X_OFS As Short = 24
    ''' <summary>
    ''' 256 values across the recorder graph, starting at RECGRAPH_X_OFS 24, reach X 280.
    ''' </summary>
    Public Const NUM_X_RECVALUES As Short = 256

#End Region
#Region "Item Max Values for Display"
    ''' <summary>
    ''' Several limits equal the last code in their list: MAXFILTER is RBWFILTER (9), MAXOHMS is
    ''' UNKNOWN_OHMS (3), and MAXRANGEMSG is RXOVERLOADMSG (2).
    ''' </summary>
    Public Const MAXFILTER As Byte = 9
    Public Const MAXGAUGE As Byte = 5
    Public Const MAXOHMS As Byte = 3
    Public Const MAXTDRRANGE As Byte = 5
    Public Const MAXTDRWIDTH As Byte = 5
    Public Const MAXVERTZOOM As Byte = 3
    Public Const MAXVERTOFS As Byte = 31
    Public Const MAXHORIZZOOM As Byte = 5
    Public Const MAXHORIZOFS As Byte = 239
    Public Const MAXCALVDC As Byte = 3
    Public Const MAXCALOHMS As Byte = 5
    Public Const MAXAXISTYPE As Byte = 1
    Public Const MAXRANGEMSG As Byte = 2
    Public Const MAXBATTSTATUS As Byte = &HFF   '255
#End Region

    ''' <summary>
    ''' All three colour bytes are &amp;HC0, so the value is the same whether it is read as RGB or
    ''' BGR.
    ''' </summary>
    Public Const GridLineColor As Integer = &HC0C0C0 'lightgray
    ''' <summary>
    ''' 200 / 1.666 = 120.048..., which CShort rounds to 120.
    ''' </summary>
    Public Const MaxDBValue As Short = CShort(200 / 1.666)
    Public Const NUMPROGSTRINGS As Short = 150
#Region "LCD Display Macro Definitions"
    ''' <summary>
    ''' These codes are Bytes, the same type as the LCDDisplay field, which can hold them without
    ''' conversion.
    ''' </summary>
    Public Const LCDDEFAULTDISPLAY As Byte = 0
    Public Const LCDSCREENDISPLAY As Byte = 1
    Public Const LCDDMMDISPLAY As Byte = 2
    Public Const LCDGRAPHDISPLAY As Byte = 3
    Public Const LCDCRODISPLAY As Byte = 4
    Public Const LCDRECORDERDISPLAY As Byte = 5
#End Region
#Region "CAL Declares"
    Public Const TXCAL As Byte = 0
    Public Const RXCAL As Byte = 1
#End Region

    ''' <summary>
    ''' These sizes and offsets start at 0 and have no compile-time value.
    ''' </summary>
    Public Num_X_Values As Short            'num values in the FFT graph
    Public MenuWidth As Short
    Public Graph_Space As Short
    Public GraphID_Ofs As Integer
    Public DSPValue_Ofs As Integer
    Public Num_Y_Values As Short            'num values in the FFT graph

#Region "Display Flags & Variables"
    Public TFTDisplay As Boolean
    Public AFCEnabled As Boolean
    ''' <summary>
    ''' One statement declares four Integer fields.
    ''' </summary>
    Public YStart As Integer, XStart As Integer, Xscale As Integer, Yscale As Integer
    Public saveIDString As String
    Public TestSaveString As String
    Public LT51SerialNo As String     'last 4 digits
    Public DSPEraseOk As Boolean
    Public DSPProgOk As Boolean
    Public UploadScreenBytes As Integer
    Public LCDDisplay As Byte
    Public ProgressPercent As Single
    Public sign As SignType
    Public Increment As Single
    Public DigitPressed As Boolean
    Public A51Power As Byte
    Public Version1 As Boolean
    Public Version2 As Boolean
    Public SelectedKey As SelectKeys
    Public SelectedFunction As FunctionKeys
    Public SerialPort As Byte
    Public SaveRegister As Byte
#End Region
#Region "Flags"
    ''' <summary>
    ''' All of these flags start False.
    ''' </summary>
    Public PCSYNCok As Boolean
    Public ComPortCancel As Boolean
    Public TimerExpired As Boolean
    Public A51Responds As Boolean
#End Region
#Region "Register arrays"
    Public TxBlkLen As Integer
#End Region
#Region "Arrays for data"
    Public CableResistance As Short
    Public CableTemperature As Short
    Public TxLevel As Short
    Public TxFreq As Integer
    Public StartFreq As Integer
    Public StopFreq As Integer
    Public CenterFreq As Integer
    Public NoiseMargin As Integer
    Public MkrPos As Integer
    Public OldMkrPos As Integer
    Public CurrentX As Integer
    Public CurrentY As Integer
#End Region
#Region "Configuration Mode Texts"
    Public NumConfigs As Byte
#End Region

#Region "A51 Program Info"
    Public LT51MSPRev As String
    Public LT51MSPDate As String
    Public LT51DSPRev As String
    Public LT51DSPDate As String
    Public TDRValue As Byte
    Public MAGZValue As Byte
    Public Selectedtest As Byte
    Public NumSavedTests As Byte
    Public FirstResultPage As Byte
    Public CurrentResultPage As Byte
    ''' <summary>
    ''' This is UInt32 so it can hold counts up to MAX_RECORDERRESULTS (220,000). Its 4-byte size
    ''' matches the count field at FLASHCOUNT_OFS.
    ''' </summary>
    Public NumRecorderResults As UInt32
    Public RecGraphXStart As Integer
    Public RecGraphXScale As Single
    Public RecGraphXEnd As Integer
    Public RecGraphYMax As Integer
    Public RecGraphYMin As Integer
    ''' <summary>
    ''' The recorder start date and time are kept as separate Byte fields, and StartTime holds a
    ''' combined Integer alongside them.
    ''' </summary>
    Public StartYear As Byte
    Public StartMonth As Byte
    Public StartDay As Byte
    Public StartHrs As Byte
    Public StartMins As Byte
    Public StartSecs As Byte
    Public StartTime As Integer
    Public RecZoom As Byte
#End Region
#Region "CAL Arrays"
#End Region
    ''' <summary>
    ''' This array has no bounds until some code uses ReDim, so it is Nothing before then.
    ''' </summary>
    Public RecResultArray() As Byte
#Region "Date Decoding Arrays"

#End Region
#Region "Template Declares"
#End Region

End Module
