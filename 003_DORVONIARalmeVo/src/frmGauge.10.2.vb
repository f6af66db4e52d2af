' Handles the gauge screen's setting edits and bar graphs for one controller loop, chosen by
' m_UnitNumber and m_LoopNumber into goLoops. Each setting text box opens a modal frmInNumber in
' the same order: set the target control, the unit and loop, a change-item code and sometimes
' limits, then the current caption and value; show it and dispose it. The set-high handler also
' reads the loop's SPHighLimit after the dialog closes, to update a CO2 multiplier or OutputMult
' for certain loop and mixer setups. UpdateBarGraphs turns the setpoint, CV and output labels into
' bar positions, and Timer1 runs only while the form is active.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Math
Imports B310CTRL

Partial Public Class frmGauge
  Inherits System.Windows.Forms.Form

#Region "Local Variables"

#End Region

#Region "Display Gas Levels"
  ''' <summary>
  ''' Highlights the one decimal-place button (0 to 3) that matches the loop's DecimalPlaces. iGases
  ''' starts at 255, so when bHasHdw is False, or the loop reports a value outside 0 to 3, no Case
  ''' matches and all four buttons keep the normal colours.
  ''' </summary>
  Private Sub FillDecPlaces()
    Dim iGases As Integer = 255
    Try
      If bHasHdw Then iGases = goLoops(m_UnitNumber, m_LoopNumber).DecimalPlaces
      ' All four buttons are reset first so that after the Select at most one stays highlighted,
      ' even when the loop's value has changed since the last call.
      cmdDec0.BackColor = clrCmdBack
      cmdDec0.ForeColor = clrCmdFore
      cmdDec1.BackColor = clrCmdBack
      cmdDec1.ForeColor = clrCmdFore
      cmdDec2.BackColor = clrCmdBack
      cmdDec2.ForeColor = clrCmdFore
      cmdDec3.BackColor = clrCmdBack
      cmdDec3.ForeColor = clrCmdFore
      Select Case iGases
        Case 0 : cmdDec0.BackColor = clrCmdSelBack : cmdDec0.ForeColor = clrcmdSelFore
        Case 1 : cmdDec1.BackColor = clrCmdSelBack : cmdDec1.ForeColor = clrcmdSelFore
        Case 2 : cmdDec2.BackColor = clrCmdSelBack : cmdDec2.ForeColor = clrcmdSelFore
        Case 3 : cmdDec3.BackColor = clrCmdSelBack : cmdDec3.ForeColor = clrcmdSelFore
      End Select
    Catch ex As Exception
      ' Errors go to the user as message plus stack trace, and then to the file log only when
      ' EvLogger exists; the empty Then branch is how the Nothing case is skipped.
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Hardware-FillDecPlaces")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub


  ''' <summary>
  ''' Edits the PWM value. It is the only handler here besides txtNormal that sets limits, here 1 to
  ''' 60000, before the dialog is shown.
  ''' </summary>
  Private Sub txtPWM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM.Click
    Dim frmCtlModal As New frmInNumber
    Dim sCaption As String = ""
    Try
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtPWM) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      ' The change-item code tells frmInNumber which loop setting is being edited. Each text box
      ' in this form uses its own code from 1 to 9 (PWM 5, normal 8, deadband 9, integral 7,
      ' proportional 6, set low 1, set high 2, display high 4, display low 3), so copying a
      ' handler means changing this number.
      frmCtlModal.SetChangeItem(5)
      frmCtlModal.SetLimits(1, 60000)
      sCaption = Me.lblPWM.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtPWM.Text)
      ' ShowDialog blocks until the user closes the entry form, so Dispose runs only after any new
      ' value has been written back through the master control.
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-TextPWMClick")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try

  End Sub


  ''' <summary>
  ''' Opens the entry dialog only for humidity, humidity DL and temperature loops, with limits 1 to
  ''' 10000. For any other loop type the dialog is created and disposed without being shown, so a
  ''' click does nothing visible.
  ''' </summary>
  Private Sub txtNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNormal.Click
    Try
      Dim sCaption As String = ""
      Dim frmCtlModal As New frmInNumber
      ' Unlike FillDecPlaces, this reads goLoops without checking bHasHdw; any failure to reach
      ' the loop ends in the Catch below.
      Dim lt As Integer = CInt(goLoops(m_UnitNumber, m_LoopNumber).LoopType)
      Select Case lt
        Case clsB310Loop.LpType.Loop_Humidity, clsB310Loop.LpType.LOOP_HumidityDL, clsB310Loop.LpType.Loop_Temp
          frmCtlModal.Visible = False
          'hide form until data is populated
          frmCtlModal.SetMasterCtl(Me.txtNormal) 'fill in text field
          frmCtlModal.SetUnitLoop(Me.m_UnitNumber, Me.m_LoopNumber)
          frmCtlModal.SetChangeItem(8)
          sCaption = Me.lblNormal.Text
          frmCtlModal.SetExistingValue(sCaption, Me.txtNormal.Text)
          frmCtlModal.SetLimits(1, 10000)
          frmCtlModal.ShowDialog()
      End Select
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-NormalClick")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try

  End Sub

  Private Sub txtDeadband_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeadband.TextChanged

  End Sub

  ''' <summary>
  ''' Deadband, integral, proportional, set low, set high and both display limits call no SetLimits,
  ''' so the entry form applies whatever range it holds by default.
  ''' </summary>
  Private Sub txtDeadband_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeadband.Click
    Dim sCaption As String = ""
    Dim frmCtlModal As New frmInNumber
    Try
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtDeadband) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(9)
      sCaption = Me.lblDeadBand.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtDeadband.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-Hardware")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  Private Sub txtIntegral_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIntegral.TextChanged

  End Sub

  Private Sub txtIntegral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIntegral.Click
    Dim sCaption As String = ""
    Dim frmCtlModal As New frmInNumber
    Try
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtIntegral) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(7)
      sCaption = Me.lblIntegral.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtIntegral.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-Integral Click")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  Private Sub txtProportional_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProportional.TextChanged

  End Sub

  Private Sub txtProportional_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProportional.Click
    Try
      Dim sCaption As String = ""
      Dim frmCtlModal As New frmInNumber
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtProportional) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(6)
      sCaption = Me.lblProportional.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtProportional.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-txtProportional-Click")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Edits the low setpoint unless the box has been grayed out. The GoTo jumps past the Try to the
  ''' Outtahere label, so no dialog is created or shown.
  ''' </summary>
  Private Sub txtSetLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetLow.Click
    Dim sCaption As String = ""
    Dim frmCtlModal As New frmInNumber
    Dim iLT As Integer
    Dim iGases As Integer = 3 '(1=H 2=N2 3=O2) 'default to 3 gases (O2), 1 gas wet 0
    Try
      ' Color.Equals also compares whether the colour is a named known colour, so only a BackColor
      ' set to Color.LightGray itself counts as grayed; one built from the same ARGB value does
      ' not.
      If txtSetLow.BackColor.Equals(Color.LightGray) Then GoTo Outtahere 'if this textfield is grayed out just exit
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtSetLow) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(1)
      sCaption = Me.lblSetLow.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtSetLow.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-SetLowClick")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
