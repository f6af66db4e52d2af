' Event handlers for a form that shows and edits one control loop, chosen by m_UnitNumber and
' m_LoopNumber, through the shared tables goLoops, UnitIni and objController. Click handlers on
' value boxes open the modal frmInNumber dialog, which is given the box, the unit and loop, and
' the current text. The value that comes back is then applied either by the box's TextChanged
' handler (mix flow) or right after ShowDialog returns (filter band). The factory button rewrites
' the loop's PID gains by loop type. The gas check boxes either pick a single gas-mix mode for OTR
' loops or switch a gas's mix loop between Auto and Off.
Option Strict Off
Option Explicit On

Imports System.Management
Imports B310CTRL
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsB310Unit
Partial Friend Class frmGauge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a read-only dump of the current loop's settings and live values, plus the unit's gas
    ''' mix period, in one message box. Nothing is written back. An exception raised while reading
    ''' any of these, such as an index out of range on goLoops or objController, is reported by the
    ''' Catch block below.
    ''' </summary>
    Private Sub Panel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel3.Click
        Dim strLoopName As String
        Dim intLoopNumber As Integer
        Try
            ' The loop number is copied once. Every property read below indexes goLoops again with
            ' the same unit and loop pair.
            intLoopNumber = m_LoopNumber
            strLoopName = goLoops(m_UnitNumber, intLoopNumber).LpName
            MsgBox(strLoopName _
                & vbCrLf & "LPNumber = " & goLoops(m_UnitNumber, intLoopNumber).LpNumber _
                & vbCrLf & "Active = " & goLoops(m_UnitNumber, intLoopNumber).Active _
                & vbCrLf & "PV = " & goLoops(m_UnitNumber, intLoopNumber).CurrValue _
                & vbCrLf & "Setpthilim   = " & goLoops(m_UnitNumber, intLoopNumber).SPHighLimit _
                & vbCrLf & "Setptlowlim  = " & goLoops(m_UnitNumber, intLoopNumber).SPLowLimit _
                & vbCrLf & "Setpt  = " & goLoops(m_UnitNumber, intLoopNumber).SetPoint _
                & vbCrLf & "P Gain = " & goLoops(m_UnitNumber, intLoopNumber).PGain _
                & vbCrLf & "I Gain = " & goLoops(m_UnitNumber, intLoopNumber).IGain _
                & vbCrLf & "D Gain = " & goLoops(m_UnitNumber, intLoopNumber).DGain _
                & vbCrLf & "InputDevice = " & goLoops(m_UnitNumber, intLoopNumber).InputDevice _
                & vbCrLf & "InputModule = " & goLoops(m_UnitNumber, intLoopNumber).InputModule _
                & vbCrLf & "InputType = " & goLoops(m_UnitNumber, intLoopNumber).InputType _
                & vbCrLf & "mAmp0To20 = " & goLoops(m_UnitNumber, intLoopNumber).mAmp0To20 _
                & vbCrLf & "LoopType = " & goLoops(m_UnitNumber, intLoopNumber).LoopType _
                & vbCrLf & "Norm Const = " & goLoops(m_UnitNumber, intLoopNumber).NormConst _
                & vbCrLf & "PWM Period = " & goLoops(m_UnitNumber, intLoopNumber).PWMPeriod _
                & vbCrLf & "InputOffset = " & goLoops(m_UnitNumber, intLoopNumber).InputOffset _
                & vbCrLf & "OutputDeviceA = " & goLoops(m_UnitNumber, intLoopNumber).OutputADevice _
                & vbCrLf & "OutputDeviceb = " & goLoops(m_UnitNumber, intLoopNumber).OutputBDevice _
                & vbCrLf & "OutputModuleA = " & goLoops(m_UnitNumber, intLoopNumber).OutputModuleA _
                & vbCrLf & "OutputModuleB = " & goLoops(m_UnitNumber, intLoopNumber).OutputModuleB _
                & vbCrLf & "OutputType = " & goLoops(m_UnitNumber, intLoopNumber).OutputTypeA _
                & vbCrLf & "OutputAction = " & goLoops(m_UnitNumber, intLoopNumber).OutputAction _
                & vbCrLf & "Control Mode = " & goLoops(m_UnitNumber, intLoopNumber).ControlMode _
                & vbCrLf & "CalGain    = " & goLoops(m_UnitNumber, intLoopNumber).CalSpanGain _
                & vbCrLf & "ZeroStd    = " & goLoops(m_UnitNumber, intLoopNumber).ZeroStandard _
                & vbCrLf & "Sensitivity= " & goLoops(m_UnitNumber, intLoopNumber).Sensitivity _
                & vbCrLf & "Raw Input  = " & goLoops(m_UnitNumber, intLoopNumber).RawInput _
                & vbCrLf & vbCrLf & "Gas Mix Period" & objController(m_UnitNumber).GasMixPeriod)

        Catch exc As Exception
            ' Shared error pattern: show the message and stack trace, then log only if
            ' Globals.EvLogger exists, so a missing logger does not throw a second exception
            ' inside the handler.
            MsgBox(exc.Message & vbCrLf & vbCrLf & exc.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-Test")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Event_File, exc.Message & exc.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Empty handler: edits to the setpoint box do nothing here.
    ''' </summary>
    Private Sub txtSetpoint_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint.TextChanged

    End Sub

    Private Sub Panel4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint

    End Sub

    ''' <summary>
    ''' Restores default tuning for the current loop. Pressure, mixed-gas feedback, proportional and
    ''' air-jacket temperature loops are left untouched. pH millivolt and linear temperature loops
    ''' get fixed values. Every other type reads its values from the factory settings through
    ''' GetFSValue.
    ''' </summary>
    Private Sub cmdFactory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFactory.Click
        Dim strVal As String
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Pressure Then Return
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Mixed_Gas_Feedback Then Return
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Proportional Then Return
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Temp_AirJacket Then Return

        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.pH_Millivolts Then
            ' The test is strictly greater than 15. A TMFC range of 20 gives P 2.5 and I 8, while
            ' a range of exactly 15 gives P 8 and I 25.
            If UnitIni(m_UnitNumber).TMFCRange > 15 Then
                ChangePGain(m_UnitNumber, m_LoopNumber, 2.5)
                ChangeIGain(m_UnitNumber, m_LoopNumber, 8)
            Else
                ChangePGain(m_UnitNumber, m_LoopNumber, 8)
                ChangeIGain(m_UnitNumber, m_LoopNumber, 25)
            End If
            ' Both fixed-value branches zero the D gain and deadband and set the normalising
            ' constant to 100.
            ChangeDGain(m_UnitNumber, m_LoopNumber, 0)
            ChangeNormConst(m_UnitNumber, m_LoopNumber, 100)
            ChangeDeadBand(m_UnitNumber, m_LoopNumber, 0)

            ' FillGains runs once, after all five values have been changed.
            FillGains()
        ElseIf goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Temperature_Linear Then
            ChangePGain(m_UnitNumber, m_LoopNumber, 1.25)
            ChangeIGain(m_UnitNumber, m_LoopNumber, 15)
            ChangeDGain(m_UnitNumber, m_LoopNumber, 0)
            ChangeNormConst(m_UnitNumber, m_LoopNumber, 100)
            ChangeDeadBand(m_UnitNumber, m_LoopNumber, 0)

            FillGains()

        Else
            ' Each factory value is looked up by key. A result that IsNumeric rejects, such as
            ' "abc" or an empty string, falls back to 0 for the gains and the deadband.
            strVal = GetFSValue(m_UnitNumber, m_LoopNumber, "PGain")
            If IsNumeric(strVal) Then
                ChangePGain(m_UnitNumber, m_LoopNumber, CDbl(strVal))
            Else
                ChangePGain(m_UnitNumber, m_LoopNumber, 0)
            End If

            strVal = GetFSValue(m_UnitNumber, m_LoopNumber, "DGain")
            If IsNumeric(strVal) Then
                ChangeDGain(m_UnitNumber, m_LoopNumber, CDbl(strVal))
            Else
                ChangeDGain(m_UnitNumber, m_LoopNumber, 0)
            End If

            strVal = GetFSValue(m_UnitNumber, m_LoopNumber, "IGain")
            If IsNumeric(strVal) Then
                ChangeIGain(m_UnitNumber, m_LoopNumber, CDbl(strVal))
            Else
                ChangeIGain(m_UnitNumber, m_LoopNumber, 0)
            End If

            ' The fallback here is 100, not 0, which matches the constant used by the fixed-value
            ' branches.
            strVal = GetFSValue(m_UnitNumber, m_LoopNumber, "NormConst")
            If IsNumeric(strVal) Then
                ChangeNormConst(m_UnitNumber, m_LoopNumber, CDbl(strVal))
            Else
                ChangeNormConst(m_UnitNumber, m_LoopNumber, 100)
            End If

            strVal = GetFSValue(m_UnitNumber, m_LoopNumber, "Deadband")
            If IsNumeric(strVal) Then
                ChangeDeadBand(m_UnitNumber, m_LoopNumber, CDbl(strVal))
            Else
                ChangeDeadBand(m_UnitNumber, m_LoopNumber, 0)
            End If

            FillGains()

        End If
    End Sub
    ''' <summary>
    ''' NewUnit is not used. The form closes itself and asks MainForm to switch to screen 0.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        Me.Close()
        MainForm.ChangeScreen(0)
    End Sub
    Private Sub txtSetLow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetLow.TextChanged

    End Sub

    Private Sub txtPWM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM.TextChanged

    End Sub

    ''' <summary>
    ''' Asks for confirmation and names the loop in the prompt. Only a Yes answer removes the loop,
    ''' passing True as the third argument, and then hides the form rather than closing it.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        Dim MsgResponse As MsgBoxResult
        MsgResponse = MsgBox("Are you sure you want to remove the " & goLoops(m_UnitNumber, m_LoopNumber).LpName & " loop?", MsgBoxStyle.YesNo, "Remove Loop")
        If MsgResponse = MsgBoxResult.Yes Then
            RemoveLoop(m_UnitNumber, m_LoopNumber, True)
            Me.Hide()
        End If


    End Sub


    Private Sub cmdRstTotal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRstTotal.Click
        ' Sets the pump total of the current loop back to 0.
        ChangePumpTotalTo0(m_UnitNumber, m_LoopNumber, 0)
    End Sub

    ''' <summary>
    ''' Opens the numeric entry dialog for the gas mix flow. The upper limit is the unit's TMFC
    ''' range and the lower limit is derived from it. The accepted value is applied later by
    ''' txtMixFlow_TextChanged, not here.
    ''' </summary>
    Private Sub txtMixFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMixFlow.Click

        Dim strtmp As String = ""
        Dim frmIn As New frmInNumber
        Dim minRange As Single
        Dim maxRange As Single
        Try

            frmIn.Visible = False
            ' The extra parentheses make VB pass the control by value even if the parameter is
            ' ByRef, so the dialog cannot replace this form's field.
            frmIn.SetMasterCtl((txtMixFlow))
            frmIn.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            strtmp = lblMixFlow.Text
            frmIn.SetExistingValue(strtmp, (txtMixFlow.Text))
            maxRange = UnitIni(m_UnitNumber).TMFCRange
            ' minRange starts at the full range and is replaced by a step value. A range of 0.5
            ' gives limits 0.01 to 0.5, a range of 1 gives 0.02 to 1, a range of 20 gives 0.1 to
            ' 20, and a range of 30 gives 0.5 to 30.
            minRange = maxRange

            If minRange <= 0.5 Then
                minRange = 0.01
            ElseIf minRange <= 1 Then
                minRange = 0.02
            ElseIf minRange <= 25 Then
                minRange = 0.1
            Else
                minRange = 0.5
            End If
            frmIn.SetLimits(minRange, maxRange)
            frmIn.ShowDialog()
            frmIn.Dispose()
        Catch exc As Exception
            MsgBox(exc.Message & vbCrLf & vbCrLf & exc.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-TextPWMClick")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Event_File, exc.Message & exc.StackTrace)
        Finally
        End Try


    End Sub


    ''' <summary>
    ''' Applies a new mix flow whenever the box text changes. Text that is not numeric, including
    ''' empty text, is ignored. Values below 0.01 are raised to 0.01, so typing 0 stores 0.01.
    ''' </summary>
    Private Sub txtMixFlow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMixFlow.TextChanged
        Dim Value As Single

        If IsNumeric(txtMixFlow.Text) = False Then Exit Sub

        Value = CSng(txtMixFlow.Text)

        If Value < 0.01 Then
            Value = 0.01
        End If

        ' The comparison is made after clamping. If 0.01 is already stored, typing 0 writes
        ' nothing, and repeated identical text never re-saves the ini file.
        If Value = UnitIni(m_UnitNumber).MixFlow Then Exit Sub

        ' The value is written in this order: to the live controller, then to the in-memory unit
        ' settings, then to the ini file.
        objController(m_UnitNumber).MixTotalFlow = Value
        UnitIni(m_UnitNumber).MixFlow = Value
        SaveControlIniValue(m_UnitNumber, "MixFlow", CStr(Value))

    End Sub

    Private Sub cmdConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfiguration.Click

    End Sub
    ''' <summary>
    ''' Forces the gas solenoid outputs on the controller's AO module. With no gas box checked it
    ''' releases indexes 0 to 3. Otherwise each of the four gases gets an override with 2000 as the
    ''' first value, and 2000 or 0 as the second value depending on its box.
    ''' </summary>
    Private Sub OverrideGasLps()
        Dim mdl As clsB310HdwModule 'Gas Solenoid Module

        If Not (objController(m_UnitNumber) Is Nothing) Then
            ' If objController has no entry for this unit, mdl stays Nothing and both branches
            ' below skip the module calls.
            mdl = objController(m_UnitNumber).HdwModules(clsB310HdwModule.ModuleType.AO)
        End If
        If chkAir.Checked = False And chkO2.Checked = False And chkN2.Checked = False And chkCO2.Checked = False Then

            If Not (mdl Is Nothing) Then
                For i As Integer = 0 To 3
                    mdl.ReleaseSPWM(i)
                Next
            End If
        Else
            If Not (mdl Is Nothing) Then
                'temp set all to same period, set to max 2000=2 seconds=120 pwm counts
                If chkAir.Checked = True Then
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasAir, 2000, 2000)
                Else
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasAir, 2000, 0)
                End If
                If chkN2.Checked = True Then
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasN2, 2000, 2000)
                Else
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasN2, 2000, 0)
                End If
                If chkO2.Checked = True Then
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasO2, 2000, 2000)
                Else
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasO2, 2000, 0)
                End If
                If chkCO2.Checked = True Then
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasCO2, 2000, 2000)
                Else
                    mdl.OverrideSPWM(clsB310HdwModule.SolPosition.GasCO2, 2000, 0)
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' For OTR loops the four gas boxes act as a single choice: the other three are cleared first.
    ''' In Fermentation mode the handler then returns, leaving Air in whatever state the click gave
    ''' it. Otherwise Air is forced on, gas mix mode 1 is stored and saved, and the control buttons
    ''' and mix mode are refreshed. The other gases use mode 3 for O2, 4 for N2 and 5 for CO2.
    ''' </summary>
    Private Sub chkAir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAir.Click
        Dim LoopPosition As Integer = -1

        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.OTR Then
            chkO2.Checked = False
            chkN2.Checked = False
            chkCO2.Checked = False
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then Return
            chkAir.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 1
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "1")
            ShowCtlButtons(5)
            SetGasMixMode()
        Else
            ' For other loop types, the 32 positions are scanned for the first loop whose mix gas
            ' is Air. LoopPosition stays -1 if none is found, and then nothing changes.
            For i As Integer = 0 To 31
                If GetMixLoopGas(m_UnitNumber, i) = clsB310HdwModule.SolPosition.GasAir Then
                    LoopPosition = i
                    Exit For
                End If
            Next
            If LoopPosition >= 0 Then
                ' A checked box puts that loop in Auto and an unchecked one puts it in Off. The
                ' mode buttons are recoloured only when the found loop is the one this form shows.
                ' The checked case lights cmdManual green, the unchecked case lights cmdOFF red,
                ' and the rest get the default colours.
                If chkAir.Checked = True Then
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Auto)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = Color.LimeGreen
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If

                Else
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Off)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = Color.Red
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = CType(clrCmdBack, Color)
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If

                End If
                SetTMFCMixMode()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same pattern as chkAir_Click, storing gas mix mode 5 for OTR loops.
    ''' </summary>
    Private Sub chkCO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCO2.Click
        Dim LoopPosition As Integer = -1

        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.OTR Then
            chkAir.Checked = False
            chkO2.Checked = False
            chkN2.Checked = False
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then Return
            chkCO2.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 5
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "5")
            ShowCtlButtons(5)
            SetGasMixMode()
        Else
            For i As Integer = 0 To 31
                ' The scan takes the first position whose GetMixLoopGas result equals 0.
                If GetMixLoopGas(m_UnitNumber, i) = 0 Then
                    LoopPosition = i
                    Exit For
                End If
            Next
            If LoopPosition >= 0 Then
                If chkCO2.Checked = True Then
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Auto)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = Color.LimeGreen
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If

                Else
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Off)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = Color.Red
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = CType(clrCmdBack, Color)
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If
                End If
                SetTMFCMixMode()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as chkAir_Click, storing gas mix mode 4 for OTR loops. Here SetTMFCMixMode is
    ''' called only in the unchecked branch.
    ''' </summary>
    Private Sub chkN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkN2.Click
        Dim LoopPosition As Integer = -1

        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.OTR Then
            chkAir.Checked = False
            chkO2.Checked = False
            chkCO2.Checked = False

            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then Return
            chkN2.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 4
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "4")
            ShowCtlButtons(5)
            SetGasMixMode()
        Else
            For i As Integer = 0 To 31
                If GetMixLoopGas(m_UnitNumber, i) = clsB310HdwModule.SolPosition.GasN2 Then
                    LoopPosition = i
                    Exit For
                End If
            Next
            If LoopPosition >= 0 Then

                If chkN2.Checked = True Then
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Auto)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = Color.LimeGreen
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If

                Else
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Off)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = Color.Red
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = CType(clrCmdBack, Color)
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If

                    SetTMFCMixMode()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as chkAir_Click, storing gas mix mode 3 for OTR loops and searching for the
    ''' loop whose mix gas is O2.
    ''' </summary>
    Private Sub chkO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkO2.Click
        Dim LoopPosition As Integer = -1

        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.OTR Then
            chkAir.Checked = False
            chkN2.Checked = False
            chkCO2.Checked = False
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then Return
            chkO2.Checked = True
            UnitIni(m_UnitNumber).GasMixMode = 3
            SaveControlIniValue(m_UnitNumber, "GasMixMode", "3")
            ShowCtlButtons(5)
            SetGasMixMode()
        Else
            For i As Integer = 0 To 31
                If GetMixLoopGas(m_UnitNumber, i) = clsB310HdwModule.SolPosition.GasO2 Then
                    LoopPosition = i
                    Exit For
                End If
            Next

            If LoopPosition >= 0 Then
                If chkO2.Checked = True Then
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Auto)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = Color.LimeGreen
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If

                Else
                    ChangeControlMode(m_UnitNumber, LoopPosition, clsB310Loop.CtlMode.Off)
                    If LoopPosition = m_LoopNumber Then
                        cmdOFF.ForeColor = CType(clrCmdFore, Color)
                        cmdOFF.BackColor = Color.Red
                        cmdAuto.BackColor = CType(clrCmdBack, Color)
                        cmdAuto.ForeColor = CType(clrCmdFore, Color)
                        cmdManual.BackColor = CType(clrCmdBack, Color)
                        cmdManual.ForeColor = CType(clrCmdFore, Color)
                    End If
                End If
                SetTMFCMixMode()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Has an empty body, so the calls from the gas check box handlers change nothing.
    ''' </summary>
    Private Sub SetTMFCMixMode()
    End Sub

    Private Sub txtFBand_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFBand.TextChanged

    End Sub

    ''' <summary>
    ''' Opens the entry dialog titled "Filter Band" with the box's current text and no limits set.
    ''' After the dialog closes, the box text is read back. A numeric value is applied with
    ''' ChangeFilterBand, and anything else leaves the band unchanged. The TextChanged handler for
    ''' this box is empty, so this is the only place the value is applied.
    ''' </summary>
    Private Sub txtFBand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFBand.Click
        Try

            Dim strtmp As String
            Dim frmIn As New frmInNumber

            strtmp = ""
            frmIn.Visible = False
            frmIn.SetMasterCtl((txtFBand))
            frmIn.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            strtmp = "Filter Band"
            frmIn.SetExistingValue(strtmp, (txtFBand.Text))
            frmIn.ShowDialog()
            frmIn.Dispose()
            If IsNumeric(txtFBand.Text) Then
                ChangeFilterBand(m_UnitNumber, m_LoopNumber, CSng(txtFBand.Text))
            End If
        Catch exc As Exception
            MsgBox(exc.Message & vbCrLf & vbCrLf & exc.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-txtFB_Click")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Event_File, exc.Message & exc.StackTrace)
        Finally

        End Try
    End Sub

End Class
