Partial Class frmAddLoop
#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.lblName = New System.Windows.Forms.Label
		Me.txtLpName = New System.Windows.Forms.TextBox
		Me.Panel1 = New System.Windows.Forms.GroupBox
		Me.cmbPort = New System.Windows.Forms.ComboBox
		Me.optRS232LP = New System.Windows.Forms.RadioButton
		Me.optRS232Out = New System.Windows.Forms.RadioButton
		Me.optAuxOut = New System.Windows.Forms.RadioButton
		Me.optVS420 = New System.Windows.Forms.RadioButton
		Me.optRS232In = New System.Windows.Forms.RadioButton
		Me.optVSPump = New System.Windows.Forms.RadioButton
		Me.optAnalog = New System.Windows.Forms.RadioButton
		Me.lblType = New System.Windows.Forms.Label
		Me.lstInp = New System.Windows.Forms.ListBox
		Me.lblInpDev = New System.Windows.Forms.Label
		Me.lblOutDev = New System.Windows.Forms.Label
		Me.lstOut = New System.Windows.Forms.ListBox
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.lblAddLp = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtSPH = New System.Windows.Forms.TextBox
		Me.txtSPL = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.txtNorm = New System.Windows.Forms.TextBox
		Me.txtIGain = New System.Windows.Forms.TextBox
		Me.txtPGain = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblUnits = New System.Windows.Forms.Label
		Me.txtUnits = New System.Windows.Forms.TextBox
		Me.cmdRemove = New System.Windows.Forms.Button
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.txtHRng = New System.Windows.Forms.TextBox
		Me.txtLRng = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.btnCfgEP = New System.Windows.Forms.Button
		Me.Panel1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblName
		'
		Me.lblName.Location = New System.Drawing.Point(16, 64)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(44, 20)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "Name:"
		'
		'txtLpName
		'
		Me.txtLpName.Location = New System.Drawing.Point(68, 56)
		Me.txtLpName.Multiline = True
		Me.txtLpName.Name = "txtLpName"
		Me.txtLpName.Size = New System.Drawing.Size(144, 36)
		Me.txtLpName.TabIndex = 1
		Me.txtLpName.Text = "TextBox1"
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.cmbPort)
		Me.Panel1.Controls.Add(Me.optRS232LP)
		Me.Panel1.Controls.Add(Me.optRS232Out)
		Me.Panel1.Controls.Add(Me.optAuxOut)
		Me.Panel1.Controls.Add(Me.optVS420)
		Me.Panel1.Controls.Add(Me.optRS232In)
		Me.Panel1.Controls.Add(Me.optVSPump)
		Me.Panel1.Controls.Add(Me.optAnalog)
		Me.Panel1.Controls.Add(Me.lblType)
		Me.Panel1.Location = New System.Drawing.Point(68, 104)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(192, 276)
		Me.Panel1.TabIndex = 4
		Me.Panel1.TabStop = False
		'
		'cmbPort
		'
		Me.cmbPort.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbPort.Location = New System.Drawing.Point(20, 240)
		Me.cmbPort.Name = "cmbPort"
		Me.cmbPort.Size = New System.Drawing.Size(116, 27)
		Me.cmbPort.TabIndex = 10
		Me.cmbPort.Text = "ComboBox1"
		Me.cmbPort.Visible = False
		'
		'optRS232LP
		'
		Me.optRS232LP.Location = New System.Drawing.Point(20, 216)
		Me.optRS232LP.Name = "optRS232LP"
		Me.optRS232LP.Size = New System.Drawing.Size(104, 20)
		Me.optRS232LP.TabIndex = 9
		Me.optRS232LP.Text = "RS232 Inp/Out"
		'
		'optRS232Out
		'
		Me.optRS232Out.Location = New System.Drawing.Point(24, 188)
		Me.optRS232Out.Name = "optRS232Out"
		Me.optRS232Out.Size = New System.Drawing.Size(100, 20)
		Me.optRS232Out.TabIndex = 8
		Me.optRS232Out.Text = "RS232 Output"
		'
		'optAuxOut
		'
		Me.optAuxOut.Location = New System.Drawing.Point(20, 68)
		Me.optAuxOut.Name = "optAuxOut"
		Me.optAuxOut.Size = New System.Drawing.Size(128, 24)
		Me.optAuxOut.TabIndex = 7
		Me.optAuxOut.Text = "Aux Out Device"
		'
		'optVS420
		'
		Me.optVS420.Location = New System.Drawing.Point(24, 132)
		Me.optVS420.Name = "optVS420"
		Me.optVS420.Size = New System.Drawing.Size(112, 16)
		Me.optVS420.TabIndex = 6
		Me.optVS420.Text = "VS 4-20"
		'
		'optRS232In
		'
		Me.optRS232In.Location = New System.Drawing.Point(20, 156)
		Me.optRS232In.Name = "optRS232In"
		Me.optRS232In.TabIndex = 5
		Me.optRS232In.Text = "RS232 Input"
		'
		'optVSPump
		'
		Me.optVSPump.Location = New System.Drawing.Point(20, 100)
		Me.optVSPump.Name = "optVSPump"
		Me.optVSPump.Size = New System.Drawing.Size(136, 24)
		Me.optVSPump.TabIndex = 4
		Me.optVSPump.Text = "VS 0-5"
		'
		'optAnalog
		'
		Me.optAnalog.Location = New System.Drawing.Point(24, 40)
		Me.optAnalog.Name = "optAnalog"
		Me.optAnalog.TabIndex = 3
		Me.optAnalog.Text = "Aux In Device"
		'
		'lblType
		'
		Me.lblType.Location = New System.Drawing.Point(8, 16)
		Me.lblType.Name = "lblType"
		Me.lblType.Size = New System.Drawing.Size(120, 23)
		Me.lblType.TabIndex = 0
		Me.lblType.Text = "Loop Type:"
		'
		'lstInp
		'
		Me.lstInp.Location = New System.Drawing.Point(296, 100)
		Me.lstInp.Name = "lstInp"
		Me.lstInp.Size = New System.Drawing.Size(180, 160)
		Me.lstInp.TabIndex = 5
		'
		'lblInpDev
		'
		Me.lblInpDev.Location = New System.Drawing.Point(300, 76)
		Me.lblInpDev.Name = "lblInpDev"
		Me.lblInpDev.Size = New System.Drawing.Size(112, 24)
		Me.lblInpDev.TabIndex = 6
		Me.lblInpDev.Text = "Input Device"
		'
		'lblOutDev
		'
		Me.lblOutDev.Location = New System.Drawing.Point(524, 76)
		Me.lblOutDev.Name = "lblOutDev"
		Me.lblOutDev.Size = New System.Drawing.Size(108, 28)
		Me.lblOutDev.TabIndex = 7
		Me.lblOutDev.Text = "Output Device"
		'
		'lstOut
		'
		Me.lstOut.Location = New System.Drawing.Point(524, 104)
		Me.lstOut.Name = "lstOut"
		Me.lstOut.Size = New System.Drawing.Size(176, 160)
		Me.lstOut.TabIndex = 8
		'
		'cmdAdd
		'
		Me.cmdAdd.Location = New System.Drawing.Point(304, 420)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.Size = New System.Drawing.Size(148, 44)
		Me.cmdAdd.TabIndex = 9
		Me.cmdAdd.Text = "Add Loop"
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(540, 420)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(156, 44)
		Me.cmdCancel.TabIndex = 10
		Me.cmdCancel.Text = "Cancel"
		'
		'lblAddLp
		'
		Me.lblAddLp.Location = New System.Drawing.Point(24, 8)
		Me.lblAddLp.Name = "lblAddLp"
		Me.lblAddLp.Size = New System.Drawing.Size(264, 36)
		Me.lblAddLp.TabIndex = 11
		Me.lblAddLp.Text = "Add New Loop"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtSPH)
		Me.GroupBox1.Controls.Add(Me.txtSPL)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.txtNorm)
		Me.GroupBox1.Controls.Add(Me.txtIGain)
		Me.GroupBox1.Controls.Add(Me.txtPGain)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox1.Location = New System.Drawing.Point(300, 272)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(436, 104)
		Me.GroupBox1.TabIndex = 12
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Control Settings"
		Me.GroupBox1.Visible = False
		'
		'txtSPH
		'
		Me.txtSPH.Location = New System.Drawing.Point(312, 44)
		Me.txtSPH.Name = "txtSPH"
		Me.txtSPH.Size = New System.Drawing.Size(72, 22)
		Me.txtSPH.TabIndex = 9
		Me.txtSPH.Text = ""
		'
		'txtSPL
		'
		Me.txtSPL.Location = New System.Drawing.Point(312, 20)
		Me.txtSPL.Name = "txtSPL"
		Me.txtSPL.Size = New System.Drawing.Size(72, 22)
		Me.txtSPL.TabIndex = 8
		Me.txtSPL.Text = ""
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(208, 48)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(100, 20)
		Me.Label5.TabIndex = 7
		Me.Label5.Text = "SP High Limit:"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(208, 24)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(104, 16)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "SP Low Limit:"
		'
		'txtNorm
		'
		Me.txtNorm.Location = New System.Drawing.Point(100, 72)
		Me.txtNorm.Name = "txtNorm"
		Me.txtNorm.Size = New System.Drawing.Size(84, 22)
		Me.txtNorm.TabIndex = 5
		Me.txtNorm.Text = ""
		'
		'txtIGain
		'
		Me.txtIGain.Location = New System.Drawing.Point(100, 44)
		Me.txtIGain.Name = "txtIGain"
		Me.txtIGain.Size = New System.Drawing.Size(84, 22)
		Me.txtIGain.TabIndex = 4
		Me.txtIGain.Text = ""
		'
		'txtPGain
		'
		Me.txtPGain.Location = New System.Drawing.Point(100, 20)
		Me.txtPGain.Name = "txtPGain"
		Me.txtPGain.Size = New System.Drawing.Size(84, 22)
		Me.txtPGain.TabIndex = 3
		Me.txtPGain.Text = ""
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 76)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(92, 16)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "Norm. Const."
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 48)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(48, 16)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "IGain:"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(52, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "PGain:"
		'
		'lblUnits
		'
		Me.lblUnits.Location = New System.Drawing.Point(228, 52)
		Me.lblUnits.Name = "lblUnits"
		Me.lblUnits.Size = New System.Drawing.Size(68, 20)
		Me.lblUnits.TabIndex = 13
		Me.lblUnits.Text = "Units:"
		'
		'txtUnits
		'
		Me.txtUnits.Location = New System.Drawing.Point(296, 52)
		Me.txtUnits.Name = "txtUnits"
		Me.txtUnits.Size = New System.Drawing.Size(92, 20)
		Me.txtUnits.TabIndex = 14
		Me.txtUnits.Text = "None"
		'
		'cmdRemove
		'
		Me.cmdRemove.Location = New System.Drawing.Point(520, 8)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.Size = New System.Drawing.Size(144, 40)
		Me.cmdRemove.TabIndex = 15
		Me.cmdRemove.Text = "Remove"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.txtHRng)
		Me.GroupBox2.Controls.Add(Me.txtLRng)
		Me.GroupBox2.Controls.Add(Me.Label7)
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox2.Location = New System.Drawing.Point(300, 272)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(436, 104)
		Me.GroupBox2.TabIndex = 16
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Chart Recorder Scaling"
		Me.GroupBox2.Visible = False
		'
		'txtHRng
		'
		Me.txtHRng.Location = New System.Drawing.Point(160, 68)
		Me.txtHRng.Name = "txtHRng"
		Me.txtHRng.Size = New System.Drawing.Size(80, 22)
		Me.txtHRng.TabIndex = 3
		Me.txtHRng.Text = ""
		'
		'txtLRng
		'
		Me.txtLRng.Location = New System.Drawing.Point(160, 32)
		Me.txtLRng.Name = "txtLRng"
		Me.txtLRng.Size = New System.Drawing.Size(80, 22)
		Me.txtLRng.TabIndex = 2
		Me.txtLRng.Text = ""
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(56, 68)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(88, 20)
		Me.Label7.TabIndex = 1
		Me.Label7.Text = "High Range:"
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(56, 36)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(88, 20)
		Me.Label6.TabIndex = 0
		Me.Label6.Text = "Low Range:"
		'
		'Timer1
		'
		Me.Timer1.Interval = 3000
		'
		'btnCfgEP
		'
		Me.btnCfgEP.Location = New System.Drawing.Point(72, 420)
		Me.btnCfgEP.Name = "btnCfgEP"
		Me.btnCfgEP.Size = New System.Drawing.Size(148, 44)
		Me.btnCfgEP.TabIndex = 17
		Me.btnCfgEP.Text = "Configure RS232"
		Me.btnCfgEP.Visible = False
		'
		'frmAddLoop
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.ClientSize = New System.Drawing.Size(784, 478)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnCfgEP)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.cmdRemove)
		Me.Controls.Add(Me.txtUnits)
		Me.Controls.Add(Me.txtLpName)
		Me.Controls.Add(Me.lblUnits)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.lblAddLp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdAdd)
		Me.Controls.Add(Me.lstOut)
		Me.Controls.Add(Me.lblOutDev)
		Me.Controls.Add(Me.lblInpDev)
		Me.Controls.Add(Me.lstInp)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.lblName)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "frmAddLoop"
		Me.Panel1.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	friend WithEvents lblName As System.Windows.Forms.Label
	friend WithEvents txtLpName As System.Windows.Forms.TextBox
	friend WithEvents Panel1 As System.Windows.Forms.GroupBox
	friend WithEvents lblType As System.Windows.Forms.Label
	friend WithEvents optAnalog As System.Windows.Forms.RadioButton
	friend WithEvents optVSPump As System.Windows.Forms.RadioButton
	friend WithEvents lstInp As System.Windows.Forms.ListBox
	friend WithEvents lblInpDev As System.Windows.Forms.Label
	friend WithEvents lblOutDev As System.Windows.Forms.Label
	friend WithEvents lstOut As System.Windows.Forms.ListBox
	friend WithEvents cmdAdd As System.Windows.Forms.Button
	friend WithEvents cmdCancel As System.Windows.Forms.Button
	friend WithEvents lblAddLp As System.Windows.Forms.Label
	friend WithEvents optVS420 As System.Windows.Forms.RadioButton
	friend WithEvents optAuxOut As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtPGain As System.Windows.Forms.TextBox
	Friend WithEvents txtIGain As System.Windows.Forms.TextBox
	Friend WithEvents txtNorm As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtSPL As System.Windows.Forms.TextBox
	Friend WithEvents txtSPH As System.Windows.Forms.TextBox
	Friend WithEvents lblUnits As System.Windows.Forms.Label
	Friend WithEvents txtUnits As System.Windows.Forms.TextBox
	Friend WithEvents cmdRemove As System.Windows.Forms.Button
	Friend WithEvents optRS232In As System.Windows.Forms.RadioButton
	Friend WithEvents optRS232Out As System.Windows.Forms.RadioButton
	Friend WithEvents optRS232LP As System.Windows.Forms.RadioButton
	Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents txtLRng As System.Windows.Forms.TextBox
	Friend WithEvents txtHRng As System.Windows.Forms.TextBox
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents btnCfgEP As System.Windows.Forms.Button
#End Region
End Class
