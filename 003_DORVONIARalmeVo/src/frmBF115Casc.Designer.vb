Partial Class frmBF115Casc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optAgitO2Gas = New System.Windows.Forms.RadioButton
        Me.optAgitO2 = New System.Windows.Forms.RadioButton
        Me.optAgitGasFlo = New System.Windows.Forms.RadioButton
        Me.optO2 = New System.Windows.Forms.RadioButton
        Me.optGasO2 = New System.Windows.Forms.RadioButton
        Me.optAgit = New System.Windows.Forms.RadioButton
        Me.optDONone = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtO2HiLim = New System.Windows.Forms.TextBox
        Me.txtO2LoLim = New System.Windows.Forms.TextBox
        Me.lblO2Hi = New System.Windows.Forms.Label
        Me.lblO2Lo = New System.Windows.Forms.Label
        Me.txtDOIGain = New System.Windows.Forms.TextBox
        Me.txtDOPGain = New System.Windows.Forms.TextBox
        Me.txtGasHiLim = New System.Windows.Forms.TextBox
        Me.txtGasLoLim = New System.Windows.Forms.TextBox
        Me.txtAgitHiLim = New System.Windows.Forms.TextBox
        Me.txtAgitLoLim = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblIGain = New System.Windows.Forms.Label
        Me.lblPGain = New System.Windows.Forms.Label
        Me.lblGasHi = New System.Windows.Forms.Label
        Me.lblGasLo = New System.Windows.Forms.Label
        Me.lblAgitHi = New System.Windows.Forms.Label
        Me.lblAgitLo = New System.Windows.Forms.Label
        Me.optGasFlo = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optGasFlo)
        Me.GroupBox1.Controls.Add(Me.optAgitO2Gas)
        Me.GroupBox1.Controls.Add(Me.optAgitO2)
        Me.GroupBox1.Controls.Add(Me.optAgitGasFlo)
        Me.GroupBox1.Controls.Add(Me.optO2)
        Me.GroupBox1.Controls.Add(Me.optGasO2)
        Me.GroupBox1.Controls.Add(Me.optAgit)
        Me.GroupBox1.Controls.Add(Me.optDONone)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(32, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(338, 414)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DO Cascade"
        '
        'optAgitO2Gas
        '
        Me.optAgitO2Gas.Location = New System.Drawing.Point(30, 370)
        Me.optAgitO2Gas.Name = "optAgitO2Gas"
        Me.optAgitO2Gas.Size = New System.Drawing.Size(242, 24)
        Me.optAgitO2Gas.TabIndex = 8
        Me.optAgitO2Gas.Text = "Agit / GasFlo / O2"
        '
        'optAgitO2
        '
        Me.optAgitO2.Location = New System.Drawing.Point(30, 232)
        Me.optAgitO2.Name = "optAgitO2"
        Me.optAgitO2.Size = New System.Drawing.Size(144, 24)
        Me.optAgitO2.TabIndex = 7
        Me.optAgitO2.Text = "Agit / O2"
        '
        'optAgitGasFlo
        '
        Me.optAgitGasFlo.Location = New System.Drawing.Point(30, 278)
        Me.optAgitGasFlo.Name = "optAgitGasFlo"
        Me.optAgitGasFlo.Size = New System.Drawing.Size(180, 24)
        Me.optAgitGasFlo.TabIndex = 6
        Me.optAgitGasFlo.Text = "Agit / GasFlo"
        '
        'optO2
        '
        Me.optO2.Location = New System.Drawing.Point(30, 140)
        Me.optO2.Name = "optO2"
        Me.optO2.Size = New System.Drawing.Size(114, 24)
        Me.optO2.TabIndex = 5
        Me.optO2.Text = "O2"
        '
        'optGasO2
        '
        Me.optGasO2.Location = New System.Drawing.Point(30, 324)
        Me.optGasO2.Name = "optGasO2"
        Me.optGasO2.Size = New System.Drawing.Size(188, 24)
        Me.optGasO2.TabIndex = 4
        Me.optGasO2.Text = "GasFlo / O2"
        '
        'optAgit
        '
        Me.optAgit.Location = New System.Drawing.Point(30, 94)
        Me.optAgit.Name = "optAgit"
        Me.optAgit.Size = New System.Drawing.Size(130, 24)
        Me.optAgit.TabIndex = 3
        Me.optAgit.Text = "Agit"
        '
        'optDONone
        '
        Me.optDONone.Location = New System.Drawing.Point(30, 48)
        Me.optDONone.Name = "optDONone"
        Me.optDONone.Size = New System.Drawing.Size(150, 24)
        Me.optDONone.TabIndex = 2
        Me.optDONone.Text = "None"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtO2HiLim)
        Me.GroupBox2.Controls.Add(Me.txtO2LoLim)
        Me.GroupBox2.Controls.Add(Me.lblO2Hi)
        Me.GroupBox2.Controls.Add(Me.lblO2Lo)
        Me.GroupBox2.Controls.Add(Me.txtDOIGain)
        Me.GroupBox2.Controls.Add(Me.txtDOPGain)
        Me.GroupBox2.Controls.Add(Me.txtGasHiLim)
        Me.GroupBox2.Controls.Add(Me.txtGasLoLim)
        Me.GroupBox2.Controls.Add(Me.txtAgitHiLim)
        Me.GroupBox2.Controls.Add(Me.txtAgitLoLim)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.lblIGain)
        Me.GroupBox2.Controls.Add(Me.lblPGain)
        Me.GroupBox2.Controls.Add(Me.lblGasHi)
        Me.GroupBox2.Controls.Add(Me.lblGasLo)
        Me.GroupBox2.Controls.Add(Me.lblAgitHi)
        Me.GroupBox2.Controls.Add(Me.lblAgitLo)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(386, 26)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(382, 414)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cascade Limits"
        '
        'txtO2HiLim
        '
        Me.txtO2HiLim.Location = New System.Drawing.Point(284, 246)
        Me.txtO2HiLim.Name = "txtO2HiLim"
        Me.txtO2HiLim.Size = New System.Drawing.Size(90, 32)
        Me.txtO2HiLim.TabIndex = 42
        Me.txtO2HiLim.Text = ""
        '
        'txtO2LoLim
        '
        Me.txtO2LoLim.Location = New System.Drawing.Point(284, 204)
        Me.txtO2LoLim.Name = "txtO2LoLim"
        Me.txtO2LoLim.Size = New System.Drawing.Size(90, 32)
        Me.txtO2LoLim.TabIndex = 41
        Me.txtO2LoLim.Text = ""
        '
        'lblO2Hi
        '
        Me.lblO2Hi.Location = New System.Drawing.Point(26, 252)
        Me.lblO2Hi.Name = "lblO2Hi"
        Me.lblO2Hi.Size = New System.Drawing.Size(256, 28)
        Me.lblO2Hi.TabIndex = 40
        Me.lblO2Hi.Text = "O2 Mix Casc High Limit:"
        '
        'lblO2Lo
        '
        Me.lblO2Lo.Location = New System.Drawing.Point(26, 210)
        Me.lblO2Lo.Name = "lblO2Lo"
        Me.lblO2Lo.Size = New System.Drawing.Size(254, 28)
        Me.lblO2Lo.TabIndex = 39
        Me.lblO2Lo.Text = "O2 Mix Casc Low Limit:"
        '
        'txtDOIGain
        '
        Me.txtDOIGain.Location = New System.Drawing.Point(178, 374)
        Me.txtDOIGain.Name = "txtDOIGain"
        Me.txtDOIGain.Size = New System.Drawing.Size(112, 32)
        Me.txtDOIGain.TabIndex = 38
        Me.txtDOIGain.Text = ""
        Me.txtDOIGain.Visible = False
        '
        'txtDOPGain
        '
        Me.txtDOPGain.Location = New System.Drawing.Point(178, 332)
        Me.txtDOPGain.Name = "txtDOPGain"
        Me.txtDOPGain.Size = New System.Drawing.Size(112, 32)
        Me.txtDOPGain.TabIndex = 37
        Me.txtDOPGain.Text = ""
        Me.txtDOPGain.Visible = False
        '
        'txtGasHiLim
        '
        Me.txtGasHiLim.Location = New System.Drawing.Point(284, 162)
        Me.txtGasHiLim.Name = "txtGasHiLim"
        Me.txtGasHiLim.Size = New System.Drawing.Size(90, 32)
        Me.txtGasHiLim.TabIndex = 36
        Me.txtGasHiLim.Text = ""
        '
        'txtGasLoLim
        '
        Me.txtGasLoLim.Location = New System.Drawing.Point(284, 120)
        Me.txtGasLoLim.Name = "txtGasLoLim"
        Me.txtGasLoLim.Size = New System.Drawing.Size(90, 32)
        Me.txtGasLoLim.TabIndex = 35
        Me.txtGasLoLim.Text = ""
        '
        'txtAgitHiLim
        '
        Me.txtAgitHiLim.Location = New System.Drawing.Point(284, 78)
        Me.txtAgitHiLim.Name = "txtAgitHiLim"
        Me.txtAgitHiLim.Size = New System.Drawing.Size(90, 32)
        Me.txtAgitHiLim.TabIndex = 34
        Me.txtAgitHiLim.Text = ""
        '
        'txtAgitLoLim
        '
        Me.txtAgitLoLim.Location = New System.Drawing.Point(284, 36)
        Me.txtAgitLoLim.Name = "txtAgitLoLim"
        Me.txtAgitLoLim.Size = New System.Drawing.Size(90, 32)
        Me.txtAgitLoLim.TabIndex = 33
        Me.txtAgitLoLim.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 300)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(192, 32)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "DO PI Settings"
        Me.Label7.Visible = False
        '
        'lblIGain
        '
        Me.lblIGain.Location = New System.Drawing.Point(62, 378)
        Me.lblIGain.Name = "lblIGain"
        Me.lblIGain.Size = New System.Drawing.Size(100, 31)
        Me.lblIGain.TabIndex = 31
        Me.lblIGain.Text = "I Gain:"
        Me.lblIGain.Visible = False
        '
        'lblPGain
        '
        Me.lblPGain.Location = New System.Drawing.Point(56, 338)
        Me.lblPGain.Name = "lblPGain"
        Me.lblPGain.Size = New System.Drawing.Size(118, 28)
        Me.lblPGain.TabIndex = 30
        Me.lblPGain.Text = "P Gain:"
        Me.lblPGain.Visible = False
        '
        'lblGasHi
        '
        Me.lblGasHi.Location = New System.Drawing.Point(26, 168)
        Me.lblGasHi.Name = "lblGasHi"
        Me.lblGasHi.Size = New System.Drawing.Size(258, 28)
        Me.lblGasHi.TabIndex = 29
        Me.lblGasHi.Text = "GasFlo Casc High Limit:"
        '
        'lblGasLo
        '
        Me.lblGasLo.Location = New System.Drawing.Point(26, 126)
        Me.lblGasLo.Name = "lblGasLo"
        Me.lblGasLo.Size = New System.Drawing.Size(254, 28)
        Me.lblGasLo.TabIndex = 28
        Me.lblGasLo.Text = "GasFlo Casc Low Limit:"
        '
        'lblAgitHi
        '
        Me.lblAgitHi.Location = New System.Drawing.Point(26, 84)
        Me.lblAgitHi.Name = "lblAgitHi"
        Me.lblAgitHi.Size = New System.Drawing.Size(238, 24)
        Me.lblAgitHi.TabIndex = 27
        Me.lblAgitHi.Text = "Agit Casc High Limit:"
        '
        'lblAgitLo
        '
        Me.lblAgitLo.Location = New System.Drawing.Point(26, 42)
        Me.lblAgitLo.Name = "lblAgitLo"
        Me.lblAgitLo.Size = New System.Drawing.Size(240, 29)
        Me.lblAgitLo.TabIndex = 26
        Me.lblAgitLo.Text = "Agit Casc Low Limit:"
        '
        'optGasFlo
        '
        Me.optGasFlo.Location = New System.Drawing.Point(30, 186)
        Me.optGasFlo.Name = "optGasFlo"
        Me.optGasFlo.Size = New System.Drawing.Size(114, 24)
        Me.optGasFlo.TabIndex = 9
        Me.optGasFlo.Text = "GasFlo"
        '
        'frmBF115Casc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(776, 455)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmBF115Casc"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optAgitO2Gas As System.Windows.Forms.RadioButton
    Friend WithEvents optAgitO2 As System.Windows.Forms.RadioButton
    Friend WithEvents optAgitGasFlo As System.Windows.Forms.RadioButton
    Friend WithEvents optO2 As System.Windows.Forms.RadioButton
    Friend WithEvents optGasO2 As System.Windows.Forms.RadioButton
    Friend WithEvents optAgit As System.Windows.Forms.RadioButton
    Friend WithEvents optDONone As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtO2HiLim As System.Windows.Forms.TextBox
    Friend WithEvents txtO2LoLim As System.Windows.Forms.TextBox
    Friend WithEvents lblO2Hi As System.Windows.Forms.Label
    Friend WithEvents lblO2Lo As System.Windows.Forms.Label
    Friend WithEvents txtDOIGain As System.Windows.Forms.TextBox
    Friend WithEvents txtDOPGain As System.Windows.Forms.TextBox
    Friend WithEvents txtGasHiLim As System.Windows.Forms.TextBox
    Friend WithEvents txtGasLoLim As System.Windows.Forms.TextBox
    Friend WithEvents txtAgitHiLim As System.Windows.Forms.TextBox
    Friend WithEvents txtAgitLoLim As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblIGain As System.Windows.Forms.Label
    Friend WithEvents lblPGain As System.Windows.Forms.Label
    Friend WithEvents lblGasHi As System.Windows.Forms.Label
    Friend WithEvents lblGasLo As System.Windows.Forms.Label
    Friend WithEvents lblAgitHi As System.Windows.Forms.Label
    Friend WithEvents lblAgitLo As System.Windows.Forms.Label
    Friend WithEvents optGasFlo As System.Windows.Forms.RadioButton
End Class
