' Fills three pump panels on the form from three consecutive PumpData entries, beginning at the
' index passed to FillControls. Each panel is handled the same way. An entry whose LoopNum is 255
' hides its panel. Any other entry resets the panel's buttons to neutral colours, then highlights
' the current control mode and pump assignment and fills the labels and text boxes. The method
' also writes form-level state that other code reads: iPanel, iTime1 to iTime3, and the channel
' number stored in each cmdPrime Tag. Any exception ends the fill early and is logged through the
' shared event logger when one exists.
Option Strict Off
Option Explicit On

Partial Public Class frmPump
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Shows PumpData(iStart), PumpData(iStart + 1) and PumpData(iStart + 2) in Panel1, Panel2 and
    ''' Panel3 in that order. For example, iStart = 3 shows entries 3, 4 and 5.
    ''' </summary>
    Private Sub FillControls(ByVal iStart As Integer)
        Dim sFont() As String
        Dim i, j As Integer
        Dim m_iAsgn As Integer
        Try
            ReDim sFont(10)
            j = 0
            i = 0
            ' Only starting indexes from 0 to 10 are accepted. Any other value returns before
            ' iPanel or any control is touched, so the form keeps whatever it showed before.
            If iStart < 0 Then Exit Sub
            If iStart > 10 Then Exit Sub

            ' Set on every successful start, before any panel is rebuilt, so it always reads the
            ' back value after a refill.
            iPanel = 255 'back is 255; forward is 0..8

            i = iStart
            ' Clears any earlier highlight on the loop label, whether or not this slot turns out
            ' to be empty.
            lblLoop1.BackColor = Globals.clrButtonDefaultBack

            ' A LoopNum of 255 marks an empty slot. The panel is hidden and disabled, and none of
            ' its other controls are rewritten, so they keep the values from the last fill.
            If PumpData(i).LoopNum = 255 Then
                Panel1.Enabled = False
                Panel1.Visible = False
            Else

                Panel1.Visible = True
                Panel1.Enabled = True
                lblLoop1.Text = PumpData(i).LoopName

                'get the channel address of the pump item
                cmdPrime1.Tag = PumpData(i).LoopNum
                ' Shows the PWM value as plain text. The text box is hidden further down when
                ' LpType is 10.
                txtPWM1.Text = CStr(PumpData(i).PWM)
                ' Puts the panel back in its default layout: groups 11 and 12 shown, groups 13 and
                ' 14 hidden.
                GroupBox14.Visible = False
                GroupBox13.Visible = False
                GroupBox11.Visible = True
                GroupBox12.Visible = True
                ' Resets the amount box and un-highlights all three duration buttons. iTime1 = 0
                ' then matches a state where no duration is chosen.
                txtAmount1.Text = "0.0"
                cmd15Min1.BackColor = clrCmdBack
                cmd15Min1.ForeColor = clrCmdFore
                cmd30Min1.BackColor = clrCmdBack
                cmd30Min1.ForeColor = clrCmdFore
                cmd60Min1.BackColor = clrCmdBack
                cmd60Min1.ForeColor = clrCmdFore
                iTime1 = 0
                ' The calibrated flow rate is shown through AutoFormat rather than CStr.
                lblCalVal1.Text = AutoFormat(PumpData(i).CalFlowRate)

                ' The three mode buttons are reset to neutral first, so that after the Select
                ' below only the current mode stays coloured.
                cmdOff1.BackColor = clrCmdBack
                cmdOff1.ForeColor = clrCmdFore
                cmdPrime1.BackColor = clrCmdBack
                cmdPrime1.ForeColor = clrCmdFore
                cmdManual1.BackColor = clrCmdBack
                cmdManual1.ForeColor = clrCmdFore
                ' A loop type of 10 shows the remove button in place of the PWM label and box.
                ' Every other type shows the PWM controls and hides and disables the remove
                ' button.
                If PumpData(i).LpType = 10 Then
                    cmdRmv1.Visible = True
                    cmdRmv1.Enabled = True
                    lblPWM1.Visible = False
                    txtPWM1.Visible = False

                Else
                    cmdRmv1.Visible = False
                    cmdRmv1.Enabled = False
                    lblPWM1.Visible = True
                    txtPWM1.Visible = True
                End If
                ' A nonzero ShutDn overrides the control mode. The Off button is coloured,
                ' relabelled and disabled along with Prime and Manual, and no mode is highlighted.
                ' j is left as it was.
                If PumpData(i).ShutDn <> 0 Then
                    cmdOff1.BackColor = clrOFFBack
                    cmdOff1.ForeColor = clrOFFFore
                    cmdOff1.Text = "ShutDn"
                    cmdOff1.Enabled = False
                    cmdPrime1.Enabled = False
                    cmdManual1.Enabled = False
                Else
                    cmdOff1.Text = "Off"
                    cmdOff1.Enabled = True
                    cmdPrime1.Enabled = True

                    cmdManual1.Enabled = True
                    ' Mode 0 colours Off, mode 8 colours Prime and mode 2 colours Manual. Any
                    ' other value leaves all three neutral and does not change j. j becomes 2 only
                    ' in manual mode, which lets the assignment step below refine it.
                    Select Case PumpData(i).ControlMode 'set mode and develop variable from MODE TAG
                        Case 0
                            cmdOff1.BackColor = clrOFFBack
                            cmdOff1.ForeColor = clrOFFFore
                            j = 0
                        Case 8
                            cmdPrime1.BackColor = clrPrimeBack
                            cmdPrime1.ForeColor = clrPrimeFore
                            j = 0
                        Case 2
                            cmdManual1.BackColor = clrManualBack
                            cmdManual1.ForeColor = clrManualFore
                            j = 2
                    End Select
                End If
                ' All six assignment buttons are reset before one is highlighted. If PumpAsgn is
                ' outside 0 to 5, none is highlighted and lblAsgn1 keeps its previous text.
                cmdNone1.BackColor = clrCmdBack
                cmdNone1.ForeColor = clrCmdFore
                cmdAcid1.BackColor = clrCmdBack
                cmdAcid1.ForeColor = clrCmdFore

                cmdBase1.BackColor = clrCmdBack
                cmdBase1.ForeColor = clrCmdFore
                cmdFoam1.BackColor = clrCmdBack
                cmdFoam1.ForeColor = clrCmdFore
                cmdLv2Wet1.BackColor = clrCmdBack
                cmdLv2Wet1.ForeColor = clrCmdFore
                cmdLv2Dry1.BackColor = clrCmdBack
                cmdLv2Dry1.ForeColor = clrCmdFore

                ' Assignments 1 and 2 label the set-point field "Out Mult:". Every other
                ' assignment uses the resource string "SP" followed by a colon.
                If PumpData(i).PumpAsgn = 1 Or PumpData(i).PumpAsgn = 2 Then
                    lblSetPoint1.Text = "Out Mult:"
                Else
                    lblSetPoint1.Text = Globals.RM.Rs("SP") & ":"
                End If

                ' The selected assignment button is highlighted and its own caption is copied into
                ' lblAsgn1, so the label always matches the button text.
                Select Case PumpData(i).PumpAsgn

                    Case 0
                        cmdNone1.BackColor = clrCmdSelBack
                        cmdNone1.ForeColor = clrcmdSelFore
                        'chk for cascade enable and pid associated with pump.
                        'if true show associated loop.
                        If goLoops(UnitNumber, PumpData(i).LoopNum).CascadeFrom <> -1 And goLoops(UnitNumber, PumpData(i).LoopNum).CascadeEnable Then
                            ' With no assignment and the pump's loop cascaded from another loop,
                            ' the label shows the source loop's name instead of the None caption.
                            ' For example, CascadeFrom = 4 with CascadeEnable true shows
                            ' goLoops(UnitNumber, 4).LpName. And evaluates both sides, so both
                            ' loop fields are read every time.
                            m_iAsgn = goLoops(UnitNumber, PumpData(i).LoopNum).CascadeFrom
                            lblAsgn1.Text = goLoops(UnitNumber, m_iAsgn).LpName
                        Else
                            lblAsgn1.Text = cmdNone1.Text
                        End If

                    Case 1
                        cmdAcid1.BackColor = clrCmdSelBack
                        cmdAcid1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdAcid1.Text
                    Case 2

                        cmdBase1.BackColor = clrCmdSelBack
                        cmdBase1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdBase1.Text
                    Case 3

                        cmdFoam1.BackColor = clrCmdSelBack
                        cmdFoam1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdFoam1.Text
                        ' Manual mode refines j by assignment. For example, ControlMode 2 with
                        ' PumpAsgn 3 turns j from 2 into 3. Any other mode leaves j at 0.
                        If j = 2 Then j = 3

                    Case 4

                        cmdLv2Wet1.BackColor = clrCmdSelBack
                        cmdLv2Wet1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdLv2Wet1.Text
                        ' With ControlMode 2 and PumpAsgn 4, j goes from 2 to 4.
                        If j = 2 Then j = 4

                    Case 5

                        cmdLv2Dry1.BackColor = clrCmdSelBack
                        cmdLv2Dry1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdLv2Dry1.Text
                        ' With ControlMode 2 and PumpAsgn 5, j goes from 2 to 12, not 5.
                        If j = 2 Then j = 12

                End Select


            End If

            ' The second panel repeats the first panel's steps for entry i + 1, using the controls
            ' ending in 2 and iTime2.
            lblLoop2.BackColor = Globals.clrButtonDefaultBack

            ' An empty second slot hides only Panel2. Panel1 and Panel3 are decided on their own
            ' entries.
            If PumpData(i + 1).LoopNum = 255 Then
                Panel2.Enabled = False
                Panel2.Visible = False
            Else
                Panel2.Visible = True
                Panel2.Enabled = True
                lblLoop2.Text = PumpData(i + 1).LoopName

                'get the channel address of the pump item
                cmdPrime2.Tag = PumpData(i + 1).LoopNum
                ' PWM and calibrated flow rate are filled before the layout reset here. The order
                ' does not matter, because none of these steps reads another's result.
                txtPWM2.Text = CStr(PumpData(i + 1).PWM)
                lblCalVal2.Text = AutoFormat(PumpData(i + 1).CalFlowRate)

                GroupBox24.Visible = False
                GroupBox23.Visible = False
                GroupBox21.Visible = True
                GroupBox22.Visible = True
                txtAmount2.Text = "0.0"
                cmd15Min2.BackColor = clrCmdBack
                cmd15Min2.ForeColor = clrCmdFore
                cmd30Min2.BackColor = clrCmdBack
                cmd30Min2.ForeColor = clrCmdFore
                cmd60Min2.BackColor = clrCmdBack
                cmd60Min2.ForeColor = clrCmdFore
                ' Clears the duration choice kept for the second panel, matching the reset of its
                ' duration buttons just above.
                iTime2 = 0
                cmdOff2.BackColor = clrCmdBack
                cmdOff2.ForeColor = clrCmdFore
                cmdPrime2.BackColor = clrCmdBack
                cmdPrime2.ForeColor = clrCmdFore
                cmdManual2.BackColor = clrCmdBack
                cmdManual2.ForeColor = clrCmdFore
                If PumpData(i + 1).LpType = 10 Then
                    cmdRmv2.Visible = True
                    cmdRmv2.Enabled = True
                    lblPWM2.Visible = False
                    txtPWM2.Visible = False
                Else
                    cmdRmv2.Visible = False
                    cmdRmv2.Enabled = False
                    lblPWM2.Visible = True
                    txtPWM2.Visible = True
                End If
                ' Same shutdown override as the first panel. When ShutDn is nonzero, j keeps the
                ' value it had after the first panel.
                If PumpData(i + 1).ShutDn <> 0 Then
                    cmdOff2.BackColor = clrOFFBack
                    cmdOff2.ForeColor = clrOFFFore
                    cmdOff2.Text = "ShutDn"
                    cmdOff2.Enabled = False
                    cmdPrime2.Enabled = False
                    cmdManual2.Enabled = False
                Else
                    cmdOff2.Text = "Off"
                    cmdOff2.Enabled = True
                    cmdPrime2.Enabled = True
                    cmdManual2.Enabled = True
                    ' j is overwritten here only for modes 0, 8 and 2. Any other mode carries over
                    ' the value left by the first panel.
                    Select Case PumpData(i + 1).ControlMode 'set mode and develop variable from MODE TAG
                        Case 0
                            cmdOff2.BackColor = clrOFFBack
                            cmdOff2.ForeColor = clrOFFFore
                            j = 0
                        Case 8
                            cmdPrime2.BackColor = clrPrimeBack
                            cmdPrime2.ForeColor = clrPrimeFore
                            j = 0
                        Case 2
                            cmdManual2.BackColor = clrManualBack
                            cmdManual2.ForeColor = clrManualFore
                            j = 2
                    End Select
                End If
                cmdNone2.BackColor = clrCmdBack
                cmdNone2.ForeColor = clrCmdFore
                cmdAcid2.BackColor = clrCmdBack
                cmdAcid2.ForeColor = clrCmdFore
                cmdBase2.BackColor = clrCmdBack
                cmdBase2.ForeColor = clrCmdFore
                cmdFoam2.BackColor = clrCmdBack
                cmdFoam2.ForeColor = clrCmdFore
                cmdLv2Wet2.BackColor = clrCmdBack
                cmdLv2Wet2.ForeColor = clrCmdFore
                cmdLv2Dry2.BackColor = clrCmdBack
                cmdLv2Dry2.ForeColor = clrCmdFore

                ' Same set-point caption rule as the first panel: assignments 1 and 2 show "Out
                ' Mult:".
                If PumpData(i + 1).PumpAsgn = 1 Or _
                PumpData(i + 1).PumpAsgn = 2 Then
                    lblSetpoint2.Text = "Out Mult:"
                Else
                    lblSetpoint2.Text = Globals.RM.Rs("SP") & ":"
                End If

                ' Same highlight-and-copy rule as the first panel, applied to lblAsgn2.
                Select Case PumpData(i + 1).PumpAsgn

                    Case 0
                        cmdNone2.BackColor = clrCmdSelBack
                        cmdNone2.ForeColor = clrcmdSelFore
                        'chk for cascade enable and pid associated with pump.
                        'if true show associated loop.
                        If goLoops(UnitNumber, PumpData(i + 1).LoopNum).CascadeFrom <> -1 And goLoops(UnitNumber, PumpData(i + 1).LoopNum).CascadeEnable Then
                            m_iAsgn = goLoops(UnitNumber, PumpData(i + 1).LoopNum).CascadeFrom
                            lblAsgn2.Text = goLoops(UnitNumber, m_iAsgn).LpName
                        Else
                            lblAsgn2.Text = cmdNone2.Text
                        End If

                    Case 1


                        cmdAcid2.BackColor = clrCmdSelBack
                        cmdAcid2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdAcid2.Text
                    Case 2

                        cmdBase2.BackColor = clrCmdSelBack
                        cmdBase2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdBase2.Text

                    Case 3

                        cmdFoam2.BackColor = clrCmdSelBack
                        cmdFoam2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdFoam2.Text
                        ' Foam with manual mode gives j = 3, as in the first panel.
                        If j = 2 Then j = 3

                    Case 4

                        cmdLv2Wet2.BackColor = clrCmdSelBack
                        cmdLv2Wet2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdLv2Wet2.Text
                        If j = 2 Then j = 4

                    Case 5

                        cmdLv2Dry2.BackColor = clrCmdSelBack
                        cmdLv2Dry2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdLv2Dry2.Text
                        ' Lv2Dry with manual mode gives j = 12, as in the first panel.
                        If j = 2 Then j = 12

                End Select


            End If

            ' The third panel repeats the same steps for entry i + 2. Its mode and assignment
            ' branches only set colours and labels and never change j.
            lblLoop3.BackColor = Globals.clrButtonDefaultBack

            ' For the largest accepted start, 10, this reads PumpData(12).
            If PumpData(i + 2).LoopNum = 255 Then
                Panel3.Enabled = False
                Panel3.Visible = False

            Else
                Panel3.Visible = True
                Panel3.Enabled = True
                lblLoop3.Text = PumpData(i + 2).LoopName

                ' Unlike the other two panels, the prime button's Tag is set here only after the
                ' duration reset, but before anything reads it.
                txtPWM3.Text = CStr(PumpData(i + 2).PWM)
                lblCalVal3.Text = AutoFormat(PumpData(i + 2).CalFlowRate)
                GroupBox34.Visible = False
                GroupBox33.Visible = False
                GroupBox31.Visible = True
                GroupBox32.Visible = True
                txtAmount3.Text = "0.0"
                cmd15Min3.BackColor = clrCmdBack
                cmd15Min3.ForeColor = clrCmdFore
                cmd30Min3.BackColor = clrCmdBack
                cmd30Min3.ForeColor = clrCmdFore
                cmd60Min3.BackColor = clrCmdBack
                cmd60Min3.ForeColor = clrCmdFore
                ' Clears the duration choice kept for the third panel.
                iTime3 = 0

                'get the channel address of the pump item
                cmdPrime3.Tag = PumpData(i + 2).LoopNum
                cmdOff3.BackColor = clrCmdBack
                cmdOff3.ForeColor = clrCmdFore
                cmdPrime3.BackColor = clrCmdBack
                cmdPrime3.ForeColor = clrCmdFore
                cmdManual3.BackColor = clrCmdBack
                cmdManual3.ForeColor = clrCmdFore
                If PumpData(i + 2).LpType = 10 Then
                    cmdRmv3.Visible = True
                    cmdRmv3.Enabled = True
                    lblPWM3.Visible = False
                    txtPWM3.Visible = False
                Else
                    cmdRmv3.Visible = False
                    cmdRmv3.Enabled = False
                    lblPWM3.Visible = True
                    txtPWM3.Visible = True
                End If
                ' Same shutdown override as the first two panels: Off is relabelled and Off, Prime
                ' and Manual are all disabled.
                If PumpData(i + 2).ShutDn <> 0 Then
                    cmdOff3.BackColor = clrOFFBack
                    cmdOff3.ForeColor = clrOFFFore
                    cmdOff3.Text = "ShutDn"
                    cmdOff3.Enabled = False
                    cmdPrime3.Enabled = False
                    cmdManual3.Enabled = False
                Else
                    cmdOff3.Text = "Off"
                    cmdOff3.Enabled = True
                    cmdPrime3.Enabled = True

                    cmdManual3.Enabled = True
                    ' Only colours change here. The third panel's mode does not feed j.
                    Select Case PumpData(i + 2).ControlMode 'set mode and develop variable from MODE TAG
                        Case 0
                            cmdOff3.BackColor = clrOFFBack
                            cmdOff3.ForeColor = clrOFFFore
                        Case 8
                            cmdPrime3.BackColor = clrPrimeBack
                            cmdPrime3.ForeColor = clrPrimeFore
                        Case 2
                            cmdManual3.BackColor = clrManualBack
                            cmdManual3.ForeColor = clrManualFore
                    End Select
                End If
                cmdNone3.BackColor = clrCmdBack
                cmdNone3.ForeColor = clrCmdFore
                cmdAcid3.BackColor = clrCmdBack
                cmdAcid3.ForeColor = clrCmdFore
                cmdBase3.BackColor = clrCmdBack
                cmdBase3.ForeColor = clrCmdFore
                cmdFoam3.BackColor = clrCmdBack
                cmdFoam3.ForeColor = clrCmdFore

                cmdLv2Wet3.BackColor = clrCmdBack
                cmdLv2Wet3.ForeColor = clrCmdFore
                cmdLv2Dry3.BackColor = clrCmdBack
                cmdLv2Dry3.ForeColor = clrCmdFore
                ' Same set-point caption rule as the first two panels.
                If PumpData(i + 2).PumpAsgn = 1 Or _
                PumpData(i + 2).PumpAsgn = 2 Then
                    lblSetpoint3.Text = "Out Mult:"
                Else
                    lblSetpoint3.Text = Globals.RM.Rs("SP") & ":"
                End If

                ' Same highlight-and-copy rule applied to lblAsgn3. The Foam, Lv2Wet and Lv2Dry
                ' cases here do not remap j.
                Select Case PumpData(i + 2).PumpAsgn

                    Case 0
                        cmdNone3.BackColor = clrCmdSelBack
                        cmdNone3.ForeColor = clrcmdSelFore
                        'chk for cascade enable and pid associated with pump.
                        'if true show associated loop.
                        If goLoops(UnitNumber, PumpData(i + 2).LoopNum).CascadeFrom <> -1 And goLoops(UnitNumber, PumpData(i + 2).LoopNum).CascadeEnable Then
                            m_iAsgn = goLoops(UnitNumber, PumpData(i + 2).LoopNum).CascadeFrom
                            lblAsgn3.Text = goLoops(UnitNumber, m_iAsgn).LpName
                        Else
                            lblAsgn3.Text = cmdNone3.Text
                        End If

                    Case 1


                        cmdAcid3.BackColor = clrCmdSelBack
                        cmdAcid3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdAcid3.Text
                    Case 2

                        cmdBase3.BackColor = clrCmdSelBack
                        cmdBase3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdBase3.Text

                    Case 3

                        cmdFoam3.BackColor = clrCmdSelBack
                        cmdFoam3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdFoam3.Text

                    Case 4

                        cmdLv2Wet3.BackColor = clrCmdSelBack
                        cmdLv2Wet3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdLv2Wet3.Text

                    Case 5

                        cmdLv2Dry3.BackColor = clrCmdSelBack
                        cmdLv2Dry3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdLv2Dry3.Text

                End Select

            End If

        Catch ex As System.Exception
            ' An exception stops the fill at the step where it happened. Panels not yet reached
            ' keep their earlier contents. The message and stack trace are logged only when
            ' EvLogger has been created. Otherwise the error is dropped silently.
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(MSG_TYPE_ERROR, MSG_DISPLAY_AND_LOG, _
                                            ex.Message & ex.StackTrace)
        End Try
    End Sub
End Class
