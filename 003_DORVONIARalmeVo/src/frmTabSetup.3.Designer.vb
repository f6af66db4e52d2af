Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tabSetup = New System.Windows.Forms.TabControl
        Me.tabController = New System.Windows.Forms.TabPage
        Me.btnClrRst = New System.Windows.Forms.Button
        Me.lblLastRestart = New System.Windows.Forms.Label
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.chkPumps = New System.Windows.Forms.CheckBox
        Me.chkGasMix = New System.Windows.Forms.CheckBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.chkFoam = New System.Windows.Forms.CheckBox
        Me.chkpHDO = New System.Windows.Forms.CheckBox
        Me.chkTMFC = New System.Windows.Forms.CheckBox
        Me.chkFOvl = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkOvlMix = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblRange = New System.Windows.Forms.Label
        Me.lblNumTMFC = New System.Windows.Forms.Label
        Me.lblUnitType = New System.Windows.Forms.Label
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.txtOffTime = New System.Windows.Forms.TextBox
        Me.txtCyTime = New System.Windows.Forms.TextBox
        Me.lblOffTime = New System.Windows.Forms.Label
        Me.lblCyTime = New System.Windows.Forms.Label
        Me.lblCycle = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.cmdDone = New System.Windows.Forms.Button
        Me.lblType = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.optRedox = New System.Windows.Forms.RadioButton
        Me.optDualpH = New System.Windows.Forms.RadioButton
        Me.cmbVesselSize = New System.Windows.Forms.ComboBox
        Me.lblSize = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtUnitName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.optO2Enrh = New System.Windows.Forms.RadioButton
        Me.cmbMode = New System.Windows.Forms.ComboBox
        Me.opt3GasCCpH = New System.Windows.Forms.RadioButton
        Me.opt2Gas = New System.Windows.Forms.RadioButton
        Me.opt3GasDO = New System.Windows.Forms.RadioButton
        Me.opt4Gas = New System.Windows.Forms.RadioButton
        Me.Label26 = New System.Windows.Forms.Label
        Me.opt3GasNH3 = New System.Windows.Forms.RadioButton
        Me.tabRegional = New System.Windows.Forms.TabPage
        Me.cmdVol = New System.Windows.Forms.Button
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.lblCalWait = New System.Windows.Forms.Label
        Me.cmdCal = New System.Windows.Forms.Button
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstUpdateFiles = New System.Windows.Forms.ListBox
        Me.btnTrend = New System.Windows.Forms.Button
        Me.btnStatus = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.cmdMaint = New System.Windows.Forms.Button
        Me.lblBios = New System.Windows.Forms.Label
        Me.cmdBkup = New System.Windows.Forms.Button
        Me.lblErLog = New System.Windows.Forms.Label
        Me.cmbLogFilter = New System.Windows.Forms.ComboBox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.lblDLLRev = New System.Windows.Forms.Label
        Me.lblSoftwareRev = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmbLanguage = New System.Windows.Forms.ComboBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cmbMonth = New System.Windows.Forms.ComboBox
        Me.cmdSetTime = New System.Windows.Forms.Button
        Me.txtAMPM = New System.Windows.Forms.TextBox
        Me.txtMins = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtHours = New System.Windows.Forms.TextBox
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.txtDay = New System.Windows.Forms.TextBox
        Me.tabHardware = New System.Windows.Forms.TabPage
        Me.btnClrErrs = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtDG = New System.Windows.Forms.TextBox
        Me.txtSN = New System.Windows.Forms.TextBox
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnSetCompName = New System.Windows.Forms.Button
        Me.txtCompName = New System.Windows.Forms.TextBox
        Me.lblStName = New System.Windows.Forms.Label
        Me.lblScadaActive = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.cmdSetSCADA = New System.Windows.Forms.Button
        Me.txtUnitID = New System.Windows.Forms.TextBox
        Me.lblUID = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbSCADAMode = New System.Windows.Forms.ComboBox
        Me.cmdScanX = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSet3X = New System.Windows.Forms.Button
        Me.cmdSet2X = New System.Windows.Forms.Button
        Me.cmdSet1X = New System.Windows.Forms.Button
        Me.cmdReset3X = New System.Windows.Forms.Button
        Me.cmdReset2X = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdReset1X = New System.Windows.Forms.Button
        Me.NewHardware = New System.Windows.Forms.ListBox
        Me.Unit3Modules = New System.Windows.Forms.ListBox
        Me.Unit2Modules = New System.Windows.Forms.ListBox
        Me.Unit1Modules = New System.Windows.Forms.ListBox
        Me.cmdScan = New System.Windows.Forms.Button
        Me.lblHdw = New System.Windows.Forms.Label
        Me.cmdSet4 = New System.Windows.Forms.Button
        Me.cmdSet3 = New System.Windows.Forms.Button
        Me.cmdSet2 = New System.Windows.Forms.Button
        Me.cmdSet1 = New System.Windows.Forms.Button
        Me.cmdReset4 = New System.Windows.Forms.Button
        Me.cmdReset3 = New System.Windows.Forms.Button
        Me.cmdReset2 = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdReset1 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tabSetup.SuspendLayout()
        Me.tabController.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tabRegional.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tabHardware.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSetup
        '
        Me.tabSetup.Controls.Add(Me.tabController)
        Me.tabSetup.Controls.Add(Me.tabRegional)
        Me.tabSetup.Controls.Add(Me.tabHardware)
        Me.tabSetup.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabSetup.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabSetup.Location = New System.Drawing.Point(0, 0)
        Me.tabSetup.Name = "tabSetup"
        Me.tabSetup.SelectedIndex = 0
        Me.tabSetup.Size = New System.Drawing.Size(798, 488)
        Me.tabSetup.TabIndex = 0
        '
        'tabController
        '
        Me.tabController.BackColor = System.Drawing.Color.LightGray
        Me.tabController.Controls.Add(Me.btnClrRst)
        Me.tabController.Controls.Add(Me.lblLastRestart)
        Me.tabController.Controls.Add(Me.GroupBox11)
        Me.tabController.Controls.Add(Me.lblRange)
        Me.tabController.Controls.Add(Me.lblNumTMFC)
        Me.tabController.Controls.Add(Me.lblUnitType)
        Me.tabController.Controls.Add(Me.GroupBox10)
        Me.tabController.Controls.Add(Me.Label22)
        Me.tabController.Controls.Add(Me.Label12)
        Me.tabController.Controls.Add(Me.cmdDone)
        Me.tabController.Controls.Add(Me.lblType)
        Me.tabController.Controls.Add(Me.GroupBox5)
        Me.tabController.Controls.Add(Me.cmbVesselSize)
        Me.tabController.Controls.Add(Me.lblSize)
        Me.tabController.Controls.Add(Me.Label17)
        Me.tabController.Controls.Add(Me.txtUnitName)
        Me.tabController.Controls.Add(Me.lblName)
        Me.tabController.Controls.Add(Me.GroupBox6)
        Me.tabController.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabController.ForeColor = System.Drawing.Color.Black
        Me.tabController.Location = New System.Drawing.Point(4, 33)
        Me.tabController.Name = "tabController"
        Me.tabController.Size = New System.Drawing.Size(790, 451)
        Me.tabController.TabIndex = 0
        Me.tabController.Tag = "10"
        Me.tabController.Text = "Controller Setup"
        '
        'btnClrRst
        '
        Me.btnClrRst.Location = New System.Drawing.Point(616, 132)
        Me.btnClrRst.Name = "btnClrRst"
        Me.btnClrRst.Size = New System.Drawing.Size(100, 28)
        Me.btnClrRst.TabIndex = 33
        Me.btnClrRst.Text = "Clear"
        '
        'lblLastRestart
        '
        Me.lblLastRestart.ForeColor = System.Drawing.Color.Red
        Me.lblLastRestart.Location = New System.Drawing.Point(160, 140)
        Me.lblLastRestart.Name = "lblLastRestart"
        Me.lblLastRestart.Size = New System.Drawing.Size(444, 16)
        Me.lblLastRestart.TabIndex = 32
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkPumps)
        Me.GroupBox11.Controls.Add(Me.chkGasMix)
        Me.GroupBox11.Controls.Add(Me.Label32)
        Me.GroupBox11.Controls.Add(Me.chkFoam)
        Me.GroupBox11.Controls.Add(Me.chkpHDO)
        Me.GroupBox11.Controls.Add(Me.chkTMFC)
        Me.GroupBox11.Controls.Add(Me.chkFOvl)
        Me.GroupBox11.Controls.Add(Me.GroupBox2)
        Me.GroupBox11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox11.Location = New System.Drawing.Point(304, 160)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(228, 280)
        Me.GroupBox11.TabIndex = 31
        Me.GroupBox11.TabStop = False
        '
        'chkPumps
        '
        Me.chkPumps.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPumps.Location = New System.Drawing.Point(12, 236)
        Me.chkPumps.Name = "chkPumps"
        Me.chkPumps.Size = New System.Drawing.Size(176, 24)
        Me.chkPumps.TabIndex = 6
        Me.chkPumps.Text = "Pumps"
        '
        'chkGasMix
        '
        Me.chkGasMix.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGasMix.Location = New System.Drawing.Point(12, 140)
        Me.chkGasMix.Name = "chkGasMix"
        Me.chkGasMix.Size = New System.Drawing.Size(196, 24)
        Me.chkGasMix.TabIndex = 3
        Me.chkGasMix.Text = "Gas Mix "
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(8, 16)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(180, 20)
        Me.Label32.TabIndex = 2
        Me.Label32.Text = "BioFlo 115 Options"
        '
        'chkFoam
        '
        Me.chkFoam.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFoam.Location = New System.Drawing.Point(12, 92)
        Me.chkFoam.Name = "chkFoam"
        Me.chkFoam.Size = New System.Drawing.Size(196, 24)
        Me.chkFoam.TabIndex = 1
        Me.chkFoam.Text = "Foam/Level "
        '
        'chkpHDO
        '
        Me.chkpHDO.Enabled = False
        Me.chkpHDO.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkpHDO.Location = New System.Drawing.Point(12, 44)
        Me.chkpHDO.Name = "chkpHDO"
        Me.chkpHDO.Size = New System.Drawing.Size(168, 24)
        Me.chkpHDO.TabIndex = 0
        Me.chkpHDO.Text = "pH/DO"
        '
        'chkTMFC
        '
        Me.chkTMFC.Enabled = False
        Me.chkTMFC.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTMFC.Location = New System.Drawing.Point(12, 188)
        Me.chkTMFC.Name = "chkTMFC"
        Me.chkTMFC.Size = New System.Drawing.Size(180, 24)
        Me.chkTMFC.TabIndex = 4
        Me.chkTMFC.Text = "Gas Flow "
        '
        'chkFOvl
        '
        Me.chkFOvl.Location = New System.Drawing.Point(12, 136)
        Me.chkFOvl.Name = "chkFOvl"
        Me.chkFOvl.Size = New System.Drawing.Size(180, 24)
        Me.chkFOvl.TabIndex = 5
        Me.chkFOvl.Text = "Ferm. Overlay"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkOvlMix)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(228, 92)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Visible = False
        '
        'chkOvlMix
        '
        Me.chkOvlMix.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOvlMix.Location = New System.Drawing.Point(12, 32)
        Me.chkOvlMix.Name = "chkOvlMix"
        Me.chkOvlMix.Size = New System.Drawing.Size(208, 24)
        Me.chkOvlMix.TabIndex = 1
        Me.chkOvlMix.Text = "Gas Overlay Module"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(4, 12)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(164, 20)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Gas Overlay Options"
        '
        'lblRange
        '
        Me.lblRange.BackColor = System.Drawing.Color.Gainsboro
        Me.lblRange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRange.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRange.Location = New System.Drawing.Point(396, 112)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(192, 24)
        Me.lblRange.TabIndex = 30
        Me.lblRange.Text = "NA"
        '
        'lblNumTMFC
        '
        Me.lblNumTMFC.BackColor = System.Drawing.Color.Gainsboro
        Me.lblNumTMFC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNumTMFC.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumTMFC.Location = New System.Drawing.Point(196, 112)
        Me.lblNumTMFC.Name = "lblNumTMFC"
        Me.lblNumTMFC.Size = New System.Drawing.Size(32, 24)
        Me.lblNumTMFC.TabIndex = 29
        Me.lblNumTMFC.Text = "0"
        '
        'lblUnitType
        '
        Me.lblUnitType.BackColor = System.Drawing.Color.Gainsboro
        Me.lblUnitType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUnitType.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitType.Location = New System.Drawing.Point(40, 52)
        Me.lblUnitType.Name = "lblUnitType"
        Me.lblUnitType.Size = New System.Drawing.Size(180, 28)
        Me.lblUnitType.TabIndex = 28
        Me.lblUnitType.Text = "Unit Type"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.txtOffTime)
        Me.GroupBox10.Controls.Add(Me.txtCyTime)
        Me.GroupBox10.Controls.Add(Me.lblOffTime)
        Me.GroupBox10.Controls.Add(Me.lblCyTime)
        Me.GroupBox10.Controls.Add(Me.lblCycle)
        Me.GroupBox10.Location = New System.Drawing.Point(552, 280)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(228, 100)
        Me.GroupBox10.TabIndex = 27
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Visible = False
        '
        'txtOffTime
        '
        Me.txtOffTime.Location = New System.Drawing.Point(112, 64)
        Me.txtOffTime.Name = "txtOffTime"
        Me.txtOffTime.TabIndex = 4
        Me.txtOffTime.Text = ""
        '
        'txtCyTime
        '
        Me.txtCyTime.Location = New System.Drawing.Point(112, 36)
        Me.txtCyTime.Name = "txtCyTime"
        Me.txtCyTime.TabIndex = 3
        Me.txtCyTime.Text = ""
        '
        'lblOffTime
        '
        Me.lblOffTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOffTime.Location = New System.Drawing.Point(12, 72)
        Me.lblOffTime.Name = "lblOffTime"
        Me.lblOffTime.Size = New System.Drawing.Size(84, 16)
        Me.lblOffTime.TabIndex = 2
        Me.lblOffTime.Text = "Off Time:"
        '
        'lblCyTime
        '
        Me.lblCyTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCyTime.Location = New System.Drawing.Point(12, 44)
        Me.lblCyTime.Name = "lblCyTime"
        Me.lblCyTime.Size = New System.Drawing.Size(88, 20)
        Me.lblCyTime.TabIndex = 1
        Me.lblCyTime.Text = "Cycle Time:"
        '
        'lblCycle
        '
        Me.lblCycle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCycle.Location = New System.Drawing.Point(8, 12)
        Me.lblCycle.Name = "lblCycle"
        Me.lblCycle.Size = New System.Drawing.Size(188, 20)
        Me.lblCycle.TabIndex = 0
        Me.lblCycle.Text = "Cell Culture Mix Flow Cycle"
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(248, 112)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(156, 24)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "TMFC Range:"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(44, 112)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(156, 24)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "No. of TMFCs:"
        '
        'cmdDone
        '
        Me.cmdDone.BackColor = System.Drawing.Color.Blue
        Me.cmdDone.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDone.ForeColor = System.Drawing.Color.White
        Me.cmdDone.Location = New System.Drawing.Point(568, 388)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(200, 44)
        Me.cmdDone.TabIndex = 19
        Me.cmdDone.Text = "Save Changes"
        '
        'lblType
        '
        Me.lblType.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.Location = New System.Drawing.Point(28, 16)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(108, 24)
        Me.lblType.TabIndex = 18
        Me.lblType.Text = "Unit Type:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.optRedox)
        Me.GroupBox5.Controls.Add(Me.optDualpH)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(552, 164)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(208, 100)
        Me.GroupBox5.TabIndex = 17
        Me.GroupBox5.TabStop = False
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(4, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(192, 24)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "2nd DO-pH Options."
        '
        'optRedox
        '
        Me.optRedox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRedox.Location = New System.Drawing.Point(20, 64)
        Me.optRedox.Name = "optRedox"
        Me.optRedox.Size = New System.Drawing.Size(164, 24)
        Me.optRedox.TabIndex = 1
        Me.optRedox.Text = "DO2 and Redox"
        '
        'optDualpH
        '
        Me.optDualpH.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDualpH.Location = New System.Drawing.Point(20, 36)
        Me.optDualpH.Name = "optDualpH"
        Me.optDualpH.Size = New System.Drawing.Size(164, 20)
        Me.optDualpH.TabIndex = 0
        Me.optDualpH.Text = "DO2 and pH2"
        '
        'cmbVesselSize
        '
        Me.cmbVesselSize.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbVesselSize.Location = New System.Drawing.Point(552, 52)
        Me.cmbVesselSize.Name = "cmbVesselSize"
        Me.cmbVesselSize.Size = New System.Drawing.Size(208, 32)
        Me.cmbVesselSize.TabIndex = 15
        '
        'lblSize
        '
        Me.lblSize.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSize.Location = New System.Drawing.Point(540, 12)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(112, 28)
        Me.lblSize.TabIndex = 14
        Me.lblSize.Text = "Vessel Size"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(116, -22)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 22)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Unit Type"
        '
        'txtUnitName
        '
        Me.txtUnitName.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUnitName.Location = New System.Drawing.Point(288, 52)
        Me.txtUnitName.Name = "txtUnitName"
        Me.txtUnitName.Size = New System.Drawing.Size(200, 32)
        Me.txtUnitName.TabIndex = 12
        Me.txtUnitName.Text = "TextBox1"
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(260, 16)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(120, 24)
        Me.lblName.TabIndex = 11
        Me.lblName.Text = "Unit Name"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.optO2Enrh)
        Me.GroupBox6.Controls.Add(Me.cmbMode)
        Me.GroupBox6.Controls.Add(Me.opt3GasCCpH)
        Me.GroupBox6.Controls.Add(Me.opt2Gas)
        Me.GroupBox6.Controls.Add(Me.opt3GasDO)
        Me.GroupBox6.Controls.Add(Me.opt4Gas)
        Me.GroupBox6.Controls.Add(Me.Label26)
        Me.GroupBox6.Controls.Add(Me.opt3GasNH3)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(24, 160)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(268, 280)
        Me.GroupBox6.TabIndex = 9
        Me.GroupBox6.TabStop = False
        '
        'optO2Enrh
        '
        Me.optO2Enrh.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optO2Enrh.Location = New System.Drawing.Point(20, 76)
        Me.optO2Enrh.Name = "optO2Enrh"
        Me.optO2Enrh.Size = New System.Drawing.Size(236, 52)
        Me.optO2Enrh.TabIndex = 2
        Me.optO2Enrh.Text = "O2 Enrich - Direct or Cascade Driven"
        '
        'cmbMode
        '
        Me.cmbMode.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMode.Location = New System.Drawing.Point(12, 32)
        Me.cmbMode.Name = "cmbMode"
        Me.cmbMode.Size = New System.Drawing.Size(248, 32)
        Me.cmbMode.TabIndex = 14
        Me.cmbMode.Text = "ComboBox1"
        '
        'opt3GasCCpH
        '
        Me.opt3GasCCpH.Location = New System.Drawing.Point(16, 176)
        Me.opt3GasCCpH.Name = "opt3GasCCpH"
        Me.opt3GasCCpH.Size = New System.Drawing.Size(184, 44)
        Me.opt3GasCCpH.TabIndex = 13
        Me.opt3GasCCpH.Text = "3 Gas.  Air, O2, and CO2.  DO control w CO2 pH control."
        Me.opt3GasCCpH.Visible = False
        '
        'opt2Gas
        '
        Me.opt2Gas.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt2Gas.Location = New System.Drawing.Point(16, 68)
        Me.opt2Gas.Name = "opt2Gas"
        Me.opt2Gas.Size = New System.Drawing.Size(168, 44)
        Me.opt2Gas.TabIndex = 12
        Me.opt2Gas.Text = "2 Gas.  O2 and N2.     Bi-directional DO control."
        Me.opt2Gas.Visible = False
        '
        'opt3GasDO
        '
        Me.opt3GasDO.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt3GasDO.Location = New System.Drawing.Point(16, 120)
        Me.opt3GasDO.Name = "opt3GasDO"
        Me.opt3GasDO.Size = New System.Drawing.Size(172, 46)
        Me.opt3GasDO.TabIndex = 11
        Me.opt3GasDO.Text = "3 Gas.  Air, O2, and N2.  Bi-directional DO control."
        Me.opt3GasDO.Visible = False
        '
        'opt4Gas
        '
        Me.opt4Gas.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt4Gas.Location = New System.Drawing.Point(16, 228)
        Me.opt4Gas.Name = "opt4Gas"
        Me.opt4Gas.Size = New System.Drawing.Size(216, 38)
        Me.opt4Gas.TabIndex = 10
        Me.opt4Gas.Text = "4 Gas Mix"
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(8, 12)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(160, 16)
        Me.Label26.TabIndex = 7
        Me.Label26.Text = "Operating Mode:"
        '
        'opt3GasNH3
        '
        Me.opt3GasNH3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt3GasNH3.Location = New System.Drawing.Point(20, 192)
        Me.opt3GasNH3.Name = "opt3GasNH3"
        Me.opt3GasNH3.Size = New System.Drawing.Size(184, 48)
        Me.opt3GasNH3.TabIndex = 5
        Me.opt3GasNH3.Text = "3 Gas.  Air, O2, and NH3.  O2 Enrich w NH3 pH control."
        Me.opt3GasNH3.Visible = False
        '
        'tabRegional
        '
        Me.tabRegional.BackColor = System.Drawing.Color.LightGray
        Me.tabRegional.Controls.Add(Me.cmdVol)
        Me.tabRegional.Controls.Add(Me.GroupBox9)
        Me.tabRegional.Controls.Add(Me.GroupBox8)
        Me.tabRegional.Controls.Add(Me.Label14)
        Me.tabRegional.Controls.Add(Me.cmbLanguage)
        Me.tabRegional.Controls.Add(Me.GroupBox4)
        Me.tabRegional.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabRegional.ForeColor = System.Drawing.Color.Black
        Me.tabRegional.Location = New System.Drawing.Point(4, 33)
        Me.tabRegional.Name = "tabRegional"
        Me.tabRegional.Size = New System.Drawing.Size(790, 451)
        Me.tabRegional.TabIndex = 1
        Me.tabRegional.Tag = "10"
        Me.tabRegional.Text = "System  Settings"
        '
        'cmdVol
        '
        Me.cmdVol.BackColor = System.Drawing.Color.Yellow
        Me.cmdVol.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdVol.Location = New System.Drawing.Point(284, 32)
        Me.cmdVol.Name = "cmdVol"
        Me.cmdVol.Size = New System.Drawing.Size(128, 44)
        Me.cmdVol.TabIndex = 42
        Me.cmdVol.Text = "Spkr Volume"
        Me.cmdVol.Visible = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.lblCalWait)
        Me.GroupBox9.Controls.Add(Me.cmdCal)
        Me.GroupBox9.Location = New System.Drawing.Point(420, 16)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(340, 80)
        Me.GroupBox9.TabIndex = 41
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "TouchScreen"
        '
        'lblCalWait
        '
        Me.lblCalWait.ForeColor = System.Drawing.Color.Red
        Me.lblCalWait.Location = New System.Drawing.Point(12, 24)
        Me.lblCalWait.Name = "lblCalWait"
        Me.lblCalWait.Size = New System.Drawing.Size(132, 48)
        Me.lblCalWait.TabIndex = 1
        Me.lblCalWait.Text = "Loading Calibration Module - Please wait..."
        Me.lblCalWait.Visible = False
        '
        'cmdCal
        '
        Me.cmdCal.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdCal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCal.ForeColor = System.Drawing.Color.White
        Me.cmdCal.Location = New System.Drawing.Point(144, 24)
        Me.cmdCal.Name = "cmdCal"
        Me.cmdCal.Size = New System.Drawing.Size(124, 44)
        Me.cmdCal.TabIndex = 0
        Me.cmdCal.Text = "Calibrate"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label3)
        Me.GroupBox8.Controls.Add(Me.lstUpdateFiles)
        Me.GroupBox8.Controls.Add(Me.btnTrend)
        Me.GroupBox8.Controls.Add(Me.btnStatus)
        Me.GroupBox8.Controls.Add(Me.Button1)
        Me.GroupBox8.Controls.Add(Me.cmdMaint)
        Me.GroupBox8.Controls.Add(Me.lblBios)
        Me.GroupBox8.Controls.Add(Me.cmdBkup)
        Me.GroupBox8.Controls.Add(Me.lblErLog)
        Me.GroupBox8.Controls.Add(Me.cmbLogFilter)
        Me.GroupBox8.Controls.Add(Me.cmdExit)
        Me.GroupBox8.Controls.Add(Me.cmdRefresh)
        Me.GroupBox8.Controls.Add(Me.cmdUpdate)
        Me.GroupBox8.Controls.Add(Me.lblDLLRev)
        Me.GroupBox8.Controls.Add(Me.lblSoftwareRev)
        Me.GroupBox8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(48, 196)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(728, 232)
        Me.GroupBox8.TabIndex = 40
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Software"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(420, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 24)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "Update Folders:"
        '
        'lstUpdateFiles
        '
        Me.lstUpdateFiles.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstUpdateFiles.ItemHeight = 24
        Me.lstUpdateFiles.Location = New System.Drawing.Point(416, 48)
        Me.lstUpdateFiles.Name = "lstUpdateFiles"
        Me.lstUpdateFiles.Size = New System.Drawing.Size(300, 172)
        Me.lstUpdateFiles.TabIndex = 63
        '
        'btnTrend
        '
        Me.btnTrend.BackColor = System.Drawing.Color.Yellow
        Me.btnTrend.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTrend.Location = New System.Drawing.Point(144, 180)
        Me.btnTrend.Name = "btnTrend"
        Me.btnTrend.Size = New System.Drawing.Size(116, 44)
        Me.btnTrend.TabIndex = 62
        Me.btnTrend.Text = "Show Trend"
        Me.btnTrend.Visible = False
        '
        'btnStatus
        '
        Me.btnStatus.BackColor = System.Drawing.Color.Yellow
        Me.btnStatus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStatus.Location = New System.Drawing.Point(144, 124)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(116, 44)
        Me.btnStatus.TabIndex = 61
        Me.btnStatus.Text = "Show Status"
        Me.btnStatus.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Yellow
        Me.Button1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(280, 180)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(116, 44)
        Me.Button1.TabIndex = 60
        Me.Button1.Text = "Service"
        Me.Button1.Visible = False
        '
        'cmdMaint
        '
        Me.cmdMaint.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdMaint.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMaint.ForeColor = System.Drawing.Color.White
        Me.cmdMaint.Location = New System.Drawing.Point(280, 124)
        Me.cmdMaint.Name = "cmdMaint"
        Me.cmdMaint.Size = New System.Drawing.Size(116, 44)
        Me.cmdMaint.TabIndex = 56
        Me.cmdMaint.Text = "Maintenance"
        '
        'lblBios
        '
        Me.lblBios.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBios.Location = New System.Drawing.Point(8, 68)
        Me.lblBios.Name = "lblBios"
        Me.lblBios.Size = New System.Drawing.Size(260, 40)
        Me.lblBios.TabIndex = 55
        Me.lblBios.Text = "Label29"
        '
        'cmdBkup
        '
        Me.cmdBkup.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdBkup.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBkup.ForeColor = System.Drawing.Color.White
        Me.cmdBkup.Location = New System.Drawing.Point(148, 16)
        Me.cmdBkup.Name = "cmdBkup"
        Me.cmdBkup.Size = New System.Drawing.Size(112, 36)
        Me.cmdBkup.TabIndex = 52
        Me.cmdBkup.Text = "Backup"
        Me.cmdBkup.Visible = False
        '
        'lblErLog
        '
        Me.lblErLog.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErLog.Location = New System.Drawing.Point(4, 112)
        Me.lblErLog.Name = "lblErLog"
        Me.lblErLog.Size = New System.Drawing.Size(132, 20)
        Me.lblErLog.TabIndex = 50
        Me.lblErLog.Text = "Error Log Filter:"
        Me.lblErLog.Visible = False
        '
        'cmbLogFilter
        '
        Me.cmbLogFilter.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLogFilter.Location = New System.Drawing.Point(8, 136)
        Me.cmbLogFilter.Name = "cmbLogFilter"
        Me.cmbLogFilter.Size = New System.Drawing.Size(128, 27)
        Me.cmbLogFilter.TabIndex = 49
        Me.cmbLogFilter.Text = "ComboBox1"
        Me.cmbLogFilter.Visible = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.Color.Yellow
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(8, 180)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(120, 44)
        Me.cmdExit.TabIndex = 48
        Me.cmdExit.Text = "Utility"
        Me.cmdExit.Visible = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdRefresh.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.Color.White
        Me.cmdRefresh.Location = New System.Drawing.Point(280, 16)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(116, 44)
        Me.cmdRefresh.TabIndex = 47
        Me.cmdRefresh.Text = "Refresh"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdUpdate.Enabled = False
        Me.cmdUpdate.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdate.ForeColor = System.Drawing.Color.White
        Me.cmdUpdate.Location = New System.Drawing.Point(280, 68)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(116, 44)
        Me.cmdUpdate.TabIndex = 42
        Me.cmdUpdate.Text = "Update"
        '
        'lblDLLRev
        '
        Me.lblDLLRev.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDLLRev.Location = New System.Drawing.Point(8, 44)
        Me.lblDLLRev.Name = "lblDLLRev"
        Me.lblDLLRev.Size = New System.Drawing.Size(260, 24)
        Me.lblDLLRev.TabIndex = 41
        Me.lblDLLRev.Text = "DLL Version"
        '
        'lblSoftwareRev
        '
        Me.lblSoftwareRev.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSoftwareRev.Location = New System.Drawing.Point(8, 20)
        Me.lblSoftwareRev.Name = "lblSoftwareRev"
        Me.lblSoftwareRev.Size = New System.Drawing.Size(260, 24)
        Me.lblSoftwareRev.TabIndex = 40
        Me.lblSoftwareRev.Text = "Software ID"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(40, 12)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(92, 24)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = "Language"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLanguage.Location = New System.Drawing.Point(48, 36)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(204, 32)
        Me.cmbLanguage.TabIndex = 33
        Me.cmbLanguage.Text = "ComboBox2"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbMonth)
        Me.GroupBox4.Controls.Add(Me.cmdSetTime)
        Me.GroupBox4.Controls.Add(Me.txtAMPM)
        Me.GroupBox4.Controls.Add(Me.txtMins)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.txtHours)
        Me.GroupBox4.Controls.Add(Me.txtYear)
        Me.GroupBox4.Controls.Add(Me.txtDay)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(48, 112)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(712, 68)
        Me.GroupBox4.TabIndex = 32
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Date/Time"
        '
        'cmbMonth
        '
        Me.cmbMonth.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonth.Location = New System.Drawing.Point(84, 20)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(100, 32)
        Me.cmbMonth.TabIndex = 10
        Me.cmbMonth.Text = "ComboBox1"
        '
        'cmdSetTime
        '
        Me.cmdSetTime.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdSetTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetTime.ForeColor = System.Drawing.Color.White
        Me.cmdSetTime.Location = New System.Drawing.Point(516, 16)
        Me.cmdSetTime.Name = "cmdSetTime"
        Me.cmdSetTime.Size = New System.Drawing.Size(124, 44)
        Me.cmdSetTime.TabIndex = 7
        Me.cmdSetTime.Text = "Set"
        '
        'txtAMPM
        '
        Me.txtAMPM.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAMPM.Location = New System.Drawing.Point(376, 20)
        Me.txtAMPM.Name = "txtAMPM"
        Me.txtAMPM.Size = New System.Drawing.Size(40, 32)
        Me.txtAMPM.TabIndex = 6
        Me.txtAMPM.Text = "TextBox9"
        Me.txtAMPM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAMPM.Visible = False
        '
        'txtMins
        '
        Me.txtMins.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMins.Location = New System.Drawing.Point(332, 20)
        Me.txtMins.Name = "txtMins"
        Me.txtMins.Size = New System.Drawing.Size(36, 32)
        Me.txtMins.TabIndex = 5
        Me.txtMins.Text = "TextBox8"
        Me.txtMins.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(320, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(8, 20)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = ":"
        '
        'txtHours
        '
        Me.txtHours.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHours.Location = New System.Drawing.Point(284, 20)
        Me.txtHours.Name = "txtHours"
        Me.txtHours.Size = New System.Drawing.Size(36, 32)
        Me.txtHours.TabIndex = 3
        Me.txtHours.Text = "TextBox7"
        Me.txtHours.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtYear
        '
        Me.txtYear.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYear.Location = New System.Drawing.Point(184, 20)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(76, 32)
        Me.txtYear.TabIndex = 2
        Me.txtYear.Text = "TextBox6"
        Me.txtYear.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDay
        '
        Me.txtDay.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDay.Location = New System.Drawing.Point(32, 20)
        Me.txtDay.Name = "txtDay"
        Me.txtDay.Size = New System.Drawing.Size(48, 32)
        Me.txtDay.TabIndex = 1
        Me.txtDay.Text = "TextBox2"
        Me.txtDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tabHardware
        '
        Me.tabHardware.BackColor = System.Drawing.Color.LightGray
        Me.tabHardware.Controls.Add(Me.btnClrErrs)
        Me.tabHardware.Controls.Add(Me.GroupBox3)
        Me.tabHardware.Controls.Add(Me.cmdScanX)
        Me.tabHardware.Controls.Add(Me.Label1)
        Me.tabHardware.Controls.Add(Me.cmdSet3X)
        Me.tabHardware.Controls.Add(Me.cmdSet2X)
        Me.tabHardware.Controls.Add(Me.cmdSet1X)
        Me.tabHardware.Controls.Add(Me.cmdReset3X)
        Me.tabHardware.Controls.Add(Me.cmdReset2X)
        Me.tabHardware.Controls.Add(Me.Label4)
        Me.tabHardware.Controls.Add(Me.Label5)
        Me.tabHardware.Controls.Add(Me.Label6)
        Me.tabHardware.Controls.Add(Me.cmdReset1X)
        Me.tabHardware.Controls.Add(Me.NewHardware)
        Me.tabHardware.Controls.Add(Me.Unit3Modules)
        Me.tabHardware.Controls.Add(Me.Unit2Modules)
        Me.tabHardware.Controls.Add(Me.Unit1Modules)
        Me.tabHardware.ForeColor = System.Drawing.Color.Black
        Me.tabHardware.Location = New System.Drawing.Point(4, 33)
        Me.tabHardware.Name = "tabHardware"
        Me.tabHardware.Size = New System.Drawing.Size(790, 451)
        Me.tabHardware.TabIndex = 2
        Me.tabHardware.Tag = "10"
        Me.tabHardware.Text = "Hardware Setup"
        '
        'btnClrErrs
        '
        Me.btnClrErrs.BackColor = System.Drawing.Color.Blue
        Me.btnClrErrs.ForeColor = System.Drawing.Color.White
        Me.btnClrErrs.Location = New System.Drawing.Point(520, 404)
        Me.btnClrErrs.Name = "btnClrErrs"
        Me.btnClrErrs.Size = New System.Drawing.Size(236, 36)
        Me.btnClrErrs.TabIndex = 54
        Me.btnClrErrs.Text = "Clear Counters "
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtDG)
        Me.GroupBox3.Controls.Add(Me.txtSN)
        Me.GroupBox3.Controls.Add(Me.txtIP)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.btnSetCompName)
        Me.GroupBox3.Controls.Add(Me.txtCompName)
        Me.GroupBox3.Controls.Add(Me.lblStName)
        Me.GroupBox3.Controls.Add(Me.lblScadaActive)
        Me.GroupBox3.Controls.Add(Me.txtPort)
        Me.GroupBox3.Controls.Add(Me.lblPort)
        Me.GroupBox3.Controls.Add(Me.cmdSetSCADA)
        Me.GroupBox3.Controls.Add(Me.txtUnitID)
        Me.GroupBox3.Controls.Add(Me.lblUID)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.cmbSCADAMode)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(12, 208)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(340, 236)
        Me.GroupBox3.TabIndex = 49
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "SCADA"
        '
        'txtDG
        '
        Me.txtDG.Location = New System.Drawing.Point(100, 216)
        Me.txtDG.Name = "txtDG"
        Me.txtDG.Size = New System.Drawing.Size(132, 22)
        Me.txtDG.TabIndex = 18
        Me.txtDG.Text = ""
        '
        'txtSN
        '
        Me.txtSN.Location = New System.Drawing.Point(100, 192)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.Size = New System.Drawing.Size(132, 22)
        Me.txtSN.TabIndex = 17
        Me.txtSN.Text = ""
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(100, 168)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(132, 22)
        Me.txtIP.TabIndex = 16
        Me.txtIP.Text = ""
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 220)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 20)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = "Def. Gateway:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 196)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 24)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Subnet Mask:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 172)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 20)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "IP Address:"
        '
        'btnSetCompName
        '
        Me.btnSetCompName.BackColor = System.Drawing.Color.Blue
        Me.btnSetCompName.Enabled = False
        Me.btnSetCompName.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetCompName.ForeColor = System.Drawing.Color.White
        Me.btnSetCompName.Location = New System.Drawing.Point(236, 128)
        Me.btnSetCompName.Name = "btnSetCompName"
        Me.btnSetCompName.Size = New System.Drawing.Size(96, 44)
        Me.btnSetCompName.TabIndex = 12
        Me.btnSetCompName.Text = "Change"
        '
        'txtCompName
        '
        Me.txtCompName.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompName.Location = New System.Drawing.Point(12, 136)
        Me.txtCompName.Name = "txtCompName"
        Me.txtCompName.Size = New System.Drawing.Size(220, 32)
        Me.txtCompName.TabIndex = 11
        Me.txtCompName.Text = "TextBox2"
        '
        'lblStName
        '
        Me.lblStName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStName.Location = New System.Drawing.Point(12, 112)
        Me.lblStName.Name = "lblStName"
        Me.lblStName.Size = New System.Drawing.Size(172, 24)
        Me.lblStName.TabIndex = 10
        Me.lblStName.Text = "Master Station Name"
        '
        'lblScadaActive
        '
        Me.lblScadaActive.BackColor = System.Drawing.Color.LightGray
        Me.lblScadaActive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblScadaActive.ForeColor = System.Drawing.Color.Black
        Me.lblScadaActive.Location = New System.Drawing.Point(200, 88)
        Me.lblScadaActive.Name = "lblScadaActive"
        Me.lblScadaActive.Size = New System.Drawing.Size(80, 24)
        Me.lblScadaActive.TabIndex = 9
        Me.lblScadaActive.Text = "InActive"
        Me.lblScadaActive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblScadaActive.Visible = False
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(88, 88)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(88, 22)
        Me.txtPort.TabIndex = 8
        Me.txtPort.Text = "TextBox1"
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(16, 88)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(72, 20)
        Me.lblPort.TabIndex = 7
        Me.lblPort.Text = "Port:"
        '
        'cmdSetSCADA
        '
        Me.cmdSetSCADA.BackColor = System.Drawing.Color.Blue
        Me.cmdSetSCADA.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetSCADA.ForeColor = System.Drawing.Color.White
        Me.cmdSetSCADA.Location = New System.Drawing.Point(236, 28)
        Me.cmdSetSCADA.Name = "cmdSetSCADA"
        Me.cmdSetSCADA.Size = New System.Drawing.Size(96, 44)
        Me.cmdSetSCADA.TabIndex = 6
        Me.cmdSetSCADA.Text = "Set"
        Me.cmdSetSCADA.Visible = False
        '
        'txtUnitID
        '
        Me.txtUnitID.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUnitID.Location = New System.Drawing.Point(88, 120)
        Me.txtUnitID.Name = "txtUnitID"
        Me.txtUnitID.Size = New System.Drawing.Size(60, 32)
        Me.txtUnitID.TabIndex = 5
        Me.txtUnitID.Text = "TextBox3"
        '
        'lblUID
        '
        Me.lblUID.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUID.Location = New System.Drawing.Point(16, 120)
        Me.lblUID.Name = "lblUID"
        Me.lblUID.Size = New System.Drawing.Size(72, 24)
        Me.lblUID.TabIndex = 4
        Me.lblUID.Text = "Unit ID:"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 16)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Mode:"
        '
        'cmbSCADAMode
        '
        Me.cmbSCADAMode.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSCADAMode.Location = New System.Drawing.Point(12, 44)
        Me.cmbSCADAMode.Name = "cmbSCADAMode"
        Me.cmbSCADAMode.Size = New System.Drawing.Size(220, 32)
        Me.cmbSCADAMode.TabIndex = 0
        Me.cmbSCADAMode.Text = "ComboBox1"
        '
        'cmdScanX
        '
        Me.cmdScanX.BackColor = System.Drawing.Color.Blue
        Me.cmdScanX.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdScanX.ForeColor = System.Drawing.Color.White
        Me.cmdScanX.Location = New System.Drawing.Point(148, 152)
        Me.cmdScanX.Name = "cmdScanX"
        Me.cmdScanX.Size = New System.Drawing.Size(176, 44)
        Me.cmdScanX.TabIndex = 48
        Me.cmdScanX.Text = "Scan Hardware"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(140, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "New Control Bus Hardware:"
        '
        'cmdSet3X
        '
        Me.cmdSet3X.BackColor = System.Drawing.Color.LimeGreen
        Me.cmdSet3X.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet3X.ForeColor = System.Drawing.Color.White
        Me.cmdSet3X.Location = New System.Drawing.Point(384, 292)
        Me.cmdSet3X.Name = "cmdSet3X"
        Me.cmdSet3X.Size = New System.Drawing.Size(64, 40)
        Me.cmdSet3X.TabIndex = 45
        Me.cmdSet3X.Text = ">>>"
        '
        'cmdSet2X
        '
        Me.cmdSet2X.BackColor = System.Drawing.Color.LimeGreen
        Me.cmdSet2X.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet2X.ForeColor = System.Drawing.Color.White
        Me.cmdSet2X.Location = New System.Drawing.Point(384, 164)
        Me.cmdSet2X.Name = "cmdSet2X"
        Me.cmdSet2X.Size = New System.Drawing.Size(64, 40)
        Me.cmdSet2X.TabIndex = 44
        Me.cmdSet2X.Text = ">>>"
        '
        'cmdSet1X
        '
        Me.cmdSet1X.BackColor = System.Drawing.Color.LimeGreen
        Me.cmdSet1X.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet1X.ForeColor = System.Drawing.Color.White
        Me.cmdSet1X.Location = New System.Drawing.Point(384, 36)
        Me.cmdSet1X.Name = "cmdSet1X"
        Me.cmdSet1X.Size = New System.Drawing.Size(64, 40)
        Me.cmdSet1X.TabIndex = 43
        Me.cmdSet1X.Text = ">>>"
        '
        'cmdReset3X
        '
        Me.cmdReset3X.BackColor = System.Drawing.Color.Blue
        Me.cmdReset3X.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset3X.ForeColor = System.Drawing.Color.White
        Me.cmdReset3X.Location = New System.Drawing.Point(384, 340)
        Me.cmdReset3X.Name = "cmdReset3X"
        Me.cmdReset3X.Size = New System.Drawing.Size(64, 40)
        Me.cmdReset3X.TabIndex = 41
        Me.cmdReset3X.Text = "<<<"
        '
        'cmdReset2X
        '
        Me.cmdReset2X.BackColor = System.Drawing.Color.Blue
        Me.cmdReset2X.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset2X.ForeColor = System.Drawing.Color.White
        Me.cmdReset2X.Location = New System.Drawing.Point(384, 212)
        Me.cmdReset2X.Name = "cmdReset2X"
        Me.cmdReset2X.Size = New System.Drawing.Size(64, 40)
        Me.cmdReset2X.TabIndex = 40
        Me.cmdReset2X.Text = "<<<"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(396, 276)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 16)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Unit3:"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(396, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 16)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Unit2:"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(400, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 16)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Unit1:"
        '
        'cmdReset1X
        '
        Me.cmdReset1X.BackColor = System.Drawing.Color.Blue
        Me.cmdReset1X.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset1X.ForeColor = System.Drawing.Color.White
        Me.cmdReset1X.Location = New System.Drawing.Point(384, 84)
        Me.cmdReset1X.Name = "cmdReset1X"
        Me.cmdReset1X.Size = New System.Drawing.Size(64, 40)
        Me.cmdReset1X.TabIndex = 35
        Me.cmdReset1X.Text = "<<<"
        '
        'NewHardware
        '
        Me.NewHardware.BackColor = System.Drawing.Color.Gainsboro
        Me.NewHardware.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.NewHardware.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NewHardware.ItemHeight = 16
        Me.NewHardware.Location = New System.Drawing.Point(148, 40)
        Me.NewHardware.Name = "NewHardware"
        Me.NewHardware.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.NewHardware.Size = New System.Drawing.Size(176, 104)
        Me.NewHardware.TabIndex = 33
        '
        'Unit3Modules
        '
        Me.Unit3Modules.BackColor = System.Drawing.Color.Gainsboro
        Me.Unit3Modules.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.Unit3Modules.Font = New System.Drawing.Font("Lucida Console", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Unit3Modules.Location = New System.Drawing.Point(460, 276)
        Me.Unit3Modules.Name = "Unit3Modules"
        Me.Unit3Modules.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.Unit3Modules.Size = New System.Drawing.Size(296, 112)
        Me.Unit3Modules.TabIndex = 31
        '
        'Unit2Modules
        '
        Me.Unit2Modules.BackColor = System.Drawing.Color.Gainsboro
        Me.Unit2Modules.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.Unit2Modules.Font = New System.Drawing.Font("Lucida Console", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Unit2Modules.Location = New System.Drawing.Point(460, 148)
        Me.Unit2Modules.Name = "Unit2Modules"
        Me.Unit2Modules.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.Unit2Modules.Size = New System.Drawing.Size(296, 108)
        Me.Unit2Modules.TabIndex = 30
        '
        'Unit1Modules
        '
        Me.Unit1Modules.BackColor = System.Drawing.Color.Gainsboro
        Me.Unit1Modules.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.Unit1Modules.Font = New System.Drawing.Font("Lucida Console", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Unit1Modules.Items.AddRange(New Object() {"Module        Status       Good    Err", ""})
        Me.Unit1Modules.Location = New System.Drawing.Point(460, 20)
        Me.Unit1Modules.Name = "Unit1Modules"
        Me.Unit1Modules.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.Unit1Modules.Size = New System.Drawing.Size(296, 108)
        Me.Unit1Modules.TabIndex = 29
        '
        'cmdScan
        '
        Me.cmdScan.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdScan.Location = New System.Drawing.Point(0, 0)
        Me.cmdScan.Name = "cmdScan"
        Me.cmdScan.Size = New System.Drawing.Size(140, 32)
        Me.cmdScan.TabIndex = 28
        Me.cmdScan.Text = "Scan Hardware"
        '
        'lblHdw
        '
        Me.lblHdw.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHdw.Location = New System.Drawing.Point(216, 172)
        Me.lblHdw.Name = "lblHdw"
        Me.lblHdw.Size = New System.Drawing.Size(180, 28)
        Me.lblHdw.TabIndex = 27
        Me.lblHdw.Text = "New Hardware:"
        '
        'cmdSet4
        '
        Me.cmdSet4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet4.Location = New System.Drawing.Point(400, 292)
        Me.cmdSet4.Name = "cmdSet4"
        Me.cmdSet4.Size = New System.Drawing.Size(64, 32)
        Me.cmdSet4.TabIndex = 26
        Me.cmdSet4.Text = ">>4"
        '
        'cmdSet3
        '
        Me.cmdSet3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet3.Location = New System.Drawing.Point(400, 256)
        Me.cmdSet3.Name = "cmdSet3"
        Me.cmdSet3.Size = New System.Drawing.Size(64, 32)
        Me.cmdSet3.TabIndex = 25
        Me.cmdSet3.Text = ">>3"
        '
        'cmdSet2
        '
        Me.cmdSet2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet2.Location = New System.Drawing.Point(400, 220)
        Me.cmdSet2.Name = "cmdSet2"
        Me.cmdSet2.Size = New System.Drawing.Size(64, 32)
        Me.cmdSet2.TabIndex = 24
        Me.cmdSet2.Text = ">>2"
        '
        'cmdSet1
        '
        Me.cmdSet1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSet1.Location = New System.Drawing.Point(400, 184)
        Me.cmdSet1.Name = "cmdSet1"
        Me.cmdSet1.Size = New System.Drawing.Size(64, 32)
        Me.cmdSet1.TabIndex = 23
        Me.cmdSet1.Text = ">>1"
        '
        'cmdReset4
        '
        Me.cmdReset4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset4.Location = New System.Drawing.Point(496, 368)
        Me.cmdReset4.Name = "cmdReset4"
        Me.cmdReset4.Size = New System.Drawing.Size(64, 32)
        Me.cmdReset4.TabIndex = 22
        Me.cmdReset4.Text = "<<<"
        '
        'cmdReset3
        '
        Me.cmdReset3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset3.Location = New System.Drawing.Point(496, 256)
        Me.cmdReset3.Name = "cmdReset3"
        Me.cmdReset3.Size = New System.Drawing.Size(64, 32)
        Me.cmdReset3.TabIndex = 21
        Me.cmdReset3.Text = "<<<"
        '
        'cmdReset2
        '
        Me.cmdReset2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset2.Location = New System.Drawing.Point(496, 148)
        Me.cmdReset2.Name = "cmdReset2"
        Me.cmdReset2.Size = New System.Drawing.Size(64, 32)
        Me.cmdReset2.TabIndex = 20
        Me.cmdReset2.Text = "<<<"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(512, 340)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Unit4:"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(516, 228)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Unit3:"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(516, 116)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Unit2:"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(516, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Unit1:"
        '
        'cmdReset1
        '
        Me.cmdReset1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset1.Location = New System.Drawing.Point(496, 44)
        Me.cmdReset1.Name = "cmdReset1"
        Me.cmdReset1.Size = New System.Drawing.Size(64, 32)
        Me.cmdReset1.TabIndex = 15
        Me.cmdReset1.Text = "<<<"
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(220, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(228, 104)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "System Bus"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'frmTabSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(794, 482)
        Me.ControlBox = False
        Me.Controls.Add(Me.tabSetup)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmTabSetup"
        Me.tabSetup.ResumeLayout(False)
        Me.tabController.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.tabRegional.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.tabHardware.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
