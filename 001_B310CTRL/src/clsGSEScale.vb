Option Explicit On

Imports System.Threading
Imports System.Math

''' <summary>
''' Talks to one addressed scale over a clsRS232 port and keeps its latest weight, units, status and
''' menu display text in fields that callers read through properties. The constructor and the
''' CommPort and BaudRate setters open the port and start a background thread; Dispose stops it.
''' Public calls never touch the port: they leave a key, calibration or register-write request in a
''' field, and on each 60 ms pass the thread sends at most one pending request (calibration first,
''' then writes, then keys) before stepping its polling state machine. That machine reads status,
''' reads the raw menu display while the scale is in menu mode, then reads weight, waiting a few
''' passes before reading each reply. Replies are parsed into the shared fields, and repeated bad
''' replies switch the status to "CommError".
''' </summary>
Public Class clsGSEScale
    Implements IDisposable

    Private mCommPort As Integer = 0           'Comm port to get serial data from
    Private mUnits As String                    'Units in which weight is displayed in
    Private mWeight As Single = 0               'Weight of container
    ''' <summary>
    ''' Power of ten that turns a value with decimals into the integer count sent in hex, set by
    ''' SetDecimalPlaces and by the number of decimals in each parsed weight reply.
    ''' </summary>
    Private mDecMult As Single = 1              'decimal places multipler
    ''' <summary>
    ''' Takes the values "InActive", "Active", "MenuMode" and "CommError"; MenuKey and the poll
    ''' states 3 and 5 act only while it is "MenuMode".
    ''' </summary>
    Private mStatus As String = "InActive"
    Private mBaud As Integer = 9600                                'Baud rate used to access serial port
    ''' <summary>
    ''' Kept in 0..31 by the ScaleAddress setter, though the constructor stores its argument
    ''' unchecked.
    ''' </summary>
    Private mScAddr As Integer = 0

    Private objRS232 As clsRS232                'RS232 Comm channel
    Private mCommThrd As Thread                 'Comm thread
    ''' <summary>
    ''' Cleared to make CommThread leave its loop at the end of the current pass; set only once a
    ''' port has opened.
    ''' </summary>
    Private mCommFlag As Boolean = False        'Indicates if Comm thread should be running
    ''' <summary>
    ''' Counts consecutive bad replies in BadResp and is reset by any well-formed reply.
    ''' </summary>
    Private mRetries As Integer = 0

    ''' <summary>
    ''' Each request field holds one pending request; a newer call replaces one the thread has not
    ''' yet sent, and the thread resets it after building the command.
    ''' </summary>
    Private mKeyReq As String                   'Key requested to be transmitted to scale
    Private mCalReq As String
    ''' <summary>
    ''' Holds "register:hexvalue", or just "0010:" for a save, and is emptied by the thread, which
    ''' is what the Set methods wait for.
    ''' </summary>
    Private mWriteReq As String                 'Write value to a register request
    Private mCalSpanWt As String                'Value used in a span cal request
    Private mDispMode As DisplayMode = DisplayMode.DM_Display  'What is currently fetching
    ''' <summary>
    ''' Text form of the six display characters plus units, built by RawDisplayToText.
    ''' </summary>
    Private mRawDisp As String = "000000000000"

    Private mdWaitStart As Date                 'start time used for writing delay

    Enum DisplayMode
        DM_Display
        DM_Gross
        DM_Net
    End Enum

    ''' <summary>
    ''' Function codes placed after the two address characters: reads use 05 or 11, register writes
    ''' 12 and execute-style commands 10.
    ''' </summary>
    Const CMD_READ_LITERAL As String = "05"
    Const CMD_READ_FINAL As String = "11"
    Const CMD_WRITE_FINAL As String = "12"

    'Registers
    Const REG_WEIGH_DISPLAY As String = "0024"
    Const REG_WEIGH_NET As String = "0027"
    Const REG_WEIGH_GROSS As String = "0026"
    Const REG_WEIGH_USER As String = "0025"
    Const REG_WEIGH_TARE As String = "0028"
    Const REG_KEYBOARD As String = "0008"
    Const REG_DISPLAY_RAW As String = "0009"

    'Commands (Values for the Keyboard register
    Const KEY_ZERO As String = "7201"
    Const KEY_RELEASE_ZERO As String = "8082"
    Const KEY_TARE As String = "7202"
    Const KEY_GROSS_NET As String = "7203"
    Const KEY_SETUP_SAFE As String = "7002"
    Const KEY_SETUP_FULL As String = "7001"
    ''' <summary>
    ''' Completed by MenuKey with one digit, so key 3 becomes "8003".
    ''' </summary>
    Const KEY_MENU As String = "800"
    Const KEY_NONE As String = "0000"

    Const CMD_EXECUTE As String = "10"

    Const REG_CALIBRATE_ZERO As String = "0102"
    Const REG_CALIBRATE_SPAN As String = "0103"
    Const REG_WEIGHT_CALIBRATION As String = "0100"

    'Calibration register
    Const REG_SYSTEM_STATUS As String = "0021"
    Const REG_FULLSCALE As String = "0121"
    Const REG_RESOLUTION As String = "0122"
    Const REG_DECIMAL_PLACES As String = "0128"
    Const REG_UNITS As String = "0129"
    Const REG_CABLE_MODE As String = "012A"
    Const REG_HIRES_MODE As String = "012B"

    Const REG_SAVE_SETTINGS As String = "0010"

    'Properties
    Property CommPort() As Integer
        Get
            CommPort = mCommPort
        End Get
        Set(ByVal Value As Integer)
            mCommPort = Value
            InitializeCommPort()
        End Set
    End Property

    Property BaudRate() As Integer
        Get
            BaudRate = mBaud
        End Get
        Set(ByVal Value As Integer)
            mBaud = Value
            InitializeCommPort()
        End Set
    End Property

    ReadOnly Property Units() As String
        Get
            Units = mUnits
        End Get
    End Property

    ReadOnly Property Weight() As Single
        Get
            Weight = mWeight
        End Get
    End Property

    ReadOnly Property Status() As String
        Get
            Status = mStatus
        End Get
    End Property

    ''' <summary>
    ''' Out-of-range values reset to 0 instead of being clamped: 40 and -1 both give 0.
    ''' </summary>
    Property ScaleAddress() As Integer
        Get
            ScaleAddress = mScAddr
        End Get
        Set(ByVal Value As Integer)
            mScAddr = Value
            If mScAddr < 0 Then mScAddr = 0
            If mScAddr > 31 Then mScAddr = 0
        End Set
    End Property

    Property DispMode() As DisplayMode
        Get
            Return mDispMode
        End Get
        Set(ByVal Value As DisplayMode)
            mDispMode = Value
        End Set
    End Property

    ReadOnly Property RawMenuDisplay() As String
        Get
            Return mRawDisp
        End Get
    End Property

    ''' <summary>
    ''' Lookup for display segment codes: RawDisplayToText indexes it with the low seven bits of
    ''' each byte plus one, so it must keep 128 characters in order.
    ''' </summary>
    Const CharTbl As String = " ^' I 17_      ],           U J '               I   K  NLC   GU0-              3R  ?NM  c  2O D       4      5Y9 F PH HATE  B6 8"


    'Constructor
    Public Sub New(ByVal Port As Integer, ByVal Baud As Integer, ByVal ScaleAddr As Integer)
        ' Fields are set before InitializeCommPort so the port opens with these values; both
        ' request fields start empty so the first pass only polls.
        mCommPort = Port
        mBaud = Baud
        mScAddr = ScaleAddr
        mKeyReq = KEY_NONE
        mCalReq = KEY_NONE
        InitializeCommPort()
    End Sub

    Public Sub Tare()
        mKeyReq = KEY_TARE
    End Sub

    Public Sub Zero()
        mKeyReq = KEY_ZERO
    End Sub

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
    ''' Only keys 2 to 6 and only in menu mode are queued; other calls are ignored silently.
    ''' </summary>
    Public Sub MenuKey(ByVal KeyNum As Integer)
        If KeyNum >= 2 And KeyNum <= 6 And mStatus = "MenuMode" Then mKeyReq = KEY_MENU & KeyNum
    End Sub

    Public Sub CalZero()
        ' The code matches the string CommThread tests, which sends it as an execute of register
        ' 0102.
        mCalReq = "100102"
    End Sub

    Public Sub CalSpan(ByVal SpanVal As Single)
        ' Converts the span weight to integer counts with the current decimal multiplier, e.g.
        ' 50.0 with mDecMult 10 gives 500, sent as "1F4".
        mCalSpanWt = Hex(CInt(SpanVal * mDecMult))
        ' Starts a two-step sequence in CommThread: write the span weight to register 0100, then
        ' execute register 0103.
        mCalReq = "100100"
    End Sub

    'Writing
    Public Sub SetDecimalPlaces(ByVal Num As Integer)
        Dim mlLoopCnt As Long = 0

        ' Hex of the place count, e.g. 2 gives "2".
        mWriteReq = REG_DECIMAL_PLACES & ":" & Hex(Num)
        ' Updated at once so later CalSpan and SetFullScale calls scale by the new count, e.g. 2
        ' places gives 100.
        mDecMult = 10 ^ Num
        mdWaitStart = Now
        ' Spins for up to about 10 seconds until the thread empties mWriteReq; the thread empties
        ' it just before transmitting, so returning means the request was taken, not that the
        ' scale accepted it, and without a running thread the request stays pending after the
        ' timeout.
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Public Sub SetFullScale(ByVal FS As Single)
        Dim mlLoopCnt As Long = 0

        ' Full scale is sent in counts, e.g. 1000.5 with mDecMult 100 gives 100050, written as
        ' "186D2".
        mWriteReq = REG_FULLSCALE & ":" & Hex(CInt(FS * mDecMult))
        mdWaitStart = Now
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Public Sub SetResolution(ByVal Res As Integer)
        Dim mlLoopCnt As Long = 0

        mWriteReq = REG_RESOLUTION & ":" & Hex(Res)
        mdWaitStart = Now
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Public Sub SetCableMode(ByVal Mode As Integer)
        Dim mlLoopCnt As Long = 0

        mWriteReq = REG_CABLE_MODE & ":" & Hex(Mode)
        mdWaitStart = Now
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Public Sub SetHiResMode(ByVal Mode As Integer)
        Dim mlLoopCnt As Long = 0

        mWriteReq = REG_HIRES_MODE & ":" & Hex(Mode)
        mdWaitStart = Now
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Public Sub SetUnits(ByVal Units As Integer)
        Dim mlLoopCnt As Long = 0

        mWriteReq = REG_UNITS & ":" & Hex(Units)
        mdWaitStart = Now
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Public Sub SaveSettings()
        Dim mlLoopCnt As Long = 0

        ' No value follows the colon; CommThread recognises this exact string and sends it with
        ' the execute code instead of the write code.
        mWriteReq = REG_SAVE_SETTINGS & ":"
        mdWaitStart = Now
        Do While mWriteReq <> "" And mlLoopCnt < 10
            mlLoopCnt = DateDiff(DateInterval.Second, mdWaitStart, Now)
        Loop
    End Sub

    Private Sub InitializeCommPort()
        Dim i As Integer = 0

        ' Stops any running thread first so two threads never share the port: the flag ends its
        ' loop and Join waits up to one second.
        mCommFlag = False
        If (Not mCommThrd Is Nothing) Then
            mCommThrd.Join(1000)
        End If
        mCommThrd = Nothing

        If (Not objRS232 Is Nothing AndAlso objRS232.IsOpen) Then
            objRS232.Close()
        End If
        objRS232 = Nothing

        Try
            ' Tries up to five times, one second apart, and stops as soon as a thread has started;
            ' after the fifth failure the user gets a message box.
            Do While i < 5 And Not mCommFlag
                'Open com port
                If mCommPort > 0 And mCommPort < 99 Then                 'Valid comm port
                    objRS232 = New clsRS232
                    objRS232.Open(mCommPort, mBaud, 8, clsRS232.DataParity.PARITY_NONE, clsRS232.DataStopBit.STOPBIT_1, 256)
                End If

                If objRS232 IsNot Nothing AndAlso objRS232.IsOpen Then
                    'Start thread             
                    mCommThrd = New Thread(AddressOf CommThread)
                    mCommThrd.Priority = ThreadPriority.AboveNormal
                    mCommFlag = True
                    mCommThrd.Start()
                Else
                    Thread.Sleep(1000)
                    i += 1
                    If i >= 5 Then MsgBox("failed to Open scale comm port.")
                End If
            Loop
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then

            End If

            ' Add your own clean-up code
            mCommFlag = False                               'Thread will close itself
            ' The thread checks mCommFlag only once per pass, so waiting up to a second before
            ' closing the port lets a pass in progress finish with it.
            If (Not mCommThrd Is Nothing) Then
                mCommThrd.Join(1000)
            End If
            mCommThrd = Nothing
            If (Not objRS232 Is Nothing) Then               'At this point mCommFlag = FALSE
                objRS232.Close()                            'so thread is closle to stopping
                objRS232 = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CommThread()
        Dim Cmd As String
        Dim TxBuff() As Byte
        Dim MenuSubState As Integer = 0
        Dim State As Integer = 0

        ' Clears stale input so the first reply read is not mixed with old bytes.
        mRetries = 0
        If Not objRS232 Is Nothing Then objRS232.ClearInputBuffer()
        Do While mCommFlag
            Thread.Sleep(60)
            If mCalReq <> KEY_NONE Then             'Cal keys pending
                If mCalReq = "100102" Then                               'Zero cal
                    Cmd = AddressString(mScAddr, 0) & mCalReq & ":" & vbCrLf
                    mCalReq = KEY_NONE
                ElseIf mCalReq = "100100" Then                           'Full scale cal
                    ' First calibration step writes the span counts to register 0100 and leaves
                    ' the execute of 0103 for the next pass.
                    Cmd = AddressString(mScAddr, 0) & "120100" & ":" & mCalSpanWt & vbCrLf
                    mCalReq = "100103"
                    State = 10
                ElseIf mCalReq = "100103" Then
                    Cmd = AddressString(mScAddr, 0) & mCalReq & ":" & vbCrLf
                    mCalReq = KEY_NONE
                End If
                TxBuff = StrToBuff(Cmd)
                If Not objRS232 Is Nothing Then
                    ' Each transmit clears the input buffer first, so any reply not yet read is
                    ' dropped; the state machine then waits a number of passes before reading.
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = TxBuff
                    objRS232.Write()
                End If
                ' Every calibration step jumps to state 10, so about six passes later the reply is
                ' read at state 16 and parsed as a weight reply.
                State = 10
            ElseIf mWriteReq <> "" Then
                If mWriteReq = "0010:" Then                             'Save settings special case
                    Cmd = AddressString(mScAddr, 0) & CMD_EXECUTE & mWriteReq & vbCrLf
                Else                                                       'Normal register write
                    Cmd = AddressString(mScAddr, 0) & CMD_WRITE_FINAL & mWriteReq & vbCrLf
                End If
                TxBuff = StrToBuff(Cmd)
                mWriteReq = ""
                If Not objRS232 Is Nothing Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = TxBuff
                    objRS232.Write()
                End If
                ' State 8 is raised to 9 in this same pass, so the next pass fetches weight.
                State = 8
            ElseIf mKeyReq <> KEY_NONE Then        'Weigh keyboard requested
                Cmd = AddressString(mScAddr, 0) & CMD_WRITE_FINAL & REG_KEYBOARD & ":" & mKeyReq & vbCrLf
                TxBuff = StrToBuff(Cmd)
                mKeyReq = KEY_NONE
                If Not objRS232 Is Nothing Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = TxBuff
                    objRS232.Write()
                End If
                If mStatus = "MenuMode" Then
                    ' In menu mode state 3 sends a raw display read in this same pass, so the new
                    ' menu text is read back soon after the key.
                    State = 3
                Else
                    State = 8       'If not in menu wait for readback command to settle
                    'Response to keystroke is to float back from menu to active
                End If
            End If


            ' Poll cycle: 0 sends the status read, 1 waits, 2 parses it, 3 to 5 read the raw
            ' display in menu mode, 9 sends the weight read, 10 to 15 wait and 16 parses it;
            ' without menu mode states 3 to 8 just count up.
            If State = 0 Then                       'Status fetch
                Cmd = AddressString(mScAddr, 1) & CMD_READ_FINAL & REG_SYSTEM_STATUS & ":" & vbCrLf
                TxBuff = StrToBuff(Cmd)
                If Not objRS232 Is Nothing Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = TxBuff
                    objRS232.Write()
                End If
                ' At 60 ms per pass the status reply is read two passes, about 120 ms, later.
                State = 1

            ElseIf State = 2 Then                   'Response read/interpret state of status
                If Not objRS232 Is Nothing Then
                    objRS232.Bytes2Read = 256
                    objRS232.ReadUARTBuffer()
                    TxBuff = objRS232.ReceiveData
                    Cmd = BuffToStr(TxBuff)
                    ParseStatusResponse(Cmd)
                End If      'Parse reply string
                State = 3

            ElseIf State = 3 And mStatus = "MenuMode" Then             'Read raw display
                Cmd = AddressString(mScAddr, 1) & CMD_READ_FINAL & REG_DISPLAY_RAW & ":" & vbCrLf
                TxBuff = StrToBuff(Cmd)
                If Not objRS232 Is Nothing Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = TxBuff
                    objRS232.Write()
                End If  'Transmit to scale
                State = 4

            ElseIf State = 5 And mStatus = "MenuMode" Then
                If Not objRS232 Is Nothing Then
                    objRS232.Bytes2Read = 256
                    objRS232.ReadUARTBuffer()
                    TxBuff = objRS232.ReceiveData
                    Cmd = BuffToStr(TxBuff)
                    ParseRawDisplay(Cmd)
                End If
                ' In menu mode the weight fetch is skipped and the cycle restarts at the status
                ' read.
                State = 0

            ElseIf State = 9 Then                       'Fetch weight
                ' The register read follows DispMode, which callers set; DM_Display reads register
                ' 0024.
                If mDispMode = DisplayMode.DM_Gross Then
                    Cmd = AddressString(mScAddr, 1) & CMD_READ_LITERAL & REG_WEIGH_GROSS & ":" & vbCrLf
                ElseIf mDispMode = DisplayMode.DM_Net Then
                    Cmd = AddressString(mScAddr, 1) & CMD_READ_LITERAL & REG_WEIGH_NET & ":" & vbCrLf
                Else
                    Cmd = AddressString(mScAddr, 1) & CMD_READ_LITERAL & REG_WEIGH_DISPLAY & ":" & vbCrLf
                End If

                TxBuff = StrToBuff(Cmd)
                If Not objRS232 Is Nothing Then
                    objRS232.ClearInputBuffer()
                    objRS232.TransmitData = TxBuff
                    objRS232.Write()
                End If
                ' The weight reply is read six passes, about 360 ms, after this send.
                State = 10

            ElseIf State >= 16 Then                 'Response read interpret weight
                ' Reset before parsing, so the cycle restarts even when the reply is bad.
                State = 0
                If Not objRS232 Is Nothing Then
                    objRS232.Bytes2Read = 256
                    objRS232.ReadUARTBuffer()
                    TxBuff = objRS232.ReceiveData
                    Cmd = BuffToStr(TxBuff)
                    ParseLiteralResponse(Cmd)
                End If      'Request line 1 string
            Else
                State += 1
            End If

        Loop   'end loop
    End Sub

    ''' <summary>
    ''' Builds the two leading characters: the first is 0 or 1 for commands and 2 or 3 when a reply
    ''' is requested, the upper value meaning the address is above 15; callers pass 0 or 1, which
    ''' convert to False and True. Examples: address 20 with reply gives "34", address 12 without
    ''' gives "0C".
    ''' </summary>
    Private Function AddressString(ByVal Addr As Integer, ByVal Respond As Boolean) As String
        Dim Res As String, iAddr As Integer

        iAddr = Addr
        If Respond Then
            If iAddr > 15 Then
                Res = "3"
                iAddr = iAddr - 16
            Else
                Res = "2"
            End If
        Else
            If iAddr > 15 Then
                Res = "1"
                iAddr = iAddr - 16
            Else
                Res = "0"
            End If
        End If
        If iAddr > 9 Then
            ' Addresses 10 to 15 map to the hex letters "A" to "F" (code plus 55).
            Res = Res & Chr(iAddr + 55)
        Else
            Res = Res & Chr(iAddr + 48)
        End If
        Return Res
    End Function

    Private Function StrToBuff(ByVal Str As String) As Byte()
        Dim i As Integer, ByteArr() As Byte

        ' An empty string gives an empty array, since the upper bound is -1.
        ReDim ByteArr(Len(Str) - 1)
        For i = 1 To Len(Str)
            ByteArr(i - 1) = Asc(Mid(Str, i, 1))
        Next i
        Return ByteArr
    End Function

    ''' <summary>
    ''' Returns an empty string when the channel delivered no array.
    ''' </summary>
    Private Function BuffToStr(ByVal Arr() As Byte) As String
        Dim Res As String = ""
        Dim i As Integer

        If Arr Is Nothing Then
            Return ""
        End If

        For i = 0 To UBound(Arr)
            Res = Res & Chr(Arr(i))
        Next i
        Return Res
    End Function

    ''' <summary>
    ''' Splits a reply such as "..: -12.5 lb" at its first colon: spaces, digits, "." and "-" build
    ''' the weight text with spaces dropped, and text from the first other character up to the next
    ''' space becomes the units.
    ''' </summary>
    Private Sub ParseLiteralResponse(ByVal Resp As String)
        Dim iPos As Integer, NumericPortion As String, iChr As Byte
        Dim Str As String, TempWt As String
        Dim StrPos As Integer

        Str = Resp

        TempWt = ""
        NumericPortion = ""
        iPos = InStr(Str, ":")

        If iPos <= 0 Then
            BadResp()
            Exit Sub
        End If
        ' Keeps only what follows the first colon; a reply with no colon counts as bad.
        Str = Right(Str, Len(Str) - iPos)
        For StrPos = 1 To Len(Str)
            iChr = Asc(Mid(Str, StrPos, 1))


            If iChr = &H20 Or (iChr >= 48 And iChr < 58) Or iChr = 46 Or iChr = 45 Then
                If iChr <> &H20 Then
                    TempWt = TempWt & Chr(iChr)
                End If
            Else
                ' Cuts Str down to start at the first non-numeric character so the second loop
                ' reads the units from there.
                Str = Right(Str, Len(Str) - StrPos + 1)
                Exit For
            End If
        Next

        For StrPos = 1 To Len(Str)
            If Mid(Str, StrPos, 1) = " " Then
                Exit For
            End If
            NumericPortion = NumericPortion & Mid(Str, StrPos, 1)
        Next

        ' An empty or malformed weight text, such as a lone "-", is counted as a bad reply and
        ' leaves the last weight unchanged.
        If IsNumeric(TempWt) Then
            mWeight = CSng(TempWt)          'Full weight of line 1
            iPos = InStr(TempWt, ".")
            If iPos > 0 Then
                ' Counts the digits after the point, e.g. "12.34" gives 5 minus 3, so 2 decimals
                ' and mDecMult 100.
                iPos = Len(TempWt) - iPos
                mDecMult = 10 ^ iPos

            Else
                mDecMult = 1
            End If
            mUnits = NumericPortion
            ' A weight reply never takes the status out of menu mode; only a status reply does
            ' that.
            If mStatus <> "MenuMode" Then
                mStatus = "Active"
            End If
            mRetries = 0
        Else
            BadResp()
        End If
    End Sub

    ''' <summary>
    ''' Needs at least eight characters after the colon, and the first may be no higher than "7"
    ''' (code 55); the fifth is a hex digit whose value-4 bit marks menu mode, which is exactly 4 to
    ''' 7 and C to F.
    ''' </summary>
    Private Sub ParseStatusResponse(ByVal Resp As String)
        Dim Stat As String, iPos As Integer
        Dim Str As String
        Str = Resp
        iPos = InStr(Str, ":")
        If iPos <= 0 Then
            BadResp()
        Else
            Str = Right(Str, Len(Str) - iPos)
            If Len(Str) < 8 Then
                BadResp()
            ElseIf Asc(Left(Str, 1)) > 55 Then
                BadResp()
            Else
                Stat = Mid(Str, 5, 1)
                If Stat = "4" Or Stat = "5" Or Stat = "6" Or Stat = "7" Or Stat = "C" Or Stat = "D" Or Stat = "E" Or Stat = "F" Then
                    mStatus = "MenuMode"
                Else                                'No error bits   10xx
                    mStatus = "Active"
                End If
                mRetries = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only called from poll state 5, which runs in menu mode, so setting "MenuMode" here keeps the
    ''' mode rather than entering it.
    ''' </summary>
    Private Sub ParseRawDisplay(ByVal Resp As String)
        Dim iPos As Integer
        Dim Str As String
        Str = Resp
        iPos = InStr(Str, ":")
        If iPos <= 0 Then
            BadResp()
        Else
            Str = Right(Str, Len(Str) - iPos)
            mRawDisp = RawDisplayToText(Str)
            mStatus = "MenuMode"
            mRetries = 0
        End If
    End Sub

    ''' <summary>
    ''' The sixth consecutive bad reply zeroes the weight and sets "CommError"; pinning the count at
    ''' 5 keeps later bad replies in that state until any good reply resets it.
    ''' </summary>
    Private Sub BadResp()
        mRetries = mRetries + 1
        If mRetries > 5 Then
            mWeight = 0
            mStatus = "CommError"
            mRetries = 5
        End If
    End Sub

    ''' <summary>
    ''' Skips the first two characters, decodes six hex pairs at positions 3 to 14 into display
    ''' bytes, then reads the units code at positions 15 to 16; lowercase hex digits decode as zero.
    ''' </summary>
    Private Function RawDisplayToText(ByVal Raw As String) As String
        Dim i As Integer, iChr As Byte
        Dim Res As String, Str As String
        Dim BitField As Boolean
        Res = ""
        Raw = Raw.PadRight(16)
        For i = 1 To 6
            Str = Mid(Raw, 1 + i * 2, 1)

            If Asc(Str) >= 48 And Asc(Str) < 58 Then
                iChr = (Asc(Str) - 48) * 16     'Odd byte high nibble
            ElseIf Asc(Str) >= 65 And Asc(Str) < 71 Then
                iChr = (Asc(Str) - 55) * 16
            Else
                iChr = 0
            End If

            Str = Mid(Raw, 2 + i * 2, 1)
            If Asc(Str) >= 48 And Asc(Str) < 58 Then
                iChr = iChr + (Asc(Str) - 48)     'Even byte low nibble
            ElseIf Asc(Str) >= 65 And Asc(Str) < 71 Then
                iChr = iChr + (Asc(Str) - 55)       'odd byte high nibble
            End If

            ' The byte "E5" is 229: its low seven bits are 101, giving table character 102, and
            ' its set top bit adds a "." after it.
            Res = Res & Mid(CharTbl, (iChr And &H7F) + 1, 1)
            BitField = ((iChr And &H80) <> 0)
            If BitField Then Res = Res & "."
        Next

        ' On text displays, digits that look like letters are rewritten, so "5" reads as "S", "0"
        ' as "O" and "2" as "Z".
        If Not (IsNumberDisplay(Res)) Then
            Res = Replace(Res, "5", "S")
            Res = Replace(Res, "0", "O")
            Res = Replace(Res, "2", "Z")
        End If
        ' Unrecognised units codes add no suffix.
        Str = Mid(Raw, 15, 2)
        If Str = "39" Then
            Res = Res & " lb"
        ElseIf Str = "0B" Then
            Res = Res & " T"
        ElseIf Str = "A0" Then
            Res = Res & " g"
        ElseIf Str = "A5" Then
            Res = Res & " Kg"
        End If

        ' A display starting with "SERIAL" queues menu key 2 automatically, and MenuKey accepts it
        ' only in menu mode.
        If Left(Res, 6) = "SERIAL" Then MenuKey(2)
        Return Res
    End Function

    ''' <summary>
    ''' Counts a string as numeric when every character is a digit, space, "-", ".", "_" or "P";
    ''' Nothing and empty strings count as numeric.
    ''' </summary>
    Private Function IsNumberDisplay(ByVal Str As String) As Boolean
        Dim Tmp As String
        Dim i As Integer
        Dim Res As Boolean

        Res = True
        If Str Is Nothing Then Return True
        For i = 1 To Len(Str)
            Tmp = Mid(Str, i, 1)
            If Not (Tmp = " " Or Tmp = "-" Or Tmp = "." Or Tmp = "_" Or Tmp = "P") Then
                If Asc(Tmp) < 48 Or Asc(Tmp) > 57 Then
                    Res = False
                    Exit For
                End If
            End If
        Next

        Return Res
    End Function

End Class
