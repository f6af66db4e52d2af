Option Strict Off
Option Explicit On
Imports System.Drawing
Imports B310CTRL
Imports DORVONIA.RalmeVo.Module1


Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

#Region "Public Methods"

    ''' <summary>
    ''' This routine will be called every 1/2 second from the Timer1 () subroutine,
    ''' SetEditEnables () sets the edit boxes so that entry is enabled only if the particular
    ''' loop is in the appropriate control mode
    ''' </summary>
    Public Sub GaugeUpdate()
        ' errLoc is a progress marker. Each stage below sets it before running, so the error box
        ' and the event log in the Catch block show the last stage that was reached. Values rise
        ' from 0 to 22, and a failure is reported with the number of the stage that threw.
        Dim errLoc As Integer = 0

        Try
            ' This runs first, before any labels are filled. That way the enable state of the edit
            ' boxes matches the loop's mode on every tick, even if a later stage throws and the
            ' form closes.
            SetEditEnables()

            errLoc = 1
            ' The filter band and filter gain boxes are rewritten only while MaintModeTimer is
            ' positive. At zero or below, whatever the boxes hold is left alone, so anything typed
            ' into them survives the refresh.
            If MaintModeTimer > 0 Then
                Me.txtFBand.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, goLoops(Me.m_UnitNumber, Me.m_LoopNumber).FilterBand)
                ' The "0.00" pattern always gives two decimals. A FilterGain of 0.5 shows as
                ' "0.50", and 1.234 shows as "1.23".
                Me.txtFGain.Text = Format(goLoops(Me.m_UnitNumber, Me.m_LoopNumber).FilterGain, "0.00")
            End If

            'end maint timer
            FillLpValues()

            ' From here on the method reads fields such as iCtlMode, iOutAction, fDspHighLim,
            ' fDspLowLim, fPV, fOut, fSet, sName and sUnits. None of them is assigned in this
            ' method except fPV on the current-flow path, so they hold whatever earlier calls left
            ' in them.
            errLoc = 2
            ' A supervisory shutdown takes priority over the control mode. While it is set, the
            ' mode switch below is skipped entirely, and the Off button shows "ShutDn" on red.
            If goLoops(Me.m_UnitNumber, Me.m_LoopNumber).SupvShutDown Then
                ' This latch records that a shutdown was seen. The normal branch uses it to know
                ' when the shutdown has just cleared.
                bWasShutDn = True
                ' Every mode button handled here is disabled. Nothing in this method sets Enabled
                ' back to True; the only recovery step here is the one-time call made when the
                ' latch is cleared.
                With Me.cmdOFF
                    .ForeColor = clrCmdFore
                    .BackColor = Color.Red
                    .Text = "ShutDn"
                    .Enabled = False
                End With
                With Me.cmdAuto
                    .BackColor = clrCmdBack
                    .ForeColor = clrCmdFore
                    .Enabled = False
                End With
                With Me.cmdManual
                    .BackColor = clrCmdBack
                    .ForeColor = clrCmdFore
                    .Enabled = False
                End With
                With Me.cmdFoam
                    .ForeColor = clrCmdFore
                    .BackColor = clrCmdBack
                    .Enabled = False
                End With
                With Me.cmdWetOn
                    .BackColor = clrCmdBack
                    .ForeColor = clrCmdFore
                    .Enabled = False
                End With
                With Me.cmdWetOff
                    .BackColor = clrCmdBack
                    .ForeColor = clrCmdFore
                    .Enabled = False
                End With
                With Me.cmdO2Enrh
                    .ForeColor = clrCmdFore
                    .BackColor = clrCmdBack
                    .Enabled = False
                End With
                With Me.cmd4Gas
                    .BackColor = clrCmdBack
                    .ForeColor = clrCmdFore
                    .Enabled = False
                End With
                With Me.cmdSparge
                    .BackColor = clrCmdBack
                    .ForeColor = clrCmdFore
                    .Enabled = False
                End With
            Else
                ' The Off button's caption is reset to "Off" on every normal tick. This undoes the
                ' "ShutDn" caption without needing to know whether a shutdown was showing.
                Me.cmdOFF.Text = "Off"
                ' The check-and-clear makes ShowCtlButtons run exactly once per shutdown-to-normal
                ' transition. Later ticks skip it because the latch is already False.
                If bWasShutDn = True Then
                    bWasShutDn = False
                    ShowCtlButtons(goLoops(Me.m_UnitNumber, Me.m_LoopNumber).LoopType)
                End If
                ' In each case one button is highlighted, LimeGreen for an active mode or red for
                ' Off, and every other button is painted back to the default colours. Repainting
                ' all of them matters: without it, the button of the previous mode would stay lit
                ' after a mode change. A value that matches no case, such as 9, 10 or 12, leaves
                ' all colours as they were on the previous tick.
                Select Case iCtlMode
                    ' Mode 0 is the only case that uses red, and it applies it to the Off button.
                    ' This is the same colour the shutdown branch uses, although here the buttons
                    ' keep their enabled state.
                    Case 0
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = Color.Red
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    ' Modes 1 and 11 share the Auto highlight. Elsewhere in this method, only mode
                    ' 1 counts as the non-manual case for lpSN2 output limits, so mode 11 gets the
                    ' same button colour but different output labels.
                    Case 1, 11
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = Color.LimeGreen 'SET COLOR TO LIME GREEN WHEN ENABLED
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    ' Mode 2 lights Manual. Mode 2 also switches the setpoint limit labels to
                    ' output percentages further down.
                    Case 2
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = Color.LimeGreen
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    Case 3 'FOAMING MODE
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam 'THIS BUTTON IS ENABLED IN FOAMING MODE AND SHOULD BE GREEN
                            .ForeColor = clrCmdFore
                            .BackColor = Color.LimeGreen
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    ' Mode 4 lights the wet-on button and mode 5 lights the wet-off button. Each
                    ' is a separate case, so only one of the pair is ever green.
                    Case 4
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = Color.LimeGreen
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    Case 5
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = Color.LimeGreen
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    ' Modes 8, 17 and 18 all light the Sparge button and are otherwise identical.
                    Case 8, 17, 18
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = Color.LimeGreen
                            .ForeColor = clrCmdFore
                        End With
                    ' The cases are not in numeric order. Mode 7 lights cmd4Gas and mode 6 lights
                    ' the O2 enrichment button.
                    Case 7
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmd4Gas
                            .BackColor = Color.LimeGreen
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                    Case 6
                        With Me.cmdOFF
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdAuto
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdManual
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdFoam
                            .ForeColor = clrCmdFore
                            .BackColor = clrCmdBack
                        End With
                        With Me.cmdWetOn
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdWetOff
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdO2Enrh
                            .ForeColor = clrCmdFore
                            .BackColor = Color.LimeGreen
                        End With
                        With Me.cmd4Gas
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                        With Me.cmdSparge
                            .BackColor = clrCmdBack
                            .ForeColor = clrCmdFore
                        End With
                End Select
            End If
            ' Manual mode on any loop type except lpSN2 shows output-percentage limits in the
            ' setpoint labels instead of the loop's display range. Both sides of the And are
            ' always evaluated, because And does not short-circuit.
            If iCtlMode = 2 And goLoops(Me.m_UnitNumber, Me.m_LoopNumber).LoopType <> clsB310Loop.LpType.LT_VSPUMP Then
                ' An iOutAction above 2 selects a two-sided range of -100 to 100. Values of 2 or
                ' below give 0 to 100. For example, an iOutAction of 3 takes this branch, and 2
                ' takes the Else.
                If iOutAction > 2 Then
                    errLoc = 3
                    ' - 100 to 100
                    Me.lblSetHighLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, "100")
                    ' The minus sign is prepended to the already formatted "100", so the low label
                    ' mirrors the high label with a leading "-".
                    Me.lblSetLowLim.Text = "-" & FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, "100")
                Else
                    ' Only the setpoint labels are set in this manual branch. The CV limit labels
                    ' keep whatever text they had from an earlier tick, and they are then only
                    ' re-formatted below.
                    errLoc = 4
                    ' 0 to 100
                    Me.lblSetHighLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, "100")
                    Me.lblSetLowLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, "0")
                End If
            Else
                ' Every other case, including manual mode on lpSN2, shows the loop's display range
                ' in both the setpoint and the CV labels. The CV pair therefore matches the
                ' setpoint pair here.
                errLoc = 5
                Me.lblSetHighLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fDspHighLim))
                Me.lblCVHighLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fDspHighLim))
                Me.lblSetLowLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fDspLowLim))
                Me.lblCVLowLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fDspLowLim))
            End If
            'Need this line for the slave's CV high lim to be the same as the Sets
            Me.lblCVHighLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, Me.lblCVHighLim.Text)
            ' This is the low-limit half of the re-format applied to both CV labels. Because the
            ' input is label text, a value already formatted on an earlier tick is passed through
            ' FormatDecimal again.
            Me.lblCVLowLim.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, Me.lblCVLowLim.Text)

            ' The output limit labels follow their own rules, separate from the setpoint rules
            ' above. They are decided after the setpoint labels because the lpSN2 case copies from
            ' those labels.
            errLoc = 6
            ' An lpSN2 loop in any mode other than 1 copies the setpoint labels just set. Mode 11
            ' counts as "other than 1" here. In mode 1, lpSN2 falls through to the same iOutAction
            ' rule as every other loop type.
            If goLoops(Me.m_UnitNumber, Me.m_LoopNumber).LoopType = clsB310Loop.LpType.LT_VSPUMP And iCtlMode <> 1 Then
                Me.lblOutLowLim.Text = Me.lblSetLowLim.Text
                Me.lblOutHighLim.Text = Me.lblSetHighLim.Text
            ElseIf iOutAction > 2 Then
                ' The output labels are fixed strings with one decimal. They do not pass through
                ' FormatDecimal, so they ignore the loop's decimal-place setting.
                errLoc = 7
                ' - 100 to 100
                Me.lblOutLowLim.Text = "-100.0"
                Me.lblOutHighLim.Text = "100.0"
            Else
                errLoc = 8
                ' 0 to 100
                Me.lblOutLowLim.Text = "0.0"
                Me.lblOutHighLim.Text = "100.0"
            End If

            ' The four limit labels are capped at 7 characters by cutting off the right-hand end,
            ' not by rounding. For example, "-1234.567" (9 characters) becomes "-1234.5", and
            ' "12345.678" becomes "12345.6". The output limit labels are never longer than 6
            ' characters, so they are not checked.
            If Len(Me.lblCVLowLim.Text) > 7 Then
                Me.lblCVLowLim.Text = Microsoft.VisualBasic.Left(Me.lblCVLowLim.Text, 7)
            End If

            If Len(Me.lblCVHighLim.Text) > 7 Then
                Me.lblCVHighLim.Text = Microsoft.VisualBasic.Left(Me.lblCVHighLim.Text, 7)
            End If

            If Len(Me.lblSetLowLim.Text) > 7 Then
                Me.lblSetLowLim.Text = Microsoft.VisualBasic.Left(Me.lblSetLowLim.Text, 7)
            End If

            If Len(Me.lblSetHighLim.Text) > 7 Then
                Me.lblSetHighLim.Text = Microsoft.VisualBasic.Left(Me.lblSetHighLim.Text, 7)
            End If

            ' Without hardware, every live reading is blanked or zeroed instead of read.
            errLoc = 9
            If bHasHdw Then
                errLoc = 10
                'INPUT TYPE ZERO MEANS STATIC VALUES OR CURRENT MODE INPUT
                Dim iIpType As Integer = goLoops(Me.m_UnitNumber, Me.m_LoopNumber).InputType
                ' The input type, module and device are read fresh from goLoops on each tick. They
                ' decide only the units label below.
                Dim iIpMod As Integer = goLoops(Me.m_UnitNumber, Me.m_LoopNumber).InputModule
                Dim iIpDev As Integer = goLoops(Me.m_UnitNumber, Me.m_LoopNumber).InputDevice
                ' These two locals are used only on the current-flow path to scale the reading.
                Dim Vi, Vint As Double

                errLoc = 11
                ' The "%" unit is chosen only when all three input values show no physical input
                ' and the loop is not lpSN2. Any real module or device number, or any nonzero
                ' input type, shows sUnits instead.
                If iIpType = 0 And iIpMod = -1 And iIpDev = -1 And goLoops(Me.m_UnitNumber, Me.m_LoopNumber).LoopType <> clsB310Loop.LpType.LT_VSPUMP Then
                    Me.lblUnits.Text = "%"
                Else
                    Me.lblUnits.Text = sUnits
                End If

                errLoc = 12
                'this is for the current readbacks
                If iLpType = 111 Then
                    ' This check uses the iLpType field, not the LoopType read from goLoops in the
                    ' checks above.
                    errLoc = 13
                    ' The controller's OperatingMode picks one of two full-scale values. Mode 0
                    ' uses 5, and any other value uses 20.
                    If objController(Me.m_UnitNumber).OperatingMode = 0 Then
                        Vint = 5
                        'Precalculated depending on Op400 jumper setting
                        Vi = Vint / 100
                    Else
                        ' Dividing by 100 turns the full-scale value into a per-percent factor. An
                        ' OperatingMode of 0 gives Vi = 0.05, so an fPV of 80 becomes 4. Any other
                        ' mode gives Vi = 0.2, so the same 80 becomes 16.
                        Vint = 20
                        'Precalculated depending on Op400 jumper setting
                        Vi = Vint / 100
                    End If
                    ' fPV itself is overwritten with the scaled value, so anything that reads fPV
                    ' after this line sees the scaled figure.
                    fPV = fPV * Vi
                    Me.lblCurrVal.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fPV))
                    ' The second CV label is formatted from the first label's text, not from fPV,
                    ' so both labels show the same digits.
                    Me.lblCV2.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, Me.lblCurrVal.Text)
                    ' The output uses a fixed one-decimal pattern instead of FormatDecimal. For
                    ' example, 42.37 shows as "42.4", and 0.04 shows as "0.0".
                    Me.lblOut2.Text = Format(fOut, "####0.0")
                    Me.lblLpName.Text = sName
                    Me.lblSet2.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fSet))
                    ' This line runs on every refresh, so text typed into txtSetpoint is replaced
                    ' with the formatted fSet on each pass.
                    Me.txtSetpoint.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fSet))
                Else
                    ' This path matches the current-flow path except for the scaling, so fPV is
                    ' shown exactly as it stands.
                    errLoc = 14
                    Me.lblCurrVal.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fPV))
                    Me.lblCV2.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, Me.lblCurrVal.Text)
                    Me.lblOut2.Text = Format(fOut, "####0.0")
                    Me.lblLpName.Text = sName
                    Me.lblSet2.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fSet))
                    Me.txtSetpoint.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, CStr(fSet))
                End If
            Else
                ' With no hardware, the two CV labels still go through FormatDecimal, so "0" picks
                ' up the loop's decimal places. The output label is a fixed "0.0", and the name,
                ' setpoint and units are cleared to empty text.
                errLoc = 15
                Me.lblCurrVal.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, "0")
                Me.lblCV2.Text = FormatDecimal(Me.m_UnitNumber, Me.m_LoopNumber, "0")
                Me.lblOut2.Text = "0.0"
                Me.lblLpName.Text = ""
                Me.lblSet2.Text = ""
                Me.txtSetpoint.Text = ""
                Me.lblUnits.Text = ""
            End If

            ' The helper calls each get their own errLoc value, so a failure report tells which
            ' helper threw. They run in this fixed order after all the labels above are set.
            errLoc = 17
            UpdateBarGraphs()
            errLoc = 18
            FillGains()
            errLoc = 19
            FillLimits()
            errLoc = 20
            FillDecPlaces()
            errLoc = 21
            FillPWM()
            errLoc = 22
            ' The pump total is written only while txtTotal is visible. A hidden box keeps its
            ' last text.
            If txtTotal.Visible = True Then
                ' PumpTotalFlowRate uses the same one-decimal pattern as the output label. For
                ' example, 1234.56 shows as "1234.6".
                Me.txtTotal.Text = Format(goLoops(Me.m_UnitNumber, Me.m_LoopNumber).PumpTotalFlowRate, "####0.0")
            End If

        Catch ex As Exception
            ' The timer is stopped before the modal message box. A Windows Forms timer keeps
            ' ticking while MsgBox pumps messages, so without this each half-second tick could
            ' re-enter this method and raise another error box.
            Timer1.Enabled = False
            ' The box shows the errLoc stage number, the exception message and its stack trace,
            ' each separated by a blank line.
            MsgBox("Error Number = " & CStr(errLoc) & vbCrLf & vbCrLf & ex.Message _
                   & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Gauge-Update")
            ' The logger may not exist, so logging is skipped when EvLogger is Nothing. The
            ' message box above still appears in either case.
            If EvLogger IsNot Nothing Then
                ' The message and stack trace are joined with no separator and sent to both log
                ' targets as an error entry.
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
            End If
            ' The form closes only after the user dismisses the message box, because MsgBox blocks
            ' until then. Any error therefore ends this gauge window rather than letting it keep
            ' refreshing.
            Me.Close()
        Finally
        End Try

    End Sub
#End Region

End Class
