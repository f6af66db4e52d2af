''' <summary>
''' Holds the configuration of one control loop as a flat set of private fields. Each field is
''' exposed through a plain get/set property that stores or returns the value with no validation and
''' no side effects. The constructor takes the loop name and gives nearly every field a starting
''' value, so a new instance can be serialized at once. LpCfgString reads the fields directly, not
''' through the properties, and turns them into Name=value lines separated by CRLF. The serial
''' config file path is kept beside the other settings and only reaches that output when the loop
''' type is LT_SERIAL, where it replaces the numeric loop type.
''' </summary>
Public Class clsLoopConfig

#Region " Loop Config Property Declarations "

    ' Property variables
    Private mLpName As String
    ''' <summary>
    ''' Not set by the constructor, so it stays 0 until LoopNumber is assigned. LpCfgString writes
    ''' it under the key Loopnumber, which matches neither this field name nor the property name.
    ''' </summary>
    Private mLpNumber As Integer
    Private mSetpoint As Single
    Private mUnits As String
    ''' <summary>
    ''' Left at 0 by the constructor; only the DispNum property or direct assignment changes it.
    ''' </summary>
    Private mDispNum As Integer
    Private mActive As Integer
    ''' <summary>
    ''' Enum-typed fields such as this one are written by LpCfgString as their underlying integer
    ''' value, not their member name, because VB's &amp; operator converts an enum through its
    ''' numeric type. Reordering or renumbering the clsB310Loop enums would therefore change the
    ''' text produced for existing settings.
    ''' </summary>
    Private mAuxOutAction As B310CTRL.clsB310Loop.Action
    ''' <summary>
    ''' Starts at -1, as do the input, output A, output B and aux device and module fields.
    ''' LpCfgString writes the -1 literally.
    ''' </summary>
    Private mAuxOutputDevice As Integer
    Private mAuxOutputModule As Integer
    Private mAuxOutType As B310CTRL.clsB310Loop.OutType
    ''' <summary>
    ''' One of the only two Double fields, with mTotalFlowRate. Every other numeric setting is
    ''' Single or Integer, so these two keep more significant digits when converted to text.
    ''' </summary>
    Private mCalFlowRate As Double
    ''' <summary>
    ''' The constructor does not set this field, so it starts at 0, unlike most of the other gain
    ''' settings.
    ''' </summary>
    Private mCalSpanGain As Single
    Private mCascadeFrom As Integer
    ''' <summary>
    ''' An Integer flag, not a Boolean. The constructor starts it at -1, while the ABS and DEV
    ''' enable flags start at 0.
    ''' </summary>
    Private mCascadeEnable As Integer
    Private mCascadeGain As Single
    Private mCascadeLinear As Integer
    ''' <summary>
    ''' Together with mCascadeHighLimit this starts as the range 0 to 100. Nothing in this class
    ''' keeps low at or below high.
    ''' </summary>
    Private mCascadeLowLimit As Single
    Private mCascadeHighLimit As Single
    Private mCascadeOffset As Single
    ''' <summary>
    ''' Starts as CM_OFF, so a freshly built configuration describes a loop whose control mode is
    ''' off.
    ''' </summary>
    Private mControlMode As B310CTRL.clsB310Loop.ContMode
    Private mDeadband As Single
    Private mDecimalPlaces As Integer
    Private mDisplayLowLimit As Single
    Private mDisplayHighLimit As Single
    Private mDGain As Single
    Private mIGain As Single
    Private mEnableCalibration As Integer
    Private mInputDevice As Integer
    Private mInputModule As Integer
    ''' <summary>
    ''' An Integer, whereas mCascadeOffset and the other offset-like settings are Single. Fractional
    ''' values cannot be stored here.
    ''' </summary>
    Private mInputOffset As Integer
    Private mInputType As B310CTRL.clsB310Loop.InType
    ''' <summary>
    ''' Besides holding the loop type, this field decides how LpCfgString writes its LoopType line.
    ''' </summary>
    Private mLoopType As B310CTRL.clsB310Loop.LpType
    ''' <summary>
    ''' The field name has a doubled leading m because the public property itself is called
    ''' mAmp0To20. Renaming either one must keep the two names distinct.
    ''' </summary>
    Private mmAmp0To20 As Integer
    Private mNormConst As Single
    Private mOnModeScale As Single
    Private mOutputAction As B310CTRL.clsB310Loop.Action
    Private mOutputADevice As Integer
    Private mOutputBDevice As Integer
    Private mOutputModuleA As Integer
    Private mOutputModuleB As Integer
    Private mOutputMult As Single
    Private mOutputTypeA As B310CTRL.clsB310Loop.OutType
    Private mOutputTypeB As B310CTRL.clsB310Loop.OutType
    Private mOutPercent As Single
    Private mPGain As Single
    Private mPrimary1 As Integer
    Private mPumpAsgn As Integer
    Private mPumpMode As Integer
    ''' <summary>
    ''' Not initialized by the constructor, so it is 0 until PWMPeriod is set.
    ''' </summary>
    Private mPWMPeriod As Integer
    Private mRawInput As Integer
    Private mSensitivity As Single
    Private mSetpointLowLimit As Single
    Private mSetpointHighLimit As Single
    Private mTotalFlowRate As Double
    Private mZeroStandard As Single
    Private mAgitBoostStart As Single
    Private mAgitBoostInc As Single
    Private mABSLow As Single
    Private mABSHigh As Single
    Private mABSEnable As Integer
    Private mABSAudible As Integer
    Private mDEVLow As Single
    Private mDEVHigh As Single
    Private mDEVEnable As Integer
    Private mDEVAudible As Integer
    ''' <summary>
    ''' Kept as a String, not a number. It starts as the text "255" and is written verbatim by
    ''' LpCfgString.
    ''' </summary>
    Private mShutDown As String
    Private mTrendPosition As Integer
    Private mTrendColor As Integer
    Private mTrendHigh As Single
    Private mTrendLow As Single
    Private mTrendSampleRate As Integer
    Private mFilterBand As Single
    Private mFilterGain As Single
    ''' <summary>
    ''' Stays Nothing until SerialConfigFile is assigned. The constructor leaves it untouched.
    ''' </summary>
    Private msSerCfgFile As String

#End Region

    ''' <summary>
    ''' The getters here use either assignment to the property name or Return. Both forms give the
    ''' same result, and no setter in this class checks or adjusts the value it stores.
    ''' </summary>
    Public Property LpName() As String
        Get
            LpName = mLpName
        End Get
        Set(ByVal Value As String)
            mLpName = Value
        End Set
    End Property

    Public Property LoopNumber() As Integer
        Get
            LoopNumber = mLpNumber
        End Get
        Set(ByVal Value As Integer)
            mLpNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Not clamped to SetpointLowLimit or SetpointHighLimit here. Any Single is stored as given.
    ''' </summary>
    Public Property Setpoint() As Single
        Get
            Setpoint = mSetpoint
        End Get
        Set(ByVal Value As Single)
            mSetpoint = Value
        End Set
    End Property

    Public Property Units() As String
        Get
            Units = mUnits
        End Get
        Set(ByVal Value As String)
            mUnits = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes mDispNum, the field the constructor leaves at 0.
    ''' </summary>
    Public Property DispNum() As Integer
        Get
            Return mDispNum
        End Get
        Set(ByVal Value As Integer)
            mDispNum = Value
        End Set
    End Property

    Public Property Active() As Integer
        Get
            Active = mActive
        End Get
        Set(ByVal Value As Integer)
            mActive = Value
        End Set
    End Property

    Public Property AuxOutAction() As B310CTRL.clsB310Loop.Action
        Get
            AuxOutAction = mAuxOutAction
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.Action)
            mAuxOutAction = Value
        End Set
    End Property

    Public Property AuxOutputDevice() As Integer
        Get
            AuxOutputDevice = mAuxOutputDevice
        End Get
        Set(ByVal Value As Integer)
            mAuxOutputDevice = Value
        End Set
    End Property

    Public Property AuxOutputModule() As Integer
        Get
            AuxOutputModule = mAuxOutputModule
        End Get
        Set(ByVal Value As Integer)
            mAuxOutputModule = Value
        End Set
    End Property

    Public Property AuxOutType() As B310CTRL.clsB310Loop.OutType
        Get
            AuxOutType = mAuxOutType
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.OutType)
            mAuxOutType = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a Double field, so values keep Double precision through this property and into the
    ''' serialized text.
    ''' </summary>
    Public Property CalFlowRate() As Double
        Get
            CalFlowRate = mCalFlowRate
        End Get
        Set(ByVal Value As Double)
            mCalFlowRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 until it is set, because the constructor does not assign mCalSpanGain.
    ''' </summary>
    Public Property CalSpanGain() As Single
        Get
            Return mCalSpanGain
        End Get
        Set(ByVal Value As Single)
            mCalSpanGain = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1. LpCfgString writes the number as stored, without checking it against any loop
    ''' list.
    ''' </summary>
    Public Property CascadeFrom() As Integer
        Get
            CascadeFrom = mCascadeFrom
        End Get
        Set(ByVal Value As Integer)
            mCascadeFrom = Value
        End Set
    End Property
    Public Property CascadeEnable() As Integer
        Get
            CascadeEnable = mCascadeEnable
        End Get
        Set(ByVal Value As Integer)
            mCascadeEnable = Value
        End Set
    End Property

    Public Property CascadeGain() As Single
        Get
            CascadeGain = mCascadeGain
        End Get
        Set(ByVal Value As Single)
            mCascadeGain = Value
        End Set
    End Property

    Public Property CascadeLinear() As Integer
        Get
            CascadeLinear = mCascadeLinear
        End Get
        Set(ByVal Value As Integer)
            mCascadeLinear = Value
        End Set
    End Property

    Public Property CascadeLowLimit() As Single
        Get
            CascadeLowLimit = mCascadeLowLimit
        End Get
        Set(ByVal Value As Single)
            mCascadeLowLimit = Value
        End Set
    End Property

    Public Property CascadeHighLimit() As Single
        Get
            CascadeHighLimit = mCascadeHighLimit
        End Get
        Set(ByVal Value As Single)
            mCascadeHighLimit = Value
        End Set
    End Property

    Public Property CascadeOffset() As Single
        Get
            CascadeOffset = mCascadeOffset
        End Get
        Set(ByVal Value As Single)
            mCascadeOffset = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the clsB310Loop.ContMode enum. In LpCfgString output the mode appears as its integer
    ''' value.
    ''' </summary>
    Public Property ControlMode() As B310CTRL.clsB310Loop.ContMode
        Get
            ControlMode = mControlMode
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.ContMode)
            mControlMode = Value
        End Set
    End Property

    Public Property Deadband() As Single
        Get
            Deadband = mDeadband
        End Get
        Set(ByVal Value As Single)
            mDeadband = Value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            DecimalPlaces = mDecimalPlaces
        End Get
        Set(ByVal Value As Integer)
            mDecimalPlaces = Value
        End Set
    End Property

    Public Property DisplayLowLimit() As Single
        Get
            DisplayLowLimit = mDisplayLowLimit
        End Get
        Set(ByVal Value As Single)
            mDisplayLowLimit = Value
        End Set
    End Property

    Public Property DisplayHighLimit() As Single
        Get
            DisplayHighLimit = mDisplayHighLimit
        End Get
        Set(ByVal Value As Single)
            mDisplayHighLimit = Value
        End Set
    End Property

    Public Property IGain() As Single
        Get
            IGain = mIGain
        End Get
        Set(ByVal Value As Single)
            mIGain = Value
        End Set
    End Property
    Public Property FilterGain() As Single
        Get
            FilterGain = mFilterGain
        End Get
        Set(ByVal Value As Single)
            mFilterGain = Value
        End Set
    End Property
    Public Property FilterBand() As Single
        Get
            Return mFilterBand
        End Get
        Set(ByVal Value As Single)
            mFilterBand = Value
        End Set
    End Property
    Public Property DGain() As Single
        Get
            DGain = mDGain
        End Get
        Set(ByVal Value As Single)
            mDGain = Value
        End Set
    End Property

    Public Property EnableCalibration() As Integer
        Get
            EnableCalibration = mEnableCalibration
        End Get
        Set(ByVal Value As Integer)
            mEnableCalibration = Value
        End Set
    End Property

    Public Property InputDevice() As Integer
        Get
            InputDevice = mInputDevice
        End Get
        Set(ByVal Value As Integer)
            mInputDevice = Value
        End Set
    End Property

    Public Property InputModule() As Integer
        Get
            InputModule = mInputModule
        End Get
        Set(ByVal Value As Integer)
            mInputModule = Value
        End Set
    End Property

    Public Property InputOffset() As Integer
        Get
            InputOffset = mInputOffset
        End Get
        Set(ByVal Value As Integer)
            mInputOffset = Value
        End Set
    End Property

    Public Property InputType() As B310CTRL.clsB310Loop.InType
        Get
            InputType = mInputType
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.InType)
            mInputType = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing this to or from LT_SERIAL changes what LpCfgString writes on the LoopType line:
    ''' either the serial config file path or the numeric type.
    ''' </summary>
    Public Property LoopType() As B310CTRL.clsB310Loop.LpType
        Get
            LoopType = mLoopType
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.LpType)
            mLoopType = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name matches the serialization key "mAmp0To20", while its backing field carries
    ''' an extra m.
    ''' </summary>
    Public Property mAmp0To20() As Integer
        Get
            mAmp0To20 = mmAmp0To20
        End Get
        Set(ByVal Value As Integer)
            mmAmp0To20 = Value
        End Set
    End Property

    Public Property NormConst() As Single
        Get
            NormConst = mNormConst
        End Get
        Set(ByVal Value As Single)
            mNormConst = Value
        End Set
    End Property

    Public Property OnModeScale() As Single
        Get
            OnModeScale = mOnModeScale
        End Get
        Set(ByVal Value As Single)
            mOnModeScale = Value
        End Set
    End Property

    Public Property OutputAction() As B310CTRL.clsB310Loop.Action
        Get
            OutputAction = mOutputAction
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.Action)
            mOutputAction = Value
        End Set
    End Property

    Public Property OutputADevice() As Integer
        Get
            OutputADevice = mOutputADevice
        End Get
        Set(ByVal Value As Integer)
            mOutputADevice = Value
        End Set
    End Property

    Public Property OutputBDevice() As Integer
        Get
            OutputBDevice = mOutputBDevice
        End Get
        Set(ByVal Value As Integer)
            mOutputBDevice = Value
        End Set
    End Property

    Public Property OutputModuleA() As Integer
        Get
            OutputModuleA = mOutputModuleA
        End Get
        Set(ByVal Value As Integer)
            mOutputModuleA = Value
        End Set
    End Property

    Public Property OutputModuleB() As Integer
        Get
            OutputModuleB = mOutputModuleB
        End Get
        Set(ByVal Value As Integer)
            mOutputModuleB = Value
        End Set
    End Property

    Public Property OutputMult() As Single
        Get
            OutputMult = mOutputMult
        End Get
        Set(ByVal Value As Single)
            mOutputMult = Value
        End Set
    End Property

    Public Property OutputTypeA() As B310CTRL.clsB310Loop.OutType
        Get
            OutputTypeA = mOutputTypeA
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.OutType)
            mOutputTypeA = Value
        End Set
    End Property

    Public Property OutputTypeB() As B310CTRL.clsB310Loop.OutType
        Get
            OutputTypeB = mOutputTypeB
        End Get
        Set(ByVal Value As B310CTRL.clsB310Loop.OutType)
            mOutputTypeB = Value
        End Set
    End Property

    Public Property OutPercent() As Single
        Get
            OutPercent = mOutPercent
        End Get
        Set(ByVal Value As Single)
            mOutPercent = Value
        End Set
    End Property

    Public Property PGain() As Single
        Get
            PGain = mPGain
        End Get
        Set(ByVal Value As Single)
            mPGain = Value
        End Set
    End Property

    Public Property Primary1() As Integer
        Get
            Primary1 = mPrimary1
        End Get
        Set(ByVal Value As Integer)
            mPrimary1 = Value
        End Set
    End Property

    Public Property PumpAsgn() As Integer
        Get
            PumpAsgn = mPumpAsgn
        End Get
        Set(ByVal Value As Integer)
            mPumpAsgn = Value
        End Set
    End Property

    Public Property PumpMode() As Integer
        Get
            PumpMode = mPumpMode
        End Get
        Set(ByVal Value As Integer)
            mPumpMode = Value
        End Set
    End Property
    Public Property PWMPeriod() As Integer
        Get
            Return mPWMPeriod
        End Get
        Set(ByVal Value As Integer)
            mPWMPeriod = Value
        End Set
    End Property

    Public Property RawInput() As Integer
        Get
            RawInput = mRawInput
        End Get
        Set(ByVal Value As Integer)
            mRawInput = Value
        End Set
    End Property

    Public Property Sensitivity() As Single
        Get
            Sensitivity = mSensitivity
        End Get
        Set(ByVal Value As Single)
            mSensitivity = Value
        End Set
    End Property

    ''' <summary>
    ''' This limit and SetpointHighLimit start at 0 and 100. Neither setter compares itself with the
    ''' other or with the current setpoint.
    ''' </summary>
    Public Property SetpointLowLimit() As Single
        Get
            SetpointLowLimit = mSetpointLowLimit
        End Get
        Set(ByVal Value As Single)
            mSetpointLowLimit = Value
        End Set
    End Property

    Public Property SetpointHighLimit() As Single
        Get
            SetpointHighLimit = mSetpointHighLimit
        End Get
        Set(ByVal Value As Single)
            mSetpointHighLimit = Value
        End Set
    End Property

    Public Property TotalFlowRate() As Double
        Get
            TotalFlowRate = mTotalFlowRate
        End Get
        Set(ByVal Value As Double)
            mTotalFlowRate = Value
        End Set
    End Property

    Public Property ZeroStandard() As Single
        Get
            ZeroStandard = mZeroStandard
        End Get
        Set(ByVal Value As Single)
            mZeroStandard = Value
        End Set
    End Property

    Public Property AgitBoostStart() As Single
        Get
            AgitBoostStart = mAgitBoostStart
        End Get
        Set(ByVal Value As Single)
            mAgitBoostStart = Value
        End Set
    End Property

    Public Property AgitBoostInc() As Single
        Get
            AgitBoostInc = mAgitBoostInc
        End Get
        Set(ByVal Value As Single)
            mAgitBoostInc = Value
        End Set
    End Property


    ''' <summary>
    ''' ABSLow and ABSHigh start at 0 and 100, the same span as the display and trend defaults.
    ''' </summary>
    Public Property ABSLow() As Single
        Get
            ABSLow = mABSLow
        End Get
        Set(ByVal Value As Single)
            mABSLow = Value
        End Set
    End Property

    Public Property ABSHigh() As Single
        Get
            ABSHigh = mABSHigh
        End Get
        Set(ByVal Value As Single)
            mABSHigh = Value
        End Set
    End Property

    Public Property ABSEnable() As Integer
        Get
            ABSEnable = mABSEnable
        End Get
        Set(ByVal Value As Integer)
            mABSEnable = Value
        End Set
    End Property

    Public Property ABSAudible() As Integer
        Get
            ABSAudible = mABSAudible
        End Get
        Set(ByVal Value As Integer)
            mABSAudible = Value
        End Set
    End Property

    ''' <summary>
    ''' Both DEV limits start at the same value, 5, unlike the ABS pair.
    ''' </summary>
    Public Property DEVLow() As Single
        Get
            DEVLow = mDEVLow
        End Get
        Set(ByVal Value As Single)
            mDEVLow = Value
        End Set
    End Property

    Public Property DEVHigh() As Single
        Get
            DEVHigh = mDEVHigh
        End Get
        Set(ByVal Value As Single)
            mDEVHigh = Value
        End Set
    End Property

    Public Property DEVEnable() As Integer
        Get
            DEVEnable = mDEVEnable
        End Get
        Set(ByVal Value As Integer)
            mDEVEnable = Value
        End Set
    End Property

    Public Property DEVAudible() As Integer
        Get
            DEVAudible = mDEVAudible
        End Get
        Set(ByVal Value As Integer)
            mDEVAudible = Value
        End Set
    End Property

    ''' <summary>
    ''' Whatever text is stored here goes straight into the ShutDown line of LpCfgString, without
    ''' any numeric conversion.
    ''' </summary>
    Public Property ShutDown() As String
        Get
            ShutDown = mShutDown
        End Get
        Set(ByVal Value As String)
            mShutDown = Value
        End Set
    End Property

    Public Property TrendPosition() As Integer
        Get
            TrendPosition = mTrendPosition
        End Get
        Set(ByVal Value As Integer)
            mTrendPosition = Value
        End Set
    End Property

    Public Property TrendColor() As Integer
        Get
            TrendColor = mTrendColor
        End Get
        Set(ByVal Value As Integer)
            mTrendColor = Value
        End Set
    End Property

    Public Property TrendHigh() As Single
        Get
            TrendHigh = mTrendHigh
        End Get
        Set(ByVal Value As Single)
            mTrendHigh = Value
        End Set
    End Property

    Public Property TrendLow() As Single
        Get
            TrendLow = mTrendLow
        End Get
        Set(ByVal Value As Single)
            mTrendLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 30. This property and the other trend settings are stored only here and written
    ''' out by LpCfgString.
    ''' </summary>
    Public Property TrendSampleRate() As Integer
        Get
            TrendSampleRate = mTrendSampleRate
        End Get
        Set(ByVal Value As Integer)
            mTrendSampleRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Name is stored as given, including Nothing. Each other field assigned below gets a fixed
    ''' starting value. mLpNumber, mDispNum, mCalSpanGain, mPWMPeriod and msSerCfgFile are left at
    ''' their type defaults of 0 or Nothing.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        MyBase.New()
        mLpName = Name
        ' Units starts as the literal text "None", not as an empty string.
        mUnits = "None"
        mSetpoint = 0.0
        mActive = 0
        mAuxOutAction = B310CTRL.clsB310Loop.Action.AC_DIRECT
        mAuxOutputDevice = -1
        mAuxOutputModule = -1
        mAuxOutType = B310CTRL.clsB310Loop.OutType.Current
        mCalFlowRate = 0.0
        mCascadeFrom = -1
        mCascadeEnable = -1
        mCascadeGain = 1.0
        mCascadeLinear = 1
        mCascadeLowLimit = 0.0
        mCascadeHighLimit = 100.0
        mCascadeOffset = 0.0
        mControlMode = B310CTRL.clsB310Loop.ContMode.CM_OFF
        mDeadband = 0.0
        mDecimalPlaces = 1
        mDisplayLowLimit = 0.0
        mDisplayHighLimit = 100.0
        mDGain = 0.0
        mIGain = 0.0
        mFilterBand = 0.0
        ' The Integer literal 1 is widened to Single on assignment, so FilterGain reads back as
        ' 1.0.
        mFilterGain = 1
        mEnableCalibration = 0
        mInputDevice = -1
        mInputModule = -1
        mInputOffset = 0
        mInputType = B310CTRL.clsB310Loop.InType.AInput
        ' Starting as LT_NONE means LpCfgString writes a numeric loop type until LoopType is set
        ' to LT_SERIAL.
        mLoopType = LT_NONE
        mmAmp0To20 = 0
        mNormConst = 100.0
        mOnModeScale = 20.0
        mOutputAction = B310CTRL.clsB310Loop.Action.AC_DIRECT
        mOutputADevice = -1
        mOutputBDevice = -1
        mOutputModuleA = -1
        mOutputModuleB = -1
        mOutputMult = 100.0
        mOutputTypeA = B310CTRL.clsB310Loop.OutType.Current
        mOutputTypeB = B310CTRL.clsB310Loop.OutType.Current
        mOutPercent = 0.0
        mPGain = 0.0
        mPrimary1 = 1
        mPumpAsgn = 0
        mPumpMode = 0
        mRawInput = 0
        mSensitivity = 50.0
        mSetpointLowLimit = 0.0
        mSetpointHighLimit = 100.0
        mTotalFlowRate = 0.0
        mZeroStandard = 0.0
        mAgitBoostStart = 0.0
        mAgitBoostInc = 0.0
        mABSLow = 0.0
        mABSHigh = 100.0
        mABSEnable = 0
        mABSAudible = 0
        mDEVLow = 5.0
        mDEVHigh = 5.0
        mDEVEnable = 0
        mDEVAudible = 0
        ' Stored as text, matching the String type of mShutDown. mTrendPosition on the next line
        ' gets the same digits as an Integer.
        mShutDown = "255"
        mTrendPosition = 255
        mTrendColor = 141
        mTrendHigh = 100.0
        mTrendLow = 0.0
        mTrendSampleRate = 30

    End Sub
