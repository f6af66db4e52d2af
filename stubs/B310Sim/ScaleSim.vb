' Stand-in for the GSE scale indicator that clsGSEScale polls. Requests are ASCII lines ending in CR LF:
'   two address characters (first 0/1 = no reply, 2/3 = reply wanted; 1/3 add 16 to the address;
'   second 0-9 or A-F for 10-15), a function (05 literal read, 11 read, 12 write, 10 execute),
'   a 4-digit hex register, ":" and, for a write, a hex value.
' Replies are "<register>:<data>" CR LF:
'   05 of 0024 (display), 0025, 0026 (gross), 0027 (net), 0028 (tare): "   12.50 kg GR" (or NT)
'   11 of 0021 (status): 8 hex digits, the fifth with bit 4 set in menu mode, the last 1 = net, 2 = tare
'   11 of 0009 (raw display): "00", six display bytes in hex (the segment codes clsGSEScale decodes),
'      units code; 11 of another register: its stored hex value.
' Keys (write to 0008): 7201 zero, 8082 release zero, 7202 tare, 7203 gross/net, 7001/7002 enter or
' leave the setup menu, 8002-8006 menu keys (group, item, select, edit, ok). Calibration: execute 0102
' takes the present load as zero; write 0100 (span counts) then execute 0103 sets the span so that the
' present load reads that weight. 0128 decimal places, 0129 units (0 lb, 1 kg, 2 g, 3 T) are used.
Imports System.Text

