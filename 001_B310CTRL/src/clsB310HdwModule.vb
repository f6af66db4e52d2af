Imports System.Threading

''' <summary>
''' One I/O module of a B310 controller (Controllers(u).HdwModules(addr), addresses 0..95, below 80
''' the board modules). It records which loop uses each of its input and output devices, and sends
''' output overrides (SPWM period and on-time) to the unit in the module's register block (see
''' clsB310ControlBus). WaitForMutex/ReleaseMutex let a caller change several outputs as one step.
''' </summary>
Public Class clsB310HdwModule

    Public Const NUM_DEVICES As Integer = 32

    Public Structure InpDev
        ''' <summary>
        ''' The loop the input is assigned to, -1 when free.
        ''' </summary>
        Public LpAssgn As Integer
    End Structure

    Public Structure OutDev
        Public LpAssgn As Integer
    End Structure

    Public Enum DOUT_CFG As Integer
        NoConfig = 0
        doCfgNone = 0
        doCfgService = 1
        SpargValvCfg = 2
    End Enum

    ''' <summary>
    ''' Devices of the gas-solenoid module.
    ''' </summary>
    Public Enum SolPosition As Integer
        GasAir = 0
        GasO2 = 1
        GasN2 = 2
        GasCO2 = 3
    End Enum

    ''' <summary>
    ''' Module address of the analog output module.
    ''' </summary>
    Public Enum ModuleType As Integer
        AO = 4
    End Enum

    Private moCtrlr As clsB310Controller
    Private miModAddr As Integer
    Private mMutex As New Mutex
    Private maInpDevs(NUM_DEVICES - 1) As InpDev
    Private maOutDevs(NUM_DEVICES - 1) As OutDev
    Private maiOvrPeriod(NUM_DEVICES - 1) As Integer
    Private maiOvrOnTime(NUM_DEVICES - 1) As Integer
    Private mabOverride(NUM_DEVICES - 1) As Boolean
    Private maiDigitalIn(NUM_DEVICES - 1) As Integer
    Private mafProbeSens(NUM_DEVICES - 1) As Single

    Public Property Active As Boolean
    Public Property DigitalOutputCfg As DOUT_CFG
    Public Property ErrorCount As Integer
    Public Property GoodCount As Integer
    Public Property ModuleName As String = ""
    Private moModulePtr As Object

    ''' <summary>
    ''' The module-specific object (such as the level-probe board's); the module itself unless one
    ''' has been set.
    ''' </summary>
    Public Property ModulePtr() As Object
        Get
            Return If(moModulePtr, Me)
        End Get
        Set(ByVal Value As Object)
            moModulePtr = Value
        End Set
    End Property
    Public Property TMFCByte As Byte

    Friend Sub New(ByVal Ctrlr As clsB310Controller, ByVal ModAddr As Integer)
        Dim i As Integer
        moCtrlr = Ctrlr
        miModAddr = ModAddr
        For i = 0 To NUM_DEVICES - 1
            maInpDevs(i).LpAssgn = -1
            maOutDevs(i).LpAssgn = -1
        Next
    End Sub

    Public ReadOnly Property DigitalIn(ByVal Channel As Integer) As Integer
        Get
            Return maiDigitalIn(Channel)
        End Get
    End Property

    Public Property ProbeSensitivity(ByVal Channel As Integer) As Single
        Get
            Return mafProbeSens(Channel)
        End Get
        Set(ByVal Value As Single)
            mafProbeSens(Channel) = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the unit's entry for this module from the bus poll (its 8 registers from Index of Regs,
    ''' see clsB310ControlBus; Regs is Nothing when the unit did not answer): the name, and Active
    ''' while the module answers the unit. For a named module each poll counts as good when it
    ''' answers, else as an error.
    ''' </summary>
    Friend Sub UpdateFromPoll(ByVal Regs() As Integer, ByVal Index As Integer)
        Dim sName As String = ""
        Dim i As Integer
        If Regs IsNot Nothing Then
            For i = Index + 1 To Index + 7
                sName &= Chr(Regs(i) \ 256) & Chr(Regs(i) And 255)
            Next
            sName = sName.Replace(Chr(0), "")
            If sName <> "" Then ModuleName = sName
        End If
        Active = Regs IsNot Nothing AndAlso Regs(Index) = 1 AndAlso ModuleName <> ""
        If ModuleName = "" Then Exit Sub
        If Active Then GoodCount += 1 Else ErrorCount += 1
    End Sub

    Public Function GetInputDevices() As InpDev()
        Return CType(maInpDevs.Clone(), InpDev())
    End Function

    Public Function GetOutputDevices() As OutDev()
        Return CType(maOutDevs.Clone(), OutDev())
    End Function

    Friend Sub SetInputAssign(ByVal Device As Integer, ByVal LoopNum As Integer)
        If Device >= 0 And Device < NUM_DEVICES Then maInpDevs(Device).LpAssgn = LoopNum
    End Sub

    Friend Sub SetOutputAssign(ByVal Device As Integer, ByVal LoopNum As Integer)
        If Device >= 0 And Device < NUM_DEVICES Then maOutDevs(Device).LpAssgn = LoopNum
    End Sub

    Public Sub WaitForMutex()
        mMutex.WaitOne()
    End Sub

    Public Sub ReleaseMutex()
        Try
            mMutex.ReleaseMutex()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Forces an output: on for OnTimeMs of every PeriodMs (2000, 2000 is fully on, 2000, 0 off),
    ''' whatever the loop that owns it asks for, until ReleaseSPWM.
    ''' </summary>
    Public Sub OverrideSPWM(ByVal Device As Integer, ByVal PeriodMs As Integer, ByVal OnTimeMs As Integer)
        mabOverride(Device) = True
        maiOvrPeriod(Device) = PeriodMs
        maiOvrOnTime(Device) = OnTimeMs
        SendDevice(Device)
    End Sub

    Public Sub ReleaseSPWM(ByVal Device As Integer)
        mabOverride(Device) = False
        SendDevice(Device)
    End Sub

    ''' <summary>
    ''' The duty of an output in percent: the override when one is set, otherwise the output of the
    ''' loop driving the device.
    ''' </summary>
    Public Function GetSPWMOutPct(ByVal Device As Integer) As Single
        If mabOverride(Device) Then
            If maiOvrPeriod(Device) <= 0 Then Return 0
            Return CSng(maiOvrOnTime(Device) * 100.0 / maiOvrPeriod(Device))
        End If
        Dim i As Integer
        For i = 0 To 31
            With moCtrlr.Loops(i)
                If (.OutputModuleA = miModAddr And .OutputADevice = Device) Or (.OutputModuleB = miModAddr And .OutputBDevice = Device) Then
                    If .Active Then Return .OutPercent
                End If
            End With
        Next
        Return 0
    End Function

    Private Sub SendDevice(ByVal Device As Integer)
        Dim oBus As clsB310ControlBus = moCtrlr.ControlBus
        If oBus Is Nothing OrElse moCtrlr.UnitType = -1 Then Exit Sub
        oBus.QueueWrite(moCtrlr.ControllerNumber, clsB310ControlBus.MODULE_BASE + miModAddr * clsB310ControlBus.MODULE_SIZE + Device * 4, New Integer() {If(mabOverride(Device), 1, 0), maiOvrPeriod(Device) And &HFFFF, maiOvrOnTime(Device) And &HFFFF}, Nothing)
    End Sub

End Class
