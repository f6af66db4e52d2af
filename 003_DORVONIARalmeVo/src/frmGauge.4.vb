Option Strict Off
Option Explicit On

Imports B310CTRL
Imports B310CTRL.clsB310Loop

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form


#Region " Methods "

    '/************************************************************************
    'Method:    ChangeCtlMode
    'Description: change the control mode, update high and low set point limits.
    '************************************************************************/
    Private Sub ChangeCtlMode(ByVal iMode As Integer)
        ' The whole mode change runs in one Try, so a failure part-way leaves any loops
        ' already switched in their new mode. The Catch reports and logs the error but undoes
        ' nothing.
        Try
            ' dSetpt carries the seed value for the new set point when the mode change crosses
            ' between manual and auto.
            Dim dHighLim, dLowLim, dSetpt As Double
            Dim iSrcAssign, iInDev, iOutDev, iInType As Integer
            Dim iOldMode, iLoopType, iOutputType As Integer

            ' These start at 255. Only the defoam, wet and dry branches overwrite the device
            ' and source values before passing them to ChangeLoopInputAssignment.
            iSrcAssign = 255 : iInType = 255 : iInDev = 255 : iOutDev = 255


            ' Snapshot of the old mode, taken before anything changes. The branches in the
            ' Select re-read ControlMode, which still holds this old value for this loop until
            ' their own ChangeControlMode calls.
            iOldMode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode
            iLoopType = goLoops(m_UnitNumber, m_LoopNumber).LoopType
            ' OutputAction sets the manual-mode limit range further down: values above 1 allow
            ' -100 to 100, anything else 0 to 100.
            iOutputType = goLoops(m_UnitNumber, m_LoopNumber).OutputAction

            ' using the LO/HI in PRIMARY UNITS when switching between LO and AU modes
            dHighLim = GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointHighLimit")
            ' The limits come from the database, not the live loop, because manual mode
            ' overwrites the loop's SPHighLimit and SPLowLimit with percent limits. These
            ' stored values give back the primary-unit range when the loop leaves manual.
            dLowLim = GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointLowLimit")

            ' Set here for every mode; mode 2 may overwrite it afterwards.
            lblSetptUnits.Text = "( " & goLoops(m_UnitNumber, m_LoopNumber).Units & " )"

            With goLoops(m_UnitNumber, m_LoopNumber)

                ' Every button is cleared first, so only the branch chosen in the Select
                ' leaves a highlight. If the Select has no case for a mode, all buttons stay
                ' in default colours.
                cmdOFF.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdOFF.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdAuto.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdAuto.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdManual.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdManual.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdFoam.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdFoam.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdWetOn.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdWetOn.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdWetOff.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdWetOff.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdO2Enrh.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdO2Enrh.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmd4Gas.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmd4Gas.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdSparge.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdSparge.ForeColor = CType(clrCmdFore, System.Drawing.Color)

                ' Hidden by default so a mix-flow box left over from an earlier mode does not
                ' stay on screen.
                lblMixFlow.Visible = False
                txtMixFlow.Visible = False

                ' Leaving manual for mode 1 restores the database limits and seeds the set
                ' point from CurrValue. The new auto set point therefore equals what the loop
                ' reads at that moment.
                If iMode = 1 And iOldMode = CM_MANUAL Then
                    goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = CType(dHighLim, Single)
                    goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = CType(dLowLim, Single)
                    ' CurrValue is taken after the limits are restored, and the set point is
                    ' written last.
                    dSetpt = goLoops(m_UnitNumber, m_LoopNumber).CurrValue
                    goLoops(m_UnitNumber, m_LoopNumber).SetPoint = CType(dSetpt, Single)
                ElseIf iOldMode = CM_AUTO And iMode = 2 Then
                    ' Entering manual from auto, on loops other than manual, external-output
                    ' and OHHAL loops, turns the set point into a percent output in a 0 to 100
                    ' range. It is seeded with the present OutPercent, e.g. an output at 37 %
                    ' gives a manual set point of 37.
                    If goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.MANUAL_LOOP And goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.EXT_OUTPUT_LOOP And goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.OHHAL_LOOP Then
                        goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
                        goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
                        dSetpt = goLoops(m_UnitNumber, m_LoopNumber).OutPercent
                        goLoops(m_UnitNumber, m_LoopNumber).SetPoint = CType(dSetpt, Single)
                    End If
                ElseIf iOldMode = CM_OFF And iMode = 2 Then
                    ' Going from off to manual changes limits only on pump loops. They start
                    ' at set point 0 within 0 to 100.
                    If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_VSPUMP Then
                        goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
                        goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
                        goLoops(m_UnitNumber, m_LoopNumber).SetPoint = 0
                    End If
                End If

                ' Any move away from manual restores the database limits, even when the new
                ' mode is manual again. In that case the case 2 branch below may then
                ' overwrite them with percent limits. For mode 1 this repeats the assignment
                ' made above.
                If iOldMode = CM_MANUAL Then
                    goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = CType(dHighLim, Single)
                    goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = CType(dLowLim, Single)

                End If

                ' Each branch switches the loop, or for gas-flow loops the whole set of gas
                ' loops, and then highlights its button. The highlight is applied even when
                ' the mode was already active and nothing was switched.
                Select Case iMode
                    Case 0
                        ' Nothing is sent if the loop is already off; only the button is
                        ' repainted.
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_OFF Then
                            ' For a gas-flow loop, OFF is sent to every gas-flow loop in the
                            ' unit and to any loop named exactly "GasFlo", scanning indexes 0
                            ' to 31.
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                ' Example: gas-flow loops at indexes 3 and 4 and a "GasFlo"
                                ' loop at 5; pressing OFF on loop 3 sends CM_OFF to 3, 4
                                ' and 5. A loop that matches both tests is sent Off twice.
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_OFF)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_OFF)
                                    End If
                                Next
                            ElseIf IsMixLoop() And iOldMode = CM_MIX Then
                                ' A mix loop that was in flow mix is not passed to
                                ' ChangeControlMode here; only ChangeMixLpsMode(0) is called.
                                ChangeMixLpsMode(0)
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If

                        End If
                        cmdOFF.BackColor = Color.Red
                    Case 1, 11
                        'If setting mode to Free, first check to see if mix loop mode is flow mix; if so, set it to off
                        If iMode = 11 And goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_ON Then
                            If IsMixLoop() And iOldMode = CM_MIX Then
                                ChangeMixLpsMode(0)
                            End If
                            ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                        Else
                            ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                        End If
                        ' Modes 1 and 11 share the Auto button highlight.
                        cmdAuto.BackColor = Color.LimeGreen : cmdAuto.ForeColor = Color.White
                    Case 2
                        ' Works like OFF across the gas loops, but gas-flow loops go to manual
                        ' while "GasFlo" loops go to CM_ON. A loop that is both ends
                        ' up Free, because its second call comes last.
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_MANUAL Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_MANUAL)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If

                        ' Ordinary control loops get fixed percent limits in manual. Gas-flow,
                        ' external-output and OHHAL loops only have their existing limits
                        ' clamped into that range, and MANUAL_LOOP limits are left alone.
                        ' Nothing changes unless bHasHdw is set.
                        If goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.LT_GAS And goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.MANUAL_LOOP And goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.EXT_OUTPUT_LOOP And goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.OHHAL_LOOP Then
                            If bHasHdw Then
                                ' Example: OutputAction 2 gives -100 to 100; OutputAction 0 or
                                ' 1 gives 0 to 100.
                                If iOutputType > 1 Then
                                    goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
                                    goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = -100
                                Else
                                    goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
                                    goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
                                End If
                            End If
                        ElseIf goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.MANUAL_LOOP Then
                            If bHasHdw Then
                                If iOutputType > 1 Then
                                    ' Clamp example: limits 0 to 500 become 0 to 100, and 20
                                    ' to 80 stay as they are. With OutputAction 2, -150 to 50
                                    ' becomes -100 to 50.
                                    If goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit > 100 Then
                                        goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
                                    End If
                                    If goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit < -100 Then
                                        goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = -100
                                    End If
                                Else
                                    If goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit > 100 Then
                                        goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit = 100
                                    End If
                                    If goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit < 0 Then
                                        goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit = 0
                                    End If
                                End If
                            End If
                        End If

                        cmdManual.BackColor = Color.LimeGreen : cmdManual.ForeColor = Color.White

                        ' Non-manual loops now hold a percent set point, so the units label
                        ' shows percent. MANUAL_LOOP loops keep the loop's own units label set
                        ' above.
                        If goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.MANUAL_LOOP Then
                            lblSetptUnits.Text = "( % )"
                        End If

                    Case 3 'Defoam
                        ' Defoam, wet and dry all use input device 2 and source assignment 3,
                        ' and differ only in the output device (0, 1, 2). In each, the input
                        ' assignment is changed before the mode.
                        iInDev = 2 : iOutDev = 0 : iSrcAssign = 3
                        ChangeLoopInputAssignment(m_UnitNumber, m_LoopNumber, iInDev, iOutDev, iSrcAssign, True)
                        ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                        cmdFoam.BackColor = Color.LimeGreen : cmdFoam.ForeColor = Color.White
                    Case 4 'Wet
                        iInDev = 2 : iOutDev = 1 : iSrcAssign = 3
                        ChangeLoopInputAssignment(m_UnitNumber, m_LoopNumber, iInDev, iOutDev, iSrcAssign, True)
                        ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                        cmdWetOn.BackColor = Color.LimeGreen : cmdWetOn.ForeColor = Color.White
                    Case 5 'Dry
                        iInDev = 2 : iOutDev = 2 : iSrcAssign = 3
                        ChangeLoopInputAssignment(m_UnitNumber, m_LoopNumber, iInDev, iOutDev, iSrcAssign, True)
                        ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                        cmdWetOff.BackColor = Color.LimeGreen : cmdWetOff.ForeColor = Color.White
                    Case 6
                        ' Mode 6 spreads across the gas loops like manual, moving gas-flow
                        ' loops to CM_O2_ENRH and "GasFlo" loops to Free. Unlike modes
                        ' 7 to 16, it leaves their set points as they are.
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_O2_ENRH Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_O2_ENRH)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If

                        cmdO2Enrh.BackColor = Color.LimeGreen : cmdO2Enrh.ForeColor = Color.White
                    Case 7
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_4GAS Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_4GAS)
                                        ' Each gas-flow loop's set point is zeroed right after
                                        ' its mode change, so the new gas mode starts from 0.
                                        ChangeSetPoint(m_UnitNumber, iLpIdx, 0)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If

                        cmd4Gas.BackColor = Color.LimeGreen : cmd4Gas.ForeColor = Color.White
                    Case 8
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_SPARGE Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ' The sparge mode given to each gas-flow loop depends
                                        ' on the unit's GasMixMode: 5 gives CM_SPARGE, 1
                                        ' gives mode 18 and 4 gives mode 17.
                                        ' With any other value the mode is not changed, but
                                        ' the set point is still zeroed.
                                        If UnitIni(m_UnitNumber).GasMixMode = 5 Then
                                            ChangeControlMode(m_UnitNumber, iLpIdx, CM_SPARGE)
                                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 1 Then
                                            ChangeControlMode(m_UnitNumber, iLpIdx, 18)
                                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 4 Then
                                            ChangeControlMode(m_UnitNumber, iLpIdx, 17)
                                        End If
                                        ChangeSetPoint(m_UnitNumber, iLpIdx, 0)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ' When this loop is not gas-flow, sparge goes through
                                ' ChangeMixLpsMode rather than to this loop alone. This
                                ' happens whatever IsMixLoop would return.
                                ChangeMixLpsMode(CM_SPARGE)
                            End If

                        End If

                        ' The mix-flow box is shown for any MIX_FLOW_LOOP in sparge, even when
                        ' the mode was already sparge and nothing was switched.
                        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_MIX Then
                            lblMixFlow.Visible = True
                            txtMixFlow.Visible = True
                        End If

                        cmdSparge.BackColor = Color.LimeGreen : cmdSparge.ForeColor = Color.White

                    Case 9
                        ' Modes 9, 10, 14 and 16 follow the mode 7 pattern with their own mode
                        ' constants: switch every gas-flow loop, zero its set point and free
                        ' "GasFlo" loops. All of them highlight the 4-gas button.
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_NOA Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_NOA)
                                        ChangeSetPoint(m_UnitNumber, iLpIdx, 0)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If
                        cmd4Gas.BackColor = Color.LimeGreen : cmd4Gas.ForeColor = Color.White
                    Case 10
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_COA Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_COA)
                                        ChangeSetPoint(m_UnitNumber, iLpIdx, 0)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If

                        cmd4Gas.BackColor = Color.LimeGreen : cmd4Gas.ForeColor = Color.White
                    Case 14
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_NH3OA Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_NH3OA)
                                        ChangeSetPoint(m_UnitNumber, iLpIdx, 0)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If

                        cmd4Gas.BackColor = Color.LimeGreen : cmd4Gas.ForeColor = Color.White
                    Case 16
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_O2N2 Then
                            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                                Dim iLpIdx As Integer
                                For iLpIdx = 0 To 31
                                    If goLoops(m_UnitNumber, iLpIdx).LoopType = LpType.LT_GAS Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_O2N2)
                                        ChangeSetPoint(m_UnitNumber, iLpIdx, 0)
                                    End If
                                    If goLoops(m_UnitNumber, iLpIdx).LpName = "GasFlo" Then
                                        ChangeControlMode(m_UnitNumber, iLpIdx, CM_ON)
                                    End If
                                Next
                            Else
                                ChangeControlMode(m_UnitNumber, m_LoopNumber, iMode)
                            End If
                        End If

                        cmd4Gas.BackColor = Color.LimeGreen : cmd4Gas.ForeColor = Color.White
                    Case 15
                        ' Flow mix highlights the Manual button, not a button of its own, and
                        ' always shows the mix-flow box.
                        cmdManual.BackColor = Color.LimeGreen : cmdManual.ForeColor = Color.White
                        lblMixFlow.Visible = True
                        txtMixFlow.Visible = True
                        ' The mix loops are switched only when this loop is not already in
                        ' flow mix, so pressing it again only repaints the screen.
                        If goLoops(m_UnitNumber, m_LoopNumber).ControlMode <> CM_MIX Then
                            ChangeMixLpsMode(CM_MIX)
                        End If
                End Select

                ' Runs after every branch, including modes the Select does not handle. It uses
                ' the loop type read before the change, since switching mode does not change
                ' LoopType here.
                ShowCtlButtons(iLoopType)
                SetEditEnables()
            End With
        Catch exc As Exception
            ' Shows both the message and the stack trace in a critical message box. The same
            ' text goes to the file log only when EvLogger exists.
            MsgBox(exc.Message & ControlChars.NewLine & ControlChars.NewLine & exc.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "ERROR:Gauge-ChangeCtlMode")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, exc.Message & exc.StackTrace)
        Finally

        End Try

    End Sub

    '/************************************************************************
    'Method:    IsMixLoop
    'Description: check whether the current loop is a mix flow loop.
    '************************************************************************/
    Public Function IsMixLoop() As Boolean
        ' Fermentation units and loops that are not MIX_FLOW_LOOP are never mix loops. VB's Or
        ' evaluates both sides, so goLoops is indexed even for a Fermentation unit.
        If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Or goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.LT_MIX Then
            Return False
        End If
        ' Input device 3 is never a mix loop under any gas mix mode.
        If goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 3 Then
            Return False
        End If
        ' With GasMixMode 5 and more than one TMFC, any input device except 3 passes here.
        ' GetMixLoopGas maps only devices 4 to 7 for that mode, so device 2 passes here but
        ' gets -1 there.
        If UnitIni(m_UnitNumber).GasMixMode = 5 And UnitIni(m_UnitNumber).NumTMFCs > 1 Then
            Return True
        End If
        ' In mode 3 the accepted devices depend on the TMFC count: exactly two accepts devices
        ' 4 and 5, three or more accepts 5 and 6, and fewer than two accepts none.
        If UnitIni(m_UnitNumber).GasMixMode = 3 And UnitIni(m_UnitNumber).NumTMFCs = 2 And (goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5) Then
            Return True
        End If
        If UnitIni(m_UnitNumber).GasMixMode = 3 And UnitIni(m_UnitNumber).NumTMFCs > 2 And (goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6) Then
            Return True
        End If
        ' Mode 4 with more than one TMFC accepts devices 4, 5 and 6.
        If UnitIni(m_UnitNumber).GasMixMode = 4 And UnitIni(m_UnitNumber).NumTMFCs > 1 And (goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6) Then
            Return True
        End If
        ' Mode 1 needs exactly 3 or 4 TMFCs. With 3 the devices are 4, 5 and 6; with 4 they
        ' are 4, 5 and 7, so device 6 does not count. Any other count falls through to False.
        If UnitIni(m_UnitNumber).GasMixMode = 1 Then
            If UnitIni(m_UnitNumber).NumTMFCs = 3 Then
                If goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6 Then
                    Return True
                End If
            ElseIf UnitIni(m_UnitNumber).NumTMFCs = 4 Then
                If goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 4 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 5 Or goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 7 Then
                    Return True
                End If
            End If
        End If
        ' Any other combination, including a GasMixMode not listed above, is not a mix loop.
        Return False
    End Function

    '/************************************************************************
    'Method:    GetMixLoopGas
    'Description: return the gas index fed by a mix flow loop, or -1.
    '************************************************************************/
    Public Function GetMixLoopGas(ByVal iUnit As Integer, ByVal iLoop As Integer) As Integer
        ' -1 is the only no-gas result. This test and the input-device-3 test below match the
        ' first two tests in IsMixLoop, but here they apply to the given unit and loop.
        If UnitIni(iUnit).ControlMode = "Fermentation" Or goLoops(iUnit, iLoop).LoopType <> LpType.LT_MIX Then
            Return -1
        End If
        ' Read once here, and every mapping below keys off this value.
        Dim iInDev As Integer = goLoops(iUnit, iLoop).InputDevice
        If iInDev = 3 Then
            Return -1
        End If
        ' Each GasMixMode block returns on every path, so a later block is reached only when
        ' the earlier conditions fail. Example: mode 5, 3 TMFCs, device 6 returns 1; device 8
        ' returns -1.
        If UnitIni(iUnit).GasMixMode = 5 And UnitIni(iUnit).NumTMFCs > 1 Then
            ' Re-reads the same InputDevice already in iInDev, so the result is unchanged.
            iInDev = goLoops(iUnit, iLoop).InputDevice
            Select Case iInDev
                Case 4
                    Return 3
                Case 5
                    Return 2
                Case 6
                    Return 1
                Case 7
                    Return 0
                Case Else
                    Return -1
            End Select
        End If
        ' Example: mode 3 with two TMFCs maps device 4 to 1 and 5 to 2. With three or more,
        ' device 5 maps to 2 and 6 to 1, and device 4 gives -1.
        If UnitIni(iUnit).GasMixMode = 3 And UnitIni(iUnit).NumTMFCs = 2 Then
            Select Case iInDev
                Case 4
                    Return 1
                Case 5
                    Return 2
                Case Else
                    Return -1
            End Select
        End If
        If UnitIni(iUnit).GasMixMode = 3 And UnitIni(iUnit).NumTMFCs > 2 Then
            Select Case iInDev
                Case 5
                    Return 2
                Case 6
                    Return 1
                Case Else
                    Return -1
            End Select
        End If
        ' Mode 4 uses the same mapping as mode 5 for devices 4, 5 and 6 (to 3, 2 and 1), but
        ' device 7 gives -1.
        If UnitIni(iUnit).GasMixMode = 4 And UnitIni(iUnit).NumTMFCs > 1 Then
            Select Case iInDev
                Case 4
                    Return 3
                Case 5
                    Return 2
                Case 6
                    Return 1
                Case Else
                    Return -1
            End Select
        End If
        ' Mode 1 maps its last device to gas 0. With 3 TMFCs device 6 gives 0; with 4 TMFCs
        ' device 7 gives 0 and device 6 gives -1. Other counts fall to the final -1.
        If UnitIni(iUnit).GasMixMode = 1 Then
            If UnitIni(iUnit).NumTMFCs = 3 Then
                Select Case iInDev
                    Case 4
                        Return 3
                    Case 5
                        Return 2
                    Case 6
                        Return 0
                    Case Else
                        Return -1
                End Select
            End If
            If UnitIni(iUnit).NumTMFCs = 4 Then
                Select Case iInDev
                    Case 4
                        Return 3
                    Case 5
                        Return 2
                    Case 7
                        Return 0
                    Case Else
                        Return -1
                End Select
            End If
        End If
        ' Reached for a GasMixMode not listed above or a TMFC count no block accepts, e.g.
        ' mode 3 with one TMFC.
        Return -1
    End Function

	''' <summary>
	''' Only loops on input module 5 are changed. GasMixMode values other than 1, 3, 4 and 5 change
	''' nothing.
	''' </summary>
	Public Sub ChangeMixLpsMode(ByVal CMode As Integer)
		Select Case Globals.UnitIni(m_UnitNumber).GasMixMode
			Case 3
				For iLp As Integer = 0 To 31
					If Globals.UnitIni(m_UnitNumber).NumTMFCs = 2 Then
						If Globals.goLoops(m_UnitNumber, iLp).InputModule = 5 Then
							If Globals.goLoops(m_UnitNumber, iLp).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 5 Then Module1.ChangeControlMode(m_UnitNumber, iLp, CMode)
						End If
					Else
						' NumTMFCs of any value other than 2, including 0 or 1, uses devices 5 and
						' 6.
						If Globals.goLoops(m_UnitNumber, iLp).InputModule = 5 Then
							If Globals.goLoops(m_UnitNumber, iLp).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 6 Then Module1.ChangeControlMode(m_UnitNumber, iLp, CMode)
						End If
					End If
				Next
			Case 4
				For iLp As Integer = 0 To 31
					If Globals.goLoops(m_UnitNumber, iLp).InputModule = 5 Then
						If Globals.goLoops(m_UnitNumber, iLp).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 6 Then Module1.ChangeControlMode(m_UnitNumber, iLp, CMode)
					End If
				Next
			Case 5
				For iLp As Integer = 0 To 31
					If Globals.goLoops(m_UnitNumber, iLp).InputModule = 5 Then
						' Every device from 4 upward is switched.
						If Globals.goLoops(m_UnitNumber, iLp).InputDevice >= 4 Then Module1.ChangeControlMode(m_UnitNumber, iLp, CMode)
					End If
				Next
			Case 1
				' NumTMFCs values other than 3 or 4 change nothing.
				If Globals.UnitIni(m_UnitNumber).NumTMFCs = 4 Then
					For iLp As Integer = 0 To 31
						If Globals.goLoops(m_UnitNumber, iLp).InputModule = 5 Then
							If Globals.goLoops(m_UnitNumber, iLp).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 7 Then Module1.ChangeControlMode(m_UnitNumber, iLp, CMode)
						End If
					Next
				ElseIf Globals.UnitIni(m_UnitNumber).NumTMFCs = 3 Then
					For iLp As Integer = 0 To 31
						If Globals.goLoops(m_UnitNumber, iLp).InputModule = 5 Then
							If Globals.goLoops(m_UnitNumber, iLp).InputDevice = 4 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 5 Or Globals.goLoops(m_UnitNumber, iLp).InputDevice = 6 Then Module1.ChangeControlMode(m_UnitNumber, iLp, CMode)
						End If
					Next
				End If
		End Select
	End Sub

#End Region

End Class
