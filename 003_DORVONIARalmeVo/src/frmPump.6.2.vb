' Handles pump calibration and pump role assignment for a form page showing up to three pumps,
' where panel n shows PumpData(iDisplay + n). SetHandler turns an entered amount and a chosen time
' range into a flow rate. It writes that rate to the controller and reads it back into PumpData.
' Asgn1Handler and Asgn2Handler give the pump in the first or second panel one of six roles: they
' clear its cascade and input assignment, then set up the cascade and control mode that role
' needs. Every path then repaints through FillControls(iDisplay). Any exception goes to EvLogger
' when one exists.
Option Strict Off
Option Explicit On
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsQUAVOVEXEventLogger
Partial Public Class frmPump
	Inherits System.Windows.Forms.Form
	
	
	
	
	
	
	
	''' <summary>
	''' Acts only while iRunCal is 255. iPanel (0 to 2) picks the panel and so the pump
	''' PumpData(iDisplay + iPanel). A validation failure exits before iPanel is reset, so the user
	''' can correct the input and try again.
	''' </summary>
	Private Sub SetHandler()
		Dim dFlow As Double
		
		Try
			If iRunCal = 255 Then
				Select Case iPanel
					Case 0
						If iTime1 > 0 Then
							' Val returns 0 for blank or non-numeric text, so such input is
							' rejected here along with negative amounts.
							If Val(txtAmount1.Text) = 0 Or Val(txtAmount1.Text) < 0 Then
								MsgBox("Please enter a positive amount pumped.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
								Exit Sub
							End If
							' The flow is the amount divided by iTime1 times 15. For example, an
							' amount of 30 with iTime1 = 2 gives 30 / 30 = 1.
							dFlow = Val(txtAmount1.Text) / (iTime1 * 15)
							ChangePumpCalibration(m_UnitNumber, PumpData(iDisplay).LoopNum, dFlow)
							
							'register will change back to a string so a double is needed.
							PumpData(iDisplay).CalFlowRate = AutoFormat(CStr(Val(GetPumpCalibration(m_UnitNumber, PumpData(iDisplay).LoopNum))))
							
						Else
							MsgBox("Please Select A Time Range.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
							Exit Sub
						End If
						' FillControls redraws the whole page from iDisplay. The visibility
						' changes then bring back the first panel's normal group boxes and hide
						' its calibration box.
						FillControls(iDisplay)
						GroupBox11.Visible = True
						GroupBox12.Visible = True
						GroupBox14.Visible = False
					Case 1
						If iTime2 > 0 Then
							If Val(txtAmount2.Text) = 0 Or Val(txtAmount2.Text) < 0 Then
								MsgBox("Please enter a positive amount pumped.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
								Exit Sub
							End If
							' Same calculation for the second panel. Its pump is PumpData(iDisplay
							' + 1), and its amount and time come from txtAmount2 and iTime2.
							dFlow = Val(txtAmount2.Text) / (iTime2 * 15)
							ChangePumpCalibration(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, dFlow)
							PumpData(iDisplay + 1).CalFlowRate = AutoFormat(CStr(Val(GetPumpCalibration(m_UnitNumber, PumpData(iDisplay + 1).LoopNum))))
						Else
							MsgBox("Please Select A Time Range.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
							Exit Sub
						End If
						FillControls(iDisplay)
						GroupBox21.Visible = True
						GroupBox22.Visible = True
						GroupBox24.Visible = False
					Case 2
						If iTime3 > 0 Then
							If Val(txtAmount3.Text) = 0 Or Val(txtAmount3.Text) < 0 Then
								MsgBox("Please enter a positive amount pumped.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
								Exit Sub
							End If
							' Third panel, which uses PumpData(iDisplay + 2), txtAmount3 and
							' iTime3.
							dFlow = Val(txtAmount3.Text) / (iTime3 * 15)
							ChangePumpCalibration(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, dFlow)
							PumpData(iDisplay + 2).CalFlowRate = AutoFormat(CStr(Val(GetPumpCalibration(m_UnitNumber, PumpData(iDisplay + 2).LoopNum))))
						Else
							MsgBox("Please Select A Time Range.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
							Exit Sub
						End If
						
						FillControls(iDisplay)
						GroupBox31.Visible = True
						GroupBox32.Visible = True
						GroupBox34.Visible = False
				End Select
				' Reached only when no validation exit occurred. An iPanel outside 0 to 2 matches
				' no case but is still reset here.
				iPanel = 255
			End If
			
		Catch ex As Exception
			' If EvLogger is Nothing, the exception is dropped without any record.
			If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ErrorLog, LogTargets.File, ex.Message & ex.StackTrace)
		End Try
	End Sub
	
	''' <summary>
	''' Index (0 to 5) is the role button pressed for the first panel's pump. The choice is saved
	''' through ChangePumpAsgn and shown by recoloring the buttons.
	''' </summary>
	Private Sub Asgn1Handler(ByVal Index As Integer)
		
		Dim i As Integer
		Dim j As Integer
		Dim tmpLoopNum As Integer
		
		Try
			GroupBox13.Visible = False
			GroupBox11.Visible = True
			GroupBox12.Visible = True
			' Refresh repaints the panel's group-box changes before the controller calls below
			' run.
			Me.Refresh()
			
			tmpLoopNum = PumpData(iDisplay).LoopNum
			' Only loop numbers 0 to 15 are handled, the same range the pH loop scan uses. Any
			' other loop number leaves everything unchanged.
			If tmpLoopNum < 0 Or tmpLoopNum > 15 Then Exit Sub
			
			i = Index
			
			' All six role buttons are reset to the unselected colors first; the case below
			' recolors only the chosen one.
			cmdNone1.BackColor = clrCmdBack
			cmdNone1.ForeColor = clrCmdFore
			cmdAcid1.BackColor = clrCmdBack
			cmdAcid1.ForeColor = clrCmdFore
			cmdBase1.BackColor = clrCmdBack
			cmdBase1.ForeColor = clrCmdFore
			cmdFoam1.BackColor = clrCmdBack
			cmdFoam1.ForeColor = clrCmdFore
			cmdLv2Wet1.BackColor = clrCmdBack
			cmdLv2Wet1.ForeColor = clrCmdFore
			cmdLv2Dry1.BackColor = clrCmdBack
			cmdLv2Dry1.ForeColor = clrCmdFore
			
			' turn off cascades from the pump
			ChangeCascFrom(m_UnitNumber, tmpLoopNum, -1)
			' Cascade enable and input assignment are cleared for every role. Switching away from
			' acid or base therefore leaves no stale cascade behind.
			ChangeCascEnable(m_UnitNumber, tmpLoopNum, -1, 0)
			' Each role starts from this same reset input assignment.
			ChangeLoopInputAssignment(m_UnitNumber, tmpLoopNum, 255, 0, 0, True)
			
			Select Case i
				Case 0
					PumpData(iDisplay).PumpAsgn = 0
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					' When ControlMode is 2, None, Acid and Base send mode 2 again. Foam, Lv2Wet
					' and Lv2Dry send 3, 4 and 12 instead. Any other mode is left alone.
					If PumpData(iDisplay).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 2)
					End If
					cmdNone1.BackColor = clrCmdSelBack
					cmdNone1.ForeColor = clrcmdSelFore
				Case 1
					' The first primary pH loop found becomes the cascade source, with offset 0,
					' gain -1 and set range 0 to 100. If no such loop exists, no cascade is set
					' up, but PumpAsgn still becomes 1.
					For j = 0 To 15
						If goLoops(m_UnitNumber, j).LoopType = LpType.LpPH AndAlso goLoops(m_UnitNumber, j).Primary Then
							ChangeCascFrom(m_UnitNumber, tmpLoopNum, j)
							ChangeCascOffset(m_UnitNumber, tmpLoopNum, 0)
							ChangeCascGain(m_UnitNumber, tmpLoopNum, -1)
							ChangeCascMinSet(m_UnitNumber, tmpLoopNum, 0)
							ChangeCascMaxSet(m_UnitNumber, tmpLoopNum, 100)
							ChangeCascLinear(m_UnitNumber, tmpLoopNum, 1)
							ChangeCascEnable(m_UnitNumber, tmpLoopNum, j, 1)
							Exit For
						End If
					Next 
					PumpData(iDisplay).PumpAsgn = 1
					If PumpData(iDisplay).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 2)
					End If
					cmdAcid1.BackColor = clrCmdSelBack
					cmdAcid1.ForeColor = clrcmdSelFore
				Case 2
					For j = 0 To 15
						If goLoops(m_UnitNumber, j).LoopType = LpType.LpPH AndAlso goLoops(m_UnitNumber, j).Primary Then
							ChangeCascFrom(m_UnitNumber, tmpLoopNum, j)
							ChangeCascOffset(m_UnitNumber, tmpLoopNum, 0)
							' The only setting that differs from Acid is the gain, which is +1
							' here instead of -1.
							ChangeCascGain(m_UnitNumber, tmpLoopNum, 1)
							ChangeCascMinSet(m_UnitNumber, tmpLoopNum, 0)
							ChangeCascMaxSet(m_UnitNumber, tmpLoopNum, 100)
							ChangeCascLinear(m_UnitNumber, tmpLoopNum, 1)
							ChangeCascEnable(m_UnitNumber, tmpLoopNum, j, 1)
							Exit For
						End If
					Next 
					PumpData(iDisplay).PumpAsgn = 2
					If PumpData(iDisplay).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 2)
					End If
					cmdBase1.BackColor = clrCmdSelBack
					cmdBase1.ForeColor = clrcmdSelFore
				Case 3
					PumpData(iDisplay).PumpAsgn = 3
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					' The cascade source is set to 32, outside the 0 to 15 loop range. Cascade
					' enable stays at the 0 written by the earlier reset.
					ChangeCascFrom(m_UnitNumber, tmpLoopNum, 32)
					If PumpData(iDisplay).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 3)
					End If
					cmdFoam1.BackColor = clrCmdSelBack
					cmdFoam1.ForeColor = clrcmdSelFore
				Case 4
					PumpData(iDisplay).PumpAsgn = 4
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					ChangeCascFrom(m_UnitNumber, tmpLoopNum, 32)
					If PumpData(iDisplay).ControlMode = 2 Then
						' Lv2Wet uses mode 4 when ControlMode is 2.
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 4)
					End If
					cmdLv2Wet1.BackColor = clrCmdSelBack
					cmdLv2Wet1.ForeColor = clrcmdSelFore
				Case 5
					PumpData(iDisplay).PumpAsgn = 5
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					ChangeCascFrom(m_UnitNumber, tmpLoopNum, 32)
					If PumpData(iDisplay).ControlMode = 2 Then
						' Lv2Dry uses mode 12 when ControlMode is 2.
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 12)
					End If
					cmdLv2Dry1.BackColor = clrCmdSelBack
					cmdLv2Dry1.ForeColor = clrcmdSelFore
			End Select
			
			' Index is written as given. An Index outside 0 to 5 matches no case, leaves every
			' button unselected, and is still stored.
			ChangePumpAsgn(m_UnitNumber, PumpData(iDisplay).LoopNum, i)
			' FillPumpData reloads PumpData so that FillControls draws the values the controller
			' now holds.
			FillPumpData()
			FillControls(iDisplay)
			
		Catch ex As Exception
			If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ErrorLog, LogTargets.File, ex.Message & ex.StackTrace)
		End Try
	End Sub
	
	''' <summary>
	''' Same as Asgn1Handler, but for the second panel: pump PumpData(iDisplay + 1), the buttons
	''' ending in 2, and GroupBoxes 21 to 23.
	''' </summary>
	Private Sub Asgn2Handler(ByVal Index As Integer)
		Dim i As Integer
		Dim j As Integer
		Dim tmpLoopNum As Integer
		
		Try
			GroupBox23.Visible = False
			GroupBox21.Visible = True
			GroupBox22.Visible = True
			Me.Refresh()
			
			'Get the loop number associated with this button
			tmpLoopNum = PumpData(iDisplay + 1).LoopNum
			' Any loop number outside 0 to 15 exits before any button or controller change.
			If tmpLoopNum < 0 Or tmpLoopNum > 15 Then Exit Sub
			
			i = Index
			
			cmdNone2.BackColor = clrCmdBack
			cmdNone2.ForeColor = clrCmdFore
			cmdAcid2.BackColor = clrCmdBack
			cmdAcid2.ForeColor = clrCmdFore
			cmdBase2.BackColor = clrCmdBack
			cmdBase2.ForeColor = clrCmdFore
			cmdFoam2.BackColor = clrCmdBack
			cmdFoam2.ForeColor = clrCmdFore
			cmdLv2Wet2.BackColor = clrCmdBack
			cmdLv2Wet2.ForeColor = clrCmdFore
			cmdLv2Dry2.BackColor = clrCmdBack
			cmdLv2Dry2.ForeColor = clrCmdFore
			
			' turn off cascades from the pump
			ChangeCascFrom(m_UnitNumber, tmpLoopNum, -1)
			' Clears the cascade enable and input assignment before the new role is applied, as in
			' Asgn1Handler.
			ChangeCascEnable(m_UnitNumber, tmpLoopNum, -1, 0)
			ChangeLoopInputAssignment(m_UnitNumber, tmpLoopNum, 255, 0, 0, True)
			
			Select Case i
				Case 0
					PumpData(iDisplay + 1).PumpAsgn = 0
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					If PumpData(iDisplay + 1).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 2)
					End If
					cmdNone2.BackColor = clrCmdSelBack
					cmdNone2.ForeColor = clrcmdSelFore
				Case 1
					For j = 0 To 15
						If goLoops(m_UnitNumber, j).LoopType = LpType.LpPH AndAlso goLoops(m_UnitNumber, j).Primary Then
							ChangeCascFrom(m_UnitNumber, tmpLoopNum, j)
							ChangeCascOffset(m_UnitNumber, tmpLoopNum, 0)
							' Gain -1 for Acid, paired with gain +1 for Base below. Both take
							' their cascade from the first primary pH loop.
							ChangeCascGain(m_UnitNumber, tmpLoopNum, -1)
							ChangeCascMinSet(m_UnitNumber, tmpLoopNum, 0)
							ChangeCascMaxSet(m_UnitNumber, tmpLoopNum, 100)
							ChangeCascLinear(m_UnitNumber, tmpLoopNum, 1)
							ChangeCascEnable(m_UnitNumber, tmpLoopNum, j, 1)
							Exit For
						End If
					Next 
					PumpData(iDisplay + 1).PumpAsgn = 1
					If PumpData(iDisplay + 1).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 2)
					End If
					cmdAcid2.BackColor = clrCmdSelBack
					cmdAcid2.ForeColor = clrcmdSelFore
				Case 2
					For j = 0 To 15
						If goLoops(m_UnitNumber, j).LoopType = LpType.LpPH AndAlso goLoops(m_UnitNumber, j).Primary Then
							ChangeCascFrom(m_UnitNumber, tmpLoopNum, j)
							ChangeCascOffset(m_UnitNumber, tmpLoopNum, 0)
							' Base cascade gain is +1.
							ChangeCascGain(m_UnitNumber, tmpLoopNum, 1)
							ChangeCascMinSet(m_UnitNumber, tmpLoopNum, 0)
							ChangeCascMaxSet(m_UnitNumber, tmpLoopNum, 100)
							ChangeCascLinear(m_UnitNumber, tmpLoopNum, 1)
							ChangeCascEnable(m_UnitNumber, tmpLoopNum, j, 1)
							Exit For
						End If
					Next 
					PumpData(iDisplay + 1).PumpAsgn = 2
					If PumpData(iDisplay + 1).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 2)
					End If
					cmdBase2.BackColor = clrCmdSelBack
					cmdBase2.ForeColor = clrcmdSelFore
				Case 3
					PumpData(iDisplay + 1).PumpAsgn = 3
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					' Foam, Lv2Wet and Lv2Dry all set cascade source 32 and differ only in the
					' control mode they send.
					ChangeCascFrom(m_UnitNumber, tmpLoopNum, 32)
					If PumpData(iDisplay + 1).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 3)
					End If
					cmdFoam2.BackColor = clrCmdSelBack
					cmdFoam2.ForeColor = clrcmdSelFore
				Case 4
					PumpData(iDisplay + 1).PumpAsgn = 4
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					ChangeCascFrom(m_UnitNumber, tmpLoopNum, 32)
					If PumpData(iDisplay + 1).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 4)
					End If
					cmdLv2Wet2.BackColor = clrCmdSelBack
					cmdLv2Wet2.ForeColor = clrcmdSelFore
				Case 5
					PumpData(iDisplay + 1).PumpAsgn = 5
					ChangeCO2Multiplier(m_UnitNumber, tmpLoopNum, 100)
					ChangeCascFrom(m_UnitNumber, tmpLoopNum, 32)
					' When ControlMode is 2, Lv2Dry sends mode 12, the same as in the first panel.
					If PumpData(iDisplay + 1).ControlMode = 2 Then
						ChangeControlMode(m_UnitNumber, tmpLoopNum, 12)
					End If
					cmdLv2Dry2.BackColor = clrCmdSelBack
					cmdLv2Dry2.ForeColor = clrcmdSelFore
			End Select
			
			' Stores the role against the second panel's loop, then reloads and repaints the page
			' from iDisplay.
			ChangePumpAsgn(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, i)
			FillPumpData()
			FillControls(iDisplay)
			
		Catch ex As Exception
			' Errors are logged only when EvLogger exists. Any controller writes made before the
			' exception are not undone.
			If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ErrorLog, LogTargets.File, ex.Message & ex.StackTrace)
		End Try
	End Sub
End Class
