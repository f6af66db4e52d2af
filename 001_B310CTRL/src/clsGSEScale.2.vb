' Drives one serial scale. Public methods and setters only store a pending key, calibration or
' register-write request in fields, and a background thread started by InitializeCommPort turns
' those requests into ASCII frames on the RS232 link. On each 60 ms tick the thread sends at most
' one pending request, with calibration ahead of register writes and register writes ahead of key
' presses. It then advances a step counter that alternates status polls with either a weight read
' or, in menu mode, a raw display read. Replies are parsed into the weight, units, decimal
' multiplier, status text and decoded display text that the read-only properties expose. The
' register setters block the caller until the thread has taken their request or five seconds pass.
Option Explicit On

Imports System.Threading

'clsGSEScale.cls      GSE Scale commander class
''' <summary>
''' Talks to one scale through a background thread that polls status and weight, and the raw display
''' in menu mode. Public calls only leave requests in fields, which the thread picks up one per
''' tick.
''' </summary>
Public Class clsGSEScale

    Implements IDisposable

    ''' <summary>
    ''' Serial port number; only values from 1 to 98 open a port and start the polling thread.
    ''' </summary>
    Private mCommPort As Int32 = 0
    Private mUnits As String
    ''' <summary>
    ''' Last weight parsed from a literal read; it is zeroed once BadResp declares a communication
    ''' error.
    ''' </summary>
    Private mWeight As Single = 0.0#
    ''' <summary>
    ''' Power of ten that matches the decimal places of the last weight string, or the value set by
    ''' SetDecimalPlaces; CalSpan and SetFullScale multiply by it so they can send integer register
    ''' values.
    ''' </summary>
    Private mDecMult As Single = 1.0#
    ''' <summary>
    ''' Holds "InActive", "Active", "MenuMode" or "CommError". The thread reads it to choose between
    ''' weight and raw display polling, and MenuKey accepts keys only while it is "MenuMode".
    ''' </summary>
    Private mStatus As String = "InActive"
    Private mBaud As Int32 = 9600
    Private mScAddr As Int32 = 0
    Private objRS232 As clsRS232
    Private mCommThrd As System.Threading.Thread
    ''' <summary>
    ''' Keeps CommThread looping; clearing it lets the loop end within one tick so that Join can
    ''' return.
    ''' </summary>
    Private mCommFlag As Boolean = False
    ''' <summary>
    ''' Count of consecutive unparsable replies; every successful parse resets it to 0.
    ''' </summary>
    Private mRetries As Int32 = 0

    ''' <summary>
    ''' Pending keypad code, or KEY_NONE when nothing is queued; a new request overwrites one the
    ''' thread has not yet sent.
    ''' </summary>
    Private mKeyReq As String
    ''' <summary>
    ''' Pending calibration step as a command-plus-register string, or KEY_NONE when idle; a span
    ''' calibration passes through two values before it returns to idle.
    ''' </summary>
    Private mCalReq As String
    ''' <summary>
    ''' Pending register write as "register:hexvalue", empty when idle; the Set methods wait for the
    ''' thread to empty it.
    ''' </summary>
    Private mWriteReq As String
    ''' <summary>
    ''' Span weight, already scaled and in hex, written just before the span calibration command.
    ''' </summary>
    Private mCalSpanWt As String

    Private mDispMode As DisplayMode = DisplayMode.DM_Display

    ''' <summary>
    ''' Decoded text of the scale display, refreshed only while the scale is in menu mode.
    ''' </summary>
    Private mRawDisp As String = "000000000000"

    Private mdWaitStart As DateTime

    Private Const CMD_READ_LITERAL As String = "05"
    Private Const CMD_READ_FINAL As String = "11"
    Private Const CMD_WRITE_FINAL As String = "12"
    Private Const REG_WEIGH_DISPLAY As String = "0024"
    Private Const REG_WEIGH_NET As String = "0027"
    Private Const REG_WEIGH_GROSS As String = "0026"
    Private Const REG_WEIGH_USER As String = "0025"
    Private Const REG_WEIGH_TARE As String = "0028"
    Private Const REG_KEYBOARD As String = "0008"
    Private Const REG_DISPLAY_RAW As String = "0009"
    Private Const KEY_ZERO As String = "7201"
    Private Const KEY_RELEASE_ZERO = "8082"
    Private Const KEY_TARE As String = "7202"
    Private Const KEY_GROSS_NET As String = "7203"
    Private Const KEY_SETUP_SAFE As String = "7002"
    Private Const KEY_SETUP_FULL As String = "7001"
    Private Const KEY_MENU As String = "800"
    Private Const KEY_NONE As String = "0000"
    Private Const CMD_EXECUTE As String = "10"
    Private Const REG_CALIBRATE_ZERO As String = "0102"
    Private Const REG_CALIBRATE_SPAN As String = "0103"
    Private Const REG_WEIGHT_CALIBRATION As String = "0100"
    Private Const REG_SYSTEM_STATUS As String = "0021"

    Private Const REG_FULLSCALE As String = "0121"
    Private Const REG_RESOLUTION As String = "0122"
    Private Const REG_DECIMAL_PLACES As String = "0128"
    Private Const REG_UNITS As String = "0129"
    Private Const REG_CABLE_MODE As String = "012A"
    Private Const REG_HIRES_MODE As String = "012B"

    Private Const REG_SAVE_SETTINGS As String = "0010"

    Private Const CharTbl As String = " ^' I 17_      ]" & Chr(44) & "           U J '               I   K  NLC   GU0-              3R  ?NM  c  2O D       4      5Y9 F PH HATE  B6 8"
    'character table for the menu mode raw display

    Public Enum DisplayMode As Integer
        DM_Display = 0
        DM_Gross = 1
        DM_Net = 2
    End Enum

    Public Property CommPort() As Int32
        Get
            Return mCommPort
        End Get
        Set(ByVal Value As Int32)
            mCommPort = Value
            ' Changing the port restarts the link: the old thread is stopped and the port is
            ' reopened with the new number.
            InitializeCommPort
        End Set
    End Property

    Public Property BaudRate() As Int32
        Get
            Return mBaud
        End Get
        Set(ByVal Value As Int32)
            mBaud = Value
            ' Reopens the port at the new rate; the polling thread restarts only if the open
            ' succeeds.
            InitializeCommPort()
        End Set
    End Property

    Public ReadOnly Property Units() As String
        Get
            Return mUnits
        End Get
    End Property

    Public ReadOnly Property Weight() As Single
        Get
            Return mWeight
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Return mStatus
        End Get
    End Property

    Public Property ScaleAddress() As Int32
        Get
            Return mScAddr
        End Get
        Set(ByVal Value As Int32)
            mScAddr = Value
            ' Out-of-range addresses fall back to 0 rather than being clamped, so 40 becomes 0,
            ' not 31.
            If mScAddr < 0 Then mScAddr = 0
            If mScAddr > 31 Then mScAddr = 0
        End Set
    End Property

    Public Property DispMode() As DisplayMode
        Get
            Return mDispMode
        End Get
        Set(ByVal Value As DisplayMode)
            mDispMode = Value
        End Set
    End Property

    Public ReadOnly Property RawMenuDisplay() As String
        Get
            Return mRawDisp
        End Get
    End Property

    ''' <summary>
    ''' Fields are set directly instead of through the property setters, so InitializeCommPort runs
    ''' only once.
    ''' </summary>
    Public Sub New(ByVal Port As Int32, ByVal Baud As Int32, ByVal ScaleAddr As Int32)

        mCommPort = Port
        mBaud = Baud
        mScAddr = ScaleAddr

        ' Both request slots must start at KEY_NONE, because the thread treats any other value,
        ' including Nothing, as a pending request.
        mKeyReq = KEY_NONE

        mCalReq = KEY_NONE

        InitializeCommPort()

    End Sub

    ''' <summary>
    ''' The key methods only queue the code. The thread writes it to REG_KEYBOARD on a later tick,
    ''' and a second call made before then replaces the first.
    ''' </summary>
    Public Sub Tare()
        mKeyReq = KEY_TARE
    End Sub

    Public Sub Zero()
        mKeyReq = KEY_ZERO
    End Sub

    ''' <summary>
    ''' Sends the gross/net key only; DispMode is not changed, so the register polled for weight
    ''' stays the same.
    ''' </summary>
    Public Sub Net()
        mKeyReq = KEY_GROSS_NET
    End Sub

    Public Sub RelZero()
        mKeyReq = KEY_RELEASE_ZERO
    End Sub

    Public Sub Setup()
        mKeyReq = KEY_SETUP_FULL
    End Sub

    ''' <summary>
    ''' Accepted only for keys 2 to 6 while in menu mode, which produces the codes "8002" to "8006";
    ''' other calls are ignored.
    ''' </summary>
    Public Sub MenuKey(ByVal KeyNum As Int32)
        If KeyNum >= 2 And KeyNum <= 6 And mStatus = "MenuMode" Then
            mKeyReq = KEY_MENU & CStr(KeyNum)
        End If
    End Sub

    Public Sub CalZero()
        ' The request string is CMD_EXECUTE followed by REG_CALIBRATE_ZERO, and the thread sends
        ' it as-is.
        mCalReq = "100102"
    End Sub

    Public Sub CalSpan(ByVal SpanVal As Single)
        ' Example: with mDecMult at 10, a span of 25.5 becomes 255 and is sent as "FF".
        mCalSpanWt = Hex(CInt(SpanVal * mDecMult))
        ' "100100" is CMD_EXECUTE with REG_WEIGHT_CALIBRATION. The thread turns it into a register
        ' write of mCalSpanWt and then queues the span command "100103".
        mCalReq = "100100"
    End Sub

    Public Sub SetDecimalPlaces(ByVal Num As Int32)
        Dim lngDiff As Long = 0

        mWriteReq = REG_DECIMAL_PLACES & ":" & Hex(Num)
        ' The multiplier is set here so that a following SetFullScale or CalSpan scales with the
        ' new number of places; the next weight reply then recomputes it from the digits returned.
        mDecMult = 10 ^ Num
        mdWaitStart = DateTime.Now()
        ' Busy-waits until the thread takes the request and clears mWriteReq, or until DateDiff
        ' counts five whole seconds. With no thread running, the loop always waits the full time.
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub

    Public Sub SetFullScale(ByVal FS As Single)
        Dim lngDiff As Long = 0

        ' With mDecMult at 100, a full scale of 50 is sent as 5000, hex 1388.
        mWriteReq = REG_FULLSCALE & ":" & Hex(CInt(FS * mDecMult))
        mdWaitStart = DateTime.Now()
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub

    Public Sub SetResolution(ByVal Res As Int32)
        Dim lngDiff As Long = 0

        mWriteReq = REG_RESOLUTION & ":" & Hex(Res)
        mdWaitStart = DateTime.Now()
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub

    Public Sub SetCableMode(ByVal Mode As Int32)
        Dim lngDiff As Long = 0

        mWriteReq = REG_CABLE_MODE & ":" & Hex(Mode)
        mdWaitStart = DateTime.Now()
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub

    Public Sub SetHiResMode(ByVal Mode As Int32)
        Dim lngDiff As Long = 0

        mWriteReq = REG_HIRES_MODE & ":" & Hex(Mode)
        mdWaitStart = DateTime.Now()
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub

    Public Sub SetUnits(ByVal Units As Int32)
        Dim lngDiff As Long = 0

        mWriteReq = REG_UNITS & ":" & Hex(Units)
        mdWaitStart = DateTime.Now()
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub
    Public Sub SaveSettings()
        Dim lngDiff As Long = 0

        ' The save request carries no value; the thread recognises this exact string and sends it
        ' with CMD_EXECUTE instead of CMD_WRITE_FINAL.
        mWriteReq = REG_SAVE_SETTINGS & ":"
        mdWaitStart = DateTime.Now()
        Do While mWriteReq <> "" And lngDiff < 5
            lngDiff = DateDiff(DateInterval.Second, mdWaitStart, DateTime.Now)
        Loop

    End Sub


    Private Sub InitializeCommPort()

        ' The thread must stop before the port is closed. The flag is therefore cleared first, and
        ' the old thread gets up to one second to leave its loop.
        mCommFlag = False

        If Not (mCommThrd Is Nothing) Then
            mCommThrd.Join(1000)
        End If
        mCommThrd = Nothing

        If Not objRS232 Is Nothing Then
            If objRS232.IsOpen Then
                objRS232.Close()
            End If
        End If

        objRS232 = Nothing


        Try
            ' Port numbers outside 1 to 98 leave objRS232 as Nothing, so no thread starts and the
            ' status stays as it was.
            If mCommPort > 0 And mCommPort < 99 Then

                objRS232 = New clsRS232

                objRS232.Open(mCommPort, mBaud, 8, clsRS232.DataParity.PARITY_NONE, clsRS232.DataStopBit.STOPBIT_1, 256)

            End If
            ' The thread starts only after a successful open. mCommFlag is set before Start so the
            ' loop does not exit on its first check.
            If Not objRS232 Is Nothing AndAlso objRS232.IsOpen Then

                mCommThrd = New System.Threading.Thread(AddressOf CommThread)
                mCommThrd.Priority = Threading.ThreadPriority.AboveNormal
                mCommFlag = True
                mCommThrd.Start()

            End If
        Catch e As Exception
            ' Open failures are shown in a message box instead of reaching the caller; the object
            ' is then left without a polling thread.
            MsgBox(e.ToString)
        End Try

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        Try
            If disposing Then
                'Free any other managed objects here.
            End If

            ' Follows the same shutdown order as InitializeCommPort: stop the loop, wait for it,
            ' then close the port. Exceptions during shutdown are ignored.
            mCommFlag = False

            If Not (mCommThrd Is Nothing) Then
                mCommThrd.Join(1000)
            End If
            mCommThrd = Nothing

            If Not (objRS232 Is Nothing) Then
                objRS232.Close()
                objRS232 = Nothing
            End If

        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' On each pass the thread sleeps 60 ms, sends at most one queued request, then advances intCmd
    ''' through a cycle. Outside menu mode, step 0 sends a status read, 2 parses it, 9 sends a
    ''' weight read, and 16 parses that and returns to 0. In menu mode, step 3 sends a raw display
    ''' read and step 5 parses it and returns to 0. The values in between are idle ticks that give
    ''' the reply time to arrive.
    ''' </summary>
    Private Sub CommThread()

        Dim bytBuff() As Byte
        Dim strOut As String
        Dim i As Integer
        Dim intCmd As Int32 = 0

        i = 0
        mRetries = 0
        If Not (objRS232 Is Nothing) Then
            ' Discards stale input so that the first reply parsed belongs to this thread's first
            ' request.
            objRS232.ClearInputBuffer()
        End If
        Do While mCommFlag

            'sleep for 60 milliseconds
            System.Threading.Thread.Sleep(60)

            If mCalReq <> KEY_NONE Then 'cal req

                If mCalReq = "100102" Then

                    strOut = AddressString(mScAddr, False) & mCalReq & ":" & vbCrLf
                    mCalReq = KEY_NONE

                ElseIf mCalReq = "100100" Then

                    ' First of two span steps: write the scaled weight to REG_WEIGHT_CALIBRATION,
                    ' then queue "100103" (CMD_EXECUTE with REG_CALIBRATE_SPAN). The calibration
                    ' branch keeps priority, so that command is sent on the next tick.
                    strOut = AddressString(mScAddr, False) & CMD_WRITE_FINAL & REG_WEIGHT_CALIBRATION & ":" & mCalSpanWt & vbCrLf
                    mCalReq = "100103"

                    intCmd = 10

                ElseIf mCalReq = "100103" Then

                    strOut = AddressString(mScAddr, False) & mCalReq & ":" & vbCrLf
                    mCalReq = KEY_NONE

                End If

                bytBuff = StrToBuff(strOut)

                If Not (objRS232 Is Nothing) Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = bytBuff
                    objRS232.Write()
                End If

                ' Setting 10 holds off polling. After the increments, the tick at 16 reads
                ' whatever reply is in the buffer and parses it as a weight response.
                intCmd = 10

            ElseIf mWriteReq <> "" Then  'write register request

                ' Save settings has no value and is sent with CMD_EXECUTE; every other write uses
                ' CMD_WRITE_FINAL.
                If mWriteReq = REG_SAVE_SETTINGS & ":" Then 'special case - requires execute command
                    strOut = AddressString(mScAddr, False) & CMD_EXECUTE & mWriteReq & vbCrLf
                Else
                    strOut = AddressString(mScAddr, False) & CMD_WRITE_FINAL & mWriteReq & vbCrLf
                End If

                bytBuff = StrToBuff(strOut)
                ' Clearing mWriteReq here is what releases the blocking Set methods.
                mWriteReq = ""

                If Not (objRS232 Is Nothing) Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = bytBuff
                    objRS232.Write()
                End If

                ' The dispatch below raises 8 to 9 in this same pass, so the next tick sends a
                ' weight read.
                intCmd = 8

            ElseIf mKeyReq <> KEY_NONE Then 'if we have a key press request

                strOut = AddressString(mScAddr, False) & CMD_WRITE_FINAL & REG_KEYBOARD & ":" & mKeyReq & vbCrLf
                bytBuff = StrToBuff(strOut)
                ' Cleared before the write, so a key queued after this point is sent on a later
                ' tick.
                mKeyReq = KEY_NONE
                If Not (objRS232 Is Nothing) Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = bytBuff
                    objRS232.Write()
                End If

                'in menu mode then we can send another keystroke right away
                'if not, we need to give the scale some time to change status so that we don't
                'create a menu key press before everything is ready
                If mStatus = "MenuMode" Then
                    intCmd = 3
                Else
                    intCmd = 8
                End If

            End If

            ' The status reply is left to arrive during the next idle tick and is read when intCmd
            ' reaches 2.
            If intCmd = 0 Then 'issue request for status

                strOut = AddressString(mScAddr, True) & CMD_READ_FINAL & REG_SYSTEM_STATUS & ":" & vbCrLf
                bytBuff = StrToBuff(strOut)
                If Not (objRS232 Is Nothing) Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = bytBuff
                    objRS232.Write()
                End If
                intCmd = 1

            ElseIf intCmd = 2 Then 'read status

                If Not (objRS232 Is Nothing) Then
                    objRS232.Bytes2Read = 256
                    objRS232.ReadUARTBuffer()
                    bytBuff = objRS232.ReceiveData
                    strOut = BuffToStr(bytBuff)
                    ' This parse decides menu mode, which in turn steers the branch taken at step
                    ' 3.
                    ParseStatusResponse(strOut)
                End If

                intCmd = 3

            ElseIf intCmd = 3 And mStatus = "MenuMode" Then

                strOut = AddressString(mScAddr, True) & CMD_READ_FINAL & REG_DISPLAY_RAW & ":" & vbCrLf
                bytBuff = StrToBuff(strOut)
                If Not (objRS232 Is Nothing) Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = bytBuff
                    objRS232.Write()
                End If
                intCmd = 4

            ElseIf intCmd = 5 And mStatus = "MenuMode" Then 'read raw display

                If Not (objRS232 Is Nothing) Then
                    objRS232.Bytes2Read = 256
                    objRS232.ReadUARTBuffer()
                    bytBuff = objRS232.ReceiveData
                    strOut = BuffToStr(bytBuff)
                    ParseRawDisplay(strOut)
                End If

                ' Returns straight to the status poll, so menu mode skips weight reads entirely.
                intCmd = 0

            ElseIf intCmd = 9 Then
                If mDispMode = DisplayMode.DM_Gross Then
                    strOut = AddressString(mScAddr, True) & CMD_READ_LITERAL & REG_WEIGH_GROSS & ":" & vbCrLf
                ElseIf mDispMode = DisplayMode.DM_Net Then
                    strOut = AddressString(mScAddr, True) & CMD_READ_LITERAL & REG_WEIGH_NET & ":" & vbCrLf
                Else
                    strOut = AddressString(mScAddr, True) & CMD_READ_LITERAL & REG_WEIGH_DISPLAY & ":" & vbCrLf
                End If
                bytBuff = StrToBuff(strOut)
                If Not (objRS232 Is Nothing) Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = bytBuff
                    objRS232.Write()
                End If
                intCmd = 10

            ElseIf intCmd >= 16 Then
                intCmd = 0
                If Not (objRS232 Is Nothing) Then
                    objRS232.Bytes2Read = 256
                    objRS232.ReadUARTBuffer()
                    bytBuff = objRS232.ReceiveData
                    strOut = BuffToStr(bytBuff)
                    ParseLiteralResponse(strOut)
                End If
            Else
                intCmd += 1
            End If

        Loop

    End Sub

    ''' <summary>
    ''' The first digit combines the Respond flag with whether the address is above 15: 0 or 1
    ''' without Respond, 2 or 3 with it. The second digit is the remaining 0 to 15 as one hex digit.
    ''' Example: address 20 with Respond True gives "3" and 20-16 = 4, so "34"; address 11 without
    ''' Respond gives "0B". Reads pass True; writes and keys pass False.
    ''' </summary>
    Private Function AddressString(ByVal Addr As Int32, ByVal Respond As Boolean) As String
        Dim intTmp As Int32
        Dim strAdr As String

        intTmp = Addr

        If Respond Then
            If intTmp > 15 Then
                strAdr = "3"
                intTmp = intTmp - 16
            Else
                strAdr = "2"
            End If
        Else
            If intTmp > 15 Then
                strAdr = "1"
                intTmp = intTmp - 16
            Else
                strAdr = "0"
            End If
        End If

        If intTmp > 9 Then
            strAdr = strAdr & Chr(intTmp + Asc("A") - 10)
        Else
            strAdr = strAdr & Chr(intTmp + Asc("0"))
        End If

        AddressString = strAdr

    End Function

    ''' <summary>
    ''' Produces one byte per character via Asc; for an empty string, the ReDim to -1 yields an
    ''' empty array.
    ''' </summary>
    Private Function StrToBuff(ByVal Str As String) As Byte()
        Dim bytOut() As Byte
        Dim i As Int32
        ReDim bytOut(Len(Str) - 1)
        For i = 1 To Len(Str)
            bytOut(i - 1) = Asc(Mid(Str, i, 1))
        Next
        Return bytOut
    End Function

    ''' <summary>
    ''' A Nothing buffer gives "", which the parsers treat as a bad response because it has no
    ''' colon.
    ''' </summary>
    Private Function BuffToStr(ByVal Arr() As Byte) As String
        Dim strOut As String = ""
        Dim i As Int32
        If Arr Is Nothing Then
            BuffToStr = ""
            Exit Function
        End If

        For i = 0 To UBound(Arr)
            strOut = strOut & Chr(Arr(i))
        Next i
        BuffToStr = strOut
    End Function

    ''' <summary>
    ''' Reads the weight and units from the text after the first colon. The weight is the leading
    ''' run of digits, '.', '-' and spaces, with the spaces dropped. The units are the characters
    ''' from the first other character up to the next space. Example: ":  -12.50 lb" gives weight
    ''' "-12.50" and units "lb"; its two decimal digits make mDecMult 100.
    ''' </summary>
    Private Sub ParseLiteralResponse(ByVal Resp As String)
        Dim pstr As String = Resp
        Dim strW As String = ""
        Dim strU As String = ""
        Dim cpos As Int32
        Dim ch As Byte

        cpos = InStr(pstr, ":")
        If cpos > 0 Then
            pstr = Right(pstr, Len(pstr) - cpos)

            For cpos = 1 To Len(pstr)
                ch = Asc(Mid(pstr, cpos, 1))
                If ch = 32 Or (ch >= 48 And ch < 58) Or ch = 46 Or ch = 45 Then
                    If ch <> 32 Then strW = strW & Chr(ch)
                Else
                    ' Keeps the remainder starting at the non-numeric character, so the units
                    ' begin there.
                    pstr = Right(pstr, (Len(pstr) - cpos) + 1)
                    Exit For
                End If
            Next

            For cpos = 1 To Len(pstr)
                If Mid(pstr, cpos, 1) = " " Then
                    Exit For
                Else
                    strU = strU & Mid(pstr, cpos, 1)
                End If
            Next

            If IsNumeric(strW) Then

                mWeight = CSng(strW)
                cpos = InStr(strW, ".")
                If cpos > 0 Then
                    cpos = Len(strW) - cpos
                    mDecMult = 10 ^ cpos
                Else
                    ' A weight with no decimal point is an integer reading, so the multiplier is
                    ' 1.
                    mDecMult = 1
                End If
                mUnits = strU
                ' A weight reply never pulls the status out of menu mode; only ParseStatusResponse
                ' does that.
                If mStatus <> "MenuMode" Then
                    mStatus = "Active"
                End If
                mRetries = 0
            Else
                BadResp()
            End If
        Else
            BadResp()
        End If
    End Sub

    ''' <summary>
    ''' Needs at least eight characters after the colon and a first character no higher than '7';
    ''' otherwise the reply counts as bad. The fifth character decides menu mode: 4-7 and C-F are
    ''' exactly the hex digits with the 4 bit set, so "6" gives MenuMode and "8" gives Active.
    ''' </summary>
    Private Sub ParseStatusResponse(ByVal Resp As String)
        Dim pstr As String = Resp
        Dim cpos As Int32
        Dim strByte As String

        cpos = InStr(pstr, ":")
        If cpos > 0 Then
            pstr = Right(pstr, Len(pstr) - cpos)
            If Len(pstr) < 8 Then
                BadResp()
            ElseIf Asc(Microsoft.VisualBasic.Left(pstr, 1)) > Asc("7") Then
                BadResp()
            Else
                strByte = Mid(pstr, 5, 1)
                If strByte = "4" Or strByte = "5" Or strByte = "6" Or strByte = "7" Or strByte = "C" Or strByte = "D" Or strByte = "E" Or strByte = "F" Then
                    mStatus = "MenuMode"
                Else
                    mStatus = "Active"
                End If
                mRetries = 0
            End If
        Else
            BadResp()
        End If
    End Sub

    Private Sub ParseRawDisplay(ByVal Resp As String)
        Dim pstr As String = Resp
        Dim cpos As Int32

        cpos = InStr(pstr, ":")
        If cpos > 0 Then
            pstr = Right(pstr, Len(pstr) - cpos)
            mRawDisp = RawDisplayToText(pstr)
            ' A valid raw display reply sets menu mode even before the next status poll.
            mStatus = "MenuMode"
            mRetries = 0
        Else
            BadResp()
        End If
    End Sub
    ''' <summary>
    ''' The sixth consecutive failure zeroes the weight and sets "CommError". The counter is then
    ''' pinned at 5, so each further failure keeps the error, and the first good reply clears it.
    ''' </summary>
    Private Sub BadResp()
        mRetries += 1
        If mRetries > 5 Then
            mWeight = 0
            mStatus = "CommError"
            mRetries = 5
        End If
    End Sub

    ''' <summary>
    ''' Padding to 16 keeps the Mid calls in range on short replies. Characters 3 to 14 hold six hex
    ''' pairs, one per display position, and characters 15 and 16 hold a unit code.
    ''' </summary>
    Private Function RawDisplayToText(ByVal Raw As String) As String
        Dim i As Int32
        Dim bytCh As Byte
        Dim chStr As String
        Dim rStr As String

        rStr = ""
        Raw = Raw.PadRight(16)

        For i = 1 To 6
            ' Pair i starts at position 2i+1, so the first two characters of the reply are
            ' skipped. A non-hex digit counts as 0, and the Byte cannot overflow because the
            ' largest value is 15*16+15 = 255.
            chStr = Mid(Raw, 1 + (i * 2), 1)
            If Asc(chStr) >= 48 And Asc(chStr) < 58 Then
                bytCh = (Asc(chStr) - 48) * 16
            ElseIf Asc(chStr) >= 65 And Asc(chStr) < 71 Then
                bytCh = (Asc(chStr) - 55) * 16
            Else
                bytCh = 0
            End If

            chStr = Mid(Raw, 2 + (i * 2), 1)

            If Asc(chStr) >= 48 And Asc(chStr) < 58 Then
                bytCh = bytCh + (Asc(chStr) - 48)
            ElseIf Asc(chStr) >= 65 And Asc(chStr) < 71 Then
                bytCh = bytCh + (Asc(chStr) - 55)
            End If

            ' The low seven bits index CharTbl, which is one-based, hence the +1; the high bit
            ' adds a decimal point after the character. Example: pair "B5" is 181, so table index
            ' 53+1 = 54 is used, followed by ".".
            rStr = rStr & Mid(CharTbl, (bytCh And &H7F) + 1, 1)

            If (bytCh And &H80) <> 0 Then
                rStr = rStr & "."
            End If

        Next

        ' On screens that are not purely numeric, digits are replaced by the matching letters so
        ' that menu words read correctly; numeric screens keep their digits.
        If Not IsNumberDisplay(rStr) Then
            rStr = Replace(rStr, "5", "S")
            rStr = Replace(rStr, "0", "O")
            rStr = Replace(rStr, "2", "Z")
        End If

        ' Only the four listed codes add a unit suffix; any other code adds nothing.
        chStr = Mid(Raw, 15, 2)

        If chStr = "39" Then
            rStr = rStr & " lb"
        ElseIf chStr = "0B" Then
            rStr = rStr & " T"
        ElseIf chStr = "A0" Then
            rStr = rStr & " g"
        ElseIf chStr = "A5" Then
            rStr = rStr & " Kg"
        End If

        ' When the display starts with "SERIAL", menu key 2 is queued automatically. MenuKey's
        ' status check passes because this code runs only from the menu-mode raw display step.
        If Microsoft.VisualBasic.Left(rStr, 6) = "SERIAL" Then
            MenuKey(2)
        End If

        RawDisplayToText = rStr

    End Function

    ''' <summary>
    ''' Returns True when the text holds only digits, spaces, '-', '.', '_' or 'P'; Nothing or an
    ''' empty string also counts as numeric.
    ''' </summary>
    Private Function IsNumberDisplay(ByVal Str As String) As Boolean
        Dim chCh As String
        Dim i As Int32
        IsNumberDisplay = True
        If Str Is Nothing Then
            IsNumberDisplay = True
            Exit Function
        Else
            For i = 1 To Len(Str)
                chCh = Mid(Str, i, 1)
                If chCh = " " Or chCh = "-" Or chCh = "." Or chCh = "_" Or chCh = "P" Then
                Else
                    If Asc(chCh) < 48 Or Asc(chCh) > 57 Then
                        IsNumberDisplay = False
                        Exit Function
                    End If
                End If
            Next
        End If
    End Function

End Class
