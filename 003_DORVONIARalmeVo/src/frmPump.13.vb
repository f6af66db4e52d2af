Option Strict Off
Option Explicit On

Imports DORVONIA.B310Control
Imports DordaFen

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region " Amount Handlers"
	''' <summary>
	''' Runs the operator screen for three pump slots, which show PumpData(iDisplay),
	''' PumpData(iDisplay + 1) and PumpData(iDisplay + 2). Button events do almost no work
	''' themselves: they pass the button's Tag, or nothing, to a shared handler for their slot, so
	''' buttons on one slot differ only by Tag. Each slot has two default group boxes and popups
	''' that are swapped in and out by Visible, and iPanel records which calibration popup is open.
	''' Activation reloads data, restores the default panels, fills the controls and starts Timer1,
	''' whose ticks refresh the pumps until the form is deactivated. Each handler catches its own
	''' exceptions, shows them in a message box and logs them when EvLogger exists.
	''' </summary>
	Private Sub AmountHandler(ByVal Index As Integer)
		Try
			' Index is the slot number 1 to 3. It picks the PumpData position offset from iDisplay
			' together with that slot's text box and label, so for iDisplay = 4 and Index 3,
			' EnterInput gets position 6 with txtAmount3 and lblAmount3. Any other Index matches
			' no case and nothing happens.
			Select Case Index
				Case 1
					EnterInput(iDisplay, txtAmount1, lblAmount1)
            Case 2
					EnterInput(iDisplay + 1, txtAmount2, lblAmount2)
            Case 3
					EnterInput(iDisplay + 2, txtAmount3, lblAmount3)
			End Select
		Catch ex As Exception
			' The caption names the handler, and the box shows the stack trace as well as the
			' message; when EvLogger is Nothing the error is only shown, never logged.
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-txtAmountClk")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
#End Region

