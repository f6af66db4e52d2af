' Refreshes the service screen's live readouts and drives manual overrides on the controller's
' hardware modules for the unit selected by mUnit. Readout labels and Off buttons carry in their
' Tag either a loop index into goLoops or a packed module/output number (module * 256 + output).
' The update and release routines decode that number to reach a clsB310HdwModule. Gas-mix clicks
' put module 0's digital outputs into service configuration and override outputs on module 3, and
' the release routines hand those outputs back and reset the configuration. Option Strict Off lets
' the Object-typed Tag and sender values be used late-bound in arithmetic, comparisons and
' property access.
Option Strict Off
Option Explicit On

Imports B310CTRL
Partial Public Class frmService
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Fills the eight SO output labels with the current percentage of the output each label's Tag
	''' points at, but only while grpOutput is shown. A Tag of 0 or less leaves that label's text
	''' alone; a Tag of 770, for instance, decodes to module 770 \ 256 = 3 and output 770 Mod 256 =
	''' 2.
	''' </summary>
	Private Sub UpdateSterOuts()
		
		Dim SPWMModule As clsB310HdwModule
		Dim nOutput As Integer
		Dim nUnit As Integer
		
		If grpOutput.Visible = True Then
			If objController.Item(mUnit) Is Nothing Then Exit Sub
			If lblSO1Out.Tag > 0 Then
				nUnit = lblSO1Out.Tag \ 256
				nOutput = lblSO1Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				' A missing module ends the whole refresh, so labels after this one keep their old
				' text until the next call.
				If SPWMModule Is Nothing Then Exit Sub
				' The format "##0.0" gives one decimal, so 45.26 shows as 45.3.
				lblSO1Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO2Out.Tag > 0 Then
				nUnit = lblSO2Out.Tag \ 256
				nOutput = lblSO2Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO2Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO3Out.Tag > 0 Then
				nUnit = lblSO3Out.Tag \ 256
				nOutput = lblSO3Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO3Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO4Out.Tag > 0 Then
				nUnit = lblSO4Out.Tag \ 256
				nOutput = lblSO4Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO4Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO5Out.Tag > 0 Then
				nUnit = lblSO5Out.Tag \ 256
				nOutput = lblSO5Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO5Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO6Out.Tag > 0 Then
				nUnit = lblSO6Out.Tag \ 256
				nOutput = lblSO6Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO6Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO7Out.Tag > 0 Then
				nUnit = lblSO7Out.Tag \ 256
				nOutput = lblSO7Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO7Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
			
			If lblSO8Out.Tag > 0 Then
				nUnit = lblSO8Out.Tag \ 256
				nOutput = lblSO8Out.Tag Mod 256
				SPWMModule = objController.Item(mUnit).HdwModules(nUnit)
				If SPWMModule Is Nothing Then Exit Sub
				lblSO8Out.Text = Format(SPWMModule.GetSPWMOutPct(nOutput), "##0.0")
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Refreshes process value, setpoint and output for each of the four gas loops whose button is
	''' visible; each PV label's Tag holds the loop index used for all three labels of its row. An
	''' index outside 0 to 31 skips that row.
	''' </summary>
	Private Sub UpdateTMFCs()
		
		Dim nTMFC As Integer
		
		' Nothing is refreshed when the selected unit has no controller entry, even though the
		' values themselves come from goLoops rather than objController.
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		If btnGS1.Visible = True Then
			nTMFC = lblG1PV.Tag
			If nTMFC >= 0 And nTMFC < 32 Then
				' Process value and setpoint show two decimals while the output percentage shows
				' one.
				lblG1PV.Text = Format(goLoops(mUnit, nTMFC).CurrValue, "##0.00")
				lblG1SP.Text = Format(goLoops(mUnit, nTMFC).SetPoint, "##0.00")
				lblG1OU.Text = Format(goLoops(mUnit, nTMFC).OutPercent, "##0.0")
			End If
		End If
		
		If btnGS2.Visible = True Then
			nTMFC = lblG2PV.Tag
			If nTMFC >= 0 And nTMFC < 32 Then
				lblG2PV.Text = Format(goLoops(mUnit, nTMFC).CurrValue, "##0.00")
				lblG2SP.Text = Format(goLoops(mUnit, nTMFC).SetPoint, "##0.00")
				lblG2OU.Text = Format(goLoops(mUnit, nTMFC).OutPercent, "##0.0")
			End If
		End If
		
		If btnGS3.Visible = True Then
			nTMFC = lblG3PV.Tag
			If nTMFC >= 0 And nTMFC < 32 Then
				lblG3PV.Text = Format(goLoops(mUnit, nTMFC).CurrValue, "##0.00")
				lblG3SP.Text = Format(goLoops(mUnit, nTMFC).SetPoint, "##0.00")
				lblG3OU.Text = Format(goLoops(mUnit, nTMFC).OutPercent, "##0.0")
			End If
		End If
		
		If btnGS4.Visible = True Then
			nTMFC = lblG4PV.Tag
			If nTMFC >= 0 And nTMFC < 32 Then
				lblG4PV.Text = Format(goLoops(mUnit, nTMFC).CurrValue, "##0.00")
				lblG4SP.Text = Format(goLoops(mUnit, nTMFC).SetPoint, "##0.00")
				lblG4OU.Text = Format(goLoops(mUnit, nTMFC).OutPercent, "##0.0")
			End If
		End If
	End Sub
	
	' =====================================================================================
	' Variable speed pump update
	' =====================================================================================
	
	Private Sub UpdateVSPumps()
		
		' Same pattern as the gas loops for the two variable speed pumps: the setpoint label's Tag
		' is the loop index, and only setpoint and output are shown, both with one decimal.
		Dim nLoop As Integer
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		
		If btnVSP1.Visible = True Then
			nLoop = lblVSSP1.Tag
			If nLoop >= 0 And nLoop < 32 Then
				lblVSSP1.Text = Format(goLoops(mUnit, nLoop).SetPoint, "##0.0")
				lblVSOU1.Text = Format(goLoops(mUnit, nLoop).OutPercent, "##0.0")
			End If
		End If
		
		If btnVSP2.Visible = True Then
			nLoop = lblVSSP2.Tag
			If nLoop >= 0 And nLoop < 32 Then
				lblVSSP2.Text = Format(goLoops(mUnit, nLoop).SetPoint, "##0.0")
				lblVSOU2.Text = Format(goLoops(mUnit, nLoop).OutPercent, "##0.0")
			End If
		End If
	End Sub
	
	''' <summary>
	''' Each pump and stirrer on/off handler passes its own button as sender to ProcessButtonClick;
	''' the handlers differ only in which button's Click they handle.
	''' </summary>
	Private Sub btnP2Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnP2Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnP2On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnP2On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnP3Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnP3Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnP3On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnP3On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS1Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS1Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS1On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS1On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS2Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS2Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS2On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS2On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS3Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS3Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS3On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS3On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS4Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS4Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS4On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS4On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS5Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS5Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS5On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS5On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS6Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS6Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS6On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS6On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS7Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS7Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS7On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS7On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS8Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS8Off.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub btnS8On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS8On.Click
		ProcessButtonClick(sender)
	End Sub
	
	Private Sub frmService_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		
	End Sub
	
	''' <summary>
	''' Hands every override set from this screen back: buzzer first, then the FSPumps outputs, then
	''' sparge and overlay gases. Both gas releases reset module 0's digital output configuration to
	''' doCfgNone when their modules exist.
	''' </summary>
	Private Sub ReleaseAllOverrides()
		ReleaseBuzzer()
		ReleaseFSPumps()
		ReleaseSpargeGasOverrides()
		ReleaseOverlayGasOverrides()
	End Sub
	
	Private Sub ReleaseBuzzer()
		Dim ModuleBuzzer As clsB310HdwModule
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		' The buzzer is output 9 of module 0; a missing module makes this a no-op.
		ModuleBuzzer = objController.Item(mUnit).HdwModules(0)
		If Not ModuleBuzzer Is Nothing Then ModuleBuzzer.ReleaseSPWM(9)
	End Sub
	
	''' <summary>
	''' Releases the outputs named by the three pump Off buttons, decoding each Tag as module * 256
	''' + output. Unlike the readout refresh, a missing module here only skips that pump, so the
	''' other pumps are still released.
	''' </summary>
	Private Sub ReleaseFSPumps()
		Dim nOutput As Integer
		Dim PumpModule As clsB310HdwModule
		Dim nUnit As Integer
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		
		nUnit = btnP1Off.Tag \ 256
		nOutput = btnP1Off.Tag Mod 256
		PumpModule = objController.Item(mUnit).HdwModules(nUnit)
		If Not PumpModule Is Nothing Then PumpModule.ReleaseSPWM(nOutput)
		
		nUnit = btnP2Off.Tag \ 256
		nOutput = btnP2Off.Tag Mod 256
		PumpModule = objController.Item(mUnit).HdwModules(nUnit)
		If Not PumpModule Is Nothing Then PumpModule.ReleaseSPWM(nOutput)
		
		nUnit = btnP3Off.Tag \ 256
		nOutput = btnP3Off.Tag Mod 256
		PumpModule = objController.Item(mUnit).HdwModules(nUnit)
		If Not PumpModule Is Nothing Then PumpModule.ReleaseSPWM(nOutput)
	End Sub
	
	''' <summary>
	''' Opens a modal number entry form to edit the setpoint of the loop whose index is in the
	''' clicked label's Tag. The allowed range comes from that loop's SPLowLimit and SPHighLimit,
	''' and the label itself is passed as master control along with unit and loop.
	''' </summary>
	Private Sub ChangeTMFCSetpoint(ByVal source As System.Windows.Forms.Control)
		
		Dim nLoop As Integer
		Dim NumIn As frmInNumber
		Dim ItemDesc As String
		Dim MinVal As Single
		Dim MaxVal As Single
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		
		nLoop = source.Tag
		
		MinVal = goLoops(mUnit, nLoop).SPLowLimit
		MaxVal = goLoops(mUnit, nLoop).SPHighLimit
		
		NumIn = New frmInNumber
		NumIn.Visible = False
		NumIn.SetMasterCtl((source))
		NumIn.SetUnitLoop((mUnit), nLoop)
		NumIn.IsPump(False)
		' The prompt is the localized setpoint caption followed by the loop's units, prefilled
		' with the label's current text.
		ItemDesc = RM.Rs("SP") & " " & goLoops(mUnit, nLoop).Units
		NumIn.SetExistingValue(ItemDesc, source.Text)
		NumIn.SetChangeItem(0)
		NumIn.SetLimits(MinVal, MaxVal)
		' ShowDialog blocks until the entry form closes, so Dispose only runs after the user is
		' done with it.
		NumIn.ShowDialog()
		NumIn.Dispose()
	End Sub
	
	''' <summary>
	''' The four setpoint labels share one path; the label's own Tag picks the loop.
	''' </summary>
	Private Sub lblG1SP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblG1SP.Click
		ChangeTMFCSetpoint(sender)
	End Sub
	
	Private Sub lblG2SP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblG2SP.Click
		ChangeTMFCSetpoint(sender)
	End Sub
	
	Private Sub lblG3SP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblG3SP.Click
		ChangeTMFCSetpoint(sender)
	End Sub
	
	Private Sub lblG4SP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblG4SP.Click
		ChangeTMFCSetpoint(sender)
	End Sub
	
	''' <summary>
	''' Toggles one gas-mix button and drives module 3's gas outputs to match; a button counts as
	''' selected when Flat and unselected when Standard. Tag 124 acts as the sparge Off button
	''' (clears the SG buttons, outputs 0 to 3) and 128 as the overlay Off button (OG buttons,
	''' outputs 4 to 7). Any other Tag maps to output Tag - 24, e.g. Tag 26 gives output 2.
	''' </summary>
	Private Sub ProcessGasMixClick(ByVal source As Object)
		Dim SPWMModule As clsB310HdwModule
		Dim nUnit As Integer
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		SPWMModule = objController.Item(mUnit).HdwModules(0)
		' Module 0's digital outputs are switched to service configuration on every click, before
		' any override; the gas release routines set it back to doCfgNone.
		If Not SPWMModule Is Nothing Then SPWMModule.DigitalOutputCfg = clsB310HdwModule.DOUT_CFG.doCfgService
		
		If source.FlatStyle = System.Windows.Forms.FlatStyle.Standard Then
			' Selecting Off turns it red, returns the four gas buttons of its group to the
			' unselected look and overrides outputs 0 to 3 with a last argument of 0.
			If source.Tag = 124 Then
				source.FlatStyle = System.Windows.Forms.FlatStyle.Flat
				source.BackColor = System.Drawing.Color.Red
				btnSGO2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnSGO2.BackColor = System.Drawing.Color.MediumBlue
				btnSGN2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnSGN2.BackColor = System.Drawing.Color.MediumBlue
				btnSGCO2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnSGCO2.BackColor = System.Drawing.Color.MediumBlue
				btnSGAir.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnSGAir.BackColor = System.Drawing.Color.MediumBlue
				' For unit type 2 only the button looks change here; no output is overridden.
				If UnitIni.Item(mUnit).UnitType <> 2 Then
					SPWMModule = objController.Item(mUnit).HdwModules(3)
					If SPWMModule Is Nothing Then Exit Sub
					SPWMModule.OverrideSPWM(0, 2000, 0)
					SPWMModule.OverrideSPWM(1, 2000, 0)
					SPWMModule.OverrideSPWM(2, 2000, 0)
					SPWMModule.OverrideSPWM(3, 2000, 0)
				Else
					' need to use the TMFCs
				End If
			ElseIf source.Tag = 128 Then
				source.FlatStyle = System.Windows.Forms.FlatStyle.Flat
				source.BackColor = System.Drawing.Color.Red
				btnOGO2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnOGO2.BackColor = System.Drawing.Color.MediumBlue
				btnOGN2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnOGN2.BackColor = System.Drawing.Color.MediumBlue
				btnOGCO2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnOGCO2.BackColor = System.Drawing.Color.MediumBlue
				btnOGAir.FlatStyle = System.Windows.Forms.FlatStyle.Standard
				btnOGAir.BackColor = System.Drawing.Color.MediumBlue
				If UnitIni.Item(mUnit).UnitType <> 2 Then
					SPWMModule = objController.Item(mUnit).HdwModules(3)
					If SPWMModule Is Nothing Then Exit Sub
					SPWMModule.OverrideSPWM(4, 2000, 0)
					SPWMModule.OverrideSPWM(5, 2000, 0)
					SPWMModule.OverrideSPWM(6, 2000, 0)
					SPWMModule.OverrideSPWM(7, 2000, 0)
				Else
					' need to use the TMFCs
				End If
			Else
				' A TabIndex below 200 places the button in the sparge group, otherwise in the
				' overlay group. Only that group's Off button is deselected, so other gases
				' already selected in the group stay selected.
				If source.TabIndex < 200 Then
					btnSGOff.FlatStyle = System.Windows.Forms.FlatStyle.Standard
					btnSGOff.BackColor = System.Drawing.Color.MediumBlue
				Else
					btnOGOff.FlatStyle = System.Windows.Forms.FlatStyle.Standard
					btnOGOff.BackColor = System.Drawing.Color.MediumBlue
				End If
				source.FlatStyle = System.Windows.Forms.FlatStyle.Flat
				source.BackColor = System.Drawing.Color.LimeGreen
				If UnitIni.Item(mUnit).UnitType <> 2 Then
					SPWMModule = objController.Item(mUnit).HdwModules(3)
					If SPWMModule Is Nothing Then Exit Sub
					
					' Selecting a gas overrides output Tag - 24 with 2000 as both values, e.g. Tag
					' 28 drives output 4; CInt turns the late-bound result into an Integer.
					SPWMModule.OverrideSPWM(CInt(source.Tag - 24), 2000, 2000)
				Else
					' need to use the TMFCs
				End If
			End If
			
		Else
			' Clicking a selected button deselects it. For a gas button the same output is
			' overridden again with a last argument of 0; an Off button only changes its look,
			' leaving the outputs as they are.
			source.FlatStyle = System.Windows.Forms.FlatStyle.Standard
			source.BackColor = System.Drawing.Color.MediumBlue
			If source.Tag <> 124 And source.Tag <> 128 Then
				If UnitIni.Item(mUnit).UnitType <> 2 Then
					SPWMModule = objController.Item(mUnit).HdwModules(3)
					If SPWMModule Is Nothing Then Exit Sub
					
					SPWMModule.OverrideSPWM(CInt(source.Tag - 24), 2000, 0)
				Else
					' need to use the TMFCs
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Releases sparge outputs 0 to 3 on module 3 unless the unit is type 2, then resets module 0's
	''' digital output configuration in either case. If module 3 is missing, the sub exits before
	''' that reset.
	''' </summary>
	Private Sub ReleaseSpargeGasOverrides()
		Dim SPWMModule As clsB310HdwModule
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		If UnitIni.Item(mUnit).UnitType <> 2 Then
			SPWMModule = objController.Item(mUnit).HdwModules(3)
			If SPWMModule Is Nothing Then Exit Sub
			SPWMModule.ReleaseSPWM(0)
			SPWMModule.ReleaseSPWM(1)
			SPWMModule.ReleaseSPWM(2)
			SPWMModule.ReleaseSPWM(3)
		Else
			' need to release TMFCs for Sparge Gases
		End If
		
		SPWMModule = objController.Item(mUnit).HdwModules(0)
		If SPWMModule Is Nothing Then Exit Sub
		SPWMModule.DigitalOutputCfg = clsB310HdwModule.DOUT_CFG.doCfgNone
	End Sub
	
	''' <summary>
	''' Releases overlay outputs 4 to 7 whatever the unit type; a missing module 3 also skips the
	''' configuration reset on module 0.
	''' </summary>
	Private Sub ReleaseOverlayGasOverrides()
		Dim SPWMModule As clsB310HdwModule
		
		If objController.Item(mUnit) Is Nothing Then Exit Sub
		SPWMModule = objController.Item(mUnit).HdwModules(3)
		If SPWMModule Is Nothing Then Exit Sub
		SPWMModule.ReleaseSPWM(4)
		SPWMModule.ReleaseSPWM(5)
		SPWMModule.ReleaseSPWM(6)
		SPWMModule.ReleaseSPWM(7)
		
		SPWMModule = objController.Item(mUnit).HdwModules(0)
		If SPWMModule Is Nothing Then Exit Sub
		SPWMModule.DigitalOutputCfg = clsB310HdwModule.DOUT_CFG.doCfgNone
		
	End Sub
	
	''' <summary>
	''' Each sparge gas button passes itself to ProcessGasMixClick, which acts on its Tag, TabIndex
	''' and current FlatStyle.
	''' </summary>
	Private Sub btnSGAir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGAir.Click
		ProcessGasMixClick(sender)
	End Sub
	
	Private Sub btnSGOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGOff.Click
		ProcessGasMixClick(sender)
	End Sub
	
	Private Sub btnSGO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGO2.Click
		ProcessGasMixClick(sender)
	End Sub
	
	Private Sub btnSGN2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGN2.Click
		ProcessGasMixClick(sender)
	End Sub
	
	Private Sub btnSGCO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGCO2.Click
		ProcessGasMixClick(sender)
	End Sub
End Class
