Partial Class frmService
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grpFSPumps = New System.Windows.Forms.GroupBox()
        Me.lblFSP3Out = New System.Windows.Forms.Label()
        Me.btnP3On = New System.Windows.Forms.Button()
        Me.btnP3Off = New System.Windows.Forms.Button()
        Me.lblFSP2Out = New System.Windows.Forms.Label()
        Me.btnP2On = New System.Windows.Forms.Button()
        Me.btnP2Off = New System.Windows.Forms.Button()
        Me.lblFSP1Out = New System.Windows.Forms.Label()
        Me.btnP1On = New System.Windows.Forms.Button()
        Me.btnP1Off = New System.Windows.Forms.Button()
        Me.lblFSP3 = New System.Windows.Forms.Label()
        Me.lblFSP2 = New System.Windows.Forms.Label()
        Me.lblFSP1 = New System.Windows.Forms.Label()
        Me.grpGasMix = New System.Windows.Forms.GroupBox()
        Me.btnSGOff = New System.Windows.Forms.Button()
        Me.btnSGCO2 = New System.Windows.Forms.Button()
        Me.btnSGN2 = New System.Windows.Forms.Button()
        Me.btnSGO2 = New System.Windows.Forms.Button()
        Me.btnSGAir = New System.Windows.Forms.Button()
        Me.grpOvlMix = New System.Windows.Forms.GroupBox()
        Me.btnOGOff = New System.Windows.Forms.Button()
        Me.btnOGCO2 = New System.Windows.Forms.Button()
        Me.btnOGN2 = New System.Windows.Forms.Button()
        Me.btnOGO2 = New System.Windows.Forms.Button()
        Me.btnOGAir = New System.Windows.Forms.Button()
        Me.grpTMFC = New System.Windows.Forms.GroupBox()
        Me.btnGS4 = New System.Windows.Forms.Button()
        Me.btnGS3 = New System.Windows.Forms.Button()
        Me.btnGS2 = New System.Windows.Forms.Button()
        Me.btnGS1 = New System.Windows.Forms.Button()
        Me.lblG4OU = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.lblG4SP = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.lblG4PV = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.lblG3OU = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.lblG3SP = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.lblG3PV = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.lblG2OU = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.lblG2SP = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.lblG2PV = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lblG1OU = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.lblG1SP = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lblG1PV = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.cmdSterUp = New System.Windows.Forms.Button()
        Me.cmdSterDn = New System.Windows.Forms.Button()
        Me.lblSO8Out = New System.Windows.Forms.Label()
        Me.btnS8On = New System.Windows.Forms.Button()
        Me.btnS8Off = New System.Windows.Forms.Button()
        Me.lblSO8 = New System.Windows.Forms.Label()
        Me.lblSO7Out = New System.Windows.Forms.Label()
        Me.btnS7On = New System.Windows.Forms.Button()
        Me.btnS7Off = New System.Windows.Forms.Button()
        Me.lblSO7 = New System.Windows.Forms.Label()
        Me.lblSO6Out = New System.Windows.Forms.Label()
        Me.btnS6On = New System.Windows.Forms.Button()
        Me.btnS6Off = New System.Windows.Forms.Button()
        Me.lblSO6 = New System.Windows.Forms.Label()
        Me.lblSO5Out = New System.Windows.Forms.Label()
        Me.btnS5On = New System.Windows.Forms.Button()
        Me.btnS5Off = New System.Windows.Forms.Button()
        Me.lblSO5 = New System.Windows.Forms.Label()
        Me.lblSO4Out = New System.Windows.Forms.Label()
        Me.btnS4On = New System.Windows.Forms.Button()
        Me.btnS4Off = New System.Windows.Forms.Button()
        Me.lblSO4 = New System.Windows.Forms.Label()
        Me.lblSO3Out = New System.Windows.Forms.Label()
        Me.btnS3On = New System.Windows.Forms.Button()
        Me.btnS3Off = New System.Windows.Forms.Button()
        Me.lblSO3 = New System.Windows.Forms.Label()
        Me.lblSO2Out = New System.Windows.Forms.Label()
        Me.btnS2On = New System.Windows.Forms.Button()
        Me.btnS2Off = New System.Windows.Forms.Button()
        Me.lblSO2 = New System.Windows.Forms.Label()
        Me.lblSO1Out = New System.Windows.Forms.Label()
        Me.btnS1On = New System.Windows.Forms.Button()
        Me.btnS1Off = New System.Windows.Forms.Button()
        Me.lblSO1 = New System.Windows.Forms.Label()
        Me.grpVSPumps = New System.Windows.Forms.GroupBox()
        Me.btnVSP2 = New System.Windows.Forms.Button()
        Me.btnVSP1 = New System.Windows.Forms.Button()
        Me.lblVSOU2 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.lblVSSP2 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.lblVSOU1 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.lblVSSP1 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBuzzOff = New System.Windows.Forms.Button()
        Me.btnBuzzOn = New System.Windows.Forms.Button()
        Me.grpFSPumps.SuspendLayout()
        Me.grpGasMix.SuspendLayout()
        Me.grpOvlMix.SuspendLayout()
        Me.grpTMFC.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.grpVSPumps.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFSPumps
        '
        Me.grpFSPumps.Controls.Add(Me.lblFSP3Out)
        Me.grpFSPumps.Controls.Add(Me.btnP3On)
        Me.grpFSPumps.Controls.Add(Me.btnP3Off)
        Me.grpFSPumps.Controls.Add(Me.lblFSP2Out)
        Me.grpFSPumps.Controls.Add(Me.btnP2On)
        Me.grpFSPumps.Controls.Add(Me.btnP2Off)
        Me.grpFSPumps.Controls.Add(Me.lblFSP1Out)
        Me.grpFSPumps.Controls.Add(Me.btnP1On)
        Me.grpFSPumps.Controls.Add(Me.btnP1Off)
        Me.grpFSPumps.Controls.Add(Me.lblFSP3)
        Me.grpFSPumps.Controls.Add(Me.lblFSP2)
        Me.grpFSPumps.Controls.Add(Me.lblFSP1)
        Me.grpFSPumps.Location = New System.Drawing.Point(8, 8)
        Me.grpFSPumps.Name = "grpFSPumps"
        Me.grpFSPumps.Size = New System.Drawing.Size(330, 118)
        Me.grpFSPumps.TabIndex = 0
        Me.grpFSPumps.TabStop = False
        Me.grpFSPumps.Text = "Fixed Speed Pump Overrides"
        '
        'lblFSP3Out
        '
        Me.lblFSP3Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFSP3Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFSP3Out.Location = New System.Drawing.Point(260, 90)
        Me.lblFSP3Out.Name = "lblFSP3Out"
        Me.lblFSP3Out.Size = New System.Drawing.Size(58, 20)
        Me.lblFSP3Out.TabIndex = 33
        Me.lblFSP3Out.Tag = "2"
        '
        'btnP3On
        '
        Me.btnP3On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnP3On.ForeColor = System.Drawing.Color.White
        Me.btnP3On.Location = New System.Drawing.Point(186, 88)
        Me.btnP3On.Name = "btnP3On"
        Me.btnP3On.Size = New System.Drawing.Size(72, 24)
        Me.btnP3On.TabIndex = 32
        Me.btnP3On.Tag = "4"
        Me.btnP3On.Text = "On"
        '
        'btnP3Off
        '
        Me.btnP3Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnP3Off.ForeColor = System.Drawing.Color.White
        Me.btnP3Off.Location = New System.Drawing.Point(110, 88)
        Me.btnP3Off.Name = "btnP3Off"
        Me.btnP3Off.Size = New System.Drawing.Size(72, 24)
        Me.btnP3Off.TabIndex = 31
        Me.btnP3Off.Tag = "4"
        Me.btnP3Off.Text = " Off"
        '
        'lblFSP2Out
        '
        Me.lblFSP2Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFSP2Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFSP2Out.Location = New System.Drawing.Point(260, 60)
        Me.lblFSP2Out.Name = "lblFSP2Out"
        Me.lblFSP2Out.Size = New System.Drawing.Size(58, 20)
        Me.lblFSP2Out.TabIndex = 23
        Me.lblFSP2Out.Tag = "2"
        '
        'btnP2On
        '
        Me.btnP2On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnP2On.ForeColor = System.Drawing.Color.White
        Me.btnP2On.Location = New System.Drawing.Point(186, 58)
        Me.btnP2On.Name = "btnP2On"
        Me.btnP2On.Size = New System.Drawing.Size(72, 24)
        Me.btnP2On.TabIndex = 22
        Me.btnP2On.Tag = "3"
        Me.btnP2On.Text = "On"
        '
        'btnP2Off
        '
        Me.btnP2Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnP2Off.ForeColor = System.Drawing.Color.White
        Me.btnP2Off.Location = New System.Drawing.Point(110, 58)
        Me.btnP2Off.Name = "btnP2Off"
        Me.btnP2Off.Size = New System.Drawing.Size(72, 24)
        Me.btnP2Off.TabIndex = 21
        Me.btnP2Off.Tag = "3"
        Me.btnP2Off.Text = " Off"
        '
        'lblFSP1Out
        '
        Me.lblFSP1Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFSP1Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFSP1Out.Location = New System.Drawing.Point(260, 30)
        Me.lblFSP1Out.Name = "lblFSP1Out"
        Me.lblFSP1Out.Size = New System.Drawing.Size(58, 20)
        Me.lblFSP1Out.TabIndex = 13
        Me.lblFSP1Out.Tag = "2"
        '
        'btnP1On
        '
        Me.btnP1On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnP1On.ForeColor = System.Drawing.Color.White
        Me.btnP1On.Location = New System.Drawing.Point(186, 28)
        Me.btnP1On.Name = "btnP1On"
        Me.btnP1On.Size = New System.Drawing.Size(72, 24)
        Me.btnP1On.TabIndex = 12
        Me.btnP1On.Tag = "2"
        Me.btnP1On.Text = "On"
        '
        'btnP1Off
        '
        Me.btnP1Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnP1Off.ForeColor = System.Drawing.Color.White
        Me.btnP1Off.Location = New System.Drawing.Point(110, 28)
        Me.btnP1Off.Name = "btnP1Off"
        Me.btnP1Off.Size = New System.Drawing.Size(72, 24)
        Me.btnP1Off.TabIndex = 11
        Me.btnP1Off.Tag = "2"
        Me.btnP1Off.Text = " Off"
        '
        'lblFSP3
        '
        Me.lblFSP3.Location = New System.Drawing.Point(6, 88)
        Me.lblFSP3.Name = "lblFSP3"
        Me.lblFSP3.Size = New System.Drawing.Size(100, 20)
        Me.lblFSP3.TabIndex = 30
        Me.lblFSP3.Text = "Pump3"
        '
        'lblFSP2
        '
        Me.lblFSP2.Location = New System.Drawing.Point(6, 60)
        Me.lblFSP2.Name = "lblFSP2"
        Me.lblFSP2.Size = New System.Drawing.Size(100, 20)
        Me.lblFSP2.TabIndex = 20
        Me.lblFSP2.Text = "Pump2"
        '
        'lblFSP1
        '
        Me.lblFSP1.Location = New System.Drawing.Point(6, 32)
        Me.lblFSP1.Name = "lblFSP1"
        Me.lblFSP1.Size = New System.Drawing.Size(100, 20)
        Me.lblFSP1.TabIndex = 10
        Me.lblFSP1.Tag = "2"
        Me.lblFSP1.Text = "Pump1"
        '
        'grpGasMix
        '
        Me.grpGasMix.Controls.Add(Me.btnSGOff)
        Me.grpGasMix.Controls.Add(Me.btnSGCO2)
        Me.grpGasMix.Controls.Add(Me.btnSGN2)
        Me.grpGasMix.Controls.Add(Me.btnSGO2)
        Me.grpGasMix.Controls.Add(Me.btnSGAir)
        Me.grpGasMix.Location = New System.Drawing.Point(378, 44)
        Me.grpGasMix.Name = "grpGasMix"
        Me.grpGasMix.Size = New System.Drawing.Size(354, 70)
        Me.grpGasMix.TabIndex = 1
        Me.grpGasMix.TabStop = False
        Me.grpGasMix.Text = "Sparge Gas Mix"
        '
        'btnSGOff
        '
        Me.btnSGOff.BackColor = System.Drawing.Color.MediumBlue
        Me.btnSGOff.ForeColor = System.Drawing.Color.White
        Me.btnSGOff.Location = New System.Drawing.Point(282, 26)
        Me.btnSGOff.Name = "btnSGOff"
        Me.btnSGOff.Size = New System.Drawing.Size(60, 36)
        Me.btnSGOff.TabIndex = 104
        Me.btnSGOff.Tag = "124"
        Me.btnSGOff.Text = "Off"
        '
        'btnSGCO2
        '
        Me.btnSGCO2.BackColor = System.Drawing.Color.MediumBlue
        Me.btnSGCO2.ForeColor = System.Drawing.Color.White
        Me.btnSGCO2.Location = New System.Drawing.Point(214, 26)
        Me.btnSGCO2.Name = "btnSGCO2"
        Me.btnSGCO2.Size = New System.Drawing.Size(60, 36)
        Me.btnSGCO2.TabIndex = 103
        Me.btnSGCO2.Tag = "24"
        Me.btnSGCO2.Text = "CO2"
        '
        'btnSGN2
        '
        Me.btnSGN2.BackColor = System.Drawing.Color.MediumBlue
        Me.btnSGN2.ForeColor = System.Drawing.Color.White
        Me.btnSGN2.Location = New System.Drawing.Point(146, 26)
        Me.btnSGN2.Name = "btnSGN2"
        Me.btnSGN2.Size = New System.Drawing.Size(60, 36)
        Me.btnSGN2.TabIndex = 102
        Me.btnSGN2.Tag = "25"
        Me.btnSGN2.Text = "N2"
        '
        'btnSGO2
        '
        Me.btnSGO2.BackColor = System.Drawing.Color.MediumBlue
        Me.btnSGO2.ForeColor = System.Drawing.Color.White
        Me.btnSGO2.Location = New System.Drawing.Point(78, 26)
        Me.btnSGO2.Name = "btnSGO2"
        Me.btnSGO2.Size = New System.Drawing.Size(60, 36)
        Me.btnSGO2.TabIndex = 101
        Me.btnSGO2.Tag = "26"
        Me.btnSGO2.Text = "O2"
        '
        'btnSGAir
        '
        Me.btnSGAir.BackColor = System.Drawing.Color.MediumBlue
        Me.btnSGAir.ForeColor = System.Drawing.Color.White
        Me.btnSGAir.Location = New System.Drawing.Point(10, 26)
        Me.btnSGAir.Name = "btnSGAir"
        Me.btnSGAir.Size = New System.Drawing.Size(60, 36)
        Me.btnSGAir.TabIndex = 100
        Me.btnSGAir.Tag = "27"
        Me.btnSGAir.Text = "Air"
        '
        'grpOvlMix
        '
        Me.grpOvlMix.Controls.Add(Me.btnOGOff)
        Me.grpOvlMix.Controls.Add(Me.btnOGCO2)
        Me.grpOvlMix.Controls.Add(Me.btnOGN2)
        Me.grpOvlMix.Controls.Add(Me.btnOGO2)
        Me.grpOvlMix.Controls.Add(Me.btnOGAir)
        Me.grpOvlMix.Location = New System.Drawing.Point(378, 120)
        Me.grpOvlMix.Name = "grpOvlMix"
        Me.grpOvlMix.Size = New System.Drawing.Size(356, 70)
        Me.grpOvlMix.TabIndex = 2
        Me.grpOvlMix.TabStop = False
        Me.grpOvlMix.Text = "Overlay Gas Mix"
        '
        'btnOGOff
        '
        Me.btnOGOff.BackColor = System.Drawing.Color.MediumBlue
        Me.btnOGOff.ForeColor = System.Drawing.Color.White
        Me.btnOGOff.Location = New System.Drawing.Point(282, 26)
        Me.btnOGOff.Name = "btnOGOff"
        Me.btnOGOff.Size = New System.Drawing.Size(60, 36)
        Me.btnOGOff.TabIndex = 204
        Me.btnOGOff.Tag = "128"
        Me.btnOGOff.Text = "Off"
        '
        'btnOGCO2
        '
        Me.btnOGCO2.BackColor = System.Drawing.Color.MediumBlue
        Me.btnOGCO2.ForeColor = System.Drawing.Color.White
        Me.btnOGCO2.Location = New System.Drawing.Point(214, 26)
        Me.btnOGCO2.Name = "btnOGCO2"
        Me.btnOGCO2.Size = New System.Drawing.Size(60, 36)
        Me.btnOGCO2.TabIndex = 203
        Me.btnOGCO2.Tag = "31"
        Me.btnOGCO2.Text = "CO2"
        '
        'btnOGN2
        '
        Me.btnOGN2.BackColor = System.Drawing.Color.MediumBlue
        Me.btnOGN2.ForeColor = System.Drawing.Color.White
        Me.btnOGN2.Location = New System.Drawing.Point(146, 26)
        Me.btnOGN2.Name = "btnOGN2"
        Me.btnOGN2.Size = New System.Drawing.Size(60, 36)
        Me.btnOGN2.TabIndex = 202
        Me.btnOGN2.Tag = "30"
        Me.btnOGN2.Text = "N2"
        '
        'btnOGO2
        '
        Me.btnOGO2.BackColor = System.Drawing.Color.MediumBlue
        Me.btnOGO2.ForeColor = System.Drawing.Color.White
        Me.btnOGO2.Location = New System.Drawing.Point(78, 26)
        Me.btnOGO2.Name = "btnOGO2"
        Me.btnOGO2.Size = New System.Drawing.Size(60, 36)
        Me.btnOGO2.TabIndex = 201
        Me.btnOGO2.Tag = "29"
        Me.btnOGO2.Text = "O2"
        '
        'btnOGAir
        '
        Me.btnOGAir.BackColor = System.Drawing.Color.MediumBlue
        Me.btnOGAir.ForeColor = System.Drawing.Color.White
        Me.btnOGAir.Location = New System.Drawing.Point(10, 26)
        Me.btnOGAir.Name = "btnOGAir"
        Me.btnOGAir.Size = New System.Drawing.Size(60, 36)
        Me.btnOGAir.TabIndex = 200
        Me.btnOGAir.Tag = "28"
        Me.btnOGAir.Text = "Air"
        '
        'grpTMFC
        '
        Me.grpTMFC.Controls.Add(Me.btnGS4)
        Me.grpTMFC.Controls.Add(Me.btnGS3)
        Me.grpTMFC.Controls.Add(Me.btnGS2)
        Me.grpTMFC.Controls.Add(Me.btnGS1)
        Me.grpTMFC.Controls.Add(Me.lblG4OU)
        Me.grpTMFC.Controls.Add(Me.Label37)
        Me.grpTMFC.Controls.Add(Me.lblG4SP)
        Me.grpTMFC.Controls.Add(Me.Label39)
        Me.grpTMFC.Controls.Add(Me.lblG4PV)
        Me.grpTMFC.Controls.Add(Me.Label41)
        Me.grpTMFC.Controls.Add(Me.lblG3OU)
        Me.grpTMFC.Controls.Add(Me.Label44)
        Me.grpTMFC.Controls.Add(Me.lblG3SP)
        Me.grpTMFC.Controls.Add(Me.Label46)
        Me.grpTMFC.Controls.Add(Me.lblG3PV)
        Me.grpTMFC.Controls.Add(Me.Label48)
        Me.grpTMFC.Controls.Add(Me.lblG2OU)
        Me.grpTMFC.Controls.Add(Me.Label30)
        Me.grpTMFC.Controls.Add(Me.lblG2SP)
        Me.grpTMFC.Controls.Add(Me.Label32)
        Me.grpTMFC.Controls.Add(Me.lblG2PV)
        Me.grpTMFC.Controls.Add(Me.Label34)
        Me.grpTMFC.Controls.Add(Me.lblG1OU)
        Me.grpTMFC.Controls.Add(Me.Label27)
        Me.grpTMFC.Controls.Add(Me.lblG1SP)
        Me.grpTMFC.Controls.Add(Me.Label25)
        Me.grpTMFC.Controls.Add(Me.lblG1PV)
        Me.grpTMFC.Controls.Add(Me.Label23)
        Me.grpTMFC.Location = New System.Drawing.Point(376, 200)
        Me.grpTMFC.Name = "grpTMFC"
        Me.grpTMFC.Size = New System.Drawing.Size(360, 140)
        Me.grpTMFC.TabIndex = 3
        Me.grpTMFC.TabStop = False
        Me.grpTMFC.Text = "TMFCs"
        '
        'btnGS4
        '
        Me.btnGS4.ForeColor = System.Drawing.Color.White
        Me.btnGS4.Location = New System.Drawing.Point(10, 110)
        Me.btnGS4.Name = "btnGS4"
        Me.btnGS4.Size = New System.Drawing.Size(84, 24)
        Me.btnGS4.TabIndex = 40
        Me.btnGS4.Text = "GasFlo"
        '
        'btnGS3
        '
        Me.btnGS3.ForeColor = System.Drawing.Color.White
        Me.btnGS3.Location = New System.Drawing.Point(10, 82)
        Me.btnGS3.Name = "btnGS3"
        Me.btnGS3.Size = New System.Drawing.Size(84, 24)
        Me.btnGS3.TabIndex = 30
        Me.btnGS3.Text = "GasFlo"
        '
        'btnGS2
        '
        Me.btnGS2.ForeColor = System.Drawing.Color.White
        Me.btnGS2.Location = New System.Drawing.Point(10, 54)
        Me.btnGS2.Name = "btnGS2"
        Me.btnGS2.Size = New System.Drawing.Size(84, 24)
        Me.btnGS2.TabIndex = 20
        Me.btnGS2.Text = "GasFlo"
        '
        'btnGS1
        '
        Me.btnGS1.ForeColor = System.Drawing.Color.White
        Me.btnGS1.Location = New System.Drawing.Point(10, 26)
        Me.btnGS1.Name = "btnGS1"
        Me.btnGS1.Size = New System.Drawing.Size(84, 24)
        Me.btnGS1.TabIndex = 10
        Me.btnGS1.Text = "GasFlo"
        '
        'lblG4OU
        '
        Me.lblG4OU.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG4OU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG4OU.Location = New System.Drawing.Point(304, 114)
        Me.lblG4OU.Name = "lblG4OU"
        Me.lblG4OU.Size = New System.Drawing.Size(52, 18)
        Me.lblG4OU.TabIndex = 46
        Me.lblG4OU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(270, 114)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(36, 18)
        Me.Label37.TabIndex = 45
        Me.Label37.Text = "OU:"
        '
        'lblG4SP
        '
        Me.lblG4SP.BackColor = System.Drawing.Color.White
        Me.lblG4SP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG4SP.Location = New System.Drawing.Point(220, 114)
        Me.lblG4SP.Name = "lblG4SP"
        Me.lblG4SP.Size = New System.Drawing.Size(48, 18)
        Me.lblG4SP.TabIndex = 44
        Me.lblG4SP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(186, 114)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(38, 18)
        Me.Label39.TabIndex = 43
        Me.Label39.Text = "SP:"
        '
        'lblG4PV
        '
        Me.lblG4PV.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG4PV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG4PV.Location = New System.Drawing.Point(130, 114)
        Me.lblG4PV.Name = "lblG4PV"
        Me.lblG4PV.Size = New System.Drawing.Size(48, 18)
        Me.lblG4PV.TabIndex = 42
        Me.lblG4PV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(98, 114)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(36, 18)
        Me.Label41.TabIndex = 41
        Me.Label41.Text = "PV:"
        '
        'lblG3OU
        '
        Me.lblG3OU.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG3OU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG3OU.Location = New System.Drawing.Point(304, 86)
        Me.lblG3OU.Name = "lblG3OU"
        Me.lblG3OU.Size = New System.Drawing.Size(52, 18)
        Me.lblG3OU.TabIndex = 36
        Me.lblG3OU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(270, 86)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(36, 18)
        Me.Label44.TabIndex = 35
        Me.Label44.Text = "OU:"
        '
        'lblG3SP
        '
        Me.lblG3SP.BackColor = System.Drawing.Color.White
        Me.lblG3SP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG3SP.Location = New System.Drawing.Point(220, 86)
        Me.lblG3SP.Name = "lblG3SP"
        Me.lblG3SP.Size = New System.Drawing.Size(48, 18)
        Me.lblG3SP.TabIndex = 34
        Me.lblG3SP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(186, 86)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(38, 18)
        Me.Label46.TabIndex = 33
        Me.Label46.Text = "SP:"
        '
        'lblG3PV
        '
        Me.lblG3PV.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG3PV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG3PV.Location = New System.Drawing.Point(132, 86)
        Me.lblG3PV.Name = "lblG3PV"
        Me.lblG3PV.Size = New System.Drawing.Size(48, 18)
        Me.lblG3PV.TabIndex = 32
        Me.lblG3PV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(98, 86)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(36, 18)
        Me.Label48.TabIndex = 31
        Me.Label48.Text = "PV:"
        '
        'lblG2OU
        '
        Me.lblG2OU.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG2OU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG2OU.Location = New System.Drawing.Point(304, 58)
        Me.lblG2OU.Name = "lblG2OU"
        Me.lblG2OU.Size = New System.Drawing.Size(52, 18)
        Me.lblG2OU.TabIndex = 26
        Me.lblG2OU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(270, 58)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(36, 18)
        Me.Label30.TabIndex = 25
        Me.Label30.Text = "OU:"
        '
        'lblG2SP
        '
        Me.lblG2SP.BackColor = System.Drawing.Color.White
        Me.lblG2SP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG2SP.Location = New System.Drawing.Point(220, 58)
        Me.lblG2SP.Name = "lblG2SP"
        Me.lblG2SP.Size = New System.Drawing.Size(48, 18)
        Me.lblG2SP.TabIndex = 24
        Me.lblG2SP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(186, 58)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(38, 18)
        Me.Label32.TabIndex = 23
        Me.Label32.Text = "SP:"
        '
        'lblG2PV
        '
        Me.lblG2PV.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG2PV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG2PV.Location = New System.Drawing.Point(132, 58)
        Me.lblG2PV.Name = "lblG2PV"
        Me.lblG2PV.Size = New System.Drawing.Size(48, 18)
        Me.lblG2PV.TabIndex = 22
        Me.lblG2PV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(98, 58)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(36, 18)
        Me.Label34.TabIndex = 21
        Me.Label34.Text = "PV:"
        '
        'lblG1OU
        '
        Me.lblG1OU.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG1OU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG1OU.Location = New System.Drawing.Point(304, 30)
        Me.lblG1OU.Name = "lblG1OU"
        Me.lblG1OU.Size = New System.Drawing.Size(52, 18)
        Me.lblG1OU.TabIndex = 16
        Me.lblG1OU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(270, 30)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(36, 18)
        Me.Label27.TabIndex = 15
        Me.Label27.Text = "OU:"
        '
        'lblG1SP
        '
        Me.lblG1SP.BackColor = System.Drawing.Color.White
        Me.lblG1SP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG1SP.Location = New System.Drawing.Point(220, 30)
        Me.lblG1SP.Name = "lblG1SP"
        Me.lblG1SP.Size = New System.Drawing.Size(48, 18)
        Me.lblG1SP.TabIndex = 14
        Me.lblG1SP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(186, 30)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(38, 18)
        Me.Label25.TabIndex = 13
        Me.Label25.Text = "SP:"
        '
        'lblG1PV
        '
        Me.lblG1PV.BackColor = System.Drawing.Color.Gainsboro
        Me.lblG1PV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblG1PV.Location = New System.Drawing.Point(132, 30)
        Me.lblG1PV.Name = "lblG1PV"
        Me.lblG1PV.Size = New System.Drawing.Size(48, 18)
        Me.lblG1PV.TabIndex = 12
        Me.lblG1PV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(98, 30)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(36, 18)
        Me.Label23.TabIndex = 11
        Me.Label23.Text = "PV:"
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.cmdSterUp)
        Me.grpOutput.Controls.Add(Me.cmdSterDn)
        Me.grpOutput.Controls.Add(Me.lblSO8Out)
        Me.grpOutput.Controls.Add(Me.btnS8On)
        Me.grpOutput.Controls.Add(Me.btnS8Off)
        Me.grpOutput.Controls.Add(Me.lblSO8)
        Me.grpOutput.Controls.Add(Me.lblSO7Out)
        Me.grpOutput.Controls.Add(Me.btnS7On)
        Me.grpOutput.Controls.Add(Me.btnS7Off)
        Me.grpOutput.Controls.Add(Me.lblSO7)
        Me.grpOutput.Controls.Add(Me.lblSO6Out)
        Me.grpOutput.Controls.Add(Me.btnS6On)
        Me.grpOutput.Controls.Add(Me.btnS6Off)
        Me.grpOutput.Controls.Add(Me.lblSO6)
        Me.grpOutput.Controls.Add(Me.lblSO5Out)
        Me.grpOutput.Controls.Add(Me.btnS5On)
        Me.grpOutput.Controls.Add(Me.btnS5Off)
        Me.grpOutput.Controls.Add(Me.lblSO5)
        Me.grpOutput.Controls.Add(Me.lblSO4Out)
        Me.grpOutput.Controls.Add(Me.btnS4On)
        Me.grpOutput.Controls.Add(Me.btnS4Off)
        Me.grpOutput.Controls.Add(Me.lblSO4)
        Me.grpOutput.Controls.Add(Me.lblSO3Out)
        Me.grpOutput.Controls.Add(Me.btnS3On)
        Me.grpOutput.Controls.Add(Me.btnS3Off)
        Me.grpOutput.Controls.Add(Me.lblSO3)
        Me.grpOutput.Controls.Add(Me.lblSO2Out)
        Me.grpOutput.Controls.Add(Me.btnS2On)
        Me.grpOutput.Controls.Add(Me.btnS2Off)
        Me.grpOutput.Controls.Add(Me.lblSO2)
        Me.grpOutput.Controls.Add(Me.lblSO1Out)
        Me.grpOutput.Controls.Add(Me.btnS1On)
        Me.grpOutput.Controls.Add(Me.btnS1Off)
        Me.grpOutput.Controls.Add(Me.lblSO1)
        Me.grpOutput.Location = New System.Drawing.Point(8, 134)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(332, 300)
        Me.grpOutput.TabIndex = 4
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "Sterilize Output Overrides"
        '
        'cmdSterUp
        '
        Me.cmdSterUp.Location = New System.Drawing.Point(176, 272)
        Me.cmdSterUp.Name = "cmdSterUp"
        Me.cmdSterUp.Size = New System.Drawing.Size(74, 24)
        Me.cmdSterUp.TabIndex = 85
        Me.cmdSterUp.Text = ">>>>"
        Me.cmdSterUp.Visible = False
        '
        'cmdSterDn
        '
        Me.cmdSterDn.Location = New System.Drawing.Point(66, 272)
        Me.cmdSterDn.Name = "cmdSterDn"
        Me.cmdSterDn.Size = New System.Drawing.Size(74, 24)
        Me.cmdSterDn.TabIndex = 84
        Me.cmdSterDn.Text = "<<<<"
        Me.cmdSterDn.Visible = False
        '
        'lblSO8Out
        '
        Me.lblSO8Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO8Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO8Out.Location = New System.Drawing.Point(260, 242)
        Me.lblSO8Out.Name = "lblSO8Out"
        Me.lblSO8Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO8Out.TabIndex = 83
        Me.lblSO8Out.Tag = "2"
        '
        'btnS8On
        '
        Me.btnS8On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS8On.ForeColor = System.Drawing.Color.White
        Me.btnS8On.Location = New System.Drawing.Point(186, 240)
        Me.btnS8On.Name = "btnS8On"
        Me.btnS8On.Size = New System.Drawing.Size(72, 24)
        Me.btnS8On.TabIndex = 82
        Me.btnS8On.Tag = "2"
        Me.btnS8On.Text = "On"
        '
        'btnS8Off
        '
        Me.btnS8Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS8Off.ForeColor = System.Drawing.Color.White
        Me.btnS8Off.Location = New System.Drawing.Point(110, 240)
        Me.btnS8Off.Name = "btnS8Off"
        Me.btnS8Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS8Off.TabIndex = 81
        Me.btnS8Off.Tag = "2"
        Me.btnS8Off.Text = " Off"
        '
        'lblSO8
        '
        Me.lblSO8.Location = New System.Drawing.Point(6, 244)
        Me.lblSO8.Name = "lblSO8"
        Me.lblSO8.Size = New System.Drawing.Size(100, 20)
        Me.lblSO8.TabIndex = 80
        Me.lblSO8.Tag = "2"
        Me.lblSO8.Text = "Dev8"
        '
        'lblSO7Out
        '
        Me.lblSO7Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO7Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO7Out.Location = New System.Drawing.Point(260, 210)
        Me.lblSO7Out.Name = "lblSO7Out"
        Me.lblSO7Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO7Out.TabIndex = 73
        Me.lblSO7Out.Tag = "2"
        '
        'btnS7On
        '
        Me.btnS7On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS7On.ForeColor = System.Drawing.Color.White
        Me.btnS7On.Location = New System.Drawing.Point(186, 208)
        Me.btnS7On.Name = "btnS7On"
        Me.btnS7On.Size = New System.Drawing.Size(72, 24)
        Me.btnS7On.TabIndex = 72
        Me.btnS7On.Tag = "2"
        Me.btnS7On.Text = "On"
        '
        'btnS7Off
        '
        Me.btnS7Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS7Off.ForeColor = System.Drawing.Color.White
        Me.btnS7Off.Location = New System.Drawing.Point(110, 208)
        Me.btnS7Off.Name = "btnS7Off"
        Me.btnS7Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS7Off.TabIndex = 71
        Me.btnS7Off.Tag = "2"
        Me.btnS7Off.Text = " Off"
        '
        'lblSO7
        '
        Me.lblSO7.Location = New System.Drawing.Point(6, 212)
        Me.lblSO7.Name = "lblSO7"
        Me.lblSO7.Size = New System.Drawing.Size(100, 20)
        Me.lblSO7.TabIndex = 70
        Me.lblSO7.Tag = "2"
        Me.lblSO7.Text = "Dev7"
        '
        'lblSO6Out
        '
        Me.lblSO6Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO6Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO6Out.Location = New System.Drawing.Point(260, 180)
        Me.lblSO6Out.Name = "lblSO6Out"
        Me.lblSO6Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO6Out.TabIndex = 63
        Me.lblSO6Out.Tag = "2"
        '
        'btnS6On
        '
        Me.btnS6On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS6On.ForeColor = System.Drawing.Color.White
        Me.btnS6On.Location = New System.Drawing.Point(186, 178)
        Me.btnS6On.Name = "btnS6On"
        Me.btnS6On.Size = New System.Drawing.Size(72, 24)
        Me.btnS6On.TabIndex = 62
        Me.btnS6On.Tag = "2"
        Me.btnS6On.Text = "On"
        '
        'btnS6Off
        '
        Me.btnS6Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS6Off.ForeColor = System.Drawing.Color.White
        Me.btnS6Off.Location = New System.Drawing.Point(110, 178)
        Me.btnS6Off.Name = "btnS6Off"
        Me.btnS6Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS6Off.TabIndex = 61
        Me.btnS6Off.Tag = "2"
        Me.btnS6Off.Text = " Off"
        '
        'lblSO6
        '
        Me.lblSO6.Location = New System.Drawing.Point(6, 182)
        Me.lblSO6.Name = "lblSO6"
        Me.lblSO6.Size = New System.Drawing.Size(100, 20)
        Me.lblSO6.TabIndex = 60
        Me.lblSO6.Tag = "2"
        Me.lblSO6.Text = "Dev6"
        '
        'lblSO5Out
        '
        Me.lblSO5Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO5Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO5Out.Location = New System.Drawing.Point(260, 150)
        Me.lblSO5Out.Name = "lblSO5Out"
        Me.lblSO5Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO5Out.TabIndex = 53
        Me.lblSO5Out.Tag = "2"
        '
        'btnS5On
        '
        Me.btnS5On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS5On.ForeColor = System.Drawing.Color.White
        Me.btnS5On.Location = New System.Drawing.Point(186, 148)
        Me.btnS5On.Name = "btnS5On"
        Me.btnS5On.Size = New System.Drawing.Size(72, 24)
        Me.btnS5On.TabIndex = 52
        Me.btnS5On.Tag = "2"
        Me.btnS5On.Text = "On"
        '
        'btnS5Off
        '
        Me.btnS5Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS5Off.ForeColor = System.Drawing.Color.White
        Me.btnS5Off.Location = New System.Drawing.Point(110, 148)
        Me.btnS5Off.Name = "btnS5Off"
        Me.btnS5Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS5Off.TabIndex = 51
        Me.btnS5Off.Tag = "2"
        Me.btnS5Off.Text = " Off"
        '
        'lblSO5
        '
        Me.lblSO5.Location = New System.Drawing.Point(6, 152)
        Me.lblSO5.Name = "lblSO5"
        Me.lblSO5.Size = New System.Drawing.Size(100, 20)
        Me.lblSO5.TabIndex = 50
        Me.lblSO5.Tag = "2"
        Me.lblSO5.Text = "Dev5"
        '
        'lblSO4Out
        '
        Me.lblSO4Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO4Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO4Out.Location = New System.Drawing.Point(260, 120)
        Me.lblSO4Out.Name = "lblSO4Out"
        Me.lblSO4Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO4Out.TabIndex = 43
        Me.lblSO4Out.Tag = "2"
        '
        'btnS4On
        '
        Me.btnS4On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS4On.ForeColor = System.Drawing.Color.White
        Me.btnS4On.Location = New System.Drawing.Point(186, 118)
        Me.btnS4On.Name = "btnS4On"
        Me.btnS4On.Size = New System.Drawing.Size(72, 24)
        Me.btnS4On.TabIndex = 42
        Me.btnS4On.Tag = "2"
        Me.btnS4On.Text = "On"
        '
        'btnS4Off
        '
        Me.btnS4Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS4Off.ForeColor = System.Drawing.Color.White
        Me.btnS4Off.Location = New System.Drawing.Point(110, 118)
        Me.btnS4Off.Name = "btnS4Off"
        Me.btnS4Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS4Off.TabIndex = 41
        Me.btnS4Off.Tag = "2"
        Me.btnS4Off.Text = " Off"
        '
        'lblSO4
        '
        Me.lblSO4.Location = New System.Drawing.Point(6, 122)
        Me.lblSO4.Name = "lblSO4"
        Me.lblSO4.Size = New System.Drawing.Size(100, 20)
        Me.lblSO4.TabIndex = 40
        Me.lblSO4.Tag = "2"
        Me.lblSO4.Text = "Dev4"
        '
        'lblSO3Out
        '
        Me.lblSO3Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO3Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO3Out.Location = New System.Drawing.Point(260, 90)
        Me.lblSO3Out.Name = "lblSO3Out"
        Me.lblSO3Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO3Out.TabIndex = 33
        Me.lblSO3Out.Tag = "2"
        '
        'btnS3On
        '
        Me.btnS3On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS3On.ForeColor = System.Drawing.Color.White
        Me.btnS3On.Location = New System.Drawing.Point(186, 88)
        Me.btnS3On.Name = "btnS3On"
        Me.btnS3On.Size = New System.Drawing.Size(72, 24)
        Me.btnS3On.TabIndex = 32
        Me.btnS3On.Tag = "2"
        Me.btnS3On.Text = "On"
        '
        'btnS3Off
        '
        Me.btnS3Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS3Off.ForeColor = System.Drawing.Color.White
        Me.btnS3Off.Location = New System.Drawing.Point(110, 88)
        Me.btnS3Off.Name = "btnS3Off"
        Me.btnS3Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS3Off.TabIndex = 31
        Me.btnS3Off.Tag = "2"
        Me.btnS3Off.Text = " Off"
        '
        'lblSO3
        '
        Me.lblSO3.Location = New System.Drawing.Point(6, 92)
        Me.lblSO3.Name = "lblSO3"
        Me.lblSO3.Size = New System.Drawing.Size(100, 20)
        Me.lblSO3.TabIndex = 30
        Me.lblSO3.Tag = "2"
        Me.lblSO3.Text = "Dev3"
        '
        'lblSO2Out
        '
        Me.lblSO2Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO2Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO2Out.Location = New System.Drawing.Point(260, 60)
        Me.lblSO2Out.Name = "lblSO2Out"
        Me.lblSO2Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO2Out.TabIndex = 23
        Me.lblSO2Out.Tag = "2"
        '
        'btnS2On
        '
        Me.btnS2On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS2On.ForeColor = System.Drawing.Color.White
        Me.btnS2On.Location = New System.Drawing.Point(186, 58)
        Me.btnS2On.Name = "btnS2On"
        Me.btnS2On.Size = New System.Drawing.Size(72, 24)
        Me.btnS2On.TabIndex = 22
        Me.btnS2On.Tag = "2"
        Me.btnS2On.Text = "On"
        '
        'btnS2Off
        '
        Me.btnS2Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS2Off.ForeColor = System.Drawing.Color.White
        Me.btnS2Off.Location = New System.Drawing.Point(110, 58)
        Me.btnS2Off.Name = "btnS2Off"
        Me.btnS2Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS2Off.TabIndex = 21
        Me.btnS2Off.Tag = "2"
        Me.btnS2Off.Text = " Off"
        '
        'lblSO2
        '
        Me.lblSO2.Location = New System.Drawing.Point(6, 62)
        Me.lblSO2.Name = "lblSO2"
        Me.lblSO2.Size = New System.Drawing.Size(100, 20)
        Me.lblSO2.TabIndex = 20
        Me.lblSO2.Tag = "2"
        Me.lblSO2.Text = "Dev2"
        '
        'lblSO1Out
        '
        Me.lblSO1Out.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSO1Out.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSO1Out.Location = New System.Drawing.Point(260, 30)
        Me.lblSO1Out.Name = "lblSO1Out"
        Me.lblSO1Out.Size = New System.Drawing.Size(58, 20)
        Me.lblSO1Out.TabIndex = 13
        Me.lblSO1Out.Tag = "2"
        '
        'btnS1On
        '
        Me.btnS1On.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS1On.ForeColor = System.Drawing.Color.White
        Me.btnS1On.Location = New System.Drawing.Point(186, 28)
        Me.btnS1On.Name = "btnS1On"
        Me.btnS1On.Size = New System.Drawing.Size(72, 24)
        Me.btnS1On.TabIndex = 12
        Me.btnS1On.Tag = "2"
        Me.btnS1On.Text = "On"
        '
        'btnS1Off
        '
        Me.btnS1Off.BackColor = System.Drawing.Color.MediumBlue
        Me.btnS1Off.ForeColor = System.Drawing.Color.White
        Me.btnS1Off.Location = New System.Drawing.Point(110, 28)
        Me.btnS1Off.Name = "btnS1Off"
        Me.btnS1Off.Size = New System.Drawing.Size(72, 24)
        Me.btnS1Off.TabIndex = 11
        Me.btnS1Off.Tag = "2"
        Me.btnS1Off.Text = " Off"
        '
        'lblSO1
        '
        Me.lblSO1.Location = New System.Drawing.Point(6, 32)
        Me.lblSO1.Name = "lblSO1"
        Me.lblSO1.Size = New System.Drawing.Size(100, 20)
        Me.lblSO1.TabIndex = 10
        Me.lblSO1.Tag = "2"
        Me.lblSO1.Text = "Dev1"
        '
        'grpVSPumps
        '
        Me.grpVSPumps.Controls.Add(Me.btnVSP2)
        Me.grpVSPumps.Controls.Add(Me.btnVSP1)
        Me.grpVSPumps.Controls.Add(Me.lblVSOU2)
        Me.grpVSPumps.Controls.Add(Me.Label51)
        Me.grpVSPumps.Controls.Add(Me.lblVSSP2)
        Me.grpVSPumps.Controls.Add(Me.Label53)
        Me.grpVSPumps.Controls.Add(Me.lblVSOU1)
        Me.grpVSPumps.Controls.Add(Me.Label58)
        Me.grpVSPumps.Controls.Add(Me.lblVSSP1)
        Me.grpVSPumps.Controls.Add(Me.Label60)
        Me.grpVSPumps.Location = New System.Drawing.Point(376, 350)
        Me.grpVSPumps.Name = "grpVSPumps"
        Me.grpVSPumps.Size = New System.Drawing.Size(360, 84)
        Me.grpVSPumps.TabIndex = 5
        Me.grpVSPumps.TabStop = False
        Me.grpVSPumps.Text = "Variable Speed Pumps"
        '
        'btnVSP2
        '
        Me.btnVSP2.ForeColor = System.Drawing.Color.White
        Me.btnVSP2.Location = New System.Drawing.Point(12, 54)
        Me.btnVSP2.Name = "btnVSP2"
        Me.btnVSP2.Size = New System.Drawing.Size(108, 24)
        Me.btnVSP2.TabIndex = 20
        Me.btnVSP2.Text = "VSPump"
        '
        'btnVSP1
        '
        Me.btnVSP1.ForeColor = System.Drawing.Color.White
        Me.btnVSP1.Location = New System.Drawing.Point(12, 26)
        Me.btnVSP1.Name = "btnVSP1"
        Me.btnVSP1.Size = New System.Drawing.Size(108, 24)
        Me.btnVSP1.TabIndex = 10
        Me.btnVSP1.Text = "VSPump"
        '
        'lblVSOU2
        '
        Me.lblVSOU2.BackColor = System.Drawing.Color.Gainsboro
        Me.lblVSOU2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVSOU2.Location = New System.Drawing.Point(290, 58)
        Me.lblVSOU2.Name = "lblVSOU2"
        Me.lblVSOU2.Size = New System.Drawing.Size(60, 18)
        Me.lblVSOU2.TabIndex = 24
        Me.lblVSOU2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(244, 58)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(36, 18)
        Me.Label51.TabIndex = 23
        Me.Label51.Text = "OU:"
        '
        'lblVSSP2
        '
        Me.lblVSSP2.BackColor = System.Drawing.Color.White
        Me.lblVSSP2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVSSP2.Location = New System.Drawing.Point(170, 58)
        Me.lblVSSP2.Name = "lblVSSP2"
        Me.lblVSSP2.Size = New System.Drawing.Size(46, 18)
        Me.lblVSSP2.TabIndex = 22
        Me.lblVSSP2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(136, 58)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(38, 18)
        Me.Label53.TabIndex = 21
        Me.Label53.Text = "SP:"
        '
        'lblVSOU1
        '
        Me.lblVSOU1.BackColor = System.Drawing.Color.Gainsboro
        Me.lblVSOU1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVSOU1.Location = New System.Drawing.Point(290, 30)
        Me.lblVSOU1.Name = "lblVSOU1"
        Me.lblVSOU1.Size = New System.Drawing.Size(60, 18)
        Me.lblVSOU1.TabIndex = 14
        Me.lblVSOU1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(244, 30)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(36, 18)
        Me.Label58.TabIndex = 13
        Me.Label58.Text = "OU:"
        '
        'lblVSSP1
        '
        Me.lblVSSP1.BackColor = System.Drawing.Color.White
        Me.lblVSSP1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVSSP1.Location = New System.Drawing.Point(170, 30)
        Me.lblVSSP1.Name = "lblVSSP1"
        Me.lblVSSP1.Size = New System.Drawing.Size(46, 18)
        Me.lblVSSP1.TabIndex = 12
        Me.lblVSSP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(136, 30)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(38, 18)
        Me.Label60.TabIndex = 11
        Me.Label60.Text = "SP:"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(380, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 22)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Buzzer:"
        '
        'btnBuzzOff
        '
        Me.btnBuzzOff.BackColor = System.Drawing.Color.MediumBlue
        Me.btnBuzzOff.ForeColor = System.Drawing.Color.White
        Me.btnBuzzOff.Location = New System.Drawing.Point(452, 6)
        Me.btnBuzzOff.Name = "btnBuzzOff"
        Me.btnBuzzOff.Size = New System.Drawing.Size(72, 24)
        Me.btnBuzzOff.TabIndex = 7
        Me.btnBuzzOff.Text = "Off"
        '
        'btnBuzzOn
        '
        Me.btnBuzzOn.BackColor = System.Drawing.Color.MediumBlue
        Me.btnBuzzOn.ForeColor = System.Drawing.Color.White
        Me.btnBuzzOn.Location = New System.Drawing.Point(528, 6)
        Me.btnBuzzOn.Name = "btnBuzzOn"
        Me.btnBuzzOn.Size = New System.Drawing.Size(72, 24)
        Me.btnBuzzOn.TabIndex = 8
        Me.btnBuzzOn.Text = "On"
        '
        'frmService
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 19)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(784, 438)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnBuzzOn)
        Me.Controls.Add(Me.btnBuzzOff)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grpVSPumps)
        Me.Controls.Add(Me.grpOutput)
        Me.Controls.Add(Me.grpTMFC)
        Me.Controls.Add(Me.grpOvlMix)
        Me.Controls.Add(Me.grpGasMix)
        Me.Controls.Add(Me.grpFSPumps)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmService"
        Me.grpFSPumps.ResumeLayout(False)
        Me.grpGasMix.ResumeLayout(False)
        Me.grpOvlMix.ResumeLayout(False)
        Me.grpTMFC.ResumeLayout(False)
        Me.grpOutput.ResumeLayout(False)
        Me.grpVSPumps.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