#Region " Form Load Events"
    ''' <summary>
    ''' Calls PumpUpdate on each tick, bracketed by thread log entries, and will not start a second
    ''' update while one is still running.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' TimerFlag is the reentrancy guard. A tick that arrives before an earlier one has
            ' finished returns at once instead of calling PumpUpdate again, for instance a tick
            ' raised while the error message box below is pumping messages.
            If TimerFlag Then Exit Sub
            TimerFlag = True
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.DEBUG, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, "frmPump Timer Tick")
            PumpUpdate()
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.DEBUG, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, "frmPump Timer Tick Exit")
        Catch ex As Exception
            ' Unlike the other handlers, this box shows only the message; the stack trace goes
            ' only to the log.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:Pump-Timer")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try
        ' The flag is cleared after End Try rather than inside the Try, so it is released on both
        ' the success path and the error path; if it stayed True, every later tick would exit at
        ' the guard and the display would stop refreshing. The early Exit Sub skips this line,
        ' which leaves the flag with the tick that is still running.
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' Resets the dispensed total of the pump in the given slot. It looks up that slot's loop
    ''' number and passes it, with the form's unit number and 0, to Module1.ChangePumpTotalTo0.
    ''' </summary>
    Private Sub CalRstHandler(ByVal Index As Integer)
        Dim iInput As Integer
        Try
            ' Example: with iDisplay = 3 and Index 2, the loop number comes from PumpData(4).
            Select Case Index
                Case 1
                    iInput = PumpData(iDisplay + 0).LoopNum
                Case 2
                    iInput = PumpData(iDisplay + 1).LoopNum
                Case 3
                    iInput = PumpData(iDisplay + 2).LoopNum
            End Select
            Module1.ChangePumpTotalTo0(m_UnitNumber, iInput, 0)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdCalReset")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Opens the numeric entry dialog for the setpoint of slot 1, bounded by that loop's setpoint
    ''' limits. Setpt2Handler and Setpt3Handler repeat the same steps for slots 2 and 3.
    ''' </summary>
    Private Sub Setpt1Handler()

        Try
            Dim iUnit, iLoop, iTemp As Integer
            Dim HiLimit, LowLimit As Double
            iUnit = m_UnitNumber
            iLoop = PumpData(iDisplay + 0).LoopNum
            ' The loop record comes from Globals.goLoops, indexed by unit and loop number. Its
            ' LoopType sets the pump flag below, and its SPLowLimit and SPHighLimit become the
            ' bounds given to the dialog.
            iTemp = Globals.goLoops(iUnit, iLoop).LoopType
            LowLimit = Globals.goLoops(iUnit, iLoop).SPLowLimit
            HiLimit = Globals.goLoops(iUnit, iLoop).SPHighLimit
			Dim InNumberForm As New frmInNumber
			' ShowDialog throws on a form that is already visible, so the new dialog stays hidden
			' until it is shown modally.
			InNumberForm.Visible = False
			' lblSetpt1 is given as the master control, and its current text is passed below as
			' the existing value, so the dialog starts from what the screen shows.
			InNumberForm.SetMasterCtl(lblSetpt1)
			InNumberForm.SetUnitLoop(iUnit, iLoop)
            ' A LoopType of 2 sets the pump flag; any other type clears it.
            If iTemp = 2 Then InNumberForm.IsPump(True) Else InNumberForm.IsPump(False)
            InNumberForm.SetExistingValue("Setpoint", lblSetpt1.Text)
			InNumberForm.SetChangeItem(0)
            InNumberForm.SetLimits(LowLimit, HiLimit)
			' The dialog is modal, so this handler does not return until it closes. Showing it
			' deactivates this form, which stops Timer1, so the pumps do not refresh meanwhile;
			' closing it raises Activated again, which reloads the data and resets the panels.
			InNumberForm.ShowDialog()
			InNumberForm.Dispose()

        Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-LblSetptClick")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
    End Sub

    ''' <summary>
    ''' Same steps as Setpt1Handler for slot 2: the loop comes from PumpData(iDisplay + 1), and
    ''' lblSetpt2 supplies the starting value.
    ''' </summary>
    Private Sub Setpt2Handler()
        Try
            Dim iUnit, iLoop, iTemp As Integer
            Dim HiLimit, LowLimit As Double
            iUnit = m_UnitNumber
            iLoop = PumpData(iDisplay + 1).LoopNum
            iTemp = Globals.goLoops(iUnit, iLoop).LoopType
            LowLimit = Globals.goLoops(iUnit, iLoop).SPLowLimit
            HiLimit = Globals.goLoops(iUnit, iLoop).SPHighLimit
			Dim InNumberForm As New frmInNumber
			InNumberForm.Visible = False
			InNumberForm.SetMasterCtl(lblSetpt2)
			InNumberForm.SetUnitLoop(iUnit, iLoop)
            If iTemp = 2 Then InNumberForm.IsPump(True) Else InNumberForm.IsPump(False)
			InNumberForm.SetExistingValue("Setpoint", lblSetpt2.Text)
			InNumberForm.SetChangeItem(0)
			InNumberForm.SetLimits(LowLimit, HiLimit)
			InNumberForm.ShowDialog()
			InNumberForm.Dispose()

		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-LblSetptClick")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
    End Sub

    ''' <summary>
    ''' Same steps as Setpt1Handler for slot 3: the loop comes from PumpData(iDisplay + 2), and
    ''' lblSetpt3 supplies the starting value.
    ''' </summary>
    Private Sub Setpt3Handler()
        Try
            Dim iUnit, iLoop, iTemp As Integer
            Dim HiLimit, LowLimit As Double
            iUnit = m_UnitNumber
            iLoop = PumpData(iDisplay + 2).LoopNum
            iTemp = Globals.goLoops(iUnit, iLoop).LoopType
            LowLimit = Globals.goLoops(iUnit, iLoop).SPLowLimit
            HiLimit = Globals.goLoops(iUnit, iLoop).SPHighLimit
			Dim InNumberForm As New frmInNumber
			InNumberForm.Visible = False
			InNumberForm.SetMasterCtl(lblSetpt3)
			InNumberForm.SetUnitLoop(iUnit, iLoop)
            If iTemp = 2 Then InNumberForm.IsPump(True) Else InNumberForm.IsPump(False)
			InNumberForm.SetExistingValue("Setpoint", lblSetpt3.Text)
			InNumberForm.SetChangeItem(0)
			InNumberForm.SetLimits(LowLimit, HiLimit)
			InNumberForm.ShowDialog()
			InNumberForm.Dispose()

		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-LblSetptClick")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
    End Sub

    ''' <summary>
    ''' Runs every time the form becomes active, including on return from its own dialogs and
    ''' message boxes, so each return reloads pump data and puts all three slots back on their
    ''' default panels.
    ''' </summary>
    Private Sub frmPump_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.DEBUG, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, "frmPump Activate")
        FillPumpData()
        SetPanelDefaults()
        FillControls(iDisplay)
        m_Active = True
        ' The timer is started only after data and controls are filled, so the first PumpUpdate
        ' acts on a screen already set up in this activation.
        Timer1.Enabled = True
        Timer1.Start()
	End Sub

	''' <summary>
	''' Stops the refresh whenever another window takes focus; Activated restarts it, so ticks run
	''' only while this form is the active one.
	''' </summary>
	Private Sub frmPump_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
		Timer1.Enabled = False
	End Sub
    ''' <summary>
    ''' For slot 1, GroupBox13 is the popup that cmdPopAsgn1 opens. For each slot N, GroupBoxN4 is
    ''' the calibration popup that cmdCalibrateN opens, and both kinds of popup open by hiding
    ''' GroupBoxN1 and GroupBoxN2.
    ''' </summary>
    Private Sub SetPanelDefaults()

        'Name: SetPanelDefaults
        'Abstract: Sets all the panels to the default of invisible and shows the main panel
        'Input Parameters: None
        'Return Values: None
        'Assumptions: None

        'just to change all panels under the pump name back to default of invisible
        GroupBox13.Visible = False
        GroupBox23.Visible = False
        GroupBox33.Visible = False
        GroupBox14.Visible = False
        GroupBox24.Visible = False
        GroupBox34.Visible = False
        'Show the default panels

        GroupBox11.Visible = True
        GroupBox21.Visible = True
        GroupBox31.Visible = True
        GroupBox12.Visible = True
        GroupBox22.Visible = True
        GroupBox32.Visible = True

    End Sub
#End Region

#Region " Asgn Button Click Events"
	''' <summary>
	''' Every role button of slot 1 goes to Asgn1Handler, so the chosen role travels only in the
	''' button's Tag; slots 2 and 3 follow the same pattern with Asgn2Handler and Asgn3Handler.
	''' </summary>
	Private Sub cmdAcid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAcid1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdBase1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBase1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdFoam1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFoam1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv2Dry1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv2Dry1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv2Wet1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv2Wet1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv3Dry1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv3Dry1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv3Wet1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv3Wet1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	''' <summary>
	''' Though it sits among the role buttons, this one goes to Mode1Handler, which it shares with
	''' cmdOff1 and cmdRmv1; the three are told apart by Tag.
	''' </summary>
	Private Sub cmdManual1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManual1.Click
		Mode1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdNone1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone1.Click
		Asgn1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdAcid2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAcid2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdBase2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBase2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdFoam2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFoam2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv2Dry2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv2Dry2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv2Wet2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv2Wet2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv3Dry2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv3Dry2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv3Wet2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv3Wet2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdNone2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone2.Click
		Asgn2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdAcid3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAcid3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdBase3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBase3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdFoam3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFoam3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv2Dry3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv2Dry3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv2Wet3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv2Wet3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv3Dry3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv3Dry3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdLv3Wet3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLv3Wet3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdNone3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone3.Click
		Asgn3Handler(CType(sender, Button).Tag)
	End Sub
#End Region

#Region " Saving Button Click Events"
	''' <summary>
	''' Priming lasts only while the button is held: MouseDown starts it and the matching MouseUp
	''' stops it. Each call has its own Try, so a failed start still leaves the release free to call
	''' StopPrime1.
	''' </summary>
	Private Sub cmdPrime1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime1.MouseDown
		Try
			StartPrime1()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPrime1Down")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	''' <summary>
	''' A pressed button captures the mouse, so MouseUp arrives here even when the pointer is
	''' released outside the button.
	''' </summary>
	Private Sub cmdPrime1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime1.MouseUp
		Try
			StopPrime1()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPrime1Up")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	Private Sub cmdPrime2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime2.MouseDown
		Try
			StartPrime2()
		Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPrime2Down")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	Private Sub cmdPrime2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime2.MouseUp
		Try
			StopPrime2()
		Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPrime2Up")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	Private Sub cmdPrime3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime3.MouseDown
		Try
			StartPrime3()
		Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPrime3Down")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	Private Sub cmdPrime3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime3.MouseUp
		Try
			StopPrime3()
		Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPrime3Up")
			If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	''' <summary>
	''' Shares Mode1Handler with cmdManual1 and cmdRmv1; slots 2 and 3 route their manual and off
	''' buttons to Mode2Handler and Mode3Handler.
	''' </summary>
	Private Sub cmdOff1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOff1.Click
		Mode1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdManual2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManual2.Click
		Mode2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdManual3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManual3.Click
		Mode3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdOff2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOff2.Click
		Mode2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdOff3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOff3.Click
		Mode3Handler(CType(sender, Button).Tag)
    End Sub
#End Region

#Region " Calibration Button Click Events"

	Private Sub cmdRmv1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRmv1.Click
		Mode1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdCalibrate1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate1.Click

        'Name: cmdCalibrate1_Click
        'Input Parameters: None
        'Return Values: None
        'Assumptions: None

        'If iPanel indicates that some other panel is visible then get out
        If iPanel <> 255 Then Exit Sub
        ' iPanel is 255 while no calibration popup is open, so the check above lets only one
        ' calibration popup be open at a time across all three slots. Storing the zero-based slot
        ' (0 here, 1 and 2 in the other two handlers) blocks the other calibrate buttons until
        ' iPanel is 255 again.
        Try
            'Hide all panels but the appropriate calibration panel

            GroupBox11.Visible = False
            GroupBox12.Visible = False
            GroupBox14.Visible = True
            ' Zero-based: slot 1 records 0, so iPanel is the slot number minus one.
            iPanel = 0


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdCal1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
	Private Sub cmdCalibrate2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate2.Click

        ' Same guard as cmdCalibrate1: the click does nothing while any calibration popup is open,
        ' including this slot's own.
        If iPanel <> 255 Then Exit Sub
        Try
            'Hide all panels but the appropriate calibration panel
            GroupBox21.Visible = False
            GroupBox22.Visible = False
            GroupBox24.Visible = True
            iPanel = 1
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdCal2")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub
	Private Sub cmdCalibrate3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate3.Click
        If iPanel <> 255 Then Exit Sub
        Try
            'Hide all panels but the appropriate calibration panel
            GroupBox31.Visible = False
            GroupBox32.Visible = False
            GroupBox34.Visible = True

            iPanel = 2


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdCal3")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


	Private Sub cmdTotalRst1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTotalRst1.Click
		' Tag is an Object and is converted to CalRstHandler's Integer parameter at run time under
		' Option Strict Off. It must hold 1, 2 or 3 for the matching slot, and a Tag that cannot
		' be converted throws here, before CalRstHandler's error handling is reached.
		CalRstHandler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdTotalRst2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTotalRst2.Click
		CalRstHandler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmdTotalRst3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTotalRst3.Click
		CalRstHandler(CType(sender, Button).Tag)
	End Sub
	''' <summary>
	''' All three cancel buttons run the same CancelHandler with no slot argument; which slot's
	''' calibration popup is open is recorded only in iPanel.
	''' </summary>
	Private Sub cmdCalCancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalCancel1.Click
		CancelHandler()
	End Sub
	Private Sub cmdCalCancel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalCancel2.Click
		CancelHandler()
	End Sub
	Private Sub cmdCalCancel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalCancel3.Click
		CancelHandler()
	End Sub

#End Region
#Region " Setpoint Button Click Events"
	''' <summary>
	''' The 15, 30 and 60 minute buttons of each slot share one handler per slot (Min1Handler,
	''' Min2Handler, Min3Handler) and differ only by Tag.
	''' </summary>
	Private Sub cmd15Min1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd15Min1.Click
		Min1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd30Min1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd30Min1.Click
		Min1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd60Min1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd60Min1.Click
		Min1Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd60Min2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd60Min2.Click
		Min2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd60Min3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd60Min3.Click
		Min3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd30Min3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd30Min3.Click
		Min3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd30Min2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd30Min2.Click
		Min2Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd15Min3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd15Min3.Click
		Min3Handler(CType(sender, Button).Tag)
	End Sub
	Private Sub cmd15Min2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd15Min2.Click
		Min2Handler(CType(sender, Button).Tag)
	End Sub
#End Region

#Region " Popup Panel Click Event"

    Private Sub cmdPopAsgn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPopAsgn1.Click
        'Name: cmdPopAsgn1_Click
        'Input Parameters: None
        'Return Values: None
        'Assumptions: None

        Try

            ' Opens the slot 1 assignment popup by hiding both default panels of that slot. Unlike
            ' the calibrate buttons, it neither checks nor changes iPanel, and the next
            ' activation's SetPanelDefaults closes it again.
            GroupBox11.Visible = False
            GroupBox12.Visible = False

            GroupBox13.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPop1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub


#End Region
End Class