Friend Class ScaleSim
    ''' <summary>
    ''' The indicator's display segment codes, indexed by code (low seven bits); the top bit lights the dot.
    ''' </summary>
    Const CHAR_TBL As String = " ^' I 17_      ],           U J '               I   K  NLC   GU0-              3R  ?NM  c  2O D       4      5Y9 F PH HATE  B6 8"
    Shared ReadOnly UNIT_NAMES() As String = {"lb", "kg", "g", "T"}
    Shared ReadOnly UNIT_CODES() As String = {"39", "A5", "A0", "0B"}

    Private mPort As SimPort
    Private mScAddr As Integer                      'Address answered, -1 = any
    Private mLoad As Single                         'Load on the cell, raw
    Private mRnd As New Random()
    Private mCalZero As Single = 0                  'Raw load that reads as zero
    Private mSpan As Single = 1                     'Weight per raw unit
    Private mZero As Single = 0                     'Zero key offset
    Private mTare As Single = 0
    Private mNetMode As Boolean = False
    Private mMenuMode As Boolean = False
    Private mMenuParam As Integer = 100             'Setup menu: parameter shown (P100 ...)
    Private mMenuShowValue As Boolean = False
    Private mMenuValues As New Dictionary(Of Integer, Integer)
    Private mRegs As New Dictionary(Of String, String)  'Registers written, hex text

    Public Sub New(ByVal Port As SimPort, ByVal ScaleAddr As Integer, ByVal Load As Single)
        mPort = Port
        mScAddr = ScaleAddr
        mLoad = Load
        mRegs("0128") = "2"
        mRegs("0129") = "1"
    End Sub

    Public Sub Serve()
        Dim sbLine As New StringBuilder
        Dim iByte As Integer
        Do
            iByte = mPort.ReadByte(-1)
            If iByte = 10 Or iByte = 13 Then
                If sbLine.Length > 0 Then ProcessLine(sbLine.ToString())
                sbLine.Length = 0
            Else
                sbLine.Append(Chr(iByte))
            End If
        Loop
    End Sub

    Private Sub ProcessLine(ByVal Line As String)
        Dim iColon As Integer = Line.IndexOf(":"c)
        If Line.Length < 8 Or iColon <> 8 Then Exit Sub
        Dim cFirst As Char = Line(0)
        Dim iAddr As Integer = If(Line(1) <= "9"c, AscW(Line(1)) - 48, AscW(Line(1)) - 55)
        If cFirst = "1"c Or cFirst = "3"c Then iAddr += 16
        If mScAddr >= 0 And iAddr <> mScAddr Then Exit Sub
        Dim sFunc As String = Line.Substring(2, 2)
        Dim sReg As String = Line.Substring(4, 4).ToUpper()
        Dim sValue As String = Line.Substring(9).Trim()
        Dim sReply As String = Nothing

        Select Case sFunc
            Case "05"
                sReply = LiteralWeight(sReg)
            Case "11"
                If sReg = "0021" Then
                    sReply = "0000" & Hex(If(mMenuMode, 4, 0)) & "00" & Hex(If(mNetMode, 1, 0) Or If(mTare <> 0, 2, 0))
                ElseIf sReg = "0009" Then
                    sReply = "00" & EncodeDisplay(MenuText()) & UNIT_CODES(UnitIndex())
                ElseIf mRegs.ContainsKey(sReg) Then
                    sReply = mRegs(sReg)
                Else
                    sReply = "0"
                End If
            Case "12"
                If sReg = "0008" Then
                    PressKey(sValue)
                Else
                    mRegs(sReg) = sValue
                End If
            Case "10"
                Execute(sReg)
        End Select
        Console.WriteLine("scale: " & Line & If(sReply Is Nothing, "", " -> " & sReply))
        If sReply IsNot Nothing And (cFirst = "2"c Or cFirst = "3"c) Then
            mPort.Write(Encoding.ASCII.GetBytes(sReg & ":" & sReply & vbCrLf))
        End If
    End Sub

    ''' <summary>
    ''' Load on the cell now, with a little noise.
    ''' </summary>
    Private Function RawLoad() As Single
        Return mLoad + CSng((mRnd.NextDouble() - 0.5) * 0.02)
    End Function

    Private Function Gross() As Single
        Return (RawLoad() - mCalZero) * mSpan - mZero
    End Function

    Private Function DecimalPlaces() As Integer
        Return Math.Max(0, Math.Min(4, CInt("&H" & mRegs("0128"))))
    End Function

    Private Function UnitIndex() As Integer
        Dim iUnit As Integer = CInt("&H" & mRegs("0129"))
        Return If(iUnit >= 0 And iUnit <= 3, iUnit, 0)
    End Function

    Private Function LiteralWeight(ByVal Reg As String) As String
        Dim fGross As Single = Gross()
        Dim fValue As Single
        Dim bNet As Boolean
        Select Case Reg
            Case "0026" : fValue = fGross
            Case "0027" : fValue = fGross - mTare : bNet = True
            Case "0028" : fValue = mTare
            Case Else : bNet = mNetMode : fValue = If(bNet, fGross - mTare, fGross)
        End Select
        Dim sNum As String = fValue.ToString("F" & DecimalPlaces(), Globalization.CultureInfo.InvariantCulture)
        Return sNum.PadLeft(8) & " " & UNIT_NAMES(UnitIndex()) & If(bNet, " NT", " GR")
    End Function

    Private Sub PressKey(ByVal Key As String)
        Select Case Key
            Case "7201" : mZero += Gross()
            Case "8082" : mZero = 0
            Case "7202" : mTare = Gross() : mNetMode = True
            Case "7203" : mNetMode = Not mNetMode
            Case "7001", "7002"
                mMenuMode = Not mMenuMode
                mMenuShowValue = False
            Case "8002" : If mMenuMode Then mMenuParam = ((mMenuParam \ 100) Mod 9) * 100 + 100 : mMenuShowValue = False
            Case "8003" : If mMenuMode Then mMenuParam = (mMenuParam \ 10) * 10 + ((mMenuParam + 1) Mod 10) : mMenuShowValue = False
            Case "8004" : mMenuShowValue = mMenuMode
            Case "8005" : If mMenuShowValue Then mMenuValues(mMenuParam) = (MenuValue() + 1) Mod 10
            Case "8006" : mMenuShowValue = False
        End Select
    End Sub

    Private Sub Execute(ByVal Reg As String)
        Select Case Reg
            Case "0102"                                         'Calibrate zero
                mCalZero = RawLoad()
                mZero = 0
            Case "0103"                                         'Calibrate span to weight in 0100
                Dim fSpanWt As Single = CInt("&H" & If(mRegs.ContainsKey("0100"), mRegs("0100"), "0")) / 10 ^ DecimalPlaces()
                If Math.Abs(RawLoad() - mCalZero) > 0.001 Then mSpan = fSpanWt / (RawLoad() - mCalZero)
                mZero = 0
        End Select
    End Sub

    Private Function MenuValue() As Integer
        Return If(mMenuValues.ContainsKey(mMenuParam), mMenuValues(mMenuParam), 0)
    End Function

    Private Function MenuText() As String
        If Not mMenuMode Then Return LiteralWeight("0024").Substring(2, 6)
        If mMenuShowValue Then Return CStr(MenuValue()).PadLeft(6)
        Return ("P" & mMenuParam).PadLeft(6)
    End Function

    ''' <summary>
    ''' Six display bytes in hex; a "." lights the dot of the character before it.
    ''' </summary>
    Private Function EncodeDisplay(ByVal Text As String) As String
        Dim lstCodes As New List(Of Integer)
        For Each cChr As Char In Text
            If cChr = "."c And lstCodes.Count > 0 Then
                lstCodes(lstCodes.Count - 1) = lstCodes(lstCodes.Count - 1) Or &H80
            Else
                lstCodes.Add(Math.Max(0, CHAR_TBL.IndexOf(cChr)))
            End If
        Next
        Do While lstCodes.Count < 6
            lstCodes.Insert(0, 0)
        Loop
        Dim sbHex As New StringBuilder
        For Each iCode As Integer In lstCodes.Skip(lstCodes.Count - 6)
            sbHex.Append(iCode.ToString("X2"))
        Next
        Return sbHex.ToString()
    End Function
End Class
