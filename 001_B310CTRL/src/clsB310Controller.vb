''' <summary>
''' One B310 controller unit on the control bus (clsB310ControlBus.Controllers(0..3)). It holds the
''' unit's 32 loops and its I/O modules, the unit-wide settings (gas mix, vessel light, alarm,
''' operating mode), which it sends to the unit when they are set, and the operator program's
''' sterilize, scale and sequencer objects. It answers SCADA requests addressed to it through its
''' AFS and Modbus slaves, registered with the program's one clsSCADAPort. The bus calls ControlPass
''' every ControlThreadRate ms, which ticks the sequencer.
''' </summary>
Public Class clsB310Controller
    Implements IDisposable

    ''' <summary>
    ''' HdwModules addresses of the modules the operator program names.
    ''' </summary>
    Public Enum HdwType As Integer
        Probe = 2
        B356 = 3
        TMFC1 = 5
        TMFC2 = 6
        TMFC3 = 7
        TMFC4 = 8
    End Enum

    Public Const NUM_LOOPS As Integer = 32
    Public Const NUM_MODULES As Integer = 96

    ' Unit-wide settings in the unit's registers (see clsB310ControlBus).
    Private Const REG_GASMIXMODE As Integer = 16
    Private Const REG_GASMIXPERIOD As Integer = 17
    Private Const REG_GASMIXCYCLE As Integer = 18
    Private Const REG_GASMIXOFF As Integer = 19
    Private Const REG_AUDIBLEALARM As Integer = 20
    Private Const REG_VESSELLIGHT As Integer = 21
    Private Const REG_OPERATINGMODE As Integer = 22

    Private moBus As clsB310ControlBus
    Private miCtrlrNum As Integer
    Private maLoops(NUM_LOOPS - 1) As clsB310Loop
    Private maModules(NUM_MODULES - 1) As clsB310HdwModule
    Private moModSlave As clsB310ModbusSlv
    Private moAFSSlave As clsB310AFSSlave
    Private miUnitType As Integer = -1
    Private miAFSAddress As Integer = -1
    Private miModbusAddress As Integer = -1
    Private miGasMixMode As Integer
    Private miGasMixPeriod As Integer
    Private miGasMixCycleTime As Integer
    Private miGasMixOffTime As Integer
    Private miAudibleAlarm As Integer
    Private miOperatingMode As Integer
    Private mabVesselLight(7) As Boolean
    Private moScale As clsGSEScale
    Private mbUnsent As Boolean

    Public Property Active As Boolean
    Public Property OITLocked As Boolean
    Public Property UnitName As String = ""
    Public Property MainVersion As String = ""
    Public Property ControllerMode As String = ""
    Public Property New510 As Boolean
    Public Property GetNumTMFCs As Integer
    Public Property CO2Out As Single
    Public Property N2Out As Single
    Public Property O2Out As Single
    Public Property MixTotalFlow As Single
    Public Property SeqCtrlr As Object
    Public Property SterilizeStartTime As Date
    Public Property LastSterCycleSeconds As Long
    Public Property AFSMsgCount As Long
    Public Property ModMsgCount As Long
    Public Property ModThreadCount As Long
    Public Property ControlPassCount As Long
    Public Property ControlThreadStat As Boolean
    Public Property ProcAFSStat As Boolean
    Public Property ProcModStat As Boolean

    Friend Sub New(ByVal Bus As clsB310ControlBus, ByVal CtrlrNum As Integer)
        Dim i As Integer
        moBus = Bus
        miCtrlrNum = CtrlrNum
        For i = 0 To NUM_LOOPS - 1
            maLoops(i) = New clsB310Loop(Me, i)
        Next
        For i = 0 To NUM_MODULES - 1
            maModules(i) = New clsB310HdwModule(Me, i)
        Next
        moModSlave = New clsB310ModbusSlv(Me)
        moAFSSlave = New clsB310AFSSlave(Me)
        If ScadaPort.mSCADAPort Is Nothing Then ScadaPort.mSCADAPort = New clsSCADAPort
        ScadaPort.mSCADAPort.AddController()
    End Sub

    Public Property ControlBus() As clsB310ControlBus
        Get
            Return moBus
        End Get
        Set(ByVal Value As clsB310ControlBus)
            moBus = Value
        End Set
    End Property

    Public Property ControllerNumber() As Integer
        Get
            Return miCtrlrNum
        End Get
        Set(ByVal Value As Integer)
            miCtrlrNum = Value
        End Set
    End Property

    ''' <summary>
    ''' 0 BF310, 1 BF415, 2 BF510, 3 CGBLU; -1 until the unit has answered on the bus.
    ''' </summary>
    Public Property UnitType() As Integer
        Get
            Return miUnitType
        End Get
        Set(ByVal Value As Integer)
            miUnitType = Value
        End Set
    End Property

    Public ReadOnly Property Loops(ByVal LoopNum As Integer) As clsB310Loop
        Get
            Return maLoops(LoopNum)
        End Get
    End Property

    ''' <summary>
    ''' The module at ModuleAddr, or Nothing for an address outside 0..95.
    ''' </summary>
    Public ReadOnly Property HdwModules(ByVal ModuleAddr As Integer) As clsB310HdwModule
        Get
            If ModuleAddr < 0 Or ModuleAddr >= NUM_MODULES Then Return Nothing
            Return maModules(ModuleAddr)
        End Get
    End Property

    Public Property SCADAPortObj() As clsSCADAPort
        Get
            Return ScadaPort.mSCADAPort
        End Get
        Set(ByVal Value As clsSCADAPort)
            ScadaPort.mSCADAPort = Value
        End Set
    End Property

    ''' <summary>
    ''' Priority of the SCADA link's thread ("Highest", "Above Normal" or "Normal").
    ''' </summary>
    Public Property SCADAPriority() As String
        Get
            Return ScadaPort.mSCADAPort.ThreadPriority
        End Get
        Set(ByVal Value As String)
            ScadaPort.mSCADAPort.ThreadPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' Even AFS address (0..126) this unit answers to; an address the SCADA port refuses
    ''' (odd, or held by another unit) leaves the old one.
    ''' </summary>
    Public Property AFSAddress() As Integer
        Get
            Return miAFSAddress
        End Get
        Set(ByVal Value As Integer)
            If ScadaPort.mSCADAPort.SetAFSAddress(Me, Value) Then
                miAFSAddress = Value
                moAFSSlave.SlaveAddress = Value
            End If
        End Set
    End Property

    Public Property ModbusAddress() As Integer
        Get
            Return miModbusAddress
        End Get
        Set(ByVal Value As Integer)
            If ScadaPort.mSCADAPort.SetModAddress(Me, Value) Then
                miModbusAddress = Value
                moModSlave.SlaveAddress = Value
            End If
        End Set
    End Property

    Public Function ProcessAFSMsg(ByVal Msg() As Byte) As Byte()
        ProcAFSStat = True
        AFSMsgCount += 1
        Try
            Return moAFSSlave.ProcessMessage(Msg)
        Finally
            ProcAFSStat = False
        End Try
    End Function

    ''' <summary>
    ''' Answers a Modbus RTU request (address, function, data, CRC) for this unit.
    ''' </summary>
    Public Function ProcessModMsg(ByVal Msg() As Byte) As Byte()
        ProcModStat = True
        ModMsgCount += 1
        Try
            Return moModSlave.ProcessMessage(Msg)
        Finally
            ProcModStat = False
        End Try
    End Function

    Public Property GasMixMode() As Integer
        Get
            Return miGasMixMode
        End Get
        Set(ByVal Value As Integer)
            miGasMixMode = Value
            SendReg(REG_GASMIXMODE, Value)
        End Set
    End Property

    Public Property GasMixPeriod() As Integer
        Get
            Return miGasMixPeriod
        End Get
        Set(ByVal Value As Integer)
            miGasMixPeriod = Value
            SendReg(REG_GASMIXPERIOD, Value)
        End Set
    End Property

    Public Property GasMixCycleTime() As Integer
        Get
            Return miGasMixCycleTime
        End Get
        Set(ByVal Value As Integer)
            miGasMixCycleTime = Value
            SendReg(REG_GASMIXCYCLE, Value)
        End Set
    End Property

    Public Property GasMixOffTime() As Integer
        Get
            Return miGasMixOffTime
        End Get
        Set(ByVal Value As Integer)
            miGasMixOffTime = Value
            SendReg(REG_GASMIXOFF, Value)
        End Set
    End Property

    Public Property AudibleAlarm() As Integer
        Get
            Return miAudibleAlarm
        End Get
        Set(ByVal Value As Integer)
            miAudibleAlarm = Value
            SendReg(REG_AUDIBLEALARM, Value)
        End Set
    End Property

    ''' <summary>
    ''' 0 cell mode, 1 fermenter mode.
    ''' </summary>
    Public Property OperatingMode() As Integer
        Get
            Return miOperatingMode
        End Get
        Set(ByVal Value As Integer)
            miOperatingMode = Value
            SendReg(REG_OPERATINGMODE, Value)
        End Set
    End Property

    ''' <summary>
    ''' The vessel lights of a BF415 (one bit each in the unit's light register).
    ''' </summary>
    Public Property BF415VesselLight(ByVal Index As Integer) As Boolean
        Get
            Return mabVesselLight(Index)
        End Get
        Set(ByVal Value As Boolean)
            Dim i, iBits As Integer
            mabVesselLight(Index) = Value
            For i = 0 To 7
                If mabVesselLight(i) Then iBits = iBits Or (1 << i)
            Next
            SendReg(REG_VESSELLIGHT, iBits)
        End Set
    End Property

    Public Property GSEScaleObj() As clsGSEScale
        Get
            Return moScale
        End Get
        Set(ByVal Value As clsGSEScale)
            moScale = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts the interface to the GSE scale (address 0, 9600 baud) on the given COM port.
    ''' </summary>
    Public Sub StartGSEScaleIF(ByVal CommPort As Integer)
        If moScale IsNot Nothing Then moScale.Dispose()
        moScale = New clsGSEScale(CommPort, 9600, 0)
    End Sub

    ''' <summary>
    ''' One pass of the unit's control work, called by the bus thread: counts the pass and ticks the
    ''' sequencer by the seconds elapsed.
    ''' </summary>
    Friend Sub ControlPass(ByVal Seconds As Integer)
        ControlThreadStat = True
        Try
            ControlPassCount += 1
            If SeqCtrlr IsNot Nothing Then SeqCtrlr.TickNSecond(Seconds)
        Catch ex As Exception
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString)
        Finally
            ControlThreadStat = False
        End Try
    End Sub

    ''' <summary>
    ''' Everything the unit keeps from this side, for sending to a unit that has just been found.
    ''' </summary>
    Friend ReadOnly Property HasUnsentSettings() As Boolean
        Get
            Return mbUnsent
        End Get
    End Property

    Friend Sub SendAllSettings()
        Dim i, iBits As Integer
        mbUnsent = False
        For i = 0 To 7
            If mabVesselLight(i) Then iBits = iBits Or (1 << i)
        Next
        moBus.QueueWrite(miCtrlrNum, REG_GASMIXMODE, New Integer() {miGasMixMode, miGasMixPeriod, miGasMixCycleTime, miGasMixOffTime, miAudibleAlarm, iBits, miOperatingMode}, Nothing)
    End Sub

    Private Sub SendReg(ByVal Reg As Integer, ByVal Value As Integer)
        If moBus Is Nothing OrElse miUnitType = -1 Then
            mbUnsent = True
            Exit Sub
        End If
        moBus.QueueWrite(miCtrlrNum, Reg, New Integer() {Value And &HFFFF}, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim i As Integer
        If moScale IsNot Nothing Then moScale.Dispose()
        moScale = Nothing
        For i = 0 To NUM_LOOPS - 1
            maLoops(i).SerialConfigFile = ""
        Next
        moModSlave.Dispose()
        moAFSSlave.Dispose()
        If ScadaPort.mSCADAPort IsNot Nothing Then ScadaPort.mSCADAPort.RmvController()
    End Sub

End Class
