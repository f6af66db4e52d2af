' Shows service controls for one unit, chosen by Unit. At load it scans that unit's 32 entries in
' goLoops and binds the first matching loops to fixed rows of labels and buttons. Each control's
' Tag holds either a packed hardware address (module * 256 + device) or a loop index. On/Off
' clicks go through ProcessButtonClick, which decodes the Tag and overrides or releases the SPWM
' output; FlatStyle.Flat marks the pressed button, and tab order finds its partner. Unit must be
' set before Load, and the Fill routines must run before Timer1 starts, because the timer's update
' routines read the Tags those routines set.
Partial Public Class frmService
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Every lookup here indexes objController, UnitIni and goLoops by mUnit, so this must be set
	''' before the form's Load event runs ConfigureServiceScreen.
	''' </summary>
	Public Property Unit() As Integer
		Get
			Unit = mUnit
		End Get
		Set(ByVal Value As Integer)
			mUnit = Value
		End Set
	End Property

	''' <summary>
	''' Toggles an On/Off button pair. Pressing a released button makes it the active one (Flat) and
	''' releases its partner; pressing the already-flat button releases the override on the hardware
	''' output. source and loc_PairControl are late-bound Objects, so FlatStyle, Text and Tag are
	''' resolved at run time.
	''' </summary>
	Private Sub ProcessButtonClick(ByVal source As Object)
		Dim loc_ModuleNum As Integer
		Dim loc_DeviceNum As Integer
		Dim loc_Tag As Integer
		Dim loc_PairControl As Object
		Dim tmpModule As B310CTRL.clsB310HdwModule
        Dim locController As B310CTRL.clsB310Controller

        ' Returns with no visual change when the unit has no controller object.
        locController = objController(mUnit)
        If locController Is Nothing Then Exit Sub

        ' The Tag packs module and device. For example, Tag 773 gives module 3 (773 \ 256) and
        ' device 5 (773 Mod 256).
        loc_ModuleNum = source.Tag \ 256
        loc_DeviceNum = source.Tag Mod 256

		' Standard means the button is not currently pressed, so this branch activates it.
		If source.FlatStyle = System.Windows.Forms.FlatStyle.Standard Then
			'Utility routine to handle calls from Service2
			'Objects with a 'pair' have one pair in the clsB310Controller loop array
			' and one pair in the clsB130HdwModule Device array
			source.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			loc_Tag = source.tag


			If source.Text = "On" Then
				'Command = On
				source.BackColor = System.Drawing.Color.LimeGreen
				' The On button's partner is the previous control in tab order, and the Off
				' button's partner is the next one. The designer's tab order must keep each Off/On
				' pair adjacent.
				loc_PairControl = GetNextControl(source, False)
				If loc_ModuleNum < 80 Then
					tmpModule = locController.HdwModules(loc_ModuleNum)
					If tmpModule Is Nothing Then Exit Sub
					' On passes 2000 and 2000 to the override, while Off passes 2000 and 0. If the
					' module is missing, the sub exits after the source is restyled, so the
					' partner and focus are left unchanged.
					tmpModule.OverrideSPWM(loc_DeviceNum, 2000, 2000)
				End If
			Else
				'Command = Off
				source.BackColor = System.Drawing.Color.Red
				loc_PairControl = GetNextControl(source, True)
				' The buzzer Tag 20 * 1024 = 20480 decodes to module 80, so for the buzzer only
				' the button colours change and no module call is made.
				If loc_ModuleNum < 80 Then	'A buzzer does not exist on a module
					tmpModule = locController.HdwModules(loc_ModuleNum)
					If tmpModule Is Nothing Then Exit Sub
					tmpModule.OverrideSPWM(loc_DeviceNum, 2000, 0)
				End If
			End If
			' Resetting the partner keeps at most one button of a pair in the pressed (Flat)
			' state.
			loc_PairControl.FlatStyle = System.Windows.Forms.FlatStyle.Standard
			loc_PairControl.BackColor = System.Drawing.Color.MediumBlue
		Else
			source.FlatStyle = System.Windows.Forms.FlatStyle.Standard
			source.BackColor = System.Drawing.Color.MediumBlue
			If loc_ModuleNum < 80 Then
				tmpModule = locController.HdwModules(loc_ModuleNum)
				If tmpModule Is Nothing Then Exit Sub
				tmpModule.ReleaseSPWM(loc_DeviceNum)
			End If
		End If
		' Moving focus to a label keeps the clicked button from holding focus.
		lblHeatOut.Select()

	End Sub

	''' <summary>
	''' Positions the form, then builds the rows, which also starts the refresh timer.
	''' </summary>
	Private Sub frmService_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim loc_Form As Form

		loc_Form = Me
		PositionScreen(loc_Form)

		ConfigureServiceScreen()

	End Sub

	''' <summary>
	''' Fills Tags before enabling Timer1, so the first tick already finds its addresses. The number
	''' of TMFC loops picks the layout: more than one shows only grpTMFC, exactly one shows both
	''' groups, and zero shows only grpGasMix.
	''' </summary>
	Private Sub ConfigureServiceScreen()
		Dim tCnt As Integer

		Call FillBuzzerOutputs()
		Call FillFSPumps()

        tCnt = UnitIni(mUnit).NumTMFCs
		If tCnt > 1 Then
			grpGasMix.Visible = False
			grpTMFC.Visible = True
			FillTMFCs()
		Else
			grpGasMix.Visible = True
			If tCnt = 0 Then
				grpTMFC.Visible = False
			Else
				grpTMFC.Visible = True
				FillTMFCs()
			End If
		End If
		' grpOutput is always hidden and the B115 output group is always shown, whatever the
		' configuration.
		grpOutput.Visible = False
		grpB115Out.Visible = True
		Call FillBF115Outs()
        If UnitIni(mUnit).OvlyMix > 0 Then
            grpOvlMix.Visible = True
        Else
            grpOvlMix.Visible = False
        End If
        ' FillVSPumps may hide grpVSPumps itself when the unit has no variable-speed pump loops.
        FillVSPumps()

		Timer1.Enabled = True

	End Sub

	''' <summary>
	''' Binds the first three FS_Pump loops, in loop order, to rows 1 to 3. It sets each row's
	''' caption and gives the label, both buttons and the output label the same packed address from
	''' output A. Rows with no matching loop keep whatever Tag they already had.
	''' </summary>
	Private Sub FillFSPumps()
        Dim i As Integer
        Dim locVal37 As Integer

        locVal37 = 0
        For i = 0 To 31
            If goLoops(mUnit, i).LoopType = B310CTRL.clsB310Loop.LpType.FS_Pump Then
                locVal37 = locVal37 + 1
                Select Case locVal37
                    Case 1
                        lblFSP1.Text = goLoops(mUnit, i).LpName
                        ' For example, OutputModuleA 2 and OutputADevice 9 give Tag 2 * 256 + 9 =
                        ' 521. This packing assumes a device number below 256.
                        lblFSP1.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        btnP1Off.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        btnP1On.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        lblFSP1Out.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                    Case 2
                        lblFSP2.Text = goLoops(mUnit, i).LpName
                        lblFSP2.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        btnP2Off.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        btnP2On.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        lblFSP2Out.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                    Case 3
                        lblFSP3.Text = goLoops(mUnit, i).LpName
                        lblFSP3.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        btnP3Off.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        btnP3On.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                        lblFSP3Out.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
                End Select
                ' Stops scanning once all three rows are filled, so any further FS pumps are not
                ' shown.
                If locVal37 = 3 Then Exit For
            End If
        Next i

	End Sub

	''' <summary>
	''' Only the first Burner loop is used. The heat row takes its address from output A and the
	''' cool row from output B, packed as module * 256 + device.
	''' </summary>
	Private Sub FillBF115Outs()
		Dim i As Integer

		For i = 0 To 31
			If goLoops(mUnit, i).LoopType = B310CTRL.clsB310Loop.LpType.Burner Then
				lblHeat.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
				btnHeatOff.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
				btnHeatOn.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
				lblHeatOut.Tag = goLoops(mUnit, i).OutputModuleA * 256 + goLoops(mUnit, i).OutputADevice
				lblCool.Tag = goLoops(mUnit, i).OutputModuleB * 256 + goLoops(mUnit, i).OutputBDevice
				btnCoolOff.Tag = goLoops(mUnit, i).OutputModuleB * 256 + goLoops(mUnit, i).OutputBDevice
				btnCoolOn.Tag = goLoops(mUnit, i).OutputModuleB * 256 + goLoops(mUnit, i).OutputBDevice
				lblCoolOut.Tag = goLoops(mUnit, i).OutputModuleB * 256 + goLoops(mUnit, i).OutputBDevice
				Exit For
			End If
		Next i

	End Sub

	''' <summary>
	''' 20 * 1024 = 20480 decodes to module 80, device 0. ProcessButtonClick then skips the hardware
	''' call because the module is not below 80.
	''' </summary>
	Private Sub FillBuzzerOutputs()

		btnBuzzOff.Tag = 20 * 1024
		btnBuzzOn.Tag = 20 * 1024

	End Sub

	''' <summary>
	''' Shows or hides a row made of the given control plus the next three controls in tab order. It
	''' depends on the designer keeping each row's controls consecutive in tab order.
	''' </summary>
	Private Sub ShowRow(ByVal Lbl As System.Windows.Forms.Control, ByVal Show As Boolean)
		Dim locCtl As System.Windows.Forms.Control

		If Lbl Is Nothing Then Exit Sub

		Lbl.Visible = Show

		locCtl = GetNextControl(Lbl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show

	End Sub

	''' <summary>
	''' Like ShowRow, but a variable-speed pump row spans the given control plus the next four in
	''' tab order.
	''' </summary>
	Private Sub ShowVSPRow(ByVal Lbl As System.Windows.Forms.Control, ByVal Show As Boolean)
		Dim locCtl As System.Windows.Forms.Control

        If Lbl Is Nothing Then Exit Sub

        Lbl.Visible = Show

		locCtl = GetNextControl(Lbl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show

	End Sub

    ''' <summary>
    ''' A TMFC row spans the given button plus the next six controls in tab order.
    ''' </summary>
    Private Sub ShowTMFCRow(ByVal Lbl As System.Windows.Forms.Control, ByVal Show As Boolean)
		Dim locCtl As System.Windows.Forms.Control

        If Lbl Is Nothing Then Exit Sub

        Lbl.Visible = Show

		locCtl = GetNextControl(Lbl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show
		locCtl = GetNextControl(locCtl, True)
		locCtl.Visible = Show

	End Sub

	''' <summary>
	''' Binds up to four TMFC loops to rows GS1 to GS4 and leaves unused rows hidden. It exits
	''' before touching any row when the unit has no controller.
	''' </summary>
	Private Sub FillTMFCs()
		Dim i As Integer
		Dim locVal37 As Integer

        If objController(mUnit) Is Nothing Then Exit Sub

        locVal37 = 0

        ' Hides all four rows first, so only rows that get a loop below become visible again.
        ShowTMFCRow(btnGS1, False)
        ShowTMFCRow(btnGS2, False)
        ShowTMFCRow(btnGS3, False)
        ShowTMFCRow(btnGS4, False)

        For i = 0 To 31
            If goLoops(mUnit, i).LoopType = B310CTRL.clsB310Loop.LpType.TMFC Then
                locVal37 = locVal37 + 1
                Select Case locVal37
                    Case 1
                        btnGS1.Text = goLoops(mUnit, i).LpName
                        ' A button's Tag carries the loop index, plus 100 when the loop is not in
                        ' Cycle mode. For example, loop 7 gives Tag 7 in Cycle mode (red) and 107
                        ' otherwise (green).
                        If goLoops(mUnit, i).ControlMode = B310CTRL.clsB310Loop.ContMode.Cycle Then
                            btnGS1.BackColor = System.Drawing.Color.Red
                            btnGS1.Tag = i
                        Else
                            btnGS1.BackColor = System.Drawing.Color.LimeGreen
                            btnGS1.Tag = i + 100
                        End If
                        ' The PV, SP and output labels always carry the plain loop index, with no
                        ' 100 offset.
                        lblG1PV.Tag = i
                        lblG1SP.Tag = i
                        lblG1OU.Tag = i
                        ShowTMFCRow(btnGS1, True)
                    Case 2
                        btnGS2.Text = goLoops(mUnit, i).LpName
                        If goLoops(mUnit, i).ControlMode = B310CTRL.clsB310Loop.ContMode.Cycle Then
                            btnGS2.BackColor = System.Drawing.Color.Red
                            btnGS2.Tag = i
                        Else
                            btnGS2.BackColor = System.Drawing.Color.LimeGreen
                            btnGS2.Tag = i + 100
                        End If
                        lblG2PV.Tag = i
                        lblG2SP.Tag = i
                        lblG2OU.Tag = i
                        ShowTMFCRow(btnGS2, True)
                    Case 3
                        btnGS3.Text = goLoops(mUnit, i).LpName
                        If goLoops(mUnit, i).ControlMode = B310CTRL.clsB310Loop.ContMode.Cycle Then
                            btnGS3.BackColor = System.Drawing.Color.Red
                            btnGS3.Tag = i
                        Else
                            btnGS3.BackColor = System.Drawing.Color.LimeGreen
                            btnGS3.Tag = i + 100
                        End If
                        lblG3PV.Tag = i
                        lblG3SP.Tag = i
                        lblG3OU.Tag = i
                        ShowTMFCRow(btnGS3, True)
                    Case 4
                        btnGS4.Text = goLoops(mUnit, i).LpName
                        If goLoops(mUnit, i).ControlMode = B310CTRL.clsB310Loop.ContMode.Cycle Then
                            btnGS4.BackColor = System.Drawing.Color.Red
                            btnGS4.Tag = i
                        Else
                            btnGS4.BackColor = System.Drawing.Color.LimeGreen
                            btnGS4.Tag = i + 100
                        End If
                        lblG4PV.Tag = i
                        lblG4SP.Tag = i
                        lblG4OU.Tag = i
                        ShowTMFCRow(btnGS4, True)
                End Select
                ' Only the first four TMFC loops are shown.
                If locVal37 = 4 Then Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Same scheme as FillTMFCs for up to two VS_Pump loops: Tag is the loop index, plus 100 when
    ''' the loop is not in Cycle mode. The whole group is hidden when no such loop exists.
    ''' </summary>
    Private Sub FillVSPumps()
        Dim i As Integer
        Dim locVal37 As Integer

        If objController(mUnit) Is Nothing Then Exit Sub

        locVal37 = 0

        ' Both rows start hidden and reappear only when a loop is assigned to them.
        ShowVSPRow(btnVSP1, False)
        ShowVSPRow(btnVSP2, False)

        For i = 0 To 31
            If goLoops(mUnit, i).LoopType = B310CTRL.clsB310Loop.LpType.VS_Pump Then
                locVal37 = locVal37 + 1
                Select Case locVal37
                    Case 1
                        btnVSP1.Text = goLoops(mUnit, i).LpName
                        If goLoops(mUnit, i).ControlMode = B310CTRL.clsB310Loop.ContMode.Cycle Then
                            btnVSP1.BackColor = System.Drawing.Color.Red
                            btnVSP1.Tag = i
                        Else
                            btnVSP1.BackColor = System.Drawing.Color.LimeGreen
                            btnVSP1.Tag = i + 100
                        End If
                        lblVSSP1.Tag = i
                        lblVSOU1.Tag = i
                        ShowVSPRow(btnVSP1, True)
                    Case 2
                        btnVSP2.Text = goLoops(mUnit, i).LpName
                        If goLoops(mUnit, i).ControlMode = B310CTRL.clsB310Loop.ContMode.Cycle Then
                            btnVSP2.BackColor = System.Drawing.Color.Red
                            btnVSP2.Tag = i
                        Else
                            btnVSP2.BackColor = System.Drawing.Color.LimeGreen
                            btnVSP2.Tag = i + 100
                        End If
                        lblVSSP2.Tag = i
                        lblVSOU2.Tag = i
                        ShowVSPRow(btnVSP2, True)
                End Select
                If locVal37 = 2 Then Exit For
            End If
        Next i
        ' Hides the group only when no VS pump loop was found at all.
        If locVal37 = 0 Then grpVSPumps.Visible = False

    End Sub

    ''' <summary>
    ''' Both P1 buttons share ProcessButtonClick, which tells On from Off by the button's Text.
    ''' </summary>
    Private Sub btnP1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP1Off.Click

        ProcessButtonClick(sender)

    End Sub

	Private Sub btnP1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP1On.Click

        ProcessButtonClick(sender)

	End Sub

	''' <summary>
	''' Refreshes all displayed outputs on each tick.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' TimerFlag stops a tick from starting while the previous refresh is still running.
        If TimerFlag Then Exit Sub

        TimerFlag = True
        UpdateFSPumps()
        UpdateControlOutputs()
        UpdateTMFCs()
        UpdateVSPumps()
        TimerFlag = False

	End Sub

	''' <summary>
	''' For each FS pump row whose output label has a Tag above 0, reads the output percent from the
	''' hardware module and shows a rescaled value. A Tag of 0 counts as unassigned. A missing
	''' module ends the whole refresh for this tick, so the later rows are skipped.
	''' </summary>
	Private Sub UpdateFSPumps()
		Dim tmpModule As B310CTRL.clsB310HdwModule
		Dim loc_DeviceNum As Integer
		Dim loc_ModuleNum As Integer
        Dim locVal30 As Single
        Dim locController As B310CTRL.clsB310Controller

        locController = objController(mUnit)
        If locController Is Nothing Then Exit Sub

        If lblFSP1Out.Tag > 0 Then
            loc_ModuleNum = lblFSP1Out.Tag \ 256
            loc_DeviceNum = lblFSP1Out.Tag Mod 256
            tmpModule = locController.HdwModules(loc_ModuleNum)
            If tmpModule Is Nothing Then Exit Sub
            locVal30 = tmpModule.GetSPWMOutPct(loc_DeviceNum)
            ' Rescaling for display: values up to 5 are doubled and larger values get 5 added. For
            ' example, 3 shows as 6.0 and 40 shows as 45.0.
            If locVal30 <= 5 Then
                locVal30 = locVal30 * 2
            Else
                locVal30 = locVal30 + 5
            End If
            ' The cap keeps high readings from passing 100. For example, 97 + 5 = 102 is shown as
            ' 100.0.
            If locVal30 > 100 Then locVal30 = 100
            lblFSP1Out.Text = Format(locVal30, "##0.0")
        End If
        If lblFSP2Out.Tag > 0 Then
            loc_ModuleNum = lblFSP2Out.Tag \ 256
            loc_DeviceNum = lblFSP2Out.Tag Mod 256
            tmpModule = locController.HdwModules(loc_ModuleNum)
            If tmpModule Is Nothing Then Exit Sub
            locVal30 = tmpModule.GetSPWMOutPct(loc_DeviceNum)
            If locVal30 <= 5 Then
                locVal30 = locVal30 * 2
            Else
                locVal30 = locVal30 + 5
            End If
            If locVal30 > 100 Then locVal30 = 100
            lblFSP2Out.Text = Format(locVal30, "##0.0")
        End If
        If lblFSP3Out.Tag > 0 Then
            loc_ModuleNum = lblFSP3Out.Tag \ 256
            loc_DeviceNum = lblFSP3Out.Tag Mod 256
            tmpModule = locController.HdwModules(loc_ModuleNum)
            If tmpModule Is Nothing Then Exit Sub
            locVal30 = tmpModule.GetSPWMOutPct(loc_DeviceNum)
            If locVal30 <= 5 Then
                locVal30 = locVal30 * 2
            Else
                locVal30 = locVal30 + 5
            End If
            If locVal30 > 100 Then locVal30 = 100
            lblFSP3Out.Text = Format(locVal30, "##0.0")
        End If

    End Sub

    ''' <summary>
    ''' Shows the raw heat and cool output percents from the addresses set by FillBF115Outs. Unlike
    ''' the FS pumps, these values are not rescaled. A missing heat module also skips the cool row.
    ''' </summary>
    Private Sub UpdateControlOutputs()
        Dim tmpModule As B310CTRL.clsB310HdwModule
        Dim loc_DeviceNum As Integer
        Dim loc_ModuleNum As Integer
        Dim locVal30 As Single
        Dim locController As B310CTRL.clsB310Controller

        locController = objController(mUnit)
        If locController Is Nothing Then Exit Sub
        If lblHeatOut.Tag > 0 Then
            loc_ModuleNum = lblHeatOut.Tag \ 256
            loc_DeviceNum = lblHeatOut.Tag Mod 256
            tmpModule = locController.HdwModules(loc_ModuleNum)
            If tmpModule Is Nothing Then Exit Sub
            locVal30 = tmpModule.GetSPWMOutPct(loc_DeviceNum)
            lblHeatOut.Text = Format(locVal30, "##0.0")
        End If
        If lblCoolOut.Tag > 0 Then
            loc_ModuleNum = lblCoolOut.Tag \ 256
            loc_DeviceNum = lblCoolOut.Tag Mod 256
            tmpModule = locController.HdwModules(loc_ModuleNum)
            If tmpModule Is Nothing Then Exit Sub
            locVal30 = tmpModule.GetSPWMOutPct(loc_DeviceNum)
            lblCoolOut.Text = Format(locVal30, "##0.0")
        End If

    End Sub

End Class
