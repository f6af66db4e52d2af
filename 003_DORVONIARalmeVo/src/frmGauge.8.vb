Option Strict Off
Option Explicit On
Imports B310CTRL.clsB310Loop

Partial Public Class frmGauge
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region


	''' <summary>
	''' Lays out the limits panel and its four label/textbox pairs, but most positions are copied
	''' from controls in the gains panel (lblGains, txtProportional, lblNormal, cmdFactory), so that
	''' panel must already be laid out or these rows land in the wrong place.
	''' </summary>
	Private Sub ShowLimits()
		Try
			Dim labelleft, labeltop As Integer
            labelleft = 0
            labeltop = 2

            ' Runs first so the white/grey edit colours are settled before the boxes are shown; it
            ' can also push new set limits to the loop.
            Call SetEditEnables()

			' The panel sits 30 px inside the right edge: with a form width of 800, Left is 520
			' and the 250 px panel ends at 770.
			opnlLimits.Left = Me.Width - 280
            opnlLimits.Top = opnlGains.Top + opnlGains.Height + 5
            opnlLimits.Width = 250
            opnlLimits.Height = 100
            opnlLimits.BorderStyle = BorderStyle.FixedSingle
            opnlLimits.Visible = True

            ' Half the panel less 10, e.g. 250 / 2 - 10 = 115; the Double result is narrowed to
            ' Integer implicitly under Option Strict Off.
            lblLimits.Width = opnlLimits.Width / 2 - 10
            lblLimits.Height = 35
            lblLimits.Left = 10
            lblLimits.Top = labeltop
            lblLimits.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblLimits.Font = sHdwUdlFont
            lblLimits.ForeColor = Color.Black
            lblLimits.Text = RM.Rs("LMTS")
            ' A nonzero MaintModeTimer swaps the heading for the txtFBand/txtFGain pair; at zero
            ' only the heading shows.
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

            ' Width comes from opnlGains rather than opnlLimits, so resizing the gains panel also
            ' resizes these limit boxes.
            lblSetLow.Width = opnlGains.Width / 2 - 20
            lblSetLow.Height = 20
            lblSetLow.Left = lblGains.Left
            lblSetLow.Top = lblGains.Top + lblGains.Height + labeltop
            lblSetLow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblSetLow.Font = s16Font
            lblSetLow.Text = RM.Rs("STL")
            lblSetLow.ForeColor = Color.Blue

            txtSetLow.Left = lblGains.Left
            txtSetLow.Top = lblSetLow.Top + lblSetLow.Height + labeltop
            txtSetLow.Height = 30
            txtSetLow.Width = lblSetLow.Width
            txtSetLow.Font = s16Font
            txtSetLow.TextAlign = HorizontalAlignment.Center
            txtSetLow.Tag = "PGain"

            ' The display-low row is stacked under txtProportional and takes its width, keeping it
            ' in the same column as the set-low row.
            lblDspLow.Width = lblProportional.Width
            lblDspLow.Height = 20
            lblDspLow.Left = lblGains.Left
            lblDspLow.Top = txtProportional.Top + txtProportional.Height + labeltop
            lblDspLow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblDspLow.Font = s16Font
            lblDspLow.ForeColor = Color.Blue
            lblDspLow.Text = RM.Rs("STL")

            txtDspLow.Left = lblGains.Left
            txtDspLow.Top = lblDspLow.Top + lblDspLow.Height + labeltop
            txtDspLow.Height = 30
            txtDspLow.Width = lblProportional.Width
            txtDspLow.Font = s16Font
            txtDspLow.TextAlign = HorizontalAlignment.Center
            txtDspLow.Tag = "IGain"

            ' The set-high column is aligned left with cmdFactory and top with lblProportional,
            ' giving a second column beside the low values.
            lblSetHigh.Width = opnlGains.Width / 2 - 20
            lblSetHigh.Height = 20
            lblSetHigh.Left = cmdFactory.Left
            lblSetHigh.Top = lblProportional.Top
            lblSetHigh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblSetHigh.Font = s16Font
            lblSetHigh.ForeColor = Color.Blue
            lblSetHigh.Text = RM.Rs("STH")

            txtSetHigh.Left = lblSetHigh.Left
            txtSetHigh.Top = lblSetHigh.Top + lblSetHigh.Height + labeltop
            txtSetHigh.Height = 30
            txtSetHigh.Width = lblSetHigh.Width
            txtSetHigh.Font = s16Font
            txtSetHigh.TextAlign = HorizontalAlignment.Center
            txtSetHigh.Tag = "Norm"

            ' Setpoint loops replace the resource text with fixed captions; this must come after
            ' the RM.Rs assignments above or those would overwrite it.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_ANALOG Then
                lblSetLow.Text = "Low Range"
                lblSetHigh.Text = "High Range"
            End If

            ' The display-high pair follows lblNormal's position and width and sits below
            ' txtNormal.
            lblDspHigh.Width = lblNormal.Width
            lblDspHigh.Height = 20
            lblDspHigh.Left = lblNormal.Left
            lblDspHigh.Top = txtNormal.Top + txtNormal.Height + labeltop
            lblDspHigh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblDspHigh.Font = s16Font
            lblDspHigh.ForeColor = Color.Blue
            lblDspHigh.Text = RM.Rs("STH")

            txtDspHigh.Left = lblNormal.Left
            txtDspHigh.Top = lblDspHigh.Top + lblDspHigh.Height + labeltop
            txtDspHigh.Height = 30
            txtDspHigh.Width = lblNormal.Width
            txtDspHigh.Font = s16Font
            txtDspHigh.TextAlign = HorizontalAlignment.Center
            txtDspHigh.Tag = "Dead"
		Catch excep As System.Exception
			MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "ERROR:Gauge-ShowLimits")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.All, excep.Message & excep.StackTrace)
            End If
		Finally
		End Try
	End Sub

	''' <summary>
	''' Output A device numbers of a gas mix loop: the solenoid, the gas and the aux device (the
	''' same devices 0, 2 and 3 the other gauge version tests).
	''' </summary>
	Private Const SOleenDev As Integer = 0
	Private Const SGasDev As Integer = 2
	Private Const SAuxDev As Integer = 3
	''' <summary>
	''' White marks a limit or setpoint box as editable and LightGray as not. All three start white
	''' and are greyed per loop type and mode, and in some cases the loop's set limits are also
	''' forced to 0 and 100 through ChangeSetLowLimit and ChangeSetHighLimit.
	''' </summary>
	Private Sub SetEditEnables()  'if the unit's ctrl mode and valve setup permit it, enables the setpoint edit display
		Dim controlmode As Integer
        txtSetHigh.BackColor = Color.White
        txtSetLow.BackColor = Color.White
        txtSetpoint.BackColor = Color.White

        ' Example: a gas mix loop not in cmModule mode whose output A is neither SOleenDev nor
        ' SGasDev under "Fermentation" ends with all three boxes grey, the low limit 0 and the
        ' high limit 100.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
            controlmode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode
            If controlmode <> CM_MANUAL Then
                txtSetHigh.BackColor = Color.LightGray
                txtSetLow.BackColor = Color.LightGray
                txtSetpoint.BackColor = Color.LightGray
                ' The low limit is forced to 0 whenever the mode is not cmModule, even in the
                ' branches below that leave the high box white.
                ChangeSetLowLimit(m_UnitNumber, m_LoopNumber, 0)
                If goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = SOleenDev Then
                    txtSetHigh.BackColor = Color.White
                ElseIf UnitIni(m_UnitNumber).ControlMode = "Fermentation" And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = SGasDev Then
                    txtSetHigh.BackColor = Color.White
                Else
                    ChangeSetHighLimit(m_UnitNumber, m_LoopNumber, 100)
                End If
            End If
            ' Runs after the greying above, so in cmQUAVOVEX mode the setpoint box turns white
            ' again unless output A is SAuxDev.
            If controlmode = CM_4GAS And goLoops(m_UnitNumber, m_LoopNumber).OutputADevice <> SAuxDev Then txtSetpoint.BackColor = Color.White
            ' In "Fermentation" with cmModule the low box is greyed but its limit is not changed;
            ' only the SAuxDev case with GasMixMode 0 forces both limits.
            If UnitIni(m_UnitNumber).ControlMode = "Fermentation" And controlmode = CM_MANUAL Then
                txtSetLow.BackColor = Color.LightGray
                'if dead any gas = 0 then disable setpoint high edit
                If goLoops(m_UnitNumber, m_LoopNumber).OutputADevice = SAuxDev And UnitIni(m_UnitNumber).GasMixMode = 0 Then
                    txtSetHigh.BackColor = Color.LightGray
                    txtSetpoint.BackColor = Color.LightGray
                    ChangeSetLowLimit(m_UnitNumber, m_LoopNumber, 0)
                    ChangeSetHighLimit(m_UnitNumber, m_LoopNumber, 100)
                End If
            End If
        End If
        ' For setpoint loops the setpoint box is always grey, whatever happened above.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_ANALOG Then
            txtSetpoint.BackColor = Color.LightGray
        End If
        ' For mixed gas loops in cmMix or cmCircRun the setpoint is greyed, and the high limit too
        ' when GetMixLoopGas returns a positive value; zero or negative leaves it white.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_MIX Then
            controlmode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode
            If controlmode = CM_MIX Or controlmode = CM_SPARGE Then
                txtSetpoint.BackColor = Color.LightGray
                Dim gas As Integer
                gas = GetMixLoopGas(m_UnitNumber, m_LoopNumber)
                If gas > 0 Then
                    txtSetHigh.BackColor = Color.LightGray
                End If
            End If
        End If
	End Sub

	''' <summary>
	''' Copies the loop's limits into the four boxes: txtSetLow gets SPLowLimit, txtSetHigh gets
	''' SPHighLimit, txtDspLow gets DisplayLowLimit and txtDspHigh gets DisplayHighLimit, whatever
	''' the local variable names suggest.
	''' </summary>
	Private Sub FillLimits()
		Dim setlowlim, setlow, highlim, high As Double
        setlowlim = 0
        setlow = 0
        highlim = 0
        high = 0
        ' Without hardware (bHasHdw False) every value stays 0, so each box shows zero formatted
        ' through FormatDecimal.
        If bHasHdw Then

            setlow = goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit
            setlowlim = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit

            high = goLoops(m_UnitNumber, m_LoopNumber).DisplayLowLimit
            highlim = goLoops(m_UnitNumber, m_LoopNumber).DisplayHighLimit

        End If
            txtSetLow.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, setlow)
            txtSetHigh.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, setlowlim)

            txtDspLow.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, high)
            txtDspHigh.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, highlim)

	End Sub

	''' <summary>
	''' Shows the PWM period panel only when any of outputs A, B or aux is VlvPWM and MaintModeTimer
	''' is nonzero. Without hardware the check is skipped and the panel is always shown. It is
	''' placed under opnlDecPl, so ShowDecPlaces must have run first.
	''' </summary>
	Private Sub ShowPWM()
		If bHasHdw Then
			Dim type As Integer
            type = goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA
            ' Checks fall through in order: if A is not PWM try B, then aux; e.g. A analog and B
            ' PWM gives VlvPWM and aux is never read.
            If type <> OutType.PWM Then type = goLoops(m_UnitNumber, m_LoopNumber).OutputTypeB
            If type <> OutType.PWM Then type = goLoops(m_UnitNumber, m_LoopNumber).AuxOutType
            ' Either condition alone hides the panel, and Exit Sub skips the layout below.
            If type <> OutType.PWM Or MaintModeTimer = 0 Then
                opnlPWM.Visible = False
                Exit Sub
            End If
        End If
        opnlPWM.Left = opnlDecPl.Left
        opnlPWM.Top = opnlDecPl.Top + opnlDecPl.Height + 5
        opnlPWM.Width = 200
        opnlPWM.BorderStyle = BorderStyle.FixedSingle
        opnlPWM.Visible = True

        ' With the 200 px panel the label is 90 px wide at Left 10, so txtPWM starts at 10 + 90 +
        ' 2 = 102 and ends at 192, inside the border.
        lblPWM.Width = opnlPWM.Width / 2 - 10
        lblPWM.Height = 42
        lblPWM.Left = 10
        lblPWM.Top = 2
        lblPWM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        lblPWM.Text = RM.Rs("PWM")
        lblPWMUnits.Visible = False

        txtPWM.Left = lblPWM.Left + lblPWM.Width + 2
        txtPWM.Top = lblPWM.Top
        txtPWM.Height = 40
        txtPWM.Width = lblPWM.Width
        txtPWM.Font = s16Font
        txtPWM.TextAlign = HorizontalAlignment.Center
        txtPWM.Tag = "PWM"
    End Sub

    ''' <summary>
    ''' Reads the period from the controller's GasMixPeriod for gas mix loops, otherwise from the
    ''' loop's PWMPeriod, and divides it by 1000: 2500 shows as 2.5, while zero or negative shows 0.
    ''' </summary>
    Private Sub FillPWM()
        If bHasHdw Then
            Dim period As Double
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_GAS Then
                period = objController(m_UnitNumber).GasMixPeriod
            Else
                period = goLoops(m_UnitNumber, m_LoopNumber).PWMPeriod
            End If
            If period > 0 Then
                period = period / 1000
            Else
                period = 0
            End If
            ' The Double is converted to text implicitly using the current culture, not
            ' FormatDecimal, so the decimal-places setting does not apply to this box.
            txtPWM.Text = period

            ' Total mix flow is filled only for mixed gas loops, formatted through FormatDecimal;
            ' for other loop types txtMixFlow is left untouched.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_MIX Then
                txtMixFlow.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, objController(m_UnitNumber).MixTotalFlow)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Places the decimal-places panel directly below opnlLimits, so ShowLimits must run first. The
    ''' four buttons form a 2x2 grid: 0 and 1 places on the left, 2 and 3 on the right.
    ''' </summary>
    Private Sub ShowDecPlaces()
        Dim labelleft, labeltop As Integer
        labelleft = 0
        labeltop = 2

        opnlDecPl.Left = opnlLimits.Left
        opnlDecPl.Top = opnlLimits.Top + opnlLimits.Height + 5
        opnlDecPl.Width = 200
        opnlDecPl.Height = 80
        opnlDecPl.BorderStyle = BorderStyle.FixedSingle
        opnlDecPl.Visible = True

        lblDecPl.Width = opnlDecPl.Width - 10
        lblDecPl.Height = 20
        lblDecPl.Left = 10
        lblDecPl.Top = 2
        lblDecPl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        lblDecPl.Font = sUdlFont
        lblDecPl.Text = RM.Rs("DP")

        ' Rows: the label ends at 2 + 20 = 22, the first button row starts at 24 and the second at
        ' 24 + 20 + 2 = 46, ending at 66 inside the 80 px panel.
        cmdDec0.Top = lblDecPl.Top + lblDecPl.Height + labeltop
        cmdDec0.Height = 20
        cmdDec0.Width = opnlDecPl.Width / 2 - 10
        cmdDec0.Left = lblDecPl.Left
        cmdDec0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        cmdDec0.Font = stbFont
        cmdDec0.ForeColor = clrCmdFore
        cmdDec0.BackColor = clrCmdBack
        ' Each button's caption is a sample number showing how many digits follow the point.
        cmdDec0.Text = "0000"

        cmdDec1.Top = cmdDec0.Top + cmdDec0.Height + labeltop
        cmdDec1.Height = 20
        cmdDec1.Width = opnlDecPl.Width / 2 - 10
        cmdDec1.Left = lblDecPl.Left
        cmdDec1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        cmdDec1.Font = stbFont
        cmdDec1.ForeColor = clrCmdFore
        cmdDec1.BackColor = clrCmdBack
        cmdDec1.Text = "000.0"

        cmdDec2.Top = lblDecPl.Top + lblDecPl.Height + labeltop
        cmdDec2.Height = 20
        cmdDec2.Width = opnlDecPl.Width / 2 - 10
        ' The right column starts after cmdDec0 plus a 2 px gap: 10 + 90 + 2 = 102.
        cmdDec2.Left = cmdDec0.Left + cmdDec0.Width + labeltop
        cmdDec2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        cmdDec2.Font = stbFont
        cmdDec2.ForeColor = clrCmdFore
        cmdDec2.BackColor = clrCmdBack
        cmdDec2.Text = "00.00"

        cmdDec3.Top = cmdDec2.Top + cmdDec2.Height + labeltop
        cmdDec3.Height = 20
        cmdDec3.Width = opnlDecPl.Width / 2 - 10
        cmdDec3.Left = cmdDec2.Left
        cmdDec3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        cmdDec3.Font = stbFont
        cmdDec3.ForeColor = clrCmdFore
        cmdDec3.BackColor = clrCmdBack
        cmdDec3.Text = "0.000"

    End Sub

    ''' <summary>
    ''' Each decimal button stores its place count for this loop through ChangeDecimalPlaces, then
    ''' calls FillDecPlaces to refresh; a failure is shown and logged like the layout errors.
    ''' </summary>
    Private Sub cmdDec0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDec0.Click 'maint mode decimal places
        Try
            ChangeDecimalPlaces(m_UnitNumber, m_LoopNumber, 0)
            FillDecPlaces()

        Catch excep As System.Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "ERROR:Hardware-cmdDec0")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.All, excep.Message & excep.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same as cmdDec0_Click but selects one decimal place.
    ''' </summary>
    Private Sub cmdDec1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDec1.Click
        Try
            ChangeDecimalPlaces(m_UnitNumber, m_LoopNumber, 1)
            FillDecPlaces()

        Catch excep As System.Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "ERROR:Hardware-cmdDec1")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.All, excep.Message & excep.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, selecting two decimal places.
    ''' </summary>
    Private Sub cmdDec2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDec2.Click
        Try
            ChangeDecimalPlaces(m_UnitNumber, m_LoopNumber, 2)
            FillDecPlaces()

        Catch excep As System.Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "ERROR:Hardware-cmdDec2")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.All, excep.Message & excep.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, selecting three decimal places.
    ''' </summary>
    Private Sub cmdDec3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDec3.Click
        Try
            ChangeDecimalPlaces(m_UnitNumber, m_LoopNumber, 3)
            FillDecPlaces()

        Catch excep As System.Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "ERROR:Hardware-cmdDec3")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.All, excep.Message & excep.StackTrace)
            End If
        Finally
        End Try
    End Sub


End Class
