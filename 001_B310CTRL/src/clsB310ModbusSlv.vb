' Answers Modbus RTU requests addressed to this controller, exposing its loops' values, names,
' modes and settings as 16-bit holding registers. ProcessMessage is the single entry point: it
' filters by SlaveAddress and checks the trailing CRC with CalcCRC16. It then reads each register
' through ReadRegister for function 3, or passes each register to WriteRegister for functions 6
' and 16, and returns the finished reply frame, or Nothing when no reply should be sent.
' Single-precision values span an even/odd register pair, and writes to them are put together
' across calls through the shared WrRegData and WrRegAddr fields, so the even register must be
' written before its odd partner. The constructor fills the CRC lookup tables before any frame can
' be handled.
Option Strict On

Imports System.Math
Imports System.Runtime.InteropServices


Friend Class clsB310ModbusSlv
    Implements System.IDisposable


    ''' <summary>
    ''' Set once by the constructor and cleared by Dispose. While it is Nothing, every register
    ''' access throws inside ReadRegister or WriteRegister and is caught there, so reads come back
    ''' as 0 and writes change nothing on the controller.
    ''' </summary>
    Private moController As clsB310Controller
    ''' <summary>
    ''' Defaults to 0 until SlaveAddress is set. It is compared with the first byte of each request
    ''' and written as the first byte of every reply. A value outside 0–255 can never equal a
    ''' received byte, so such an instance ignores every frame.
    ''' </summary>
    Private miSlaveAddress As Integer

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Private Shared Sub CpySngToInt(ByRef Destination As Short, ByRef Source As Single, ByVal Length As Long)

    End Sub

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Private Shared Sub CpyIntToSng(ByRef Destination As Single, ByRef Source As UShort, ByVal Length As Long)

    End Sub

    Public Property SlaveAddress() As Integer
        Set(ByVal Value As Integer)
            miSlaveAddress = Value
        End Set
        Get
            Return miSlaveAddress
        End Get
    End Property

    ''' <summary>
    ''' Lookup tables for CalcCRC16, 256 entries each, so that any byte value XORed into the running
    ''' CRC can index them. InitializeCRCTables fills them during construction, before any caller
    ''' can reach CalcCRC16.
    ''' </summary>
    Dim HiCRC(0 To 255) As Byte
    Dim LoCRC(0 To 255) As Byte

    ''' <summary>
    ''' High word of a pending two-register float write. WriteRegister stores the even register's
    ''' value here and combines it with the next odd register. It persists across calls and across
    ''' messages, so the two halves may arrive in one function-16 frame or in two separate
    ''' function-6 frames.
    ''' </summary>
    Private WrRegData As Integer
    ''' <summary>
    ''' Address of the last register WriteRegister handled in the setpoint or module-configuration
    ''' ranges. An odd-address write is applied only when this equals the odd address minus 1.
    ''' Afterwards the field holds the odd address, so repeating the odd write alone changes nothing
    ''' until its even partner is sent again.
    ''' </summary>
    Private WrRegAddr As Integer

    ''' <summary>
    ''' Runs the table-driven CRC over the first Len bytes of bArray, starting both halves at 255,
    ''' and returns it in a fresh two-byte array through bResult; ReDim replaces whatever array the
    ''' caller passed. bResult(0) is the byte that goes first in a frame and bResult(1) the second,
    ''' and ProcessMessage both checks and appends the CRC in that order. Len 0 yields 255, 255. A
    ''' Len larger than bArray throws IndexOutOfRangeException, which ProcessMessage's catch turns
    ''' into no reply.
    ''' </summary>
    Friend Sub CalcCRC16(ByVal bArray() As Byte, ByVal Len As Integer, ByRef bResult() As Byte)
        Dim uchCRCHi As Byte
        Dim uchCRCLo As Byte
        Dim uIndex As Integer
        Dim i As Integer

        uchCRCHi = 255
        uchCRCLo = 255

        For i = 0 To (Len - 1)
            ' XOR of two Bytes stays within 0–255, so uIndex is always a valid index into both
            ' 256-entry tables. Each step forms the new high byte from the old low byte XORed with
            ' HiCRC, and takes the new low byte straight from LoCRC.
            uIndex = uchCRCHi Xor bArray(i) ' calculate the CRC
            uchCRCHi = uchCRCLo Xor HiCRC(uIndex)
            uchCRCLo = LoCRC(uIndex)
        Next i
        ReDim bResult(0 To 1)
        bResult(0) = uchCRCHi
        bResult(1) = uchCRCLo

    End Sub


    ''' <summary>
    ''' Fills all 256 entries of both tables with fixed constants, one assignment per index.
    ''' CalcCRC16 relies on every entry exactly as set here. A changed value would make any frame
    ''' whose running index reaches that entry fail the CRC check and go unanswered.
    ''' </summary>
    Private Sub InitializeCRCTables()
        HiCRC(0) = &H0
        HiCRC(1) = &HC1
        HiCRC(2) = &H81
        HiCRC(3) = &H40
        HiCRC(4) = &H1
        HiCRC(5) = &HC0
        HiCRC(6) = &H80
        HiCRC(7) = &H41
        HiCRC(8) = &H1
        HiCRC(9) = &HC0
        HiCRC(10) = &H80
        HiCRC(11) = &H41
        HiCRC(12) = &H0
        HiCRC(13) = &HC1
        HiCRC(14) = &H81
        HiCRC(15) = &H40
        HiCRC(16) = &H1
        HiCRC(17) = &HC0
        HiCRC(18) = &H80
        HiCRC(19) = &H41
        HiCRC(20) = &H0
        HiCRC(21) = &HC1
        HiCRC(22) = &H81
        HiCRC(23) = &H40
        HiCRC(24) = &H0
        HiCRC(25) = &HC1
        HiCRC(26) = &H81
        HiCRC(27) = &H40
        HiCRC(28) = &H1
        HiCRC(29) = &HC0
        HiCRC(30) = &H80
        HiCRC(31) = &H41
        HiCRC(32) = &H1
        HiCRC(33) = &HC0
        HiCRC(34) = &H80
        HiCRC(35) = &H41
        HiCRC(36) = &H0
        HiCRC(37) = &HC1
        HiCRC(38) = &H81
        HiCRC(39) = &H40
        HiCRC(40) = &H0
        HiCRC(41) = &HC1
        HiCRC(42) = &H81
        HiCRC(43) = &H40
        HiCRC(44) = &H1
        HiCRC(45) = &HC0
        HiCRC(46) = &H80
        HiCRC(47) = &H41
        HiCRC(48) = &H0
        HiCRC(49) = &HC1
        HiCRC(50) = &H81
        HiCRC(51) = &H40
        HiCRC(52) = &H1
        HiCRC(53) = &HC0
        HiCRC(54) = &H80
        HiCRC(55) = &H41
        HiCRC(56) = &H1
        HiCRC(57) = &HC0
        HiCRC(58) = &H80
        HiCRC(59) = &H41
        HiCRC(60) = &H0
        HiCRC(61) = &HC1
        HiCRC(62) = &H81
        HiCRC(63) = &H40
        HiCRC(64) = &H1
        HiCRC(65) = &HC0
        HiCRC(66) = &H80
        HiCRC(67) = &H41
        HiCRC(68) = &H0
        HiCRC(69) = &HC1
        HiCRC(70) = &H81
        HiCRC(71) = &H40
        HiCRC(72) = &H0
        HiCRC(73) = &HC1
        HiCRC(74) = &H81
        HiCRC(75) = &H40
        HiCRC(76) = &H1
        HiCRC(77) = &HC0
        HiCRC(78) = &H80
        HiCRC(79) = &H41
        HiCRC(80) = &H0
        HiCRC(81) = &HC1
        HiCRC(82) = &H81
        HiCRC(83) = &H40
        HiCRC(84) = &H1
        HiCRC(85) = &HC0
        HiCRC(86) = &H80
        HiCRC(87) = &H41
        HiCRC(88) = &H1
        HiCRC(89) = &HC0
        HiCRC(90) = &H80
        HiCRC(91) = &H41
        HiCRC(92) = &H0
        HiCRC(93) = &HC1
        HiCRC(94) = &H81
        HiCRC(95) = &H40
        HiCRC(96) = &H0
        HiCRC(97) = &HC1
        HiCRC(98) = &H81
        HiCRC(99) = &H40
        HiCRC(100) = &H1
        HiCRC(101) = &HC0
        HiCRC(102) = &H80
        HiCRC(103) = &H41
        HiCRC(104) = &H1
        HiCRC(105) = &HC0
        HiCRC(106) = &H80
        HiCRC(107) = &H41
        HiCRC(108) = &H0
        HiCRC(109) = &HC1
        HiCRC(110) = &H81
        HiCRC(111) = &H40
        HiCRC(112) = &H1
        HiCRC(113) = &HC0
        HiCRC(114) = &H80
        HiCRC(115) = &H41
        HiCRC(116) = &H0
        HiCRC(117) = &HC1
        HiCRC(118) = &H81
        HiCRC(119) = &H40
        HiCRC(120) = &H0
        HiCRC(121) = &HC1
        HiCRC(122) = &H81
        HiCRC(123) = &H40
        HiCRC(124) = &H1
        HiCRC(125) = &HC0
        HiCRC(126) = &H80
        HiCRC(127) = &H41
        HiCRC(128) = &H1
        HiCRC(129) = &HC0
        HiCRC(130) = &H80
        HiCRC(131) = &H41
        HiCRC(132) = &H0
        HiCRC(133) = &HC1
        HiCRC(134) = &H81
        HiCRC(135) = &H40
        HiCRC(136) = &H0
        HiCRC(137) = &HC1
        HiCRC(138) = &H81
        HiCRC(139) = &H40
        HiCRC(140) = &H1
        HiCRC(141) = &HC0
        HiCRC(142) = &H80
        HiCRC(143) = &H41
        HiCRC(144) = &H0
        HiCRC(145) = &HC1
        HiCRC(146) = &H81
        HiCRC(147) = &H40
        HiCRC(148) = &H1
        HiCRC(149) = &HC0
        HiCRC(150) = &H80
        HiCRC(151) = &H41
        HiCRC(152) = &H1
        HiCRC(153) = &HC0
        HiCRC(154) = &H80
        HiCRC(155) = &H41
        HiCRC(156) = &H0
        HiCRC(157) = &HC1
        HiCRC(158) = &H81
        HiCRC(159) = &H40
        HiCRC(160) = &H0
        HiCRC(161) = &HC1
        HiCRC(162) = &H81
        HiCRC(163) = &H40
        HiCRC(164) = &H1
        HiCRC(165) = &HC0
        HiCRC(166) = &H80
        HiCRC(167) = &H41
        HiCRC(168) = &H1
        HiCRC(169) = &HC0
        HiCRC(170) = &H80
        HiCRC(171) = &H41
        HiCRC(172) = &H0
        HiCRC(173) = &HC1
        HiCRC(174) = &H81
        HiCRC(175) = &H40
        HiCRC(176) = &H1
        HiCRC(177) = &HC0
        HiCRC(178) = &H80
        HiCRC(179) = &H41
        HiCRC(180) = &H0
        HiCRC(181) = &HC1
        HiCRC(182) = &H81
        HiCRC(183) = &H40
        HiCRC(184) = &H0
        HiCRC(185) = &HC1
        HiCRC(186) = &H81
        HiCRC(187) = &H40
        HiCRC(188) = &H1
        HiCRC(189) = &HC0
        HiCRC(190) = &H80
        HiCRC(191) = &H41
        HiCRC(192) = &H0
        HiCRC(193) = &HC1
        HiCRC(194) = &H81
        HiCRC(195) = &H40
        HiCRC(196) = &H1
        HiCRC(197) = &HC0
        HiCRC(198) = &H80
        HiCRC(199) = &H41
        HiCRC(200) = &H1
        HiCRC(201) = &HC0
        HiCRC(202) = &H80
        HiCRC(203) = &H41
        HiCRC(204) = &H0
        HiCRC(205) = &HC1
        HiCRC(206) = &H81
        HiCRC(207) = &H40
        HiCRC(208) = &H1
        HiCRC(209) = &HC0
        HiCRC(210) = &H80
        HiCRC(211) = &H41
        HiCRC(212) = &H0
        HiCRC(213) = &HC1
        HiCRC(214) = &H81
        HiCRC(215) = &H40
        HiCRC(216) = &H0
        HiCRC(217) = &HC1
        HiCRC(218) = &H81
        HiCRC(219) = &H40
        HiCRC(220) = &H1
        HiCRC(221) = &HC0
        HiCRC(222) = &H80
        HiCRC(223) = &H41
        HiCRC(224) = &H1
        HiCRC(225) = &HC0
        HiCRC(226) = &H80
        HiCRC(227) = &H41
        HiCRC(228) = &H0
        HiCRC(229) = &HC1
        HiCRC(230) = &H81
        HiCRC(231) = &H40
        HiCRC(232) = &H0
        HiCRC(233) = &HC1
        HiCRC(234) = &H81
        HiCRC(235) = &H40
        HiCRC(236) = &H1
        HiCRC(237) = &HC0
        HiCRC(238) = &H80
        HiCRC(239) = &H41
        HiCRC(240) = &H0
        HiCRC(241) = &HC1
        HiCRC(242) = &H81
        HiCRC(243) = &H40
        HiCRC(244) = &H1
        HiCRC(245) = &HC0
        HiCRC(246) = &H80
        HiCRC(247) = &H41
        HiCRC(248) = &H1
        HiCRC(249) = &HC0
        HiCRC(250) = &H80
        HiCRC(251) = &H41
        HiCRC(252) = &H0
        HiCRC(253) = &HC1
        HiCRC(254) = &H81
        HiCRC(255) = &H40

        ' LoCRC supplies the new low byte directly, while HiCRC is XORed with the previous low
        ' byte, so the two tables cannot be swapped.
        LoCRC(0) = &H0
        LoCRC(1) = &HC0
        LoCRC(2) = &HC1
        LoCRC(3) = &H1
        LoCRC(4) = &HC3
        LoCRC(5) = &H3
        LoCRC(6) = &H2
        LoCRC(7) = &HC2
        LoCRC(8) = &HC6
        LoCRC(9) = &H6
        LoCRC(10) = &H7
        LoCRC(11) = &HC7
        LoCRC(12) = &H5
        LoCRC(13) = &HC5
        LoCRC(14) = &HC4
        LoCRC(15) = &H4
        LoCRC(16) = &HCC
        LoCRC(17) = &HC
        LoCRC(18) = &HD
        LoCRC(19) = &HCD
        LoCRC(20) = &HF
        LoCRC(21) = &HCF
        LoCRC(22) = &HCE
        LoCRC(23) = &HE
        LoCRC(24) = &HA
        LoCRC(25) = &HCA
        LoCRC(26) = &HCB
        LoCRC(27) = &HB
        LoCRC(28) = &HC9
        LoCRC(29) = &H9
        LoCRC(30) = &H8
        LoCRC(31) = &HC8
        LoCRC(32) = &HD8
        LoCRC(33) = &H18
        LoCRC(34) = &H19
        LoCRC(35) = &HD9
        LoCRC(36) = &H1B
        LoCRC(37) = &HDB
        LoCRC(38) = &HDA
        LoCRC(39) = &H1A
        LoCRC(40) = &H1E
        LoCRC(41) = &HDE
        LoCRC(42) = &HDF
        LoCRC(43) = &H1F
        LoCRC(44) = &HDD
        LoCRC(45) = &H1D
        LoCRC(46) = &H1C
        LoCRC(47) = &HDC
        LoCRC(48) = &H14
        LoCRC(49) = &HD4
        LoCRC(50) = &HD5
        LoCRC(51) = &H15
        LoCRC(52) = &HD7
        LoCRC(53) = &H17
        LoCRC(54) = &H16
        LoCRC(55) = &HD6
        LoCRC(56) = &HD2
        LoCRC(57) = &H12
        LoCRC(58) = &H13
        LoCRC(59) = &HD3
        LoCRC(60) = &H11
        LoCRC(61) = &HD1
        LoCRC(62) = &HD0
        LoCRC(63) = &H10
        LoCRC(64) = &HF0
        LoCRC(65) = &H30
        LoCRC(66) = &H31
        LoCRC(67) = &HF1
        LoCRC(68) = &H33
        LoCRC(69) = &HF3
        LoCRC(70) = &HF2
        LoCRC(71) = &H32
        LoCRC(72) = &H36
        LoCRC(73) = &HF6
        LoCRC(74) = &HF7
        LoCRC(75) = &H37
        LoCRC(76) = &HF5
        LoCRC(77) = &H35
        LoCRC(78) = &H34
        LoCRC(79) = &HF4
        LoCRC(80) = &H3C
        LoCRC(81) = &HFC
        LoCRC(82) = &HFD
        LoCRC(83) = &H3D
        LoCRC(84) = &HFF
        LoCRC(85) = &H3F
        LoCRC(86) = &H3E
        LoCRC(87) = &HFE
        LoCRC(88) = &HFA
        LoCRC(89) = &H3A
        LoCRC(90) = &H3B
        LoCRC(91) = &HFB
        LoCRC(92) = &H39
        LoCRC(93) = &HF9
        LoCRC(94) = &HF8
        LoCRC(95) = &H38
        LoCRC(96) = &H28
        LoCRC(97) = &HE8
        LoCRC(98) = &HE9
        LoCRC(99) = &H29
        LoCRC(100) = &HEB
        LoCRC(101) = &H2B
        LoCRC(102) = &H2A
        LoCRC(103) = &HEA
        LoCRC(104) = &HEE
        LoCRC(105) = &H2E
        LoCRC(106) = &H2F
        LoCRC(107) = &HEF
        LoCRC(108) = &H2D
        LoCRC(109) = &HED
        LoCRC(110) = &HEC
        LoCRC(111) = &H2C
        LoCRC(112) = &HE4
        LoCRC(113) = &H24
        LoCRC(114) = &H25
        LoCRC(115) = &HE5
        LoCRC(116) = &H27
        LoCRC(117) = &HE7
        LoCRC(118) = &HE6
        LoCRC(119) = &H26
        LoCRC(120) = &H22
        LoCRC(121) = &HE2
        LoCRC(122) = &HE3
        LoCRC(123) = &H23
        LoCRC(124) = &HE1
        LoCRC(125) = &H21
        LoCRC(126) = &H20
        LoCRC(127) = &HE0
        LoCRC(128) = &HA0
        LoCRC(129) = &H60
        LoCRC(130) = &H61
        LoCRC(131) = &HA1
        LoCRC(132) = &H63
        LoCRC(133) = &HA3
        LoCRC(134) = &HA2
        LoCRC(135) = &H62
        LoCRC(136) = &H66
        LoCRC(137) = &HA6
        LoCRC(138) = &HA7
        LoCRC(139) = &H67
        LoCRC(140) = &HA5
        LoCRC(141) = &H65
        LoCRC(142) = &H64
        LoCRC(143) = &HA4
        LoCRC(144) = &H6C
        LoCRC(145) = &HAC
        LoCRC(146) = &HAD
        LoCRC(147) = &H6D
        LoCRC(148) = &HAF
        LoCRC(149) = &H6F
        LoCRC(150) = &H6E
        LoCRC(151) = &HAE
        LoCRC(152) = &HAA
        LoCRC(153) = &H6A
        LoCRC(154) = &H6B
        LoCRC(155) = &HAB
        LoCRC(156) = &H69
        LoCRC(157) = &HA9
        LoCRC(158) = &HA8
        LoCRC(159) = &H68
        LoCRC(160) = &H78
        LoCRC(161) = &HB8
        LoCRC(162) = &HB9
        LoCRC(163) = &H79
        LoCRC(164) = &HBB
        LoCRC(165) = &H7B
        LoCRC(166) = &H7A
        LoCRC(167) = &HBA
        LoCRC(168) = &HBE
        LoCRC(169) = &H7E
        LoCRC(170) = &H7F
        LoCRC(171) = &HBF
        LoCRC(172) = &H7D
        LoCRC(173) = &HBD
        LoCRC(174) = &HBC
        LoCRC(175) = &H7C
        LoCRC(176) = &HB4
        LoCRC(177) = &H74
        LoCRC(178) = &H75
        LoCRC(179) = &HB5
        LoCRC(180) = &H77
        LoCRC(181) = &HB7
        LoCRC(182) = &HB6
        LoCRC(183) = &H76
        LoCRC(184) = &H72
        LoCRC(185) = &HB2
        LoCRC(186) = &HB3
        LoCRC(187) = &H73
        LoCRC(188) = &HB1
        LoCRC(189) = &H71
        LoCRC(190) = &H70
        LoCRC(191) = &HB0
        LoCRC(192) = &H50
        LoCRC(193) = &H90
        LoCRC(194) = &H91
        LoCRC(195) = &H51
        LoCRC(196) = &H93
        LoCRC(197) = &H53
        LoCRC(198) = &H52
        LoCRC(199) = &H92
        LoCRC(200) = &H96
        LoCRC(201) = &H56
        LoCRC(202) = &H57
        LoCRC(203) = &H97
        LoCRC(204) = &H55
        LoCRC(205) = &H95
        LoCRC(206) = &H94
        LoCRC(207) = &H54
        LoCRC(208) = &H9C
        LoCRC(209) = &H5C
        LoCRC(210) = &H5D
        LoCRC(211) = &H9D
        LoCRC(212) = &H5F
        LoCRC(213) = &H9F
        LoCRC(214) = &H9E
        LoCRC(215) = &H5E
        LoCRC(216) = &H5A
        LoCRC(217) = &H9A
        LoCRC(218) = &H9B
        LoCRC(219) = &H5B
        LoCRC(220) = &H99
        LoCRC(221) = &H59
        LoCRC(222) = &H58
        LoCRC(223) = &H98
        LoCRC(224) = &H88
        LoCRC(225) = &H48
        LoCRC(226) = &H49
        LoCRC(227) = &H89
        LoCRC(228) = &H4B
        LoCRC(229) = &H8B
        LoCRC(230) = &H8A
        LoCRC(231) = &H4A
        LoCRC(232) = &H4E
        LoCRC(233) = &H8E
        LoCRC(234) = &H8F
        LoCRC(235) = &H4F
        LoCRC(236) = &H8D
        LoCRC(237) = &H4D
        LoCRC(238) = &H4C
        LoCRC(239) = &H8C
        LoCRC(240) = &H44
        LoCRC(241) = &H84
        LoCRC(242) = &H85
        LoCRC(243) = &H45
        LoCRC(244) = &H87
        LoCRC(245) = &H47
        LoCRC(246) = &H46
        LoCRC(247) = &H86
        LoCRC(248) = &H82
        LoCRC(249) = &H42
        LoCRC(250) = &H43
        LoCRC(251) = &H83
        LoCRC(252) = &H41
        LoCRC(253) = &H81
        LoCRC(254) = &H80
        LoCRC(255) = &H40

    End Sub

    ''' <summary>
    ''' Keeps the controller reference for all register access and builds the CRC tables. A Nothing
    ''' controller behaves like a disposed instance: reads return 0 and writes are dropped.
    ''' </summary>
    Public Sub New(ByVal Ctrlr As clsB310Controller)
        MyBase.New()

        moController = Ctrlr
        InitializeCRCTables()

    End Sub

    ''' <summary>
    ''' Does the cleanup through Dispose(True) and then suppresses finalization.
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#Region " IDisposable Support "

    ''' <summary>
    ''' Drops the controller reference whether disposing is True or False; nothing else is released.
    ''' The instance can still be called afterwards, with the results described for moController.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
        End If

        'Dispose any managed resources
        moController = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Takes one complete request frame and returns the reply frame. It returns Nothing when the
    ''' frame is for another address, fails its CRC, or raises any exception, so the caller must
    ''' treat Nothing as "send nothing". Each branch appends its own CRC, and exception replies
    ''' carry the function code plus 128. Registers are read and written one at a time through
    ''' ReadRegister and WriteRegister. Those methods catch their own errors, so a failed register
    ''' access still yields a normal reply.
    ''' </summary>
    Public Function ProcessMessage(ByVal Msg() As Byte) As Byte()

        Dim bCRC() As Byte
        Dim bresponse() As Byte
        Dim bLen As Integer
        Dim Fcn As Integer
        Dim ibuff As Byte
        Dim Write As Integer
        Dim iData As Integer
        Dim Addr As Integer
        Dim RegCnt As Integer
        Dim i As Integer
        Dim j As Integer

        Try
            ReDim bCRC(1)

            ' A frame whose first byte differs from the configured address gets no reply at all.
            ' An empty or Nothing Msg throws here and ends in the catch, which also returns
            ' Nothing.
            If Msg(0) <> miSlaveAddress Then
                If ActivityLog.Logger IsNot Nothing Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command - Other Address.")
                End If
                Return Nothing
            End If

            Fcn = CInt(Msg(1))
            ' bLen is the count of bytes the CRC covers, which is also the index of the first CRC
            ' byte. Functions 3 and 6 have a fixed 6-byte body: address, function and two 2-byte
            ' fields. Function 16 adds its byte count at index 6 plus that many data bytes;
            ' writing 2 registers gives Msg(6)=4 and bLen=11, so the CRC sits at 11 and 12. Any
            ' other function is assumed to end with its CRC, so all but the last two bytes are
            ' checked.
            If Fcn = 3 Or Fcn = 6 Then
                bLen = 6
            ElseIf Fcn = 16 Then
                bLen = 7 + Msg(6)
            Else
                bLen = UBound(Msg) - 1
            End If

            CalcCRC16(Msg, bLen, bCRC)

            ' Both CRC bytes must match. Bytes after bLen+1 are not examined, and a frame shorter
            ' than bLen+2 throws and gets no reply.
            If Msg(bLen) <> bCRC(0) Or Msg(bLen + 1) <> bCRC(1) Then 'bad CRC, ignore message
                If ActivityLog.Logger IsNot Nothing Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command - bad CRC.")
                End If
                Return Nothing
            End If


            ' Starting register address, high byte first: bytes 0x02 0x80 give 2*256+128 = 640,
            ' the flags register.
            Addr = CInt(CInt(Msg(2)) * 256 + Msg(3))

            'compose response
            If Fcn = 3 Then  'start Read Holding  
                'Number of registers to read
                RegCnt = CInt(CInt(Msg(4)) * 256) + CInt(Msg(5))
                ' More than 125 registers gets exception code 3. This also keeps bLen = RegCnt*2
                ' at 250 or less, so CByte(bLen) below cannot overflow. A count of 0 is allowed
                ' and returns a reply with byte count 0 and no data.
                If RegCnt > 125 Then
                    If ActivityLog.Logger IsNot Nothing Then
                        ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command - Illegal register count.")
                    End If
                    Return BuildExceptionResponse(Fcn, CByte(3))
                End If
                bLen = RegCnt * 2
                ' The reply holds the address, function, byte count, the data bytes and two CRC
                ' bytes, so its last index is bLen+4. For RegCnt=2, bLen=4, the data occupies
                ' indexes 3–6 and the CRC 7–8.
                ReDim bresponse(bLen + 4)
                bresponse(0) = CByte(miSlaveAddress) 'address
                bresponse(1) = CByte(3)      'function
                bresponse(2) = CByte(bLen) 'byte count
                For j = 0 To RegCnt - 1
                    ' ReadRegister returns an Integer that may be negative; the mask keeps its low
                    ' 16 bits, so -1 is sent as 0xFFFF, high byte first. Addresses past a mapped
                    ' range, including Addr+j beyond 65535, simply read as 0.
                    iData = ReadRegister(Addr + j) And 65535
                    bresponse(j * 2 + 3) = CByte(iData \ 256)
                    bresponse(j * 2 + 4) = CByte(iData Mod 256)
                Next j
                CalcCRC16(bresponse, bLen + 3, bCRC)
                bresponse(bLen + 3) = bCRC(0)
                bresponse(bLen + 4) = bCRC(1)

            ElseIf Fcn = 6 Then ' start Write Single Register
                If ActivityLog.Logger IsNot Nothing Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Hex Cmd: " & ByteArrToHex(Msg))
                End If
                ' The register value comes big-endian from bytes 4 and 5, and WriteRegister
                ' handles it exactly as it would one register of a function-16 write.
                iData = CInt(Msg(4)) * 256 + CInt(Msg(5))
                WriteRegister(Addr, iData)
                ' The acknowledgement echoes the first 8 bytes of the request and reuses its
                ' already-verified CRC. ReDim Preserve copies into a new array, so Msg itself
                ' stays as it was, and any bytes after the CRC are dropped. The echo is sent even
                ' if WriteRegister ignored the address.
                bresponse = Msg
                ReDim Preserve bresponse(7)

            ElseIf Fcn = 16 Then ' start Write Multiple Registers
                If ActivityLog.Logger IsNot Nothing Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Hex Cmd: " & ByteArrToHex(Msg))
                End If

                'Number of registers to write
                RegCnt = CInt(CInt(Msg(4)) * 256 + Msg(5))
                ' The declared byte count must cover two bytes per register, or exception code 3
                ' is returned. The CRC check has already consumed Msg(6) bytes, so the data bytes
                ' read below exist. A byte count larger than needed is accepted, and the extra
                ' bytes are ignored.
                If RegCnt * 2 > CInt(Msg(6)) Then
                    If ActivityLog.Logger IsNot Nothing Then
                        ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command - Illegal register count.")
                    End If
                    Return BuildExceptionResponse(Fcn, CByte(3))
                End If

                ' Registers are written in ascending address order, which float pairs depend on.
                ' The even register reaches WriteRegister first and is held in WrRegData until its
                ' odd partner arrives in the next iteration. Writing 0x40E0 then 0x0000 at 64 and
                ' 65 sets loop 0's setpoint to 7.0.
                For j = 0 To RegCnt - 1
                    iData = CInt(CInt(Msg(j * 2 + 7)) * 256) + CInt(Msg(j * 2 + 8))
                    WriteRegister(Addr + j, iData)
                Next j
                ' The acknowledgement repeats the start address and register count from the
                ' request, with a new CRC over its first 6 bytes, whatever WriteRegister did with
                ' each value.
                ReDim bresponse(7)
                bresponse(0) = CByte(miSlaveAddress) 'address
                bresponse(1) = CByte(16)      'function
                bresponse(2) = Msg(2)
                bresponse(3) = Msg(3)
                bresponse(4) = Msg(4)
                bresponse(5) = Msg(5)
                CalcCRC16(bresponse, 6, bCRC)
                bresponse(6) = bCRC(0)
                bresponse(7) = bCRC(1)

            Else
                ' Unsupported functions get exception code 1. Fcn comes from a byte, so for
                ' function codes of 128 and above Fcn+128 exceeds 255. CByte then throws, and the
                ' catch returns Nothing instead.
                ReDim bresponse(4)
                If ActivityLog.Logger IsNot Nothing Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command - Unsupported Function.")
                End If
                bresponse(0) = CByte(miSlaveAddress)
                bresponse(1) = CByte(Fcn + 128)
                bresponse(2) = 1
                CalcCRC16(bresponse, 3, bCRC)
                bresponse(3) = bCRC(0)
                bresponse(4) = bCRC(1)
            End If


            'Humm!  there is no way to know the message was read correctly on the other end
            'if there was a problem there, we will have a timeout perhaps
            Return bresponse

        Catch ex As Exception
            ' Every failure inside the try, including index errors from truncated frames, is
            ' logged with its stack trace and produces Nothing. The master therefore sees a
            ' missing reply rather than an exception frame.
            If ActivityLog.Logger IsNot Nothing Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End If
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps one register address to a 16-bit value from the controller, returned as an Integer that
    ''' ProcessMessage masks to 16 bits. Floats span two registers per loop, with the even register
    ''' holding the high word and the odd register the low word. Text is served one character per
    ''' register as its Asc code. Packed device settings put the device in the low byte and the
    ''' module in the high byte. Addresses in no range, and unused offsets within a range, read as
    ''' 0. After logging an exception, the function falls off its end and returns 0.
    ''' </summary>
    Private Function ReadRegister(ByVal Addr As Integer) As Integer
        Try


            Dim i As Integer
            Dim j As Integer
            Dim IfaceNum As Integer
            Dim loop_num As Integer
            Dim AddrPtr As Integer
            Dim BoardType As Integer
            Dim sArray(1) As Short
            Dim CtrlMode As clsB310Loop.ContMode
            Dim ModbusResp As Integer
            Dim Strng As String
            Dim UnitStr As String
            Dim iData() As Byte
            Dim ifbuff As Integer

            ReDim iData(3)

            ' Registers 0–63 hold loop current values, two per loop for 32 loops, with loop_num =
            ' Addr\2, so 10 and 11 belong to loop 5. On a little-endian machine BitConverter gives
            ' the Single's bytes least significant first. Bytes 2 and 3 therefore form the high
            ' word sent at the even address, and bytes 0 and 1 the low word at the odd one. The
            ' value 7.0 (0x40E00000) reads as 0x40E0, then 0x0000.
            If Addr < 64 Then  'current values
                loop_num = Addr \ 2
                iData = BitConverter.GetBytes(moController.Loops(loop_num).CurrValue)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 2560 And Addr < 2624 Then  'isolated current values
                loop_num = CInt(Addr - 2560) \ 2
                iData = BitConverter.GetBytes(moController.Loops(loop_num).CurrValue)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 64 And Addr < 128 Then  'setpoints
                loop_num = CInt(Addr - 64) \ 2
                ' Setpoints, in the same two-register float layout. WriteRegister accepts writes
                ' to this range through its even/odd pairing.
                iData = BitConverter.GetBytes(moController.Loops(loop_num).SetPoint)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 128 And Addr < 192 Then  'output percents
                'localize loop num and IO num
                loop_num = CInt(Addr - 128) \ 2
                ' Output percents at 128–191 use the same float layout. So do integral (192–255),
                ' calibration span gains (384–447) and zero values (448–511), each with loop_num =
                ' (Addr - base)\2. Registers 256–383 belong to no branch and read as 0.
                iData = BitConverter.GetBytes(moController.Loops(loop_num).OutPercent)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 192 And Addr < 256 Then  'integral
                'localize loop num and IO num
                loop_num = CInt(Addr - 192) \ 2
                iData = BitConverter.GetBytes(moController.Loops(loop_num).Integral)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 384 And Addr < 448 Then  'calibration span gains
                'localize loop num and IO num
                loop_num = CInt(Addr - 384) \ 2
                iData = BitConverter.GetBytes(moController.Loops(loop_num).CalSpanGain)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 448 And Addr < 512 Then  'calibration zero values
                'localize loop num and IO num
                loop_num = CInt(Addr - 448) \ 2
                iData = BitConverter.GetBytes(moController.Loops(loop_num).ZeroStandard)
                If Addr = ((Addr \ 2) * 2) Then
                    ModbusResp = CInt(iData(2)) + 256 * iData(3)
                Else
                    ModbusResp = CInt(iData(0)) + 256 * iData(1)
                End If

            ElseIf Addr >= 512 And Addr < 640 Then  'Units
                'localize loop num and IO num
                loop_num = (CInt(Addr - 512) \ 4)
                ' Four characters per loop at 512–639: (Addr-512)\4 picks the loop and the
                ' remainder picks a 1-based character, so 517 is character 2 of loop 1's units.
                ' Shorter unit strings are space-padded to 4, and longer ones show only their
                ' first 4 characters.
                IfaceNum = CInt(Addr - 512) Mod 4 + 1
                Strng = moController.Loops(loop_num).Units
                If Len(Strng) < 4 Then Strng = Strng & Space(4 - Len(Strng))
                ModbusResp = Asc(Mid(Strng, IfaceNum, 1))
            ElseIf Addr = 640 Then    'Flags
                ' Register 640 reports OITLocked as 1 or 0, and WriteRegister accepts the same
                ' register. Register 641 reads as 0.
                If moController.OITLocked Then
                    ModbusResp = 1
                Else
                    ModbusResp = 0
                End If

            ElseIf Addr >= 642 And Addr < 674 Then  'Raw input values
                ' One integer register per loop, 32 loops, for raw inputs; offsets (676–707) and
                ' shutdown values (708–739) follow the same pattern. Registers 674 and 675 fall in
                ' no range and read 0. Negative values reach the master as 16-bit two's complement
                ' after ProcessMessage's mask.
                loop_num = CInt(Addr - 642)
                ModbusResp = moController.Loops(loop_num).RawInput

            ElseIf Addr >= 676 And Addr < 708 Then  'Vacuum Offset Values
                loop_num = CInt(Addr - 676)
                ModbusResp = moController.Loops(loop_num).InputOffset
            ElseIf Addr >= 708 And Addr < 740 Then  'Shutdown values
                loop_num = CInt(Addr - 708)
                ModbusResp = moController.Loops(loop_num).SupvShutDown
            ElseIf Addr >= 740 And Addr < 1252 Then  'Loop Name
                'localize loop num and IO num
                loop_num = (CInt(Addr - 740) \ 16)
                ' Sixteen characters per loop at 740–1251. For an active loop, everything from the
                ' first "(" on is dropped, unless "(" is the first character; "pH (tank)" becomes
                ' "pH " before padding. Inactive loops show "NoLp" plus their index, such as
                ' "NoLp7". Names longer than 16 show only their first 16 characters.
                IfaceNum = CInt(Addr - 740) Mod 16 + 1
                If moController.Loops(loop_num).Active Then
                    Strng = moController.Loops(loop_num).LpName
                    j = InStr(Strng, "(")
                    If j > 1 Then
                        Strng = Left(Strng, j - 1)
                    End If
                    If Len(Strng) < 16 Then Strng = Strng & Space(16 - Len(Strng))
                Else
                    Strng = "NoLp" & CStr(loop_num)
                    Strng = Strng & Space(16 - Len(Strng))
                End If
                ModbusResp = Asc(Mid(Strng, IfaceNum, 1))
            ElseIf Addr >= 1268 And Addr < 1524 Then   'Control Modes
                ' Eight characters per loop at 1268–1523 describe the loop's state; registers
                ' 1252–1267 read as 0. The checks run in priority order: a nonzero SupvShutDown
                ' wins, then mode Off, then cascading from loop 1–31, then the mode itself. A
                ' cascading loop shows its source loop's name, cut to 8 characters. A CascadeFrom
                ' of 0, negative, or 32 and above does not count as cascading here. Pump loops
                ' that WriteRegister points at 32 therefore show their own mode.
                loop_num = (CInt(Addr - 1268) \ 8)
                IfaceNum = CInt(Addr - 1268) Mod 8 + 1
                CtrlMode = moController.Loops(loop_num).ControlMode
                BoardType = CInt(moController.Loops(loop_num).LoopType)
                ifbuff = moController.Loops(loop_num).OutputADevice

                If moController.Loops(loop_num).SupvShutDown <> 0 Then
                    Strng = "ShutDn"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_OFF Then
                    Strng = "Off"
                ElseIf moController.Loops(loop_num).CascadeFrom > 0 And moController.Loops(loop_num).CascadeFrom < 32 Then
                    'cascade control
                    Strng = moController.Loops(moController.Loops(loop_num).CascadeFrom).LpName
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_AUTO Then
                    Strng = "Auto"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_FOAM Then
                    Strng = "Foam"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_MANUAL Then
                    Strng = "Manual"

                ElseIf CtrlMode = clsB310Loop.ContMode.CM_WET_ON Then
                    Strng = "WetOn"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_WET_OFF Then
                    Strng = "WetOff"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_4GAS Then
                    Strng = "4Gas"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_O2_ENRH Then
                    Strng = "O2Enrh"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_SPARGE Then
                    Strng = "Demand"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_MIX Then
                    Strng = "Mix"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_COA Then
                    ' For these multi-gas modes, a loop with LoopType value 5 shows "Off" when its
                    ' OutputADevice matches the value or values tested in the branch. Otherwise
                    ' the mode's gas label is shown.
                    If BoardType = 5 And ifbuff = 1 Then
                        Strng = "Off"
                    Else
                        Strng = "3Gas"
                    End If
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_NH3OA Then
                    If BoardType = 5 And ifbuff = 1 Then
                        Strng = "Off"
                    Else
                        Strng = "3Gas"
                    End If
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_NOA Then
                    If BoardType = 5 And ifbuff = 0 Then
                        Strng = "Off"
                    Else
                        Strng = "3Gas"
                    End If
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_O2N2 Then
                    If BoardType = 5 And (ifbuff = 0 Or ifbuff = 3) Then
                        Strng = "Off"
                    Else
                        Strng = "2Gas"
                    End If
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_LVL2_DRY Then
                    Strng = "Lv2Dry"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_LVL3_WET Then
                    Strng = "Lv3Wet"
                ElseIf CtrlMode = clsB310Loop.ContMode.CM_ON Then
                    Strng = "Auto"
                Else
                    ' Modes not listed show as eight spaces, and CM_ON is reported with the same
                    ' label as CM_AUTO.
                    Strng = Space(8)
                End If
                ' Labels shorter than 8 characters are space-padded, so "Auto" returns spaces for
                ' characters 5–8.
                If Len(Strng) < 8 Then Strng = Strng & Space(8 - Len(Strng))
                ModbusResp = Asc(Mid(Strng, IfaceNum, 1))

            ElseIf Addr >= 2624 And Addr < 2704 Then   'unit info
                'localize loop num and IO num
                IfaceNum = CInt(Addr - 2624) + 1
                ' 80 registers at 2624–2703, one character each, made of five 16-character blocks.
                ' The blocks are the unit name, a label chosen by UnitType, MainVersion, the
                ' ControlBus version and 16 spaces. The whole string is rebuilt for every
                ' register, so reading all 80 registers queries the controller 80 times. Register
                ' 2640 is the first character of the UnitType label.
                Strng = moController.UnitName
                If Len(Strng) >= 16 Then
                    Strng = Left$(Strng, 16)
                Else
                    Strng = Strng & Space(16 - Len(Strng))
                End If
                UnitStr = Strng
                ' UnitType values 0–3 each select a fixed label, and any other value gives
                ' "Unknown". The label is cut or padded to 16 characters like the other blocks.
                If moController.UnitType = 0 Then 'unit specific version
                    Strng = "BF310"
                ElseIf moController.UnitType = 1 Then 'unit specific version
                    Strng = "BF415"
                ElseIf moController.UnitType = 2 Then 'unit specific version
                    Strng = "BF510"
                ElseIf moController.UnitType = 3 Then 'unit specific version
                    Strng = "CGBLU"
                Else
                    Strng = "Unknown"
                End If
                If Len(Strng) >= 16 Then
                    Strng = Left$(Strng, 16)
                Else
                    Strng = Strng & Space(16 - Len(Strng))
                End If
                UnitStr = UnitStr & Strng

                Strng = moController.MainVersion
                If Len(Strng) >= 16 Then
                    Strng = Left$(Strng, 16)
                Else
                    Strng = Strng & Space(16 - Len(Strng))
                End If
                UnitStr = UnitStr & Strng
                Strng = moController.ControlBus.Version
                If Len(Strng) >= 16 Then
                    Strng = Left$(Strng, 16)
                Else
                    Strng = Strng & Space(16 - Len(Strng))
                End If
                ' The trailing 16 spaces make the string exactly 80 characters, so every IfaceNum
                ' from 1 to 80 has a character to return.
                UnitStr = UnitStr & Strng & Space(16)
                ModbusResp = Asc(Mid(UnitStr, IfaceNum, 1))


            ElseIf Addr >= 1536 And Addr < 2560 Then  'loop configuration parameters
                ' 32 registers per loop at 1536–2559 carry integer settings. (Addr-1536)\32 picks
                ' the loop and the remainder the setting, so 1573 is offset 5 (ControlMode) of
                ' loop 1. Only the offsets tested below return data; the rest read as 0.
                ' WriteRegister uses the same offsets, but only some of them are writable.
                loop_num = (CInt(Addr - 1536) \ 32)
                IfaceNum = CInt(Addr - 1536) Mod 32
                If IfaceNum = 0 Then
                    ModbusResp = CInt(moController.Loops(loop_num).LoopType)
                ElseIf IfaceNum = 2 Then
                    ' Device and module share one register: device in the low byte, module times
                    ' 256 in the high byte, so device 3 on module 2 reads as 515 (0x0203). Offsets
                    ' 6, 7 and 16 pack their output and auxiliary devices the same way.
                    ModbusResp = CInt(moController.Loops(loop_num).InputDevice) + CInt(moController.Loops(loop_num).InputModule * 256)
                ElseIf IfaceNum = 3 Then
                    ModbusResp = CInt(moController.Loops(loop_num).InputType)
                ElseIf IfaceNum = 5 Then
                    ModbusResp = CInt(moController.Loops(loop_num).ControlMode)
                ElseIf IfaceNum = 6 Then
                    ModbusResp = CInt(moController.Loops(loop_num).OutputADevice) + CInt(moController.Loops(loop_num).OutputModuleA * 256)
                ElseIf IfaceNum = 7 Then
                    ModbusResp = CInt(moController.Loops(loop_num).OutputBDevice) + CInt(moController.Loops(loop_num).OutputModuleB * 256)
                ElseIf IfaceNum = 8 Then
                    ModbusResp = CInt(moController.Loops(loop_num).OutputTypeA)
                ElseIf IfaceNum = 9 Then
                    ModbusResp = CInt(moController.Loops(loop_num).OutputAction)
                ElseIf IfaceNum = 10 Then
                    If moController.Loops(loop_num).CascadeEnable Then
                        ModbusResp = 1
                    Else
                        ModbusResp = 0
                    End If
                ElseIf IfaceNum = 11 Then
                    ModbusResp = CInt(moController.Loops(loop_num).CascadeFrom)
                ElseIf IfaceNum = 15 Then
                    ModbusResp = CInt(moController.Loops(loop_num).PWMPeriod)
                ElseIf IfaceNum = 16 Then
                    ModbusResp = CInt(moController.Loops(loop_num).AuxOutputDevice) + CInt(moController.Loops(loop_num).AuxOutputModule * 256)
                ElseIf IfaceNum = 18 Then
                    ModbusResp = CInt(moController.Loops(loop_num).AuxOutType)
                ElseIf IfaceNum = 21 Then
                    ModbusResp = CInt(moController.Loops(loop_num).PumpMode)
                ElseIf IfaceNum = 22 Then
                    ModbusResp = CInt(moController.Loops(loop_num).PumpAssign)
                ElseIf IfaceNum = 23 Then
                    If moController.Loops(loop_num).CascLinear Then
                        ModbusResp = 1
                    Else
                        ModbusResp = 0
                    End If
                End If
            ElseIf Addr >= 2816 And Addr < 4096 Then  'Module configuration parameters
                'localize loop num and IO num
                loop_num = (CInt(Addr - 2816) \ 40)
                ' 40 registers per loop at 2816–4095. The remainder divided by 2 picks one of 20
                ' float slots, each a high/low register pair like the current values. Slots 0–18
                ' are mapped, and slot 19 (the last two registers of each block) reads as 0.
                ' Register 2826 is loop 0, slot 5 (PGain), high word. Registers 2704–2815 read as
                ' 0.
                IfaceNum = (CInt(Addr - 2816) Mod 40) \ 2
                If IfaceNum = 0 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).FilterGain)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 1 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).FilterBand)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 2 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).DeadBand)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 3 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).SPLowLimit)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 4 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).SPHighLimit)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 5 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).PGain)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 6 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).IGain)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 7 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).DGain)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 8 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).CascadeGain)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 9 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).CascadeOffset)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 10 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).ABSLowLimit)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 11 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).ABSHighLimit)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 12 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).NormConst)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 13 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).CascadeLinearity)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 14 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).CascadeLoLim)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 15 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).CascadeHiLim)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 16 Then
                    ' These two flow rates are converted to Single so they fit the same
                    ' two-register layout as the other parameters.
                    iData = BitConverter.GetBytes(CSng(moController.Loops(loop_num).PumpCalFlowRate))
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 17 Then
                    iData = BitConverter.GetBytes(CSng(moController.Loops(loop_num).PumpTotalFlowRate))
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                ElseIf IfaceNum = 18 Then
                    iData = BitConverter.GetBytes(moController.Loops(loop_num).OutputMult)
                    If Addr = ((Addr \ 2) * 2) Then
                        ModbusResp = CInt(iData(2)) + 256 * iData(3)
                    Else
                        ModbusResp = CInt(iData(0)) + 256 * iData(1)
                    End If
                End If
            Else
                ' Any unmapped address reads as 0. This covers 256–383, 641, 674–675, 1252–1267,
                ' 1524–1535, 2704–2815 and 4096 upward.
                ModbusResp = 0
            End If
            Return ModbusResp

        Catch ex As Exception
            ' After logging, the function ends without a Return. The caller receives 0 for this
            ' register, and the rest of a multi-register read continues.
            If ActivityLog.Logger IsNot Nothing Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End If
        End Try


    End Function

    ''' <summary>
    ''' Applies one register value from a function 6 or 16 request to the controller. Only these are
    ''' writable: the flags register, setpoints, shutdown values, some loop-configuration offsets
    ''' and the module-configuration floats. Other addresses are ignored without error, and
    ''' ProcessMessage still acknowledges them. Most changes are applied only when they differ from
    ''' the current value and are then passed to ScadaPort.SaveDBValue. Where one change leads to
    ''' several SaveDBValue calls, only the last passes True. Exceptions are logged and swallowed.
    ''' </summary>
    Private Sub WriteRegister(ByVal Addr As Integer, ByVal Data As Integer)
        Dim IfaceNum As Integer
        Dim loop_num As Integer
        Dim sValue As Single
        Dim i As Integer
        Dim j As Integer
        Dim bArr() As Byte

        Try
            ReDim bArr(3)

            'flags
            If Addr = 640 Then   'flags
                ' Any nonzero value sets OITLocked, and 0 clears it. ReadRegister reports the
                ' result at the same register.
                If CInt(Data.ToString) = 0 Then
                    moController.OITLocked = False
                Else
                    moController.OITLocked = True
                End If


            ElseIf Addr >= 64 And Addr < 128 Then  'setpoints
                loop_num = CInt(Addr - 64) \ 2

                ' A setpoint is a Single split over an even/odd register pair. The even write only
                ' stores its value as the high word. The odd write, when it directly follows its
                ' partner, builds the Single from its own value as the low word plus the stored
                ' high word. For example, 0x40E0 at 64 then 0x0000 at 65 gives bytes 00 00 E0 40
                ' and a setpoint of 7.0 for loop 0. An odd write without its partner first only
                ' records its address.
                If Addr = ((Addr \ 2) * 2) Then
                    WrRegData = Data
                    WrRegAddr = Addr
                    'Assume the last Write Register Addr is one less than the current addr
                    'Results are unpredictable otherwise
                ElseIf Addr - 1 = WrRegAddr Then
                    ''LSW
                    bArr(0) = CByte(Data Mod 256)
                    ''MSB
                    bArr(1) = CByte(Data \ 256)
                    ' bArr is ordered least significant byte first because BitConverter.ToSingle
                    ' reads in machine order, the same order ReadRegister splits values with.
                    bArr(2) = CByte(WrRegData Mod 256)
                    ''MSB
                    bArr(3) = CByte(WrRegData \ 256)
                    sValue = BitConverter.ToSingle(bArr, 0)
                    ' The new setpoint is applied and logged; unlike the configuration values, it
                    ' is not passed to ScadaPort.
                    moController.Loops(loop_num).SetPoint = sValue
                    If ActivityLog.Logger IsNot Nothing Then
                        ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus change setpoint loop " & loop_num & " Setpoint " & sValue)
                    End If
                    WrRegAddr = Addr
                Else
                    WrRegAddr = Addr

                End If

            ElseIf Addr >= 708 And Addr < 740 Then  'shutdown
                'localize loop num and IO num
                loop_num = CInt(Addr - 708)
                ' Shutdown value for loop Addr-708, one register per loop, stored as sent with no
                ' comparison or save. Any nonzero value makes ReadRegister's mode text show
                ' "ShutDn" for that loop.
                moController.Loops(loop_num).SupvShutDown = CInt(Data.ToString)

            ElseIf Addr >= 1536 And Addr < 2560 Then 'loop configuration
                ' Same 32-per-loop layout as ReadRegister's configuration block; offsets not
                ' handled below are ignored.
                loop_num = (CInt(Addr - 1536) \ 32)
                IfaceNum = CInt(Addr - 1536) Mod 32
                If IfaceNum = 5 Then
                    ' A ControlMode write acts only when it differs from this loop's current mode.
                    ' LT_GAS loops and mix loops change as a group. Every other loop of the same
                    ' kind among indexes 0–31 gets the same mode first and is saved with False.
                    ' The addressed loop is set and saved last, with True.
                    If CInt(moController.Loops(loop_num).ControlMode) <> Data Then
                        If moController.Loops(loop_num).LoopType = clsB310Loop.LpType.LT_GAS Then 'gas loops
                            For j = 0 To 31
                                If moController.Loops(j).LoopType = clsB310Loop.LpType.LT_GAS And j <> loop_num Then
                                    moController.Loops(j).ControlMode = CType(Data, clsB310Loop.ContMode)
                                    ScadaPort.SaveDBValue(moController, j, "ControlMode", CStr(Data), False)
                                End If
                            Next
                            moController.Loops(loop_num).ControlMode = CType(Data, clsB310Loop.ContMode)
                            ScadaPort.SaveDBValue(moController, loop_num, "ControlMode", CStr(Data), True)
                        Else
                            ' GetMixLoopGas returning 0 or more marks a loop as part of the mix
                            ' group, and the same test picks the other members when the mode is
                            ' spread.
                            If moController.Loops(loop_num).GetMixLoopGas(loop_num) >= 0 Then 'Mix loop
                                For j = 0 To 31
                                    If moController.Loops(j).GetMixLoopGas(j) >= 0 And j <> loop_num Then
                                        moController.Loops(j).ControlMode = CType(Data, clsB310Loop.ContMode)
                                        ScadaPort.SaveDBValue(moController, j, "ControlMode", CStr(Data), False)
                                    End If
                                Next
                                moController.Loops(loop_num).ControlMode = CType(Data, clsB310Loop.ContMode)
                                ScadaPort.SaveDBValue(moController, loop_num, "ControlMode", CStr(Data), True)
                            ElseIf moController.Loops(loop_num).LoopType = clsB310Loop.LpType.LT_FS_PUMP Or moController.Loops(loop_num).LoopType = clsB310Loop.LpType.LT_VSPUMP Then
                                ' LT_FS_PUMP and LT_VSPUMP loops take a command code rather than a
                                ' raw mode. Code 0 turns the pump off. Code 2 chooses manual for
                                ' PumpAssign 0–2, or the mode matching PumpAssign 3–5. Codes 3, 4
                                ' and 12 select foam, wet-on and level-2 mode and set PumpAssign
                                ' to 3, 4 and 5. Other codes leave the mode as it was. The
                                ' resulting mode, not Data, is what gets saved.
                                If Data = 0 Then 'off
                                    moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_OFF
                                ElseIf Data = 2 Then 'manual/auto
                                    If moController.Loops(loop_num).PumpAssign = 0 Then 'Cascade enable or setpoint
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_MANUAL
                                    ElseIf moController.Loops(loop_num).PumpAssign = 1 Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_MANUAL
                                    ElseIf moController.Loops(loop_num).PumpAssign = 2 Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_MANUAL
                                    ElseIf moController.Loops(loop_num).PumpAssign = 3 Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_FOAM
                                    ElseIf moController.Loops(loop_num).PumpAssign = 4 Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_WET_ON
                                    ElseIf moController.Loops(loop_num).PumpAssign = 5 Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_LVL2_DRY
                                    End If
                                ElseIf Data = 3 Then 'foam control
                                    moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_FOAM
                                    moController.Loops(loop_num).PumpAssign = 3
                                    ScadaPort.SaveDBValue(moController, loop_num, "PumpAsgn", "3", False)

                                ElseIf Data = 12 Then 'level 2 control
                                    moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_LVL2_DRY
                                    moController.Loops(loop_num).PumpAssign = 5
                                    ScadaPort.SaveDBValue(moController, loop_num, "PumpAsgn", "5", False)

                                ElseIf Data = 4 Then 'wet on
                                    moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_WET_ON
                                    moController.Loops(loop_num).PumpAssign = 4
                                    ScadaPort.SaveDBValue(moController, loop_num, "PumpAsgn", "4", False)
                                End If
                                ScadaPort.SaveDBValue(moController, loop_num, "ControlMode", CStr(CInt(moController.Loops(loop_num).ControlMode)), True)
                            Else
                                moController.Loops(loop_num).ControlMode = CType(Data, clsB310Loop.ContMode)
                                ScadaPort.SaveDBValue(moController, loop_num, "ControlMode", CStr(Data), True)
                            End If
                        End If
                    End If

                ElseIf IfaceNum = 9 Then
                    ' Codes 0–6 map in order to the actions listed. The code is saved only when it
                    ' differs from the current action.
                    If CInt(moController.Loops(loop_num).OutputAction) <> Data Then
                        Select Case Data
                            Case 0
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_DIRECT
                            Case 1
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_DIRECT_W_EN
                            Case 2
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_REVERSE
                            Case 3
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_CENTER_OFF
                            Case 4
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                            Case 5
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_2CH_COMP
                            Case 6
                                moController.Loops(loop_num).OutputAction = clsB310Loop.Action.AC_2CH_OVERLP
                        End Select
                        ScadaPort.SaveDBValue(moController, loop_num, "OutputAction", CStr(Data), True)
                    End If

                ElseIf IfaceNum = 10 Then
                    ' Any nonzero value enables cascading and 0 disables it. A write that matches
                    ' the current state saves nothing.
                    If Data <> 0 And moController.Loops(loop_num).CascadeEnable = False Then
                        moController.Loops(loop_num).CascadeEnable = True
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeEnable", CStr(Data), True)
                    ElseIf Data = 0 And moController.Loops(loop_num).CascadeEnable = True Then
                        moController.Loops(loop_num).CascadeEnable = False
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeEnable", CStr(Data), True)
                    End If

                ElseIf IfaceNum = 11 Then
                    ' Stores the source loop index as sent. ReadRegister shows a loop's mode as
                    ' its source's name only for sources 1–31.
                    If CInt(moController.Loops(loop_num).CascadeFrom) <> Data Then
                        moController.Loops(loop_num).CascadeFrom = Data
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeFrom", CStr(Data), True)
                    End If

                ElseIf IfaceNum = 15 Then
                    If CInt(moController.Loops(loop_num).PWMPeriod) <> Data Then
                        moController.Loops(loop_num).PWMPeriod = Data
                        ScadaPort.SaveDBValue(moController, loop_num, "PWMPeriod", CStr(Data), True)
                    End If

                ElseIf IfaceNum = 21 Then
                    ' Sets both PumpMode and ControlMode to the same value, but only ControlMode
                    ' is saved.
                    If CInt(moController.Loops(loop_num).PumpMode) <> Data Then
                        moController.Loops(loop_num).PumpMode = Data
                        moController.Loops(loop_num).ControlMode = CType(Data, clsB310Loop.ContMode)
                        ScadaPort.SaveDBValue(moController, loop_num, "ControlMode", CStr(Data), True)
                    End If

                ElseIf IfaceNum = 22 Then
                    If CInt(moController.Loops(loop_num).PumpAssign) <> Data Then
                        Dim ActionInt As Integer
                        Dim LoopIdx As Integer
                        ' Changing a pump's assignment first clears any cascade and releases its
                        ' input device, then configures it for the new assignment. Assignment 0
                        ' resets the output multiplier to 100. Assignments 1 and 2 cascade from
                        ' the first LT_PH loop found with Primary set, over 0–100 with offset 0
                        ' and gain -1 or +1. Assignments 3, 4 and 5 cascade from index 32 with
                        ' multiplier 100. If 1 or 2 find no such loop, the pump is left without a
                        ' cascade.
                        Try
                            ActionInt = Data
                            'Set defaults for action
                            moController.Loops(loop_num).CascadeFrom = -1
                            moController.Loops(loop_num).CascadeEnable = False
                            moController.Loops(loop_num).ReleaseInputDevice()
                            moController.Loops(loop_num).PumpAssign = ActionInt

                            Select Case ActionInt
                                Case 0
                                    'off
                                    moController.Loops(loop_num).OutputMult = 100
                                Case 1
                                    For LoopIdx = 0 To 31
                                        If moController.Loops(LoopIdx).LoopType = clsB310Loop.LpType.LT_PH Then 'PH loops
                                            If moController.Loops(LoopIdx).Primary = True Then
                                                moController.Loops(loop_num).CascadeFrom = LoopIdx
                                                moController.Loops(loop_num).CascadeLoLim = 0
                                                moController.Loops(loop_num).CascadeHiLim = 100
                                                moController.Loops(loop_num).CascadeOffset = 0
                                                moController.Loops(loop_num).CascadeGain = -1
                                                moController.Loops(loop_num).CascadeEnable = True
                                                moController.Loops(loop_num).CascLinear = True
                                                Exit For
                                            End If
                                        End If


                                    Next LoopIdx
                                Case 2
                                    For LoopIdx = 0 To 31
                                        If moController.Loops(LoopIdx).LoopType = clsB310Loop.LpType.LT_PH Then 'PH loops
                                            If moController.Loops(LoopIdx).Primary = True Then
                                                moController.Loops(loop_num).CascadeFrom = LoopIdx
                                                moController.Loops(loop_num).CascadeLoLim = 0
                                                moController.Loops(loop_num).CascadeHiLim = 100
                                                moController.Loops(loop_num).CascadeOffset = 0
                                                moController.Loops(loop_num).CascadeGain = 1
                                                moController.Loops(loop_num).CascadeEnable = True
                                                moController.Loops(loop_num).CascLinear = True
                                                Exit For
                                            End If
                                        End If

                                    Next LoopIdx
                                Case 3
                                    moController.Loops(loop_num).OutputMult = 100
                                    moController.Loops(loop_num).CascadeFrom = 32
                                    moController.Loops(loop_num).CascadeEnable = True
                                    moController.Loops(loop_num).CascLinear = True
                                    ' A pump that is Off stays Off; only a running pump has its
                                    ' mode switched to match the assignment.
                                    If moController.Loops(loop_num).ControlMode <> clsB310Loop.ContMode.CM_OFF Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_FOAM
                                    End If
                                Case 4
                                    moController.Loops(loop_num).OutputMult = 100
                                    moController.Loops(loop_num).CascadeFrom = 32
                                    moController.Loops(loop_num).CascadeEnable = True
                                    moController.Loops(loop_num).CascLinear = True
                                    If moController.Loops(loop_num).ControlMode <> clsB310Loop.ContMode.CM_OFF Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_WET_ON
                                    End If
                                Case 5
                                    moController.Loops(loop_num).OutputMult = 100
                                    moController.Loops(loop_num).CascadeFrom = 32
                                    moController.Loops(loop_num).CascadeEnable = True
                                    moController.Loops(loop_num).CascLinear = True
                                    If moController.Loops(loop_num).ControlMode <> clsB310Loop.ContMode.CM_OFF Then
                                        moController.Loops(loop_num).ControlMode = clsB310Loop.ContMode.CM_LVL2_DRY
                                    End If
                            End Select


                        Catch ex As Exception
                            ' An error during setup is logged, and the assignment and every
                            ' cascade field are still saved below in whatever state they reached.
                            If ActivityLog.Logger IsNot Nothing Then
                                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
                            End If
                        End Try
                        ' Sets the assignment again, so it takes effect even when an exception
                        ' stopped the setup before the earlier assignment.
                        moController.Loops(loop_num).PumpAssign = Data

                        ' Every field the setup may have touched is saved with False, even fields
                        ' the chosen assignment left unchanged. PumpAsgn is saved last with True.
                        ScadaPort.SaveDBValue(moController, loop_num, "OutputMult", CStr(moController.Loops(loop_num).OutputMult), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeOffset", CStr(moController.Loops(loop_num).CascadeOffset), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeGain", CStr(moController.Loops(loop_num).CascadeGain), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeHighLimit", CStr(moController.Loops(loop_num).CascadeHiLim), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeLowLimit", CStr(moController.Loops(loop_num).CascadeLoLim), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeEnable", CStr(moController.Loops(loop_num).CascadeEnable), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeLinear", CStr(moController.Loops(loop_num).CascLinear), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeFrom", CStr(moController.Loops(loop_num).CascadeFrom), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "ControlMode", CStr(CInt(moController.Loops(loop_num).ControlMode)), False)
                        ScadaPort.SaveDBValue(moController, loop_num, "PumpAsgn", CStr(Data), True)
                    End If
                ElseIf IfaceNum = 23 Then
                    ' Same nonzero/zero rule as the cascade-enable flag. CascLinear is also
                    ' cleared when CascadeLinearity is set to anything other than 1.0.
                    If Data <> 0 And moController.Loops(loop_num).CascLinear = False Then
                        moController.Loops(loop_num).CascLinear = True
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeLinear", CStr(Data), True)

                    ElseIf Data = 0 And moController.Loops(loop_num).CascLinear = True Then
                        moController.Loops(loop_num).CascLinear = False
                        ScadaPort.SaveDBValue(moController, loop_num, "CascadeLinear", CStr(Data), True)

                    End If
                End If

            ElseIf Addr >= 2816 And Addr < 4096 Then   'module configuration

                ' Same 40-per-loop layout as ReadRegister, and the same even/odd pairing as
                ' setpoints, sharing WrRegData and WrRegAddr. Each float is applied only when its
                ' odd half arrives right after the even half. Slot 19 has no field, so writes to
                ' it are dropped.
                loop_num = (CInt(Addr - 2816) \ 40)
                IfaceNum = (CInt(Addr - 2816) Mod 40) \ 2

                If Addr = ((Addr \ 2) * 2) Then
                    WrRegData = Data
                    WrRegAddr = Addr
                    'Assume the last Write Register Addr is one less than the current addr
                    'Results are unpredictable otherwise
                ElseIf (Addr - 1) = WrRegAddr Then
                    ''LSW
                    bArr(0) = CByte(Data Mod 256)
                    ''MSB
                    bArr(1) = CByte(Data \ 256)
                    bArr(2) = CByte(WrRegData Mod 256)
                    ''MSB
                    bArr(3) = CByte(WrRegData \ 256)
                    sValue = BitConverter.ToSingle(bArr, 0)
                    ' Each parameter is stored and saved only when the new value differs from the
                    ' current one, so rewriting the same value causes no save.
                    If IfaceNum = 0 Then
                        If moController.Loops(loop_num).FilterGain <> sValue Then
                            moController.Loops(loop_num).FilterGain = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "FilterGain", CStr(sValue), True)
                        End If

                    ElseIf IfaceNum = 1 Then
                        If moController.Loops(loop_num).FilterBand <> sValue Then
                            moController.Loops(loop_num).FilterBand = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "FilterBand", CStr(sValue), True)

                        End If

                    ElseIf IfaceNum = 2 Then
                        If moController.Loops(loop_num).DeadBand <> sValue Then
                            moController.Loops(loop_num).DeadBand = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "Deadband", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 3 Then
                        If moController.Loops(loop_num).SPLowLimit <> sValue Then
                            moController.Loops(loop_num).SPLowLimit = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "SetpointLowLimit", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 4 Then
                        If moController.Loops(loop_num).SPHighLimit <> sValue Then
                            moController.Loops(loop_num).SPHighLimit = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "SetpointHighLimit", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 5 Then
                        If moController.Loops(loop_num).PGain <> sValue Then
                            moController.Loops(loop_num).PGain = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "PGain", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 6 Then
                        If moController.Loops(loop_num).IGain <> sValue Then
                            moController.Loops(loop_num).IGain = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "IGain", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 7 Then
                        If moController.Loops(loop_num).DGain <> sValue Then
                            moController.Loops(loop_num).DGain = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "DGain", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 8 Then
                        If moController.Loops(loop_num).CascadeGain <> sValue Then
                            moController.Loops(loop_num).CascadeGain = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "CascadeGain", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 9 Then
                        If moController.Loops(loop_num).CascadeOffset <> sValue Then
                            moController.Loops(loop_num).CascadeOffset = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "CascadeOffset", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 10 Then
                        If moController.Loops(loop_num).ABSLowLimit <> sValue Then
                            moController.Loops(loop_num).ABSLowLimit = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "ABSLow", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 11 Then
                        If moController.Loops(loop_num).ABSHighLimit <> sValue Then
                            moController.Loops(loop_num).ABSHighLimit = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "ABSHigh", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 12 Then
                        If moController.Loops(loop_num).NormConst <> sValue Then
                            moController.Loops(loop_num).NormConst = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "NormConst", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 13 Then
                        If moController.Loops(loop_num).CascadeLinearity <> sValue Then
                            moController.Loops(loop_num).CascadeLinearity = sValue
                            ' Any linearity other than exactly 1.0 also clears CascLinear. Only
                            ' LT_AGIT loops pass the value on, to SaveControlIniValue and to
                            ' SaveCalibrationValue under "CONTROLLER"; other loops change it in
                            ' memory only.
                            If sValue <> 1.0 Then moController.Loops(loop_num).CascLinear = False
                            If moController.Loops(loop_num).LoopType = clsB310Loop.LpType.LT_AGIT Then
                                ScadaPort.SaveControlIniValue(moController, "DOAgitCascLinearity", CStr(sValue))
                                ScadaPort.SaveCalibrationValue(moController, "CONTROLLER", "DOAgitCascLinearity", CStr(sValue))
                            End If
                        End If
                    ElseIf IfaceNum = 14 Then
                        If moController.Loops(loop_num).CascadeLoLim <> sValue Then
                            moController.Loops(loop_num).CascadeLoLim = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "CascadeLowLimit", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 15 Then
                        If moController.Loops(loop_num).CascadeHiLim <> sValue Then
                            moController.Loops(loop_num).CascadeHiLim = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "CascadeHighLimit", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 16 Then
                        If moController.Loops(loop_num).PumpCalFlowRate <> sValue Then
                            moController.Loops(loop_num).PumpCalFlowRate = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "CalFlowRate", CStr(sValue), True)
                            ' The calibration flow rate is also passed to SaveCalibrationValue
                            ' under the loop's name.
                            ScadaPort.SaveCalibrationValue(moController, moController.Loops(loop_num).LpName, "CalFlowRate", CStr(sValue))
                        End If
                    ElseIf IfaceNum = 17 Then
                        If moController.Loops(loop_num).PumpTotalFlowRate <> sValue Then
                            moController.Loops(loop_num).PumpTotalFlowRate = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "TotalFlowRate", CStr(sValue), True)

                        End If
                    ElseIf IfaceNum = 18 Then
                        If moController.Loops(loop_num).OutputMult <> sValue Then
                            moController.Loops(loop_num).OutputMult = sValue
                            ScadaPort.SaveDBValue(moController, loop_num, "OutputMult", CStr(sValue), True)
                        End If

                    End If
                    WrRegAddr = Addr

                Else
                    WrRegAddr = Addr
                End If

            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so ProcessMessage still sends its normal
            ' acknowledgement for a write that failed.
            If ActivityLog.Logger IsNot Nothing Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds a 5-byte exception reply: slave address, function code plus 128, the exception code,
    ''' and a CRC over the first 3 bytes. For address 1, function 3 and code 3 the first bytes are
    ''' 01 83 03. Fcn must be below 128 or CByte throws; callers here pass only 3 and 16.
    ''' </summary>
    Private Function BuildExceptionResponse(ByVal Fcn As Integer, ByVal Code As Byte) As Byte()
        Dim bCRC() As Byte
        Dim bresponse(4) As Byte
        ReDim bCRC(1)
        bresponse(0) = CByte(miSlaveAddress)
        bresponse(1) = CByte(Fcn + 128)
        bresponse(2) = Code
        CalcCRC16(bresponse, 3, bCRC)
        bresponse(3) = bCRC(0)
        bresponse(4) = bCRC(1)
        Return bresponse
    End Function

    ''' <summary>
    ''' Formats every byte as hex followed by a space, for the debug log. Hex does not pad, so 0x05
    ''' becomes "5 " and 0x1A becomes "1A ", and the string ends with a space. Callers pass the
    ''' received frame, which has already been indexed, so it is never Nothing here.
    ''' </summary>
    Private Function ByteArrToHex(ByVal bArr() As Byte) As String
        Dim I As Integer
        Dim outs As String
        outs = ""
        For I = 0 To UBound(bArr)
            outs = outs & Hex(bArr(I)) & " "
        Next

        ByteArrToHex = outs

    End Function
End Class
