Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' The serial control bus to up to four B310 controller units (Controllers(0..3)). A background
''' thread finds the units, sends what the library sets on them and polls their loops.
'''
''' Wire format: Modbus RTU on COM[CommPort] (38400 baud, 8 data bits, no parity, 1 stop bit),
''' CRC16 as clsB310ModbusSlv computes it (low byte first). Slave address = unit number + 1. A
''' unit that does not answer within CommReadDelay ms (200) is absent and keeps UnitType -1.
''' Function codes 3 (read holding registers, at most 125), 6 (write one) and 16 (write several).
''' Each unit has 16640 holding registers; Singles take two, high word first.
'''   0 UnitType (0 BF310, 1 BF415, 2 BF510, 3 CGBLU), 1 number of loops, 2 firmware version * 100
'''     (these three are the unit's own); 16..22 unit settings (clsB310Controller).
'''   Module table at 128 + M * 8 for the board modules M 0..15 (the unit's own): +0 1 while the
'''     module answers the unit, else 0; +1..+7 its name, ASCII, two characters a register, high
'''     byte first, padded with 0 (no name: no module at M).
'''   Loop L block at 256 + L * 64: +0 CurrValue (unit's), +2 SetPoint, +4 OutPercent (unit's; the
'''     bus writes it in manual mode), +6 ControlMode, +7 LoopType, +8..+47 tuning, limits and
'''     calibration Singles, +48..+63 device assignments, types, action, cascade, flags, PWM,
'''     pump and shutdown settings (clsB310Loop).
'''   Module M block at 4352 + M * 128: per device D (0..31) at +D * 4 override flag, period, on-time (ms).
''' Each pass the thread probes absent units (at start and when ScanFlag is set), sends the queued
''' writes, reads registers 0..7 of every loop of each unit found, and every ControlThreadRate ms
''' reads each found unit's module table (clsB310HdwModule counts the reads) and runs each
''' controller's ControlPass.
''' </summary>
Public Class clsB310ControlBus
    Implements IDisposable

    Friend Const LOOP_BASE As Integer = 256
    Friend Const LOOP_SIZE As Integer = 64
    Friend Const MODULE_BASE As Integer = 4352
    Friend Const MODULE_SIZE As Integer = 128
    Private Const POLL_REGS As Integer = 8
    Private Const MODULE_TABLE As Integer = 128
    Private Const MODULE_TABLE_SIZE As Integer = 8
    Private Const NUM_BOARD_MODULES As Integer = 16

    Private Class PendingWrite
        Public Unit As Integer
        Public Addr As Integer
        Public Regs() As Integer
        Public Owner As clsB310Loop
    End Class

    Private moRS232 As clsRS232
    Private miCommPort As Integer
    Private miBaudRate As Integer
    Private maCtrlrs(3) As clsB310Controller
    Private moCRC As New clsB310ModbusSlv(Nothing)
    Private mWrites As New ConcurrentQueue(Of PendingWrite)
    Private mThread As Thread
    Private mbStop As Boolean
    Private mbScan As Boolean = True
    Private msVersion As String = ""

    Public Property PauseBusCommThread As Boolean
    Public Property CommThreadStatus As Boolean
    ''' <summary>
    ''' Pause in ms between bus passes.
    ''' </summary>
    Public Property CtrlBusRefreshTime As Integer = 100
    ''' <summary>
    ''' Period in ms of each controller's ControlPass.
    ''' </summary>
    Public Property ControlThreadRate As Integer = 1000
    ''' <summary>
    ''' How long (ms) to wait for a unit's reply.
    ''' </summary>
    Public Property CommReadDelay As Integer = 200
    Public Property SerialDevMgr As clsRS232PortMgr

    Public Sub New(ByVal CommPort As Integer, ByVal BaudRate As Integer)
        Dim i As Integer
        miCommPort = CommPort
        miBaudRate = BaudRate
        SerialDevMgr = New clsRS232PortMgr
        For i = 0 To 3
            maCtrlrs(i) = New clsB310Controller(Me, i)
        Next
        moRS232 = New clsRS232
        moRS232.Open(miCommPort, miBaudRate, 8, clsRS232.DataParity.PARITY_NONE, clsRS232.DataStopBit.STOPBIT_1, 512)
        mThread = New Thread(AddressOf BusThread)
        mThread.IsBackground = True
        mThread.Start()
    End Sub

    Public ReadOnly Property Controllers(ByVal Index As Integer) As clsB310Controller
        Get
            Return maCtrlrs(Index)
        End Get
    End Property

    ''' <summary>
    ''' Set to have the units that have not answered yet probed again on the next pass.
    ''' </summary>
    Public Property ScanFlag() As Boolean
        Get
            Return mbScan
        End Get
        Set(ByVal Value As Boolean)
            mbScan = Value
        End Set
    End Property

    ''' <summary>
    ''' "Inactive" while no unit has answered, "Active" once one has.
    ''' </summary>
    Public ReadOnly Property Status() As String
        Get
            Dim i As Integer
            For i = 0 To 3
                If maCtrlrs(i).UnitType <> -1 Then Return "Active"
            Next
            Return "Inactive"
        End Get
    End Property

    ''' <summary>
    ''' Firmware version of the first unit found, as text ("1.20").
    ''' </summary>
    Public ReadOnly Property Version() As String
        Get
            Return msVersion
        End Get
    End Property

    ''' <summary>
    ''' Queues registers to be written to a unit; Owner (a loop, or Nothing) is told when they
    ''' have gone out.
    ''' </summary>
    Friend Sub QueueWrite(ByVal Unit As Integer, ByVal Addr As Integer, ByVal Regs() As Integer, ByVal Owner As clsB310Loop)
        mWrites.Enqueue(New PendingWrite With {.Unit = Unit, .Addr = Addr, .Regs = Regs, .Owner = Owner})
    End Sub

    Friend Shared Function RegsToSingle(ByVal Regs() As Integer, ByVal Index As Integer) As Single
        Dim b(3) As Byte
        b(3) = CByte(Regs(Index) \ 256)
        b(2) = CByte(Regs(Index) And 255)
        b(1) = CByte(Regs(Index + 1) \ 256)
        b(0) = CByte(Regs(Index + 1) And 255)
        Return BitConverter.ToSingle(b, 0)
    End Function

    Private Sub BusThread()
        Dim u, l As Integer
        Dim regs() As Integer
        Dim swControl As Stopwatch = Stopwatch.StartNew()
        Dim lNextPass As Long = ControlThreadRate
        CommThreadStatus = True
        Do While Not mbStop
            Try
                If PauseBusCommThread Then
                    CommThreadStatus = False
                    Thread.Sleep(100)
                    Continue Do
                End If
                CommThreadStatus = True
                If mbScan Then
                    mbScan = False
                    For u = 0 To 3
                        If maCtrlrs(u).UnitType = -1 Then ProbeUnit(u)
                    Next
                End If
                SendWrites()
                For u = 0 To 3
                    If maCtrlrs(u).UnitType <> -1 Then
                        For l = 0 To clsB310Controller.NUM_LOOPS - 1
                            regs = ReadRegisters(u, LOOP_BASE + l * LOOP_SIZE, POLL_REGS)
                            If regs IsNot Nothing Then maCtrlrs(u).Loops(l).UpdateFromPoll(regs)
                            If Not mWrites.IsEmpty Then SendWrites()
                        Next
                    End If
                Next
                If swControl.ElapsedMilliseconds >= lNextPass Then
                    lNextPass = swControl.ElapsedMilliseconds + ControlThreadRate
                    For u = 0 To 3
                        If maCtrlrs(u).UnitType <> -1 Then PollModules(u)
                    Next
                    For u = 0 To 3
                        maCtrlrs(u).ControlPass(Math.Max(1, ControlThreadRate \ 1000))
                    Next
                End If
                Thread.Sleep(CtrlBusRefreshTime)
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString)
                Thread.Sleep(1000)
            End Try
        Loop
        CommThreadStatus = False
    End Sub

    ''' <summary>
    ''' Asks a unit for its type; when it answers it becomes active, and the settings made on it
    ''' before it was found are sent.
    ''' </summary>
    Private Sub ProbeUnit(ByVal Unit As Integer)
        Dim regs() As Integer = ReadRegisters(Unit, 0, 3)
        If regs Is Nothing Then Exit Sub
        Dim oCtrlr As clsB310Controller = maCtrlrs(Unit)
        If msVersion = "" Then msVersion = Format(regs(2) / 100.0, "0.00")
        oCtrlr.UnitType = regs(0)
        oCtrlr.Active = True
        If oCtrlr.HasUnsentSettings Then oCtrlr.SendAllSettings()
        For l As Integer = 0 To clsB310Controller.NUM_LOOPS - 1
            With oCtrlr.Loops(l)
                If .HasUnsentSettings Then QueueWrite(Unit, LOOP_BASE + l * LOOP_SIZE + 2, .GetSettingsBlock(), Nothing)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Reads the unit's module table, eight modules a request, and hands each module its entry
    ''' (Nothing when the unit did not answer).
    ''' </summary>
    Private Sub PollModules(ByVal Unit As Integer)
        Dim regs() As Integer
        Dim m As Integer
        For iFirst As Integer = 0 To NUM_BOARD_MODULES - 1 Step 8
            regs = ReadRegisters(Unit, MODULE_TABLE + iFirst * MODULE_TABLE_SIZE, 8 * MODULE_TABLE_SIZE)
            For m = iFirst To iFirst + 7
                maCtrlrs(Unit).HdwModules(m).UpdateFromPoll(regs, (m - iFirst) * MODULE_TABLE_SIZE)
            Next
        Next
    End Sub

    Private Sub SendWrites()
        Dim w As PendingWrite = Nothing
        Dim abReq() As Byte
        Dim i As Integer
        Do While mWrites.TryDequeue(w)
            Try
                If w.Regs.Length = 1 Then
                    abReq = New Byte() {CByte(w.Unit + 1), 6, CByte(w.Addr \ 256), CByte(w.Addr And 255), CByte(w.Regs(0) \ 256), CByte(w.Regs(0) And 255)}
                Else
                    ReDim abReq(6 + w.Regs.Length * 2)
                    abReq(0) = CByte(w.Unit + 1)
                    abReq(1) = 16
                    abReq(2) = CByte(w.Addr \ 256)
                    abReq(3) = CByte(w.Addr And 255)
                    abReq(4) = CByte(w.Regs.Length \ 256)
                    abReq(5) = CByte(w.Regs.Length And 255)
                    abReq(6) = CByte(w.Regs.Length * 2)
                    For i = 0 To w.Regs.Length - 1
                        abReq(7 + i * 2) = CByte((w.Regs(i) \ 256) And 255)
                        abReq(8 + i * 2) = CByte(w.Regs(i) And 255)
                    Next
                End If
                Transact(abReq)
            Finally
                If w.Owner IsNot Nothing Then w.Owner.WriteDone()
            End Try
        Loop
    End Sub

    Private Function ReadRegisters(ByVal Unit As Integer, ByVal Addr As Integer, ByVal Count As Integer) As Integer()
        Dim abResp() As Byte = Transact(New Byte() {CByte(Unit + 1), 3, CByte(Addr \ 256), CByte(Addr And 255), 0, CByte(Count)})
        If abResp Is Nothing OrElse abResp(2) <> Count * 2 Then Return Nothing
        Dim regs(Count - 1) As Integer
        For i As Integer = 0 To Count - 1
            regs(i) = abResp(3 + i * 2) * 256 + abResp(4 + i * 2)
        Next
        Return regs
    End Function

    ''' <summary>
    ''' Sends one request (CRC added here) and returns the unit's reply without its CRC, or
    ''' Nothing on a timeout, a bad CRC, a wrong address or an exception reply.
    ''' </summary>
    Private Function Transact(ByVal Request() As Byte) As Byte()
        Dim abFrame(Request.Length + 1) As Byte
        Dim abCRC(1) As Byte
        Dim abHead() As Byte
        Dim abRest() As Byte
        Dim iRest As Integer
        If Not moRS232.IsOpen Then
            moRS232.Open()
            If Not moRS232.IsOpen Then
                Thread.Sleep(CommReadDelay)
                Return Nothing
            End If
        End If
        Array.Copy(Request, abFrame, Request.Length)
        moCRC.CalcCRC16(Request, Request.Length, abCRC)
        abFrame(Request.Length) = abCRC(0)
        abFrame(Request.Length + 1) = abCRC(1)
        moRS232.ClearInputBuffer()
        moRS232.TransmitData = abFrame
        moRS232.Write()
        moRS232.CommRcvFlag = False
        moRS232.CommTimeoutFlag = False
        moRS232.CommErrorFlag = False
        moRS232.Timeout = CommReadDelay
        moRS232.Bytes2Read = 3
        moRS232.Read()
        If Not moRS232.CommRcvFlag Then Return Nothing
        abHead = moRS232.ReceiveData
        If (abHead(1) And &H80) <> 0 Then
            iRest = 2
        ElseIf abHead(1) = 3 Then
            iRest = abHead(2) + 2
        Else
            iRest = 5
        End If
        moRS232.CommRcvFlag = False
        moRS232.Bytes2Read = iRest
        moRS232.Read()
        If Not moRS232.CommRcvFlag Then Return Nothing
        abRest = moRS232.ReceiveData
        Dim abResp(2 + iRest) As Byte
        Array.Copy(abHead, abResp, 3)
        Array.Copy(abRest, 0, abResp, 3, iRest)
        moCRC.CalcCRC16(abResp, abResp.Length - 2, abCRC)
        If abCRC(0) <> abResp(abResp.Length - 2) Or abCRC(1) <> abResp(abResp.Length - 1) Or abResp(0) <> Request(0) Or abResp(1) <> Request(1) Then
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Control bus: bad reply from unit " & CStr(Request(0) - 1))
            Return Nothing
        End If
        ReDim Preserve abResp(abResp.Length - 3)
        Return abResp
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim i As Integer
        mbStop = True
        If mThread IsNot Nothing Then mThread.Join(5000)
        mThread = Nothing
        For i = 0 To 3
            maCtrlrs(i).Dispose()
        Next
        If moRS232 IsNot Nothing Then moRS232.Close()
        moRS232 = Nothing
    End Sub

End Class
