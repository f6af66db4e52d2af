' Lets an operator edit loop and gas-mix settings by clicking a text box, which opens a
' frmInNumber numeric dialog tied to that box. After the dialog closes, each click handler reads
' the box's text, clamps or checks it, and passes it on to the controller layer or the shared unit
' settings. Gas-mix on time and off time are linked: the stored GasMixCycleTime is on time plus
' off time, so each handler recomputes it from the other part. Gas checkboxes force the gas loops
' only for a DO loop in Fermentation mode, and hiding the form stops Timer1.
Option Explicit On
Imports B310CTRL
Imports B310CTRL.clsB310Loop

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

#End Region
#Region " Variables "

#End Region

    ''' <summary>
    ''' The dialog is given this box through SetMasterCtl, and the box's text is read again after
    ''' ShowDialog returns, so the new value is expected to arrive in txtFGain itself.
    ''' </summary>
    Private Sub txtFGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFGain.Click
        Try
            Dim tmpText As String = ""
            Dim tmpFrm As New frmInNumber
            tmpFrm.Visible = False
            tmpFrm.SetMasterCtl(txtFGain)
            tmpFrm.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            tmpText = "Filter Gain"
            tmpFrm.SetExistingValue(tmpText, txtFGain.Text)
            tmpFrm.ShowDialog()
            tmpFrm.Dispose()
            ' If the text is not numeric, no filter gain change is sent and the old controller
            ' value stays.
            If IsNumeric(txtFGain.Text) Then
                ChangeFilterGain(m_UnitNumber, m_LoopNumber, CSng(txtFGain.Text))
            End If
        Catch ex As Exception
            ' Every handler in this file reacts to an error the same way: a critical message box
            ' with the stack trace, then an entry in the error log when EvLogger exists.
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-txtFG_Click")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMessage, clsQUAVOVEXEventLogger.LogTargets.ErrorLog, ex.Message + ex.StackTrace)
            End If
            Exit Sub
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The value typed here is the on part of the gas-mix cycle; the stored cycle time is this
    ''' value plus the current off time.
    ''' </summary>
    Private Sub txtCyTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCyTime.Click
        Try
            Dim tmpfrm As New frmInNumber
            tmpfrm.Visible = False
            tmpfrm.SetMasterCtl(txtCyTime)
            tmpfrm.SetUnitLoop(UnitNumber, -1)
            tmpfrm.SetExistingValue(RM.Rs("CCTM"), txtCyTime.Text)
            ' The dialog gets the range 10 to 10000, and the code below applies the same range
            ' again to whatever text the box ends up with.
            tmpfrm.SetLimits(10, 10000)

            tmpfrm.ShowDialog()
            tmpfrm.Dispose()


            ' Clamps the text: non-numeric becomes 120, above 10000 becomes 10000, below 10
            ' becomes 10, and anything else is rounded to a whole number by CInt, so "45.6"
            ' becomes 46.
            If Not IsNumeric(txtCyTime.Text) Then
                txtCyTime.Text = "120"
            ElseIf CInt(txtCyTime.Text) > 10000 Then
                txtCyTime.Text = "10000"
            ElseIf CInt(txtCyTime.Text) < 10 Then
                txtCyTime.Text = "10"
            Else
                txtCyTime.Text = CInt(txtCyTime.Text)
            End If

            If IsNumeric(txtCyTime.Text) Then
                ' With on time 120 and GasMixOffTime 30, GasMixCycleTime becomes 150; the ini file
                ' is written first, then the live controller gets the same value.
                UnitIni(m_UnitNumber).GasMixCycleTime = CInt(txtCyTime.Text) + UnitIni(m_UnitNumber).GasMixOffTime
                SaveControlIniValue(m_UnitNumber, "GasMixCycleTime", UnitIni(m_UnitNumber).GasMixCycleTime)
                objController(m_UnitNumber).GasMixCycleTime = UnitIni(m_UnitNumber).GasMixCycleTime
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AddLp-Keybd")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMessage, clsQUAVOVEXEventLogger.LogTargets.ErrorLog, ex.Message + ex.StackTrace)
            End If
            Exit Sub
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Changing the off time keeps the on time fixed and grows or shrinks the whole cycle by the
    ''' same amount.
    ''' </summary>
    Private Sub txtOffTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.Click
        Try
            Dim tmpfrm As New frmInNumber
            ' The on time is taken from the stored values before the dialog opens, because the
            ' stored values are overwritten further down.
            Dim OnTime As Integer = UnitIni(m_UnitNumber).GasMixCycleTime - UnitIni(m_UnitNumber).GasMixOffTime
            tmpfrm.Visible = False
            tmpfrm.SetMasterCtl(txtOffTime)
            tmpfrm.SetExistingValue(RM.Rs("CCOF"), txtOffTime.Text)
            tmpfrm.SetUnitLoop(UnitNumber, -1)
            ' The upper limit is the number shown in the cycle-time box; if that text is not
            ' numeric, CInt throws and the catch block reports the error.
            tmpfrm.SetLimits(0, CInt(txtCyTime.Text))
            tmpfrm.ShowDialog()
            tmpfrm.Dispose()

            ' Clamps the off time to the range 0 to the cycle-time box value; non-numeric text
            ' becomes 0, and other values are rounded by CInt.
            If Not IsNumeric(txtOffTime.Text) Then
                txtOffTime.Text = "0"
            ElseIf CInt(txtOffTime.Text) > CInt(txtCyTime.Text) Then
                txtOffTime.Text = txtCyTime.Text
            ElseIf CInt(txtOffTime.Text) < 0 Then
                txtOffTime.Text = "0"
            Else
                txtOffTime.Text = CInt(txtOffTime.Text)
            End If

            If IsNumeric(txtOffTime.Text) Then
                UnitIni(m_UnitNumber).GasMixOffTime = CInt(txtOffTime.Text)
                ' With a stored cycle of 150 and an off time of 30, OnTime is 120; a new off time
                ' of 50 gives a cycle of 170.
                UnitIni(m_UnitNumber).GasMixCycleTime = CInt(txtOffTime.Text) + OnTime
                ' Both values are saved, because changing the off time also changes the derived
                ' cycle time.
                SaveControlIniValue(m_UnitNumber, "GasMixOffTime", UnitIni(m_UnitNumber).GasMixOffTime)
                SaveControlIniValue(m_UnitNumber, "GasMixCycleTime", UnitIni(m_UnitNumber).GasMixCycleTime)
                objController(m_UnitNumber).GasMixCycleTime = UnitIni(m_UnitNumber).GasMixCycleTime
                objController(m_UnitNumber).GasMixOffTime = UnitIni(m_UnitNumber).GasMixOffTime
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AddLp-Keybd")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMessage, clsQUAVOVEXEventLogger.LogTargets.ErrorLog, ex.Message + ex.StackTrace)
            End If
            Exit Sub
        Finally

        End Try
    End Sub

    Private Sub txtOffTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.TextChanged

    End Sub

    ''' <summary>
    ''' Each MouseMove handler below sets the selection length of its own box to zero, so moving the
    ''' mouse over the box clears any highlighted text.
    ''' </summary>
    Private Sub txtSetpoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSetpoint.MouseMove
        txtSetpoint.SelectionLength = 0
    End Sub
    Private Sub txtCyTime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCyTime.MouseMove
        txtCyTime.SelectionLength = 0
    End Sub

    Private Sub txtDeadband_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDeadband.MouseMove
        txtDeadband.SelectionLength = 0
    End Sub

    Private Sub txtDspHigh_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDspHigh.MouseMove
        txtDspHigh.SelectionLength = 0
    End Sub

    Private Sub txtDspLow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDspLow.MouseMove
        txtDspLow.SelectionLength = 0
    End Sub

    Private Sub txtFBand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFBand.MouseMove
        txtFBand.SelectionLength = 0
    End Sub

    Private Sub txtFGain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFGain.MouseMove
        txtFGain.SelectionLength = 0
    End Sub

    Private Sub txtFocus_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFocus.MouseMove
        txtFocus.SelectionLength = 0
    End Sub

    Private Sub txtIntegral_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtIntegral.MouseMove
        txtIntegral.SelectionLength = 0
    End Sub

    Private Sub txtMixFlow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMixFlow.MouseMove
        txtMixFlow.SelectionLength = 0
    End Sub

    Private Sub txtNormal_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtNormal.MouseMove
        txtNormal.SelectionLength = 0
    End Sub

    Private Sub txtOffTime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtOffTime.MouseMove
        txtOffTime.SelectionLength = 0
    End Sub

    Private Sub txtProportional_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtProportional.MouseMove
        txtProportional.SelectionLength = 0
    End Sub

    Private Sub txtPWM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPWM.MouseMove
        txtPWM.SelectionLength = 0
    End Sub

    Private Sub txtSetHigh_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSetHigh.MouseMove
        txtSetHigh.SelectionLength = 0
    End Sub

    Private Sub txtSetLow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSetLow.MouseMove
        txtSetLow.SelectionLength = 0
    End Sub

    Private Sub txtTotal_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtTotal.MouseMove
        txtTotal.SelectionLength = 0
    End Sub
    Private Sub txtTotal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTotal.TextChanged
    End Sub

    Private Sub chkO2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkO2.CheckedChanged
        ' VB's And evaluates both sides, so goLoops is read even when the mode is not
        ' Fermentation. The chkN2, chkCO2 and chkAir handlers below use the same check.
        If (UnitIni(m_UnitNumber).ControlMode = "Fermentation") And (goLoops(m_UnitNumber, m_LoopNumber).LoopType = lpType.DO) Then
            OverrideGasLps()
        End If

    End Sub

    Private Sub chkN2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkN2.CheckedChanged
        If (UnitIni(m_UnitNumber).ControlMode = "Fermentation") And (goLoops(m_UnitNumber, m_LoopNumber).LoopType = lpType.DO) Then
            OverrideGasLps()
        End If

    End Sub

    Private Sub chkCO2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCO2.CheckedChanged
        If (UnitIni(m_UnitNumber).ControlMode = "Fermentation") And (goLoops(m_UnitNumber, m_LoopNumber).LoopType = lpType.DO) Then
            OverrideGasLps()
        End If

    End Sub

    Private Sub chkAir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAir.CheckedChanged
        If (UnitIni(m_UnitNumber).ControlMode = "Fermentation") And (goLoops(m_UnitNumber, m_LoopNumber).LoopType = lpType.DO) Then
            OverrideGasLps()
        End If

    End Sub

    ''' <summary>
    ''' When the form is hidden, Timer1 is stopped; nothing in this handler starts it again when the
    ''' form is shown.
    ''' </summary>
    Private Sub frmGauge_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then
            Timer1.Stop()
            Timer1.Enabled = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Maps the combo index to a linearity factor: 0 gives 0.5, 1 gives 1.0, 2 gives 1.5. Any other
    ''' index, including -1 for no selection, falls back to 0.5.
    ''' </summary>
    Private Sub cmbCascLin_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCascLin.SelectionChangeCommitted
        Dim val As Single
        Select Case cmbCascLin.SelectedIndex
            Case 0
                val = 0.5
            Case 1
                val = 1.0
            Case 2
                val = 1.5
            Case Else
                val = 0.5
        End Select

        ' The factor is sent for the whole unit; the loop number is not passed.
        ChangeDOCascadeLinearity(m_UnitNumber, val)

    End Sub

End Class
