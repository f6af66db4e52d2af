' Stand-in for the B310 controller hardware: up to four units on one Modbus RTU line (slave address
' = unit + 1), as clsB310ControlBus talks to them. Register map (per unit, 16640 holding registers):
'   0 UnitType, 1 number of loops (32), 2 firmware version * 100 - owned by the unit.
'   Loop L block at 256 + L*64: +0/+1 CurrValue (Single, unit), +2/+3 SetPoint (Single),
'   +4/+5 OutPercent (Single), +6 ControlMode (0 Off, 1 Auto, 2 Manual, other = running),
'   +7 LoopType, +8..+63 other settings, stored only.
'   Module table at 128 + M*8 (M 0..15) - owned by the unit: +0 1 = module answers, +1..+7 name
'   (ASCII, two characters a register, high byte first). Every unit has the boards its loops use:
'   0 outputs, 1 pH/DO inputs, 2 probe inputs, 3 gas solenoids, 4 analog outputs (MODULE_NAMES).
'   Hardware module M block at 4352 + M*128: stored only.
' Every register written is stored and read back, except the unit-owned ones. Each 100 ms every loop
' moves: running -> CurrValue 10% toward SetPoint (plus jitter), OutPercent = 50 + 5*(SP-PV) in 0..100;
' Manual -> CurrValue toward StartValue * OutPercent / 50; Off -> OutPercent 0, CurrValue back
' slowly toward its start value (20 + loop number).
Imports System.Threading

