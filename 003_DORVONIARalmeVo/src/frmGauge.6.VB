Option Strict Off
Option Explicit On

Imports System.Management
Imports System.Threading
Imports DordaFen
Imports QUAVOVEXSequenceController
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsQUAVOVEXEventLogger
Partial Public Class frmGauge
	Inherits System.Windows.Forms.Form
	
	
	Private Sub frmGauge_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		
		Try
			
            Timer1.Enabled = False
			
		Catch ex As Exception
			
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Gauge-Closing")
			If (Not EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ERR, LogTargets.FILE, ex.Message + ex.StackTrace)
			
		Finally
			
		End Try
		
	End Sub
	
	Public Sub UpdateForm()
		
		Try
			
			GaugeUpdate()
			
		Catch ex As Exception
			
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Gauge-UpdateForm")
			If (Not EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ERR, LogTargets.FILE, ex.Message + ex.StackTrace)
			
		Finally
			
		End Try
		
	End Sub
	
	Private Sub ShowCtlButtons(ByVal iType As Integer)
		
		Dim InpType As Integer
		Dim InpModule As Integer
		Dim InpDevice As Integer
		
		Try
			
			cmdManual.Text = RM.Rs("MAN")
			cmdManual.Tag = "Manual"
			cmdAuto.Text = RM.Rs("AUTO")
            cmdAuto.Tag = "Auto"
            cmdZero.Enabled = False
            cmdZero.Visible = False
            cmdTare.Enabled = False
            cmdTare.Visible = False
			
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
					cmdSparge.Visible = False
					
				Case 1
					cmdOFF.Visible = True
					cmdOFF.Enabled = True
					
                    cmdAuto.Visible = True
					cmdAuto.Enabled = True
					
					If Not (MaintModeTimer <= 0) Then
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
					cmdSparge.Visible = False
					
				Case 3, 4, 15, 16
					
					cmdOFF.Visible = True
					cmdOFF.Enabled = True
					
					cmdAuto.Visible = True
					cmdAuto.Enabled = True
					
					If Not (MaintModeTimer <= 0) Then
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
					cmdSparge.Visible = False
					
				Case 6
					cmdOFF.Visible = True
					cmdOFF.Enabled = True
					
					cmdAuto.Text = RM.Rs("AUTO")
					cmdAuto.Tag = "On"
					cmdAuto.Visible = True
					cmdAuto.Enabled = True
					
					cmdSparge.Visible = False
					cmdSparge.Enabled = False
					
					If goLoops(m_UnitNumber, m_LoopNumber).OutputModuleA = 5 And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 3 Then
						cmdAuto.Enabled = False
						cmdOFF.Enabled = False
						cmdManual.Visible = False
						cmdManual.Enabled = False
						cmdSparge.Visible = False
					ElseIf goLoops(m_UnitNumber, m_LoopNumber).LpName = "GasFlo" Then 
                        cmdAuto.Enabled = False
                        cmdOFF.Enabled = False
                        cmdManual.Visible = False
                        cmdManual.Enabled = False
                        cmdSparge.Visible = False
                    ElseIf IsMixLoop() Then 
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
                        cmdSparge.Visible = False
                    End If

                    cmdFoam.Visible = False
					cmdWetOn.Visible = False
					cmdWetOff.Visible = False
					cmdO2Enrh.Visible = False
					cmd4Gas.Visible = False
					
				Case 7, 11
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
					cmdSparge.Visible = False
					
				Case 12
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
					cmdSparge.Visible = False
					
					Panel2.Visible = False
					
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
					cmdSparge.Visible = False
					
				Case 5
					
					Dim lDevice As Integer = goLoops(m_UnitNumber, m_LoopNumber).OutputADevice
					txtSetpoint.Enabled = True
                    txtSetpoint.BackColor = Color.White

                    cmdOFF.Visible = True
					cmdOFF.Enabled = True
					
					cmdAuto.Visible = False
					cmdAuto.Enabled = False
					
					cmdFoam.Visible = False
					cmdWetOn.Visible = False
					cmdWetOff.Visible = False
					
					If UnitIni(m_UnitNumber).ControlMode <> "Fermentation" Then
						If UnitIni(m_UnitNumber).GasMixMode = 5 Then
							'mix 4
							cmdO2Enrh.Visible = False
							cmdO2Enrh.Enabled = False
							
							cmd4Gas.Text = RM.Rs("4GAS")
							cmd4Gas.Visible = True
							cmd4Gas.Enabled = True
							
							cmdManual.Visible = True
							cmdManual.Enabled = True
							
							cmdSparge.Visible = False
                            cmdSparge.Enabled = False

                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 3 Then 
                            'mix 2
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            cmdSparge.Visible = False
                            cmdSparge.Enabled = False
                            If lDevice = 0 Or lDevice = 3 Then
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                                cmdOFF.ForeColor = IIf(IsNothing(clrCmdFore), Nothing, clrCmdFore)
                                cmdOFF.BackColor = Color.Red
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
                            'mix 3
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            cmdSparge.Visible = False
                            cmdSparge.Enabled = False
                            If lDevice = 1 Then
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                                cmdOFF.ForeColor = IIf(IsNothing(clrCmdFore), Nothing, clrCmdFore)
                                cmdOFF.BackColor = Color.Red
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
                            End If
                        ElseIf UnitIni(m_UnitNumber).GasMixMode = 4 Then 
                            'mix 1
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            cmdSparge.Visible = False
                            cmdSparge.Enabled = False
                            If lDevice = 0 Then
                                cmd4Gas.Visible = False
                                cmd4Gas.Enabled = False
                                cmdManual.Visible = False
                                cmdManual.Enabled = False
                                cmdOFF.ForeColor = IIf(IsNothing(clrCmdFore), Nothing, clrCmdFore)
                                cmdOFF.BackColor = Color.Red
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
                            End If
                        End If
                    Else
                        If UnitIni(m_UnitNumber).GasMixMode = 0 Then
                            cmdO2Enrh.Visible = True
                            cmdO2Enrh.Enabled = True
                            cmd4Gas.Visible = False
                            cmd4Gas.Enabled = False
                            cmdSparge.Visible = False
                            cmdSparge.Enabled = False
                            cmdManual.Visible = False
                            cmdManual.Enabled = False
                        Else
                            cmdO2Enrh.Visible = False
                            cmdO2Enrh.Enabled = False
                            cmd4Gas.Text = RM.Rs("3GAS")
                            cmd4Gas.Visible = True
                            cmd4Gas.Enabled = True
                            cmdSparge.Visible = False
                            cmdSparge.Enabled = False
                            cmdManual.Visible = True
                            cmdManual.Enabled = True
                        End If
                    End If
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
                    cmdSparge.Visible = False

                Case 17
                    cmdOFF.Visible = True
                    cmdOFF.Enabled = True

                    cmdAuto.Visible = True
                    cmdAuto.Enabled = True

                    cmdZero.Enabled = False
                    cmdZero.Visible = False
                    cmdTare.Enabled = False
                    cmdTare.Visible = False

                    cmdManual.Visible = True
                    cmdManual.Enabled = True

                    cmdFoam.Visible = False
                    cmdWetOn.Visible = False
                    cmdWetOff.Visible = False
                    cmdO2Enrh.Visible = False
                    cmd4Gas.Visible = False
                    cmdSparge.Visible = False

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
                    cmdSparge.Visible = False

            End Select

            InpType = goLoops(m_UnitNumber, m_LoopNumber).InputType
            InpModule = goLoops(m_UnitNumber, m_LoopNumber).InputModule
            InpDevice = goLoops(m_UnitNumber, m_LoopNumber).InputDevice
            If InpType = 0 And InpModule = -1 And InpDevice = -1 Then
                cmdAuto.Enabled = False
            End If
        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Gauge-ShowCtlButtons")
            If (Not EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ERR, LogTargets.FILE, ex.Message + ex.StackTrace)

        Finally

        End Try

    End Sub


    Private Sub cmdO2Enrh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdO2Enrh.Click

        Try

            chkAir.Checked = False
            chkO2.Checked = False
            chkN2.Checked = False
            chkCO2.Checked = False

            If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_O2_ENRH Then Exit Sub

            ChangeCtlMode(CM_O2_ENRH)

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Gauge-cmdO2Enrh")
            If (Not EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ERR, LogTargets.FILE, ex.Message + ex.StackTrace)

        Finally

        End Try

    End Sub

    Private Sub cmd4Gas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd4Gas.Click
        SetGasMixMode()
    End Sub

    Private Sub SetGasMixMode()

        Try

            If UnitIni(m_UnitNumber).ControlMode <> "Fermentation" Then
                pnlMixSelect.Visible = True
                lblCycle.Text = RM.Rs("CCMC")
                lblCyTime.Text = RM.Rs("CCTM")
                lblOffTime.Text = RM.Rs("CCOF")
                txtCyTime.Text = UnitIni(m_UnitNumber).GasMixCycleTime - UnitIni(m_UnitNumber).GasMixOffTime
                txtOffTime.Text = UnitIni(m_UnitNumber).GasMixOffTime
            ElseIf goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then 
                chkAir.Checked = False
                chkO2.Checked = False
                chkN2.Checked = False
                chkCO2.Checked = False
            End If

            If (UnitIni(m_UnitNumber).GasMixMode = 5) Then
                'mix 4
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_4GAS Then Exit Sub
                ChangeCtlMode(CM_4GAS)
            ElseIf (UnitIni(m_UnitNumber).GasMixMode = 4) Then 
                'mix 1
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_NOA Then Exit Sub
                ChangeCtlMode(CM_NOA)
            ElseIf (UnitIni(m_UnitNumber).GasMixMode = 3) Then 
                'mix 2
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_O2N2 Then Exit Sub
                ChangeCtlMode(CM_O2N2)
            ElseIf (UnitIni(m_UnitNumber).GasMixMode = 1) Then 
                'mix 3
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_COA Then Exit Sub
                ChangeCtlMode(CM_COA)
            ElseIf (UnitIni(m_UnitNumber).GasMixMode = 2) Then 
                'mix final
                If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_NH3OA Then Exit Sub
                ChangeCtlMode(CM_NH3OA)
            End If

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Gauge-cmd4Gas")
            If (Not EvLogger Is Nothing) Then EvLogger.LogEvent(LogType.ERR, LogTargets.FILE, ex.Message + ex.StackTrace)

        Finally

        End Try

    End Sub


End Class
