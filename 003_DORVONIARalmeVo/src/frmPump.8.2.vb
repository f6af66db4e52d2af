' Refreshes three pump panels on the form from the shared loop table and advances any running pump
' calibration by one step per call. Each panel reads one PumpData slot, starting at iDisplay,
' looks up its loop in goLoops, and writes readings, button colours, button state and the
' assignment label. The calibration part is driven by iRunCal and iCalMinutes, which other code on
' the form must set to start a run. Any exception ends the call early and is logged when EvLogger
' exists.
#Region " Imports "

Option Explicit On 

Imports B310CTRL.clsQUAVOVEXEventLogger.LogTargets
Imports B310CTRL.clsQUAVOVEXEventLogger.LogType

#End Region

Partial Public Class frmPump
	Inherits System.Windows.Forms.Form

#Region " Control Update Routine "

	''' <summary>
	''' Called repeatedly to redraw the panels; every call also consumes one unit of the calibration
	''' countdown, so how often it is called sets how long a calibration runs.
	''' </summary>
	Public Sub PumpUpdate()

		Dim CurrVal As Double
		Dim SPVal As Double
		Dim iStart As Integer
		Dim Index As Integer
		Dim SPSelVal As Double
		Dim CalVal As Double

		Try

			iStart = 0

			' Only the panel refresh depends on bHasHdw; the calibration countdown below runs
			' whether or not it is True.
			If bHasHdw = True Then

				' LoopNum 255 marks an empty slot: the empty Then branch skips it, so that panel
				' keeps whatever it last showed.
				If PumpData(iDisplay).LoopNum = 255 Then
				Else

					'Setpoint
					If PumpData(iDisplay).PumpAsgn = 1 Or PumpData(iDisplay).PumpAsgn = 2 Then
						' For PumpAsgn 1 or 2 the setpoint label shows the loop's OutputMult
						' instead of its SetPoint; every other value shows SetPoint.
						SPSelVal = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).OutputMult
					Else
						SPSelVal = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).SetPoint
					End If

					'CurrValue
					CurrVal = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).CurrValue

					'Calibration Flow Rate
					CalVal = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).PumpCalFlowRate

					' Values are turned into strings with CStr before FormatDecimal, which also
					' gets the unit and loop, so the decimal layout is left to that helper.
					lblSetpt1.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay).LoopNum, CStr(SPSelVal))
					lblCval1.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay).LoopNum, CStr(CurrVal))
					' Calibration and total flow use a fixed pattern, e.g. 1.5 becomes "1.500" and
					' 12.34567 becomes "12.346".
					lblCalVal1.Text = Format(CalVal, "0.000")
					lblTotVal1.Text = Format(GetPumpTotalFlowRate(m_UnitNumber, PumpData(iDisplay).LoopNum), "0.000")

					' A non-zero SupvShutDown overrides the control mode: Off is highlighted and
					' relabelled ShutDn, and all three mode buttons are disabled so the operator
					' cannot change mode.
					If goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).SupvShutDown <> 0 Then

						cmdOff1.BackColor = clrOFFBack
						cmdOff1.ForeColor = clrOFFFore

						cmdPrime1.BackColor = clrCmdBack
						cmdPrime1.ForeColor = clrCmdFore

						cmdManual1.BackColor = clrCmdBack
						cmdManual1.ForeColor = clrCmdFore

						cmdOff1.Text = "ShutDn"
						cmdOff1.Enabled = False
						cmdPrime1.Enabled = False
						cmdManual1.Enabled = False

					Else

						' Restores the text and enabled state the shutdown branch changes; without
						' this the buttons would stay disabled and read ShutDn after the shutdown
						' clears.
						cmdOff1.Text = "Off"
						cmdOff1.Enabled = True
						cmdPrime1.Enabled = True
						cmdManual1.Enabled = True

						' Exactly one of the three buttons gets its highlight colour. A mode not
						' listed here leaves the colours from the previous call untouched.
						Select Case goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).ControlMode

							Case eLoopControlMode.OFF

								cmdOff1.BackColor = clrOFFBack
								cmdOff1.ForeColor = clrOFFFore

								cmdPrime1.BackColor = clrCmdBack
								cmdPrime1.ForeColor = clrCmdFore

								cmdManual1.BackColor = clrCmdBack
								cmdManual1.ForeColor = clrCmdFore

							Case eLoopControlMode.PRIME

								cmdPrime1.BackColor = clrPrimeBack
								cmdPrime1.ForeColor = clrPrimeFore

								cmdOff1.BackColor = clrCmdBack
								cmdOff1.ForeColor = clrCmdFore

								cmdManual1.BackColor = clrCmdBack
								cmdManual1.ForeColor = clrCmdFore

							' These four modes all count as manual control for display, so each
							' highlights the Manual button.
							Case eLoopControlMode.MANUAL, eLoopControlMode.OUTPUTLIMIT, eLoopControlMode.OUTPUTTRACK, eLoopControlMode.MULTIPLIER

								cmdManual1.BackColor = clrManualBack
								cmdManual1.ForeColor = clrManualFore

								cmdOff1.BackColor = clrCmdBack
								cmdOff1.ForeColor = clrCmdFore

								cmdPrime1.BackColor = clrCmdBack
								cmdPrime1.ForeColor = clrCmdFore

						End Select

						' PumpAssign picks the assignment label from the caption of the matching
						' selection button. A value outside 0 to 5 leaves the label as it was.
						Select Case goLoops(UnitNumber, PumpData(iDisplay).LoopNum).PumpAssign

							Case 0
								' With no fixed assignment, the label names the loop this one
								' cascades from, but only when CascadeFrom is not -1 and cascading
								' is enabled; otherwise it shows the None caption. And evaluates
								' both tests.
								If goLoops(UnitNumber, PumpData(iDisplay).LoopNum).CascadeFrom <> -1 And _
								  goLoops(UnitNumber, PumpData(iDisplay).LoopNum).CascadeEnable = True Then
									' CascadeFrom is used directly as a loop index in the same
									' unit, so it must be a valid index into goLoops whenever
									' cascading is enabled.
									Index = goLoops(UnitNumber, PumpData(iDisplay).LoopNum).CascadeFrom
									lblAsgn1.Text = goLoops(UnitNumber, Index).LpName
								Else
									lblAsgn1.Text = cmdNone1.Text
								End If

							Case 1
								lblAsgn1.Text = cmdAcid1.Text

							Case 2
								lblAsgn1.Text = cmdBase1.Text

							Case 3
								lblAsgn1.Text = cmdFoam1.Text

							Case 4
								lblAsgn1.Text = cmdLv2Wet1.Text

							Case 5
								lblAsgn1.Text = cmdLv2Dry1.Text

						End Select

					End If

				End If

				' Second panel: the same steps as the first, for slot iDisplay + 1 and the
				' controls ending in 2.
				If PumpData(iDisplay + 1).LoopNum = 255 Then
				Else

					'Setpoint
					If PumpData(iDisplay + 1).PumpAsgn = 1 Or PumpData(iDisplay + 1).PumpAsgn = 2 Then
						SPSelVal = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).OutputMult
					Else
						SPSelVal = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).SetPoint
					End If

					'CurrValue
					CurrVal = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).CurrValue

					'Calibration Flow Rate
					CalVal = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).PumpCalFlowRate

					lblSetpt2.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, CStr(SPSelVal))
					lblCVal2.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, CStr(CurrVal))
					lblCalVal2.Text = Format(CalVal, "0.000")
					lblTotVal2.Text = Format(GetPumpTotalFlowRate(m_UnitNumber, PumpData(iDisplay + 1).LoopNum), "0.000")

					If goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).SupvShutDown <> 0 Then

						cmdOff2.BackColor = clrOFFBack
						cmdOff2.ForeColor = clrOFFFore

						cmdPrime2.BackColor = clrCmdBack
						cmdPrime2.ForeColor = clrCmdFore

						cmdManual2.BackColor = clrCmdBack
						cmdManual2.ForeColor = clrCmdFore

						cmdOff2.Text = "ShutDn"
						cmdOff2.Enabled = False
						cmdPrime2.Enabled = False
						cmdManual2.Enabled = False

					Else

						cmdOff2.Text = "Off"
						cmdOff2.Enabled = True
						cmdPrime2.Enabled = True
						cmdManual2.Enabled = True

						Select Case goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).ControlMode

							Case eLoopControlMode.OFF

								cmdOff2.BackColor = clrOFFBack
								cmdOff2.ForeColor = clrOFFFore

								cmdPrime2.BackColor = clrCmdBack
								cmdPrime2.ForeColor = clrCmdFore

								cmdManual2.BackColor = clrCmdBack
								cmdManual2.ForeColor = clrCmdFore

							Case eLoopControlMode.PRIME

								cmdPrime2.BackColor = clrPrimeBack
								cmdPrime2.ForeColor = clrPrimeFore

								cmdOff2.BackColor = clrCmdBack
								cmdOff2.ForeColor = clrCmdFore

								cmdManual2.BackColor = clrCmdBack
								cmdManual2.ForeColor = clrCmdFore

							Case eLoopControlMode.MANUAL, eLoopControlMode.OUTPUTLIMIT, eLoopControlMode.OUTPUTTRACK, eLoopControlMode.MULTIPLIER

								cmdManual2.BackColor = clrManualBack
								cmdManual2.ForeColor = clrManualFore

								cmdOff2.BackColor = clrCmdBack
								cmdOff2.ForeColor = clrCmdFore

								cmdPrime2.BackColor = clrCmdBack
								cmdPrime2.ForeColor = clrCmdFore

						End Select

						Select Case goLoops(UnitNumber, PumpData(iDisplay + 1).LoopNum).PumpAssign

							Case 0
								If goLoops(UnitNumber, PumpData(iDisplay + 1).LoopNum).CascadeFrom <> -1 And _
								  goLoops(UnitNumber, PumpData(iDisplay + 1).LoopNum).CascadeEnable = True Then
									Index = goLoops(UnitNumber, PumpData(iDisplay + 1).LoopNum).CascadeFrom
									lblAsgn2.Text = goLoops(UnitNumber, Index).LpName
								Else
									lblAsgn2.Text = cmdNone2.Text
								End If

							Case 1
								lblAsgn2.Text = cmdAcid2.Text

							Case 2
								lblAsgn2.Text = cmdBase2.Text

							Case 3
								lblAsgn2.Text = cmdFoam2.Text

							Case 4
								lblAsgn2.Text = cmdLv2Wet2.Text

							Case 5
								lblAsgn2.Text = cmdLv2Dry2.Text

						End Select

					End If

				End If

				' Third panel, for slot iDisplay + 2. PumpData must therefore hold at least
				' iDisplay + 3 entries.
				If PumpData(iDisplay + 2).LoopNum = 255 Then
				Else

					'Setpoint
					If PumpData(iDisplay + 2).PumpAsgn = 1 Or PumpData(iDisplay + 2).PumpAsgn = 2 Then
						SPSelVal = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).OutputMult
					Else
						SPSelVal = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).SetPoint
					End If

					'CurrValue
					CurrVal = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).CurrValue

					'Calibration Flow Rate
					CalVal = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).PumpCalFlowRate

					lblSetpt3.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, CStr(SPSelVal))
					lblCVal3.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, CStr(CurrVal))
					lblCalVal3.Text = Format(CalVal, "0.000")
					lblTotVal3.Text = Format(GetPumpTotalFlowRate(m_UnitNumber, PumpData(iDisplay + 2).LoopNum), "0.000")

					If goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).SupvShutDown <> 0 Then

						cmdOff3.BackColor = clrOFFBack
						cmdOff3.ForeColor = clrOFFFore

						cmdPrime3.BackColor = clrCmdBack
						cmdPrime3.ForeColor = clrCmdFore

						cmdManual3.BackColor = clrCmdBack
						cmdManual3.ForeColor = clrCmdFore

						cmdOff3.Text = "ShutDn"
						cmdOff3.Enabled = False
						cmdPrime3.Enabled = False
						cmdManual3.Enabled = False

					Else

						cmdOff3.Text = "Off"
						cmdOff3.Enabled = True
						cmdPrime3.Enabled = True
						cmdManual3.Enabled = True

						Select Case goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).ControlMode

							Case eLoopControlMode.OFF

								cmdOff3.BackColor = clrOFFBack
								cmdOff3.ForeColor = clrOFFFore

								cmdPrime3.BackColor = clrCmdBack
								cmdPrime3.ForeColor = clrCmdFore

								cmdManual3.BackColor = clrCmdBack
								cmdManual3.ForeColor = clrCmdFore

							Case eLoopControlMode.PRIME

								cmdPrime3.BackColor = clrPrimeBack
								cmdPrime3.ForeColor = clrPrimeFore

								cmdOff3.BackColor = clrCmdBack
								cmdOff3.ForeColor = clrCmdFore

								cmdManual3.BackColor = clrCmdBack
								cmdManual3.ForeColor = clrCmdFore

							Case eLoopControlMode.MANUAL, eLoopControlMode.OUTPUTLIMIT, eLoopControlMode.OUTPUTTRACK, eLoopControlMode.MULTIPLIER

								cmdManual3.BackColor = clrManualBack
								cmdManual3.ForeColor = clrManualFore

								cmdOff3.BackColor = clrCmdBack
								cmdOff3.ForeColor = clrCmdFore

								cmdPrime3.BackColor = clrCmdBack
								cmdPrime3.ForeColor = clrCmdFore

						End Select

						Select Case goLoops(UnitNumber, PumpData(iDisplay + 2).LoopNum).PumpAssign

							Case 0
								If goLoops(UnitNumber, PumpData(iDisplay + 2).LoopNum).CascadeFrom <> -1 And _
								  goLoops(UnitNumber, PumpData(iDisplay + 2).LoopNum).CascadeEnable = True Then
									Index = goLoops(UnitNumber, PumpData(iDisplay + 2).LoopNum).CascadeFrom
									lblAsgn3.Text = goLoops(UnitNumber, Index).LpName
								Else
									lblAsgn3.Text = cmdNone3.Text
								End If
							Case 1
								lblAsgn3.Text = cmdAcid3.Text

							Case 2
								lblAsgn3.Text = cmdBase3.Text

							Case 3
								lblAsgn3.Text = cmdFoam3.Text

							Case 4
								lblAsgn3.Text = cmdLv2Wet3.Text

							Case 5
								lblAsgn3.Text = cmdLv2Dry3.Text

						End Select

					End If

				End If

			End If

			' iRunCal 255 means no calibration is running. Values 0, 1 and 2 select panel 1, 2 or
			' 3 by fixed control names, not offset by iDisplay, and any other value does nothing.
			If iRunCal = 255 Then

			Else

				Select Case iRunCal

					Case 0

						' Countdown trace: starting at 3, successive calls leave 2, 1 and 0, and
						' the third call ends the run because 0 < 1. StartPrime1 is still called
						' on that last call, just before StopPrime1.
						iCalMinutes -= 1

						If fCalWait Is Nothing Then
						Else
							' The progress value on the wait form is raised by one per call, in
							' step with the countdown, when that form exists.
							fCalWait.ProgVal += 1
						End If

						' Priming is requested again on every call of the run instead of only once
						' at the start.
						StartPrime1()

						If iCalMinutes < 1 Then

							' Both counters go back to 255, so later calls skip this section until
							' a new run is set up.
							iRunCal = 255
							iCalMinutes = 255
							StopPrime1()

							If fCalWait Is Nothing Then
							Else
								' The wait form is closed only here, when the countdown ends, and
								' only if it is still referenced.
								fCalWait.CloseForm()
							End If

							' Returns the duration and start buttons for panel 1 to their normal
							' colours, clearing any selection shown while the run was active.
							cmd15Min1.BackColor = clrCmdBack
							cmd15Min1.ForeColor = clrCmdFore

							cmd30Min1.BackColor = clrCmdBack
							cmd30Min1.ForeColor = clrCmdFore

							cmd60Min1.BackColor = clrCmdBack
							cmd60Min1.ForeColor = clrCmdFore

							cmdStart1.BackColor = clrCmdBack
							cmdStart1.ForeColor = clrCmdFore

						End If

					' Same countdown for panel 2, using StartPrime2 and StopPrime2 and the
					' controls ending in 2.
					Case 1

						iCalMinutes -= 1

						If fCalWait Is Nothing Then
						Else
							fCalWait.ProgVal += 1
						End If

						StartPrime2()

						If iCalMinutes < 1 Then

							iRunCal = 255
							iCalMinutes = 255
							StopPrime2()

							If fCalWait Is Nothing Then
							Else
								fCalWait.CloseForm()
							End If

							cmd15Min2.BackColor = clrCmdBack
							cmd15Min2.ForeColor = clrCmdFore

							cmd30Min2.BackColor = clrCmdBack
							cmd30Min2.ForeColor = clrCmdFore

							cmd60Min2.BackColor = clrCmdBack
							cmd60Min2.ForeColor = clrCmdFore

							cmdStart2.BackColor = clrCmdBack
							cmdStart2.ForeColor = clrCmdFore

						End If

					' Same countdown for panel 3, using StartPrime3 and StopPrime3 and the
					' controls ending in 3.
					Case 2

						iCalMinutes -= 1

						If fCalWait Is Nothing Then
						Else
							fCalWait.ProgVal += 1
						End If

						StartPrime3()

						If iCalMinutes < 1 Then

							iRunCal = 255
							iCalMinutes = 255
							StopPrime3()

							If fCalWait Is Nothing Then
							Else
								fCalWait.CloseForm()
							End If

							cmd15Min3.BackColor = clrCmdBack
							cmd15Min3.ForeColor = clrCmdFore

							cmd30Min3.BackColor = clrCmdBack
							cmd30Min3.ForeColor = clrCmdFore

							cmd60Min3.BackColor = clrCmdBack
							cmd60Min3.ForeColor = clrCmdFore

							cmdStart3.BackColor = clrCmdBack
							cmdStart3.ForeColor = clrCmdFore

						End If

				End Select

			End If

		Catch oEx As Exception

			' An exception anywhere above ends the call, e.g. a failure in panel 1 also skips
			' panels 2 and 3 and this call's calibration step. The message and stack trace are
			' written to the log file, and nothing is logged when EvLogger is Nothing.
			If EvLogger Is Nothing Then
			Else
				EvLogger.LogEvent(Err_, LogInFile, oEx.Message & oEx.StackTrace)
			End If
		Finally

		End Try

	End Sub

#End Region

End Class
