Partial Class frmMain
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

    Friend WithEvents P1LabelQUAVOVEX As System.Windows.Forms.Label

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnSetup = New System.Windows.Forms.Button
        Me.btnPumps = New System.Windows.Forms.Button
        Me.btnCasc = New System.Windows.Forms.Button
        Me.btnCal = New System.Windows.Forms.Button
        Me.btnMain = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.picScrLbl = New System.Windows.Forms.PictureBox
        Me.P1LabelMode = New System.Windows.Forms.Label
        Me.P1LabelQUAVOVEX = New System.Windows.Forms.Label
        Me.P1LabelForm = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.P2LabelTime = New System.Windows.Forms.Label
        Me.btnUnit3 = New System.Windows.Forms.Button
        Me.btnUnit2 = New System.Windows.Forms.Button
        Me.btnUnit1 = New System.Windows.Forms.Button
        Me.picSummary = New System.Windows.Forms.PictureBox
        Me.picSynoptic = New System.Windows.Forms.PictureBox
        Me.picGauge = New System.Windows.Forms.PictureBox
        Me.btnTrend = New System.Windows.Forms.Button
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(624, 232)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(96, 24)
        Me.Button8.TabIndex = 22
        Me.Button8.Text = "Set Alarm"
        Me.Button8.Visible = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(320, 88)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(112, 24)
        Me.Button9.TabIndex = 44
        Me.Button9.Text = "Button9"
        Me.Button9.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnTrend)
        Me.Panel3.Controls.Add(Me.btnSetup)
        Me.Panel3.Controls.Add(Me.btnPumps)
        Me.Panel3.Controls.Add(Me.btnCasc)
        Me.Panel3.Controls.Add(Me.btnCal)
        Me.Panel3.Controls.Add(Me.btnMain)
        Me.Panel3.Location = New System.Drawing.Point(2, 518)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(796, 40)
        Me.Panel3.TabIndex = 46
        '
        'btnSetup
        '
        Me.btnSetup.Image = CType(resources.GetObject("btnSetup.Image"), System.Drawing.Image)
        Me.btnSetup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSetup.Location = New System.Drawing.Point(678, 2)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(112, 46)
        Me.btnSetup.TabIndex = 6
        Me.btnSetup.Text = "Setup"
        Me.btnSetup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPumps
        '
        Me.btnPumps.Image = CType(resources.GetObject("btnPumps.Image"), System.Drawing.Image)
        Me.btnPumps.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPumps.Location = New System.Drawing.Point(452, 2)
        Me.btnPumps.Name = "btnPumps"
        Me.btnPumps.Size = New System.Drawing.Size(112, 46)
        Me.btnPumps.TabIndex = 4
        Me.btnPumps.Text = "Pumps"
        Me.btnPumps.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCasc
        '
        Me.btnCasc.Image = CType(resources.GetObject("btnCasc.Image"), System.Drawing.Image)
        Me.btnCasc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCasc.Location = New System.Drawing.Point(226, 2)
        Me.btnCasc.Name = "btnCasc"
        Me.btnCasc.Size = New System.Drawing.Size(112, 46)
        Me.btnCasc.TabIndex = 2
        Me.btnCasc.Text = "Cascade"
        Me.btnCasc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCal
        '
        Me.btnCal.Image = CType(resources.GetObject("btnCal.Image"), System.Drawing.Image)
        Me.btnCal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCal.Location = New System.Drawing.Point(113, 2)
        Me.btnCal.Name = "btnCal"
        Me.btnCal.Size = New System.Drawing.Size(112, 46)
        Me.btnCal.TabIndex = 1
        Me.btnCal.Text = "Calibrate"
        Me.btnCal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnMain
        '
        Me.btnMain.Image = CType(resources.GetObject("btnMain.Image"), System.Drawing.Image)
        Me.btnMain.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMain.Location = New System.Drawing.Point(2, 2)
        Me.btnMain.Name = "btnMain"
        Me.btnMain.Size = New System.Drawing.Size(112, 46)
        Me.btnMain.TabIndex = 0
        Me.btnMain.Text = "Main"
        Me.btnMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picScrLbl)
        Me.Panel1.Controls.Add(Me.P1LabelMode)
        Me.Panel1.Controls.Add(Me.P1LabelQUAVOVEX)
        Me.Panel1.Controls.Add(Me.P1LabelForm)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(808, 26)
        Me.Panel1.TabIndex = 47
        '
        'picScrLbl
        '
        Me.picScrLbl.Location = New System.Drawing.Point(2, 0)
        Me.picScrLbl.Name = "picScrLbl"
        Me.picScrLbl.Size = New System.Drawing.Size(32, 26)
        Me.picScrLbl.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picScrLbl.TabIndex = 4
        Me.picScrLbl.TabStop = False
        '
        'P1LabelMode
        '
        Me.P1LabelMode.Location = New System.Drawing.Point(544, 0)
        Me.P1LabelMode.Name = "P1LabelMode"
        Me.P1LabelMode.Size = New System.Drawing.Size(232, 24)
        Me.P1LabelMode.TabIndex = 2
        Me.P1LabelMode.Text = "Label1"
        '
        'P1LabelQUAVOVEX
        '
        Me.P1LabelQUAVOVEX.Location = New System.Drawing.Point(272, 0)
        Me.P1LabelQUAVOVEX.Name = "P1LabelQUAVOVEX"
        Me.P1LabelQUAVOVEX.Size = New System.Drawing.Size(280, 24)
        Me.P1LabelQUAVOVEX.TabIndex = 1
        Me.P1LabelQUAVOVEX.Text = "Label1"
        '
        'P1LabelForm
        '
        Me.P1LabelForm.Location = New System.Drawing.Point(48, 0)
        Me.P1LabelForm.Name = "P1LabelForm"
        Me.P1LabelForm.Size = New System.Drawing.Size(224, 24)
        Me.P1LabelForm.TabIndex = 0
        Me.P1LabelForm.Text = "Label1"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(344, 128)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(152, 24)
        Me.Button2.TabIndex = 51
        Me.Button2.Text = "Button2"
        Me.Button2.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(344, 160)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(160, 32)
        Me.Button3.TabIndex = 53
        Me.Button3.Text = "Button3"
        Me.Button3.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(448, 88)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 24)
        Me.Button4.TabIndex = 55
        Me.Button4.Text = "Read"
        Me.Button4.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.P2LabelTime)
        Me.Panel5.Controls.Add(Me.btnUnit3)
        Me.Panel5.Controls.Add(Me.btnUnit2)
        Me.Panel5.Controls.Add(Me.btnUnit1)
        Me.Panel5.Location = New System.Drawing.Point(2, 28)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(796, 38)
        Me.Panel5.TabIndex = 57
        '
        'P2LabelTime
        '
        Me.P2LabelTime.Location = New System.Drawing.Point(512, 4)
        Me.P2LabelTime.Name = "P2LabelTime"
        Me.P2LabelTime.Size = New System.Drawing.Size(276, 30)
        Me.P2LabelTime.TabIndex = 7
        Me.P2LabelTime.Text = "Label1"
        '
        'btnUnit3
        '
        Me.btnUnit3.Location = New System.Drawing.Point(332, 0)
        Me.btnUnit3.Name = "btnUnit3"
        Me.btnUnit3.Size = New System.Drawing.Size(128, 34)
        Me.btnUnit3.TabIndex = 2
        Me.btnUnit3.Text = "Unit 3"
        '
        'btnUnit2
        '
        Me.btnUnit2.Location = New System.Drawing.Point(200, 0)
        Me.btnUnit2.Name = "btnUnit2"
        Me.btnUnit2.Size = New System.Drawing.Size(128, 34)
        Me.btnUnit2.TabIndex = 1
        Me.btnUnit2.Text = "Unit 2"
        '
        'btnUnit1
        '
        Me.btnUnit1.Location = New System.Drawing.Point(68, 0)
        Me.btnUnit1.Name = "btnUnit1"
        Me.btnUnit1.Size = New System.Drawing.Size(128, 34)
        Me.btnUnit1.TabIndex = 0
        Me.btnUnit1.Text = "Unit 1"
        '
        'picSummary
        '
        Me.picSummary.Image = CType(resources.GetObject("picSummary.Image"), System.Drawing.Image)
        Me.picSummary.Location = New System.Drawing.Point(16, 368)
        Me.picSummary.Name = "picSummary"
        Me.picSummary.Size = New System.Drawing.Size(72, 40)
        Me.picSummary.TabIndex = 59
        Me.picSummary.TabStop = False
        Me.picSummary.Visible = False
        '
        'picSynoptic
        '
        Me.picSynoptic.Image = CType(resources.GetObject("picSynoptic.Image"), System.Drawing.Image)
        Me.picSynoptic.Location = New System.Drawing.Point(24, 416)
        Me.picSynoptic.Name = "picSynoptic"
        Me.picSynoptic.Size = New System.Drawing.Size(88, 40)
        Me.picSynoptic.TabIndex = 60
        Me.picSynoptic.TabStop = False
        Me.picSynoptic.Visible = False
        '
        'picGauge
        '
        Me.picGauge.Image = CType(resources.GetObject("picGauge.Image"), System.Drawing.Image)
        Me.picGauge.Location = New System.Drawing.Point(16, 320)
        Me.picGauge.Name = "picGauge"
        Me.picGauge.Size = New System.Drawing.Size(72, 40)
        Me.picGauge.TabIndex = 63
        Me.picGauge.TabStop = False
        Me.picGauge.Visible = False
        '
        'btnTrend
        '
        Me.btnTrend.Image = CType(resources.GetObject("btnTrend.Image"), System.Drawing.Image)
        Me.btnTrend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTrend.Location = New System.Drawing.Point(344, 2)
        Me.btnTrend.Name = "btnTrend"
        Me.btnTrend.Size = New System.Drawing.Size(112, 46)
        Me.btnTrend.TabIndex = 7
        Me.btnTrend.Text = "Trend"
        Me.btnTrend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.ControlBox = False
        Me.Controls.Add(Me.picGauge)
        Me.Controls.Add(Me.picSynoptic)
        Me.Controls.Add(Me.picSummary)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QUAVOVEX BF310"
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
