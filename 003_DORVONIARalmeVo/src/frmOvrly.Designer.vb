Partial Class frmOvrly
    Inherits System.Windows.Forms.Form
#Region "Designer Generated Variables"
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtO2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtN2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtCO2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmd4Gas As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPWMPer As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxCO2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdWash As System.Windows.Forms.Button
    Friend WithEvents cmbWshAssgn As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAir As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdManual As System.Windows.Forms.Button
    Friend WithEvents cmdOff As System.Windows.Forms.Button
#End Region

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtCO2 = New System.Windows.Forms.TextBox()
        Me.txtN2 = New System.Windows.Forms.TextBox()
        Me.txtO2 = New System.Windows.Forms.TextBox()
        Me.txtAir = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbWshAssgn = New System.Windows.Forms.ComboBox()
        Me.cmd4Gas = New System.Windows.Forms.Button()
        Me.cmdWash = New System.Windows.Forms.Button()
        Me.cmdManual = New System.Windows.Forms.Button()
        Me.cmdOff = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtMaxCO2 = New System.Windows.Forms.TextBox()
        Me.txtPWMPer = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(240, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Overlay Gas Mix System"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox1.Controls.Add(Me.txtCO2)
        Me.GroupBox1.Controls.Add(Me.txtN2)
        Me.GroupBox1.Controls.Add(Me.txtO2)
        Me.GroupBox1.Controls.Add(Me.txtAir)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(38, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(306, 278)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Mix Percentage"
        '
        'txtCO2
        '
        Me.txtCO2.Location = New System.Drawing.Point(158, 182)
        Me.txtCO2.Name = "txtCO2"
        Me.txtCO2.Size = New System.Drawing.Size(94, 29)
        Me.txtCO2.TabIndex = 35
        Me.txtCO2.Text = ""
        '
        'txtN2
        '
        Me.txtN2.Location = New System.Drawing.Point(158, 136)
        Me.txtN2.Name = "txtN2"
        Me.txtN2.Size = New System.Drawing.Size(94, 29)
        Me.txtN2.TabIndex = 34
        Me.txtN2.Text = ""
        '
        'txtO2
        '
        Me.txtO2.Location = New System.Drawing.Point(158, 86)
        Me.txtO2.Name = "txtO2"
        Me.txtO2.Size = New System.Drawing.Size(94, 29)
        Me.txtO2.TabIndex = 33
        Me.txtO2.Text = ""
        '
        'txtAir
        '
        Me.txtAir.Location = New System.Drawing.Point(158, 40)
        Me.txtAir.Name = "txtAir"
        Me.txtAir.Size = New System.Drawing.Size(96, 29)
        Me.txtAir.TabIndex = 32
        Me.txtAir.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(38, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 34)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "CO2:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(38, 134)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 30)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "N2:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(38, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 32)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "O2:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 30)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Air:"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox2.Controls.Add(Me.cmbWshAssgn)
        Me.GroupBox2.Controls.Add(Me.cmd4Gas)
        Me.GroupBox2.Controls.Add(Me.cmdWash)
        Me.GroupBox2.Controls.Add(Me.cmdManual)
        Me.GroupBox2.Controls.Add(Me.cmdOff)
        Me.GroupBox2.Location = New System.Drawing.Point(374, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(312, 278)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Control"
        '
        'cmbWshAssgn
        '
        Me.cmbWshAssgn.Location = New System.Drawing.Point(46, 232)
        Me.cmbWshAssgn.Name = "cmbWshAssgn"
        Me.cmbWshAssgn.Size = New System.Drawing.Size(210, 30)
        Me.cmbWshAssgn.TabIndex = 36
        Me.cmbWshAssgn.Text = "ComboBox1"
        '
        'cmd4Gas
        '
        Me.cmd4Gas.BackColor = System.Drawing.Color.Blue
        Me.cmd4Gas.ForeColor = System.Drawing.Color.White
        Me.cmd4Gas.Location = New System.Drawing.Point(44, 130)
        Me.cmd4Gas.Name = "cmd4Gas"
        Me.cmd4Gas.Size = New System.Drawing.Size(132, 40)
        Me.cmd4Gas.TabIndex = 35
        Me.cmd4Gas.Text = "4-Gas"
        '
        'cmdWash
        '
        Me.cmdWash.BackColor = System.Drawing.Color.Blue
        Me.cmdWash.ForeColor = System.Drawing.Color.White
        Me.cmdWash.Location = New System.Drawing.Point(44, 178)
        Me.cmdWash.Name = "cmdWash"
        Me.cmdWash.Size = New System.Drawing.Size(132, 42)
        Me.cmdWash.TabIndex = 34
        Me.cmdWash.Text = "Air Wash"
        '
        'cmdManual
        '
        Me.cmdManual.BackColor = System.Drawing.Color.Blue
        Me.cmdManual.ForeColor = System.Drawing.Color.White
        Me.cmdManual.Location = New System.Drawing.Point(44, 82)
        Me.cmdManual.Name = "cmdManual"
        Me.cmdManual.Size = New System.Drawing.Size(132, 40)
        Me.cmdManual.TabIndex = 33
        Me.cmdManual.Text = "Manual"
        '
        'cmdOff
        '
        Me.cmdOff.BackColor = System.Drawing.Color.Blue
        Me.cmdOff.ForeColor = System.Drawing.Color.White
        Me.cmdOff.Location = New System.Drawing.Point(44, 34)
        Me.cmdOff.Name = "cmdOff"
        Me.cmdOff.Size = New System.Drawing.Size(132, 40)
        Me.cmdOff.TabIndex = 32
        Me.cmdOff.Text = "Off"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtMaxCO2)
        Me.GroupBox3.Controls.Add(Me.txtPWMPer)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(38, 340)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(648, 84)
        Me.GroupBox3.TabIndex = 34
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Settings"
        '
        'txtMaxCO2
        '
        Me.txtMaxCO2.Location = New System.Drawing.Point(490, 38)
        Me.txtMaxCO2.Name = "txtMaxCO2"
        Me.txtMaxCO2.Size = New System.Drawing.Size(110, 29)
        Me.txtMaxCO2.TabIndex = 3
        Me.txtMaxCO2.Text = ""
        '
        'txtPWMPer
        '
        Me.txtPWMPer.Location = New System.Drawing.Point(230, 40)
        Me.txtPWMPer.Name = "txtPWMPer"
        Me.txtPWMPer.Size = New System.Drawing.Size(106, 29)
        Me.txtPWMPer.TabIndex = 2
        Me.txtPWMPer.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(374, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 28)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Max CO2:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 30)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "PWM Period (Sec):"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmOvrly
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 22)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(786, 482)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmOvrly"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
