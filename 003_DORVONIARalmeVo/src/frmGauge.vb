Option Strict Off
Option Explicit On

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

#Region "Component definitions"
    ''' <summary>
    ''' Container that InitializeComponent can register components in; Dispose releases it together
    ''' with every component it holds.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Its handler is not in this file, but TimerFlag is cleared in the constructor before any tick
    ''' can run.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdConfiguration As System.Windows.Forms.Button
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents pnlSetpoint As System.Windows.Forms.Panel
    Friend WithEvents lblSetLowLim As System.Windows.Forms.Label
    Friend WithEvents lblSetHighLim As System.Windows.Forms.Label
    Friend WithEvents lblSet As System.Windows.Forms.Label
    Friend WithEvents lblSet2 As System.Windows.Forms.Label
    Friend WithEvents pnlOut As System.Windows.Forms.Panel
    Friend WithEvents pnlCV As System.Windows.Forms.Panel
    Friend WithEvents lblOutLowLim As System.Windows.Forms.Label
    Friend WithEvents lblOutHighLim As System.Windows.Forms.Label
    Friend WithEvents lblCVLowLim As System.Windows.Forms.Label
    Friend WithEvents lblCVHighLim As System.Windows.Forms.Label
    Friend WithEvents lblOut As System.Windows.Forms.Label
    Friend WithEvents lblCV As System.Windows.Forms.Label
    Friend WithEvents lblOut2 As System.Windows.Forms.Label
    Friend WithEvents lblCV2 As System.Windows.Forms.Label
    Friend WithEvents txtSetpoint As System.Windows.Forms.TextBox
    Friend WithEvents lblSetpoint As System.Windows.Forms.Label
    Friend WithEvents cmdAlarmSettings As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdManual As System.Windows.Forms.Button
    Friend WithEvents cmdAuto As System.Windows.Forms.Button
    Friend WithEvents cmdOFF As System.Windows.Forms.Button
    Friend WithEvents lblCurrVal As System.Windows.Forms.Label
    Friend WithEvents lblNormal As System.Windows.Forms.Label
    Friend WithEvents cmdRstTotal As System.Windows.Forms.Button
    Friend WithEvents lblLimits As System.Windows.Forms.Label
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblSetLow As System.Windows.Forms.Label
    Friend WithEvents txtSetLow As System.Windows.Forms.TextBox
    Friend WithEvents lblSetHigh As System.Windows.Forms.Label
    Friend WithEvents cmdDel As System.Windows.Forms.Button
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents txtSetHigh As System.Windows.Forms.TextBox
    Friend WithEvents lblDspLow As System.Windows.Forms.Label
    Friend WithEvents txtFocus As System.Windows.Forms.TextBox
    Friend WithEvents txtDspLow As System.Windows.Forms.TextBox
    Friend WithEvents lblDspHigh As System.Windows.Forms.Label
    Friend WithEvents txtDspHigh As System.Windows.Forms.TextBox
    Friend WithEvents cmdFocus As System.Windows.Forms.Button
    Friend WithEvents opnlLimits As System.Windows.Forms.Panel
    Friend WithEvents lblPWM As System.Windows.Forms.Label
    Friend WithEvents lblDecPl As System.Windows.Forms.Label
    Friend WithEvents lblProportional As System.Windows.Forms.Label
    Friend WithEvents txtProportional As System.Windows.Forms.TextBox
    Friend WithEvents lblPWMUnits As System.Windows.Forms.Label
    Friend WithEvents lblIntegral As System.Windows.Forms.Label
    Friend WithEvents cmdDec3 As System.Windows.Forms.Button
    Friend WithEvents cmdDec2 As System.Windows.Forms.Button
    Friend WithEvents cmdDec0 As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents lblLpName As System.Windows.Forms.Label
    Friend WithEvents cmdDec1 As System.Windows.Forms.Button
    Friend WithEvents opnlDecPl As System.Windows.Forms.Panel
    Friend WithEvents lblFocus1 As System.Windows.Forms.Label
    Friend WithEvents cmdWetOff As System.Windows.Forms.Button
    Friend WithEvents cmdWetOn As System.Windows.Forms.Button
    Friend WithEvents cmdFoam As System.Windows.Forms.Button
    Friend WithEvents cmdO2Enrh As System.Windows.Forms.Button
    Friend WithEvents cmd4Gas As System.Windows.Forms.Button
    Friend WithEvents cmdSparge As System.Windows.Forms.Button
    Friend WithEvents pnlAddDel As System.Windows.Forms.Panel
    Friend WithEvents lblSetptUnits As System.Windows.Forms.Label
    Friend WithEvents opnlGains As System.Windows.Forms.Panel
    Friend WithEvents txtPWM As System.Windows.Forms.TextBox
    Friend WithEvents lblGains As System.Windows.Forms.Label
    Friend WithEvents cmdFactory As System.Windows.Forms.Button
    Friend WithEvents txtDeadband As System.Windows.Forms.TextBox
    Friend WithEvents lblDeadBand As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents txtNormal As System.Windows.Forms.TextBox
    Friend WithEvents txtIntegral As System.Windows.Forms.TextBox
    Friend WithEvents opnlPWM As System.Windows.Forms.Panel
