Partial Class frmSterilize
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdAbort As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblVTemp As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblPhTime As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDrainTime As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtHeatB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSterTemp As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSterTime As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtCoolB As System.Windows.Forms.TextBox
    Friend WithEvents pnlSeqDiag As System.Windows.Forms.Panel
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents cmdDn As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents cmdRt As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtGrowthSP As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSpg As System.Windows.Forms.Button
    Friend WithEvents btnOvl As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtReset As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblETime As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSterilize))
        Me.cmdStart = New System.Windows.Forms.Button
        Me.cmdAbort = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblVTemp = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblPhTime = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtDrainTime = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtHeatB = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSterTemp = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSterTime = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtCoolB = New System.Windows.Forms.TextBox
        Me.pnlSeqDiag = New System.Windows.Forms.Panel
        Me.cmdUp = New System.Windows.Forms.Button
        Me.cmdDn = New System.Windows.Forms.Button
        Me.cmdLeft = New System.Windows.Forms.Button
        Me.cmdRt = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtGrowthSP = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSpg = New System.Windows.Forms.Button
        Me.btnOvl = New System.Windows.Forms.Button
        Me.txtReset = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblETime = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdStart.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStart.ForeColor = System.Drawing.Color.White
        Me.cmdStart.Location = New System.Drawing.Point(4, 64)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(86, 40)
        Me.cmdStart.TabIndex = 1
        Me.cmdStart.Text = "Start"
        '
        'cmdAbort
        '
        Me.cmdAbort.BackColor = System.Drawing.Color.MediumBlue
        Me.cmdAbort.ForeColor = System.Drawing.Color.White
        Me.cmdAbort.Location = New System.Drawing.Point(96, 64)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(86, 40)
        Me.cmdAbort.TabIndex = 2
        Me.cmdAbort.Text = "Stop"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(154, 22)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Vessel Temp (PV)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblVTemp
        '
        Me.lblVTemp.BackColor = System.Drawing.Color.Gainsboro
        Me.lblVTemp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVTemp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVTemp.Location = New System.Drawing.Point(162, 26)
        Me.lblVTemp.Name = "lblVTemp"
        Me.lblVTemp.Size = New System.Drawing.Size(68, 24)
        Me.lblVTemp.TabIndex = 4
        Me.lblVTemp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(234, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 22)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "DegC"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(310, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 24)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Phase Timer"
        '
        'lblPhTime
        '
        Me.lblPhTime.BackColor = System.Drawing.Color.Gainsboro
        Me.lblPhTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPhTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhTime.Location = New System.Drawing.Point(424, 24)
        Me.lblPhTime.Name = "lblPhTime"
        Me.lblPhTime.Size = New System.Drawing.Size(76, 24)
        Me.lblPhTime.TabIndex = 7
        Me.lblPhTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 118)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 18)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Drain Time (Min)"
        '
        'txtDrainTime
        '
        Me.txtDrainTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDrainTime.Location = New System.Drawing.Point(120, 112)
        Me.txtDrainTime.Name = "txtDrainTime"
        Me.txtDrainTime.Size = New System.Drawing.Size(58, 26)
        Me.txtDrainTime.TabIndex = 9
        Me.txtDrainTime.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 150)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(110, 22)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Heat B Temp (C)"
        '
        'txtHeatB
        '
        Me.txtHeatB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHeatB.Location = New System.Drawing.Point(120, 148)
        Me.txtHeatB.Name = "txtHeatB"
        Me.txtHeatB.Size = New System.Drawing.Size(58, 26)
        Me.txtHeatB.TabIndex = 11
        Me.txtHeatB.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 188)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Steril Temp (C)"
        '
        'txtSterTemp
        '
        Me.txtSterTemp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSterTemp.Location = New System.Drawing.Point(120, 184)
        Me.txtSterTemp.Name = "txtSterTemp"
        Me.txtSterTemp.Size = New System.Drawing.Size(58, 26)
        Me.txtSterTemp.TabIndex = 13
        Me.txtSterTemp.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 224)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 22)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Steril Time (Min)"
        '
        'txtSterTime
        '
        Me.txtSterTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSterTime.Location = New System.Drawing.Point(120, 220)
        Me.txtSterTime.Name = "txtSterTime"
        Me.txtSterTime.Size = New System.Drawing.Size(58, 26)
        Me.txtSterTime.TabIndex = 15
        Me.txtSterTime.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 294)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(110, 22)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Cool B Temp (C)"
        '
        'txtCoolB
        '
        Me.txtCoolB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCoolB.Location = New System.Drawing.Point(118, 290)
        Me.txtCoolB.Name = "txtCoolB"
        Me.txtCoolB.Size = New System.Drawing.Size(58, 26)
        Me.txtCoolB.TabIndex = 17
        Me.txtCoolB.Text = ""
        '
        'pnlSeqDiag
        '
        Me.pnlSeqDiag.Location = New System.Drawing.Point(190, 64)
        Me.pnlSeqDiag.Name = "pnlSeqDiag"
        Me.pnlSeqDiag.Size = New System.Drawing.Size(548, 342)
        Me.pnlSeqDiag.TabIndex = 18
        '
        'cmdUp
        '
        Me.cmdUp.BackColor = System.Drawing.Color.Silver
        Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        Me.cmdUp.Location = New System.Drawing.Point(740, 104)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(42, 50)
        Me.cmdUp.TabIndex = 22
        '
        'cmdDn
        '
        Me.cmdDn.BackColor = System.Drawing.Color.Silver
        Me.cmdDn.Image = CType(resources.GetObject("cmdDn.Image"), System.Drawing.Image)
        Me.cmdDn.Location = New System.Drawing.Point(740, 346)
        Me.cmdDn.Name = "cmdDn"
        Me.cmdDn.Size = New System.Drawing.Size(42, 50)
        Me.cmdDn.TabIndex = 23
        '
        'cmdLeft
        '
        Me.cmdLeft.Location = New System.Drawing.Point(192, 412)
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.Size = New System.Drawing.Size(36, 20)
        Me.cmdLeft.TabIndex = 24
        Me.cmdLeft.Text = "<<"
        Me.cmdLeft.Visible = False
        '
        'cmdRt
        '
        Me.cmdRt.Location = New System.Drawing.Point(670, 412)
        Me.cmdRt.Name = "cmdRt"
        Me.cmdRt.Size = New System.Drawing.Size(38, 20)
        Me.cmdRt.TabIndex = 25
        Me.cmdRt.Text = ">>"
        Me.cmdRt.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(136, 408)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(70, 26)
        Me.Panel1.TabIndex = 28
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(272, 408)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(70, 26)
        Me.Panel2.TabIndex = 29
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(398, 408)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(70, 26)
        Me.Panel3.TabIndex = 30
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Location = New System.Drawing.Point(540, 408)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(70, 26)
        Me.Panel4.TabIndex = 31
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Location = New System.Drawing.Point(682, 408)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(70, 26)
        Me.Panel5.TabIndex = 32
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(22, 414)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 16)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Process Control"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(246, 414)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 16)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "Off"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(368, 414)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 16)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "On"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(496, 414)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(44, 16)
        Me.Label13.TabIndex = 36
        Me.Label13.Text = "Pulse"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(628, 414)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 16)
        Me.Label14.TabIndex = 37
        Me.Label14.Text = "Control"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(506, 26)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 22)
        Me.Label15.TabIndex = 38
        Me.Label15.Text = "Min:Sec"
        '
        'txtGrowthSP
        '
        Me.txtGrowthSP.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGrowthSP.Location = New System.Drawing.Point(118, 324)
        Me.txtGrowthSP.Name = "txtGrowthSP"
        Me.txtGrowthSP.Size = New System.Drawing.Size(60, 26)
        Me.txtGrowthSP.TabIndex = 40
        Me.txtGrowthSP.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 328)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 22)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Growth Temp (C)"
        '
        'btnSpg
        '
        Me.btnSpg.BackColor = System.Drawing.Color.MediumBlue
        Me.btnSpg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSpg.ForeColor = System.Drawing.Color.White
        Me.btnSpg.Location = New System.Drawing.Point(4, 358)
        Me.btnSpg.Name = "btnSpg"
        Me.btnSpg.Size = New System.Drawing.Size(86, 40)
        Me.btnSpg.TabIndex = 41
        Me.btnSpg.Text = "Sparge"
        '
        'btnOvl
        '
        Me.btnOvl.BackColor = System.Drawing.Color.MediumBlue
        Me.btnOvl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOvl.ForeColor = System.Drawing.Color.White
        Me.btnOvl.Location = New System.Drawing.Point(96, 358)
        Me.btnOvl.Name = "btnOvl"
        Me.btnOvl.Size = New System.Drawing.Size(86, 40)
        Me.btnOvl.TabIndex = 42
        Me.btnOvl.Text = "Overlay"
        '
        'txtReset
        '
        Me.txtReset.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReset.Location = New System.Drawing.Point(120, 256)
        Me.txtReset.Name = "txtReset"
        Me.txtReset.Size = New System.Drawing.Size(58, 26)
        Me.txtReset.TabIndex = 44
        Me.txtReset.Text = ""
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(6, 260)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(110, 22)
        Me.Label16.TabIndex = 43
        Me.Label16.Text = "Reset Temp"
        '
        'lblETime
        '
        Me.lblETime.BackColor = System.Drawing.Color.Gainsboro
        Me.lblETime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblETime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblETime.Location = New System.Drawing.Point(702, 24)
        Me.lblETime.Name = "lblETime"
        Me.lblETime.Size = New System.Drawing.Size(76, 24)
        Me.lblETime.TabIndex = 46
        Me.lblETime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(588, 26)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(112, 24)
        Me.Label18.TabIndex = 45
        Me.Label18.Text = "Elapsed Time"
        '
        'frmSterilize
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(782, 436)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblETime)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtReset)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.btnOvl)
        Me.Controls.Add(Me.btnSpg)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtGrowthSP)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.cmdRt)
        Me.Controls.Add(Me.cmdLeft)
        Me.Controls.Add(Me.cmdDn)
        Me.Controls.Add(Me.cmdUp)
        Me.Controls.Add(Me.pnlSeqDiag)
        Me.Controls.Add(Me.txtCoolB)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtSterTime)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtSterTemp)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtHeatB)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtDrainTime)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblPhTime)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblVTemp)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdAbort)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSterilize"
        Me.ResumeLayout(False)

    End Sub

End Class
