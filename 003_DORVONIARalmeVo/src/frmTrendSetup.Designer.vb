Partial Class frmTrendSetup
    Inherits System.Windows.Forms.Form

    'Windows Form Designer generated code 
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstLoops = New System.Windows.Forms.ListBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblMaxTime = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.optSP = New System.Windows.Forms.RadioButton
        Me.optPV = New System.Windows.Forms.RadioButton
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.cmdSmpUp = New System.Windows.Forms.Button
        Me.cmdSmpDn = New System.Windows.Forms.Button
        Me.lblSmpRate = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdCol7 = New System.Windows.Forms.Button
        Me.cmdCol6 = New System.Windows.Forms.Button
        Me.cmdCol5 = New System.Windows.Forms.Button
        Me.cmdCol4 = New System.Windows.Forms.Button
        Me.cmdCol3 = New System.Windows.Forms.Button
        Me.cmdCol2 = New System.Windows.Forms.Button
        Me.cmdCol1 = New System.Windows.Forms.Button
        Me.cmdCol0 = New System.Windows.Forms.Button
        Me.lblColor = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstLoops
        '
        Me.lstLoops.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLoops.ItemHeight = 19
        Me.lstLoops.Location = New System.Drawing.Point(88, 8)
        Me.lstLoops.Name = "lstLoops"
        Me.lstLoops.Size = New System.Drawing.Size(192, 422)
        Me.lstLoops.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.Red
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.White
        Me.cmdCancel.Location = New System.Drawing.Point(620, 328)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(140, 60)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.Color.White
        Me.cmdOK.Location = New System.Drawing.Point(620, 244)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(136, 60)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMaxTime)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.optSP)
        Me.GroupBox1.Controls.Add(Me.optPV)
        Me.GroupBox1.Controls.Add(Me.txtMin)
        Me.GroupBox1.Controls.Add(Me.txtMax)
        Me.GroupBox1.Controls.Add(Me.cmdSmpUp)
        Me.GroupBox1.Controls.Add(Me.cmdSmpDn)
        Me.GroupBox1.Controls.Add(Me.lblSmpRate)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(312, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(452, 216)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        '
        'lblMaxTime
        '
        Me.lblMaxTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMaxTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxTime.Location = New System.Drawing.Point(248, 172)
        Me.lblMaxTime.Name = "lblMaxTime"
        Me.lblMaxTime.Size = New System.Drawing.Size(100, 28)
        Me.lblMaxTime.TabIndex = 35
        Me.lblMaxTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 20)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Maximum Log Time (Hours)"
        '
        'optSP
        '
        Me.optSP.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSP.Location = New System.Drawing.Point(320, 72)
        Me.optSP.Name = "optSP"
        Me.optSP.Size = New System.Drawing.Size(100, 36)
        Me.optSP.TabIndex = 33
        Me.optSP.Text = "SP"
        '
        'optPV
        '
        Me.optPV.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPV.Location = New System.Drawing.Point(320, 28)
        Me.optPV.Name = "optPV"
        Me.optPV.Size = New System.Drawing.Size(92, 32)
        Me.optPV.TabIndex = 32
        Me.optPV.Text = "PV"
        '
        'txtMin
        '
        Me.txtMin.AutoSize = False
        Me.txtMin.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMin.Location = New System.Drawing.Point(156, 50)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(96, 32)
        Me.txtMin.TabIndex = 31
        Me.txtMin.Text = ""
        Me.txtMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMax
        '
        Me.txtMax.AutoSize = False
        Me.txtMax.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMax.Location = New System.Drawing.Point(156, 14)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(96, 32)
        Me.txtMax.TabIndex = 30
        Me.txtMax.Text = ""
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdSmpUp
        '
        Me.cmdSmpUp.BackColor = System.Drawing.Color.Blue
        Me.cmdSmpUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSmpUp.ForeColor = System.Drawing.Color.White
        Me.cmdSmpUp.Location = New System.Drawing.Point(352, 128)
        Me.cmdSmpUp.Name = "cmdSmpUp"
        Me.cmdSmpUp.Size = New System.Drawing.Size(40, 32)
        Me.cmdSmpUp.TabIndex = 29
        Me.cmdSmpUp.Text = ">>>"
        '
        'cmdSmpDn
        '
        Me.cmdSmpDn.BackColor = System.Drawing.Color.Blue
        Me.cmdSmpDn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSmpDn.ForeColor = System.Drawing.Color.White
        Me.cmdSmpDn.Location = New System.Drawing.Point(204, 128)
        Me.cmdSmpDn.Name = "cmdSmpDn"
        Me.cmdSmpDn.Size = New System.Drawing.Size(40, 32)
        Me.cmdSmpDn.TabIndex = 28
        Me.cmdSmpDn.Text = "<<<"
        '
        'lblSmpRate
        '
        Me.lblSmpRate.BackColor = System.Drawing.Color.White
        Me.lblSmpRate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSmpRate.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSmpRate.Location = New System.Drawing.Point(248, 128)
        Me.lblSmpRate.Name = "lblSmpRate"
        Me.lblSmpRate.Size = New System.Drawing.Size(100, 32)
        Me.lblSmpRate.TabIndex = 27
        Me.lblSmpRate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(28, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 24)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Sample Rate (Seconds)"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(30, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 24)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Display Low :"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(30, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 24)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Display High :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdCol7)
        Me.GroupBox2.Controls.Add(Me.cmdCol6)
        Me.GroupBox2.Controls.Add(Me.cmdCol5)
        Me.GroupBox2.Controls.Add(Me.cmdCol4)
        Me.GroupBox2.Controls.Add(Me.cmdCol3)
        Me.GroupBox2.Controls.Add(Me.cmdCol2)
        Me.GroupBox2.Controls.Add(Me.cmdCol1)
        Me.GroupBox2.Controls.Add(Me.cmdCol0)
        Me.GroupBox2.Controls.Add(Me.lblColor)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(312, 232)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(280, 188)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        '
        'cmdCol7
        '
        Me.cmdCol7.BackColor = System.Drawing.Color.LimeGreen
        Me.cmdCol7.Location = New System.Drawing.Point(204, 124)
        Me.cmdCol7.Name = "cmdCol7"
        Me.cmdCol7.Size = New System.Drawing.Size(44, 40)
        Me.cmdCol7.TabIndex = 29
        '
        'cmdCol6
        '
        Me.cmdCol6.BackColor = System.Drawing.Color.DarkGoldenrod
        Me.cmdCol6.Location = New System.Drawing.Point(144, 124)
        Me.cmdCol6.Name = "cmdCol6"
        Me.cmdCol6.Size = New System.Drawing.Size(44, 40)
        Me.cmdCol6.TabIndex = 28
        '
        'cmdCol5
        '
        Me.cmdCol5.BackColor = System.Drawing.Color.DarkViolet
        Me.cmdCol5.Location = New System.Drawing.Point(84, 124)
        Me.cmdCol5.Name = "cmdCol5"
        Me.cmdCol5.Size = New System.Drawing.Size(44, 40)
        Me.cmdCol5.TabIndex = 27
        '
        'cmdCol4
        '
        Me.cmdCol4.BackColor = System.Drawing.Color.DarkGreen
        Me.cmdCol4.Location = New System.Drawing.Point(24, 124)
        Me.cmdCol4.Name = "cmdCol4"
        Me.cmdCol4.Size = New System.Drawing.Size(48, 40)
        Me.cmdCol4.TabIndex = 26
        '
        'cmdCol3
        '
        Me.cmdCol3.BackColor = System.Drawing.Color.Magenta
        Me.cmdCol3.Location = New System.Drawing.Point(204, 72)
        Me.cmdCol3.Name = "cmdCol3"
        Me.cmdCol3.Size = New System.Drawing.Size(44, 40)
        Me.cmdCol3.TabIndex = 25
        '
        'cmdCol2
        '
        Me.cmdCol2.BackColor = System.Drawing.Color.DarkOrange
        Me.cmdCol2.Location = New System.Drawing.Point(144, 72)
        Me.cmdCol2.Name = "cmdCol2"
        Me.cmdCol2.Size = New System.Drawing.Size(44, 40)
        Me.cmdCol2.TabIndex = 24
        '
        'cmdCol1
        '
        Me.cmdCol1.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdCol1.Location = New System.Drawing.Point(84, 72)
        Me.cmdCol1.Name = "cmdCol1"
        Me.cmdCol1.Size = New System.Drawing.Size(44, 40)
        Me.cmdCol1.TabIndex = 23
        '
        'cmdCol0
        '
        Me.cmdCol0.BackColor = System.Drawing.Color.Red
        Me.cmdCol0.Location = New System.Drawing.Point(24, 72)
        Me.cmdCol0.Name = "cmdCol0"
        Me.cmdCol0.Size = New System.Drawing.Size(48, 40)
        Me.cmdCol0.TabIndex = 22
        '
        'lblColor
        '
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblColor.Location = New System.Drawing.Point(148, 24)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(88, 32)
        Me.lblColor.TabIndex = 21
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(36, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 32)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Display Color :"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 28)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Loop"
        '
        'frmTrendSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 438)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lstLoops)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTrendSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#Region " Members "
 
    Friend WithEvents lstLoops As System.Windows.Forms.ListBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents cmdSmpUp As System.Windows.Forms.Button
    Friend WithEvents cmdSmpDn As System.Windows.Forms.Button
    Friend WithEvents lblSmpRate As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCol7 As System.Windows.Forms.Button
    Friend WithEvents cmdCol6 As System.Windows.Forms.Button
    Friend WithEvents cmdCol5 As System.Windows.Forms.Button
    Friend WithEvents cmdCol4 As System.Windows.Forms.Button
    Friend WithEvents cmdCol3 As System.Windows.Forms.Button
    Friend WithEvents cmdCol2 As System.Windows.Forms.Button
    Friend WithEvents cmdCol1 As System.Windows.Forms.Button
    Friend WithEvents cmdCol0 As System.Windows.Forms.Button
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents optPV As System.Windows.Forms.RadioButton
    Friend WithEvents optSP As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMaxTime As System.Windows.Forms.Label
#End Region
End Class