#End Region

#Region "Global Variables"
    ''' <summary>
    ''' Unit number, loop number and loop type all start at 255 rather than 0, so until they are
    ''' assigned they never equal a unit, loop or type numbered 0.
    ''' </summary>
    Private m_UnitNumber As Integer = 255
    Private m_LoopNumber As Integer = 255
    Private iLpType As Integer = 255
    ''' <summary>
    ''' A Boolean already defaults to False, but the constructor also clears it explicitly after
    ''' InitializeComponent, so every new form starts with the flag off.
    ''' </summary>
    Private TimerFlag As Boolean
    ''' <summary>
    ''' These four button colours are read from Globals once per form instance, because VB runs
    ''' field initializers after MyBase.New and before the rest of the constructor. They are typed
    ''' As Object, so with Option Strict Off any use of them as a colour is resolved at run time.
    ''' </summary>
    Private clrCmdBack As Object = Globals.clrInnerButtonBack
    Private clrCmdFore As Object = Globals.clrInnerButtonFore
    Private clrCmdSelBack As Object = Globals.clrInnerButtonSelBack
    Private clrcmdSelFore As Object = Globals.clrInnerButtonSelFore

    ''' <summary>
    ''' The four gas constants give carbon dioxide, nitrogen, oxygen and air the distinct indexes 0
    ''' to 3 in that order, matching the four gas check boxes in pnlMixSelect.
    ''' </summary>
    Private Const CarbonDioxide As Integer = 0
    Private Const Nitrogen As Integer = 1
    Private Const Oxygen As Integer = 2
    Private Const Air As Integer = 3

#Region "Loop variables"
    ''' <summary>
    ''' The display range defaults to 0 to 100, so a form that never receives limits still has a
    ''' non-empty span, for example 100 minus 0 equals 100.
    ''' </summary>
    Private fDspLowLim As Double = 0
    Private fDspHighLim As Double = 100
    ''' <summary>
    ''' Output action starts at 0; the code here gives no other meaning to that value.
    ''' </summary>
    Private iOutAction As Integer = 0
    ''' <summary>
    ''' The measured value, output and setpoint all start at 0 before any reading from the loop is
    ''' stored.
    ''' </summary>
    Private fPV As Double = 0
    Private fOut As Double = 0
    Private fSet As Double = 0
    ''' <summary>
    ''' The loop name and units start as empty strings rather than Nothing, so they can be joined
    ''' into label text without a null check.
    ''' </summary>
    Private sName As String = ""
    Private sUnits As String = ""
    ''' <summary>
    ''' The control mode starts at 0. The code shown does not tie this value to the off, automatic
    ''' or manual buttons.
    ''' </summary>
    Private iCtlMode As Integer = 0
    ''' <summary>
    ''' Starts False, so a new form never begins in the shut-down state.
    ''' </summary>
    Private bWasShutDn As Boolean = False
#End Region

    ''' <summary>
    ''' Uses GraphicsUnit.Pixel, so the text is always 18 pixels high whatever the screen DPI. It is
    ''' created with each form instance and is public, so other code can use it for underlined bold
    ''' headings.
    ''' </summary>
    Public sHdwUdlFont As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Pixel)
#End Region

#Region "Form events"
    ''' <summary>
    ''' Order matters here: field initializers run first, then InitializeComponent creates the
    ''' controls, and only then is TimerFlag reset. Any setup that touches controls must go after
    ''' InitializeComponent, or the controls will still be Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        '* Initialize timer flag
        TimerFlag = False

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called from code. In that case managed components
        ' such as the timer are released; on the finalizer path they are left alone.
        If disposing Then
            ' components stays Nothing if the designer never created the container, and calling
            ' Dispose on it then would throw.
            If Not components Is Nothing Then
                components.Dispose()
            End If
            If Not sHdwUdlFont Is Nothing Then
                sHdwUdlFont.Dispose()
            End If
        End If
        ' The base form is disposed on both paths, so its window handle and child controls are
        ' released even when disposing is False.
        MyBase.Dispose(disposing)
    End Sub
#End Region

End Class
