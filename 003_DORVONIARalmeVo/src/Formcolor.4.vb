' Handles label clicks, paging and unit changes on a form that lists loops for one unit at a time.
' Each lblSP, lblUN and lblCas label passes a zero-based loop index to LoopButtonClick.
' ChangeUnitUpdate and the page buttons set iRec, the first loop shown, store it per unit in
' MainForm.TopLoopNum and redraw through FillTable, so every unit remembers its own page. Hiding
' the form stops Timer1.
Option Strict Off
Option Explicit On

Imports B310CTRL.clsQUAVOVEXEventLogger
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports DORVONIA.RalmeVo.Formcolor
Partial Public Class Formcolor
	Inherits System.Windows.Forms.Form

    Public Delegate Sub OpenHardwareEventHandler()


    ''' <summary>
    ''' One loop's settings and readings as a value type; assigning an stlp copies every field, so
    ''' changes to a copy do not reach the original.
    ''' </summary>
    Public Structure stlp
        Dim LpNumber As Integer 'Loop Number
        Dim LoopType As Integer
        Dim ControlMode As Integer 'Average/Single
        Dim InputType As Integer 'Input Type
        Dim InputModule As Integer
        Dim InputDevice As Integer
        Dim CascadeFrom As Integer
        Dim CurrVal As Double
        Dim Setpoint As Double
        Dim Outpercent As Double
        Dim Units As String
        Dim LpName As String
        Dim Active As Boolean 'Calibration Status Flag
        Dim OutADev As Integer 'Output Device
        Dim ShutDn As Integer 'Shutdown Type
    End Structure


	''' <summary>
	''' The number in the label name minus one is the index passed on, so lblSP10 gives 9 and lblSP2
	''' gives 1.
	''' </summary>
	Private Sub lblSP10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP10.Click
		LoopButtonClick(9)
	End Sub
	
	Private Sub lblSP2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP2.Click
		LoopButtonClick(1)
	End Sub

	Private Sub lblSP3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP3.Click
		LoopButtonClick(2)
	End Sub

	Private Sub lblSP4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP4.Click
		LoopButtonClick(3)
	End Sub

	Private Sub lblSP5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP5.Click
		LoopButtonClick(4)
	End Sub
	
	Private Sub lblSP6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP6.Click
		LoopButtonClick(5)
	End Sub

	Private Sub lblSP7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP7.Click
		LoopButtonClick(6)
	End Sub

	Private Sub lblSP8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP8.Click
		LoopButtonClick(7)
	End Sub

	Private Sub lblSP9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP9.Click
		LoopButtonClick(8)
	End Sub
	
	''' <summary>
	''' Same one-based to zero-based rule as the lblSP handlers: lblUN1 gives 0, lblUN10 gives 9.
	''' </summary>
	Private Sub lblUN1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN1.Click
		LoopButtonClick(0)
	End Sub

	Private Sub lblUN10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN10.Click
		LoopButtonClick(9)
	End Sub

	Private Sub lblUN2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN2.Click
		LoopButtonClick(1)
	End Sub

	Private Sub lblUN3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN3.Click
		LoopButtonClick(2)
	End Sub
	
	Private Sub lblUN4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN4.Click
		LoopButtonClick(3)
	End Sub
	
	Private Sub lblUN5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN5.Click
		LoopButtonClick(4)
	End Sub
	
	Private Sub lblUN6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN6.Click
		LoopButtonClick(5)
	End Sub
	
	Private Sub lblUN7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN7.Click
		LoopButtonClick(6)
	End Sub
	
	Private Sub lblUN8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN8.Click
		LoopButtonClick(7)
	End Sub
	
	Private Sub lblUN9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUN9.Click
		LoopButtonClick(8)
	End Sub

	''' <summary>
	''' Same rule again for the lblCas labels, lblCas1 giving 0.
	''' </summary>
	Private Sub lblCas1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas1.Click
		LoopButtonClick(0)
	End Sub

	Private Sub lblCas10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas10.Click
		LoopButtonClick(9)
	End Sub

	Private Sub lblCas2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas2.Click
		LoopButtonClick(1)
	End Sub

	Private Sub lblCas3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas3.Click
		LoopButtonClick(2)
	End Sub

	Private Sub lblCas4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas4.Click
		LoopButtonClick(3)
	End Sub

	Private Sub lblCas5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas5.Click
		LoopButtonClick(4)
	End Sub

	Private Sub lblCas6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas6.Click
		LoopButtonClick(5)
	End Sub

	Private Sub lblCas7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas7.Click
		LoopButtonClick(6)
	End Sub

	Private Sub lblCas8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas8.Click
		LoopButtonClick(7)
	End Sub

	Private Sub lblCas9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCas9.Click
		LoopButtonClick(8)
	End Sub

	''' <summary>
	''' Switches the form to NewUnit; iRec is loaded from that unit's stored top loop before
	''' FillTable runs, so the table reopens at the page last shown for that unit.
	''' </summary>
	Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)

		iRec = MainForm.TopLoopNum(NewUnit)

		FillLoops(NewUnit)
		FillTable(NewUnit)

		Dim i As Integer, b As Button, bLock As Boolean
		' Buttons 0 to 9 are recoloured from the controller's OITLocked flag: light grey when
		' locked, clrCmdFore otherwise. Only ForeColor changes here; Enabled is left as it is.
		bLock = objController(NewUnit).OITLocked

		For i = 0 To 9
			b = GetButton(i)

			If bLock = False Then
				b.ForeColor = clrCmdFore
			Else
                b.ForeColor = System.Drawing.Color.LightGray
			End If
		Next

	End Sub

	''' <summary>
	''' Moves the first shown loop forward by 8, then clamps it twice.
	''' </summary>
	Private Sub cmdPageDn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPageDn.Click

		Try
			'Reset Automatic Logoff Timer
			LogOffTimer = 0

			iRec = iRec + 8
			' Example: with 30 loops and iRec 16, the new 24 is cut to 21 here; with 40 loops, 24
			' passes this check and the next line cuts it to 22.
			If iRec > iNumDispLps - 9 Then iRec = iNumDispLps - 9
			If iRec > 22 Then iRec = 22
			' Saved per unit before redrawing so a later ChangeUnitUpdate returns to this page.
			MainForm.TopLoopNum(UnitNumber) = iRec
			FillTable(UnitNumber)
		Catch exc As Exception
			' Exceptions are shown in a critical message box and, when EvLogger exists, written to
			' the log file with their stack trace, so they do not leave the click handler.
			MsgBox(exc.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR - CmdPageDown")
			'Log Exception
			If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.Err, LogTargets.File, exc.Message & exc.StackTrace)
		Finally
		End Try
	End Sub

	''' <summary>
	''' Moves the first shown loop back by 8 with a floor of 0, then saves and redraws the same way
	''' as page down.
	''' </summary>
	Private Sub cmdPageUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPageUp.Click

		Try
			'Reset Automatic Logoff Timer
			LogOffTimer = 0

			' Above 7 there are at least 8 to subtract without going negative: iRec 11 becomes 3,
			' while iRec 5 becomes 0.
			If iRec > 7 Then
				iRec = iRec - 8
			Else
				iRec = 0
			End If
			MainForm.TopLoopNum(UnitNumber) = iRec
			FillTable(UnitNumber)
		Catch exc As Exception
			MsgBox(exc.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR - CmdPageUp")
			'Log Exception
			If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.Err, LogTargets.File, exc.Message & exc.StackTrace)
		Finally
		End Try

	End Sub

	Private Sub btn1_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btn1.EnabledChanged

	End Sub
	
	''' <summary>
	''' Runs on every visibility change, but only the hidden case acts; nothing in this handler
	''' restarts Timer1 when the form is shown again.
	''' </summary>
	Private Sub Formcolor_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.VisibleChanged
		If Visible = False Then
			Timer1.Stop()
            Timer1.Enabled = False
		End If
	End Sub
	
	'**********************************************************************************************
	'**********************************************************************************************
#Region "Windows Form Designer generated code "
#End Region 
End Class
