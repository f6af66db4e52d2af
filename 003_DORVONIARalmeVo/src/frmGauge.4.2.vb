' Switches the loop chosen by m_UnitNumber and m_LoopNumber to a new control mode, recolours the
' mode buttons to match, and decides whether that loop counts as a mix loop. ChangeCtlMode reads
' the loop's state from Globals.goLoops and its setpoint limits from the database. It adjusts
' setpoint and limits for the old-to-new transition, then passes the mode change to
' Module1.ChangeControlMode, Module1.ChangeLoopInputAssignment or ChangeMixLpsMode, and finishes
' with ShowCtlButtons and SetEditEnables. IsMixLoop and GetMixLoopGas apply the same tests on loop
' type, unit ControlMode, GasMixMode, NumTMFCs and InputDevice. The first gives a yes/no for the
' form's own loop; the second maps any unit and loop to an index from 0 to 3, or -1.
Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' The loop's current mode is read once into iCurrMode before anything changes, so the
	''' transition branches compare old and new modes. A mode number matched by no Case below only
	''' resets the button colours and refreshes the buttons.
	''' </summary>
	Private Sub ChangeCtlMode(ByVal iMode As Integer)
		Dim dSPHigh, dSPLow, dValue As Double
		Dim iCurrMode, iInputDevice, iLoopType, iInputModule, iOutputAction, iInputType As Integer
		Try
			' The 255 placeholders for the input fields stay unless cases 3 to 5 assign them;
			' iLoopType is overwritten from the loop straight away.
			iLoopType = 255
			iInputModule = 255
			iInputDevice = 255
			iInputType = 255
			iCurrMode = Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode
			iLoopType = Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType
			iOutputAction = Globals.goLoops(m_UnitNumber, m_LoopNumber).OutputAction
			' Limits come from the database rather than the loop object, because Case 2 rewrites
			' the loop's own limits to percentage ranges. CDbl throws on a non-numeric stored
			' value, which ends in the Catch.
			dSPHigh = CDbl(Module1.GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointHighLimit"))
			dSPLow = CDbl(Module1.GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointLowLimit"))
			' The units label shows the loop's Units here and is replaced by "( % )" only in Case
			' 2.
			lblSetptUnits.Text = "( " & Globals.goLoops(m_UnitNumber, m_LoopNumber).Units & " )"
			' The mode buttons all go back to default colours first, so only the one highlighted
			' in the Select Case ends up coloured. The mix-flow fields likewise stay hidden unless
			' Case 8 or 15 shows them.
			cmdOFF.ForeColor = clrCmdFore
			cmdOFF.BackColor = clrCmdBack
			cmdAuto.BackColor = clrCmdBack
			cmdAuto.ForeColor = clrCmdFore
			cmdManual.BackColor = clrCmdBack
			cmdManual.ForeColor = clrCmdFore
			cmdFoam.ForeColor = clrCmdFore
			cmdFoam.BackColor = clrCmdBack
			cmdWetOn.BackColor = clrCmdBack
			cmdWetOn.ForeColor = clrCmdFore
			cmdWetOff.BackColor = clrCmdBack
			cmdWetOff.ForeColor = clrCmdFore
			cmdO2Enrh.ForeColor = clrCmdFore
			cmdO2Enrh.BackColor = clrCmdBack
			cmd4Gas.BackColor = clrCmdBack
			cmd4Gas.ForeColor = clrCmdFore
			lblMixFlow.Visible = False
			txtMixFlow.Visible = False
			' From mode 2 to mode 1 the database limits are restored and the setpoint is seeded
			' with the process value. For example, a CurrValue of 37.2 becomes a setpoint of 37.2.
			If iMode = 1 And iCurrMode = 2 Then
				Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = CSng(dSPHigh)
				Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = CSng(dSPLow)
				dValue = Globals.goLoops(m_UnitNumber, m_LoopNumber).CurrValue
				Globals.goLoops(m_UnitNumber, m_LoopNumber).SetPoint = CSng(dValue)
			ElseIf iCurrMode = 1 And iMode = 2 Then
				' From mode 1 to mode 2, limits become 0..100 and the setpoint takes the current
				' OutPercent, so an output at 62.5 gives a setpoint of 62.5. Loop types 7, 11 and
				' 12 are left out of this step.
				If Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 7 And Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 11 And Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 12 Then
					Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
					Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
					dValue = Globals.goLoops(m_UnitNumber, m_LoopNumber).OutPercent
					Globals.goLoops(m_UnitNumber, m_LoopNumber).SetPoint = CSng(dValue)
				End If
			ElseIf iCurrMode = 0 And iMode = 2 Then
				' From mode 0 to mode 2, only loop type 1 gets a 0..100 range with its setpoint at
				' 0.
				If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 1 Then
					Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
					Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
					Globals.goLoops(m_UnitNumber, m_LoopNumber).SetPoint = 0
				End If
			End If
			' Leaving mode 2 puts the database limits back, and so does a repeated request for
			' mode 2; Case 2 below may then overwrite them again.
			If iCurrMode = 2 Then
				Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = CSng(dSPHigh)
				Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = CSng(dSPLow)
			End If
			Select Case iMode
				Case 0
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 0 Then
						' For a type-5 loop, each of the unit's loops 0 to 31 that has type 5 or
						' the name "GasFlo" is switched off together, not just this one.
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then Module1.ChangeControlMode(m_UnitNumber, iLp, 0)
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 0)
							Next
						ElseIf IsMixLoop() And iCurrMode = 15 Then
							ChangeMixLpsMode(0)
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmdOFF.BackColor = System.Drawing.Color.Red
				Case 1, 11
					' Moving into mode 11 first returns a mode-15 mix loop through
					' ChangeMixLpsMode(0). For both 1 and 11, Module1.ChangeControlMode runs even
					' if the loop is already in that mode.
					If iMode = 11 And Not Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 11 Then
						If IsMixLoop() And iCurrMode = 15 Then ChangeMixLpsMode(0)
						Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
					Else
						Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
					End If
					cmdAuto.BackColor = System.Drawing.Color.LimeGreen
					cmdAuto.ForeColor = System.Drawing.Color.White
				Case 2
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 2 Then
						' Type-5 loops go to mode 2 while "GasFlo" loops go to 11. A loop matching
						' both tests gets both calls and ends in 11, because that call comes
						' second.
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then Module1.ChangeControlMode(m_UnitNumber, iLp, 2)
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					' With hardware present, loop types other than 5, 7, 11 and 12 get fixed
					' percentage limits: -100..100 when OutputAction exceeds 1, otherwise 0..100.
					' Without hardware, the limits left by the earlier steps stand.
					If Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 And Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 7 And Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 11 And Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 12 Then
						If Globals.bHasHdw Then
							If iOutputAction > 1 Then
								Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
								Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = -100
							Else
								Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
								Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
							End If
						End If
					ElseIf Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType <> 7 Then
						If Globals.bHasHdw Then
							If iOutputAction > 1 Then
								If Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit > 100 Then Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
								If Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit < -100 Then Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = -100
							Else
								If Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit > 100 Then Globals.goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
								If Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit < 0 Then Globals.goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
							End If
						End If
					End If
					cmdManual.BackColor = System.Drawing.Color.LimeGreen
					cmdManual.ForeColor = System.Drawing.Color.White
					' Except for type 7, the setpoint is shown in percent, matching the percentage
					' limits set above.
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType <> 7 Then lblSetptUnits.Text = "( % )"
				Case 3
					' Cases 3, 4 and 5 differ only in the input device assigned on input module 2
					' with input type 3 (devices 0, 1 and 2). The input is reassigned before the
					' mode change, and both steps run even if the loop is already in that mode.
					iInputModule = 2
					iInputDevice = 0
					iInputType = 3
					Module1.ChangeLoopInputAssignment(m_UnitNumber, m_LoopNumber, iInputModule, iInputDevice, iInputType, True)
					Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
					cmdFoam.BackColor = System.Drawing.Color.LimeGreen
					cmdFoam.ForeColor = System.Drawing.Color.White
				Case 4
					iInputModule = 2
					iInputDevice = 1
					iInputType = 3
					Module1.ChangeLoopInputAssignment(m_UnitNumber, m_LoopNumber, iInputModule, iInputDevice, iInputType, True)
					Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
					cmdWetOn.BackColor = System.Drawing.Color.LimeGreen
					cmdWetOn.ForeColor = System.Drawing.Color.White
				Case 5
					iInputModule = 2
					iInputDevice = 2
					iInputType = 3
					Module1.ChangeLoopInputAssignment(m_UnitNumber, m_LoopNumber, iInputModule, iInputDevice, iInputType, True)
					Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
					cmdWetOff.BackColor = System.Drawing.Color.LimeGreen
					cmdWetOff.ForeColor = System.Drawing.Color.White
				Case 6
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 6 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then Module1.ChangeControlMode(m_UnitNumber, iLp, 6)
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmdO2Enrh.BackColor = System.Drawing.Color.LimeGreen
					cmdO2Enrh.ForeColor = System.Drawing.Color.White
				' Cases 7, 9, 10, 14 and 16 follow the Case 2 pattern for type-5 loops but also
				' zero each type-5 loop's setpoint through Module1.ChangeSetPoint. All of them
				' highlight cmd4Gas.
				Case 7
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 7 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then
									Module1.ChangeControlMode(m_UnitNumber, iLp, 7)
									Module1.ChangeSetPoint(m_UnitNumber, iLp, 0)
								End If
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmd4Gas.BackColor = System.Drawing.Color.LimeGreen
					cmd4Gas.ForeColor = System.Drawing.Color.White
				Case 8
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 8 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then
									' The mode sent to type-5 loops depends on the unit's
									' GasMixMode: 5 gives 8, 1 gives 18 and 4 gives 17. With any
									' other GasMixMode no mode change is made, though the setpoint
									' is still zeroed.
									If Globals.UnitIni(m_UnitNumber).GasMixMode = 5 Then
										Module1.ChangeControlMode(m_UnitNumber, iLp, 8)
									ElseIf Globals.UnitIni(m_UnitNumber).GasMixMode = 1 Then
										Module1.ChangeControlMode(m_UnitNumber, iLp, 18)
									ElseIf Globals.UnitIni(m_UnitNumber).GasMixMode = 4 Then
										Module1.ChangeControlMode(m_UnitNumber, iLp, 17)
									End If
									Module1.ChangeSetPoint(m_UnitNumber, iLp, 0)
								End If
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							' Loops that are not type 5 switch through ChangeMixLpsMode(8). No
							' button is highlighted for mode 8.
							ChangeMixLpsMode(8)
						End If
					End If
					' In mode 8 only loop type 6 shows the mix-flow fields, whereas mode 15 shows
					' them for any loop.
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 6 Then
						lblMixFlow.Visible = True
						txtMixFlow.Visible = True
					End If
				Case 9
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 9 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then
									Module1.ChangeControlMode(m_UnitNumber, iLp, 9)
									Module1.ChangeSetPoint(m_UnitNumber, iLp, 0)
								End If
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmd4Gas.BackColor = System.Drawing.Color.LimeGreen
					cmd4Gas.ForeColor = System.Drawing.Color.White
				Case 10
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 10 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then
									Module1.ChangeControlMode(m_UnitNumber, iLp, 10)
									Module1.ChangeSetPoint(m_UnitNumber, iLp, 0)
								End If
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmd4Gas.BackColor = System.Drawing.Color.LimeGreen
					cmd4Gas.ForeColor = System.Drawing.Color.White
				Case 14
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 14 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then
									Module1.ChangeControlMode(m_UnitNumber, iLp, 14)
									Module1.ChangeSetPoint(m_UnitNumber, iLp, 0)
								End If
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmd4Gas.BackColor = System.Drawing.Color.LimeGreen
					cmd4Gas.ForeColor = System.Drawing.Color.White
				Case 16
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 16 Then
						If Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
							For iLp As Integer = 0 To 31
								If Globals.goLoops(m_UnitNumber, iLp).LoopType = 5 Then
									Module1.ChangeControlMode(m_UnitNumber, iLp, 16)
									Module1.ChangeSetPoint(m_UnitNumber, iLp, 0)
								End If
								If Globals.goLoops(m_UnitNumber, iLp).LpName = "GasFlo" Then Module1.ChangeControlMode(m_UnitNumber, iLp, 11)
							Next
						Else
							Module1.ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
						End If
					End If
					cmd4Gas.BackColor = System.Drawing.Color.LimeGreen
					cmd4Gas.ForeColor = System.Drawing.Color.White
				Case 15
					' Mode 15 highlights cmdManual as mode 2 does and shows the mix-flow fields.
					' The mode change is left to ChangeMixLpsMode and is skipped when the loop is
					' already in 15.
					cmdManual.BackColor = System.Drawing.Color.LimeGreen
					cmdManual.ForeColor = System.Drawing.Color.White
					lblMixFlow.Visible = True
					txtMixFlow.Visible = True
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> 15 Then ChangeMixLpsMode(15)
			End Select
			' iLoopType was read before any mode change, so the buttons are laid out for the
			' loop's type; edit enables are refreshed only after the new modes and colours are in
			' place.
			ShowCtlButtons(iLoopType)
			SetEditEnables()
		Catch ex As Exception
			' An exception stops the remaining steps, while limit or mode changes already made
			' stay applied. The error is shown with its stack trace and, when an event logger
			' exists, logged with codes 2 and 1.
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-ChangeCtlMode")
			If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(2, 1, ex.Message & ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Only a type-6 loop can qualify, on a unit whose ControlMode is not "Fermentation" and with
	''' an InputDevice other than 3. The unit's GasMixMode and NumTMFCs then decide which devices
	''' count. For example, GasMixMode 3 with 2 TMFCs accepts devices 4 and 5, but with 3 or more it
	''' accepts 5 and 6.
	''' </summary>
	Public Function IsMixLoop() As Boolean
		If Globals.UnitIni(m_UnitNumber).ControlMode = "Fermentation" Or Not Globals.goLoops(m_UnitNumber, m_LoopNumber).LoopType = 6 Then
			Return False
		ElseIf Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 3 Then
			Return False
		ElseIf Globals.UnitIni(m_UnitNumber).GasMixMode = 5 And Globals.UnitIni(m_UnitNumber).NumTMFCs > 1 Then
			Return True
		ElseIf Globals.UnitIni(m_UnitNumber).GasMixMode = 3 And Globals.UnitIni(m_UnitNumber).NumTMFCs = 2 And (Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5) Then
			Return True
		ElseIf Globals.UnitIni(m_UnitNumber).GasMixMode = 3 And Globals.UnitIni(m_UnitNumber).NumTMFCs > 2 And (Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6) Then
			Return True
		ElseIf Globals.UnitIni(m_UnitNumber).GasMixMode = 4 And Globals.UnitIni(m_UnitNumber).NumTMFCs > 1 And (Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6) Then
			Return True
		Else
			' GasMixMode 1 needs exactly 3 or 4 TMFCs. With 3, devices 4, 5 and 6 qualify; with 4,
			' devices 4, 5 and 7 do, so device 6 gives False. Every other combination falls
			' through to False.
			If Globals.UnitIni(m_UnitNumber).GasMixMode = 1 Then
				If Globals.UnitIni(m_UnitNumber).NumTMFCs = 3 Then
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6 Then Return True
				ElseIf Globals.UnitIni(m_UnitNumber).NumTMFCs = 4 Then
					If Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 7 Then Return True
				End If
			End If
			Return False
		End If
	End Function

	''' <summary>
	''' Maps a loop's InputDevice to an index from 0 to 3 using the same GasMixMode and NumTMFCs
	''' branches as IsMixLoop. It returns -1 for a loop that is not type 6, belongs to a
	''' "Fermentation" unit, uses device 3, or has a device outside the branch's set.
	''' </summary>
	Public Function GetMixLoopGas(ByVal iUnit As Integer, ByVal iLoop As Integer) As Integer
		If Globals.UnitIni(iUnit).ControlMode = "Fermentation" Or Not Globals.goLoops(iUnit, iLoop).LoopType = 6 Then
			Return -1
		Else
			Dim iDevice As Integer = Globals.goLoops(iUnit, iLoop).InputDevice
			If iDevice = 3 Then
				Return -1
			ElseIf Globals.UnitIni(iUnit).GasMixMode = 5 And Globals.UnitIni(iUnit).NumTMFCs > 1 Then
				iDevice = Globals.goLoops(iUnit, iLoop).InputDevice
				If iDevice = 4 Then
					Return 3
				ElseIf iDevice = 5 Then
					Return 2
				ElseIf iDevice = 6 Then
					Return 1
				ElseIf iDevice = 7 Then
					Return 0
				Else
					Return -1
				End If
			ElseIf Globals.UnitIni(iUnit).GasMixMode = 3 And Globals.UnitIni(iUnit).NumTMFCs = 2 Then
				If iDevice = 4 Then
					Return 1
				ElseIf iDevice = 5 Then
					Return 2
				Else
					Return -1
				End If
			ElseIf Globals.UnitIni(iUnit).GasMixMode = 3 And Globals.UnitIni(iUnit).NumTMFCs > 2 Then
				If iDevice = 5 Then
					Return 2
				ElseIf iDevice = 6 Then
					Return 1
				Else
					Return -1
				End If
			ElseIf Globals.UnitIni(iUnit).GasMixMode = 4 And Globals.UnitIni(iUnit).NumTMFCs > 1 Then
				If iDevice = 4 Then
					Return 3
				ElseIf iDevice = 5 Then
					Return 2
				ElseIf iDevice = 6 Then
					Return 1
				Else
					Return -1
				End If
			Else
				' In GasMixMode 1 the last device maps to 0 rather than 1. With 3 TMFCs device 6
				' gives 0; with 4 TMFCs device 7 gives 0 and device 6 gives -1.
				If Globals.UnitIni(iUnit).GasMixMode = 1 Then
					If Globals.UnitIni(iUnit).NumTMFCs = 3 Then
						If iDevice = 4 Then Return 3
						If iDevice = 5 Then Return 2
						If iDevice = 6 Then Return 0
						Return -1
					End If
					If Globals.UnitIni(iUnit).NumTMFCs = 4 Then
						If iDevice = 4 Then Return 3
						If iDevice = 5 Then Return 2
						If iDevice = 7 Then Return 0
						Return -1
					End If
				End If
				Return -1
			End If
		End If
	End Function
End Class