#Region "Extended Loop Config Variables"
    ''' <summary>
    ''' Only LpCfgString reads this value, and only while the loop type is LT_SERIAL. Setting it for
    ''' other loop types has no effect on the output.
    ''' </summary>
    Public Property SerialConfigFile() As String
        Get
            SerialConfigFile = msSerCfgFile
        End Get
        Set(ByVal value As String)
            msSerCfgFile = value
        End Set
    End Property
#End Region
#Region "Extended Loop Config Serialization"
    ''' <summary>
    ''' Builds the whole configuration as one string of Key=value lines, one field per line, each
    ''' ending with CRLF. It reads the private fields directly, so the properties add nothing to the
    ''' result. Single and Double values go through VB's culture-aware number-to-text conversion.
    ''' For example, a setpoint of 12.5 becomes "Setpoint=12.5" under a culture that uses a period
    ''' as decimal separator, and "Setpoint=12,5" under one that uses a comma. Any code that parses
    ''' this text back must use the same culture.
    ''' </summary>
    Public Function LpCfgString() As String
        ' The first line carries the loop name. If the name is Nothing, VB's & treats it as an
        ' empty string, so the line reads "Loopname=" and nothing more.
        Dim sLpCfg As String = "Loopname=" & mLpName & vbCrLf
        sLpCfg = sLpCfg & "Loopnumber=" & mLpNumber & vbCrLf
        ' The string grows by repeated concatenation in a fixed order. A reader that expects a
        ' particular key order depends on the sequence of these statements.
        sLpCfg = sLpCfg & "Setpoint=" & mSetpoint & vbCrLf
        sLpCfg = sLpCfg & "Units=" & mUnits & vbCrLf
        sLpCfg = sLpCfg & "Dispnum=" & mDispNum & vbCrLf
        sLpCfg = sLpCfg & "Active=" & mActive & vbCrLf
        sLpCfg = sLpCfg & "AuxOutAction=" & mAuxOutAction & vbCrLf
        sLpCfg = sLpCfg & "AuxOutputDevice=" & mAuxOutputDevice & vbCrLf
        sLpCfg = sLpCfg & "AuxOutputModule=" & mAuxOutputModule & vbCrLf
        sLpCfg = sLpCfg & "AuxOutType=" & mAuxOutType & vbCrLf
        ' Written with Double formatting, so more digits can appear here than in the Single-valued
        ' lines around it.
        sLpCfg = sLpCfg & "CalFlowRate=" & mCalFlowRate & vbCrLf
        sLpCfg = sLpCfg & "CalSpanGain=" & mCalSpanGain & vbCrLf
        sLpCfg = sLpCfg & "CascadeFrom=" & mCascadeFrom & vbCrLf
        sLpCfg = sLpCfg & "CascadeEnable=" & mCascadeEnable & vbCrLf
        sLpCfg = sLpCfg & "CascadeGain=" & mCascadeGain & vbCrLf
        sLpCfg = sLpCfg & "CascadeLinear=" & mCascadeLinear & vbCrLf
        sLpCfg = sLpCfg & "Dispnum=" & mDispNum & vbCrLf
        sLpCfg = sLpCfg & "CascadeLowLimit=" & mCascadeLowLimit & vbCrLf
        sLpCfg = sLpCfg & "CascadeHighLimit=" & mCascadeHighLimit & vbCrLf
        sLpCfg = sLpCfg & "CascadeOffset=" & mCascadeOffset & vbCrLf
        sLpCfg = sLpCfg & "ControlMode=" & mControlMode & vbCrLf
        sLpCfg = sLpCfg & "Deadband=" & mDeadband & vbCrLf
        sLpCfg = sLpCfg & "DecimalPlaces=" & mDecimalPlaces & vbCrLf
        sLpCfg = sLpCfg & "DisplayLowLimit=" & mDisplayLowLimit & vbCrLf
        sLpCfg = sLpCfg & "DisplayHighLimit=" & mDisplayHighLimit & vbCrLf
        sLpCfg = sLpCfg & "DGain=" & mDGain & vbCrLf
        sLpCfg = sLpCfg & "IGain=" & mIGain & vbCrLf
        sLpCfg = sLpCfg & "EnableCalibration=" & mEnableCalibration & vbCrLf
        sLpCfg = sLpCfg & "FilterBand=" & mFilterBand & vbCrLf
        sLpCfg = sLpCfg & "FilterGain=" & mFilterGain & vbCrLf
        sLpCfg = sLpCfg & "InputDevice=" & mInputDevice & vbCrLf
        sLpCfg = sLpCfg & "InputModule=" & mInputModule & vbCrLf
        sLpCfg = sLpCfg & "InputOffset=" & mInputOffset & vbCrLf
        sLpCfg = sLpCfg & "InputType=" & mInputType & vbCrLf
        ' For a serial loop, the value written after "LoopType=" is the serial config file path,
        ' not a number. For example, with SerialConfigFile set to "pump.cfg", the line is
        ' "LoopType=pump.cfg". A reader must therefore accept either a number or a file name on
        ' this key.
        If mLoopType = B310CTRL.clsB310Loop.LpType.LT_SERIAL Then
            sLpCfg = sLpCfg & "LoopType=" & msSerCfgFile & vbCrLf
        Else
            ' For every other loop type, the enum is written as its integer value, like the other
            ' enum fields.
            sLpCfg = sLpCfg & "LoopType=" & mLoopType & vbCrLf
        End If
        ' The key uses the property's name, mAmp0To20, while the value comes from the field
        ' mmAmp0To20.
        sLpCfg = sLpCfg & "mAmp0To20=" & mmAmp0To20 & vbCrLf
        sLpCfg = sLpCfg & "NormConst=" & mNormConst & vbCrLf
        sLpCfg = sLpCfg & "OnModeScale=" & mOnModeScale & vbCrLf
        sLpCfg = sLpCfg & "OutputAction=" & mOutputAction & vbCrLf
        sLpCfg = sLpCfg & "OutputADevice=" & mOutputADevice & vbCrLf
        sLpCfg = sLpCfg & "OutputBDevice=" & mOutputBDevice & vbCrLf
        sLpCfg = sLpCfg & "OutputModuleA=" & mOutputModuleA & vbCrLf
        sLpCfg = sLpCfg & "OutputModuleB=" & mOutputModuleB & vbCrLf
        sLpCfg = sLpCfg & "OutputMult=" & mOutputMult & vbCrLf
        sLpCfg = sLpCfg & "OutputTypeA=" & mOutputTypeA & vbCrLf
        sLpCfg = sLpCfg & "OutputTypeB=" & mOutputTypeB & vbCrLf
        sLpCfg = sLpCfg & "OutPercent=" & mOutPercent & vbCrLf
        sLpCfg = sLpCfg & "PGain=" & mPGain & vbCrLf
        sLpCfg = sLpCfg & "Primary1=" & mPrimary1 & vbCrLf
        sLpCfg = sLpCfg & "PumpAsgn=" & mPumpAsgn & vbCrLf
        sLpCfg = sLpCfg & "PumpMode=" & mPumpMode & vbCrLf
        sLpCfg = sLpCfg & "PWMPeriod=" & mPWMPeriod & vbCrLf
        sLpCfg = sLpCfg & "RawInput=" & mRawInput & vbCrLf
        sLpCfg = sLpCfg & "Sensitivity=" & mSensitivity & vbCrLf
        sLpCfg = sLpCfg & "SetpointLowLimit=" & mSetpointLowLimit & vbCrLf
        sLpCfg = sLpCfg & "SetpointHighLimit=" & mSetpointHighLimit & vbCrLf
        sLpCfg = sLpCfg & "TotalFlowRate=" & mTotalFlowRate & vbCrLf
        sLpCfg = sLpCfg & "ZeroStandard=" & mZeroStandard & vbCrLf
        sLpCfg = sLpCfg & "AgitBoostStart=" & mAgitBoostStart & vbCrLf
        sLpCfg = sLpCfg & "AgitBoostInc=" & mAgitBoostInc & vbCrLf
        sLpCfg = sLpCfg & "ABSLow=" & mABSLow & vbCrLf
        sLpCfg = sLpCfg & "ABSHigh=" & mABSHigh & vbCrLf
        sLpCfg = sLpCfg & "ABSEnable=" & mABSEnable & vbCrLf
        sLpCfg = sLpCfg & "ABSAudible=" & mABSAudible & vbCrLf
        sLpCfg = sLpCfg & "DEVLow=" & mDEVLow & vbCrLf
        sLpCfg = sLpCfg & "DEVHigh=" & mDEVHigh & vbCrLf
        sLpCfg = sLpCfg & "DEVEnable=" & mDEVEnable & vbCrLf
        sLpCfg = sLpCfg & "DEVAudible=" & mDEVAudible & vbCrLf
        ' ShutDown is already a string, so its stored text appears unchanged after the equals
        ' sign.
        sLpCfg = sLpCfg & "ShutDown=" & mShutDown & vbCrLf
        sLpCfg = sLpCfg & "TrendPosition=" & mTrendPosition & vbCrLf
        sLpCfg = sLpCfg & "TrendColor=" & mTrendColor & vbCrLf
        sLpCfg = sLpCfg & "TrendHigh=" & mTrendHigh & vbCrLf
        sLpCfg = sLpCfg & "TrendLow=" & mTrendLow & vbCrLf
        ' The last line also ends with CRLF, so the returned text always ends with a line break.
        sLpCfg = sLpCfg & "TrendSampleRate=" & mTrendSampleRate & vbCrLf

        ' The result is built fresh on every call. Nothing is cached, so it always reflects the
        ' current field values.
        Return sLpCfg
    End Function
#End Region
End Class
