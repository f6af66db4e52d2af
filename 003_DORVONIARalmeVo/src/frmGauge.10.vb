Imports B310CTRL

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Clicking Panel3 shows a message box listing this loop's settings and live values, plus the
    ''' controller's gas mix period.
    ''' </summary>
    Private Sub Panel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel3.Click
        Dim i As Integer
        Try

            ' The loop and controller are this gauge's: unit m_UnitNumber, loop m_LoopNumber.
            i = m_LoopNumber
            ' CStr is applied to each property so the whole report is one string; if any read or
            ' conversion throws, the Catch below reports it instead of the dump.
            MsgBox(goLoops(m_UnitNumber, i).LpName & vbCrLf & _
                    "LPNumber = " & CStr(goLoops(m_UnitNumber, i).LpNumber) & vbCrLf & _
                    "Active = " & CStr(goLoops(m_UnitNumber, i).Active) & vbCrLf & _
                    "PV = " & CStr(goLoops(m_UnitNumber, i).CurrValue) & vbCrLf & _
                    "Setpthilim   = " & CStr(goLoops(m_UnitNumber, i).SPHighLimit) & vbCrLf & _
                    "Setptlowlim  = " & CStr(goLoops(m_UnitNumber, i).SPLowLimit) & vbCrLf & _
                    "Setpt  = " & CStr(goLoops(m_UnitNumber, i).SetPoint) & vbCrLf & _
                    "P Gain = " & CStr(goLoops(m_UnitNumber, i).PGain) & vbCrLf & _
                    "I Gain = " & CStr(goLoops(m_UnitNumber, i).IGain) & vbCrLf & _
                    "D Gain = " & CStr(goLoops(m_UnitNumber, i).DGain) & vbCrLf & _
                    "InputDevice = " & CStr(goLoops(m_UnitNumber, i).InputDevice) & vbCrLf & _
                    "InputModule = " & CStr(goLoops(m_UnitNumber, i).InputModule) & vbCrLf & _
                    "InputType = " & CStr(goLoops(m_UnitNumber, i).InputType) & vbCrLf & _
                    "mAmp0To20 = " & CStr(goLoops(m_UnitNumber, i).mAmp0To20) & vbCrLf & _
                    "LoopType = " & CStr(goLoops(m_UnitNumber, i).LoopType) & vbCrLf & _
                    "Norm Const = " & CStr(goLoops(m_UnitNumber, i).NormConst) & vbCrLf & _
                    "PWM Period = " & CStr(goLoops(m_UnitNumber, i).PWMPeriod) & vbCrLf & _
                    "InputOffset = " & CStr(goLoops(m_UnitNumber, i).InputOffset) & vbCrLf & _
                    "OutputDeviceA = " & CStr(goLoops(m_UnitNumber, i).OutputADevice) & vbCrLf & _
                    "OutputDeviceb = " & CStr(goLoops(m_UnitNumber, i).OutputBDevice) & vbCrLf & _
                    "OutputModuleA = " & CStr(goLoops(m_UnitNumber, i).OutputModuleA) & vbCrLf & _
                    "OutputModuleB = " & CStr(goLoops(m_UnitNumber, i).OutputModuleB) & vbCrLf & _
                    "OutputType = " & CStr(goLoops(m_UnitNumber, i).OutputTypeA) & vbCrLf & _
                    "OutputAction = " & CStr(goLoops(m_UnitNumber, i).OutputAction) & vbCrLf & _
                    "Control Mode = " & CStr(goLoops(m_UnitNumber, i).ControlMode) & vbCrLf & _
                    "CalGain    = " & CStr(goLoops(m_UnitNumber, i).CalSpanGain) & vbCrLf & _
                    "ZeroStd    = " & CStr(goLoops(m_UnitNumber, i).ZeroStandard) & vbCrLf & _
                    "Sensitivity= " & CStr(goLoops(m_UnitNumber, i).Sensitivity) & vbCrLf & _
                    "Raw Input  = " & CStr(goLoops(m_UnitNumber, i).RawInput) & vbCrLf & _
                    vbCrLf & "Gas Mix Period" & CStr(objController(m_UnitNumber).GasMixPeriod)
                    )

        Catch ex As Exception
            ' Every handler in this form reports an exception the same way: a critical message box
            ' with message and stack trace, then a log entry when EvLogger exists.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-Test")
            ' EvLogger may be Nothing, so logging is skipped rather than raising a second
            ' exception inside the Catch.
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try


    End Sub

    Private Sub txtSetpoint_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint.TextChanged

    End Sub

    Private Sub Panel4_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint

    End Sub

    ''' <summary>
    ''' Restores factory tuning by one of four routes chosen by loop type: reopen the add-loop
    ''' dialog, apply fixed TMFC gains, apply fixed TMFCTEMP gains, or read per-loop values through
    ''' GetFSValue.
    ''' </summary>
    Private Sub cmdFactory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFactory.Click
        'this is used to restore the DGain, Pgain, Igain etc. back to its factory setting.  Only on user's request is this button visible.
        Dim strGain As String

        ' Temperature, pH, DO and RPM loops are not given fixed gains here. They are rebuilt
        ' through frmAddLoop for this unit and loop instead.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_TEMP Or _
            goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_PH Or _
            goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_DO Or _
            goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_AGIT Then
            ' Unit and LoopNum must be set before ShowDialog so the dialog works on this loop.
            Dim NewLoop As New frmAddLoop
            NewLoop.Visible = False 'note after this, the loop form show's itself (tricky)
            NewLoop.Unit = m_UnitNumber
            NewLoop.LoopNum = m_LoopNumber

            ' The main window switches to the USRSC display while the modal dialog is open, and is
            ' switched back to GAUGE below.
            MainForm.ChangeScreenDisp(RM.Rs("USRSC"))


            ' ShowDialog blocks until frmAddLoop closes, so the checks that follow see the loop as
            ' the dialog left it.
            NewLoop.ShowDialog()
            NewLoop.Dispose()

            ' The gauge is redrawn only when the loop still has a type and is not RPMCtrl.
            ' Otherwise the display stays as the dialog left it.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LT_NONE And _
                goLoops(m_UnitNumber, m_LoopNumber).LoopType <> clsB310Loop.LpType.LT_AGIT Then
                MainForm.ChangeScreenDisp(RM.Rs("GAUGE"))
                ShowCtlButtons(goLoops(m_UnitNumber, m_LoopNumber).LoopType)
                ShowAddDelButton()
                ShowPWM()
                ShowLimits()
                ShowGains()
            End If

            'the reason why we can't set the PID values to factory like a Pgain to 1.25 is cause they are going to different units.  For now the unit is 100.  But in the future
            'this may not be the case.   If units are the same for all loops.  Then just set to factory values.

        ElseIf goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_TMFC Then 'TMFC
            ' The TMFC gain pair depends on the unit's TMFCRange, and the test is strict. A range
            ' of 20 gives P 2.5 and I 8, while a range of exactly 15 gives P 8 and I 25.
            If UnitIni(m_UnitNumber).TMFCRange > 15 Then
                ChangePGain(m_UnitNumber, m_LoopNumber, 2.5)
                ChangeIGain(m_UnitNumber, m_LoopNumber, 8)
            Else
                ChangePGain(m_UnitNumber, m_LoopNumber, 8)
                ChangeIGain(m_UnitNumber, m_LoopNumber, 25)
            End If
            ' D gain 0, NormConst 100 and deadband 0 are shared by both TMFC ranges. FillGains
            ' then reloads the displayed gains from the loop.
            ChangeDGain(m_UnitNumber, m_LoopNumber, 0)
            ChangeNormConst(m_UnitNumber, m_LoopNumber, 100)
            ChangeDeadBand(m_UnitNumber, m_LoopNumber, 0)
            FillGains()
        ElseIf goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.TMFCTEMP Then 'TMFC
            ' TMFCTEMP loops always get P 1.25, I 15, D 0, NormConst 100 and deadband 0, with no
            ' dependence on range.
            ChangePGain(m_UnitNumber, m_LoopNumber, 1.25)
            ChangeIGain(m_UnitNumber, m_LoopNumber, 15)
            ChangeDGain(m_UnitNumber, m_LoopNumber, 0)
            ChangeNormConst(m_UnitNumber, m_LoopNumber, 100)
            ChangeDeadBand(m_UnitNumber, m_LoopNumber, 0)
            FillGains()
        Else
            ' Each stored value is fetched as a string and used only if IsNumeric accepts it.
            ' Otherwise a fallback is written: 0 for the gains and deadband, 100 for NormConst.
            strGain = GetFSValue(m_UnitNumber, m_LoopNumber, "PGain")
            If IsNumeric(strGain) Then
                ChangePGain(m_UnitNumber, m_LoopNumber, strGain)
            Else
                ChangePGain(m_UnitNumber, m_LoopNumber, 0)
            End If

            strGain = GetFSValue(m_UnitNumber, m_LoopNumber, "DGain")
            If IsNumeric(strGain) Then
                ChangeDGain(m_UnitNumber, m_LoopNumber, strGain)
            Else
                ChangeDGain(m_UnitNumber, m_LoopNumber, 0)
            End If

            strGain = GetFSValue(m_UnitNumber, m_LoopNumber, "IGain")
            If IsNumeric(strGain) Then
                ChangeIGain(m_UnitNumber, m_LoopNumber, strGain)
            Else
                ChangeIGain(m_UnitNumber, m_LoopNumber, 0)
            End If

            strGain = GetFSValue(m_UnitNumber, m_LoopNumber, "NormConst")
            If IsNumeric(strGain) Then
                ChangeNormConst(m_UnitNumber, m_LoopNumber, strGain)
            Else
                ChangeNormConst(m_UnitNumber, m_LoopNumber, 100)
            End If

            strGain = GetFSValue(m_UnitNumber, m_LoopNumber, "Deadband")
            If IsNumeric(strGain) Then
                ChangeDeadBand(m_UnitNumber, m_LoopNumber, strGain)
            Else
                ChangeDeadBand(m_UnitNumber, m_LoopNumber, 0)
            End If
            FillGains()
        End If

    End Sub

    ''' <summary>
    ''' Closes this gauge and sends the main window to screen 0. The NewUnit argument is not read.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        Me.Close()
        'go to the master screen
        MainForm.ChangeScreen(0)
    End Sub

    Private Sub txtSetLow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetLow.TextChanged

    End Sub

    Private Sub txtPWM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM.TextChanged

    End Sub

    ''' <summary>
    ''' Asks for confirmation by loop name before removal; answering No leaves everything unchanged.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        'the below is to remove a loop from the controller.
        Dim Ans As MsgBoxResult
        Ans = MsgBox("Are you sure you want to remove the " & goLoops(m_UnitNumber, m_LoopNumber).LpName & " loop?", vbYesNo, "Remove Loop")
        If Ans = MsgBoxResult.Yes Then
            ' The form is hidden rather than closed after RemoveLoop, so this instance and its
            ' unit and loop fields stay alive.
            RemoveLoop(m_UnitNumber, m_LoopNumber, True)
            Me.Hide()
            'hide the gauge
        End If
    End Sub

    ''' <summary>
    ''' Resets this loop's pump total by passing 0 as the new value.
    ''' </summary>
    Private Sub cmdRstTotal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRstTotal.Click
        ChangePumpTotalTo0(m_UnitNumber, m_LoopNumber, 0)

    End Sub

    ''' <summary>
    ''' Opens the numeric entry dialog for the gas-mix total flow, with limits derived from the
    ''' unit's TMFC range. Any value that reaches txtMixFlow is applied by txtMixFlow_TextChanged,
    ''' not here.
    ''' </summary>
    Private Sub txtMixFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMixFlow.Click
        Dim F, l, t As Single
        Dim FS As New frmInNumber
        Dim t1 As String = ""
        Try
            FS.Visible = False 'note after this, the FS form show's itself (tricky)

            ' The dialog is bound to txtMixFlow and labelled with lblMixFlow's current text, and
            ' it is preloaded with the current flow.
            FS.SetMasterCtl(txtMixFlow)
            FS.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            t1 = lblMixFlow.Text
            FS.SetExistingValue(t1, txtMixFlow.Text)
            ' l is the full TMFC range and t is a bracket value. For example, a range of 20 gives
            ' t 0.1 and l 20, while a range of 0.4 gives t 0.01 and l 0.4.
            F = UnitIni(m_UnitNumber).TMFCRange
            l = F 'changed from 50% to 100% because could not turn on TMFC
            ' The brackets are tested in rising order with inclusive bounds: up to 0.5, up to 1,
            ' up to 25, then above 25. A range of exactly 1 therefore gives 0.02.
            If F <= 0.5 Then
                t = 0.01
            ElseIf F <= 1 Then
                t = 0.02
            ElseIf F <= 25 Then
                t = 0.1
            Else
                t = 0.5
            End If
            ' t is passed as the first argument and l as the second, and both are set before
            ' ShowDialog.
            FS.SetLimits(t, l)
            FS.ShowDialog()
            FS.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-TextPWMClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Applies every numeric text change as the new mix total flow. Non-numeric text, such as an
    ''' empty box mid-edit, is ignored.
    ''' </summary>
    Private Sub txtMixFlow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMixFlow.TextChanged
        Dim FlowValue As Single
        If IsNumeric(txtMixFlow.Text) Then
            FlowValue = CSng(txtMixFlow.Text)
            ' Values below 0.01 are raised to 0.01, so typing 0 or a negative number sets the flow
            ' to 0.01.
            If FlowValue < 0.01 Then FlowValue = 0.01
            ' Writes happen only when the value differs from UnitIni's MixFlow, so repeated
            ' identical text causes no controller or file writes.
            If FlowValue <> UnitIni(m_UnitNumber).MixFlow Then
                objController(m_UnitNumber).MixTotalFlow = FlowValue
                UnitIni(m_UnitNumber).MixFlow = FlowValue
                ' The update order is controller first, then the in-memory UnitIni, then the saved
                ' control setting. This keeps all three at the same value.
                SaveControlIniValue(m_UnitNumber, "MixFlow", CStr(FlowValue))
            End If
        End If


    End Sub

    Private Sub cmdConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfiguration.Click

    End Sub

    ''' <summary>
    ''' Opens the alarm settings of this gauge's loop, as the alarm summary does for a row.
    ''' </summary>
    Private Sub cmdAlarmSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAlarmSettings.Click
        Dim frmAlm As New Frmalarm
        frmAlm.MdiParent = MainForm
        frmAlm.Visible = False
        frmAlm.UnitNumber = m_UnitNumber
        frmAlm.LoopNumber = m_LoopNumber
        frmAlm.PreviousScreenLabel = RM.Rs("GAUGE")
        frmAlm.Show()
        CurrentForm = frmAlm
        MainForm.ChangeScreenDisp(RM.Rs("ALMS"))
    End Sub

    ''' <summary>
    ''' Overrides the four gas-mix output channels from the check boxes. Channel 3 is Air, 1 is N2,
    ''' 2 is O2 and 0 is CO2.
    ''' </summary>
    Private Sub OverrideGasLps()
        Dim objMgr As clsB310HdwModule
        ' objMgr is assigned only when this unit has a controller. Its gas-mix module is the
        ' one overridden.
        If objController(m_UnitNumber) IsNot Nothing Then
            objMgr = objController(m_UnitNumber).HdwModules(3)    'gas solenoid module, the gas loops' OutputModuleA
        End If

        ' With every box unchecked, the overrides on channels 0 to 3 are released instead of being
        ' set. The method then returns.
        If chkAir.Checked = False And chkO2.Checked = False And chkN2.Checked = False And chkCO2.Checked = False Then
            'release the override
            If objMgr IsNot Nothing Then
                Dim Index As Integer
                For Index = 0 To 3
                    objMgr.ReleaseSPWM(Index)
                Next
            End If
            Exit Sub
        End If
        ' Without a gas-mix module nothing is overridden.
        If objMgr Is Nothing Then Exit Sub

        ' Every channel receives an override, not only the checked ones. A checked gas gets 2000
        ' as the third argument and an unchecked one gets 0, with 2000 always as the second.
        If chkAir.Checked Then
            objMgr.OverrideSPWM(3, 2000, 2000)
        Else
            objMgr.OverrideSPWM(3, 2000, 0)
        End If
        If chkN2.Checked Then
            objMgr.OverrideSPWM(1, 2000, 2000)
        Else
            objMgr.OverrideSPWM(1, 2000, 0)
        End If
        If chkO2.Checked Then
            objMgr.OverrideSPWM(2, 2000, 2000)
        Else
            objMgr.OverrideSPWM(2, 2000, 0)
        End If
        If chkCO2.Checked Then
            objMgr.OverrideSPWM(0, 2000, 2000)
        Else
            objMgr.OverrideSPWM(0, 2000, 0)
        End If
    End Sub

    ''' <summary>
    ''' On a GasMix loop, Air is made the only selected gas and GasMixMode 1 is set and saved. On
    ''' any other loop, the first loop whose mix gas code is 3 is switched between ctGasArThresh and
    ''' ctOff.
    ''' </summary>
    Private Sub chkAir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAir.Click
        'if the gas mix mode changes or it is in the on mode, look for an existing loop.  If found, only allow one LPAir there
        Dim GasLoop As Integer = -1
        Dim i As Integer
        ' The other three gas boxes are cleared first, so on a GasMix loop the four boxes act like
        ' option buttons.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_GAS Then
            chkO2.Checked = False
            chkN2.Checked = False
            chkCO2.Checked = False
            ' In Fermentation mode the handler stops after clearing the other boxes. The clicked
            ' box keeps the state the click gave it, and GasMixMode is left as it was.
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then
                Exit Sub
            End If
            ' Forcing Checked back to True means clicking an already selected gas cannot deselect
            ' it.
            chkAir.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 1
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "1")
            ShowCtlButtons(clsB310Loop.LpType.LT_GAS)
            SetGasMixMode()
            Exit Sub
        End If
        ' Loop indexes 0 to 31 are scanned, and only the first loop with the matching gas code is
        ' changed.
        For i = 0 To 31
            If GetMixLoopGas(m_UnitNumber, i) = 3 Then
                GasLoop = i
                Exit For
            End If
        Next
        If GasLoop < 0 Then Exit Sub     'no Air loop found
        'turn off the existing loop
        If chkAir.Checked Then
            ' Checking the box puts the gas loop in ctGasArThresh. If that loop is the one on this
            ' gauge, Manual is highlighted in LimeGreen and Off and Auto get the stored colours.
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctGasArThresh)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = clrCmdBack
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = Color.LimeGreen
                cmdManual.ForeColor = clrCmdFore
            End If
        Else
            ' Unchecking turns the gas loop off. If it is this gauge's loop, Off is shown in red.
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctOff)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = Color.Red
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = clrCmdBack
                cmdManual.ForeColor = clrCmdFore
            End If
        End If
        SetTMFCMixMode()
    End Sub

    ''' <summary>
    ''' Same flow as chkAir_Click for CO2, with GasMixMode 5, which is also saved to the control
    ''' settings, and gas code 0 for the loop search.
    ''' </summary>
    Private Sub chkCO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCO2.Click
        'if the gas mix mode changes or it is in the on mode, look for an existing loop.  If found, only allow one LPAir there
        Dim GasLoop As Integer = -1
        Dim i As Integer
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_GAS Then
            chkAir.Checked = False
            chkO2.Checked = False
            chkN2.Checked = False
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then
                Exit Sub
            End If
            chkCO2.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 5
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "5")
            ShowCtlButtons(clsB310Loop.LpType.LT_GAS)
            SetGasMixMode()
            Exit Sub
        End If


        ' The first loop whose mix gas code is 0 is treated as the CO2 loop.
        For i = 0 To 31
            If GetMixLoopGas(m_UnitNumber, i) = 0 Then
                GasLoop = i
                Exit For
            End If
        Next
        If GasLoop < 0 Then Exit Sub     'no CO2 loop found
        'turn off the existing loop
        If chkCO2.Checked Then
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctGasArThresh)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = clrCmdBack
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = Color.LimeGreen
                cmdManual.ForeColor = clrCmdFore
            End If
        Else
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctOff)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = Color.Red
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = clrCmdBack
                cmdManual.ForeColor = clrCmdFore
            End If
        End If
        SetTMFCMixMode()
    End Sub

    ''' <summary>
    ''' Same flow as chkAir_Click for N2, with GasMixMode 4, which is saved, and gas code 1. Here
    ''' SetTMFCMixMode is called only in the unchecked branch.
    ''' </summary>
    Private Sub chkN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkN2.Click
        'if the gas mix mode changes or it is in the on mode, look for an existing loop.  If found, only allow one LPAir there
        Dim GasLoop As Integer = -1
        Dim i As Integer
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_GAS Then
            chkAir.Checked = False
            chkO2.Checked = False
            chkCO2.Checked = False
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then
                Exit Sub
            End If
            chkN2.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 4
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "4")
            ShowCtlButtons(clsB310Loop.LpType.LT_GAS)
            SetGasMixMode()
            Exit Sub
        End If

        ' The first loop whose mix gas code is 1 is treated as the N2 loop.
        For i = 0 To 31
            If GetMixLoopGas(m_UnitNumber, i) = 1 Then
                GasLoop = i
                Exit For
            End If
        Next
        If GasLoop < 0 Then Exit Sub     'no N2 loop found
        'turn off the existing loop
        If chkN2.Checked Then
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctGasArThresh)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = clrCmdBack
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = Color.LimeGreen
                cmdManual.ForeColor = clrCmdFore
            End If
        Else
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctOff)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = Color.Red
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = clrCmdBack
                cmdManual.ForeColor = clrCmdFore
            End If
            SetTMFCMixMode()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as chkAir_Click for O2, with GasMixMode 3, which is saved, and gas code 2 for the
    ''' loop search.
    ''' </summary>
    Private Sub chkO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkO2.Click
        'if the gas mix mode changes or it is in the on mode, look for an existing loop.  If found, only allow one LPAir there
        Dim GasLoop As Integer = -1
        Dim i As Integer
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_GAS Then
            chkAir.Checked = False
            chkN2.Checked = False
            chkCO2.Checked = False
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then
                Exit Sub
            End If
            chkO2.Checked = True
            ' The mode is stored in UnitIni and saved before SetGasMixMode runs, so SetGasMixMode
            ' runs after both are updated.
            UnitIni(m_UnitNumber).GasMixMode = 3
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "3")
            ShowCtlButtons(clsB310Loop.LpType.LT_GAS)
            SetGasMixMode()
            Exit Sub
        End If
        ' The first loop whose mix gas code is 2 is treated as the O2 loop.
        For i = 0 To 31
            If GetMixLoopGas(m_UnitNumber, i) = 2 Then
                GasLoop = i
                Exit For
            End If
        Next
        If GasLoop < 0 Then Exit Sub     'no O2 loop found
        'turn off the existing loop
        If chkO2.Checked Then
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctGasArThresh)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = clrCmdBack
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = Color.LimeGreen
                cmdManual.ForeColor = clrCmdFore
            End If
        Else
            ChangeControlMode(m_UnitNumber, GasLoop, clsB310Loop.ControlType.ctOff)
            If GasLoop = m_LoopNumber Then
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = Color.Red
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdManual.BackColor = clrCmdBack
                cmdManual.ForeColor = clrCmdFore
            End If
        End If
        SetTMFCMixMode()
    End Sub

    Private Sub SetTMFCMixMode()
    End Sub

    Private Sub txtFBand_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFBand.TextChanged

    End Sub

    ''' <summary>
    ''' Opens the numeric entry dialog for the filter band and applies the result once the modal
    ''' dialog closes.
    ''' </summary>
    Private Sub txtFBand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFBand.Click
        Try
            Dim FS As frmInNumber
            Dim t1 As String = ""
            FS = New frmInNumber
            FS.Visible = False 'note after this, the FS form show's itself (tricky)

            FS.SetMasterCtl(txtFBand)
            FS.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            t1 = "Filter Band"
            ' The dialog is labelled "Filter Band" and preloaded with the current text. No limits
            ' are set, unlike the mix flow entry.
            FS.SetExistingValue(t1, txtFBand.Text)
            FS.ShowDialog()
            FS.Dispose()
            ' The text box is read after ShowDialog returns. A non-numeric result, such as an
            ' empty box, changes nothing on the loop.
            If IsNumeric(txtFBand.Text) Then
                ChangeFilterBand(m_UnitNumber, m_LoopNumber, CSng(txtFBand.Text))
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-txtFB_Click")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

End Class
