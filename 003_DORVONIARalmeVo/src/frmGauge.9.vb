Option Strict Off
Option Explicit On
Imports B310CTRL
Partial Public Class frmGauge
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Highlights the one decimal-place button that matches the loop's DecimalPlaces by first
	''' painting all four in the normal colors and then repainting the match in the selected colors.
	''' Without hardware, iPlaces keeps &amp;HFF, which matches none of the cases, so every button
	''' is left unhighlighted. A loop value outside 0 to 3 gives the same result.
	''' </summary>
	Private Sub FillDecPlaces()
		
		Dim iPlaces As Integer = &HFF
		
		Try
			If bHasHdw Then
				iPlaces = goLoops(m_UnitNumber, m_LoopNumber).DecimalPlaces
			End If
			'Force all command buttons to original colors
			cmdDec0.BackColor = clrCmdBack
			cmdDec0.ForeColor = clrCmdFore
			cmdDec1.BackColor = clrCmdBack
			cmdDec1.ForeColor = clrCmdFore
			cmdDec2.BackColor = clrCmdBack
			cmdDec2.ForeColor = clrCmdFore
			cmdDec3.BackColor = clrCmdBack
			cmdDec3.ForeColor = clrCmdFore
			
			' The reset above is what clears the previous highlight when the setting changes;
			' without it two buttons could stay lit.
			Select Case iPlaces
				Case 0
					cmdDec0.BackColor = clrCmdSelBack
					cmdDec0.ForeColor = clrcmdSelFore
				Case 1
					cmdDec1.BackColor = clrCmdSelBack
					cmdDec1.ForeColor = clrcmdSelFore
				Case 2
					cmdDec2.BackColor = clrCmdSelBack
					cmdDec2.ForeColor = clrcmdSelFore
				Case 3
					cmdDec3.BackColor = clrCmdSelBack
					cmdDec3.ForeColor = clrcmdSelFore
			End Select
		Catch ex As Exception
			' Each handler on this form reports errors the same way: a critical message box with
			' the stack trace, then a log entry to both file and event log when EvLogger exists.
			' The exception is not rethrown, so the form stays open.
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Hardware-FillDecPlaces")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
			
		End Try
		
		
	End Sub
	
	
	''' <summary>
	''' Opens the numeric-entry dialog for the pulse-width box, passing the box, the unit and loop,
	''' an item code, the allowed range and the current caption and text. Entry is limited to 1
	''' through 60000.
	''' </summary>
	Private Sub txtPWM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPWM.Click
		
		Dim numform As frmInNumber = New frmInNumber
		Dim sTmp As String = ""
		
		Try
			' ShowDialog throws if the form is already visible, so it is forced hidden first;
			' ShowDialog then blocks until the dialog closes.
			numform.Visible = False
			
			numform.SetMasterCtl(txtPWM)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(5)
			numform.SetLimits(1, 60000)
			sTmp = lblPWM.Text
			numform.SetExistingValue(sTmp, txtPWM.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-TextPWMClick")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	
	
	''' <summary>
	''' Only loop types 10, 11 and 12 open the dialog here; a click on any other loop type does
	''' nothing.
	''' </summary>
	Private Sub txtNormal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNormal.Click
		Try
			Dim numform As frmInNumber
			Dim sTmp As String = ""
			Dim iLoopType As Integer
			
			numform = New frmInNumber
			iLoopType = goLoops(m_UnitNumber, m_LoopNumber).LoopType
			
			If iLoopType = 11 Or iLoopType = 12 Or iLoopType = 10 Then
				
				numform.Visible = False
				
				numform.SetMasterCtl(txtNormal)
				numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
				numform.SetChangeItem(8)
				sTmp = lblNormal.Text
				numform.SetExistingValue(sTmp, txtNormal.Text)
				' Entry for this item is limited to 1 through 10000.
				numform.SetLimits(1, 10000)
				
				numform.ShowDialog()
				numform.Dispose()
				
			End If
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-NormalClick")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	
	''' <summary>
	''' Left empty: text changes to this box run no code here, and editing starts only from Click.
	''' </summary>
	Private Sub txtDeadband_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeadband.TextChanged
		
	End Sub
	
	''' <summary>
	''' Same dialog flow as the pulse-width entry with item code 9, but no SetLimits call is made
	''' for this item.
	''' </summary>
	Private Sub txtDeadband_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeadband.Click
		
		Dim sTmp As String = ""
		Dim numform As frmInNumber = New frmInNumber
		
		Try
			numform.Visible = False
			
			numform.SetMasterCtl(txtDeadband)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(9)
			
			sTmp = lblDeadBand.Text
			numform.SetExistingValue(sTmp, txtDeadband.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-Hardware")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
	End Sub
	
	Private Sub txtIntegral_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIntegral.TextChanged
		
	End Sub
	
	''' <summary>
	''' Same dialog flow as the deadband entry with item code 7 and no SetLimits call.
	''' </summary>
	Private Sub txtIntegral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIntegral.Click
		
		Dim sTmp As String = ""
		Dim numform As frmInNumber = New frmInNumber
		
		Try
			numform.Visible = False
			
			numform.SetMasterCtl(txtIntegral)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(7)
			
			sTmp = lblIntegral.Text
			numform.SetExistingValue(sTmp, txtIntegral.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-Integral Click")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	Private Sub txtProportional_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProportional.TextChanged
		
	End Sub
	
	''' <summary>
	''' Same dialog flow with item code 6; the locals are declared inside Try, so a failure while
	''' constructing frmInNumber is also caught and reported.
	''' </summary>
	Private Sub txtProportional_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProportional.Click
		
		Try
			
			Dim sTmp As String = ""
			Dim numform As frmInNumber = New frmInNumber
			
			numform.Visible = False
			numform.SetMasterCtl(txtProportional)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(6)
			sTmp = lblProportional.Text
			numform.SetExistingValue(sTmp, txtProportional.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-txtProportional-Click")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	''' <summary>
	''' Opens entry for the setpoint low limit with item code 1 unless the box is painted LightGray.
	''' </summary>
	Private Sub txtSetLow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetLow.Click
		
		Dim sTmp As String = ""
		Dim numform As frmInNumber = New frmInNumber
		Dim iDecimal As Integer = 3
		
		Try
			' LightGray serves as the disabled marker for this box. Color.Equals also compares how
			' the color was created, so a box painted with the same ARGB value through
			' Color.FromArgb would not match and would still open the dialog.
			If txtSetLow.BackColor.Equals(Drawing.Color.LightGray) Then
				Exit Sub
			End If
			numform.Visible = False
			
			numform.SetMasterCtl(txtSetLow)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(1)
			sTmp = lblSetLow.Text
			numform.SetExistingValue(sTmp, txtSetLow.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-SetLowClick")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	Private Sub txtSetHigh_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetHigh.TextChanged
		
	End Sub
	
	''' <summary>
	''' Opens entry for the setpoint high limit and then copies SPHighLimit into the CO2 multiplier
	''' or into OutputMult when the loop's configuration matches one of the cases below. Both copies
	''' read the limit after ShowDialog returns, so they use whatever value stands once the dialog
	''' closes.
	''' </summary>
	Private Sub txtSetHigh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetHigh.Click
		
		Dim sTmp As String = ""
		Dim numform As frmInNumber = New frmInNumber
		Dim iTmpGas As Integer
		Dim iTemp As Integer
		Dim iTemp3 As Integer
		Dim idecimal As Integer = 3
		Dim iDeviceType As Integer = 0
		
		Try
			Dim bTMFC As Byte
			
			' Same LightGray gate as txtSetLow_Click; a gray box returns before any dialog or
			' multiplier change.
			If txtSetHigh.BackColor.Equals(Drawing.Color.LightGray) Then
				Exit Sub
			End If
			
			
			
			' Read before the dialog opens: iTemp feeds the OutputMult test below and iTmpGas the
			' CO2 test.
			iTemp = goLoops(m_UnitNumber, m_LoopNumber).LoopType
			iTmpGas = GetMixLoopGas(m_UnitNumber, m_LoopNumber)
			
			numform.Visible = False
			numform.SetMasterCtl(txtSetHigh)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(2)
			sTmp = lblSetHigh.Text
			numform.SetExistingValue(sTmp, txtSetHigh.Text)
			numform.ShowDialog()
			numform.Dispose()
			
			'Change CO2 Mult if a "TC IN to CO2 - only allow 0-100" all others max is 1000
			If iTmpGas = 0 And goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 15 Then
				' Runs only for mix gas 0 in control mode 15, passing the high limit as it stands
				' after the dialog.
				ChangeCO2Multiplier(m_UnitNumber, m_LoopNumber, goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit)
			End If
			
			iDeviceType = objController(m_UnitNumber).GasMixMode
			' Module 5's TMFCByte is folded into iTemp3 below, and only the results 3 and 4 take
			' part in the OutputMult test.
			bTMFC = objController(m_UnitNumber).HdwModules(5).TMFCByte
			
			Select Case bTMFC
				Case 0, 15
					iTemp3 = 0
				Case 4
					iTemp3 = 4
				Case Else
					' Integer division: 8 gives 8\4 + 1 = 3, 12 gives 4, and 5 gives 2. Byte 4 is
					' listed separately because 4\4 + 1 would give 2, not 4.
					iTemp3 = (bTMFC \ 4) + 1
			End Select
			
			' VB And and Or do not short-circuit, so every goLoops property in this condition is
			' read each time it is tested. Any one of four configurations copies the limit: loop
			' type 5 with OutputADevice 0, or loop type 6 with one of the listed GasMixMode,
			' iTemp3 and InputDevice combinations.
			If (iTemp = 5 And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 0) _
			Or (iTemp = 6 And iDeviceType = 5 And goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 7) _
			Or (iTemp = 6 And iDeviceType = 1 And iTemp3 = 4 And goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 7) _
			Or (iTemp = 6 And iDeviceType = 1 And iTemp3 = 3 And goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6) Then
				goLoops(m_UnitNumber, m_LoopNumber).OutputMult = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit
			End If
			
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-SetHighClick")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	Private Sub txtDspHigh_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDspHigh.TextChanged
		
	End Sub
	
	''' <summary>
	''' Display-high entry with item code 4; unlike the setpoint limits it has no LightGray gate.
	''' </summary>
	Private Sub txtDspHigh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDspHigh.Click
		
		Try
			Dim sTmp As String = ""
			Dim numform As frmInNumber = New frmInNumber
			
			numform.Visible = False
			numform.SetMasterCtl(txtDspHigh)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(4)
			sTmp = lblDspHigh.Text
			numform.SetExistingValue(sTmp, txtDspHigh.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-DispHighClick")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
		
	End Sub
	
	Private Sub txtDspLow_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDspLow.TextChanged
		
	End Sub
	
	''' <summary>
	''' Display-low entry with item code 3, following the same flow as txtDspHigh_Click.
	''' </summary>
	Private Sub txtDspLow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDspLow.Click
		
		Try
			Dim sTmp As String = ""
			Dim numform As frmInNumber = New frmInNumber
			
			numform.Visible = False
			numform.SetMasterCtl(txtDspLow)
			numform.SetUnitLoop(m_UnitNumber, m_LoopNumber)
			numform.SetChangeItem(3)
			sTmp = lblDspLow.Text
			numform.SetExistingValue(sTmp, txtDspLow.Text)
			numform.ShowDialog()
			numform.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-DspLowClick")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	Private Sub txtFocus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFocus.TextChanged
		
	End Sub
	
	''' <summary>
	''' Converts the setpoint, measured value and output labels into fill percentages for the three
	''' bar panels through UpdateBar. Val reads the leading number from each label and returns 0 for
	''' text without one.
	''' </summary>
	Private Sub UpdateBarGraphs()
		Dim fTop As Double
		Dim fBottom As Double
		Dim fRange As Double
		Dim dPercent As Double
		Dim iPercent As Integer
		
		Try
			
			'  'Update Output and CV
			fTop = Val(lblSetHighLim.Text)
			' The setpoint and CV bars scale the same way: high 200, low 0 and value 50 give (50 -
			' 0) / 200 * 100 = 25 percent, and results outside 0 to 100 are clamped.
			fBottom = Val(lblSetLowLim.Text)
			' Loop type 12 is drawn on a fixed 0 to 100 scale, and the limit labels are rewritten
			' to match so the screen and the bar agree.
			If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 12 Then
				fTop = 100
				fBottom = 0
				lblSetHighLim.Text = "100.0"
				lblSetLowLim.Text = "0.0"
			End If
			
			fRange = fTop - fBottom
			' A zero or negative span gives an empty bar instead of dividing by zero or drawing an
			' inverted scale.
			If fRange > 0 Then
				dPercent = (Val(lblSet2.Text) - fBottom) / fRange * 100
				If dPercent < 0 Then
					dPercent = 0
				ElseIf dPercent > 100 Then 
					dPercent = 100
				End If
			Else
				dPercent = 0
			End If
			' CInt rounds half to even, so 62.5 percent draws as 62.
			UpdateBar(pnlSetpoint, CInt(dPercent))
			
			fTop = Val(lblCVHighLim.Text)
			fBottom = Val(lblCVLowLim.Text)
			If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 12 Then
				fTop = 100
				fBottom = 0
				lblCVLowLim.Text = "0.0"
				lblCVHighLim.Text = "100.0"
			End If
			
			fRange = fTop - fBottom
			If fRange > 0 Then
				dPercent = (Val(lblCV2.Text) - fBottom) / fRange * 100
				If dPercent < 0 Then
					dPercent = 0
				ElseIf dPercent > 100 Then 
					dPercent = 100
				End If
			Else
				dPercent = 0
			End If
			UpdateBar(pnlCV, CInt(dPercent))
			
			' For type 7 loops outside mode 1 the output is scaled against the setpoint limits:
			' low 0, high 200 and output 50 give 25 percent. A span of 1 or less gives 0.
			If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 7 And iCtlMode <> 1 Then
				If Val(lblSetHighLim.Text) - Val(lblSetLowLim.Text) > 1 Then
					iPercent = CInt(100 * (Val(lblOut2.Text) - Val(lblSetLowLim.Text)) / (Val(lblSetHighLim.Text) - Val(lblSetLowLim.Text)))
				Else
					iPercent = 0
				End If
				lblOut.Text = "Out"
				' The units caption is set only here; other loop types keep whatever caption
				' lblSetptUnits already has.
				lblSetptUnits.Text = "( " & lblUnits.Text & " )"
			Else
				
				' Other loops treat the output label as a percentage already; CInt throws on text
				' that is not numeric, which lands in the Catch below.
				lblOut.Text = RM.Rs("OUT")
				iPercent = CInt(lblOut2.Text)
				
				' A signed output is clamped to -100 to 100 and mapped so zero sits mid-bar: 0
				' gives 50, 40 gives 40 / 2 + 50 = 70, -40 gives 50 - 40 / 2 = 30, and 150 clamps
				' to 100 and gives 100. With iOutAction of 2 or less the value is passed on
				' unchanged.
				If iOutAction > 2 Then
					If iPercent = 0 Then
						iPercent = iPercent + 50
					ElseIf iPercent > 0 Then 
						If iPercent > 100 Then iPercent = 100
						iPercent = CInt(iPercent / 2 + 50)
					ElseIf iPercent < 0 Then 
						If iPercent < -100 Then iPercent = -100
						iPercent = CInt(50 - iPercent * -1 / 2)
					End If
				End If
			End If
			UpdateBar(pnlOut, iPercent)
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-UpdateBarGraphs")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
			
		End Try
		
	End Sub
	
	''' <summary>
	''' The three mode buttons only call ChangeCtlMode with codes 5, 4 and 3 and report any
	''' exception the same way as the entry handlers.
	''' </summary>
	Private Sub cmdWetOff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWetOff.Click
		
		Try
			ChangeCtlMode(5)
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	Private Sub cmdWetOn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWetOn.Click
		
		Try
			ChangeCtlMode(4)
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	Private Sub cmdFoam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFoam.Click
		
		Try
			ChangeCtlMode(3)
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
			If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
		Finally
		End Try
		
	End Sub
	
	
	
	
	''' <summary>
	''' Each activation is logged as Information and restarts the timer, so refreshing resumes
	''' whenever the operator returns to this window.
	''' </summary>
	Private Sub frmGauge_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.FILE, "frmGauge Activate")
		Timer1.Enabled = True
		Timer1.Start()
	End Sub
	
	''' <summary>
	''' Stops the timer whenever another window takes focus; setting Enabled to False is the same as
	''' calling Stop on a Windows Forms timer.
	''' </summary>
	Private Sub frmGauge_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		Timer1.Enabled = False
		
	End Sub
	
	Private Sub Panel3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
		
	End Sub
End Class
