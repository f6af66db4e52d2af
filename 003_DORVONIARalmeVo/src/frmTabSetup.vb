Option Strict Off
Option Explicit On
Imports B310CTRL
Imports SequenceController
Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form
#Region "Form Variables"
    'Old tab variables
    Dim TimeEditFlag As Boolean = False

    ''' <summary>
    ''' Starts False like TimeEditFlag above, so each new instance of the form begins with both
    ''' flags cleared.
    ''' </summary>
    Dim TimerFlag As Boolean = False

    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until an array is assigned; reading Length or
    ''' an element before that throws a NullReferenceException.
    ''' </summary>
    Dim Hdw() As Byte

    ''' <summary>
    ''' Without an initializer the Boolean starts False, and NumTMFC, TMFCRange, GasMixMd and
    ''' VesselSize below start at zero.
    ''' </summary>
    Dim Ferm As Boolean
    Dim NumTMFC As Integer
    Dim TMFCRange As Single
    Dim GasMixMd As Integer
    Dim VesselSize As Integer

    ''' <summary>
    ''' TempName starts as Nothing rather than an empty string, so string methods called on it
    ''' before assignment fail, while comparisons with = treat it as empty.
    ''' </summary>
    Dim TempName As String
    Dim TempType As Integer

    Dim DualpH As Boolean

    ''' <summary>
    ''' These Integers all start at zero.
    ''' </summary>
    Dim ScanWait As Integer
    Dim MaintModeState As Integer
    Dim ModeTimeout As Integer
    ''' <summary>
    ''' Explicitly Nothing until a progress window is created, so code that shows or closes it needs
    ''' a Nothing check first.
    ''' </summary>
    Dim frmWait As frmProgress = Nothing


    ''' <summary>
    ''' Starts False for every new instance.
    ''' </summary>
    Dim bChanged As Boolean = False
    ''' <summary>
    ''' Declared Private while its neighbours use Dim; inside a class a Dim field is private too, so
    ''' both have the same access.
    ''' </summary>
    Private bSSFlag As Boolean = False
    ''' <summary>
    ''' A Visual Basic array bound is the upper index, so this holds eight Booleans, indices 0
    ''' through 7, all initially False; index 8 is out of range.
    ''' </summary>
    Dim bSSPortUsed(7) As Boolean

    ''' <summary>
    ''' Starts False, like bAddingHdw below which sets the same value explicitly.
    ''' </summary>
    Dim bNewLoad As Boolean
    Dim bAddingHdw As Boolean = False
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Dim miUnitNumber As Integer

#End Region

#Region "API and constants for determining Drive Type for Recipe Path"
    ''' <summary>
    ''' The values 0 through 6 mirror the drive-type codes the Windows API reports for a root path,
    ''' so a returned code can be compared directly with these constants.
    ''' </summary>
    Const DRIVE_UNKNOWN As Integer = 0 'Not Determined
    Const DRIVE_NO_ROOT_DIR As Integer = 1 'Invalid Drive
    Const DRIVE_REMOVABLE As Integer = 2 'Removable Drive
    Const DRIVE_FIXED As Integer = 3 'Local HDD
    Const DRIVE_REMOTE As Integer = 4 'Remote HDD
    Const DRIVE_CDROM As Integer = 5 'CDRom/DVD/CDR/ETC
    Const DRIVE_RAMDISK As Integer = 6 'Ramdisk

#End Region
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every control field below is Nothing until InitializeComponent runs, so code that touches
    ''' controls must come after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for a call through Dispose(); the finalizer path passes False and
        ' must not touch other managed objects.
        If disposing Then
            ' components stays Nothing when the designer created no component that needs it, so
            ' the guard avoids a NullReferenceException.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Called on both paths so the base Form always releases its window handle and its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any handler declared with a Handles clause on these fields attach
    ''' automatically whenever a control is assigned to the field. Friend makes them reachable from
    ''' other code in the same assembly.
    ''' </summary>
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cmdReset2 As System.Windows.Forms.Button
    Friend WithEvents cmdReset3 As System.Windows.Forms.Button
    Friend WithEvents cmdReset4 As System.Windows.Forms.Button
    ''' <summary>
    ''' NewHardware is a ListBox just like the four UnitNModules lists, so an entry that moves
    ''' between them is a list item rather than a separate control.
    ''' </summary>
    Friend WithEvents NewHardware As System.Windows.Forms.ListBox
    Friend WithEvents cmdSet4 As System.Windows.Forms.Button
    Friend WithEvents lblHdw As System.Windows.Forms.Label
    Friend WithEvents cmdScan As System.Windows.Forms.Button
    Friend WithEvents tabRecipe As System.Windows.Forms.TabPage
    Friend WithEvents tabHardware As System.Windows.Forms.TabPage
    Friend WithEvents Unit4Modules As System.Windows.Forms.ListBox
    Friend WithEvents cmdSet3 As System.Windows.Forms.Button
    Friend WithEvents tabRegional As System.Windows.Forms.TabPage
    Friend WithEvents cmbLogFilter As System.Windows.Forms.ComboBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdSvDef As System.Windows.Forms.Button
    Friend WithEvents chkOvlTMFC As System.Windows.Forms.CheckBox
    Friend WithEvents chkOvlMix As System.Windows.Forms.CheckBox
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents tabController As System.Windows.Forms.TabPage
    ''' <summary>
    ''' tabSetup is the TabControl that holds the tabController, tabRegional, tabHardware, tabRecipe
    ''' and tabAdmin pages declared in this region.
    ''' </summary>
    Friend WithEvents tabSetup As System.Windows.Forms.TabControl
    Friend WithEvents Unit3Modules As System.Windows.Forms.ListBox
    Friend WithEvents Unit2Modules As System.Windows.Forms.ListBox
    Friend WithEvents cmdSet2 As System.Windows.Forms.Button
    Friend WithEvents cmbMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    ''' <summary>
    ''' RadioButtons that share one parent container clear each other automatically, so only one
    ''' option within a group can be checked at a time.
    ''' </summary>
    Friend WithEvents opt4Gas As System.Windows.Forms.RadioButton
    Friend WithEvents opt3GasDO As System.Windows.Forms.RadioButton
    Friend WithEvents opt2Gas As System.Windows.Forms.RadioButton
    Friend WithEvents opt3GasCCpH As System.Windows.Forms.RadioButton
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCal As System.Windows.Forms.Button
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSoftwareRev As System.Windows.Forms.Label
    Friend WithEvents lblDLLRev As System.Windows.Forms.Label
    ''' <summary>
    ''' cmdSet1 through cmdSet4 and cmdReset1 through cmdReset4 line up one to one with the four
    ''' UnitNModules lists, and each has a matching control with an X suffix further down.
    ''' </summary>
    Friend WithEvents cmdSet1 As System.Windows.Forms.Button
    Friend WithEvents Unit1Modules As System.Windows.Forms.ListBox
    Friend WithEvents lblCycle As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents txtCyTime As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCyTime As System.Windows.Forms.Label
    Friend WithEvents cmdSetTime As System.Windows.Forms.Button
    Friend WithEvents txtOffTime As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can update the text boxes
    ''' directly, but a slow handler blocks the form while it runs.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtAMPM As System.Windows.Forms.TextBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents lblOffTime As System.Windows.Forms.Label
    Friend WithEvents txtMins As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The hour, minute, AM/PM, day, month and year fields are separate text boxes, so any date
    ''' built from them depends on each one parsing on its own.
    ''' </summary>
    Friend WithEvents txtHours As System.Windows.Forms.TextBox
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents txtDay As System.Windows.Forms.TextBox
    Friend WithEvents txtMonth As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' optRedox and optDualpH are RadioButtons, and when they share a container checking one clears
    ''' the other; DualpH above is a Boolean separate from both of them.
    ''' </summary>
    Friend WithEvents optRedox As System.Windows.Forms.RadioButton
    Friend WithEvents optDualpH As System.Windows.Forms.RadioButton
    Friend WithEvents cmbVesselSize As System.Windows.Forms.ComboBox
    Friend WithEvents txtUnitName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSvAs As System.Windows.Forms.Button
    Friend WithEvents optO2Enrh As System.Windows.Forms.RadioButton
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdReset1 As System.Windows.Forms.Button
    ''' <summary>
    ''' cmbSCADAMode and cmdSetSCADA are declared next to each other in GroupBox11.
    ''' </summary>
    Friend WithEvents cmbSCADAMode As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSetSCADA As System.Windows.Forms.Button
    ''' <summary>
    ''' The X-suffixed buttons are fields separate from cmdScan, cmdSetN and cmdResetN, each with
    ''' its own event wiring.
    ''' </summary>
    Friend WithEvents cmdScanX As System.Windows.Forms.Button
    Friend WithEvents cmdSet4X As System.Windows.Forms.Button
    Friend WithEvents lstRecipes As System.Windows.Forms.ListBox
    Friend WithEvents cmdSet3X As System.Windows.Forms.Button
    Friend WithEvents cmdSet2X As System.Windows.Forms.Button
    Friend WithEvents cmdSet1X As System.Windows.Forms.Button
    Friend WithEvents cmdReset4X As System.Windows.Forms.Button
    Friend WithEvents cmdReset3X As System.Windows.Forms.Button
    Friend WithEvents cmdReset2X As System.Windows.Forms.Button
    Friend WithEvents cmdReset1X As System.Windows.Forms.Button
    ''' <summary>
    ''' opt3GasCO2 and opt3GasNH3 are two more RadioButtons, and each one clears its siblings only
    ''' if it shares a container with the other gas options.
    ''' </summary>
    Friend WithEvents opt3GasCO2 As System.Windows.Forms.RadioButton
    Friend WithEvents opt3GasNH3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' cmdFactory is the last designer field, so nothing in this region depends on a control
    ''' declared after it.
    ''' </summary>
    Friend WithEvents cmdFactory As System.Windows.Forms.Button
#End Region
End Class
