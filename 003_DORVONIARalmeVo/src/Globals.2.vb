' Holds the process-wide state that every screen and routine reads and writes. It defines per-unit
' configuration records, application settings and alarm records, plus the arrays that hold them.
' Arrays declared with an upper bound of 3 give four slots, one per unit (0–3), and second bounds
' of 31 give 32 loop slots per unit. Object fields declared without New stay Nothing until code
' elsewhere assigns them. The numeric code constants for control modes, loop, input, actuator and
' output types, privilege levels and sound flags are shared here, along with fonts and colors.
Imports System.Drawing
Imports Microsoft.Win32

Imports B310CTRL

Module Globals
    ''' <summary>
    ''' Configuration record for one unit, stored in UnitIni. The array fields have no size here, so
    ''' they are Nothing until they are ReDim'd before first use.
    ''' </summary>
    Structure TypUnit
        Dim ControlMode As String
        Dim RecipeFile As String
        Dim UnitName As String
        Dim UnitType As Integer 'unit type (1=cell culture, 0=fermentation
        Dim AuxpHMode As Integer           'pH module for pH control on SL120pH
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

        Dim FoamMod As Integer
        Dim PumpsMod As Integer
        Dim pHDOMod As Integer
        Dim DOAgitCascLin As Single
        Dim CfgFileRev As String


    End Structure

    ''' <summary>
    ''' Application-wide settings, held in the single MainIni instance rather than per unit.
    ''' </summary>
    Structure typMain
        Dim Language As String
        Dim SampleTime As String
        Dim SCADAMode As Integer
        Dim SCADACommPort As Integer
        Dim SCADATCPPort As Integer
        Dim PHDO1 As String
        Dim PHDO2 As String
    End Structure

    Public MainIni As typMain

    Public gSystemType As String = "Beta" 'selects IPC internal use only
    Public gSBCType As String = ""

    ''' <summary>
    ''' Alarm limits for one loop. Enable and audible are Integer flags here, while AlarmValues
    ''' holds the same settings as Booleans.
    ''' </summary>
    Structure structAlarm
        Dim Lp As Integer
        Dim Active As Integer
        Dim ABSHigh As Double
        Dim ABSLow As Double
        Dim ABSEnable As Integer
        Dim ABSAudible As Integer
        Dim DEVHigh As Double
        Dim DEVLow As Double
        Dim DEVEnable As Integer
        Dim DEVAudible As Integer
    End Structure

    ''' <summary>
    ''' Runtime alarm state for one loop: which limits have tripped, the integer state of each, and
    ''' the acknowledge, audible and communication-failure flags.
    ''' </summary>
    Structure AlarmStatus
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

    Structure AlarmValues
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
    ''' One alarm entry as listed or logged, with times kept as text and Status as an integer code.
    ''' </summary>
    Structure AlarmStruct
        Dim idx As Integer      ' index from DorvoNia.txt file
        Dim Lpnum As Integer    ' Loop Number
        Dim LpName As String    ' Loop Name
        Dim TimeOfAlarm As String   ' Time Of Alarm
        Dim TimeOfAck As String ' Time acknowledged
        Dim Status As Integer   ' pending(AC), RTN-Return to normal(RS), Critical(CR), Normal(NM)
        Dim Description As String   ' Alarm description concated together, listed in file DorvoNia.txt by calTable
    End Structure

    ''' <summary>
    ''' Privilege levels rise in number as access narrows (0, 10, 20, 100), so a numeric comparison
    ''' ranks them. CurrentPrivilegeLevel starts at 0, equal to PL_ADMIN.
    ''' </summary>
    Public Const PL_ADMIN As Integer = 0 'Administrator
    Public Const PL_SUPV As Integer = 10 'Supervisor
    Public Const PL_OPER As Integer = 20 'Operator    
    Public Const PL_NONE As Integer = 100

    Public giTotalMemoryLocation As Long = 345600

    Public giSampleTime As Integer = 5

    ''' <summary>
    ''' Hardware objects stay Nothing until created. objController has four slots and goLoops has 4
    ''' × 32 = 128 loop slots, indexed (unit, loop).
    ''' </summary>
    Public objControlBus As B310CTRL.clsB310ControlBus
    Public objController(3) As B310CTRL.clsB310Controller
    Public goLoops(3, 31) As B310CTRL.clsB310Loop
    Public gobjLogger As clsDataLogger

    ''' <summary>
    ''' Starts at a fixed date far in the past, so any elapsed-time check against Now sees a large
    ''' gap on the first pass.
    ''' </summary>
    Public dLastTotalUpdate As Date = CDate("Jan 1, 2000")

    Public LastRestartTime As Date
    Public RestartAck As Boolean

    Public MainForm As frmMain
    ''' <summary>
    ''' -1 matches none of the screen index constants in modForms, which start at ISUMMARY = 0, so
    ''' no screen counts as current at start.
    ''' </summary>
    Public CurrentScreen As Integer = -1
    Public ControllerStatus(3) As Integer

    ''' <summary>
    ''' UserLoops has 32 slots (0–31); UserLpCount tells how many are in use.
    ''' </summary>
    Public UserLpCount As Integer
    Public UserLoops(31) As clsLoopConfig

    'these are the timer variables
    Public gAlm5Sec As Integer = 0

    ''' <summary>
    ''' The folder constants end in "\" and can be joined directly. READDRIVE &amp; NBSDIR &amp;
    ''' LOCKDIR gives "C:\DORVONIA\Locked\", the folder of gsDefFile.
    ''' </summary>
    Public Const READDRIVE As String = "C:\"
    ''' <summary>
    ''' WRITEDRIVE &amp; ACTIVEDIR gives "D:\Active\", the folder that Module1 writes each unit's
    ''' CONTROLn.CFG into.
    ''' </summary>
    Public Const WRITEDRIVE As String = "D:\"
    Public Const ACTIVEDIR As String = "Active\"
    Public Const NBSDIR As String = "DORVONIA\"
    Public Const RECIPEDIR As String = "RECIPES\"
    Public Const RS232DIR As String = "SERIALCFG\"
    Public Const LOCKDIR As String = "Locked\"

    Public EvLogger As B310CTRL.clsQUAVOVEXEventLogger
    Public gsDefFile As String = "C:\DORVONIA\Locked\BF310CONTROL.DEF"

    Public MaintModeTimer As Integer = 0
    Public LogOffTimer As Integer = 0
    Public gLogOffTime As Integer = 300

    ''' <summary>
    ''' Same folder that SetMainDirectory stores in gsMainDir, but here without the trailing "\".
    ''' </summary>
    Public sCurrentDirectory As String = "C:\DORVONIA"
    Public UnitNumber As Integer = 0
    Public LoopNumber As Integer = 0
    Public iNumberButtons As Integer = 8

    Public Const AlmDelay As Integer = 2 'alarm delay in seconds
    ''' <summary>
    ''' Alarm table of 6 × 21 entries, indexed by bounds 5 and 20, not the 4 × 32 unit/loop shape
    ''' used elsewhere.
    ''' </summary>
    Public aryAlarms(5, 20) As structAlarm
    ''' <summary>
    ''' One alarm file name and one alarm history file name per unit, numbered 00–03. They are empty
    ''' until assigned.
    ''' </summary>
    Public gsAlmFile00 As String
    Public gsAlmFile01 As String
    Public gsAlmFile02 As String
    Public gsAlmFile03 As String

    Public gsAlmHisFile00 As String
    Public gsAlmHisFile01 As String
    Public gsAlmHisFile02 As String
    Public gsAlmHisFile03 As String

    Public ScadaPortActive As Boolean = False
    Public ScadaTimeout As Integer = 60

    'access privilege
    Public CurrentPrivilegeLevel As Integer = 0
    Public MaintKeyFile As String = ""

    Public giFormUp As Integer = 255
    Public gCurrentScreen(3) As Integer
    Public gPrimeCount As Integer = 0
    Public gPrevTempLpMd As Integer = 0
    ''' <summary>
    ''' Empty until SetMainDirectory sets it to "C:\DORVONIA\".
    ''' </summary>
    Public gsMainDir As String = ""

    ' number of unread config files
    Public bNewCfgUnit As Integer = 255

    Public RM As clsResMgr
    ''' <summary>
    ''' Four unit records, indexed like objController.
    ''' </summary>
    Public UnitIni(3) As TypUnit
    Public gLoopFormat(3, 31) As Integer
    Public gAlmShut(3, 31) As String
    Public gAlmResumeMode(3, 31) As Integer
    Public gIsShutDown(3, 31) As Boolean
    ''' <summary>
    ''' Per-unit, per-loop arrays in the goLoops shape. gShutMask adds a third 32-slot index, giving
    ''' one Boolean for each pair of loops within a unit.
    ''' </summary>
    Public gShutMask(3, 31, 31) As Boolean

    Public bHasHdw As Boolean = False
    ''' <summary>
    ''' Each font is created once and shared by all forms, so disposing one would break every
    ''' control that uses it. GraphicsUnit.Pixel keeps the sizes in screen pixels.
    ''' </summary>
    Public sItlFont As New Font("Arial", 14, FontStyle.Italic, GraphicsUnit.Pixel)

    Public sUdlFont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Pixel)

    Public sFont As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel)

    Public stbFont As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)

    Public s16Font As New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Pixel)

    Public s20Font As New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Pixel)

    Public sNumInFont As New Font("Arial", 24, FontStyle.Bold, GraphicsUnit.Pixel)
    Public sNumInUdlFont As New Font("Arial", 24, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Pixel)

    'Colors for title backgrounds
    Public clrTitleBack = Color.LightBlue
    ''' <summary>
    ''' These color fields have no As clause, so they are typed Object and each holds a boxed Color
    ''' value.
    ''' </summary>
    Public clrTitleFore = Color.Black

    'Colors for buttons on the left side of the screen
    Public clrButtonDefaultBack = Color.LightBlue
    Public clrButtonDefaultFore = Color.Black
    Public clrButtonSelectBack = Color.DarkBlue
    Public clrButtonSelectFore = Color.White

    'Colors for text entry -- maybe all entry
    Public clrTextDefaultBack = Color.White
    Public clrTextDefaultFore = Color.Black
    Public clrFormBack = Color.LightGray

    'Colors for manual buttons
    Public clrcmdOffBack = Color.Red
    Public clrcmdOffFore = Color.Black
    Public clrcmdAutoBack = Color.DarkGreen
    Public clrcmdAutoFore = Color.Black
    Public clrcmdManualBack = Color.LightGreen
    Public clrcmdManualFore = Color.Black

    'Colors for all labels
    Public clrLabelFore = Color.Green

    'Colors for inner buttons on terminal dialog
    Public clrInnerButtonBack = Color.MediumBlue
    Public clrInnerButtonFore = Color.White
    Public clrInnerButtonSelBack = Color.LimeGreen
    Public clrInnerButtonSelFore = Color.White

    ' Control Mode constants
    Public Const CM_OFF As Integer = 0
    ''' <summary>
    ''' Control mode codes run without gaps from 0 to 16. CM_MIX and CM_O2N2 extend the range.
    ''' </summary>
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
    ''' Language names are kept as text for comparison with the Language setting in MainIni.
    ''' </summary>
    Public Const ENGLISH As String = "English"
    Public Const FRENCH As String = "French"
    Public Const GERMAN As String = "German"
    Public Const SPANISH As String = "Spanish"

    ''' <summary>
    ''' AFS and MODBUS are communication protocol names. CELL and FERM are unit-type names, with
    ''' ICELL and IFERM as their integer forms.
    ''' </summary>
    Public Const AFS As String = "AFS"
    Public Const MODBUS As String = "Modbus"
    Public Const CELL As String = "Cell Culture"
    Public Const FERM As String = "Fermentation"

    Public Const ICELL As Integer = 0
    Public Const IFERM As Integer = 1

    ' Loop Type constants used strictly for SETUP
    Public Const IT_NONE As Integer = 0
    ''' <summary>
    ''' Input-type codes used by setup, 0–8.
    ''' </summary>
    Public Const IT_RTD As Integer = 1
    Public Const IT_TACH As Integer = 2
    Public Const IT_COND As Integer = 3
    Public Const IT_PH As Integer = 4
    Public Const IT_DO As Integer = 5
    Public Const IT_DIGITAL As Integer = 6
    Public Const IT_ANALOG As Integer = 7
    Public Const IT_SERIAL As Integer = 8

    ' Constants for Actuator Types
    Public Const AC_DIRECT As Integer = 0
    ''' <summary>
    ''' Actuator type codes 0–6. The 2CH entries drive two channels.
    ''' </summary>
    Public Const AC_W_ENABLE As Integer = 1
    Public Const AC_REVERSE As Integer = 2
    Public Const AC_CENTER_OFF As Integer = 3
    Public Const AC_2CH_DIRECT As Integer = 4
    Public Const AC_2CH_COMP As Integer = 5
    Public Const AC_2CH_OVERLP As Integer = 6

    ''' <summary>
    ''' Loop type codes start at LT_NONE = -1. Here 0 is a real type (temperature), unlike IT_NONE
    ''' and OT_NONE, which use 0 for none.
    ''' </summary>
    Public Const LT_NONE As Integer = -1
    Public Const LT_TEMP As Integer = 0 'Temperature controls
    Public Const LT_AGIT As Integer = 1 'Agitation controls
    Public Const LT_FS_PUMP As Integer = 2 'Feed/Sub pumps
    Public Const LT_PH As Integer = 3 'pH controls
    Public Const LT_DO As Integer = 4 'DO controls
    Public Const LT_GAS As Integer = 5 'flow controls
    Public Const LT_ANALOG As Integer = 6 'Analog input controls
    Public Const LT_SERIAL As Integer = 7 'serial input controls
    Public Const LT_LEVEL As Integer = 8 ' reading of the FM level sensor
    Public Const LT_FOAM As Integer = 9  'foam probe
    ' Constants for Output Types
    Public Const OT_NONE As Integer = 0     'no output option
    ''' <summary>
    ''' Output type codes 0–5.
    ''' </summary>
    Public Const OT_FPWM As Integer = 1     'fixed rate PWM
    Public Const OT_SPWM As Integer = 2     'synchronous PWM (actuator directed)
    Public Const OT_ANALOG_V As Integer = 3 'analog 0-10, 1-5, or 2-10 volt output
    Public Const OT_ANALOG_I As Integer = 4 'analog 0-20, 4-20, or 0-1 milliamp output
    Public Const OT_ACPHASE As Integer = 5   'AC Varpac

    'Played Sounds
    Public Const SND_SYNC As Integer = 0
    ''' <summary>
    ''' Sound flags are meant to be combined with Or. SND_SYNC is 0 and adds nothing, while
    ''' SND_ASYNC Or SND_FILENAME gives &amp;H20001.
    ''' </summary>
    Public Const SND_ASYNC As Integer = 1
    Public Const SND_FILENAME As Integer = &H20000
    Public Const SND_RESOURCE As Integer = &H40004
    Public Const SND_LOOP As Integer = &H8

End Module
