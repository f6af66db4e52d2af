Partial Class frmGauge
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMixFlow As System.Windows.Forms.TextBox
    Friend WithEvents lblMixFlow As System.Windows.Forms.Label
    Friend WithEvents lblControlMode As System.Windows.Forms.Label
    Friend WithEvents pnlMixSelect As System.Windows.Forms.Panel
    Friend WithEvents chkCO2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkO2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkN2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAir As System.Windows.Forms.CheckBox
    Friend WithEvents lblMixSel As System.Windows.Forms.Label
    Friend WithEvents lblFG As System.Windows.Forms.Label
    Friend WithEvents lblFB As System.Windows.Forms.Label
    Friend WithEvents txtFBand As System.Windows.Forms.TextBox
    Friend WithEvents txtFGain As System.Windows.Forms.TextBox
    Friend WithEvents lblCycle As System.Windows.Forms.Label
    Friend WithEvents txtCyTime As System.Windows.Forms.TextBox
    Friend WithEvents lblCyTime As System.Windows.Forms.Label
    Friend WithEvents txtOffTime As System.Windows.Forms.TextBox
    Friend WithEvents lblOffTime As System.Windows.Forms.Label
    Friend WithEvents cmdTare As System.Windows.Forms.Button
    Friend WithEvents lblCascLin As System.Windows.Forms.Label
    Friend WithEvents cmbCascLin As System.Windows.Forms.ComboBox
    Friend WithEvents cmdZero As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdConfiguration = New System.Windows.Forms.Button
        Me.lblUnits = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.pnlSetpoint = New System.Windows.Forms.Panel
        Me.lblSetLowLim = New System.Windows.Forms.Label
        Me.lblSetHighLim = New System.Windows.Forms.Label
        Me.lblSet = New System.Windows.Forms.Label
        Me.lblSet2 = New System.Windows.Forms.Label
        Me.pnlOut = New System.Windows.Forms.Panel
        Me.pnlCV = New System.Windows.Forms.Panel
        Me.lblOutLowLim = New System.Windows.Forms.Label
        Me.lblOutHighLim = New System.Windows.Forms.Label
        Me.lblCVLowLim = New System.Windows.Forms.Label
        Me.lblCVHighLim = New System.Windows.Forms.Label
        Me.lblOut = New System.Windows.Forms.Label
        Me.lblCV = New System.Windows.Forms.Label
        Me.lblOut2 = New System.Windows.Forms.Label
        Me.lblCV2 = New System.Windows.Forms.Label
        Me.txtSetpoint = New System.Windows.Forms.TextBox
        Me.lblSetpoint = New System.Windows.Forms.Label
        Me.cmdAlarmSettings = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdManual = New System.Windows.Forms.Button
        Me.cmdAuto = New System.Windows.Forms.Button
        Me.cmdOFF = New System.Windows.Forms.Button
        Me.lblCurrVal = New System.Windows.Forms.Label
        Me.lblNormal = New System.Windows.Forms.Label
        Me.cmdRstTotal = New System.Windows.Forms.Button
        Me.lblLimits = New System.Windows.Forms.Label
        Me.txtTotal = New System.Windows.Forms.TextBox
        Me.lblSetLow = New System.Windows.Forms.Label
        Me.txtSetLow = New System.Windows.Forms.TextBox
        Me.lblSetHigh = New System.Windows.Forms.Label
        Me.cmdDel = New System.Windows.Forms.Button
        Me.lblTotal = New System.Windows.Forms.Label
        Me.txtSetHigh = New System.Windows.Forms.TextBox
        Me.lblDspLow = New System.Windows.Forms.Label
        Me.txtFocus = New System.Windows.Forms.TextBox
        Me.txtDspLow = New System.Windows.Forms.TextBox
        Me.lblDspHigh = New System.Windows.Forms.Label
        Me.txtDspHigh = New System.Windows.Forms.TextBox
        Me.cmdFocus = New System.Windows.Forms.Button
        Me.opnlLimits = New System.Windows.Forms.Panel
        Me.lblPWM = New System.Windows.Forms.Label
        Me.lblDecPl = New System.Windows.Forms.Label
        Me.lblProportional = New System.Windows.Forms.Label
        Me.txtProportional = New System.Windows.Forms.TextBox
        Me.lblPWMUnits = New System.Windows.Forms.Label
        Me.lblIntegral = New System.Windows.Forms.Label
        Me.cmdDec3 = New System.Windows.Forms.Button
        Me.cmdDec2 = New System.Windows.Forms.Button
        Me.cmdDec0 = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.lblLpName = New System.Windows.Forms.Label
        Me.cmdDec1 = New System.Windows.Forms.Button
        Me.opnlDecPl = New System.Windows.Forms.Panel
        Me.lblFocus1 = New System.Windows.Forms.Label
        Me.cmdWetOff = New System.Windows.Forms.Button
        Me.cmdWetOn = New System.Windows.Forms.Button
        Me.cmdFoam = New System.Windows.Forms.Button
        Me.cmdO2Enrh = New System.Windows.Forms.Button
        Me.cmd4Gas = New System.Windows.Forms.Button
        Me.cmdSparge = New System.Windows.Forms.Button
        Me.pnlAddDel = New System.Windows.Forms.Panel
        Me.lblSetptUnits = New System.Windows.Forms.Label
        Me.opnlGains = New System.Windows.Forms.Panel
        Me.txtPWM = New System.Windows.Forms.TextBox
        Me.lblGains = New System.Windows.Forms.Label
        Me.cmdFactory = New System.Windows.Forms.Button
        Me.txtDeadband = New System.Windows.Forms.TextBox
        Me.lblDeadBand = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.txtNormal = New System.Windows.Forms.TextBox
        Me.txtIntegral = New System.Windows.Forms.TextBox
        Me.opnlPWM = New System.Windows.Forms.Panel
        Me.txtMixFlow = New System.Windows.Forms.TextBox
        Me.lblMixFlow = New System.Windows.Forms.Label
        Me.lblControlMode = New System.Windows.Forms.Label
        Me.pnlMixSelect = New System.Windows.Forms.Panel
        Me.chkCO2 = New System.Windows.Forms.CheckBox
        Me.chkO2 = New System.Windows.Forms.CheckBox
        Me.chkN2 = New System.Windows.Forms.CheckBox
        Me.chkAir = New System.Windows.Forms.CheckBox
        Me.lblMixSel = New System.Windows.Forms.Label
        Me.lblFG = New System.Windows.Forms.Label
        Me.lblFB = New System.Windows.Forms.Label
        Me.txtFBand = New System.Windows.Forms.TextBox
        Me.txtFGain = New System.Windows.Forms.TextBox
        Me.lblCycle = New System.Windows.Forms.Label
        Me.txtCyTime = New System.Windows.Forms.TextBox
        Me.lblCyTime = New System.Windows.Forms.Label
        Me.txtOffTime = New System.Windows.Forms.TextBox
        Me.lblOffTime = New System.Windows.Forms.Label
        Me.cmdTare = New System.Windows.Forms.Button
        Me.lblCascLin = New System.Windows.Forms.Label
        Me.cmbCascLin = New System.Windows.Forms.ComboBox
        Me.cmdZero = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(5, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(520, 255)
        '
        'cmdConfiguration
        '
        Me.cmdConfiguration.Location = New System.Drawing.Point(5, 5)
        Me.cmdConfiguration.Name = "cmdConfiguration"
        Me.cmdConfiguration.Size = New System.Drawing.Size(90, 40)
        '
        'lblUnits
        '
        Me.lblUnits.Location = New System.Drawing.Point(215, 45)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(100, 30)
        '
        'Panel4
        '
        Me.Panel4.Location = New System.Drawing.Point(5, 265)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(520, 105)
        '
        'pnlSetpoint
        '
        Me.pnlSetpoint.Location = New System.Drawing.Point(190, 100)
        Me.pnlSetpoint.Name = "pnlSetpoint"
        Me.pnlSetpoint.Size = New System.Drawing.Size(40, 120)
        Me.pnlSetpoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'lblSetLowLim
        '
        Me.lblSetLowLim.Location = New System.Drawing.Point(240, 200)
        Me.lblSetLowLim.Name = "lblSetLowLim"
        Me.lblSetLowLim.Size = New System.Drawing.Size(60, 20)
        '
        'lblSetHighLim
        '
        Me.lblSetHighLim.Location = New System.Drawing.Point(240, 100)
        Me.lblSetHighLim.Name = "lblSetHighLim"
        Me.lblSetHighLim.Size = New System.Drawing.Size(60, 20)
        '
        'lblSet
        '
        Me.lblSet.Location = New System.Drawing.Point(180, 80)
        Me.lblSet.Name = "lblSet"
        Me.lblSet.Size = New System.Drawing.Size(100, 20)
        '
        'lblSet2
        '
        Me.lblSet2.Location = New System.Drawing.Point(180, 225)
        Me.lblSet2.Name = "lblSet2"
        Me.lblSet2.Size = New System.Drawing.Size(110, 25)
        '
        'pnlOut
        '
        Me.pnlOut.Location = New System.Drawing.Point(360, 100)
        Me.pnlOut.Name = "pnlOut"
        Me.pnlOut.Size = New System.Drawing.Size(40, 120)
        Me.pnlOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'pnlCV
        '
        Me.pnlCV.Location = New System.Drawing.Point(20, 100)
        Me.pnlCV.Name = "pnlCV"
        Me.pnlCV.Size = New System.Drawing.Size(40, 120)
        Me.pnlCV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'lblOutLowLim
        '
        Me.lblOutLowLim.Location = New System.Drawing.Point(410, 200)
        Me.lblOutLowLim.Name = "lblOutLowLim"
        Me.lblOutLowLim.Size = New System.Drawing.Size(60, 20)
        '
        'lblOutHighLim
        '
        Me.lblOutHighLim.Location = New System.Drawing.Point(410, 100)
        Me.lblOutHighLim.Name = "lblOutHighLim"
        Me.lblOutHighLim.Size = New System.Drawing.Size(60, 20)
        '
        'lblCVLowLim
        '
        Me.lblCVLowLim.Location = New System.Drawing.Point(70, 200)
        Me.lblCVLowLim.Name = "lblCVLowLim"
        Me.lblCVLowLim.Size = New System.Drawing.Size(60, 20)
        '
        'lblCVHighLim
        '
        Me.lblCVHighLim.Location = New System.Drawing.Point(70, 100)
        Me.lblCVHighLim.Name = "lblCVHighLim"
        Me.lblCVHighLim.Size = New System.Drawing.Size(60, 20)
        '
        'lblOut
        '
        Me.lblOut.Location = New System.Drawing.Point(350, 80)
        Me.lblOut.Name = "lblOut"
        Me.lblOut.Size = New System.Drawing.Size(100, 20)
        '
        'lblCV
        '
        Me.lblCV.Location = New System.Drawing.Point(10, 80)
        Me.lblCV.Name = "lblCV"
        Me.lblCV.Size = New System.Drawing.Size(100, 20)
        '
        'lblOut2
        '
        Me.lblOut2.Location = New System.Drawing.Point(350, 225)
        Me.lblOut2.Name = "lblOut2"
        Me.lblOut2.Size = New System.Drawing.Size(110, 25)
        '
        'lblCV2
        '
        Me.lblCV2.Location = New System.Drawing.Point(10, 225)
        Me.lblCV2.Name = "lblCV2"
        Me.lblCV2.Size = New System.Drawing.Size(110, 25)
        '
        'txtSetpoint
        '
        Me.txtSetpoint.Location = New System.Drawing.Point(130, 5)
        Me.txtSetpoint.Name = "txtSetpoint"
        Me.txtSetpoint.Size = New System.Drawing.Size(100, 30)
        '
        'lblSetpoint
        '
        Me.lblSetpoint.Location = New System.Drawing.Point(5, 5)
        Me.lblSetpoint.Name = "lblSetpoint"
        Me.lblSetpoint.Size = New System.Drawing.Size(120, 25)
        '
        'cmdAlarmSettings
        '
        Me.cmdAlarmSettings.Location = New System.Drawing.Point(100, 5)
        Me.cmdAlarmSettings.Name = "cmdAlarmSettings"
        Me.cmdAlarmSettings.Size = New System.Drawing.Size(90, 40)
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(5, 372)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(520, 68)
        '
        'cmdManual
        '
        Me.cmdManual.Location = New System.Drawing.Point(165, 20)
        Me.cmdManual.Name = "cmdManual"
        Me.cmdManual.Size = New System.Drawing.Size(75, 45)
        '
        'cmdAuto
        '
        Me.cmdAuto.Location = New System.Drawing.Point(85, 20)
        Me.cmdAuto.Name = "cmdAuto"
        Me.cmdAuto.Size = New System.Drawing.Size(75, 45)
        '
        'cmdOFF
        '
        Me.cmdOFF.Location = New System.Drawing.Point(5, 20)
        Me.cmdOFF.Name = "cmdOFF"
        Me.cmdOFF.Size = New System.Drawing.Size(75, 45)
        '
        'lblCurrVal
        '
        Me.lblCurrVal.Location = New System.Drawing.Point(10, 35)
        Me.lblCurrVal.Name = "lblCurrVal"
        Me.lblCurrVal.Size = New System.Drawing.Size(200, 40)
        '
        'lblNormal
        '
        Me.lblNormal.Location = New System.Drawing.Point(0, 0)
        Me.lblNormal.Name = "lblNormal"
        Me.lblNormal.Size = New System.Drawing.Size(80, 25)
        '
        'cmdRstTotal
        '
        Me.cmdRstTotal.Location = New System.Drawing.Point(185, 75)
        Me.cmdRstTotal.Name = "cmdRstTotal"
        Me.cmdRstTotal.Size = New System.Drawing.Size(70, 30)
        '
        'lblLimits
        '
        Me.lblLimits.Location = New System.Drawing.Point(0, 0)
        Me.lblLimits.Name = "lblLimits"
        Me.lblLimits.Size = New System.Drawing.Size(80, 25)
        '
        'txtTotal
        '
        Me.txtTotal.Location = New System.Drawing.Point(90, 75)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.Size = New System.Drawing.Size(90, 30)
        '
        'lblSetLow
        '
        Me.lblSetLow.Location = New System.Drawing.Point(0, 0)
        Me.lblSetLow.Name = "lblSetLow"
        Me.lblSetLow.Size = New System.Drawing.Size(80, 25)
        '
        'txtSetLow
        '
        Me.txtSetLow.Location = New System.Drawing.Point(0, 0)
        Me.txtSetLow.Name = "txtSetLow"
        Me.txtSetLow.Size = New System.Drawing.Size(80, 25)
        '
        'lblSetHigh
        '
        Me.lblSetHigh.Location = New System.Drawing.Point(0, 0)
        Me.lblSetHigh.Name = "lblSetHigh"
        Me.lblSetHigh.Size = New System.Drawing.Size(80, 25)
        '
        'cmdDel
        '
        Me.cmdDel.Location = New System.Drawing.Point(100, 5)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(90, 30)
        '
        'lblTotal
        '
        Me.lblTotal.Location = New System.Drawing.Point(5, 75)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(80, 25)
        '
        'txtSetHigh
        '
        Me.txtSetHigh.Location = New System.Drawing.Point(0, 0)
        Me.txtSetHigh.Name = "txtSetHigh"
        Me.txtSetHigh.Size = New System.Drawing.Size(80, 25)
        '
        'lblDspLow
        '
        Me.lblDspLow.Location = New System.Drawing.Point(0, 0)
        Me.lblDspLow.Name = "lblDspLow"
        Me.lblDspLow.Size = New System.Drawing.Size(80, 25)
        '
        'txtFocus
        '
        Me.txtFocus.Location = New System.Drawing.Point(-100, -100)
        Me.txtFocus.Name = "txtFocus"
        Me.txtFocus.Size = New System.Drawing.Size(10, 20)
        '
        'txtDspLow
        '
        Me.txtDspLow.Location = New System.Drawing.Point(0, 0)
        Me.txtDspLow.Name = "txtDspLow"
        Me.txtDspLow.Size = New System.Drawing.Size(80, 25)
        '
        'lblDspHigh
        '
        Me.lblDspHigh.Location = New System.Drawing.Point(0, 0)
        Me.lblDspHigh.Name = "lblDspHigh"
        Me.lblDspHigh.Size = New System.Drawing.Size(80, 25)
        '
        'txtDspHigh
        '
        Me.txtDspHigh.Location = New System.Drawing.Point(0, 0)
        Me.txtDspHigh.Name = "txtDspHigh"
        Me.txtDspHigh.Size = New System.Drawing.Size(80, 25)
        '
        'cmdFocus
        '
        Me.cmdFocus.Location = New System.Drawing.Point(-100, -100)
        Me.cmdFocus.Name = "cmdFocus"
        Me.cmdFocus.Size = New System.Drawing.Size(10, 10)
        '
        'opnlLimits
        '
        Me.opnlLimits.Location = New System.Drawing.Point(530, 160)
        Me.opnlLimits.Name = "opnlLimits"
        Me.opnlLimits.Size = New System.Drawing.Size(250, 100)
        Me.opnlLimits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.opnlLimits.Visible = False
        '
        'lblPWM
        '
        Me.lblPWM.Location = New System.Drawing.Point(0, 0)
        Me.lblPWM.Name = "lblPWM"
        Me.lblPWM.Size = New System.Drawing.Size(80, 25)
        '
        'lblDecPl
        '
        Me.lblDecPl.Location = New System.Drawing.Point(0, 0)
        Me.lblDecPl.Name = "lblDecPl"
        Me.lblDecPl.Size = New System.Drawing.Size(80, 25)
        '
        'lblProportional
        '
        Me.lblProportional.Location = New System.Drawing.Point(0, 0)
        Me.lblProportional.Name = "lblProportional"
        Me.lblProportional.Size = New System.Drawing.Size(80, 25)
        '
        'txtProportional
        '
        Me.txtProportional.Location = New System.Drawing.Point(0, 0)
        Me.txtProportional.Name = "txtProportional"
        Me.txtProportional.Size = New System.Drawing.Size(80, 25)
        '
        'lblPWMUnits
        '
        Me.lblPWMUnits.Location = New System.Drawing.Point(170, 15)
        Me.lblPWMUnits.Name = "lblPWMUnits"
        Me.lblPWMUnits.Size = New System.Drawing.Size(30, 20)
        '
        'lblIntegral
        '
        Me.lblIntegral.Location = New System.Drawing.Point(0, 0)
        Me.lblIntegral.Name = "lblIntegral"
        Me.lblIntegral.Size = New System.Drawing.Size(80, 25)
        '
        'cmdDec3
        '
        Me.cmdDec3.Location = New System.Drawing.Point(0, 0)
        Me.cmdDec3.Name = "cmdDec3"
        Me.cmdDec3.Size = New System.Drawing.Size(80, 25)
        '
        'cmdDec2
        '
        Me.cmdDec2.Location = New System.Drawing.Point(0, 0)
        Me.cmdDec2.Name = "cmdDec2"
        Me.cmdDec2.Size = New System.Drawing.Size(80, 25)
        '
        'cmdDec0
        '
        Me.cmdDec0.Location = New System.Drawing.Point(0, 0)
        Me.cmdDec0.Name = "cmdDec0"
        Me.cmdDec0.Size = New System.Drawing.Size(80, 25)
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(5, 5)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(90, 30)
        '
        'lblLpName
        '
        Me.lblLpName.Location = New System.Drawing.Point(10, 5)
        Me.lblLpName.Name = "lblLpName"
        Me.lblLpName.Size = New System.Drawing.Size(300, 30)
        '
        'cmdDec1
        '
        Me.cmdDec1.Location = New System.Drawing.Point(0, 0)
        Me.cmdDec1.Name = "cmdDec1"
        Me.cmdDec1.Size = New System.Drawing.Size(80, 25)
        '
        'opnlDecPl
        '
        Me.opnlDecPl.Location = New System.Drawing.Point(530, 265)
        Me.opnlDecPl.Name = "opnlDecPl"
        Me.opnlDecPl.Size = New System.Drawing.Size(200, 80)
        Me.opnlDecPl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.opnlDecPl.Visible = False
        '
        'lblFocus1
        '
        Me.lblFocus1.Location = New System.Drawing.Point(-100, -100)
        Me.lblFocus1.Name = "lblFocus1"
        Me.lblFocus1.Size = New System.Drawing.Size(10, 10)
        '
        'cmdWetOff
        '
        Me.cmdWetOff.Location = New System.Drawing.Point(385, 20)
        Me.cmdWetOff.Name = "cmdWetOff"
        Me.cmdWetOff.Size = New System.Drawing.Size(65, 45)
        '
        'cmdWetOn
        '
        Me.cmdWetOn.Location = New System.Drawing.Point(315, 20)
        Me.cmdWetOn.Name = "cmdWetOn"
        Me.cmdWetOn.Size = New System.Drawing.Size(65, 45)
        '
        'cmdFoam
        '
        Me.cmdFoam.Location = New System.Drawing.Point(245, 20)
        Me.cmdFoam.Name = "cmdFoam"
        Me.cmdFoam.Size = New System.Drawing.Size(65, 45)
        '
        'cmdO2Enrh
        '
        Me.cmdO2Enrh.Location = New System.Drawing.Point(245, 20)
        Me.cmdO2Enrh.Name = "cmdO2Enrh"
        Me.cmdO2Enrh.Size = New System.Drawing.Size(65, 45)
        '
        'cmd4Gas
        '
        Me.cmd4Gas.Location = New System.Drawing.Point(315, 20)
        Me.cmd4Gas.Name = "cmd4Gas"
        Me.cmd4Gas.Size = New System.Drawing.Size(65, 45)
        '
        'cmdSparge
        '
        Me.cmdSparge.Location = New System.Drawing.Point(385, 20)
        Me.cmdSparge.Name = "cmdSparge"
        Me.cmdSparge.Size = New System.Drawing.Size(65, 45)
        '
        'pnlAddDel
        '
        Me.pnlAddDel.Location = New System.Drawing.Point(5, 555)
        Me.pnlAddDel.Name = "pnlAddDel"
        Me.pnlAddDel.Size = New System.Drawing.Size(200, 40)
        '
        'lblSetptUnits
        '
        Me.lblSetptUnits.Location = New System.Drawing.Point(235, 10)
        Me.lblSetptUnits.Name = "lblSetptUnits"
        Me.lblSetptUnits.Size = New System.Drawing.Size(60, 20)
        '
        'opnlGains
        '
        Me.opnlGains.Location = New System.Drawing.Point(530, 5)
        Me.opnlGains.Name = "opnlGains"
        Me.opnlGains.Size = New System.Drawing.Size(250, 150)
        Me.opnlGains.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.opnlGains.Visible = False
        '
        'txtPWM
        '
        Me.txtPWM.Location = New System.Drawing.Point(0, 0)
        Me.txtPWM.Name = "txtPWM"
        Me.txtPWM.Size = New System.Drawing.Size(80, 25)
        '
        'lblGains
        '
        Me.lblGains.Location = New System.Drawing.Point(0, 0)
        Me.lblGains.Name = "lblGains"
        Me.lblGains.Size = New System.Drawing.Size(80, 25)
        '
        'cmdFactory
        '
        Me.cmdFactory.Location = New System.Drawing.Point(0, 0)
        Me.cmdFactory.Name = "cmdFactory"
        Me.cmdFactory.Size = New System.Drawing.Size(80, 25)
        '
        'txtDeadband
        '
        Me.txtDeadband.Location = New System.Drawing.Point(0, 0)
        Me.txtDeadband.Name = "txtDeadband"
        Me.txtDeadband.Size = New System.Drawing.Size(80, 25)
        '
        'lblDeadBand
        '
        Me.lblDeadBand.Location = New System.Drawing.Point(0, 0)
        Me.lblDeadBand.Name = "lblDeadBand"
        Me.lblDeadBand.Size = New System.Drawing.Size(80, 25)
        '
        'Panel3
        '
        Me.Panel3.Location = New System.Drawing.Point(530, 455)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(265, 100)
        '
        'txtNormal
        '
        Me.txtNormal.Location = New System.Drawing.Point(0, 0)
        Me.txtNormal.Name = "txtNormal"
        Me.txtNormal.Size = New System.Drawing.Size(80, 25)
        '
        'txtIntegral
        '
        Me.txtIntegral.Location = New System.Drawing.Point(0, 0)
        Me.txtIntegral.Name = "txtIntegral"
        Me.txtIntegral.Size = New System.Drawing.Size(80, 25)
        '
        'opnlPWM
        '
        Me.opnlPWM.Location = New System.Drawing.Point(530, 350)
        Me.opnlPWM.Name = "opnlPWM"
        Me.opnlPWM.Size = New System.Drawing.Size(200, 48)
        Me.opnlPWM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.opnlPWM.Visible = False
        '
        'txtMixFlow
        '
        Me.txtMixFlow.Location = New System.Drawing.Point(130, 40)
        Me.txtMixFlow.Name = "txtMixFlow"
        Me.txtMixFlow.Size = New System.Drawing.Size(100, 30)
        '
        'lblMixFlow
        '
        Me.lblMixFlow.Location = New System.Drawing.Point(5, 40)
        Me.lblMixFlow.Name = "lblMixFlow"
        Me.lblMixFlow.Size = New System.Drawing.Size(120, 25)
        '
        'lblControlMode
        '
        Me.lblControlMode.Location = New System.Drawing.Point(5, 2)
        Me.lblControlMode.Name = "lblControlMode"
        Me.lblControlMode.Size = New System.Drawing.Size(200, 18)
        '
        'pnlMixSelect
        '
        Me.pnlMixSelect.Location = New System.Drawing.Point(300, 265)
        Me.pnlMixSelect.Name = "pnlMixSelect"
        Me.pnlMixSelect.Size = New System.Drawing.Size(220, 105)
        Me.pnlMixSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMixSelect.Visible = False
        '
        'chkCO2
        '
        Me.chkCO2.Location = New System.Drawing.Point(110, 55)
        Me.chkCO2.Name = "chkCO2"
        Me.chkCO2.Size = New System.Drawing.Size(100, 25)
        '
        'chkO2
        '
        Me.chkO2.Location = New System.Drawing.Point(110, 25)
        Me.chkO2.Name = "chkO2"
        Me.chkO2.Size = New System.Drawing.Size(100, 25)
        '
        'chkN2
        '
        Me.chkN2.Location = New System.Drawing.Point(5, 55)
        Me.chkN2.Name = "chkN2"
        Me.chkN2.Size = New System.Drawing.Size(100, 25)
        '
        'chkAir
        '
        Me.chkAir.Location = New System.Drawing.Point(5, 25)
        Me.chkAir.Name = "chkAir"
        Me.chkAir.Size = New System.Drawing.Size(100, 25)
        '
        'lblMixSel
        '
        Me.lblMixSel.Location = New System.Drawing.Point(5, 2)
        Me.lblMixSel.Name = "lblMixSel"
        Me.lblMixSel.Size = New System.Drawing.Size(200, 20)
        '
        'lblFG
        '
        Me.lblFG.Location = New System.Drawing.Point(210, 560)
        Me.lblFG.Name = "lblFG"
        Me.lblFG.Size = New System.Drawing.Size(70, 20)
        '
        'lblFB
        '
        Me.lblFB.Location = New System.Drawing.Point(350, 560)
        Me.lblFB.Name = "lblFB"
        Me.lblFB.Size = New System.Drawing.Size(70, 20)
        '
        'txtFBand
        '
        Me.txtFBand.Location = New System.Drawing.Point(425, 558)
        Me.txtFBand.Name = "txtFBand"
        Me.txtFBand.Size = New System.Drawing.Size(60, 25)
        '
        'txtFGain
        '
        Me.txtFGain.Location = New System.Drawing.Point(285, 558)
        Me.txtFGain.Name = "txtFGain"
        Me.txtFGain.Size = New System.Drawing.Size(60, 25)
        '
        'lblCycle
        '
        Me.lblCycle.Location = New System.Drawing.Point(530, 400)
        Me.lblCycle.Name = "lblCycle"
        Me.lblCycle.Visible = False
        Me.lblCycle.Size = New System.Drawing.Size(200, 20)
        '
        'txtCyTime
        '
        Me.txtCyTime.Location = New System.Drawing.Point(615, 422)
        Me.txtCyTime.Name = "txtCyTime"
        Me.txtCyTime.Visible = False
        Me.txtCyTime.Size = New System.Drawing.Size(60, 25)
        '
        'lblCyTime
        '
        Me.lblCyTime.Location = New System.Drawing.Point(530, 425)
        Me.lblCyTime.Name = "lblCyTime"
        Me.lblCyTime.Visible = False
        Me.lblCyTime.Size = New System.Drawing.Size(80, 20)
        '
        'txtOffTime
        '
        Me.txtOffTime.Location = New System.Drawing.Point(740, 422)
        Me.txtOffTime.Name = "txtOffTime"
        Me.txtOffTime.Visible = False
        Me.txtOffTime.Size = New System.Drawing.Size(50, 25)
        '
        'lblOffTime
        '
        Me.lblOffTime.Location = New System.Drawing.Point(680, 425)
        Me.lblOffTime.Name = "lblOffTime"
        Me.lblOffTime.Visible = False
        Me.lblOffTime.Size = New System.Drawing.Size(60, 20)
        '
        'cmdTare
        '
        Me.cmdTare.Location = New System.Drawing.Point(260, 5)
        Me.cmdTare.Name = "cmdTare"
        Me.cmdTare.Size = New System.Drawing.Size(60, 30)
        '
        'lblCascLin
        '
        Me.lblCascLin.Location = New System.Drawing.Point(0, 0)
        Me.lblCascLin.Name = "lblCascLin"
        Me.lblCascLin.Size = New System.Drawing.Size(80, 25)
        '
        'cmbCascLin
        '
        Me.cmbCascLin.Location = New System.Drawing.Point(0, 0)
        Me.cmbCascLin.Name = "cmbCascLin"
        Me.cmbCascLin.Size = New System.Drawing.Size(80, 25)
        Me.cmbCascLin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmdZero
        '
        Me.cmdZero.Location = New System.Drawing.Point(260, 40)
        Me.cmdZero.Name = "cmdZero"
        Me.cmdZero.Size = New System.Drawing.Size(60, 30)
        Me.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.cmdConfiguration)
        Me.Panel1.Controls.Add(Me.lblUnits)
        Me.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.pnlSetpoint)
        Me.Panel1.Controls.Add(Me.lblSetLowLim)
        Me.Panel1.Controls.Add(Me.lblSetHighLim)
        Me.Panel1.Controls.Add(Me.lblSet)
        Me.Panel1.Controls.Add(Me.lblSet2)
        Me.Panel1.Controls.Add(Me.pnlOut)
        Me.Panel1.Controls.Add(Me.pnlCV)
        Me.Panel1.Controls.Add(Me.lblOutLowLim)
        Me.Panel1.Controls.Add(Me.lblOutHighLim)
        Me.Panel1.Controls.Add(Me.lblCVLowLim)
        Me.Panel1.Controls.Add(Me.lblCVHighLim)
        Me.Panel1.Controls.Add(Me.lblOut)
        Me.Panel1.Controls.Add(Me.lblCV)
        Me.Panel1.Controls.Add(Me.lblOut2)
        Me.Panel1.Controls.Add(Me.lblCV2)
        Me.Panel4.Controls.Add(Me.txtSetpoint)
        Me.Panel4.Controls.Add(Me.lblSetpoint)
        Me.Panel3.Controls.Add(Me.cmdAlarmSettings)
        Me.Controls.Add(Me.Panel2)
        Me.Panel2.Controls.Add(Me.cmdManual)
        Me.Panel2.Controls.Add(Me.cmdAuto)
        Me.Panel2.Controls.Add(Me.cmdOFF)
        Me.Panel1.Controls.Add(Me.lblCurrVal)
        Me.opnlGains.Controls.Add(Me.lblNormal)
        Me.Panel4.Controls.Add(Me.cmdRstTotal)
        Me.opnlLimits.Controls.Add(Me.lblLimits)
        Me.Panel4.Controls.Add(Me.txtTotal)
        Me.opnlLimits.Controls.Add(Me.lblSetLow)
        Me.opnlLimits.Controls.Add(Me.txtSetLow)
        Me.opnlLimits.Controls.Add(Me.lblSetHigh)
        Me.pnlAddDel.Controls.Add(Me.cmdDel)
        Me.Panel4.Controls.Add(Me.lblTotal)
        Me.opnlLimits.Controls.Add(Me.txtSetHigh)
        Me.opnlLimits.Controls.Add(Me.lblDspLow)
        Me.Controls.Add(Me.txtFocus)
        Me.opnlLimits.Controls.Add(Me.txtDspLow)
        Me.opnlLimits.Controls.Add(Me.lblDspHigh)
        Me.opnlLimits.Controls.Add(Me.txtDspHigh)
        Me.Controls.Add(Me.cmdFocus)
        Me.Controls.Add(Me.opnlLimits)
        Me.opnlPWM.Controls.Add(Me.lblPWM)
        Me.opnlDecPl.Controls.Add(Me.lblDecPl)
        Me.opnlGains.Controls.Add(Me.lblProportional)
        Me.opnlGains.Controls.Add(Me.txtProportional)
        Me.opnlPWM.Controls.Add(Me.lblPWMUnits)
        Me.opnlGains.Controls.Add(Me.lblIntegral)
        Me.opnlDecPl.Controls.Add(Me.cmdDec3)
        Me.opnlDecPl.Controls.Add(Me.cmdDec2)
        Me.opnlDecPl.Controls.Add(Me.cmdDec0)
        Me.pnlAddDel.Controls.Add(Me.cmdAdd)
        Me.Panel1.Controls.Add(Me.lblLpName)
        Me.opnlDecPl.Controls.Add(Me.cmdDec1)
        Me.Controls.Add(Me.opnlDecPl)
        Me.Controls.Add(Me.lblFocus1)
        Me.Panel2.Controls.Add(Me.cmdWetOff)
        Me.Panel2.Controls.Add(Me.cmdWetOn)
        Me.Panel2.Controls.Add(Me.cmdFoam)
        Me.Panel2.Controls.Add(Me.cmdO2Enrh)
        Me.Panel2.Controls.Add(Me.cmd4Gas)
        Me.Panel2.Controls.Add(Me.cmdSparge)
        Me.Controls.Add(Me.pnlAddDel)
        Me.Panel4.Controls.Add(Me.lblSetptUnits)
        Me.Controls.Add(Me.opnlGains)
        Me.opnlPWM.Controls.Add(Me.txtPWM)
        Me.opnlGains.Controls.Add(Me.lblGains)
        Me.opnlGains.Controls.Add(Me.cmdFactory)
        Me.opnlGains.Controls.Add(Me.txtDeadband)
        Me.opnlGains.Controls.Add(Me.lblDeadBand)
        Me.Controls.Add(Me.Panel3)
        Me.opnlGains.Controls.Add(Me.txtNormal)
        Me.opnlGains.Controls.Add(Me.txtIntegral)
        Me.Controls.Add(Me.opnlPWM)
        Me.Panel4.Controls.Add(Me.txtMixFlow)
        Me.Panel4.Controls.Add(Me.lblMixFlow)
        Me.Panel2.Controls.Add(Me.lblControlMode)
        Me.Controls.Add(Me.pnlMixSelect)
        Me.pnlMixSelect.Controls.Add(Me.chkCO2)
        Me.pnlMixSelect.Controls.Add(Me.chkO2)
        Me.pnlMixSelect.Controls.Add(Me.chkN2)
        Me.pnlMixSelect.Controls.Add(Me.chkAir)
        Me.pnlMixSelect.Controls.Add(Me.lblMixSel)
        Me.Controls.Add(Me.lblFG)
        Me.Controls.Add(Me.lblFB)
        Me.Controls.Add(Me.txtFBand)
        Me.Controls.Add(Me.txtFGain)
        Me.Controls.Add(Me.lblCycle)
        Me.Controls.Add(Me.txtCyTime)
        Me.Controls.Add(Me.lblCyTime)
        Me.Controls.Add(Me.txtOffTime)
        Me.Controls.Add(Me.lblOffTime)
        Me.Panel4.Controls.Add(Me.cmdTare)
        Me.opnlGains.Controls.Add(Me.lblCascLin)
        Me.opnlGains.Controls.Add(Me.cmbCascLin)
        Me.Panel4.Controls.Add(Me.cmdZero)
        '
        'frmGauge
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmGauge"
        Me.ResumeLayout(False)
    End Sub
End Class
