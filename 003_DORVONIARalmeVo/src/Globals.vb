Module Globals

#Region "Public Variables"

    Public giTotalMemoryLocation As Long = 345600 ' required memory for SBC to save data, max memory for 60 pts collection of 32 loops
    Public giSampleTime As Integer = 5          ' minimum sampling time
    Public gSBCType As String = ""
    Public RM As clsResMgr
    Public MainForm As frmMain
    Public objControlBus As B310CTRL.clsB310ControlBus
    Public frmSP As frmSplash
    Public gobjLogger As clsDataLogger
    Public EvLogger As B310CTRL.clsQUAVOVEXEventLogger

    Public dLastTotalUpdate As Date = "Jan 1, 2000"


#End Region

#Region "Alarm structures"
    ''' <summary>
    ''' Configured alarm settings for one loop: an ABS pair and a DEV pair of limits, each pair with
    ''' its own enable and audible switch.
    ''' </summary>
    Public Structure AlarmValues
        Dim Lpnum As Integer
        Dim ABSHigh As Double
        Dim ABSLow As Double
        Dim ABSEnabled As Boolean
        Dim ABSAudible As Boolean
        Dim DEVHigh As Double
        Dim DEVLow As Double
        Dim DEVEnabled As Boolean
        Dim DEVAudible As Boolean
    End Structure

    ''' <summary>
    ''' Live alarm state for one loop, kept per unit and loop in gAlmActive. It holds a Boolean trip
    ''' flag for each of the four limits with a matching Integer state, plus repost count,
    ''' acknowledgement, audible and communication-failure flags.
    ''' </summary>
    Public Structure AlarmStatus
        Dim Lpnum As Integer
        Dim ABSHigh As Boolean
        Dim ABSLow As Boolean
        Dim DEVHigh As Boolean
        Dim DEVLow As Boolean
        Dim ABHiState As Integer
        Dim ABLoState As Integer
        Dim DvHiState As Integer
        Dim DvLoState As Integer
        Dim RePostCount As Integer
        Dim UnAckAlarm As Boolean
        Dim AudAlarm As Boolean
        Dim CommFail As Boolean
        Dim CommState As Integer
    End Structure

    ''' <summary>
    ''' One alarm record whose times are held as text, so any ordering by time needs them parsed
    ''' first.
    ''' </summary>
    Public Structure AlarmStruct
        Dim idx As Integer
        Dim Lpnum As Integer
        Dim LpName As String
        Dim TimeOfAlarm As String
        Dim TimeOfAck As String
        Dim Status As Integer
        Dim Description As String
    End Structure

#End Region

    ' **************Control STuff *************************************
    Public objController(3) As B310CTRL.clsB310Controller
    ''' <summary>
    ''' VB array bounds are inclusive, so (3, 31) gives 4 units by 32 loops, the 0 to 31 range the
    ''' mode switches walk. objController(3) above likewise holds units 0 to 3.
    ''' </summary>
    Public goLoops(3, 31) As B310CTRL.clsB310Loop
    Public gobjSeq(3) As SequenceController.clsSequencer
    ''' <summary>
    ''' One flag per unit and per hardware module slot, 4 by 8 entries. The three arrays share
    ''' indexes, so a module's active, alarm and acknowledge states line up.
    ''' </summary>
    Public gHdwModuleActive(3, 7) As Boolean
    Public gHdwModuleAlarm(3, 7) As Boolean
    Public gHdwModuleAlmAck(3, 7) As Boolean
    ''' <summary>
    ''' Every path piece ends in a backslash so pieces join by plain concatenation: READDRIVE &amp;
    ''' NBSDIR &amp; RECIPEDIR gives "C:\DORVONIA\RECIPES\".
    ''' </summary>
    Public Const READDRIVE As String = "C:\"
    Public Const WRITEDRIVE As String = "D:\"
    Public Const ACTIVEDIR As String = "Active\"
    Public Const NBSDIR As String = "DORVONIA\"
    Public Const RECIPEDIR As String = "RECIPES\"
    Public Const RS232DIR As String = "SERIALCFG\"
    Public Const LOCKDIR As String = "Locked\"
    Public Const AlmDelay As Integer = 2
    Public CurrentScreen As Integer = -1
    ''' <summary>
    ''' Privilege levels are spaced ten apart. CurrentPrivilegeLevel below starts at 0, the value of
    ''' PL_ADMIN.
    ''' </summary>
    Public Const PL_ADMIN As Integer = 0
    Public Const PL_SUPV As Integer = 10
    Public Const PL_OPER As Integer = 20
    Public Const PL_NONE As Integer = 100
    Public ControllerStatus(3) As Integer
    Public UserLoops(31) As clsLoopConfig
    ''' <summary>
    ''' Equals READDRIVE &amp; NBSDIR &amp; LOCKDIR followed by the file name.
    ''' </summary>
    Public gsDefFile As String = "C:\DORVONIA\Locked\BF310CONTROL.DEF"
    Public MaintModeTimer As Integer = 0
    Public LogOffTimer As Integer = 0
    ''' <summary>
    ''' 300 seconds is five minutes.
    ''' </summary>
    Public gLogOffTime As Integer = 300 'time in seconds before auto log-off
    Public ScadaPortActive As Boolean = False
    Public ScadaTimeout As Integer = 60
    Public CurrentPrivilegeLevel As Integer = 0
    Public gSecurityObj As clsSecurity = Nothing
    Public gCurrentScreen(3) As Integer
    Public SynopticOn(3) As Boolean 'Synoptic where it will say true/false and set visibility based on result.
    ''' <summary>
    ''' Holds 6 by 21 entries of structAlarm, with indexes 0 to 5 and 0 to 20.
    ''' </summary>
    Public aryAlarms(5, 20) As structAlarm
    ''' <summary>
    ''' Stays empty until SetMainDirectory fills it with "C:\DORVONIA\".
    ''' </summary>
    Public gsMainDir As String = ""
    Public bHasHdw As Boolean = False
    Public iNumberButtons As Integer = 8
    ''' <summary>
    ''' Holds the same root without the trailing backslash, so unlike gsMainDir it cannot be joined
    ''' directly with the path constants.
    ''' </summary>
    Public sCurrentDirectory As String = "C:\DORVONIA"
    Public UnitNumber As Integer = 0
    Public LoopNumber As Integer = 0
    Public giFormUp As Integer = 255
    Public gPrimeCount As Integer = 0
    Public gPrevTempLpMd As Integer = 0
    Public bNewCfgUnit As Integer = 255
    Public AlmOverride As Integer = 0

    Public gAlm5Sec As Integer = 0
    'Temporary Alarm Files
    Public gsAlmFile00 As String
    Public gsAlmFile01 As String
    Public gsAlmFile02 As String
    Public gsAlmFile03 As String
    Public gsAlmHisFile00 As String
    Public gsAlmHisFile01 As String
    Public gsAlmHisFile02 As String
    Public gsAlmHisFile03 As String

    ''' <summary>
    ''' These per-unit, per-loop tables share the (unit, loop) index of goLoops, 4 by 32.
    ''' </summary>
    Public gAlmActive(3, 31) As AlarmStatus
    Public gLoopFormat(3, 31) As Integer
    Public gAlmShut(3, 31) As String
    Public gAlmResumeMode(3, 31) As Integer
    Public gIsShutDown(3, 31) As Boolean
    ''' <summary>
    ''' Adds a third index over the same 32 loops, 4 by 32 by 32 = 4096 flags, giving each loop of a
    ''' unit one flag for every loop of that unit.
    ''' </summary>
    Public gShutMask(3, 31, 31) As Boolean

    ' Fonts
    Public sItlFont As Font = New Font("Arial", 14.0!, FontStyle.Italic, GraphicsUnit.Pixel)
    ''' <summary>
    ''' All fonts use GraphicsUnit.Pixel, so their sizes are in pixels and do not scale with the
    ''' screen's DPI setting.
    ''' </summary>
    Public sUdlFont As Font = New Font("Arial", 16.0!, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Pixel)
    Public sFont As Font = New Font("Arial", 14.0!, FontStyle.Bold, GraphicsUnit.Pixel)
    Public stbFont As Font = New Font("Arial", 12.0!, FontStyle.Bold, GraphicsUnit.Pixel)
    Public s16Font As Font = New Font("Arial", 16.0!, FontStyle.Bold, GraphicsUnit.Pixel)
    Public s20Font As Font = New Font("Arial", 20.0!, FontStyle.Bold, GraphicsUnit.Pixel)
    Public sNumInFont As Font = New Font("Arial", 24.0!, FontStyle.Bold, GraphicsUnit.Pixel)
    Public sNumInUdlFont As Font = New Font("Arial", 24.0!, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Pixel)

    ' Colors
    Public clrTitleBack As Object = Color.LightBlue
    ''' <summary>
    ''' Colors are stored As Object, so each holds a boxed Color that is converted back at run time
    ''' when assigned to a control property.
    ''' </summary>
    Public clrTitleFore As Object = Color.Black
    Public clrButtonDefaultBack As Object = Color.LightBlue
    Public clrButtonDefaultFore As Object = Color.Black
    Public clrButtonSelectBack As Object = Color.DarkBlue
    Public clrButtonSelectFore As Object = Color.White
    Public clrTextDefaultBack As Object = Color.White
    Public clrTextDefaultFore As Object = Color.Black
    Public clrFormBack As Object = Color.LightGray
    Public clrcmdOffBack As Object = Color.Red
    Public clrcmdOffFore As Object = Color.Black
    Public clrcmdAutoBack As Object = Color.DarkGreen
    Public clrcmdAutoFore As Object = Color.Black
    Public clrcmdManualBack As Object = Color.LightGreen
    Public clrcmdManualFore As Object = Color.Black
    Public clrLabelFore As Object = Color.Green
    Public clrInnerButtonBack As Object = Color.MediumBlue
    Public clrInnerButtonFore As Object = Color.White
    Public clrInnerButtonSelBack As Object = Color.LimeGreen
    Public clrInnerButtonSelFore As Object = Color.White

    Public Const ENGLISH As String = "English"
    Public Const FRENCH As String = "French"
    Public Const GERMAN As String = "German"
    Public Const SPANISH As String = "Spanish"


    Public Const AFS As String = "AFS"
    Public Const MODBUS As String = "Modbus"
    Public Const CELL As String = "Cell Culture"
    Public Const FERM As String = "Fermentation"

    ''' <summary>
    ''' These match the OperatingMode values written by ChangeToCell (0) and ChangeToFerm (1).
    ''' </summary>
    Public Const ICELL As Integer = 0
    Public Const IFERM As Integer = 1

    Public Const IT_NONE As Integer = 0
    Public Const IT_RTD As Integer = 1
    Public Const IT_TACH As Integer = 2
    Public Const IT_COND As Integer = 3
    Public Const IT_PH As Integer = 4
    Public Const IT_DO As Integer = 5
    Public Const IT_DIGITAL As Integer = 6
    Public Const IT_ANALOG As Integer = 7
    Public Const IT_SERIAL As Integer = 8

    Public Const AC_DIRECT As Integer = 0
    Public Const AC_W_ENABLE As Integer = 1
    Public Const AC_REVERSE As Integer = 2
    Public Const AC_CENTER_OFF As Integer = 3
    Public Const AC_2CH_DIRECT As Integer = 4
    Public Const AC_2CH_COMP As Integer = 5
    Public Const AC_2CH_OVERLP As Integer = 6


    ''' <summary>
    ''' LT values index CellSettings and FermSettings; LT_NONE is -1 and is not a valid index there.
    ''' </summary>
    Public Const LT_NONE As Integer = -1
    Public Const LT_TEMP As Integer = 0
    Public Const LT_AGIT As Integer = 1
    Public Const LT_FS_PUMP As Integer = 2
    Public Const LT_PH As Integer = 3
    Public Const LT_DO As Integer = 4
    Public Const LT_GAS As Integer = 5
    Public Const LT_ANALOG As Integer = 6
    Public Const LT_SERIAL As Integer = 7
    Public Const LT_LEVEL As Integer = 8
    Public Const LT_FOAM As Integer = 9

    ''' <summary>
    ''' UnitIni(u).UnitType values, as the unit reports them: a BF510 (the new model, which takes the
    ''' BF51A control definitions) is 2.
    ''' </summary>
    Public Enum CUnitTypes As Integer
        UTYBF310 = 0
        UTYBF415 = 1
        UTY51A = 2
    End Enum
    Public Const OT_NONE As Integer = 0
    Public Const OT_FPWM As Integer = 1
    Public Const OT_SPWM As Integer = 2
    Public Const OT_ANALOG_V As Integer = 3
    Public Const OT_ANALOG_I As Integer = 4
    Public Const OT_ACPHASE As Integer = 5

    Public Const CM_OFF As Integer = 0
    Public Const CM_AUTO As Integer = 1
    Public Const CM_MANUAL As Integer = 2
    Public Const CM_FOAM As Integer = 3

    Public Const CM_WET_ON As Integer = 4
    Public Const CM_WET_OFF As Integer = 5
    Public Const CM_O2_ENRH As Integer = 6
    Public Const CM_4GAS As Integer = 7
    Public Const CM_SPARGE As Integer = 8
    Public Const CM_NOA As Integer = 9
    Public Const CM_COA As Integer = 10
    Public Const CM_ON As Integer = 11
    Public Const CM_LVL2_DRY As Integer = 12
    Public Const CM_LVL3_WET As Integer = 13
    Public Const CM_NH3OA As Integer = 14
    Public Const CM_MIX As Integer = 15
    Public Const CM_O2N2 As Integer = 16

    ''' <summary>
    ''' These are flag values of the Win32 PlaySound call and combine with Or; for example,
    ''' SND_ASYNC Or SND_LOOP gives 9.
    ''' </summary>
    Public Const SND_SYNC As Integer = 0
    Public Const SND_ASYNC As Integer = 1
    Public Const SND_FILENAME As Integer = 131072
    Public Const SND_RESOURCE As Integer = 262148
    Public Const SND_LOOP As Integer = 8


    ''' <summary>
    ''' Per-unit configuration, one entry per unit in UnitIni. The TMFC arrays are declared without
    ''' a size, so they are Nothing until dimensioned and must be sized before they are indexed.
    ''' </summary>
    Public Structure TypUnit
        Dim ControlMode As String
        Dim RecipeFile As String
        Dim UnitName As String
        Dim UnitType As Integer
        Dim AuxpHMode As Integer
        Dim VesselSize As Integer
        Dim GasMixMode As Integer
        Dim AFSAddress As Integer
        Dim ModbusAddress As Integer
        Dim NumTMFCs As Integer
        Dim TMFCRange As Single
        Dim AuxPhModule As Integer
        Dim LastLoopNumber As Integer
        Dim MixFlow As Single
        Dim OvlyMix As Integer
        Dim OvlyTMFC As Integer
        Dim TMFCOffset() As Integer
        Dim TMFCZeroStd() As Single
        Dim TMFCCalGain() As Single
        Dim GasMixCycleTime As Integer
        Dim GasMixOffTime As Integer
        Dim SSpHPort As Integer
        Dim SSDOPort As Integer
        Dim OITLocked As Integer
        Dim CoolingMode As Integer
        Dim FermOverlay As Integer
        Dim MagneticDrive As Integer
        Dim ExhaustCondenser As Integer
        Dim PressureCtrl As Integer
        ' Stores the gas flow rates used by the Sequencer for a DO-Agitator
        ' cascade.  This prevents referring to the FMC values or to the
        ' imporantItem simulation values.
        Dim DOAgitCascLin As Single
        ' Configuration revision
        Dim CfgFileRev As String
        Dim TMFCMod As Integer
        Dim GasMixMod As Integer
    End Structure
    ''' <summary>
    ''' Entries 0 to 3, one per unit index.
    ''' </summary>
    Public UnitIni(3) As TypUnit

    ''' <summary>
    ''' SampleTime is kept as a String, unlike the Integer giSampleTime, so it needs conversion
    ''' before numeric use.
    ''' </summary>
    Public Structure typMain
        Dim Language As String
        Dim SampleTime As String
        Dim SCADAMode As Integer
        Dim SCADACommPort As Integer
        Dim SCADATCPPort As Integer
        Dim PHDO1 As String
        Dim PHDO2 As String
    End Structure

    Public MainIni As typMain

    ' ************ External modules ********************
    Public newSp1 As frmSplash

    ''' <summary>
    ''' Used by aryAlarms. Unlike AlarmValues, its enable and audible switches are Integer codes
    ''' rather than Booleans.
    ''' </summary>
    Public Structure structAlarm
        Dim Lp As Integer
        Dim Active As Integer '0=not active, 1=active alarm, 2= alarm acked
        Dim ABSHigh As Double
        Dim ABSLow As Double
        Dim ABSEnable As Integer '1=enable, 0=disable
        Dim ABSAudible As Integer 'audible:1=yes, 0=no
        Dim DEVHigh As Double
        Dim DEVLow As Double
        Dim DEVEnable As Integer
        Dim DEVAudible As Integer
    End Structure

    Public UserLpCount As Integer



End Module
