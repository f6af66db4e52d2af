Option Strict Off
Option Explicit On 
Imports System
Imports DordaFen
Imports SequenceController
Partial Public Class frmPump
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the pump screen's state, its constants and its control fields, and builds the form in
    ''' a fixed order: designer layout, then screen positioning, then control setup, then clearing
    ''' the timer flag. Pump controls come in sets whose names end in 1, 2 or 3, one set for each
    ''' pump slot on the page, and per-slot fields such as iTime1 to iTime3 and iPrimeCM1 to
    ''' iPrimeCM3 follow the same numbering. Colours and fonts are held as Object, which works only
    ''' because Option Strict Off allows late-bound conversion when they are assigned to control
    ''' properties.
    ''' </summary>
    Public Event OpenHardware As OpenHardwareEventHandler

	''' <summary>
	''' The constructor sets this to False as its last step, after SetupControls, so it is False
	''' when construction ends whatever SetupControls did with it.
	''' </summary>
	Private TimerFlag As Boolean
	''' <summary>
	''' The button colours are copied from shared values when the form is created, so later changes
	''' to those shared values do not reach an open form.
	''' </summary>
	Private clrCmdBack As Object = clrInnerButtonBack 'Off
	Private clrCmdFore As Object = clrInnerButtonFore
	Private clrCmdSelBack As Object = clrInnerButtonSelBack 'Selected
	Private clrcmdSelFore As Object = clrInnerButtonSelFore
	''' <summary>
	''' Each pump mode has a fixed back and fore colour pair, which ties the colour shown to the
	''' mode: red for off, green for auto, lime green for manual and blue for prime.
	''' </summary>
	Private clrOFFBack As Object = Color.Red
	Private clrOFFFore As Object = Color.White
	Private clrAutoBack As Object = Color.Green
	Private clrAutoFore As Object = Color.White
	Private clrManualBack As Object = Color.LimeGreen
	Private clrManualFore As Object = Color.White
	Private clrPrimeBack As Object = Color.MediumBlue
	Private clrPrimeFore As Object = Color.White
	''' <summary>
	''' Mode codes are single bits except OFF, which is zero: IAUTO 1, MANUAL 2, PRIME 8, IRMV 16.
	''' Because OFF is zero, testing it with And always gives zero, so OFF can only be found by an
	''' equality check.
	''' </summary>
	Private Const OFF As Integer = 0
	Private Const PRIME As Integer = 8
	Private Const MANUAL As Integer = 2
	Private Const IAUTO As Integer = 1
	Private Const IRMV As Integer = 16
	''' <summary>
	''' Assignment codes reuse the same bit values as the mode codes: ACID equals IAUTO, BASE equals
	''' MANUAL, NUTRIENT equals PRIME and HARVEST equals IRMV. A bare integer therefore does not
	''' show which of the two sets it comes from.
	''' </summary>
	Private Const NONE As Integer = 0
	Private Const ACID As Integer = 1
	Private Const BASE As Integer = 2
	Private Const FOAM As Integer = 4
	Private Const NUTRIENT As Integer = 8
	Private Const HARVEST As Integer = 16
	''' <summary>
	''' Calibration slot of each pump, the value iRunCal holds while that pump calibrates.
	''' </summary>
	Public Enum Pumps
		Pump1 = 0
		Pump2 = 1
		Pump3 = 2
	End Enum
	''' <summary>
	''' Pump control modes the pump screen shows: off, manual and prime (the mode the Prime
	''' button stands for).
	''' </summary>
	Private Enum ePIDMode
		PID_MODE_OFF = 0
		PID_MODE_MANUAL = 2
		PID_MODE_PRIME = 8
	End Enum
	''' <summary>
	''' Fonts are held as Object and copied from sFont and s16Font when the form is created.
	''' </summary>
	Private PumpFont As Object = sFont
	Private s16PumpFont As Object = s16Font
	''' <summary>
	''' Per-slot counters, one for each of the three pumps, starting at zero.
	''' </summary>
	Private iTime1 As Integer = 0
	Private iTime2 As Integer = 0
	Private iTime3 As Integer = 0
	''' <summary>
	''' These start at 255 instead of 0, the same starting value as m_UnitNumber and the prime
	''' fields, so a value of zero is different from the starting state.
	''' </summary>
	Private iPanel As Integer = 255
	Private iRunCal As Integer = 255
	Private iCalMinutes As Integer = 0
	''' <summary>When the running calibration's present minute ends (PumpUpdate counts it then).</summary>
	Private dCalMinute As Date
	Private iDispSeconds As Integer = 255
	''' <summary>
	''' Stays Nothing until a calibration form is assigned, so any use of it needs a prior
	''' assignment.
	''' </summary>
	Private fCalWait As frmPumpCal
	Private iDisplay As Integer = 0
	''' <summary>
	''' Prime fields for slots 1 to 3, all starting at 255, the same as the other 255 starts.
	''' </summary>
	Private iPrimeCM1 As Integer = 255
	Private iPrimeCM2 As Integer = 255
	Private iPrimeCM3 As Integer = 255
	Private iPrimeSet1 As Integer = 255
	Private iPrimeSet2 As Integer = 255
	Private iPrimeSet3 As Integer = 255
    ''' <summary>
    ''' VB array bounds include the top index, so this holds 32 Points, indexes 0 to 31, and each
    ''' one starts as (0, 0).
    ''' </summary>
    Private PumpData(31) As Point
	Private m_Active As Boolean = False
	''' <summary>
	''' Backs UnitNumber and reads 255 until a value is assigned.
	''' </summary>
	Private m_UnitNumber As Integer = 255
	Friend WithEvents Panel100 As System.Windows.Forms.Panel
	''' <summary>
	''' Declared WithEvents, so Handles clauses elsewhere in the class can attach to its Tick event.
	''' </summary>
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblPWM1 As System.Windows.Forms.Label
    Friend WithEvents txtPWM1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblLoop1 As System.Windows.Forms.Label
    Friend WithEvents lblSetPoint1 As System.Windows.Forms.Label
    Friend WithEvents lblSetpt1 As System.Windows.Forms.Label


	Public Property Active() As Boolean
		Get
			' Assigning to the property name sets the value the Get returns.
			Active = m_Active
		End Get
		Set(ByVal Value As Boolean)

		End Set
	End Property

	''' <summary>
	''' Reads and writes m_UnitNumber without checking the value, so any integer, including a
	''' negative one, is stored as given.
	''' </summary>
	Public Property UnitNumber() As Integer
		Get
			UnitNumber = m_UnitNumber
		End Get
		Set(ByVal Value As Integer)
			m_UnitNumber = Value
		End Set
	End Property

#Region " Windows Form Designer generated code "

	''' <summary>
	''' The order matters: controls must exist from InitializeComponent before the form is
	''' positioned and before SetupControls works on them.
	''' </summary>
	Public Sub New()
		MyBase.New()


		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Now allign the screen
        Dim argfrm As System.Windows.Forms.Form = Me
		' Me is passed through a local variable typed as Form, not passed directly.
		PositionScreen(argfrm)
		' Set the controls
		SetupControls()
		TimerFlag = False
	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' Child components are released only on an explicit dispose; on finalization only the base
		' class cleans up.
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs on both paths, so the base form always releases its own resources.
		MyBase.Dispose(disposing)
	End Sub

    ''' <summary>
    ''' Slot 2 controls: assignment label, setpoint labels, PWM label and text box, and loop label,
    ''' matching the slot 1 set declared above.
    ''' </summary>
    Friend WithEvents lblAsgn2 As System.Windows.Forms.Label
    Friend WithEvents lblSetpt2 As System.Windows.Forms.Label
    Friend WithEvents lblSetpoint2 As System.Windows.Forms.Label
    Friend WithEvents lblPWM2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtPWM2 As System.Windows.Forms.TextBox
    Friend WithEvents lblLoop2 As System.Windows.Forms.Label

	''' <summary>
	''' Labels for slot 1's current value and its units.
	''' </summary>
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents lblCval1 As System.Windows.Forms.Label
	Friend WithEvents lblUnit1 As System.Windows.Forms.Label
	Friend WithEvents lblUnitCV1 As System.Windows.Forms.Label

	''' <summary>
	''' Each GroupBox gathers one kind of control for one slot. GroupBox10, GroupBox20 and
	''' GroupBox30 hold the mode buttons; GroupBox11, GroupBox21 and GroupBox31 hold the assignment
	''' pop-up; the other groups hold calibration, totals and the assignment choices.
	''' </summary>
	Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdOff1 As System.Windows.Forms.Button
	Friend WithEvents cmdManual1 As System.Windows.Forms.Button
	Friend WithEvents cmdPrime1 As System.Windows.Forms.Button
	Friend WithEvents cmdRmv1 As System.Windows.Forms.Button

	Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
	Friend WithEvents lblAsgn1 As System.Windows.Forms.Label
	Friend WithEvents cmdPopAsgn1 As System.Windows.Forms.Button

	Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdCalibrate1 As System.Windows.Forms.Button
	Friend WithEvents lblCalibrated1 As System.Windows.Forms.Label
	Friend WithEvents lblTotal1 As System.Windows.Forms.Label

	Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdBase1 As System.Windows.Forms.Button
	Friend WithEvents cmdAcid1 As System.Windows.Forms.Button
	Friend WithEvents cmdFoam1 As System.Windows.Forms.Button
	Friend WithEvents cmdNone1 As System.Windows.Forms.Button
	Friend WithEvents lblAsignment1 As System.Windows.Forms.Label

	Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdBase2 As System.Windows.Forms.Button
	Friend WithEvents cmdAcid2 As System.Windows.Forms.Button
	Friend WithEvents cmdFoam2 As System.Windows.Forms.Button
	Friend WithEvents cmdNone2 As System.Windows.Forms.Button
	Friend WithEvents lblAsignment2 As System.Windows.Forms.Label
	Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
	Friend WithEvents lblTotal2 As System.Windows.Forms.Label
	Friend WithEvents lblCalibrated2 As System.Windows.Forms.Label
	Friend WithEvents cmdCalibrate2 As System.Windows.Forms.Button
	Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdPopAsgn2 As System.Windows.Forms.Button
	Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdRmv2 As System.Windows.Forms.Button
	Friend WithEvents cmdPrime2 As System.Windows.Forms.Button
	Friend WithEvents cmdManual2 As System.Windows.Forms.Button
	Friend WithEvents cmdOff2 As System.Windows.Forms.Button
	Friend WithEvents lblUnitCV2 As System.Windows.Forms.Label
	Friend WithEvents lblUnit2 As System.Windows.Forms.Label
	Friend WithEvents lblCVal2 As System.Windows.Forms.Label

	''' <summary>
	''' Slot 3 assignment buttons, followed by calibration controls for all slots: duration buttons
	''' of 15, 30 and 60 minutes, start and cancel, a progress bar, an amount entry with its Set
	''' button, and labels for time, calibration value and total.
	''' </summary>
	Friend WithEvents GroupBox33 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdBase3 As System.Windows.Forms.Button
	Friend WithEvents cmdAcid3 As System.Windows.Forms.Button
	Friend WithEvents cmdFoam3 As System.Windows.Forms.Button
	Friend WithEvents lblCalVal3 As System.Windows.Forms.Label
	Friend WithEvents lblTotVal3 As System.Windows.Forms.Label
	Friend WithEvents lblCalVal2 As System.Windows.Forms.Label
	Friend WithEvents lblTotVal2 As System.Windows.Forms.Label
	Friend WithEvents lblTotVal1 As System.Windows.Forms.Label
	Friend WithEvents lblCalVal1 As System.Windows.Forms.Label
	Friend WithEvents lblRTime3 As System.Windows.Forms.Label
	Friend WithEvents cmd15Min3 As System.Windows.Forms.Button
	Friend WithEvents cmd30Min3 As System.Windows.Forms.Button
	Friend WithEvents cmd60Min3 As System.Windows.Forms.Button
	Friend WithEvents cmdStart3 As System.Windows.Forms.Button
	Friend WithEvents cmdCalCancel3 As System.Windows.Forms.Button
	Friend WithEvents pbrProgress3 As System.Windows.Forms.ProgressBar
	Friend WithEvents lblAmount3 As System.Windows.Forms.Label
	Friend WithEvents cmdNone3 As System.Windows.Forms.Button
	Friend WithEvents lblAsignment3 As System.Windows.Forms.Label
	Friend WithEvents GroupBox32 As System.Windows.Forms.GroupBox
	Friend WithEvents txtAmount3 As System.Windows.Forms.TextBox
	Friend WithEvents cmdSet3 As System.Windows.Forms.Button
	Friend WithEvents lblTotal3 As System.Windows.Forms.Label
	Friend WithEvents GroupBox34 As System.Windows.Forms.GroupBox
	Friend WithEvents lblCalibrated3 As System.Windows.Forms.Label
	Friend WithEvents lblRTime2 As System.Windows.Forms.Label
	Friend WithEvents cmd15Min2 As System.Windows.Forms.Button
	Friend WithEvents cmd30Min2 As System.Windows.Forms.Button
	Friend WithEvents cmd60Min2 As System.Windows.Forms.Button
	Friend WithEvents cmdStart2 As System.Windows.Forms.Button
	Friend WithEvents cmdCalibrate3 As System.Windows.Forms.Button
	Friend WithEvents cmdCalCancel2 As System.Windows.Forms.Button
	Friend WithEvents GroupBox31 As System.Windows.Forms.GroupBox
	Friend WithEvents pbrProgress2 As System.Windows.Forms.ProgressBar
	Friend WithEvents lblAmount2 As System.Windows.Forms.Label
	Friend WithEvents cmdPopAsgn3 As System.Windows.Forms.Button
	Friend WithEvents txtAmount2 As System.Windows.Forms.TextBox
	Friend WithEvents cmdSet2 As System.Windows.Forms.Button
	Friend WithEvents lblAsgn3 As System.Windows.Forms.Label
	Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
	Friend WithEvents lblRTime1 As System.Windows.Forms.Label
	Friend WithEvents cmd15Min1 As System.Windows.Forms.Button
	Friend WithEvents cmd30Min1 As System.Windows.Forms.Button
	Friend WithEvents cmd60Min1 As System.Windows.Forms.Button
	Friend WithEvents cmdStart1 As System.Windows.Forms.Button
	Friend WithEvents cmdCalCancel1 As System.Windows.Forms.Button
	Friend WithEvents pbrProgress1 As System.Windows.Forms.ProgressBar
	Friend WithEvents lblAmount1 As System.Windows.Forms.Label
	Friend WithEvents txtAmount1 As System.Windows.Forms.TextBox
	Friend WithEvents cmdSet1 As System.Windows.Forms.Button
	Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
	''' <summary>
	''' One total-reset button for each slot.
	''' </summary>
	Friend WithEvents cmdTotalRst3 As System.Windows.Forms.Button
	Friend WithEvents cmdTotalRst2 As System.Windows.Forms.Button
	Friend WithEvents cmdTotalRst1 As System.Windows.Forms.Button
	''' <summary>
	''' Level buttons, Lv2 and Lv3, each with Wet and Dry variants for every slot.
	''' </summary>
	Friend WithEvents cmdLv2Wet3 As System.Windows.Forms.Button
	Friend WithEvents cmdLv2Dry3 As System.Windows.Forms.Button
	Friend WithEvents cmdLv3Wet3 As System.Windows.Forms.Button
	Friend WithEvents cmdLv3Dry3 As System.Windows.Forms.Button
	Friend WithEvents cmdLv2Wet2 As System.Windows.Forms.Button
	Friend WithEvents cmdLv2Dry2 As System.Windows.Forms.Button
	Friend WithEvents cmdLv3Wet2 As System.Windows.Forms.Button
	Friend WithEvents cmdLv3Dry2 As System.Windows.Forms.Button
	Friend WithEvents cmdLv2Wet1 As System.Windows.Forms.Button
	Friend WithEvents GroupBox30 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdLv2Dry1 As System.Windows.Forms.Button
	Friend WithEvents cmdLv3Wet1 As System.Windows.Forms.Button
	Friend WithEvents cmdLv3Dry1 As System.Windows.Forms.Button
	Friend WithEvents lblCurrVal3 As System.Windows.Forms.Label
	Friend WithEvents lblCurrVal2 As System.Windows.Forms.Label
	Friend WithEvents cmdRmv3 As System.Windows.Forms.Button
	Friend WithEvents lblCurrVal1 As System.Windows.Forms.Label
	''' <summary>
	''' cmdPrev and cmdNext move between pages of pumps; the three slot control sets are reused on
	''' every page.
	''' </summary>
	Friend WithEvents cmdPrev As System.Windows.Forms.Button
	Friend WithEvents cmdNext As System.Windows.Forms.Button
	Friend WithEvents txtPWM3 As System.Windows.Forms.TextBox
	Friend WithEvents lblPWM3 As System.Windows.Forms.Label
	Friend WithEvents lblLoop3 As System.Windows.Forms.Label
	Friend WithEvents lblSetpoint3 As System.Windows.Forms.Label
	Friend WithEvents lblSetpt3 As System.Windows.Forms.Label
	Friend WithEvents lblCVal3 As System.Windows.Forms.Label
	Friend WithEvents lblUnit3 As System.Windows.Forms.Label
	Friend WithEvents lblUnitCV3 As System.Windows.Forms.Label
	Friend WithEvents cmdOff3 As System.Windows.Forms.Button
	Friend WithEvents cmdManual3 As System.Windows.Forms.Button
	Friend WithEvents cmdPrime3 As System.Windows.Forms.Button
	''' <summary>
	''' The designer container, released by Dispose only when disposing is True.
	''' </summary>
	Private components As System.ComponentModel.IContainer
#End Region


End Class
