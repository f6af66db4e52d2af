' Lays out and fills three panels of the loop gauge screen: setpoint and display limits, the PWM
' period, and the decimal-place buttons. Each Show routine positions its panel relative to one
' laid out before it (opnlGains and pnlMixSelect, then opnlLimits, then opnlDecPl), so ShowLimits
' must run before ShowDecPlaces, and ShowDecPlaces before ShowPWM. The Fill routines read
' goLoops(m_UnitNumber, m_LoopNumber) and objController only when bHasHdw is set. SetEditEnables
' colours the limit and setpoint boxes by loop type and control mode, and may write fixed limits
' of 0 and 100 to the loop. The decimal buttons change the loop's precision and then redraw
' through FillDecPlaces.
Option Strict Off
Option Explicit On
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsB310Loop.LpType
Imports B310CTRL.clsB310Loop.CtrlMode
Imports B310CTRL.clsB310Loop.TunerTypes
Imports B310CTRL.clsB310Loop.OutputTypes
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports Microsoft.VisualBasic

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

#Region "    Variables"


#End Region

#Region "    Limits"
    '******************************************************************************************
    'LIMITS
    '******************************************************************************************
    Private Sub ShowLimits()
        Dim ioff As Integer
        Dim itop As Integer

        Try
            ioff = 0
            ' itop is the vertical gap in pixels between stacked controls in this panel.
            itop = 2

            ' Box colours and any forced 0/100 limits are applied before the panel is laid out and
            ' shown.
            SetEditEnables()

            opnlLimits.Left = pnlMixSelect.Left
            ' The panel sits 5 pixels below the gains panel, so opnlGains must already be placed;
            ' ShowDecPlaces then stacks its own panel below this one.
            opnlLimits.Top = opnlGains.Top + opnlGains.Height + 5
            opnlLimits.Width = pnlMixSelect.Width
            opnlLimits.Height = 100
            opnlLimits.BorderStyle = BorderStyle.FixedSingle
            opnlLimits.Visible = True

            ' With Option Strict Off, "/" yields a Double that is rounded to even when stored in
            ' the Integer Width; for a width of 301, 150.5 - 10 = 140.5 gives 140.
            lblLimits.Width = opnlLimits.Width / 2 - 10
            lblLimits.Height = 35
            lblLimits.Left = 10 'opnlLimits.Left + 5
            lblLimits.Top = itop
            lblLimits.TextAlign = ContentAlignment.MiddleCenter ' 2
            lblLimits.Font = sHdwUdlFont
            lblLimits.ForeColor = Color.Black
            lblLimits.Text = RM.Rs("LMTS")
            ' Only a positive MaintModeTimer swaps the Limits heading for the FB/FG fields; zero
            ' or a negative value takes the Else branch.
            If MaintModeTimer > 0 Then
                lblLimits.Visible = False
                lblFB.Visible = True
                lblFG.Visible = True
                txtFBand.Visible = True
                txtFGain.Visible = True
            Else
                lblLimits.Visible = True
                lblFB.Visible = False
                lblFG.Visible = False
                txtFBand.Visible = False
                txtFGain.Visible = False
            End If

            ' The low-setpoint row takes its size and position from the gains panel's controls,
            ' not from opnlLimits, so moving those controls moves this row too.
            lblSetLow.Width = opnlGains.Width / 2 - 20
            lblSetLow.Height = 20
            lblSetLow.Left = lblGains.Left
            lblSetLow.Top = lblGains.Top + lblGains.Height + itop
            lblSetLow.TextAlign = ContentAlignment.MiddleCenter ' 2
            lblSetLow.Font = s16Font
            lblSetLow.Text = RM.Rs("STL")
            lblSetLow.ForeColor = Color.Blue

            txtSetLow.Left = lblGains.Left
            txtSetLow.Top = lblSetLow.Top + lblSetLow.Height + itop
            txtSetLow.Height = 30
            txtSetLow.Width = lblSetLow.Width
            txtSetLow.Font = s16Font
            txtSetLow.TextAlign = HorizontalAlignment.Center
            ' The Tag strings on the four limit boxes are "PGain", "IGain", "Norm" and "Dead"; any
            ' code that reads Tag will see these values.
            txtSetLow.Tag = "PGain"

            lblDspLow.Width = lblProportional.Width
            lblDspLow.Height = 20
            lblDspLow.Left = lblGains.Left
            ' The display-low row is placed vertically under txtProportional and sized from
            ' lblProportional.
            lblDspLow.Top = txtProportional.Top + txtProportional.Height + itop
            lblDspLow.TextAlign = ContentAlignment.MiddleCenter ' 2
            lblDspLow.Font = s16Font
            lblDspLow.ForeColor = Color.Blue
            lblDspLow.Text = RM.Rs("STL")

            txtDspLow.Left = lblGains.Left
            txtDspLow.Top = lblDspLow.Top + lblDspLow.Height + itop
            txtDspLow.Height = 30
            txtDspLow.Width = lblProportional.Width
            txtDspLow.Font = s16Font
            txtDspLow.TextAlign = HorizontalAlignment.Center
            txtDspLow.Tag = "IGain"

            lblSetHigh.Width = opnlGains.Width / 2 - 20
            lblSetHigh.Height = 20
            ' The high column lines up with cmdFactory's left edge and with the top of
            ' lblProportional.
            lblSetHigh.Left = cmdFactory.Left
            lblSetHigh.Top = lblProportional.Top
            lblSetHigh.TextAlign = ContentAlignment.MiddleCenter ' 2
            lblSetHigh.Font = s16Font
            lblSetHigh.ForeColor = Color.Blue
            lblSetHigh.Text = RM.Rs("STH")

            txtSetHigh.Left = lblSetHigh.Left
            txtSetHigh.Top = lblSetHigh.Top + lblSetHigh.Height + itop
            txtSetHigh.Height = 30
            txtSetHigh.Width = lblSetHigh.Width
            txtSetHigh.Font = s16Font
            txtSetHigh.TextAlign = HorizontalAlignment.Center
            txtSetHigh.Tag = "Norm"
            ' For ratio loops, fixed English texts replace the resource strings set above, so this
            ' step must come after those assignments.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = RATIO Then
                lblSetLow.Text = "Low Range"
                lblSetHigh.Text = "High Range"
            End If

            lblDspHigh.Width = lblNormal.Width
            lblDspHigh.Height = 20
            lblDspHigh.Left = lblNormal.Left
            lblDspHigh.Top = txtNormal.Top + txtNormal.Height + itop
            lblDspHigh.TextAlign = ContentAlignment.MiddleCenter ' 2
            lblDspHigh.Font = s16Font
            lblDspHigh.ForeColor = Color.Blue
            lblDspHigh.Text = RM.Rs("STH")

            txtDspHigh.Left = lblNormal.Left
            txtDspHigh.Top = lblDspHigh.Top + lblDspHigh.Height + itop
            txtDspHigh.Height = 30
            txtDspHigh.Width = lblNormal.Width
            txtDspHigh.Font = s16Font
            txtDspHigh.TextAlign = HorizontalAlignment.Center
            txtDspHigh.Tag = "Dead"

        Catch ex As Exception
            ' The error is shown with its stack trace and is written to the log file only when a
            ' logger exists.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:Gauge-ShowLimits")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DBG_ERROR, LogTargets.FILE_ONLY, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Every pass first resets the three boxes to white and then greys them case by case. Only
    ''' BackColor changes here; this method sets neither ReadOnly nor Enabled.
    ''' </summary>
    Private Sub SetEditEnables()

        txtSetHigh.BackColor = Color.White
        txtSetLow.BackColor = Color.White
        txtSetpoint.BackColor = Color.White

        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = GM_Level Then

            ' For GM_Level loops in any mode other than Manual, all three boxes turn grey and the
            ' low limit is forced to 0. The high limit is forced to 100 unless output A's device
            ' is 0, or the unit is in "Fermentation" with device 2; in those two cases the high
            ' box turns white again.
            Select Case (goLoops(m_UnitNumber, m_LoopNumber).ControlMode)


                ' In Manual mode the three boxes stay white at this point.
                Case CtrlMode.Manual
                Case Else
                    txtSetHigh.BackColor = Color.LightGray
                    txtSetLow.BackColor = Color.LightGray
                    txtSetpoint.BackColor = Color.LightGray
                    ChangeSetLowLimit((m_UnitNumber), (m_LoopNumber), 0)

                    If goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 0 Then
                        txtSetHigh.BackColor = Color.White
                    ElseIf UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 2 Then
                        txtSetHigh.BackColor = Color.White
                    Else
                        ChangeSetHighLimit((m_UnitNumber), (m_LoopNumber), 100)
                    End If
            End Select
            ' ManualSetProcess turns the setpoint white again unless the device is 3; for example,
            ' a GM_Level loop with device 1 gets limits 0/100 and grey limit boxes, but its
            ' setpoint is white.
            If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CtrlMode.ManualSetProcess And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice <> 3 Then txtSetpoint.BackColor = Color.White

            ' Manual mode skips the Case Else, so this is the only path that forces 0/100 limits
            ' for a Manual loop. It needs the Fermentation unit mode, device 3 and GasMixMode 0.
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CtrlMode.Manual Then
                txtSetLow.BackColor = Color.LightGray
                If goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = 3 And UnitIni(m_UnitNumber).GasMixMode = 0 Then
                    txtSetHigh.BackColor = Color.LightGray
                    txtSetpoint.BackColor = Color.LightGray
                    ChangeSetLowLimit((m_UnitNumber), (m_LoopNumber), 0)
                    ChangeSetHighLimit((m_UnitNumber), (m_LoopNumber), 100)
                End If
            End If
        End If
        ' The setpoint box of a ratio loop is grey in every control mode.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = RATIO Then
            txtSetpoint.BackColor = Color.LightGray
        End If
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = MIX Then
            Select Case (goLoops(m_UnitNumber, m_LoopNumber).ControlMode)

                ' For mix loops in these two modes the setpoint is grey, and the high box is grey
                ' only when GetMixLoopGas returns a positive number; 0 or a negative result leaves
                ' it white.
                Case CtrlMode.ManualLevel, CtrlMode.ManualBaseLevel2
                    txtSetpoint.BackColor = Color.LightGray
                    Dim iGasNum As Integer
                    iGasNum = GetMixLoopGas((m_UnitNumber), (m_LoopNumber))
                    If iGasNum > 0 Then
                        txtSetHigh.BackColor = Color.LightGray
                    End If


            End Select

        End If


    End Sub

    ''' <summary>
    ''' Without hardware, all four boxes show a formatted 0. Each value goes through CStr and then
    ''' FormatDecimal with the unit and loop numbers.
    ''' </summary>
    Private Sub FillLimits()
        Dim dSetHigh, dSetLow As Double
        Dim dDispHigh, dDispLow As Double

        dSetHigh = 0
        dSetLow = 0
        dDispHigh = 0
        dDispLow = 0
        If bHasHdw Then
            dSetLow = goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit
            dSetHigh = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit
            dDispLow = goLoops(m_UnitNumber, m_LoopNumber).DisplayLowLimit
            dDispHigh = goLoops(m_UnitNumber, m_LoopNumber).DisplayHighLimit
        End If
        txtSetLow.Text = FormatDecimal((m_UnitNumber), (m_LoopNumber), CStr(dSetLow))
        txtSetHigh.Text = FormatDecimal((m_UnitNumber), (m_LoopNumber), CStr(dSetHigh))
        txtDspLow.Text = FormatDecimal((m_UnitNumber), (m_LoopNumber), CStr(dDispLow))
        txtDspHigh.Text = FormatDecimal((m_UnitNumber), (m_LoopNumber), CStr(dDispHigh))
    End Sub

