' Refreshes the gauge form for the control loop chosen by m_UnitNumber and m_LoopNumber, reading
' that loop from the shared goLoops array and from form-level fields such as iCtlMode, fPV, fSet
' and fOut. GaugeUpdate first runs SetEditEnables and FillLpValues. It then colours the mode
' buttons and sets the scale labels and live-value labels. Finally it calls UpdateBarGraphs,
' FillGains, FillLimits, FillDecPlaces and FillPWM in that order. A step counter records how far
' the update got, so an exception reports the failing stage. An error also stops Timer1, logs the
' message and closes the form.
Option Strict Off
Option Explicit On
Imports B310CTRL.clsB310Loop
Partial Public Class frmGauge
	Inherits System.Windows.Forms.Form
#Region "Gauge Update Proceedure"
    ''' <summary>
    ''' Redraws every part of the gauge for the current loop and can be called repeatedly. State
    ''' carried between calls, such as bWasShutDn, lets it react to changes since the previous call.
    ''' </summary>
    Public Sub GaugeUpdate()
        'Updates display with new data
        Dim iST As Integer = 0
        Try
            Dim nFullScale As Integer
            Dim fSetPt, fCV, fCVFS As Single
            Dim fOPFS, fOP As Single
            Dim dCv As Double
            nFullScale = 0
            fSetPt = 0
            fCV = 0
            fOP = 0
            fOPFS = 0
            fCVFS = 0
            SetEditEnables()

            iST = 1
            ' The filter band and gain boxes are only refreshed while MaintModeTimer is above
            ' zero; otherwise they keep whatever text they already hold.
            If MaintModeTimer > 0 Then
                ' The band goes through FormatDecimal, so it follows the loop's decimal-place
                ' formatting. The gain always uses a fixed two decimals, for example 1.5 becomes
                ' "1.50".
                txtFBand.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, goLoops(m_UnitNumber, m_LoopNumber).FilterBand)
                txtFGain.Text = Format(goLoops(m_UnitNumber, m_LoopNumber).FilterGain, "0.00")
            End If

            ' Runs before any mode button, scale label or live value below is drawn.
            FillLpValues()

            iST = 2
            ' A supervisory shutdown overrides the control mode. OFF is shown red with the caption
            ' "ShutDn", and every mode button, including Sparge, is disabled and set to the
            ' default colours.
            If goLoops(m_UnitNumber, m_LoopNumber).SupvShutDown Then
                ' Latches the shutdown so that the first update after it clears can rebuild the
                ' buttons once.
                bWasShutDn = True
                cmdOFF.ForeColor = clrCmdFore
                cmdOFF.BackColor = System.Drawing.Color.Red
                cmdOFF.Text = "ShutDn"
                cmdOFF.Enabled = False
                cmdAuto.BackColor = clrCmdBack
                cmdAuto.ForeColor = clrCmdFore
                cmdAuto.Enabled = False
                cmdManual.BackColor = clrCmdBack
                cmdManual.ForeColor = clrCmdFore
                cmdManual.Enabled = False
                cmdFoam.ForeColor = clrCmdFore
                cmdFoam.BackColor = clrCmdBack
                cmdFoam.Enabled = False
                cmdWetOn.BackColor = clrCmdBack
                cmdWetOn.ForeColor = clrCmdFore
                cmdWetOn.Enabled = False
                cmdWetOff.BackColor = clrCmdBack
                cmdWetOff.ForeColor = clrCmdFore
                cmdWetOff.Enabled = False
                cmdO2Enrh.ForeColor = clrCmdFore
                cmdO2Enrh.BackColor = clrCmdBack
                cmdO2Enrh.Enabled = False
                cmd4Gas.BackColor = clrCmdBack
                cmd4Gas.ForeColor = clrCmdFore
                cmd4Gas.Enabled = False
                cmdSparge.BackColor = clrCmdBack
                cmdSparge.ForeColor = clrCmdFore
                cmdSparge.Enabled = False
            Else
                ' Restores the normal caption every time, because the shutdown branch replaced it.
                cmdOFF.Text = "Off"
                ' Runs only on the first update after a shutdown ends. ShowCtlButtons rebuilds the
                ' button set for the loop type, because the shutdown branch disabled them all and
                ' the mode cases below only change colours, never Enabled.
                If bWasShutDn = True Then
                    bWasShutDn = False
                    ShowCtlButtons(goLoops(m_UnitNumber, m_LoopNumber).LoopType)
                End If

                ' Exactly one button is highlighted per mode: OFF in red, or the active mode
                ' button in lime green, with every other button reset to the default colours.
                ' Modes not listed leave the colours as they were. cmdSparge is not recoloured in
                ' any case here.
                Select Case iCtlMode
                    Case eCtlModes.CM_OFF
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = System.Drawing.Color.Red
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    ' The reset mode shares the Auto highlight, so the operator sees Auto lit
                    ' while iCtlMode is CM_RSETMODE.
                    Case eCtlModes.CM_AUTO, eCtlModes.CM_RSETMODE
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = System.Drawing.Color.LimeGreen
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    Case eCtlModes.CM_MANUAL
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = System.Drawing.Color.LimeGreen
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    Case eCtlModes.CM_FOAM
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = System.Drawing.Color.LimeGreen
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    Case eCtlModes.CM_WETSEBNC
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = System.Drawing.Color.LimeGreen
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    Case eCtlModes.CM_WETSEBNONC
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = System.Drawing.Color.LimeGreen
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    Case eCtlModes.CM_O2ENRICHMENT
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = System.Drawing.Color.LimeGreen
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                    Case eCtlModes.CM_4GAS
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = System.Drawing.Color.LimeGreen
                        cmd4Gas.ForeColor = clrCmdFore

                    ' Level-detector and timer modes have no button of their own, so all buttons
                    ' are shown unlit.
                    Case eCtlModes.CM_LEVELDETECTOR, eCtlModes.CM_TIMER_0, eCtlModes.CM_TIMER_1
                        cmdOFF.ForeColor = clrCmdFore
                        cmdOFF.BackColor = clrCmdBack
                        cmdAuto.BackColor = clrCmdBack
                        cmdAuto.ForeColor = clrCmdFore
                        cmdManual.BackColor = clrCmdBack
                        cmdManual.ForeColor = clrCmdFore
                        cmdFoam.ForeColor = clrCmdFore
                        cmdFoam.BackColor = clrCmdBack
                        cmdWetOn.BackColor = clrCmdBack
                        cmdWetOn.ForeColor = clrCmdFore
                        cmdWetOff.BackColor = clrCmdBack
                        cmdWetOff.ForeColor = clrCmdFore
                        cmdO2Enrh.ForeColor = clrCmdFore
                        cmdO2Enrh.BackColor = clrCmdBack
                        cmd4Gas.BackColor = clrCmdBack
                        cmd4Gas.ForeColor = clrCmdFore

                End Select
            End If

            'Now do Gauge Set & Out Scales & Bar Graphs
            If (iCtlMode = eCtlModes.CM_MANUAL) And (goLoops(m_UnitNumber, m_LoopNumber).LoopType <> 7) Then
                ' In manual mode on any loop type other than 7, the setpoint scale shows output
                ' percent rather than process units. An iOutAction above 2 gives a span of -100 to
                ' 100; otherwise the span is 0 to 100.
                If iOutAction > 2 Then
                    'trivalve
                    iST = 3
                    ' The low label is built by prefixing "-" to the formatted "100", giving the
                    ' symmetric span used for the trivalve case.
                    lblSetHighLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, "100")
                    lblSetLowLim.Text = "-" & FormatDecimal(m_UnitNumber, m_LoopNumber, "100")
                Else
                    iST = 4
                    lblSetHighLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, "100")
                    lblSetLowLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, "0")
                End If
            Else
                ' Outside manual mode, or on loop type 7, both the setpoint and CV scales use the
                ' display limits fDspLowLim and fDspHighLim.
                iST = 5
                lblSetHighLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fDspHighLim)
                lblCVHighLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fDspHighLim)
                lblSetLowLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fDspLowLim)
                lblCVLowLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fDspLowLim)
            End If
            ' The CV limit labels are reformatted from their own text on every pass. This covers
            ' the manual branch above, which does not set them and leaves whatever text a previous
            ' update wrote.
            lblCVHighLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, lblCVHighLim.Text)
            lblCVLowLim.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, lblCVLowLim.Text)

            'Put Output Low and High limit control value on gauge
            iST = 6
            ' On loop type 7 outside Auto, the output scale mirrors the setpoint scale just
            ' computed. Every other case uses a fixed percent span chosen by iOutAction, as for
            ' the setpoint scale.
            If (goLoops(m_UnitNumber, m_LoopNumber).LoopType = 7 And iCtlMode <> eCtlModes.CM_AUTO) Then
                lblOutLowLim.Text = lblSetLowLim.Text
                lblOutHighLim.Text = lblSetHighLim.Text
            Else
                If iOutAction > 2 Then
                    iST = 7
                    lblOutLowLim.Text = "-100.0"
                    lblOutHighLim.Text = "100.0"
                Else
                    iST = 8
                    lblOutLowLim.Text = "0.0"
                    lblOutHighLim.Text = "100.0"
                End If
            End If

            'Crop CV displays
            If Len(lblCVLowLim.Text) > 7 Then lblCVLowLim.Text = Strings.Left(lblCVLowLim.Text, 7)
            ' Scale labels are cut to 7 characters by truncation, not rounding; for example
            ' "12345.678" becomes "12345.6". The output limit labels are fixed strings and are not
            ' cropped.
            If Len(lblCVHighLim.Text) > 7 Then lblCVHighLim.Text = Strings.Left(lblCVHighLim.Text, 7)
            If Len(lblSetLowLim.Text) > 7 Then lblSetLowLim.Text = Strings.Left(lblSetLowLim.Text, 7)
            If Len(lblSetHighLim.Text) > 7 Then lblSetHighLim.Text = Strings.Left(lblSetHighLim.Text, 7)

            iST = 9
            ' With no hardware present, the live values are zeroed and the name, setpoint and
            ' units fields are blanked instead.
            If bHasHdw Then
                iST = 10
                Dim iITp As Integer
                Dim nMod As Integer
                Dim nDev As Integer
                iITp = goLoops(m_UnitNumber, m_LoopNumber).InputType
                nMod = goLoops(m_UnitNumber, m_LoopNumber).InputModule
                nDev = goLoops(m_UnitNumber, m_LoopNumber).InputDevice

                iST = 11
                ' A loop with input type 0, input module -1 and input device -1, and not of type
                ' 7, shows "%" as its units. Every other loop shows sUnits.
                If iITp = 0 And nMod = -1 And nDev = -1 And (goLoops(m_UnitNumber, m_LoopNumber).LoopType <> 7) Then
                    lblUnits.Text = "%"
                Else
                    lblUnits.Text = sUnits
                End If

                iST = 12
                ' Loop type 111 scales the process value before display, by 0.05 when the
                ' controller's OperatingMode is 0 and by 0.2 otherwise. For example, with fPV at
                ' 80 the display shows 4 in mode 0 and 16 in any other mode.
                If iLpType = 111 Then
                    Dim dTemp As Double
                    iST = 13
                    'hack for total VC percent
                    If objController(m_UnitNumber).OperatingMode = 0 Then
                        ' The multiply and divide by 100 cancel, so dCv ends up as 0.05 here and
                        ' 0.2 in the other branch.
                        dTemp = 0.05 * 100
                        dCv = dTemp / 100
                    Else
                        dTemp = 0.2 * 100
                        dCv = dTemp / 100
                    End If

                    ' The scaled value is written back into the fPV field, so anything reading fPV
                    ' after this line sees the scaled figure.
                    fPV = fPV * dCv
                    lblCurrVal.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fPV)
                    ' The second CV label is formatted from the text already placed in lblCurrVal,
                    ' so both labels show the same value.
                    lblCV2.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, lblCurrVal.Text)
                    ' Output is shown with one decimal whatever the loop's decimal setting; for
                    ' example 12.345 becomes "12.3" and 0 becomes "0.0".
                    lblOut2.Text = Format(fOut, "####0.0")
                    lblLpName.Text = sName
                    lblSet2.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fSet)
                    txtSetpoint.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fSet)
                Else
                    iST = 14
                    ' Same display steps as the type 111 branch, but without scaling fPV.
                    lblCurrVal.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fPV)
                    lblCV2.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, lblCurrVal.Text)
                    lblOut2.Text = Format(fOut, "####0.0")
                    lblLpName.Text = sName
                    lblSet2.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fSet)
                    txtSetpoint.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, fSet)
                End If
            Else
                iST = 15
                lblCurrVal.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, "0")
                lblCV2.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, "0")
                lblOut2.Text = "0.0"
                lblLpName.Text = ""
                lblSet2.Text = ""
                txtSetpoint.Text = ""
                lblUnits.Text = ""
            End If

            iST = 17
            ' The bar graphs and the Fill routines run after all the labels above have been set,
            ' and each has its own step number, so a failure in any one of them is reported
            ' separately.
            Call UpdateBarGraphs()

            iST = 18
            FillGains()
            iST = 19
            FillLimits()
            iST = 20
            FillDecPlaces()
            iST = 21
            FillPWM()
            iST = 22
            ' The pump total is only refreshed while its text box is visible, and it is shown with
            ' one decimal.
            If txtTotal.Visible Then
                txtTotal.Text = Format(goLoops(m_UnitNumber, m_LoopNumber).PumpTotalFlowRate, "####0.0")
            End If
        Catch ex As Exception
            ' Disables Timer1 before the modal message box is shown, so Timer1 cannot fire again
            ' while the error is on screen.
            Timer1.Enabled = False
            ' The message combines the step number with the exception text and stack trace, so the
            ' operator can report where the update failed.
            MsgBox("Error Number = " & iST & vbCrLf & vbCrLf & _
                ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-Update")
            ' Logging to file is skipped when no event logger exists, and the form still closes.
            If (Not EvLogger Is Nothing) Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERROR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
            ' Closes the gauge after any failed update rather than leaving a partly refreshed
            ' display on screen.
            Me.Close()
        Finally

        End Try

    End Sub
#End Region

End Class
