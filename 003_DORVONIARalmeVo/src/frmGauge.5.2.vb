Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports B310CTRL
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsQUAVOVEXEventLogger
Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs GaugeUpdate on each tick while the form is visible, with a guard so that ticks cannot
    ''' overlap.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try
            ' If this form is not visible do not attempt to update the gauges
            If Not Visible Then
                ' A hidden form stops its own timer, and nothing here restarts it. Whatever shows
                ' the form again has to re-enable Timer1.
                Timer1.Stop()
                Timer1.Enabled = False

                Return
            End If

            ' The flag belongs to the tick that is still running. Returning here must skip the
            ' reset at the end, or a nested tick would clear it early. A modal MsgBox in the Catch
            ' keeps pumping messages, so ticks can arrive while it is open.
            If TimerFlag Then Return
            TimerFlag = True

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DEBUG, LogTargets.File, "frmGauge Timer Tick")
            End If

            GaugeUpdate()

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DEBUG, LogTargets.File, "frmGauge Timer Tick Exit")
            End If

        Catch exception As Exception
            MsgBox(exception.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-Timer")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.CRITICAL, LogTargets.File, exception.Message & exception.StackTrace)
            End If
        End Try

        ' This sits outside the Try, so the flag is also cleared after a caught exception. Without
        ' that, one failed GaugeUpdate would block every later tick.
        TimerFlag = False
    End Sub

    Private Sub cmdOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOFF.Click
        Try

            ChangeCtlMode(0)
            If IsMixLoop() Then
                pnlMixSelect.Visible = False
            End If
            ' Only fermentation gas-flow loops clear the gas checkboxes when switched off.
            If (UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).LoopType = B310CTRL.clsB310Loop.LpType.LT_GAS) Then
                chkAir.Checked = False
                chkO2.Checked = False
                chkN2.Checked = False
                chkCO2.Checked = False
            End If
        Catch exception As Exception
            MsgBox(exception.Message & VB.vbCrLf & VB.vbCrLf & exception.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.CRITICAL, LogTargets.File, exception.Message & exception.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub cmdAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAuto.Click
        Dim Msg As String

        Try
            ' A Tag of "On" sends mode 11 and skips the primary-loop confirmation entirely.
            If (cmdAuto.Tag = "On") Then
                ChangeCtlMode(11)
            Else

                ' If this is to be a primary control loop, ask the user to verify that they want to change the primary control loop
                Select Case (goLoops(m_UnitNumber, m_LoopNumber).LoopType)
                    Case clsB310Loop.LpType.LT_TEMP, clsB310Loop.LpType.LT_PH, clsB310Loop.LpType.LT_REDOX
                        ' If Temp or pH loop type or the Redox Primary loop
                        If Not goLoops(m_UnitNumber, m_LoopNumber).Primary Then
                            ' And the selected primary loop is not already the primary loop
                            Msg = RM.Rs("PRILP")
                            ' DefaultButton2 makes No the default answer, so pressing Enter does
                            ' not move the primary role.
                            Dim Response As Int64 = MsgBox(Msg, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, MsgBoxStyle), "Change Primary Loop")
                            ' Ask the user if they want to change their primary loop
                            If Response = MsgBoxResult.Yes Then
                                ' If they say yes, change the previous primary loop back to Automatic control and not primary
                                For LoopNumber As Integer = 0 To 31
                                    ' Only execute this if the selected loop is a Redox or a pH loop.
                                    If (goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_REDOX Or goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_PH) Then
                                        ' Is the loop we are checking a Redox or a pH loop?
                                        ' Exclude the Redox loop
                                        ' And is the loop the one that was primary before?
                                        If (goLoops(m_UnitNumber, LoopNumber).LoopType = clsB310Loop.LpType.LT_REDOX Or goLoops(m_UnitNumber, LoopNumber).LoopType = clsB310Loop.LpType.LT_PH) _
                                            And goLoops(m_UnitNumber, LoopNumber).LpName <> "Redox" _
                                            And goLoops(m_UnitNumber, LoopNumber).Primary Then
                                            ' Each old primary is set to Automatic and then made
                                            ' non-primary before the new loop is marked primary
                                            ' below.
                                            ChangeControlMode(m_UnitNumber, LoopNumber, clsB310Loop.ContMode.CM_AUTO)
                                            ChangePrimary(m_UnitNumber, LoopNumber, 0)
                                        End If
                                    End If
                                    ' Only execute this if the selected loop is a Temperature loop.
                                    If (goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_TEMP) Then
                                        ' Is the loop we are checking a Temp loop?
                                        ' And is the loop the one that was primary before?
                                        If (goLoops(m_UnitNumber, LoopNumber).LoopType = clsB310Loop.LpType.LT_TEMP) _
                                            And goLoops(m_UnitNumber, LoopNumber).Primary Then
                                            ChangeControlMode(m_UnitNumber, LoopNumber, clsB310Loop.ContMode.CM_AUTO)
                                            ChangePrimary(m_UnitNumber, LoopNumber, 0)
                                        End If
                                    End If
                                Next
                            Else    ' If they say no don't change the primary control loop. Setting the control mode or change primary is already done.
                                ' Answering No leaves the mode, the primary flags and the mix
                                ' panel unchanged.
                                Exit Sub
                            End If
                            ' Change the new primary loop to Primary.
                            ChangePrimary(m_UnitNumber, m_LoopNumber, 1)
                        End If
                End Select
                ' Changing a control loop to auto (all loop types)
                ChangeCtlMode(1)
            End If
            If IsMixLoop() Then
                pnlMixSelect.Visible = False
            End If
        Catch exception As Exception
            MsgBox(exception.Message & VB.vbCrLf & VB.vbCrLf & exception.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-cmdAuto")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.CRITICAL, LogTargets.File, exception.Message & exception.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub cmdManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManual.Click

        Try
            ' In "Mix" mode the gas checkboxes are disabled, so they only display which gases take
            ' part and cannot be edited here.
            If (cmdManual.Tag = "Mix") Then
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = clsB310Loop.ContMode.CM_MIX Then
                    Exit Sub
                End If
                pnlMixSelect.Visible = True
                chkAir.Text = RM.Rs("AIR")
                chkO2.Text = RM.Rs("O2")
                chkN2.Text = RM.Rs("N2")
                chkCO2.Text = RM.Rs("CO2")
                lblMixSel.Text = RM.Rs("MXM")
                chkCO2.Enabled = False
                chkN2.Enabled = False
                chkO2.Enabled = False
                chkAir.Enabled = False
                FillMixLps()
                ' When a gas is already checked, the mode is set directly and the buttons are
                ' recoloured here. FillMixLps then runs again to refresh the boxes under the new
                ' mode. With no gas checked, ChangeCtlMode handles the change.
                If chkAir.Checked Or chkO2.Checked Or chkN2.Checked Or chkCO2.Checked Then
                    ChangeControlMode(m_UnitNumber, m_LoopNumber, clsB310Loop.ContMode.CM_MIX)
                    cmdOFF.ForeColor = clrCmdFore
                    cmdOFF.BackColor = clrCmdBack
                    cmdAuto.BackColor = clrCmdBack
                    cmdAuto.ForeColor = clrCmdFore
                    cmdManual.BackColor = Color.LimeGreen
                    cmdManual.ForeColor = Color.White
                    FillMixLps()
                Else
                    ChangeCtlMode(clsB310Loop.ContMode.CM_MIX)
                End If
            Else
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = clsB310Loop.ContMode.CM_MANUAL Then
                    Exit Sub
                End If
                Select Case goLoops(m_UnitNumber, m_LoopNumber).LoopType
                    Case clsB310Loop.LpType.LT_AGIT
                        ' This is an OK-only notice. The switch to manual still happens below.
                        MsgBox(RM.Rs("AGMAN"), MsgBoxStyle.OkOnly, "Manual Mode")
                End Select
                ChangeCtlMode(2)    ' Regardless of the loop type, if it is manual, Change Control to Manual.
            End If
        Catch exception As Exception
            MsgBox(exception.Message & VB.vbCrLf & VB.vbCrLf & exception.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-cmdManual")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.CRITICAL, LogTargets.File, exception.Message & exception.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub txtSetpoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint.Click
        Dim txtlabel As String
        Dim unitlbl As String
        Dim CLimit, HLimit As Double
        Dim LpType, ctlmd As Integer
        Dim setptfrm As frmInNumber
        ' The trailing ! declares these as Single.
        Dim FermCO2!, FermO2!, FermN2!
        Dim currsetpoint!

        Try
            LpType = goLoops(m_UnitNumber, m_LoopNumber).LoopType
            ctlmd = goLoops(m_UnitNumber, m_LoopNumber).ControlMode

            CLimit = goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit
            HLimit = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit

            'Exit if Setpoint textbox is disabled (gray colored)
            If txtSetpoint.BackColor.Equals(Color.LightGray) Then
                Exit Sub
            End If

            ' Use % as the unit in manual output mode unless this is a timed loop,
            ' else use the loop's own units
            If ((ctlmd = clsB310Loop.ContMode.CM_MANUAL) And Not (LpType = clsB310Loop.LpType.MANUAL_LOOP)) Then
                unitlbl = "%"
            Else
                unitlbl = lblUnits.Text
            End If

            setptfrm = New frmInNumber

            setptfrm.Visible = False         ' do not show initially -- leave to show method on form
            setptfrm.SetMasterCtl(txtSetpoint)
            setptfrm.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            If (LpType = clsB310Loop.LpType.LT_VSPUMP) Then
                setptfrm.IsPump(True)
            Else
                setptfrm.IsPump(False)
            End If

            txtlabel = RM.Rs("SP") & " " & unitlbl
            setptfrm.SetExistingValue(txtlabel, txtSetpoint.Text)
            setptfrm.SetChangeItem(0)
            If (ctlmd = clsB310Loop.ContMode.CM_MANUAL) And Not (LpType = clsB310Loop.LpType.MANUAL_LOOP) Then
                setptfrm.SetLimits(CDbl(lblOutLowLim.Text), CDbl(lblOutHighLim.Text))
            Else
                setptfrm.SetLimits(CLimit, HLimit)
            End If

            ' Need to allow special check for Ferm CO2 loops when in manual
            ' mode -- could change sp. to push sum of Ferm O2, Ferm N2 and Ferm CO2
            ' out of range and that is not allowed.
            setptfrm.ShowDialog()
            setptfrm.Dispose()

            If (LpType = clsB310Loop.LpType.LT_GAS And ctlmd = clsB310Loop.ContMode.CM_MANUAL) Then

                ' The setpoint is re-read from the text box after the dialog closes, together with
                ' the current gas outputs.
                currsetpoint = CSng(txtSetpoint.Text)
                FermCO2 = objController(m_UnitNumber).CO2Out
                FermN2 = objController(m_UnitNumber).N2Out
                FermO2 = objController(m_UnitNumber).O2Out

                ' Need to check for Fermentation CO2 mode that sum of FermO2, FermN2 and
                ' FermCO2 is <= 100%

                Select Case goLoops(m_UnitNumber, m_LoopNumber).OutputADevice
                    Case Oxygen
                        If currsetpoint > (100.0 - FermO2 - FermN2) Then
                            ChangeSetPoint(m_UnitNumber, m_LoopNumber, (100.0 - FermO2 - FermN2))
                        End If
                    ' Caps nitrogen so that the mix stays at or under 100%. For example, O2 at 30
                    ' and CO2 at 20 give a cap of 50, so a setpoint of 60 becomes 50. A setpoint
                    ' at or below the cap is left unchanged, and no case ever raises one.
                    Case Nitrogen
                        If currsetpoint > (100.0 - FermO2 - FermCO2) Then
                            ChangeSetPoint(m_UnitNumber, m_LoopNumber, (100.0 - FermO2 - FermCO2))
                        End If
                    Case CarbonDioxide
                        If currsetpoint > (100.0 - FermCO2 - FermN2) Then
                            ChangeSetPoint(m_UnitNumber, m_LoopNumber, (100.0 - FermCO2 - FermN2))
                        End If
                End Select
            End If

            ' Moves focus off the text box so that no edit cursor stays in it.
            lblFocus1.Select()          ' Set cursor focus to the label on the form
        Catch exception As Exception
            MsgBox(exception.Message & VB.vbCrLf & VB.vbCrLf & exception.StackTrace, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-txtSetptClick")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.CRITICAL, LogTargets.File, exception.Message & exception.StackTrace)
            End If
        Finally
        End Try
    End Sub

End Class
