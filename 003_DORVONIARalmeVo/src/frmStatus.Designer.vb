Partial Public Class frmStatus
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

    Friend WithEvents btnExpCol As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmbRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCBThrdStat As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblClock As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblC0St As System.Windows.Forms.Label
    Friend WithEvents lblC1St As System.Windows.Forms.Label
    Friend WithEvents lblC2St As System.Windows.Forms.Label
    Friend WithEvents lblC3St As System.Windows.Forms.Label
    Friend WithEvents lblC3Run As System.Windows.Forms.Label
    Friend WithEvents lblC2Run As System.Windows.Forms.Label
    Friend WithEvents lblC0Mod As System.Windows.Forms.Label
    Friend WithEvents lblC1Run As System.Windows.Forms.Label
    Friend WithEvents lblC0Run As System.Windows.Forms.Label
    Friend WithEvents lblC3Cnt As System.Windows.Forms.Label
    Friend WithEvents lblC2Cnt As System.Windows.Forms.Label
    Friend WithEvents lblC1Cnt As System.Windows.Forms.Label
    Friend WithEvents lblC0Cnt As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblDLgStat As System.Windows.Forms.Label
    Friend WithEvents lblDLgCnt As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblC3Mod As System.Windows.Forms.Label
    Friend WithEvents lblC2Mod As System.Windows.Forms.Label
    Friend WithEvents lblC1Mod As System.Windows.Forms.Label
    Friend WithEvents lblC3AFS As System.Windows.Forms.Label
    Friend WithEvents lblC2AFS As System.Windows.Forms.Label
    Friend WithEvents lblC1AFS As System.Windows.Forms.Label
    Friend WithEvents lblC0AFS As System.Windows.Forms.Label
    Friend WithEvents cmdClock As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnNBClock As System.Windows.Forms.Button
    Friend WithEvents cmbCTRate As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCBRate As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPause As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbCommWait As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbThrdPri As System.Windows.Forms.ComboBox
    Friend WithEvents lblModThrdCount As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnExpCol = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cmbRate = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblCBThrdStat = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblClock = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblC0St = New System.Windows.Forms.Label
        Me.lblC1St = New System.Windows.Forms.Label
        Me.lblC2St = New System.Windows.Forms.Label
        Me.lblC3St = New System.Windows.Forms.Label
        Me.lblC3Run = New System.Windows.Forms.Label
        Me.lblC2Run = New System.Windows.Forms.Label
        Me.lblC1Run = New System.Windows.Forms.Label
        Me.lblC0Run = New System.Windows.Forms.Label
        Me.lblC3Cnt = New System.Windows.Forms.Label
        Me.lblC2Cnt = New System.Windows.Forms.Label
        Me.lblC1Cnt = New System.Windows.Forms.Label
        Me.lblC0Cnt = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblDLgStat = New System.Windows.Forms.Label
        Me.lblDLgCnt = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblC3Mod = New System.Windows.Forms.Label
        Me.lblC2Mod = New System.Windows.Forms.Label
        Me.lblC1Mod = New System.Windows.Forms.Label
        Me.lblC0Mod = New System.Windows.Forms.Label
        Me.lblC3AFS = New System.Windows.Forms.Label
        Me.lblC2AFS = New System.Windows.Forms.Label
        Me.lblC1AFS = New System.Windows.Forms.Label
        Me.lblC0AFS = New System.Windows.Forms.Label
        Me.cmdClock = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.btnNBClock = New System.Windows.Forms.Button
        Me.cmbCBRate = New System.Windows.Forms.ComboBox
        Me.cmbCTRate = New System.Windows.Forms.ComboBox
        Me.cmdPause = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.cmbCommWait = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.cmbThrdPri = New System.Windows.Forms.ComboBox
        Me.lblModThrdCount = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnExpCol
        '
        Me.btnExpCol.Location = New System.Drawing.Point(0, 0)
        Me.btnExpCol.Name = "btnExpCol"
        Me.btnExpCol.Size = New System.Drawing.Size(112, 28)
        Me.btnExpCol.TabIndex = 0
        Me.btnExpCol.Text = "Collapse"
        '
        'Timer1
        '
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(116, 6)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(212, 18)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "Label1"
        '
        'cmbRate
        '
        Me.cmbRate.Items.AddRange(New Object() {"50", "100", "200", "500", "1000"})
        Me.cmbRate.Location = New System.Drawing.Point(422, 2)
        Me.cmbRate.Name = "cmbRate"
        Me.cmbRate.Size = New System.Drawing.Size(70, 21)
        Me.cmbRate.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(340, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Refresh Rate:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Control Bus Thread:"
        '
        'lblCBThrdStat
        '
        Me.lblCBThrdStat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBThrdStat.Location = New System.Drawing.Point(122, 38)
        Me.lblCBThrdStat.Name = "lblCBThrdStat"
        Me.lblCBThrdStat.Size = New System.Drawing.Size(58, 14)
        Me.lblCBThrdStat.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Controller Rate:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(28, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 14)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Status:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 14)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Control Thread:"
        '
        'lblClock
        '
        Me.lblClock.Location = New System.Drawing.Point(316, 242)
        Me.lblClock.Name = "lblClock"
        Me.lblClock.Size = New System.Drawing.Size(148, 16)
        Me.lblClock.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(152, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Controller 0"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(228, 84)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 16)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Controller 1"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(308, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 16)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Controller 2"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(398, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 16)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Controller 3"
        '
        'lblC0St
        '
        Me.lblC0St.Location = New System.Drawing.Point(154, 108)
        Me.lblC0St.Name = "lblC0St"
        Me.lblC0St.Size = New System.Drawing.Size(64, 12)
        Me.lblC0St.TabIndex = 14
        '
        'lblC1St
        '
        Me.lblC1St.Location = New System.Drawing.Point(230, 108)
        Me.lblC1St.Name = "lblC1St"
        Me.lblC1St.Size = New System.Drawing.Size(68, 12)
        Me.lblC1St.TabIndex = 15
        '
        'lblC2St
        '
        Me.lblC2St.Location = New System.Drawing.Point(312, 112)
        Me.lblC2St.Name = "lblC2St"
        Me.lblC2St.Size = New System.Drawing.Size(70, 12)
        Me.lblC2St.TabIndex = 16
        '
        'lblC3St
        '
        Me.lblC3St.Location = New System.Drawing.Point(400, 112)
        Me.lblC3St.Name = "lblC3St"
        Me.lblC3St.Size = New System.Drawing.Size(68, 12)
        Me.lblC3St.TabIndex = 17
        '
        'lblC3Run
        '
        Me.lblC3Run.Location = New System.Drawing.Point(400, 130)
        Me.lblC3Run.Name = "lblC3Run"
        Me.lblC3Run.Size = New System.Drawing.Size(68, 12)
        Me.lblC3Run.TabIndex = 21
        '
        'lblC2Run
        '
        Me.lblC2Run.Location = New System.Drawing.Point(312, 130)
        Me.lblC2Run.Name = "lblC2Run"
        Me.lblC2Run.Size = New System.Drawing.Size(70, 12)
        Me.lblC2Run.TabIndex = 20
        '
        'lblC1Run
        '
        Me.lblC1Run.Location = New System.Drawing.Point(226, 130)
        Me.lblC1Run.Name = "lblC1Run"
        Me.lblC1Run.Size = New System.Drawing.Size(68, 12)
        Me.lblC1Run.TabIndex = 19
        '
        'lblC0Run
        '
        Me.lblC0Run.Location = New System.Drawing.Point(150, 130)
        Me.lblC0Run.Name = "lblC0Run"
        Me.lblC0Run.Size = New System.Drawing.Size(64, 12)
        Me.lblC0Run.TabIndex = 18
        '
        'lblC3Cnt
        '
        Me.lblC3Cnt.Location = New System.Drawing.Point(400, 148)
        Me.lblC3Cnt.Name = "lblC3Cnt"
        Me.lblC3Cnt.Size = New System.Drawing.Size(68, 12)
        Me.lblC3Cnt.TabIndex = 25
        '
        'lblC2Cnt
        '
        Me.lblC2Cnt.Location = New System.Drawing.Point(312, 148)
        Me.lblC2Cnt.Name = "lblC2Cnt"
        Me.lblC2Cnt.Size = New System.Drawing.Size(70, 12)
        Me.lblC2Cnt.TabIndex = 24
        '
        'lblC1Cnt
        '
        Me.lblC1Cnt.Location = New System.Drawing.Point(226, 148)
        Me.lblC1Cnt.Name = "lblC1Cnt"
        Me.lblC1Cnt.Size = New System.Drawing.Size(68, 12)
        Me.lblC1Cnt.TabIndex = 23
        '
        'lblC0Cnt
        '
        Me.lblC0Cnt.Location = New System.Drawing.Point(150, 148)
        Me.lblC0Cnt.Name = "lblC0Cnt"
        Me.lblC0Cnt.Size = New System.Drawing.Size(64, 12)
        Me.lblC0Cnt.TabIndex = 22
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(24, 148)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(106, 12)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "Control Pass Count:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(28, 226)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 16)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "DataLogger Thread:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(28, 248)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 16)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "DataLogger Count:"
        '
        'lblDLgStat
        '
        Me.lblDLgStat.Location = New System.Drawing.Point(150, 226)
        Me.lblDLgStat.Name = "lblDLgStat"
        Me.lblDLgStat.Size = New System.Drawing.Size(80, 16)
        Me.lblDLgStat.TabIndex = 29
        '
        'lblDLgCnt
        '
        Me.lblDLgCnt.Location = New System.Drawing.Point(150, 250)
        Me.lblDLgCnt.Name = "lblDLgCnt"
        Me.lblDLgCnt.Size = New System.Drawing.Size(80, 16)
        Me.lblDLgCnt.TabIndex = 30
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 166)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(110, 16)
        Me.Label12.TabIndex = 31
        Me.Label12.Text = "Modbus Msg Count:"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(24, 184)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(110, 16)
        Me.Label13.TabIndex = 32
        Me.Label13.Text = "AFS Msg Count:"
        '
        'lblC3Mod
        '
        Me.lblC3Mod.Location = New System.Drawing.Point(400, 170)
        Me.lblC3Mod.Name = "lblC3Mod"
        Me.lblC3Mod.Size = New System.Drawing.Size(68, 12)
        Me.lblC3Mod.TabIndex = 36
        '
        'lblC2Mod
        '
        Me.lblC2Mod.Location = New System.Drawing.Point(316, 170)
        Me.lblC2Mod.Name = "lblC2Mod"
        Me.lblC2Mod.Size = New System.Drawing.Size(70, 12)
        Me.lblC2Mod.TabIndex = 35
        '
        'lblC1Mod
        '
        Me.lblC1Mod.Location = New System.Drawing.Point(230, 170)
        Me.lblC1Mod.Name = "lblC1Mod"
        Me.lblC1Mod.Size = New System.Drawing.Size(68, 12)
        Me.lblC1Mod.TabIndex = 34
        '
        'lblC0Mod
        '
        Me.lblC0Mod.Location = New System.Drawing.Point(154, 170)
        Me.lblC0Mod.Name = "lblC0Mod"
        Me.lblC0Mod.Size = New System.Drawing.Size(64, 12)
        Me.lblC0Mod.TabIndex = 33
        '
        'lblC3AFS
        '
        Me.lblC3AFS.Location = New System.Drawing.Point(400, 188)
        Me.lblC3AFS.Name = "lblC3AFS"
        Me.lblC3AFS.Size = New System.Drawing.Size(68, 12)
        Me.lblC3AFS.TabIndex = 40
        '
        'lblC2AFS
        '
        Me.lblC2AFS.Location = New System.Drawing.Point(316, 188)
        Me.lblC2AFS.Name = "lblC2AFS"
        Me.lblC2AFS.Size = New System.Drawing.Size(70, 12)
        Me.lblC2AFS.TabIndex = 39
        '
        'lblC1AFS
        '
        Me.lblC1AFS.Location = New System.Drawing.Point(230, 188)
        Me.lblC1AFS.Name = "lblC1AFS"
        Me.lblC1AFS.Size = New System.Drawing.Size(68, 12)
        Me.lblC1AFS.TabIndex = 38
        '
        'lblC0AFS
        '
        Me.lblC0AFS.Location = New System.Drawing.Point(154, 186)
        Me.lblC0AFS.Name = "lblC0AFS"
        Me.lblC0AFS.Size = New System.Drawing.Size(64, 12)
        Me.lblC0AFS.TabIndex = 37
        '
        'cmdClock
        '
        Me.cmdClock.Location = New System.Drawing.Point(402, 214)
        Me.cmdClock.Name = "cmdClock"
        Me.cmdClock.Size = New System.Drawing.Size(74, 22)
        Me.cmdClock.TabIndex = 41
        Me.cmdClock.Text = "CP Clock"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(188, 38)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(94, 14)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Control Bus Rate:"
        '
        'btnNBClock
        '
        Me.btnNBClock.Location = New System.Drawing.Point(316, 214)
        Me.btnNBClock.Name = "btnNBClock"
        Me.btnNBClock.Size = New System.Drawing.Size(70, 22)
        Me.btnNBClock.TabIndex = 44
        Me.btnNBClock.Text = "QUAVOVEX Clock"
        '
        'cmbCBRate
        '
        Me.cmbCBRate.Items.AddRange(New Object() {"1000", "1500", "2000", "3000", "5000", "7000", "10000", "15000"})
        Me.cmbCBRate.Location = New System.Drawing.Point(290, 34)
        Me.cmbCBRate.Name = "cmbCBRate"
        Me.cmbCBRate.Size = New System.Drawing.Size(70, 21)
        Me.cmbCBRate.TabIndex = 45
        '
        'cmbCTRate
        '
        Me.cmbCTRate.Items.AddRange(New Object() {"1000", "2000", "3000", "5000", "10000"})
        Me.cmbCTRate.Location = New System.Drawing.Point(90, 82)
        Me.cmbCTRate.Name = "cmbCTRate"
        Me.cmbCTRate.Size = New System.Drawing.Size(62, 21)
        Me.cmbCTRate.TabIndex = 46
        '
        'cmdPause
        '
        Me.cmdPause.Location = New System.Drawing.Point(366, 32)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.Size = New System.Drawing.Size(60, 22)
        Me.cmdPause.TabIndex = 47
        Me.cmdPause.Text = "Pause"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(62, 60)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 14)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "Comm Wait Time:"
        '
        'cmbCommWait
        '
        Me.cmbCommWait.Items.AddRange(New Object() {"10", "15", "20", "25", "30", "35", "40", "50"})
        Me.cmbCommWait.Location = New System.Drawing.Point(168, 56)
        Me.cmbCommWait.Name = "cmbCommWait"
        Me.cmbCommWait.Size = New System.Drawing.Size(74, 21)
        Me.cmbCommWait.TabIndex = 51
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(24, 202)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(120, 14)
        Me.Label17.TabIndex = 52
        Me.Label17.Text = "Scada Thread Priority:"
        '
        'cmbThrdPri
        '
        Me.cmbThrdPri.Items.AddRange(New Object() {"Normal", "Above Normal", "Highest"})
        Me.cmbThrdPri.Location = New System.Drawing.Point(152, 200)
        Me.cmbThrdPri.Name = "cmbThrdPri"
        Me.cmbThrdPri.Size = New System.Drawing.Size(104, 21)
        Me.cmbThrdPri.TabIndex = 53
        '
        'lblModThrdCount
        '
        Me.lblModThrdCount.BackColor = System.Drawing.Color.White
        Me.lblModThrdCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblModThrdCount.Location = New System.Drawing.Point(258, 202)
        Me.lblModThrdCount.Name = "lblModThrdCount"
        Me.lblModThrdCount.Size = New System.Drawing.Size(54, 18)
        Me.lblModThrdCount.TabIndex = 54
        '
        'frmStatus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 267)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblModThrdCount)
        Me.Controls.Add(Me.cmbThrdPri)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.cmbCommWait)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cmdPause)
        Me.Controls.Add(Me.cmbCTRate)
        Me.Controls.Add(Me.cmbCBRate)
        Me.Controls.Add(Me.btnNBClock)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.cmdClock)
        Me.Controls.Add(Me.lblC3AFS)
        Me.Controls.Add(Me.lblC2AFS)
        Me.Controls.Add(Me.lblC1AFS)
        Me.Controls.Add(Me.lblC0AFS)
        Me.Controls.Add(Me.lblC3Mod)
        Me.Controls.Add(Me.lblC2Mod)
        Me.Controls.Add(Me.lblC1Mod)
        Me.Controls.Add(Me.lblC0Mod)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lblDLgCnt)
        Me.Controls.Add(Me.lblDLgStat)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lblC3Cnt)
        Me.Controls.Add(Me.lblC2Cnt)
        Me.Controls.Add(Me.lblC1Cnt)
        Me.Controls.Add(Me.lblC0Cnt)
        Me.Controls.Add(Me.lblC3Run)
        Me.Controls.Add(Me.lblC2Run)
        Me.Controls.Add(Me.lblC1Run)
        Me.Controls.Add(Me.lblC0Run)
        Me.Controls.Add(Me.lblC3St)
        Me.Controls.Add(Me.lblC2St)
        Me.Controls.Add(Me.lblC1St)
        Me.Controls.Add(Me.lblC0St)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblClock)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblCBThrdStat)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbRate)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnExpCol)
        Me.Name = "frmStatus"
        Me.Text = "Control Status"
        Me.ResumeLayout(False)

    End Sub

End Class
