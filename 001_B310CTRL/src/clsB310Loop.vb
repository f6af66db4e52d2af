' Mirrors one control loop of a B310 unit on the PC side. Each bus-backed setter stores its field
' and then calls SendSingle or SendInt, which go through QueueWrite to the controller's
' clsB310ControlBus queue; a write that cannot be queued yet only sets mbUnsent. The bus thread
' later calls WriteDone once per queued write and UpdateFromPoll with each poll's eight registers.
' miPendingWrites links those two calls: while it is above zero, a poll does not undo values that
' have been set here but not yet sent. The Assign/Release methods also mark devices on the
' controller's HdwModules. A serial loop owns a clsSerialDevice whose PV replaces the polled
' reading.
Imports System.Threading

''' <summary>
''' One of the 32 control loops of a B310 controller (Controllers(u).Loops(0..31)). The values
''' that live in the controller (setpoint, control mode, loop type, tuning, limits, calibration,
''' device assignments, flags) are sent to the unit over the control bus as soon as they are set,
''' in the loop's register block (see clsB310ControlBus); CurrValue, OutPercent and, when no write
''' is pending, SetPoint, ControlMode and LoopType are refreshed from every bus poll. The display,
''' alarm and trend settings are kept here only, for the operator program.
''' </summary>
Public Class clsB310Loop

    ''' <summary>
    ''' Control modes as the unit numbers them (the AFS and Modbus SCADA slaves decode the same
    ''' numbers).
    ''' </summary>
    Public Enum ContMode As Integer
        ''' <summary>
        ''' These values travel as the integer in register 6, both in the ControlMode setter and in
        ''' UpdateFromPoll, so renumbering a member changes what the unit is told.
        ''' </summary>
        CM_OFF = 0
        CM_AUTO = 1
        CM_MANUAL = 2
        CM_FOAM = 3
        CM_WET_ON = 4
        CM_WET_OFF = 5
        CM_O2_ENRH = 6
        CM_4GAS = 7
        CM_SPARGE = 8
        CM_NOA = 9
        CM_COA = 10
        CM_ON = 11
        CM_LVL2_DRY = 12
        CM_LVL3_WET = 13
        CM_NH3OA = 14
        CM_MIX = 15
        CM_O2N2 = 16
    End Enum

    ''' <summary>
    ''' Loop types, one number a kind. 0..9 are the operator program's LT_ codes (Globals), which
    ''' also index its default-settings tables, and 10..16 the library's further LT_ kinds; a kind
    ''' of the unit is tested under its LT_ name only. VarSpdLo, the variable-speed pump frmAddLoop
    ''' adds, is LT_VSPUMP under another name, and ChtLp (19) the aux output loop it adds; the other
    ''' names come from other versions and name kinds that no loop of a BF510 unit has.
    ''' </summary>
    Public Enum LpType As Integer
        ''' <summary>
        ''' LT_NONE is written through SendInt as 65535 (masked to 16 bits), and UpdateFromPoll
        ''' sign-extends register 7 so that 65535 reads back as -1 here.
        ''' </summary>
        LT_NONE = -1
        LT_TEMP = 0
        LT_AGIT = 1
        LT_FS_PUMP = 2
        LT_PH = 3
        LT_DO = 4
        LT_GAS = 5
        LT_ANALOG = 6
        LT_SERIAL = 7
        LT_LEVEL = 8
        LT_FOAM = 9
        LT_VSPUMP = 10
        LT_MIX = 11
        LT_TMFC = 12
        LT_GASMIX = 13
        LT_PRESSURE = 14
        LT_REDOX = 15
        LT_FLOW = 16
        VarSpdLo = LT_VSPUMP
        ChtLp = 19
        CALC = 20
        REALCALC = 21
        SSPH = 22
        TMFCTEMP = 23
        AnalogIn = 24
        SPDoNotUse = 25
        LCS = 26
        INLET_FAN = 27
        UVLIGHT = 28
        PID = 30
        Prop_Only = 31
        On_Off = 32
        Flow_Distrib = 33
        Man_Chooser = 34
        Lo_Wins = 35
        Hi_Wins = 36
        SP_Prgm = 37
        Stepper = 38
        Weight = 39
        WeightProbe = 40
        PhaseProbe = 41
        Frequency = 42
        Density = 43
        Density2 = 44
        DensityNC = 45
        DiscreteCntr = 46
        MANUAL_LOOP = 47
        EXT_OUTPUT_LOOP = 48
        OHHAL_LOOP = 49
        PIDBatch = 50
        Intergrator = 51
    End Enum

    ''' <summary>
    ''' Input types, numbered as the operator program's IT_ codes where it has one (0 none, 2 tach,
    ''' 6 digital, 7 analog, 8 serial).
    ''' </summary>
    Public Enum InType As Integer
        ''' <summary>
        ''' Members sharing a value are the same value to the code, so InputType = InType.None is
        ''' True for a loop set to NotUsed or NoInpType; ReleaseInputDevice relies on the 0 names
        ''' being equal.
        ''' </summary>
        NoInpType = 0
        None = 0
        NotUsed = 0
        RPM = 2
        DigitalIn = 6
        DigitalHi = 6
        Voltage = 7
        AInput = 7
        IsUserAnalog = 7
        CurrentMA = 7
        intype_input4_20ma = 7
        RS232String = 8
        SER = 8
        DPR9000 = 9
        Counts = 10
        ThumbWheel = 11
        Set_Point = 12
        SetpointProgram = 12
        LpNI = 13
        Volume = 14
        Pump = 15
    End Enum

    ''' <summary>
    ''' Output types, numbered as the operator program's OT_ codes where it has one (0 none,
    ''' 2 SPWM, 3 analog volts, 4 analog milliamps).
    ''' </summary>
    Public Enum OutType As Integer
        ''' <summary>
        ''' The three names for 0 are one value; ReleaseOutputDevA and ReleaseOutputDevB compare
        ''' with OutputTypeNotSet and write 0 for "no output".
        ''' </summary>
        OutputTypeNotSet = 0
        None = 0
        Off = 0
        PWM = 2
        DAC = 3
        VS05 = 3
        Current = 4
        _4_20Ma = 4
        _4_20MaOCV = 4
        VS420 = 4
        OnOff = 6
        DPR9000 = 7
        RS232Str = 8
        SER = 8
        Secondary_Loop = 9
        OTLinCasc = 10
    End Enum

    ''' <summary>
    ''' Output action, numbered as the Modbus SCADA slave writes it (0..6).
    ''' </summary>
    Public Enum Action As Integer
        ''' <summary>
        ''' Sent as the integer in register 56 by OutputAction; AuxOutAction uses the same numbers
        ''' but is never sent.
        ''' </summary>
        AC_DIRECT = 0
        AC_DIRECT_W_EN = 1
        AC_REVERSE = 2
        AC_CENTER_OFF = 3
        AC_2CH_DIRECT = 4
        AC_2CH_COMP = 5
        AC_2CH_OVERLP = 6
    End Enum

    Public Enum CntrlModes As Integer
        AutoAll = 0
        Manual = 1
    End Enum

    Public Enum ControlType As Integer
        ctOff = 0
        ctGasArThresh = 1
    End Enum

    Public Enum CtlMode As Integer
        Off = 0
        Auto = 1
    End Enum

    ''' <summary>
    ''' Module addresses (HdwModules index) of the input modules named by the operator program.
    ''' </summary>
    Public Enum InModule As Integer
        module_temp = 1
        module_p_mfc = 5
    End Enum

    Public Enum OutAct As Integer
        NoAction = 0
        Transparent = 1
    End Enum

    ''' <summary>
    ''' Gas valve devices, compared with OutputADevice.
    ''' </summary>
    Public Enum ValveDevice As Integer
        Air = 0
        O2 = 1
        N2 = 2
        CO2 = 3
    End Enum

    Public Class clsAgitCntrl
        Public Enum ModuleId As Integer
            MFC_Mod = 5
        End Enum
    End Class

    ' Register offsets in the loop block (the loop's first register is 256 + LoopNumber * 64).
    Friend Const REG_CURRVALUE As Integer = 0
    ''' <summary>
    ''' Setpoint and OutPercent are Singles and take two registers each, so the next field starts
    ''' two registers on; ControlMode and LoopType are single integer registers.
    ''' </summary>
    Friend Const REG_SETPOINT As Integer = 2
    Friend Const REG_OUTPERCENT As Integer = 4
    Friend Const REG_CONTROLMODE As Integer = 6
    Friend Const REG_LOOPTYPE As Integer = 7
    ''' <summary>
    ''' Each assignment register (module * 256 + device) is followed by its type register: 49, 51,
    ''' 53 and 55, which the type setters and GetSettingsBlock address by number.
    ''' </summary>
    Private Const REG_INPUTASSIGN As Integer = 48
    Private Const REG_OUTPUTAASSIGN As Integer = 50
    Private Const REG_OUTPUTBASSIGN As Integer = 52
    Private Const REG_AUXASSIGN As Integer = 54
    ''' <summary>
    ''' Register 58 holds the six Boolean settings as bits 1, 2, 4, 8, 16 and 32; see SendFlags.
    ''' </summary>
    Private Const REG_FLAGS As Integer = 58

    Private moCtrlr As clsB310Controller
    Private miLoopNum As Integer
    ''' <summary>
    ''' Writes queued on the bus and not yet sent; while any is pending, the poll does not
    ''' overwrite the values that were set here.
    ''' </summary>
    Private miPendingWrites As Integer
    ''' <summary>
    ''' Local only: no setter sends it. clsB310HdwModule.GetSPWMOutPct reads it to decide whether a
    ''' loop's OutPercent drives a device.
    ''' </summary>
    Private mbActive As Boolean
    Private mfCurrValue As Single
    Private mfSetPoint As Single
    Private mfOutPercent As Single
    Private meControlMode As ContMode
    Private meLoopType As LpType
    Private miInputModule As Integer
    Private miInputDevice As Integer
    Private miOutputModuleA As Integer
    Private miOutputADevice As Integer
    Private miOutputModuleB As Integer
    Private miOutputBDevice As Integer
    Private miAuxOutputModule As Integer
    Private miAuxOutputDevice As Integer
    Private msSerialConfigFile As String = ""
    ''' <summary>
    ''' Set when a value was set here before the unit was found; the bus then sends the whole
    ''' block once the unit answers.
    ''' </summary>
    Private mbUnsent As Boolean
    ''' <summary>
    ''' Owned by this loop: SerialConfigFile closes the old device before it makes a new one, and
    ''' CurrValue prefers its PV while it exists.
    ''' </summary>
    Private moSerialDev As clsSerialDevice

    Private mPGain As Single
    Private mIGain As Single
    Private mDGain As Single
    Private mSPLowLimit As Single
    Private mSPHighLimit As Single
    Private mDeadBand As Single
    Private mFilterGain As Single
    Private mFilterBand As Single
    Private mCascadeGain As Single
    Private mCascadeOffset As Single
    Private mCascadeLoLim As Single
    Private mCascadeHiLim As Single
    Private mCascadeLinearity As Single
    Private mOutputMult As Single
    Private mNormConst As Single
    Private mCalSpanGain As Single
    Private mZeroStandard As Single
    Private mSensitivity As Single
    Private mABSLowLimit As Single
    Private mABSHighLimit As Single
    Private mInputType As InType
    Private mOutputTypeA As OutType
    Private mOutputTypeB As OutType
    Private mAuxOutType As OutType
    Private mOutputAction As Action
    Private mCascadeFrom As Integer
    Private mPWMPeriod As Integer
    Private mPumpMode As Integer
    Private mPumpAssign As Integer
    Private mInputOffset As Integer
    Private mSupvShutDown As Integer
    Private mCascadeEnable As Boolean
    Private mCascLinear As Boolean
    Private mPrimary As Boolean
    Private mMAmp0To20 As Boolean
    Private mEnableCalibration As Boolean
    Private mPrime As Boolean
    Private mAuxOutAction As Action
    Private mABSAudible As Boolean
    Private mABSEnable As Boolean
    Private mDEVAudible As Boolean
    Private mDEVEnable As Boolean
    Private mDEVHighLimit As Single
    Private mDEVLowLimit As Single
    Private mDisplayHighLimit As Single
    Private mDisplayLowLimit As Single
    Private mDisplayNumber As Integer
    Private mDecimalPlaces As Integer
    Private mAgitBoostInc As Single
    Private mAgitBoostStart As Single
    Private mIntegral As Single
    Private mLpName As String = ""
    Private mUnits As String = ""
    Private mLpNumber As Integer
    Private mOnModeScale As Double
    Private mPumpCalFlowRate As Double
    Private mPumpTotalFlowRate As Double
    Private mRawInput As Integer
    Private mTrendColor As Integer
    Private mTrendHighLimit As Single
    Private mTrendLowLimit As Single

    ''' <summary>
    ''' Each Single setter sends its value to the offset it names in the loop block. The offsets
    ''' rise by two from PGain at 8 to ABSHighLimit at 46, in the same order as the singles array in
    ''' GetSettingsBlock.
    ''' </summary>
    Public Property PGain() As Single
        Get
            Return mPGain
        End Get
        Set(ByVal Value As Single)
            mPGain = Value
            SendSingle(8, Value)
        End Set
    End Property

    Public Property IGain() As Single
        Get
            Return mIGain
        End Get
        Set(ByVal Value As Single)
            mIGain = Value
            SendSingle(10, Value)
        End Set
    End Property

    Public Property DGain() As Single
        Get
            Return mDGain
        End Get
        Set(ByVal Value As Single)
            mDGain = Value
            SendSingle(12, Value)
        End Set
    End Property

    Public Property SPLowLimit() As Single
        Get
            Return mSPLowLimit
        End Get
        Set(ByVal Value As Single)
            mSPLowLimit = Value
            SendSingle(14, Value)
        End Set
    End Property

    Public Property SPHighLimit() As Single
        Get
            Return mSPHighLimit
        End Get
        Set(ByVal Value As Single)
            mSPHighLimit = Value
            SendSingle(16, Value)
        End Set
    End Property

    Public Property DeadBand() As Single
        Get
            Return mDeadBand
        End Get
        Set(ByVal Value As Single)
            mDeadBand = Value
            SendSingle(18, Value)
        End Set
    End Property

    Public Property FilterGain() As Single
        Get
            Return mFilterGain
        End Get
        Set(ByVal Value As Single)
            mFilterGain = Value
            SendSingle(20, Value)
        End Set
    End Property

    Public Property FilterBand() As Single
        Get
            Return mFilterBand
        End Get
        Set(ByVal Value As Single)
            mFilterBand = Value
            SendSingle(22, Value)
        End Set
    End Property

    Public Property CascadeGain() As Single
        Get
            Return mCascadeGain
        End Get
        Set(ByVal Value As Single)
            mCascadeGain = Value
            SendSingle(24, Value)
        End Set
    End Property

    Public Property CascadeOffset() As Single
        Get
            Return mCascadeOffset
        End Get
        Set(ByVal Value As Single)
            mCascadeOffset = Value
            SendSingle(26, Value)
        End Set
    End Property

    Public Property CascadeLoLim() As Single
        Get
            Return mCascadeLoLim
        End Get
        Set(ByVal Value As Single)
            mCascadeLoLim = Value
            SendSingle(28, Value)
        End Set
    End Property

    Public Property CascadeHiLim() As Single
        Get
            Return mCascadeHiLim
        End Get
        Set(ByVal Value As Single)
            mCascadeHiLim = Value
            SendSingle(30, Value)
        End Set
    End Property

    Public Property CascadeLinearity() As Single
        Get
            Return mCascadeLinearity
        End Get
        Set(ByVal Value As Single)
            mCascadeLinearity = Value
            SendSingle(32, Value)
        End Set
    End Property

    Public Property OutputMult() As Single
        Get
            Return mOutputMult
        End Get
        Set(ByVal Value As Single)
            mOutputMult = Value
            SendSingle(34, Value)
        End Set
    End Property

    Public Property NormConst() As Single
        Get
            Return mNormConst
        End Get
        Set(ByVal Value As Single)
            mNormConst = Value
            SendSingle(36, Value)
        End Set
    End Property

    Public Property CalSpanGain() As Single
        Get
            Return mCalSpanGain
        End Get
        Set(ByVal Value As Single)
            mCalSpanGain = Value
            SendSingle(38, Value)
        End Set
    End Property

    Public Property ZeroStandard() As Single
        Get
            Return mZeroStandard
        End Get
        Set(ByVal Value As Single)
            mZeroStandard = Value
            SendSingle(40, Value)
        End Set
    End Property

    Public Property Sensitivity() As Single
        Get
            Return mSensitivity
        End Get
        Set(ByVal Value As Single)
            mSensitivity = Value
            SendSingle(42, Value)
        End Set
    End Property

    Public Property ABSLowLimit() As Single
        Get
            Return mABSLowLimit
        End Get
        Set(ByVal Value As Single)
            mABSLowLimit = Value
            SendSingle(44, Value)
        End Set
    End Property

    Public Property ABSHighLimit() As Single
        Get
            Return mABSHighLimit
        End Get
        Set(ByVal Value As Single)
            mABSHighLimit = Value
            SendSingle(46, Value)
        End Set
    End Property

    ''' <summary>
    ''' The type setters send the enum as a plain integer to the register just after the matching
    ''' assignment register.
    ''' </summary>
    Public Property InputType() As InType
        Get
            Return mInputType
        End Get
        Set(ByVal Value As InType)
            mInputType = Value
            SendInt(49, CInt(Value))
        End Set
    End Property

    Public Property OutputTypeA() As OutType
        Get
            Return mOutputTypeA
        End Get
        Set(ByVal Value As OutType)
            mOutputTypeA = Value
            SendInt(51, CInt(Value))
        End Set
    End Property

    Public Property OutputTypeB() As OutType
        Get
            Return mOutputTypeB
        End Get
        Set(ByVal Value As OutType)
            mOutputTypeB = Value
            SendInt(53, CInt(Value))
        End Set
    End Property

    Public Property AuxOutType() As OutType
        Get
            Return mAuxOutType
        End Get
        Set(ByVal Value As OutType)
            mAuxOutType = Value
            SendInt(55, CInt(Value))
        End Set
    End Property

    Public Property OutputAction() As Action
        Get
            Return mOutputAction
        End Get
        Set(ByVal Value As Action)
            mOutputAction = Value
            SendInt(56, CInt(Value))
        End Set
    End Property

    ''' <summary>
    ''' The default -1 (see New) goes out as 65535, because SendInt masks every value to 16 bits.
    ''' </summary>
    Public Property CascadeFrom() As Integer
        Get
            Return mCascadeFrom
        End Get
        Set(ByVal Value As Integer)
            mCascadeFrom = Value
            SendInt(57, CInt(Value))
        End Set
    End Property

    ''' <summary>
    ''' For a serial loop this also holds the port that SerialConfigFile passes to clsSerialDevice.
    ''' Set it before SerialConfigFile, because the device reads it only at creation.
    ''' </summary>
    Public Property PWMPeriod() As Integer
        Get
            Return mPWMPeriod
        End Get
        Set(ByVal Value As Integer)
            mPWMPeriod = Value
            SendInt(59, CInt(Value))
        End Set
    End Property

    Public Property PumpMode() As Integer
        Get
            Return mPumpMode
        End Get
        Set(ByVal Value As Integer)
            mPumpMode = Value
            SendInt(60, CInt(Value))
        End Set
    End Property

    Public Property PumpAssign() As Integer
        Get
            Return mPumpAssign
        End Get
        Set(ByVal Value As Integer)
            mPumpAssign = Value
            SendInt(61, CInt(Value))
        End Set
    End Property

    Public Property InputOffset() As Integer
        Get
            Return mInputOffset
        End Get
        Set(ByVal Value As Integer)
            mInputOffset = Value
            SendInt(62, CInt(Value))
        End Set
    End Property

    Public Property SupvShutDown() As Integer
        Get
            Return mSupvShutDown
        End Get
        Set(ByVal Value As Integer)
            mSupvShutDown = Value
            SendInt(63, CInt(Value))
        End Set
    End Property

    ''' <summary>
    ''' Every flag setter calls SendFlags, which packs all six flags anew, so register 58 always
    ''' carries the current values of the other five too.
    ''' </summary>
    Public Property CascadeEnable() As Boolean
        Get
            Return mCascadeEnable
        End Get
        Set(ByVal Value As Boolean)
            mCascadeEnable = Value
            SendFlags()
        End Set
    End Property

    Public Property CascLinear() As Boolean
        Get
            Return mCascLinear
        End Get
        Set(ByVal Value As Boolean)
            mCascLinear = Value
            SendFlags()
        End Set
    End Property

    Public Property Primary() As Boolean
        Get
            Return mPrimary
        End Get
        Set(ByVal Value As Boolean)
            mPrimary = Value
            SendFlags()
        End Set
    End Property

    Public Property mAmp0To20() As Boolean
        Get
            Return mMAmp0To20
        End Get
        Set(ByVal Value As Boolean)
            mMAmp0To20 = Value
            SendFlags()
        End Set
    End Property

    Public Property EnableCalibration() As Boolean
        Get
            Return mEnableCalibration
        End Get
        Set(ByVal Value As Boolean)
            mEnableCalibration = Value
            SendFlags()
        End Set
    End Property

    Public Property Prime() As Boolean
        Get
            Return mPrime
        End Get
        Set(ByVal Value As Boolean)
            mPrime = Value
            SendFlags()
        End Set
    End Property

    ''' <summary>
    ''' From here on the settings only update their fields and queue nothing on the bus;
    ''' AuxOutAction has no register although AuxOutType has register 55.
    ''' </summary>
    Public Property AuxOutAction() As Action
        Get
            Return mAuxOutAction
        End Get
        Set(ByVal Value As Action)
            mAuxOutAction = Value
        End Set
    End Property

    Public Property ABSAudible() As Boolean
        Get
            Return mABSAudible
        End Get
        Set(ByVal Value As Boolean)
            mABSAudible = Value
        End Set
    End Property

    Public Property ABSEnable() As Boolean
        Get
            Return mABSEnable
        End Get
        Set(ByVal Value As Boolean)
            mABSEnable = Value
        End Set
    End Property

    Public Property DEVAudible() As Boolean
        Get
            Return mDEVAudible
        End Get
        Set(ByVal Value As Boolean)
            mDEVAudible = Value
        End Set
    End Property

    Public Property DEVEnable() As Boolean
        Get
            Return mDEVEnable
        End Get
        Set(ByVal Value As Boolean)
            mDEVEnable = Value
        End Set
    End Property

    Public Property DEVHighLimit() As Single
        Get
            Return mDEVHighLimit
        End Get
        Set(ByVal Value As Single)
            mDEVHighLimit = Value
        End Set
    End Property

    Public Property DEVLowLimit() As Single
        Get
            Return mDEVLowLimit
        End Get
        Set(ByVal Value As Single)
            mDEVLowLimit = Value
        End Set
    End Property

    Public Property DisplayHighLimit() As Single
        Get
            Return mDisplayHighLimit
        End Get
        Set(ByVal Value As Single)
            mDisplayHighLimit = Value
        End Set
    End Property

    Public Property DisplayLowLimit() As Single
        Get
            Return mDisplayLowLimit
        End Get
        Set(ByVal Value As Single)
            mDisplayLowLimit = Value
        End Set
    End Property

    Public Property DisplayNumber() As Integer
        Get
            Return mDisplayNumber
        End Get
        Set(ByVal Value As Integer)
            mDisplayNumber = Value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return mDecimalPlaces
        End Get
        Set(ByVal Value As Integer)
            mDecimalPlaces = Value
        End Set
    End Property

    Public Property AgitBoostInc() As Single
        Get
            Return mAgitBoostInc
        End Get
        Set(ByVal Value As Single)
            mAgitBoostInc = Value
        End Set
    End Property

    Public Property AgitBoostStart() As Single
        Get
            Return mAgitBoostStart
        End Get
        Set(ByVal Value As Single)
            mAgitBoostStart = Value
        End Set
    End Property

    Public Property Integral() As Single
        Get
            Return mIntegral
        End Get
        Set(ByVal Value As Single)
            mIntegral = Value
        End Set
    End Property

    Public Property LpName() As String
        Get
            Return mLpName
        End Get
        Set(ByVal Value As String)
            mLpName = Value
        End Set
    End Property

    Public Property Units() As String
        Get
            Return mUnits
        End Get
        Set(ByVal Value As String)
            mUnits = Value
        End Set
    End Property

    Public Property LpNumber() As Integer
        Get
            Return mLpNumber
        End Get
        Set(ByVal Value As Integer)
            mLpNumber = Value
        End Set
    End Property

    Public Property OnModeScale() As Double
        Get
            Return mOnModeScale
        End Get
        Set(ByVal Value As Double)
            mOnModeScale = Value
        End Set
    End Property

    Public Property PumpCalFlowRate() As Double
        Get
            Return mPumpCalFlowRate
        End Get
        Set(ByVal Value As Double)
            mPumpCalFlowRate = Value
        End Set
    End Property

    Public Property PumpTotalFlowRate() As Double
        Get
            Return mPumpTotalFlowRate
        End Get
        Set(ByVal Value As Double)
            mPumpTotalFlowRate = Value
        End Set
    End Property

    Public Property RawInput() As Integer
        Get
            Return mRawInput
        End Get
        Set(ByVal Value As Integer)
            mRawInput = Value
        End Set
    End Property

    Public Property TrendColor() As Integer
        Get
            Return mTrendColor
        End Get
        Set(ByVal Value As Integer)
            mTrendColor = Value
        End Set
    End Property

    Public Property TrendHighLimit() As Single
        Get
            Return mTrendHighLimit
        End Get
        Set(ByVal Value As Single)
            mTrendHighLimit = Value
        End Set
    End Property

    Public Property TrendLowLimit() As Single
        Get
            Return mTrendLowLimit
        End Get
        Set(ByVal Value As Single)
            mTrendLowLimit = Value
        End Set
    End Property
    ''' <summary>
    ''' The defaults go straight into the fields, not through the setters. So nothing is queued and
    ''' mbUnsent stays False, and a loop that is never set is not sent when its unit is found.
    ''' </summary>
    Friend Sub New(ByVal Ctrlr As clsB310Controller, ByVal LoopNum As Integer)
        moCtrlr = Ctrlr
        miLoopNum = LoopNum
        mLpNumber = LoopNum
        meControlMode = ContMode.CM_OFF
        mCalSpanGain = 1
        mOutputMult = 100
        mNormConst = 1
        mCascadeLinearity = 1
        mCascadeFrom = -1
    End Sub

    Public Property Active() As Boolean
        Get
            Return mbActive
        End Get
        Set(ByVal Value As Boolean)
            mbActive = Value
        End Set
    End Property

    ''' <summary>
    ''' The process value: from the serial device for a loop with a serial driver, otherwise as
    ''' the unit reported it on the last poll.
    ''' </summary>
    Public Property CurrValue() As Single
        Get
            ' A serial loop's value comes from its driver whatever the unit polled. SetZero and
            ' SetSpan calibrate against this same value.
            If moSerialDev IsNot Nothing Then Return moSerialDev.PV
            Return mfCurrValue
        End Get
        Set(ByVal Value As Single)
            mfCurrValue = Value
        End Set
    End Property

    Public Property SetPoint() As Single
        Get
            Return mfSetPoint
        End Get
        Set(ByVal Value As Single)
            mfSetPoint = Value
            ' After the write has gone out, the next poll replaces mfSetPoint with what the unit
            ' reports. If the unit changes or limits the value, the getter shows the unit's value.
            SendSingle(REG_SETPOINT, Value)
        End Set
    End Property

    ''' <summary>
    ''' The output the unit drives; in manual mode the value set here is sent and the unit keeps it.
    ''' </summary>
    Public Property OutPercent() As Single
        Get
            Return mfOutPercent
        End Get
        Set(ByVal Value As Single)
            mfOutPercent = Value
            ' Only the local ControlMode is tested, so set ControlMode to CM_MANUAL before
            ' OutPercent. In any other mode the value is only stored, and the next poll without
            ' pending writes overwrites it.
            If meControlMode = ContMode.CM_MANUAL Then SendSingle(REG_OUTPERCENT, Value)
        End Set
    End Property

    Public Property ControlMode() As ContMode
        Get
            Return meControlMode
        End Get
        Set(ByVal Value As ContMode)
            meControlMode = Value
            SendInt(REG_CONTROLMODE, CInt(Value))
        End Set
    End Property

    Public Property LoopType() As LpType
        Get
            Return meLoopType
        End Get
        Set(ByVal Value As LpType)
            meLoopType = Value
            SendInt(REG_LOOPTYPE, CInt(Value))
        End Set
    End Property

    Public Property InputModule() As Integer
        Get
            Return miInputModule
        End Get
        Set(ByVal Value As Integer)
            miInputModule = Value
            ' Both halves of the packed register are resent on either setter. Module 5, device 3
            ' goes out as 5 * 256 + 3 = 1283.
            SendInt(REG_INPUTASSIGN, miInputModule * 256 + miInputDevice)
        End Set
    End Property

    Public Property InputDevice() As Integer
        Get
            Return miInputDevice
        End Get
        Set(ByVal Value As Integer)
            miInputDevice = Value
            SendInt(REG_INPUTASSIGN, miInputModule * 256 + miInputDevice)
        End Set
    End Property

    Public Property OutputModuleA() As Integer
        Get
            Return miOutputModuleA
        End Get
        Set(ByVal Value As Integer)
            miOutputModuleA = Value
            SendInt(REG_OUTPUTAASSIGN, miOutputModuleA * 256 + miOutputADevice)
        End Set
    End Property

    Public Property OutputADevice() As Integer
        Get
            Return miOutputADevice
        End Get
        Set(ByVal Value As Integer)
            miOutputADevice = Value
            SendInt(REG_OUTPUTAASSIGN, miOutputModuleA * 256 + miOutputADevice)
        End Set
    End Property

    Public Property OutputModuleB() As Integer
        Get
            Return miOutputModuleB
        End Get
        Set(ByVal Value As Integer)
            miOutputModuleB = Value
            SendInt(REG_OUTPUTBASSIGN, miOutputModuleB * 256 + miOutputBDevice)
        End Set
    End Property

    Public Property OutputBDevice() As Integer
        Get
            Return miOutputBDevice
        End Get
        Set(ByVal Value As Integer)
            miOutputBDevice = Value
            SendInt(REG_OUTPUTBASSIGN, miOutputModuleB * 256 + miOutputBDevice)
        End Set
    End Property

    Public Property AuxOutputModule() As Integer
        Get
            Return miAuxOutputModule
        End Get
        Set(ByVal Value As Integer)
            miAuxOutputModule = Value
            SendInt(REG_AUXASSIGN, miAuxOutputModule * 256 + miAuxOutputDevice)
        End Set
    End Property

    Public Property AuxOutputDevice() As Integer
        Get
            Return miAuxOutputDevice
        End Get
        Set(ByVal Value As Integer)
            miAuxOutputDevice = Value
            SendInt(REG_AUXASSIGN, miAuxOutputModule * 256 + miAuxOutputDevice)
        End Set
    End Property

    ''' <summary>
    ''' The serial driver configuration (.dcf) of a serial loop. Setting it starts the device on
    ''' the EdgePort port kept in PWMPeriod (24..31), with the driver's parameter index (0-based, the
    ''' .dcf's [Param1] is index 0) kept in InputModule for a serial input, else in OutputModuleA, as
    ''' the add-loop dialog stores them; an empty name stops it.
    ''' </summary>
    Public Property SerialConfigFile() As String
        Get
            Return msSerialConfigFile
        End Get
        Set(ByVal Value As String)
            msSerialConfigFile = Value
            ' The old device is closed first, also when the new name is the same, so reassigning a
            ' name restarts the driver.
            If moSerialDev IsNot Nothing Then
                moSerialDev.CloseDevice()
                moSerialDev = Nothing
            End If
            If Value <> "" And moCtrlr.ControlBus IsNot Nothing Then
                ' The port comes from PWMPeriod and the index from InputModule only when InputType
                ' is SER, else from OutputModuleA, so those must be set first. The +1 passes index
                ' 0 ([Param1]) as 1. Setting this value queues no bus write.
                moSerialDev = New clsSerialDevice(Value, If(mInputType = InType.SER, miInputModule, miOutputModuleA) + 1, mPWMPeriod, moCtrlr.ControlBus.SerialDevMgr)
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when the loop's serial device has stopped (no port, or no answer in three tries): the
    ''' alarm scan (Module1.TestAlarm) raises the loop's comm alarm on True.
    ''' </summary>
    Public ReadOnly Property SerialDriverStatus() As Boolean
        Get
            ' False both while the loop has no serial device and while the device reports status
            ' 0.
            Return moSerialDev IsNot Nothing AndAlso moSerialDev.Status <> 0
        End Get
    End Property

    Public Sub SendSSpHCalParams(ByVal IMax As Single, ByVal IMin As Single, ByVal dpH As Single, ByVal pH0 As Single)
        ' Without a serial device the calibration is dropped silently.
        If moSerialDev IsNot Nothing Then moSerialDev.SetCalParams(IMax, IMin, dpH, pH0)
    End Sub

    Public Function AssignInputDev(ByVal ModuleAddr As Integer, ByVal Device As Integer, ByVal ChanType As Integer) As Boolean
        ' Frees the old device on its module and writes input type 0 before the new values go out,
        ' so the old module entry is not left pointing at this loop.
        ReleaseInputDevice()
        ' The module goes into the field directly, so the InputDevice setter below sends one
        ' packed register that already holds both new halves. Using the InputModule setter here
        ' would queue an extra write with the old device.
        miInputModule = ModuleAddr
        InputDevice = Device
        ' ChanType is cast without a range check, so any integer reaches the unit as the input
        ' type.
        InputType = CType(ChanType, InType)
        AssignOnModule(ModuleAddr, Device, miLoopNum, True)
        ' Always True; nothing in the method reports a failure.
        Return True
    End Function

    Public Function AssignOutputDevA(ByVal ModuleAddr As Integer, ByVal Device As Integer, ByVal ChanType As Integer) As Boolean
        ReleaseOutputDevA()
        miOutputModuleA = ModuleAddr
        OutputADevice = Device
        OutputTypeA = CType(ChanType, OutType)
        AssignOnModule(ModuleAddr, Device, miLoopNum, False)
        Return True
    End Function

    Public Function AssignOutputDevB(ByVal ModuleAddr As Integer, ByVal Device As Integer, ByVal ChanType As Integer) As Boolean
        ReleaseOutputDevB()
        miOutputModuleB = ModuleAddr
        OutputBDevice = Device
        OutputTypeB = CType(ChanType, OutType)
        AssignOnModule(ModuleAddr, Device, miLoopNum, False)
        Return True
    End Function

    Public Function AssignAuxOutDev(ByVal ModuleAddr As Integer, ByVal Device As Integer, ByVal ChanType As Integer) As Boolean
        ' As in AssignInputDev, the module goes into the field so that the AuxOutputDevice setter
        ' sends module and device together. No previous aux device is released here.
        miAuxOutputModule = ModuleAddr
        AuxOutputDevice = Device
        AuxOutType = CType(ChanType, OutType)
        AssignOnModule(ModuleAddr, Device, miLoopNum, False)
        Return True
    End Function

    ''' <summary>
    ''' Frees the input device on its module and clears the assignment (no input type).
    ''' </summary>
    Public Sub ReleaseInputDevice()
        ' Only the module's record and the type are cleared; InputModule and InputDevice keep
        ' their old values and are not resent.
        AssignOnModule(miInputModule, miInputDevice, -1, True)
        ' The type is written only when it changes, so releasing an already free input queues no
        ' write.
        If mInputType <> InType.NoInpType Then InputType = InType.NoInpType
    End Sub

    Public Sub ReleaseOutputDevA()
        AssignOnModule(miOutputModuleA, miOutputADevice, -1, False)
        If mOutputTypeA <> OutType.OutputTypeNotSet Then OutputTypeA = OutType.OutputTypeNotSet
    End Sub

    Public Sub ReleaseOutputDevB()
        AssignOnModule(miOutputModuleB, miOutputBDevice, -1, False)
        If mOutputTypeB <> OutType.OutputTypeNotSet Then OutputTypeB = OutType.OutputTypeNotSet
    End Sub

    ''' <summary>
    ''' Calibrates the zero: the offset is moved so that the present reading becomes Value.
    ''' </summary>
    Public Sub SetZero(ByVal Value As Single)
        ' Zero offset worked example: zero 0, reading 6.8, wanted 7.0 gives ZeroStandard 0 + (7.0
        ' - 6.8) = 0.2, and the setter sends it to register 40.
        ZeroStandard = mZeroStandard + (Value - CurrValue)
    End Sub

    ''' <summary>
    ''' Calibrates the span: the gain is scaled so that the present reading becomes Value, the zero
    ''' staying where it is.
    ''' </summary>
    Public Sub SetSpan(ByVal Value As Single)
        Dim fReading As Single = CurrValue - mZeroStandard
        ' Span worked example: gain 1, zero 0.2, reading 10.2, wanted 10.0. Here fReading = 10.0
        ' and the new gain is 1 * (10.0 - 0.2) / 10.0 = 0.98. When the reading equals the zero,
        ' the gain is left unchanged, so there is no division by zero.
        If fReading <> 0 Then CalSpanGain = mCalSpanGain * (Value - mZeroStandard) / fReading
    End Sub

    ''' <summary>
    ''' The gas index (0..3) that the gas-mix flow loop LoopNum feeds, or -1 when it is not one:
    ''' the mapping of the operator program's GetMixLoopGas, from the controller's gas-mix mode and
    ''' number of TMFCs.
    ''' </summary>
    Public Function GetMixLoopGas(ByVal LoopNum As Integer) As Integer
        ' The answer is for the loop numbered LoopNum of the same controller, not for this
        ' instance, so it can be called on any loop.
        Dim oLoop As clsB310Loop = moCtrlr.Loops(LoopNum)
        If moCtrlr.ControllerMode = "Fermentation" Or oLoop.LoopType <> LpType.LT_MIX Then Return -1
        Dim iInDev As Integer = oLoop.InputDevice
        Dim iTMFCs As Integer = moCtrlr.GetNumTMFCs
        ' Input device 3 gives -1 in every gas-mix mode.
        If iInDev = 3 Then Return -1
        Select Case moCtrlr.GasMixMode
            Case 5
                ' Mode 5 with two or more TMFCs maps devices 4..7 to 3..0; for example, device 6
                ' gives 1.
                If iTMFCs > 1 Then Return If(iInDev >= 4 And iInDev <= 7, 7 - iInDev, -1)
            Case 3
                ' Mode 3 with exactly two TMFCs gives device 4 -> 1 and 5 -> 2. With more than
                ' two, 5 -> 2 and 6 -> 1. With fewer than two, the case falls through to -1.
                If iTMFCs = 2 Then Return If(iInDev = 4, 1, If(iInDev = 5, 2, -1))
                If iTMFCs > 2 Then Return If(iInDev = 5, 2, If(iInDev = 6, 1, -1))
            Case 4
                ' Mode 4 with two or more TMFCs maps devices 4..6 to 3..1.
                If iTMFCs > 1 Then Return If(iInDev >= 4 And iInDev <= 6, 7 - iInDev, -1)
            Case 1
                If iInDev = 4 Or iInDev = 5 Then
                    ' Mode 1 maps devices 4 and 5 to 3 and 2, but only with three or four TMFCs;
                    ' devices 6 (three TMFCs) or 7 (four TMFCs) give 0.
                    If iTMFCs = 3 Or iTMFCs = 4 Then Return 7 - iInDev
                ElseIf (iInDev = 6 And iTMFCs = 3) Or (iInDev = 7 And iTMFCs = 4) Then
                    Return 0
                End If
        End Select
        ' Any other mode, or any device and TMFC count not matched above, gives -1.
        Return -1
    End Function

    ''' <summary>
    ''' Marks the device on its module as used by LoopNum (-1 frees it); addresses outside the
    ''' module range are left alone.
    ''' </summary>
    Private Sub AssignOnModule(ByVal ModuleAddr As Integer, ByVal Device As Integer, ByVal LoopNum As Integer, ByVal IsInput As Boolean)
        ' Device numbers outside 0..31 are ignored inside SetInputAssign and SetOutputAssign. A
        ' LoopNum of -1 marks the device free again.
        Dim oMod As clsB310HdwModule = moCtrlr.HdwModules(ModuleAddr)
        If oMod Is Nothing Then Exit Sub
        If IsInput Then
            oMod.SetInputAssign(Device, LoopNum)
        Else
            oMod.SetOutputAssign(Device, LoopNum)
        End If
    End Sub

    Private Sub SendSingle(ByVal Offset As Integer, ByVal Value As Single)
        ' The bytes come out of GetBytes in memory order. On a little-endian machine, bytes 2 and
        ' 3 are the high word, sent first to match RegsToSingle. Example: 1.0 gives bytes 0, 0,
        ' 128, 63 and registers {16256, 0}.
        Dim b() As Byte = BitConverter.GetBytes(Value)
        QueueWrite(Offset, New Integer() {b(2) + 256 * b(3), b(0) + 256 * b(1)})
    End Sub

    Private Sub SendInt(ByVal Offset As Integer, ByVal Value As Integer)
        ' Masking keeps the value within one register: -1 goes out as 65535 and 70000 as 4464.
        QueueWrite(Offset, New Integer() {Value And &HFFFF})
    End Sub

    Private Sub SendFlags()
        Dim iFlags As Integer = 0
        If mCascadeEnable Then iFlags = iFlags Or 1
        If mCascLinear Then iFlags = iFlags Or 2
        If mPrimary Then iFlags = iFlags Or 4
        If mmAmp0To20 Then iFlags = iFlags Or 8
        If mEnableCalibration Then iFlags = iFlags Or 16
        If mPrime Then iFlags = iFlags Or 32
        ' Example: CascadeEnable and Primary set, the rest clear, gives 1 Or 4 = 5 in register 58.
        SendInt(REG_FLAGS, iFlags)
    End Sub

    Private Sub QueueWrite(ByVal Offset As Integer, ByVal Regs() As Integer)
        Dim oBus As clsB310ControlBus = moCtrlr.ControlBus
        ' Before the unit has answered a probe, nothing is queued and the pending count is left
        ' alone. The mark makes ProbeUnit send the whole block via GetSettingsBlock once the unit
        ' is found.
        If oBus Is Nothing OrElse moCtrlr.UnitType = -1 Then
            mbUnsent = True
            Exit Sub
        End If
        ' Counted before the write is queued, so the bus thread cannot call WriteDone before the
        ' increment. Interlocked is used because the caller's thread and the bus thread both
        ' change the count.
        Interlocked.Increment(miPendingWrites)
        ' Absolute register = 256 + loop * 64 + offset. Example: loop 3's setpoint is 256 + 192 +
        ' 2 = 450. Passing Me makes the bus call WriteDone after sending, even when the send
        ' fails.
        oBus.QueueWrite(moCtrlr.ControllerNumber, clsB310ControlBus.LOOP_BASE + miLoopNum * clsB310ControlBus.LOOP_SIZE + Offset, Regs, Me)
    End Sub

    ''' <summary>
    ''' Called by the bus once a queued write of this loop has gone out (or failed).
    ''' </summary>
    Friend Sub WriteDone()
        ' Each call matches one increment in QueueWrite. Writes queued with no owner, such as the
        ' settings block, leave the count unchanged.
        Interlocked.Decrement(miPendingWrites)
    End Sub

    ''' <summary>
    ''' Takes the first registers of the loop block as the unit returned them on a poll.
    ''' </summary>
    Friend Sub UpdateFromPoll(ByVal Regs() As Integer)
        ' The reading is the unit's own and is never written from here, so it is taken even while
        ' writes are pending.
        mfCurrValue = clsB310ControlBus.RegsToSingle(Regs, REG_CURRVALUE)
        ' While writes are pending, the unit still holds the old values. Taking them now would
        ' briefly revert a setpoint or mode that was just set here.
        If miPendingWrites > 0 Then Exit Sub
        mfOutPercent = clsB310ControlBus.RegsToSingle(Regs, REG_OUTPERCENT)
        mfSetPoint = clsB310ControlBus.RegsToSingle(Regs, REG_SETPOINT)
        meControlMode = CType(Regs(REG_CONTROLMODE), ContMode)
        ' Register values arrive as 0..65535. Values above 32767 are sign-extended, so 65535
        ' becomes LT_NONE (-1) while, for example, 20 stays CALC.
        meLoopType = CType(If(Regs(REG_LOOPTYPE) > 32767, Regs(REG_LOOPTYPE) - 65536, Regs(REG_LOOPTYPE)), LpType)
    End Sub

    ''' <summary>
    ''' The whole controller-side block (registers 2..63, the unit's own values left out) for
    ''' sending the settings held here to a unit that has just been found.
    ''' </summary>
    Friend ReadOnly Property HasUnsentSettings() As Boolean
        Get
            ' mbUnsent is set by QueueWrite when the unit is absent and cleared only by
            ' GetSettingsBlock.
            Return mbUnsent
        End Get
    End Property

    Friend Function GetSettingsBlock() As Integer()
        ' Cleared as soon as the block is built, so each found unit gets the block once. Setters
        ' called after the unit is found queue their writes directly instead.
        mbUnsent = False
        ' Entries 0 and 1, the CurrValue slot, stay 0; the unit's own reading is not part of what
        ' is sent.
        Dim regs(clsB310ControlBus.LOOP_SIZE - 1) As Integer
        Dim b() As Byte
        ' This order must match the setter offsets: element i goes to registers 8 + 2i and 9 + 2i,
        ' so PGain lands at 8 and ABSHighLimit at 46.
        Dim singles() As Single = {mPGain, mIGain, mDGain, mSPLowLimit, mSPHighLimit, mDeadBand, mFilterGain, mFilterBand, mCascadeGain, mCascadeOffset, mCascadeLoLim, mCascadeHiLim, mCascadeLinearity, mOutputMult, mNormConst, mCalSpanGain, mZeroStandard, mSensitivity, mABSLowLimit, mABSHighLimit}
        Dim i As Integer
        For i = 0 To singles.Length - 1
            b = BitConverter.GetBytes(singles(i))
            ' Same word order as SendSingle: the high word in the lower register.
            regs(8 + i * 2) = b(2) + 256 * b(3)
            regs(9 + i * 2) = b(0) + 256 * b(1)
        Next
        b = BitConverter.GetBytes(mfSetPoint)
        regs(REG_SETPOINT) = b(2) + 256 * b(3)
        regs(REG_SETPOINT + 1) = b(0) + 256 * b(1)
        b = BitConverter.GetBytes(mfOutPercent)
        regs(REG_OUTPERCENT) = b(2) + 256 * b(3)
        regs(REG_OUTPERCENT + 1) = b(0) + 256 * b(1)
        regs(REG_CONTROLMODE) = CInt(meControlMode)
        regs(REG_LOOPTYPE) = CInt(meLoopType)
        regs(REG_INPUTASSIGN) = miInputModule * 256 + miInputDevice
        regs(49) = CInt(mInputType)
        regs(REG_OUTPUTAASSIGN) = miOutputModuleA * 256 + miOutputADevice
        regs(51) = CInt(mOutputTypeA)
        regs(REG_OUTPUTBASSIGN) = miOutputModuleB * 256 + miOutputBDevice
        regs(53) = CInt(mOutputTypeB)
        regs(REG_AUXASSIGN) = miAuxOutputModule * 256 + miAuxOutputDevice
        regs(55) = CInt(mAuxOutType)
        regs(56) = CInt(mOutputAction)
        ' Masked like SendInt, so CascadeFrom's default -1 is stored as 65535.
        regs(57) = mCascadeFrom And &HFFFF
        regs(59) = mPWMPeriod And &HFFFF
        regs(60) = mPumpMode And &HFFFF
        regs(61) = mPumpAssign And &HFFFF
        regs(62) = mInputOffset And &HFFFF
        regs(63) = mSupvShutDown And &HFFFF
        ' Same bit layout as SendFlags, so a block and a single flag write agree on register 58.
        regs(REG_FLAGS) = (If(mCascadeEnable, 1, 0) Or If(mCascLinear, 2, 0) Or If(mPrimary, 4, 0) Or If(mmAmp0To20, 8, 0) Or If(mEnableCalibration, 16, 0) Or If(mPrime, 32, 0))
        Return regs
    End Function

End Class