#End Region

#Region "    PWM"
    '******************************************************************************************
    'PWM
    '******************************************************************************************
    Private Sub ShowPWM()

        ' With hardware, the panel stays hidden unless output A, output B or the aux output is PWM
        ' and MaintModeTimer is non-zero. Without hardware, the panel is always shown.
        If bHasHdw Then
            If goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA <> PWM Then
                If goLoops(m_UnitNumber, m_LoopNumber).OutputTypeB <> PWM Then
                    ' Because this is a single-line If, both the hide and the Exit Sub run only
                    ' when the aux output is also not PWM.
                    If goLoops(m_UnitNumber, m_LoopNumber).AuxOutType <> PWM Then opnlPWM.Visible = False : Exit Sub
                End If
            End If

            ' This test is for zero, unlike the "> 0" test in ShowLimits, so a negative timer
            ' shows this panel but hides the FB/FG fields.
            If MaintModeTimer = 0 Then
                opnlPWM.Visible = False
                Exit Sub
            End If
        End If

        opnlPWM.Left = opnlDecPl.Left
        ' The panel is stacked 5 pixels below opnlDecPl, so ShowDecPlaces must run first. Its
        ' height is not set here.
        opnlPWM.Top = opnlDecPl.Top + opnlDecPl.Height + 5
        opnlPWM.Width = 200
        opnlPWM.BorderStyle = BorderStyle.FixedSingle
        opnlPWM.Visible = True

        lblPWM.Width = opnlPWM.Width / 2 - 10
        lblPWM.Height = 42
        lblPWM.Left = 10 '+ 5
        lblPWM.Top = 2
        lblPWM.TextAlign = ContentAlignment.MiddleCenter '2
        lblPWM.Text = RM.Rs("PWM")

        lblPWMUnits.Visible = False

        ' The text box sits 2 pixels to the right of its label, with the same top and width.
        txtPWM.Left = lblPWM.Left + lblPWM.Width + 2
        txtPWM.Top = lblPWM.Top
        txtPWM.Height = 40
        txtPWM.Width = lblPWM.Width
        txtPWM.Font = s16Font
        txtPWM.TextAlign = HorizontalAlignment.Center
        txtPWM.Tag = "PWM"

    End Sub

    Private Sub FillPWM()
        Dim dPeriod As Double

        If bHasHdw Then



            ' GM_Level loops take the period shared by the whole unit from the controller; every
            ' other loop uses its own PWMPeriod.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = GM_Level Then
                dPeriod = objController(m_UnitNumber).GasMixPeriod
            Else
                dPeriod = goLoops(m_UnitNumber, m_LoopNumber).PWMPeriod
            End If

            ' The stored period is divided by 1000 before display, so 2500 shows as 2.5. Zero or a
            ' negative period shows as 0.
            If dPeriod > 0 Then
                dPeriod = dPeriod / 1000
            Else : dPeriod = 0

            End If
            ' CStr is used here rather than FormatDecimal, so all digits appear; 1234 shows as
            ' "1.234".
            txtPWM.Text = CStr(dPeriod)

            ' Mix loops also refresh txtMixFlow from the controller's MixTotalFlow. Without
            ' hardware neither box is written and both keep their earlier text.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = MIX Then
                txtMixFlow.Text = FormatDecimal((m_UnitNumber), (m_LoopNumber), CStr(objController(m_UnitNumber).MixTotalFlow))
            End If

        End If
    End Sub