Outtahere:
  End Sub

  Private Sub txtSetHigh_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetHigh.TextChanged

  End Sub

  ''' <summary>
  ''' Edits the high setpoint and then, based on the loop's type and the controller's gas hardware,
  ''' copies the new SPHighLimit into dependent multipliers. These follow-up steps read SPHighLimit
  ''' after ShowDialog returns, so they must stay below the dialog to use the value just entered.
  ''' </summary>
  Private Sub txtSetHigh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetHigh.Click
    Dim sCaption As String = ""
    Dim frmCtlModal As New frmInNumber
    Dim iLT As Integer
    Dim iBaseGas As Integer = 0
    Dim iGases As Integer = 3 '(1=H 2=N2 3=O2) 'default to 3 gases (O2), 1 gas wet 0
    Dim iMixMode As Integer
    Dim bFrac As Byte
    Dim iFracGases As Integer
    Try
      If txtSetHigh.BackColor.Equals(Color.LightGray) Then GoTo Outtahere 'if this textfield is grayed out just exit
      iLT = CInt(goLoops(m_UnitNumber, m_LoopNumber).LoopType)

      ' iBaseGas comes from GetMixLoopGas. For a gas-mixer loop whose OutputADevice is 0, it is
      ' forced to 0 so that the CO2 multiplier step below runs.
      iBaseGas = GetMixLoopGas(m_UnitNumber, m_LoopNumber)
      If goLoops(m_UnitNumber, m_LoopNumber).LoopType = B310CTRL.clsB310Loop.LpType.Loop_GasMixer And _
          goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 0 Then
        iBaseGas = 0 'H flag was returning wrong value, send it back in to wet Base Gas
      End If

      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtSetHigh) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(2)
      sCaption = Me.lblSetHigh.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtSetHigh.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()

      ' Only when the base gas is 0 and the loop is in O2, N2 or Recirc_10 control mode is the CO2
      ' multiplier recomputed from the new high limit. VB's And and Or evaluate every operand, so
      ' ControlMode is read up to three times even when iBaseGas is not 0.
      If iBaseGas = 0 And (goLoops(m_UnitNumber, m_LoopNumber).ControlMode = clsB310Loop.ContMode.Loop_O2_Cont Or _
                           goLoops(m_UnitNumber, m_LoopNumber).ControlMode = clsB310Loop.ContMode.Loop_N2_Cont Or _
                           goLoops(m_UnitNumber, m_LoopNumber).ControlMode = clsB310Loop.ContMode.LOOP1_Recirc_10) Then
        ChangeCO2Multiplier(m_UnitNumber, m_LoopNumber, goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit)
      End If

      'multiply leveller loops by the amount of spHigLimit so the CO2 loops work correctly
      iMixMode = objController(m_UnitNumber).GasMixMode

      ' TMFCByte of hardware module 5 is mapped to a count of fraction gases. 0 and 15 give 0. 4
      ' is special-cased to 4, where the formula would give 2. Any other value gives integer
      ' division by 4 plus 1, e.g. 1 to 3 give 1, 8 gives 3 and 12 gives 4.
      bFrac = objController(m_UnitNumber).HdwModules(5).TMFCByte
      Select Case bFrac
        Case 0, 15
          iFracGases = 0 'no CO2 or N2
        Case 4
          iFracGases = 4  ' 4 fracs
        Case Else
          iFracGases = (bFrac \ 4) + 1
      End Select

      ' OutputMult takes the new SPHighLimit in four setups: a gas mixer with OutputADevice 0; a
      ' mixer in mix mode 5 on input device 7; a mixer in mode 1 with 4 fraction gases on input
      ' device 7; or a mixer in mode 1 with 3 fraction gases on input device 6. For example, mode
      ' 1 with TMFCByte 8 gives 3 fraction gases, so input device 6 qualifies.
      If (iLT = clsB310Loop.LpType.Loop_GasMixer And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 0) Or _
         (iLT = clsB310Loop.LpType.Loop_Mixer And iMixMode = 5 And goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 7) Or _
         (iLT = clsB310Loop.LpType.Loop_Mixer And iMixMode = 1 And iFracGases = 4 And goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 7) Or _
         (iLT = clsB310Loop.LpType.Loop_Mixer And iMixMode = 1 And iFracGases = 3 And goLoops(m_UnitNumber, m_LoopNumber).InputDevice = 6) Then
        goLoops(m_UnitNumber, m_LoopNumber).OutputMult = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit
      End If
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-SetHighClick")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
Outtahere:
  End Sub

  Private Sub txtDspHigh_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDspHigh.TextChanged

  End Sub

  Private Sub txtDspHigh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDspHigh.Click
    Try
      Dim sCaption As String = ""
      Dim frmCtlModal As New frmInNumber
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtDspHigh) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(4)
      sCaption = Me.lblDspHigh.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtDspHigh.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-DispHighClick")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  Private Sub txtDspLow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDspLow.TextChanged

  End Sub

  Private Sub txtDspLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDspLow.Click
    Try
      Dim sCaption As String = ""
      Dim frmCtlModal As New frmInNumber
      frmCtlModal.Visible = False
      'hide form until data is populated
      frmCtlModal.SetMasterCtl(Me.txtDspLow) 'fill in text field
      frmCtlModal.SetUnitLoop(Me.m_UnitNumber, m_LoopNumber)
      frmCtlModal.SetChangeItem(3)
      sCaption = Me.lblDspLow.Text
      frmCtlModal.SetExistingValue(sCaption, Me.txtDspLow.Text)
      frmCtlModal.ShowDialog()
      frmCtlModal.Dispose()
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-DspLowClick")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  Private Sub txtFocus_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFocus.TextChanged

  End Sub

  ''' <summary>
  ''' Scales the setpoint and CV labels to 0 to 100 percent of their limit labels and drives three
  ''' bar panels. Val reads the leading number of each label, and non-numeric text gives 0.
  ''' </summary>
  Private Sub UpdateBarGraphs()
    Dim dBarHigh As Double
    Dim dBarLow As Double
    Dim dBarDiff As Double
    Dim dPerc As Double
    Try
      'Setpoint Update
      dBarHigh = Val(Me.lblSetHighLim.Text)
      dBarLow = Val(Me.lblSetLowLim.Text)
      ' Loop type 12 ignores the limit labels, uses 0 to 100, and rewrites the labels to match, so
      ' the displayed limits agree with the bar.
      If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 12 Then  'force limits to 100
        dBarHigh = 100.0
        dBarLow = 0
        Me.lblSetHighLim.Text = "100.0"
        Me.lblSetLowLim.Text = "0.0"
      End If
      dBarDiff = dBarHigh - dBarLow 'Diff
      ' A zero or inverted range would divide by zero or reverse the bar, so the bar shows 0.
      ' Otherwise the result is clamped. For example, with low 0, high 200 and setpoint 50, (50 -
      ' 0) / 200 * 100 gives 25; a setpoint of 250 would give 125 and is clamped to 100.
      If dBarDiff > 0.0 Then
        dPerc = (Val(Me.lblSet2.Text) - dBarLow) / dBarDiff * 100.0
        If dPerc < 0.0 Then dPerc = 0.0 Else If dPerc > 100.0 Then dPerc = 100.0
      Else : dPerc = 0.0
      End If
      UpdateBar(pnlSetpoint, dPerc)

      'CV Update 
      dBarHigh = Val(Me.lblCVHighLim.Text)
      dBarLow = Val(Me.lblCVLowLim.Text)
      ' The CV bar repeats the setpoint steps, including the loop type 12 override and the clamp
      ' to 0 to 100.
      If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 12 Then  'force limits to 100
        dBarHigh = 100.0
        dBarLow = 0
        Me.lblCVLowLim.Text = "0.0"
        Me.lblCVHighLim.Text = "100.0"
      End If
      dBarDiff = dBarHigh - dBarLow 'Diff
      If dBarDiff > 0.0 Then
        dPerc = (Val(Me.lblCV2.Text) - dBarLow) / dBarDiff * 100.0
        If dPerc < 0.0 Then dPerc = 0.0 Else If dPerc > 100.0 Then dPerc = 100.0
      Else : dPerc = 0.0
      End If
      UpdateBar(pnlCV, dPerc)

      'Out/ Update
      Dim sgn As Integer
      ' For loop type 7 when iCtlMode is not 1, the output is scaled against the setpoint limits
      ' rather than read as a percentage. For example, with low 0, high 50 and output 10, 100 * 10
      ' / 50 gives 20. This branch uses the literal caption "Out", while the other branch uses the
      ' localized resource text.
      If goLoops(m_UnitNumber, m_LoopNumber).LoopType = 7 And iCtlMode <> 1 Then
        ' Style 7 loop means a lvl 2 tune loop (non-auto mode)
        ' so keep the OUT array >> show the value & label "OUT"
        dBarDiff = Val(lblSetHighLim.Text) - Val(lblSetLowLim.Text)
        If dBarDiff <> 0.0 Then sgn = CInt(100.0 * (Val(lblOut2.Text) - Val(lblSetLowLim.Text)) / dBarDiff) Else sgn = 0
        lblOut.Text = "Out"
        lblSetptUnits.Text = "( " & lblUnits.Text & " )"
      Else
        lblOut.Text = Globals.RM.Rs("OUT")
        ' CInt raises an exception on non-numeric text, unlike Val, so a blank or bad output label
        ' ends in the Catch and the bar is not updated.
        sgn = CInt(lblOut2.Text)
        ' When iOutAction is above 2, an output of -100 to 100 is mapped onto a bar centred at 50:
        ' 0 gives 50, 40 gives 70, -40 gives 30, and 150 is capped at 100 and gives 100. CInt
        ' rounds halves to even, so 25 gives 62.5, which becomes 62.
        If Me.iOutAction > 2 Then
          If sgn = 0 Then
            sgn += 50
          ElseIf sgn > 0 Then
            If sgn > 100 Then sgn = 100
            sgn = CInt(sgn / 2 + 50)
          ElseIf sgn < 0 Then
            If sgn < -100 Then sgn = -100
            sgn = CInt(50 - (sgn * -1) / 2)
          End If
        End If
      End If
      UpdateBar(pnlOut, sgn)
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-UpdateBarGraphs")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  ''' <summary>
  ''' The wet-off, wet-on and foam buttons each pass a fixed mode code to ChangeCtlMode: 5, 4 and 3.
  ''' </summary>
  Private Sub cmdWetOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWetOff.Click
    Try
      ChangeCtlMode(5)
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  Private Sub cmdWetOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWetOn.Click
    Try
      ChangeCtlMode(4)
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try
  End Sub

  Private Sub cmdFoam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFoam.Click
    Try
      ChangeCtlMode(3)
    Catch ex As Exception
      MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmdOFF")
      If EvLogger Is Nothing Then
      Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Error, clsNBSEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
      End If
    End Try

  End Sub

  ''' <summary>
  ''' Each activation logs a status entry when EvLogger exists and restarts Timer1. Deactivate
  ''' disables the timer again, so its ticks happen only while this form is the active window.
  ''' </summary>
  Private Sub frmGauge_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    If EvLogger Is Nothing Then
    Else : EvLogger.LogEvent(clsNBSEventLogger.LogType.Status, clsNBSEventLogger.LogTargets.File, "frmGauge Activate")
    End If
    Timer1.Enabled = True
    Timer1.Start()
  End Sub

  Private Sub frmGauge_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
    Timer1.Enabled = False
  End Sub

  Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint

  End Sub

#End Region


End Class
