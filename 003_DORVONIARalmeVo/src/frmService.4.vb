Imports System.ComponentModel

Partial Public Class frmService
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Maps each gas-mix output of the sequencer to a service button by storing the output's number
	''' in that button's Tag, so a later handler can find which sequencer output a button drives.
	''' Button Tags are only set here, never cleared, so a button with no matching output keeps
	''' whatever Tag it already had.
	''' </summary>
	Private Sub FillBF510GasMix()
		Dim iStrt			As Integer
		Dim objOutput		As SequenceController.clsOutputCtrl
		Dim objSeq 			As SequenceController.clsSequencer

		' Only unit type 2 has these outputs mapped; for any other type, or when the controller or
		' its sequencer is missing, the method returns without touching any button.
		If UnitIni(mUnit).UnitType <> 2 Then Exit Sub
		If objController(mUnit) Is Nothing Then Exit Sub

		objSeq = objController(mUnit).SeqCtrlr
		If objSeq Is Nothing Then Exit Sub


		' Sequencer outputs are numbered from 1 up to GetNumOutputs inclusive; empty slots are
		' skipped.
		For iStrt = 1 To objSeq.GetNumOutputs
			objOutput = objSeq.Output(iStrt)
			If Not objOutput Is Nothing Then
				' Only outputs with OutMod 3 are mapped, and OutDev chooses the button. For
				' example, output 5 with OutDev 2 gives btnSGO2.Tag = 5. OutDev values outside 0
				' to 7 are ignored, and if two outputs share an OutDev, the later output number
				' overwrites the earlier one.
				If objOutput.OutMod = 3 Then
					Select Case objOutput.OutDev
						Case 0	'GBF510GasMixDevs.gmCO2Sparge
						    btnSGCO2.Tag = iStrt
						Case 1	'GBF510GasMixDevs.gmN2Sparge
						    btnSGN2.Tag = iStrt
						Case 2	'GBF510GasMixDevs.gmO2Sparge
						    btnSGO2.Tag = iStrt
						Case 3	'GBF510GasMixDevs.gmAirSparge
						    btnSGAir.Tag = iStrt
						Case 4	'GBF510GasMixDevs.gmAirOverlay
						    btnOGAir.Tag = iStrt
						Case 5	'GBF510GasMixDevs.gmO2Overlay
						    btnOGO2.Tag = iStrt
						Case 6	'GBF510GasMixDevs.gmN2Overlay
						    btnOGN2.Tag = iStrt
						Case 7	'GBF510GasMixDevs.gmCO2Overlay
						    btnOGCO2.Tag = iStrt
					End Select
				End If
			End If
		Next iStrt
	End Sub

	''' <summary>
	''' Shows or hides a four-control row: the given label plus the next three controls in the
	''' form's tab order. The row is found only through tab order, so reordering tabs in the
	''' designer changes which controls are toggled.
	''' </summary>
	Private Sub ShowRow(ByVal Lbl As System.Windows.Forms.Control, ByVal Show As Boolean)
		Dim objCtl As System.Windows.Forms.Control

		If Lbl Is Nothing Then Exit Sub
		Lbl.Visible = Show
		objCtl = Me.GetNextControl(Lbl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
	End Sub

	''' <summary>
	''' Same as ShowRow but for the variable-speed pump rows, which span the label plus the next
	''' four controls in tab order.
	''' </summary>
	Private Sub ShowVSPRow(ByVal Lbl As System.Windows.Forms.Control, ByVal Show As Boolean)
		Dim objCtl As System.Windows.Forms.Control

		If Lbl Is Nothing Then Exit Sub
		Lbl.Visible = Show
		objCtl = Me.GetNextControl(Lbl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
	End Sub

	''' <summary>
	''' Same as ShowRow but for gas flow rows, which span the button plus the next six controls in
	''' tab order.
	''' </summary>
	Private Sub ShowTMFCRow(ByVal Lbl As System.Windows.Forms.Control, ByVal Show As Boolean)
		Dim objCtl As System.Windows.Forms.Control

		If Lbl Is Nothing Then Exit Sub
		Lbl.Visible = Show
		objCtl = Me.GetNextControl(Lbl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
		objCtl = Me.GetNextControl(objCtl, True)
		objCtl.Visible = Show
	End Sub

	''' <summary>
	''' Binds the first four loops of type lpTMFC, taken in index order, to the four gas rows. It
	''' sets each row's caption, its mode colour and the Tags that UpdateTMFCs reads on every tick.
	''' </summary>
	Private Sub FillTMFCs()
		Dim iStrt As Integer
		Dim iCount As Integer

		If objController(mUnit) Is Nothing Then Exit Sub

		iCount = 0
		' All four rows are hidden first, so any row with no matching loop stays hidden.
		' UpdateTMFCs uses that hidden state to skip the row.
		ShowTMFCRow(btnGS1, False)
		ShowTMFCRow(btnGS2, False)
		ShowTMFCRow(btnGS3, False)
		ShowTMFCRow(btnGS4, False)
		' Loop indices run from 0 to 31, which is also the range UpdateTMFCs accepts when it reads
		' a Tag back.
		For iStrt = 0 To 31
			If goLoops(mUnit, iStrt).LoopType = B310CTRL.clsB310Loop.LpType.LT_TMFC Then
				iCount = iCount + 1
				Select Case iCount
					Case 1
					    btnGS1.Text = goLoops(mUnit, iStrt).LpName
					    ' A manual loop is shown red with Tag equal to the loop index, and any
					    ' other mode is shown green with Tag equal to index plus 100. Loop 7
					    ' therefore gives Tag 7 when manual and 107 otherwise, so one Tag carries
					    ' both the loop and its mode.
					    If goLoops(mUnit, iStrt).ControlMode = CM_MANUAL Then
					        btnGS1.BackColor = System.Drawing.Color.Red
					        btnGS1.Tag = iStrt
					    Else
					        btnGS1.BackColor = System.Drawing.Color.LimeGreen
					        btnGS1.Tag = iStrt + 100
					    End If
					    ' The value labels hold the plain loop index, with no +100 offset, so
					    ' UpdateTMFCs can use it directly as a goLoops index.
					    lblG1PV.Tag = iStrt
					    lblG1SP.Tag = iStrt
					    lblG1OU.Tag = iStrt
					    ShowTMFCRow(btnGS1, True)

					Case 2
					    btnGS2.Text = goLoops(mUnit, iStrt).LpName
					    If goLoops(mUnit, iStrt).ControlMode = CM_MANUAL Then
					        btnGS2.BackColor = System.Drawing.Color.Red
					        btnGS2.Tag = iStrt
					    Else
					        btnGS2.BackColor = System.Drawing.Color.LimeGreen
					        btnGS2.Tag = iStrt + 100
					    End If
					    lblG2PV.Tag = iStrt
					    lblG2SP.Tag = iStrt
					    lblG2OU.Tag = iStrt
					    ShowTMFCRow(btnGS2, True)

					Case 3
					    btnGS3.Text = goLoops(mUnit, iStrt).LpName
					    If goLoops(mUnit, iStrt).ControlMode = CM_MANUAL Then
					        btnGS3.BackColor = System.Drawing.Color.Red
					        btnGS3.Tag = iStrt
					    Else
					        btnGS3.BackColor = System.Drawing.Color.LimeGreen
					        btnGS3.Tag = iStrt + 100
					    End If
					    lblG3PV.Tag = iStrt
					    lblG3SP.Tag = iStrt
					    lblG3OU.Tag = iStrt
					    ShowTMFCRow(btnGS3, True)

					Case 4
					    btnGS4.Text = goLoops(mUnit, iStrt).LpName
					    If goLoops(mUnit, iStrt).ControlMode = CM_MANUAL Then
					        btnGS4.BackColor = System.Drawing.Color.Red
					        btnGS4.Tag = iStrt
					    Else
					        btnGS4.BackColor = System.Drawing.Color.LimeGreen
					        btnGS4.Tag = iStrt + 100
					    End If
					    lblG4PV.Tag = iStrt
					    lblG4SP.Tag = iStrt
					    lblG4OU.Tag = iStrt
					    ShowTMFCRow(btnGS4, True)
				End Select
				' Stops scanning once the fourth row is filled, because further lpTMFC loops have
				' no row to go in.
				If iCount = 4 Then Exit For
			End If
		Next iStrt
	End Sub

	''' <summary>
	''' Binds the first two lpVariSpeedPump loops to the two pump rows. It uses the same red/green
	''' colours and the same index or index+100 button Tag as FillTMFCs.
	''' </summary>
	Private Sub FillVSPumps()
		Dim iStrt As Integer
		Dim iCount As Integer

		If objController(mUnit) Is Nothing Then Exit Sub

		iCount = 0
		ShowVSPRow(btnVSP1, False)
		ShowVSPRow(btnVSP2, False)
		For iStrt = 0 To 31
			If goLoops(mUnit, iStrt).LoopType = B310CTRL.clsB310Loop.LpType.LT_VSPUMP Then
				iCount = iCount + 1
				Select Case iCount
					Case 1
					    btnVSP1.Text = goLoops(mUnit, iStrt).LpName
					    If goLoops(mUnit, iStrt).ControlMode = CM_MANUAL Then
					        btnVSP1.BackColor = System.Drawing.Color.Red
					        btnVSP1.Tag = iStrt
					    Else
					        btnVSP1.BackColor = System.Drawing.Color.LimeGreen
					        btnVSP1.Tag = iStrt + 100
					    End If
					    lblVSSP1.Tag = iStrt
					    lblVSOU1.Tag = iStrt
					    ShowVSPRow(btnVSP1, True)

					Case 2
					    btnVSP2.Text = goLoops(mUnit, iStrt).LpName
					    If goLoops(mUnit, iStrt).ControlMode = CM_MANUAL Then
					        btnVSP2.BackColor = System.Drawing.Color.Red
					        btnVSP2.Tag = iStrt
					    Else
					        btnVSP2.BackColor = System.Drawing.Color.LimeGreen
					        btnVSP2.Tag = iStrt + 100
					    End If
					    lblVSSP2.Tag = iStrt
					    lblVSOU2.Tag = iStrt
					    ShowVSPRow(btnVSP2, True)
				End Select
				If iCount = 2 Then Exit For
			End If
		Next iStrt
		' If no variable-speed pump loop exists, the whole group box is hidden, not just its two
		' rows.
		If iCount = 0 Then grpVSPumps.Visible = False
	End Sub

	''' <summary>
	''' Every on/off button handler passes its own button as sender to ProcessButtonClick, so the
	''' shared routine works out which output and which action from the button itself.
	''' </summary>
	Private Sub btnP1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP1Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnP1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP1On.Click
	    ProcessButtonClick(sender)
	End Sub

	''' <summary>
	''' Refreshes the four live displays in a fixed order on each tick.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		' TimerFlag stops a tick from starting another refresh while an earlier one has not
		' finished. It is cleared only after all four updates have run.
		If TimerFlag Then Exit Sub
		TimerFlag = True
		UpdateFSPumps()
		UpdateSterOuts()
		UpdateTMFCs()
		UpdateVSPumps()
		TimerFlag = False
	End Sub

	''' <summary>
	''' Shows the output percentage of the three fixed-speed pumps, read from their hardware modules
	''' and passed through a display curve.
	''' </summary>
	Private Sub UpdateFSPumps()
		Dim iIdx As Integer
		Dim iMod As Integer
		Dim objHdw As B310CTRL.clsB310HdwModule
		Dim fVal As Single

		If objController(mUnit) Is Nothing Then Exit Sub

		' The label Tag packs module * 256 + channel, with a value of 0 or less meaning no pump.
		' For example, Tag 770 gives module 3 (770 \ 256) and channel 2 (770 Mod 256).
		If lblFSP1Out.Tag > 0 Then
		    iMod = CInt(lblFSP1Out.Tag \ 256)
		    iIdx = CInt(lblFSP1Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    ' A missing module ends the whole update for this tick, so any later pump labels keep
		    ' their previous text.
		    If objHdw Is Nothing Then Exit Sub
		    fVal = objHdw.GetSPWMOutPct(iIdx)
		    ' Readings up to 5 are doubled and higher ones have 5 added, so both branches give 10
		    ' at a reading of 5 and the curve has no jump there. For example, 3 shows 6.0 and 40
		    ' shows 45.0.
		    If fVal <= 5 Then
		        fVal = fVal * 2
		    Else
		        fVal = fVal + 5
		    End If
		    ' The cap keeps high readings at 100. For example, 97 + 5 = 102 is shown as 100.0.
		    If fVal > 100 Then fVal = 100
		    lblFSP1Out.Text = Format(fVal, "##0.0")
		End If

		If lblFSP2Out.Tag > 0 Then
		    iMod = CInt(lblFSP2Out.Tag \ 256)
		    iIdx = CInt(lblFSP2Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    fVal = objHdw.GetSPWMOutPct(iIdx)
		    If fVal <= 5 Then
		        fVal = fVal * 2
		    Else
		        fVal = fVal + 5
		    End If
		    If fVal > 100 Then fVal = 100
		    lblFSP2Out.Text = Format(fVal, "##0.0")
		End If

		If lblFSP3Out.Tag > 0 Then
		    iMod = CInt(lblFSP3Out.Tag \ 256)
		    iIdx = CInt(lblFSP3Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    fVal = objHdw.GetSPWMOutPct(iIdx)
		    If fVal <= 5 Then
		        fVal = fVal * 2
		    Else
		        fVal = fVal + 5
		    End If
		    If fVal > 100 Then fVal = 100
		    lblFSP3Out.Text = Format(fVal, "##0.0")
		End If
	End Sub

	''' <summary>
	''' Shows the raw output percentage of up to eight sterilisation outputs. It uses the same
	''' module * 256 + channel Tag packing as UpdateFSPumps.
	''' </summary>
	Private Sub UpdateSterOuts()
		Dim iIdx As Integer
		Dim iMod As Integer
		Dim objHdw As B310CTRL.clsB310HdwModule

		' Nothing is read while the sterilisation group is hidden.
		If grpOutput.Visible = False Then Exit Sub
		If objController(mUnit) Is Nothing Then Exit Sub

		If lblSO1Out.Tag > 0 Then
		    iMod = CInt(lblSO1Out.Tag \ 256)
		    iIdx = CInt(lblSO1Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    ' Unlike the pump readings, the value is shown as read, with no curve and no cap.
		    lblSO1Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO2Out.Tag > 0 Then
		    iMod = CInt(lblSO2Out.Tag \ 256)
		    iIdx = CInt(lblSO2Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO2Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO3Out.Tag > 0 Then
		    iMod = CInt(lblSO3Out.Tag \ 256)
		    iIdx = CInt(lblSO3Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO3Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO4Out.Tag > 0 Then
		    iMod = CInt(lblSO4Out.Tag \ 256)
		    iIdx = CInt(lblSO4Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO4Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO5Out.Tag > 0 Then
		    iMod = CInt(lblSO5Out.Tag \ 256)
		    iIdx = CInt(lblSO5Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO5Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO6Out.Tag > 0 Then
		    iMod = CInt(lblSO6Out.Tag \ 256)
		    iIdx = CInt(lblSO6Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO6Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO7Out.Tag > 0 Then
		    iMod = CInt(lblSO7Out.Tag \ 256)
		    iIdx = CInt(lblSO7Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO7Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If

		If lblSO8Out.Tag > 0 Then
		    iMod = CInt(lblSO8Out.Tag \ 256)
		    iIdx = CInt(lblSO8Out.Tag Mod 256)
		    objHdw = objController(mUnit).HdwModules(iMod)
		    If objHdw Is Nothing Then Exit Sub
		    lblSO8Out.Text = Format(objHdw.GetSPWMOutPct(iIdx), "##0.0")
		End If
	End Sub

	''' <summary>
	''' Refreshes the process value, setpoint and output of each gas row bound by FillTMFCs.
	''' </summary>
	Private Sub UpdateTMFCs()
		Dim iIdx As Integer

		If objController(mUnit) Is Nothing Then Exit Sub

		' Row visibility stands for "bound by FillTMFCs", because unbound rows are left hidden and
		' are skipped here.
		If btnGS1.Visible Then
		    iIdx = lblG1PV.Tag
		    ' The range check keeps an unset or out-of-range Tag from indexing past the 32 loops.
		    If iIdx >= 0 And iIdx < 32 Then
		        ' Process value and setpoint are shown to two decimals, and output percentage to
		        ' one decimal.
		        lblG1PV.Text = Format(goLoops(mUnit, iIdx).CurrValue, "##0.00")
		        lblG1SP.Text = Format(goLoops(mUnit, iIdx).SetPoint, "##0.00")
		        lblG1OU.Text = Format(goLoops(mUnit, iIdx).OutPercent, "##0.0")
		    End If
		End If

		If btnGS2.Visible Then
		    iIdx = lblG2PV.Tag
		    If iIdx >= 0 And iIdx < 32 Then
		        lblG2PV.Text = Format(goLoops(mUnit, iIdx).CurrValue, "##0.00")
		        lblG2SP.Text = Format(goLoops(mUnit, iIdx).SetPoint, "##0.00")
		        lblG2OU.Text = Format(goLoops(mUnit, iIdx).OutPercent, "##0.0")
		    End If
		End If

		If btnGS3.Visible Then
		    iIdx = lblG3PV.Tag
		    If iIdx >= 0 And iIdx < 32 Then
		        lblG3PV.Text = Format(goLoops(mUnit, iIdx).CurrValue, "##0.00")
		        lblG3SP.Text = Format(goLoops(mUnit, iIdx).SetPoint, "##0.00")
		        lblG3OU.Text = Format(goLoops(mUnit, iIdx).OutPercent, "##0.0")
		    End If
		End If

		If btnGS4.Visible Then
		    iIdx = lblG4PV.Tag
		    If iIdx >= 0 And iIdx < 32 Then
		        lblG4PV.Text = Format(goLoops(mUnit, iIdx).CurrValue, "##0.00")
		        lblG4SP.Text = Format(goLoops(mUnit, iIdx).SetPoint, "##0.00")
		        lblG4OU.Text = Format(goLoops(mUnit, iIdx).OutPercent, "##0.0")
		    End If
		End If
	End Sub

	''' <summary>
	''' Refreshes the setpoint and output percentage of each bound pump row. Unlike the gas rows, no
	''' process value is shown here.
	''' </summary>
	Private Sub UpdateVSPumps()
		Dim iIdx As Integer

		If objController(mUnit) Is Nothing Then Exit Sub

		' As with the gas rows, a hidden button means FillVSPumps bound no loop to this row.
		If btnVSP1.Visible Then
		    iIdx = lblVSSP1.Tag
		    If iIdx >= 0 And iIdx < 32 Then
		        lblVSSP1.Text = Format(goLoops(mUnit, iIdx).SetPoint, "##0.0")
		        lblVSOU1.Text = Format(goLoops(mUnit, iIdx).OutPercent, "##0.0")
		    End If
		End If

		If btnVSP2.Visible Then
		    iIdx = lblVSSP2.Tag
		    If iIdx >= 0 And iIdx < 32 Then
		        lblVSSP2.Text = Format(goLoops(mUnit, iIdx).SetPoint, "##0.0")
		        lblVSOU2.Text = Format(goLoops(mUnit, iIdx).OutPercent, "##0.0")
		    End If
		End If
	End Sub

	''' <summary>
	''' Like the first pump, the second and third pumps' on and off buttons all route through
	''' ProcessButtonClick with the clicked button as sender.
	''' </summary>
	Private Sub btnP2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP2Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnP2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP2On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnP3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP3Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnP3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP3On.Click
	    ProcessButtonClick(sender)
	End Sub

	''' <summary>
	''' The eight sterilisation outputs follow the same pattern, with each on or off button passed
	''' to ProcessButtonClick as the sender.
	''' </summary>
	Private Sub btnS1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS3Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS3On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS4Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS4Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS4On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS4On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS5Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS5Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS5On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS5On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS6Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS6On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS7Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS7Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS7On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS7On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS8Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS8Off.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub btnS8On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS8On.Click
	    ProcessButtonClick(sender)
	End Sub

	Private Sub frmService_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

	End Sub

	''' <summary>
	''' Clears every manual override on the screen: first the buzzer, then the fixed-speed pumps,
	''' the sterilisation outputs, the sparge gas and finally the overlay gas.
	''' </summary>
	Private Sub ReleaseAllOverrides()
		ReleaseBuzzer()
		ReleaseFSPumps()
		ReleaseSter()
		ReleaseSpargeGasOverrides()
		ReleaseOverlayGasOverrides()
	End Sub

	Private Sub ReleaseBuzzer()
		' Writing 0 to AlmOverride is the whole of the buzzer release.
		AlmOverride = 0
	End Sub

End Class
