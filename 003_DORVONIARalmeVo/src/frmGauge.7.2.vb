' Drives a gauge form for one control loop, picked by m_UnitNumber and m_LoopNumber as indexes
' into goLoops and UnitIni. ShowCtlButtons takes a type code and sets which mode buttons are
' visible and enabled, with gas-mix settings deciding case 5. The click handlers and SetGasMixMode
' turn button presses into ChangeCtlMode calls, and skip the call when the loop is already in the
' target mode. FillLpValues copies live loop data into form-level fields, or zeroes them when
' there is no hardware or the controller is inactive. Most methods catch exceptions, show a
' message box and log to file when EvLogger exists.
#Region "Imports"
Imports System.ComponentModel
Imports B310CTRL
Imports System.Math
#End Region
Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turning Timer1 off stops further Tick events while the form closes. e.Cancel is never set,
    ''' so an error here still lets the close go ahead.
    ''' </summary>
    Private Sub frmGauge_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Timer1.Enabled = False

        Catch myex As Exception
            ' The exception is shown and then swallowed, never rethrown. The file log entry is
            ' written only when EvLogger has already been created, so early failures reach the
            ' message box alone.
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-Closing")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Public refresh entry point for callers outside the form. A failure inside GaugeUpdate is
    ''' reported here and does not propagate to the caller.
    ''' </summary>
    Public Sub UpdateForm()
        Try
            GaugeUpdate()
        Catch myex As Exception
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-UpdateForm")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Lays out the OFF, Auto, Manual, Foam, Wet, O2 enrichment and gas-mix buttons for the type
    ''' code iType. After the Select, a final input check can still disable Auto in any case. Panel2
    ''' is only changed by cases 7, 11, 2, 10 and 12; all other cases leave it as an earlier call
    ''' set it.
    ''' </summary>
    Private Sub ShowCtlButtons(ByVal iType As Integer)
        Dim iInput As Integer
        Dim iModule As Integer
        Dim iDevice As Integer
        Dim iOutputType As Integer
        Try
            ' Text and Tag are reset on every call. Case 6 changes cmdAuto's Tag to "On" and can
            ' relabel cmdManual as "Mix", and without this reset those values would carry into a
            ' later call for another type.
            cmdManual.Text = RM.Rs("MAN")
            cmdManual.Tag = "Manual"
            cmdAuto.Text = RM.Rs("AUTO")
            cmdAuto.Tag = "Auto"
            Select Case iType
                Case 0
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    cmdManual.Visible = False
                    cmdManual.Enabled = False
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                Case 1
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    ' only visible in Maint mode
                    If MaintModeTimer > 0 Then
                        cmdManual.Visible = True
                        cmdManual.Enabled = True
                    Else
                        cmdManual.Visible = False
                        cmdManual.Enabled = False
                    End If
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                ' Same layout as case 1: OFF and Auto are always shown, and Manual is shown only
                ' while MaintModeTimer is above zero.
                Case 3, 4, 15, 16
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    ' only visible in Maint mode
                    If MaintModeTimer > 0 Then
                        cmdManual.Visible = True
                        cmdManual.Enabled = True
                    Else
                        cmdManual.Visible = False
                        cmdManual.Enabled = False
                    End If
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                Case 6
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Text = RM.Rs("AUTO")
                    cmdAuto.Tag = "On"
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    ' Both Auto and OFF are locked when output module A is 5 with output device 3.
                    ' They are also locked for a loop named "GasFlo" when the unit's GasMixMod is
                    ' 1. GasMixMod is a separate field from the GasMixMode tested in case 5.
                    If (goLoops(m_UnitNumber, m_LoopNumber).OutputModuleA = 5 And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 3) Then
                        cmdAuto.Enabled = False
                        cmdOFF.Enabled = False
                        cmdManual.Visible = False
                        cmdManual.Enabled = False
                    ElseIf (goLoops(m_UnitNumber, m_LoopNumber).LpName = "GasFlo" And UnitIni(m_UnitNumber).GasMixMod = 1) Then
                        cmdAuto.Enabled = False
                        cmdOFF.Enabled = False
                        cmdManual.Visible = False
                        cmdManual.Enabled = False
                    Else
                        ' For a mix loop, the Manual button is reused as a Mix button with Tag
                        ' "Mix". Otherwise it keeps its Manual label and is hidden.
                        If IsMixLoop() Then
                            cmdManual.Text = RM.Rs("MIX")
                            cmdManual.Tag = "Mix"
                            cmdManual.Visible = True
                            cmdManual.Enabled = True
                            cmdAuto.Text = RM.Rs("AUTO")
                            cmdAuto.Tag = "On"
                        Else
                            cmdManual.Text = RM.Rs("MAN")
                            cmdManual.Tag = "Manual"
                            cmdManual.Visible = False
                            cmdManual.Enabled = False
                        End If
                    End If
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                Case 7, 11
                    ' Cases 7 and 11 show all three mode buttons and bring Panel2 into view.
                    Panel2.Visible = True
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    cmdManual.Visible = True
                    cmdManual.Enabled = True
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                Case 12
                    ' Case 12 hides every control button and Panel2, leaving no mode selection on
                    ' the form.
                    cmdOFF.Visible = False
                    cmdOFF.Enabled = False
                    cmdAuto.Visible = False
                    cmdAuto.Enabled = False
                    cmdManual.Visible = False
                    cmdManual.Enabled = False
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                    Panel2.Visible = False
                ' Cases 2 and 10 offer OFF and Manual but no Auto. They also explicitly disable
                ' Foam and the Wet buttons, not just hide them.
                Case 2, 10
                    Panel2.Visible = True
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = False
                    cmdAuto.Enabled = False
                    cmdManual.Visible = True
                    cmdManual.Enabled = True
                    cmdFoam.Visible = False
                    cmdFoam.Enabled = False
                    cmdWetOn.Visible = False
                    cmdWetOn.Enabled = False
                    cmdWetOff.Visible = False
                    cmdWetOff.Enabled = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                ' Gas-mix layout. iOutputType is the loop's output A device. Some GasMixMode and
                ' device pairs lock the loop: mode 3 with device 0 or 3, mode 1 with device 1, and
                ' mode 4 with device 0. Example: GasMixMode 3 and device 3 locks the loop and
                ' forces the setpoint to 0. GasMixMode 3 and device 2 instead labels cmd4Gas with
                ' the "2GAS" resource and enables Manual. A non-Fermentation GasMixMode not listed
                ' here leaves cmd4Gas, cmdO2Enrh and cmdManual as they were.
                Case 5
                    iOutputType = goLoops(m_UnitNumber, m_LoopNumber).OutputADevice
                    ' The setpoint box is re-enabled at the start of every case 5 call, so a lock
                    ' applied by an earlier call is cleared unless the same lock condition applies
                    ' again.
                    txtSetpoint.Enabled = True
                    txtSetpoint.BackColor = Color.White
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = False
                    cmdAuto.Enabled = False
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    ' Gas Mix Ctls
                    If UnitIni(m_UnitNumber).ControlMode <> "Fermentation" Then
                        ' Mode 5 labels cmd4Gas with the "4GAS" resource and offers Manual, with
                        ' no device-dependent lock.
                        If UnitIni(m_UnitNumber).GasMixMode = 5 Then
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            cmd4Gas.Text = RM.Rs("4GAS")
                            cmd4Gas.Visible = True
                            cmd4Gas.Enabled = True
                            cmdManual.Visible = True
                            cmdManual.Enabled = True
                            If UnitIni(m_UnitNumber).NumTMFCs = 0 Then
                            Else

                            End If
                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 3 Then
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            If iOutputType = 0 Or iOutputType = 3 Then
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                                ' Locked state: OFF is drawn red, and OFF and the setpoint box are
                                ' disabled. ChangeSetPoint then writes 0 as the loop setpoint, so
                                ' the lock changes the loop's setpoint as well as the screen.
                                cmdOFF.ForeColor = clrCmdFore
                                cmdOFF.BackColor = Color.Red

                                ' Disable the buttons
                                cmdOFF.Enabled = False
                                txtSetpoint.Enabled = False
                                txtSetpoint.BackColor = Color.LightGray
                                ChangeSetPoint(m_UnitNumber, m_LoopNumber, 0)
                            Else
                                cmd4Gas.Text = RM.Rs("2GAS")
                                cmd4Gas.Visible = True
                                cmd4Gas.Enabled = True
                                cmdManual.Visible = True
                                cmdManual.Enabled = True
                            End If
                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 1 Then
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            If iOutputType = 1 Then
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                                cmdOFF.ForeColor = clrCmdFore
                                cmdOFF.BackColor = Color.Red

                                ' Disable the buttons
                                cmdOFF.Enabled = False

                                txtSetpoint.Enabled = False
                                txtSetpoint.BackColor = Color.LightGray
                                ChangeSetPoint(m_UnitNumber, m_LoopNumber, 0)
                            Else
                                ' Modes 1 and 4 both use the "3GAS" label when unlocked; they
                                ' differ only in which output device value locks them.
                                cmd4Gas.Text = RM.Rs("3GAS")
                                cmd4Gas.Visible = True
                                cmd4Gas.Enabled = True
                                cmdManual.Visible = True
                                cmdManual.Enabled = True
                            End If
                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 4 Then
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            If iOutputType = 0 Then
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                                cmdOFF.ForeColor = clrCmdFore
                                cmdOFF.BackColor = Color.Red

                                ' Disable the buttons
                                cmdOFF.Enabled = False
                                txtSetpoint.Enabled = False
                                txtSetpoint.BackColor = Color.LightGray
                                ChangeSetPoint(m_UnitNumber, m_LoopNumber, 0)
                            Else
                                cmd4Gas.Text = RM.Rs("3GAS")
                                cmd4Gas.Visible = True
                                cmd4Gas.Enabled = True
                                cmdManual.Visible = True
                                cmdManual.Enabled = True
                                If UnitIni(m_UnitNumber).NumTMFCs = 0 Then
                                End If
                            End If
                        End If

                    Else
                        ' In Fermentation mode, GasMixMode 0 offers only the O2 enrichment button.
                        ' Any other mode offers the "3GAS" button plus Manual.
                        If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then
                            If UnitIni(m_UnitNumber).GasMixMode = 0 Then
                                cmdO2Enrh.Visible = True
                                cmdO2Enrh.Enabled = True
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                            Else
                                cmdO2Enrh.Visible = False
                                cmdO2Enrh.Enabled = False
                                cmd4Gas.Text = RM.Rs("3GAS")
                                cmd4Gas.Visible = True
                                cmd4Gas.Enabled = True
                                cmdManual.Visible = True
                                cmdManual.Enabled = True
                            End If
                        Else
                            cmdO2Enrh.Visible = False
                            cmd4Gas.Visible = False
                        End If
                    End If
                    ' Exit Select only leaves the Select block. The input check after End Select
                    ' still runs for case 5.
                    Exit Select
                ' Cases 8 and 9 offer OFF and Auto only, with Manual, Foam and Wet disabled.
                Case 8, 9
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    cmdManual.Visible = False
                    cmdManual.Enabled = False
                    cmdFoam.Visible = False
                    cmdFoam.Enabled = False
                    cmdWetOn.Visible = False
                    cmdWetOn.Enabled = False
                    cmdWetOff.Visible = False
                    cmdWetOff.Enabled = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                ' Case 17 gives the same layout as Case Else: OFF, Auto and Manual all available.
                Case 17
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    cmdManual.Visible = True
                    cmdManual.Enabled = True
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                Case Else
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True
                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True
                    cmdManual.Visible = True
                    cmdManual.Enabled = True
                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
            End Select
            ' A loop whose input is unconfigured loses Auto whatever iType was. All three
            ' conditions must match: InputType 0, InputModule -1 and InputDevice -1. For example,
            ' InputType 0 with InputModule 2 leaves Auto as the case set it.
            iInput = goLoops(m_UnitNumber, m_LoopNumber).InputType
            iModule = goLoops(m_UnitNumber, m_LoopNumber).InputModule
            iDevice = goLoops(m_UnitNumber, m_LoopNumber).InputDevice
            If iInput = 0 And iModule = -1 And iDevice = -1 Then
                cmdAuto.Enabled = False
            End If
        Catch myex As Exception
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-ShowCtlButtons")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The four gas check boxes are cleared before the mode test, so they are cleared even when the
    ''' loop is already in mode 6 and no mode change follows.
    ''' </summary>
    Private Sub cmdO2Enrh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdO2Enrh.Click
        Try
            Me.chkAir.Checked = False
            Me.chkO2.Checked = False
            Me.chkN2.Checked = False
            Me.chkCO2.Checked = False

            If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 6 Then
                Exit Sub
            End If
            Call ChangeCtlMode(6)
        Catch myex As Exception
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmdO2Enrh")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' No Try block here; SetGasMixMode catches and reports its own errors.
    ''' </summary>
    Private Sub cmd4Gas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd4Gas.Click
        SetGasMixMode()
    End Sub
    ''' <summary>
    ''' Outside Fermentation, opens the mix selection panel with localized labels and the cycle
    ''' timings, then maps GasMixMode to a control mode: 5→7, 4→9, 3→16, 1→10, 2→14. Any other
    ''' GasMixMode changes no mode. The panel is shown before the early exits, so it opens even when
    ''' the loop is already in the target mode.
    ''' </summary>
    Private Sub SetGasMixMode()
        Try
            If UnitIni(m_UnitNumber).ControlMode <> "Fermentation" Then
                Me.pnlMixSelect.Visible = True
                Me.lblCycle.Text = RM.Rs("CCMC")
                Me.lblCyTime.Text = RM.Rs("CCTM")
                Me.lblOffTime.Text = RM.Rs("CCOF")
                ' The on-time box shows cycle time minus off time. Example: cycle 60 and off 15
                ' gives "45" for txtCyTime and "15" for txtOffTime. CInt rounds any fraction to
                ' the nearest integer, with halves going to the even neighbour.
                Me.txtCyTime.Text = CStr(CInt(UnitIni(m_UnitNumber).GasMixCycleTime - UnitIni(m_UnitNumber).GasMixOffTime))
                Me.txtOffTime.Text = CStr(CInt(UnitIni(m_UnitNumber).GasMixOffTime))
            Else
                ' In Fermentation, only loop type 5 has its gas check boxes cleared; other loop
                ' types pass straight to the mode mapping.
                If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 5 Then
                    chkAir.Checked = False
                    chkO2.Checked = False
                    chkN2.Checked = False
                    chkCO2.Checked = False
                End If
            End If

            If UnitIni(m_UnitNumber).GasMixMode = 5 Then
                ' Each branch returns early when the loop already has the target mode, so
                ' ChangeCtlMode runs only on a real change.
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 7 Then
                    Exit Sub
                End If
                Call ChangeCtlMode(7)
            ElseIf UnitIni(m_UnitNumber).GasMixMode = 4 Then
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 9 Then
                    Exit Sub
                End If
                Call ChangeCtlMode(9)
            ElseIf UnitIni(m_UnitNumber).GasMixMode = 3 Then
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 16 Then
                    Exit Sub
                End If
                Call ChangeCtlMode(16)
            ElseIf UnitIni(m_UnitNumber).GasMixMode = 1 Then
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 10 Then
                    Exit Sub
                End If
                Call ChangeCtlMode(10)
            ElseIf UnitIni(m_UnitNumber).GasMixMode = 2 Then
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 14 Then
                    Exit Sub
                End If
                Call ChangeCtlMode(14)
            End If

        Catch myex As Exception
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmd4Gas")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Has no Handles clause. When invoked, it switches the loop to control mode 8 unless it is
    ''' already there.
    ''' </summary>
    Private Sub cmdSparge_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 8 Then
                Exit Sub
            End If
            Call ChangeCtlMode(8)
        Catch myex As Exception
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmdSparge")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Fills the form-level fields from the loop: fPV, fOut, fSet, iCtlMode, name, units, output
    ''' action, loop type and display limits. Because And does not short-circuit,
    ''' objController(m_UnitNumber).Active is read even when bHasHdw is False, so that index must be
    ''' valid either way.
    ''' </summary>
    Private Sub FillLpValues()

        If bHasHdw And objController(m_UnitNumber).Active Then
            fPV = goLoops(m_UnitNumber, m_LoopNumber).CurrValue
            fOut = goLoops(m_UnitNumber, m_LoopNumber).OutPercent
            fSet = goLoops(m_UnitNumber, m_LoopNumber).SetPoint
            iCtlMode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode
            sName = goLoops(m_UnitNumber, m_LoopNumber).LpName
            sUnits = goLoops(m_UnitNumber, m_LoopNumber).Units
            iOutAction = goLoops(m_UnitNumber, m_LoopNumber).OutputAction
            iLpType = goLoops(m_UnitNumber, m_LoopNumber).LoopType
            fDspHighLim = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit
            fDspLowLim = goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit
        Else
            ' PV, output, setpoint and control mode are zeroed whenever live data is unavailable.
            ' Name, units, action and type are cleared only when there is no hardware, so with
            ' hardware present but the controller inactive they keep their last values. iLpType -1
            ' marks the no-hardware case. The display limits are not touched on this path.
            fPV = 0
            fOut = 0
            fSet = 0
            iCtlMode = 0
            If Not bHasHdw Then
                sName = ""
                sUnits = ""
                iOutAction = 0
                iLpType = -1
            End If
        End If
        Try

        Catch myex As Exception
            MsgBox(myex.Message & vbCrLf & vbCrLf & myex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-FillLpType")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, myex.Message & myex.StackTrace)
        Finally
        End Try
    End Sub

End Class