Friend Class ControllerSim
    Inherits ModbusSlaveSim

    Const NUM_REGS As Integer = 16640
    Const NUM_LOOPS As Integer = 32
    Const LOOP_BASE As Integer = 256
    Const LOOP_SIZE As Integer = 64
    Const LP_CURRVALUE As Integer = 0
    Const LP_SETPOINT As Integer = 2
    Const LP_OUTPERCENT As Integer = 4
    Const LP_CONTMODE As Integer = 6
    Const MODE_OFF As Integer = 0
    Const MODE_MANUAL As Integer = 2
    Const MODULE_TABLE As Integer = 128
    Const MODULE_TABLE_END As Integer = 255
    ReadOnly MODULE_NAMES() As String = {"Outputs", "pH/DO In", "Probes", "Gas Sol.", "Analog Out"}

    Private mRegs()() As UShort                 'Holding registers per unit
    Private mNumUnits As Integer
    Private mRnd As New Random()
    Private mLock As New Object

    Public Sub New(ByVal Port As SimPort, ByVal NumUnits As Integer, ByVal UnitType As Integer)
        mPort = Port
        mNumUnits = NumUnits
        ReDim mRegs(NumUnits - 1)
        For iUnit As Integer = 0 To NumUnits - 1
            mRegs(iUnit) = New UShort(NUM_REGS - 1) {}
            mRegs(iUnit)(0) = CUShort(UnitType)
            mRegs(iUnit)(1) = NUM_LOOPS
            mRegs(iUnit)(2) = 100
            For iMod As Integer = 0 To MODULE_NAMES.Length - 1
                mRegs(iUnit)(MODULE_TABLE + iMod * 8) = 1
                Dim sName As String = MODULE_NAMES(iMod).PadRight(14, Chr(0))
                For iReg As Integer = 0 To 6
                    mRegs(iUnit)(MODULE_TABLE + iMod * 8 + 1 + iReg) = CUShort(Asc(sName(iReg * 2)) * 256 + Asc(sName(iReg * 2 + 1)))
                Next
            Next
            For iLoop As Integer = 0 To NUM_LOOPS - 1
                SetLoopSingle(iUnit, iLoop, LP_CURRVALUE, StartValue(iLoop))
                SetLoopSingle(iUnit, iLoop, LP_SETPOINT, StartValue(iLoop))
            Next
        Next
        Dim thrdSim As New Thread(AddressOf SimThread)
        thrdSim.IsBackground = True
        thrdSim.Start()
    End Sub

    Protected Overrides Function HasAddress(ByVal SlaveAddr As Integer) As Boolean
        Return SlaveAddr >= 1 And SlaveAddr <= mNumUnits
    End Function

    Protected Overrides ReadOnly Property NumRegisters() As Integer
        Get
            Return NUM_REGS
        End Get
    End Property

    Protected Overrides Function ReadRegister(ByVal SlaveAddr As Integer, ByVal RegAddr As Integer) As UShort
        SyncLock mLock
            Return mRegs(SlaveAddr - 1)(RegAddr)
        End SyncLock
    End Function

    Protected Overrides Sub WriteRegister(ByVal SlaveAddr As Integer, ByVal RegAddr As Integer, ByVal Value As UShort)
        If RegAddr <= 2 Then Exit Sub                                   'Unit information
        If RegAddr >= MODULE_TABLE And RegAddr <= MODULE_TABLE_END Then Exit Sub  'Module table
        If RegAddr >= LOOP_BASE And RegAddr < LOOP_BASE + NUM_LOOPS * LOOP_SIZE Then
            If (RegAddr - LOOP_BASE) Mod LOOP_SIZE <= LP_CURRVALUE + 1 Then Exit Sub  'Measured by the unit
        End If
        SyncLock mLock
            mRegs(SlaveAddr - 1)(RegAddr) = Value
        End SyncLock
        Console.WriteLine("unit " & (SlaveAddr - 1) & " reg " & RegAddr & " = " & Value)
    End Sub

    Private Function StartValue(ByVal LoopNum As Integer) As Single
        Return 20 + LoopNum
    End Function

    Private Function GetLoopSingle(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal Offset As Integer) As Single
        Dim iReg As Integer = LOOP_BASE + LoopNum * LOOP_SIZE + Offset
        Return RegsToSingle(mRegs(Unit)(iReg), mRegs(Unit)(iReg + 1))
    End Function

    Private Sub SetLoopSingle(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal Offset As Integer, ByVal Value As Single)
        Dim iReg As Integer = LOOP_BASE + LoopNum * LOOP_SIZE + Offset
        SingleToRegs(Value, mRegs(Unit)(iReg), mRegs(Unit)(iReg + 1))
    End Sub

    ''' <summary>
    ''' Moves every loop's process value once each 100 ms.
    ''' </summary>
    Private Sub SimThread()
        Do
            Thread.Sleep(100)
            SyncLock mLock
                For iUnit As Integer = 0 To mNumUnits - 1
                    For iLoop As Integer = 0 To NUM_LOOPS - 1
                        StepLoop(iUnit, iLoop)
                    Next
                Next
            End SyncLock
        Loop
    End Sub

    Private Sub StepLoop(ByVal Unit As Integer, ByVal LoopNum As Integer)
        Dim fPV As Single = GetLoopSingle(Unit, LoopNum, LP_CURRVALUE)
        Dim fSP As Single = GetLoopSingle(Unit, LoopNum, LP_SETPOINT)
        Dim fOut As Single = GetLoopSingle(Unit, LoopNum, LP_OUTPERCENT)
        Dim iMode As Integer = mRegs(Unit)(LOOP_BASE + LoopNum * LOOP_SIZE + LP_CONTMODE)
        Dim fJitter As Single = CSng((mRnd.NextDouble() - 0.5) * 0.02)

        If Single.IsNaN(fPV) Or Single.IsInfinity(fPV) Then fPV = StartValue(LoopNum)
        If iMode = MODE_OFF Then
            fOut = 0
            fPV += (StartValue(LoopNum) - fPV) * 0.02F + fJitter
        ElseIf iMode = MODE_MANUAL Then
            fPV += (StartValue(LoopNum) * fOut / 50 - fPV) * 0.1F + fJitter
        Else
            fPV += (fSP - fPV) * 0.1F + fJitter
            fOut = Math.Max(0, Math.Min(100, 50 + 5 * (fSP - fPV)))
        End If
        SetLoopSingle(Unit, LoopNum, LP_CURRVALUE, fPV)
        SetLoopSingle(Unit, LoopNum, LP_OUTPERCENT, fOut)
    End Sub
End Class