#End Region

#Region "    Decimal Places"
    '******************************************************************************************
    'DECIMAL PLACES
    '******************************************************************************************
    Private Sub ShowDecPlaces()
        Dim ioff As Integer
        Dim itop As Integer

        ioff = 0
        itop = 2

        ' The panel matches the limits panel's width and sits 5 pixels below it. A height of 140
        ' leaves room for two rows of 40-pixel buttons.
        opnlDecPl.Left = opnlLimits.Left
        opnlDecPl.Top = opnlLimits.Top + opnlLimits.Height + 5
        opnlDecPl.Width = opnlLimits.Width
        opnlDecPl.Height = 140
        opnlDecPl.BorderStyle = BorderStyle.FixedSingle
        opnlDecPl.Visible = True

        lblDecPl.Width = opnlDecPl.Width - 10
        lblDecPl.Height = 20
        lblDecPl.Left = 10 '+ 5
        lblDecPl.Top = 2
        lblDecPl.TextAlign = ContentAlignment.MiddleCenter ' 2
        lblDecPl.Font = sUdlFont
        lblDecPl.Text = RM.Rs("DP")

        ' The buttons form a 2x2 grid: 0 and 2 decimals on top, 1 and 3 below. With the label at
        ' top 2 and height 20, the top row starts at 24 and the bottom row at 24+40+2+20 = 86,
        ' which ends at 126, inside 140.
        cmdDec0.Top = lblDecPl.Top + lblDecPl.Height + itop
        cmdDec0.Height = 40
        ' For a panel width of 301, 150.5 - 16 = 134.5, which rounds to even and gives a width of
        ' 134.
        cmdDec0.Width = (opnlDecPl.Width / 2) - 16
        cmdDec0.Left = lblDecPl.Left ' opnlDecPl.Left + 5
        cmdDec0.TextAlign = ContentAlignment.MiddleCenter ' 2
        cmdDec0.Font = s16Font
        cmdDec0.ForeColor = clrCmdFore
        cmdDec0.BackColor = clrCmdBack
        ' Each caption shows a sample number with the precision that button selects.
        cmdDec0.Text = "0000"

        cmdDec1.Top = cmdDec0.Top + cmdDec0.Height + itop + 20
        cmdDec1.Height = 40
        cmdDec1.Width = (opnlDecPl.Width / 2) - 16
        cmdDec1.Left = lblDecPl.Left '+ 5
        cmdDec1.TextAlign = ContentAlignment.MiddleCenter ' 2
        cmdDec1.Font = s16Font
        cmdDec1.ForeColor = clrCmdFore
        cmdDec1.BackColor = clrCmdBack
        cmdDec1.Text = "000.0"

        cmdDec2.Top = lblDecPl.Top + lblDecPl.Height + itop
        cmdDec2.Height = 40
        cmdDec2.Width = (opnlDecPl.Width / 2) - 16
        ' The right column starts 8 pixels (itop + 6) past the right edge of the left column.
        cmdDec2.Left = cmdDec0.Left + cmdDec0.Width + itop + 6
        cmdDec2.TextAlign = ContentAlignment.MiddleCenter ' 2
        cmdDec2.Font = s16Font
        cmdDec2.ForeColor = clrCmdFore
        cmdDec2.BackColor = clrCmdBack
        cmdDec2.Text = "00.00"

        cmdDec3.Top = cmdDec2.Top + cmdDec2.Height + itop + 20
        cmdDec3.Height = 40
        cmdDec3.Width = (opnlDecPl.Width / 2) - 16
        cmdDec3.Left = cmdDec2.Left '+ 5
        cmdDec3.TextAlign = ContentAlignment.MiddleCenter ' 2
        cmdDec3.Font = s16Font
        cmdDec3.ForeColor = clrCmdFore
        cmdDec3.BackColor = clrCmdBack
        cmdDec3.Text = "0.000"

    End Sub

    ''' <summary>
    ''' Each decimal button passes its fixed count (0 to 3) to ChangeDecimalPlaces and then calls
    ''' FillDecPlaces, so the screen shows the new precision. Errors are reported as they are in
    ''' ShowLimits.
    ''' </summary>
    Private Sub cmdDec0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDec0.Click
        Try
            ChangeDecimalPlaces((m_UnitNumber), (m_LoopNumber), 0)
            FillDecPlaces()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:Hardware-cmdDec0")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DBG_ERROR, LogTargets.FILE_ONLY, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Selects one decimal place, then redraws.
    ''' </summary>
    Private Sub cmdDec1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDec1.Click
        Try
            ChangeDecimalPlaces((m_UnitNumber), (m_LoopNumber), 1)
            FillDecPlaces()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:Hardware-cmdDec1")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DBG_ERROR, LogTargets.FILE_ONLY, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Selects two decimal places, then redraws.
    ''' </summary>
    Private Sub cmdDec2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDec2.Click
        Try
            ChangeDecimalPlaces((m_UnitNumber), (m_LoopNumber), 2)
            FillDecPlaces()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:Hardware-cmdDec2")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DBG_ERROR, LogTargets.FILE_ONLY, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Selects three decimal places, then redraws.
    ''' </summary>
    Private Sub cmdDec3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDec3.Click
        Try
            ChangeDecimalPlaces((m_UnitNumber), (m_LoopNumber), 3)
            FillDecPlaces()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:Hardware-cmdDec3")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.DBG_ERROR, LogTargets.FILE_ONLY, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub


#End Region


End Class
