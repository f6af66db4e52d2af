Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

    '*****************************************************************************
    '*** Class Variables
    '*****************************************************************************
    'fonts
    'actuator states
    Const OFF As Integer = &H0
    ''' <summary>
    ''' Each non-zero actuator state is a single bit (1, 2, 8, 16), so a state can be tested with
    ''' And. OFF is 0, so "x And OFF" is always 0, and OFF has to be tested with equality instead.
    ''' </summary>
    Const PRIME As Integer = &H8
    Const MANUAL As Integer = &H2
    Const IAUTO As Integer = &H1
    Const IRMV As Integer = &H10

    'solution types
    Const NONE As Integer = &H0
    ''' <summary>
    ''' Solution types follow the same single-bit pattern (1, 2, 4, 8, 16) as the actuator states.
    ''' NONE is 0 and cannot be found with And.
    ''' </summary>
    Const ACID As Integer = &H1
    Const BASE As Integer = &H2
    Const FOAM As Integer = &H4
    Const NUTRIENT As Integer = &H8
    Const HARVEST As Integer = &H10

    '*****************************************************************************
    '*** Window management
    '*****************************************************************************



    Public Property Active() As Boolean
        Get
            ' The constructor sets m_Active to False, and the property setter does not change it.
            Return m_Active
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    '*****************************************************************************
    '*** Public Property UnitNumber
    '***
    '*** Sets which unit is displayed by the form
    '*****************************************************************************

    Public Property UnitNumber() As Integer
        Get
            Return m_UnitNumber
        End Get
        Set(ByVal Value As Integer)
            m_UnitNumber = Value
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        Me.clrCmdBack = Globals.clrInnerButtonBack
        Me.clrCmdFore = Globals.clrInnerButtonFore
        Me.clrCmdSelBack = Globals.clrInnerButtonSelBack
        Me.clrcmdSelFore = Globals.clrInnerButtonSelFore
        Me.clrOFFBack = System.Drawing.Color.Red
        Me.clrOFFFore = System.Drawing.Color.White
        Me.clrAutoBack = System.Drawing.Color.Green
        Me.clrAutoFore = System.Drawing.Color.White
        Me.clrManualBack = System.Drawing.Color.LimeGreen
        Me.clrManualFore = System.Drawing.Color.White
        Me.clrPrimeBack = System.Drawing.Color.MediumBlue
        Me.clrPrimeFore = System.Drawing.Color.White
        'fonts
        Me.PumpFont = Globals.sFont
        Me.s16PumpFont = Globals.s16Font
        Me.iTime1 = 0
        Me.iTime2 = 0
        Me.iTime3 = 0
        ' These fields start at &HFF (255), not 0. The timers and iCalMinutes start at 0, so code
        ' that reads these fields must treat 255 as a value of its own, separate from the zeroed
        ' counters.
        Me.iPanel = &HFF
        Me.iRunCal = &HFF
        Me.iCalMinutes = 0
        Me.iDispSeconds = &HFF
        Me.iDisplay = 0
        Me.iPrimeCM1 = &HFF
        Me.iPrimeCM2 = &HFF
        Me.iPrimeCM3 = &HFF
        Me.iPrimeSet1 = &HFF
        Me.iPrimeSet2 = &HFF
        Me.iPrimeSet3 = &HFF

        'Comments on the redimensioning of the arrays. We create a default array
        'with at least 16 entries because all data in the controller are stored as
        'packed 16 bit intergers. When we put pumps only a subset of the 16 bit
        'array is used. See DesignQUAVOVEXLib for details.

        ReDim Me.PumpData(15)


        Me.m_Active = False
        ' UnitNumber reads 255 until a caller assigns it. Set it before anything depends on which
        ' unit the form shows.
        Me.m_UnitNumber = &HFF

        InitializeComponent()
        ' PositionScreen and SetupControls run after InitializeComponent. The WithEvents controls
        ' are Nothing until InitializeComponent creates them, so calling either earlier would find
        ' no controls.
        Dim z As System.Windows.Forms.Form = Me
        Module1.PositionScreen(z)
        SetupControls()
        TimerFlag = False
    End Sub
    ''' <summary>
    ''' Managed components are released only when disposing is True, which is an explicit Dispose
    ''' call. On the finalizer path they are left alone, and the base class always runs last.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer
End Class
