Option Strict Off
Option Explicit On

Imports B310CTRL


Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

    '*******************************************************************************
    Private Sub txtFGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFGain.Click
        '*******************************************************************************
        Try
            Dim fInNumber As frmInNumber
            Dim sHeader As String = ""
            fInNumber = New frmInNumber
            fInNumber.Visible = False
            ' The dialog is bound to txtFGain and seeded with its current text, and the new gain
            ' is read from txtFGain itself once ShowDialog returns.
            fInNumber.SetMasterCtl(txtFGain)


            fInNumber.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            sHeader = "Filter Gain"
            fInNumber.SetExistingValue(sHeader, txtFGain.Text)
            fInNumber.ShowDialog()
            fInNumber.Dispose()
            ' A non-numeric result skips the call, so the controller keeps its old gain; text such
            ' as "0.25" is passed on as Single 0.25.
            If IsNumeric(txtFGain.Text) Then
                ChangeFilterGain(m_UnitNumber, m_LoopNumber, CSng(txtFGain.Text))
            End If
        Catch ex As Exception
            ' Shows the message and stack trace to the operator, then writes them to the file log,
            ' but only if EvLogger exists.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Gauge-txtFG_Click")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    '*******************************************************************************
    Private Sub txtCyTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCyTime.Click
        '*******************************************************************************
        Try


            Dim fInNumber As frmInNumber = New frmInNumber
            fInNumber.Visible = False
            fInNumber.SetMasterCtl(txtCyTime)
            fInNumber.SetUnitLoop(UnitNumber, -1)
            fInNumber.SetExistingValue(RM.Rs("CCTM"), txtCyTime.Text)
            ' The dialog gets the range 10 to 10000, and the same bounds are applied again below
            ' to whatever text comes back.
            fInNumber.SetLimits(10, 10000)

            fInNumber.ShowDialog()
            fInNumber.Dispose()

            ' Clamps the entry: non-numeric text becomes the default "120", values above 10000
            ' become "10000", values below 10 become "10", and anything else is rewritten as an
            ' integer through CInt, which rounds halves to even ("120.5" becomes "120", "120.6"
            ' becomes "121").
            If IsNumeric(txtCyTime.Text) = False Then
                txtCyTime.Text = "120"
            ElseIf CInt(txtCyTime.Text) > 10000 Then
                txtCyTime.Text = "10000"
            ElseIf CInt(txtCyTime.Text) < 10 Then
                txtCyTime.Text = "10"
            Else : txtCyTime.Text = CInt(txtCyTime.Text)
            End If


            If IsNumeric(txtCyTime.Text) = True Then

                ' The box value is the part of the cycle outside the off time, so the stored cycle
                ' is the entry plus the current off time: entering 120 with an off time of 30
                ' stores 150.
                UnitIni(m_UnitNumber).GasMixCycleTime = CInt(txtCyTime.Text) + UnitIni(m_UnitNumber).GasMixOffTime
                SaveControlIniValue(m_UnitNumber, "GasMixCycleTime", CStr(UnitIni(m_UnitNumber).GasMixCycleTime))

                ' The live controller is updated last, from the same UnitIni value that was just
                ' saved.
                objController(m_UnitNumber).GasMixCycleTime = UnitIni(m_UnitNumber).GasMixCycleTime

            End If

        Catch expError As Exception
            ' Same handling as the filter-gain handler: a message box, then a file log entry when
            ' EvLogger exists.
            MsgBox(expError.Message & vbNewLine & vbNewLine & expError.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:AddLp-Keybd")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, expError.Message & expError.StackTrace)
        Finally
        End Try
    End Sub


    '*******************************************************************************
    Private Sub txtOffTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.Click
        '*******************************************************************************
        Try


            Dim fInNumber As frmInNumber = New frmInNumber
            ' The on time is taken from the stored values before the dialog opens, so it stays
            ' fixed while the off time changes: cycle 150 with off 30 gives 120.
            Dim iOnTime As Integer = UnitIni(m_UnitNumber).GasMixCycleTime - UnitIni(m_UnitNumber).GasMixOffTime


            fInNumber.Visible = False
            fInNumber.SetMasterCtl(txtOffTime)
            fInNumber.SetExistingValue(RM.Rs("CCOF"), txtOffTime.Text)
            fInNumber.SetUnitLoop(UnitNumber, -1)


            ' The upper limit is whatever txtCyTime currently shows; if that text is not numeric,
            ' CInt throws here and the Catch below reports it.
            fInNumber.SetLimits(0, CInt(txtCyTime.Text))

            fInNumber.ShowDialog()
            fInNumber.Dispose()

            ' Clamps the entry to between 0 and the txtCyTime value: non-numeric or negative text
            ' becomes "0", larger values copy txtCyTime, and the rest are rounded to an integer by
            ' CInt.
            If IsNumeric(txtOffTime.Text) = False Then
                txtOffTime.Text = "0"
            ElseIf CInt(txtOffTime.Text) > CInt(txtCyTime.Text) Then
                txtOffTime.Text = txtCyTime.Text
            ElseIf CInt(txtOffTime.Text) < 0 Then
                txtOffTime.Text = "0"
            Else : txtOffTime.Text = CInt(txtOffTime.Text)
            End If

            If IsNumeric(txtOffTime.Text) = True Then
                UnitIni(m_UnitNumber).GasMixOffTime = CInt(txtOffTime.Text)
                ' The cycle is rebuilt from the new off time plus the saved on time: with an on
                ' time of 120, a new off time of 60 gives a cycle of 180.
                UnitIni(m_UnitNumber).GasMixCycleTime = CInt(txtOffTime.Text) + iOnTime

                ' Both values are saved and then pushed to the controller, so the stored settings
                ' and the live loop hold the same off and cycle pair.
                SaveControlIniValue(m_UnitNumber, "GasMixOffTime", CStr(UnitIni(m_UnitNumber).GasMixOffTime))
                SaveControlIniValue(m_UnitNumber, "GasMixCycleTime", CStr(UnitIni(m_UnitNumber).GasMixCycleTime))
                objController(m_UnitNumber).GasMixCycleTime = UnitIni(m_UnitNumber).GasMixCycleTime
                objController(m_UnitNumber).GasMixOffTime = UnitIni(m_UnitNumber).GasMixOffTime
            End If


        Catch expError As Exception
            MsgBox(expError.Message & vbNewLine & vbNewLine & expError.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:AddLp-Keybd")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, expError.Message & expError.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub txtOffTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.TextChanged

    End Sub

    ''' <summary>
    ''' These MouseMove handlers all clear the selection on every mouse move, so dragging over a box
    ''' never leaves text highlighted.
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

        ' Gas overrides are reapplied only when the unit is in "Fermentation" mode and this loop
        ' is a DO_Transfer loop; VB's And evaluates both sides, so goLoops is read even in other
        ' modes.
        If UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_DO Then
            OverrideGasLps()
        End If
    End Sub

    Private Sub chkN2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkN2.CheckedChanged
        ' Same condition as chkO2: any gas checkbox change reapplies all the overrides.
        If UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_DO Then
            OverrideGasLps()

        End If
    End Sub

    Private Sub chkCO2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCO2.CheckedChanged
        ' Same condition as chkO2.
        If UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_DO Then
            OverrideGasLps()

        End If
    End Sub

    Private Sub chkAir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAir.CheckedChanged
        ' Same condition as chkO2.
        If UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_DO Then
            OverrideGasLps()

        End If
    End Sub

    Private Sub frmGauge_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Only hiding is handled here: the timer is stopped whenever the form becomes invisible,
        ' and showing the form does not start it.
        If Visible = False Then
            Timer1.Stop()
            Timer1.Enabled = False
        End If
    End Sub

    '*******************************************************************************
    Private Sub cmdTare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTare.Click
        '*******************************************************************************
        If m_UnitNumber = 0 Then
            ' Taring acts only on unit 0, and only when that controller has a scale object; in
            ' every other case the button does nothing.
            If objController(0).GSEScaleObj Is Nothing = False Then
                objController(0).GSEScaleObj.Tare()
            End If
        End If
    End Sub

    '*******************************************************************************
    Private Sub cmdZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero.Click
        '*******************************************************************************

        If m_UnitNumber = 0 Then
            ' Same unit-0 and scale-object checks as cmdTare.
            If objController(0).GSEScaleObj Is Nothing = False Then
                objController(0).GSEScaleObj.Zero()
            End If
        End If
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user picks an item, so setting the list from
    ''' code does not send a new linearity.
    ''' </summary>
    Private Sub cmbCascLin_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCascLin.SelectionChangeCommitted
        Dim dLinearity As Single
        ' Maps the list position to a linearity: index 0 gives 0.5, 1 gives 1.0, 2 gives 1.5, and
        ' any other index, including -1 when nothing is selected, falls back to 0.5.
        Select Case cmbCascLin.SelectedIndex
            Case 0 : dLinearity = 0.5
            Case 1 : dLinearity = 1.0
            Case 2 : dLinearity = 1.5
            Case Else
                dLinearity = 0.5
        End Select

        ' Applied to the whole unit; m_LoopNumber is not passed.
        ChangeDOCascadeLinearity(m_UnitNumber, dLinearity)

    End Sub
End Class
