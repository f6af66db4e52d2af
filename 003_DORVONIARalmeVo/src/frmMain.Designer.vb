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
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents P1LabelForm As System.Windows.Forms.Label
    Friend WithEvents P1LabelNBS As System.Windows.Forms.Label
    Friend WithEvents P1LabelMode As System.Windows.Forms.Label
    Friend WithEvents P2LabelErrMsg As System.Windows.Forms.Label
    Friend WithEvents P2LabelTime As System.Windows.Forms.Label
    Friend WithEvents btnMain As System.Windows.Forms.Button
    Friend WithEvents btnCal As System.Windows.Forms.Button
    Friend WithEvents btnCasc As System.Windows.Forms.Button
    Friend WithEvents btnTrend As System.Windows.Forms.Button
    Friend WithEvents btnPumps As System.Windows.Forms.Button
    Friend WithEvents btnAlarm As System.Windows.Forms.Button
    Friend WithEvents btnSetup As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnUnit1 As System.Windows.Forms.Button
    Friend WithEvents btnUnit2 As System.Windows.Forms.Button
    Friend WithEvents btnUnit3 As System.Windows.Forms.Button
    Friend WithEvents btnUnit4 As System.Windows.Forms.Button
    Friend WithEvents btnSteril As System.Windows.Forms.Button
    Friend WithEvents lblPState As System.Windows.Forms.Label
    Friend WithEvents cmdVesselLight As System.Windows.Forms.Button
    Friend WithEvents picLampON As System.Windows.Forms.PictureBox
    Friend WithEvents picLampOff As System.Windows.Forms.PictureBox
    Friend WithEvents picSummary As System.Windows.Forms.PictureBox
    Friend WithEvents picSynoptic As System.Windows.Forms.PictureBox
    Friend WithEvents picScrLbl As System.Windows.Forms.PictureBox
    Friend WithEvents picGauge As System.Windows.Forms.PictureBox
    Friend WithEvents btnSec As System.Windows.Forms.Button
    Friend WithEvents btnLogOff As System.Windows.Forms.Button
    Friend WithEvents btnLogOn As System.Windows.Forms.Button
    Friend WithEvents btnChgPW As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnSteril = New System.Windows.Forms.Button()
        Me.btnSetup = New System.Windows.Forms.Button()
        Me.btnAlarm = New System.Windows.Forms.Button()
        Me.btnPumps = New System.Windows.Forms.Button()
        Me.btnTrend = New System.Windows.Forms.Button()
        Me.btnCasc = New System.Windows.Forms.Button()
        Me.btnCal = New System.Windows.Forms.Button()
        Me.btnMain = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.picScrLbl = New System.Windows.Forms.PictureBox()
        Me.P1LabelMode = New System.Windows.Forms.Label()
        Me.P1LabelNBS = New System.Windows.Forms.Label()
        Me.P1LabelForm = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.P2LabelTime = New System.Windows.Forms.Label()
        Me.P2LabelErrMsg = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnSec = New System.Windows.Forms.Button()
        Me.picLampOff = New System.Windows.Forms.PictureBox()
        Me.picLampON = New System.Windows.Forms.PictureBox()
        Me.cmdVesselLight = New System.Windows.Forms.Button()
        Me.lblPState = New System.Windows.Forms.Label()
        Me.btnUnit4 = New System.Windows.Forms.Button()
        Me.btnUnit3 = New System.Windows.Forms.Button()
        Me.btnUnit2 = New System.Windows.Forms.Button()
        Me.btnUnit1 = New System.Windows.Forms.Button()
        Me.picSummary = New System.Windows.Forms.PictureBox()
        Me.picSynoptic = New System.Windows.Forms.PictureBox()
        Me.picGauge = New System.Windows.Forms.PictureBox()
        Me.btnLogOff = New System.Windows.Forms.Button()
        Me.btnLogOn = New System.Windows.Forms.Button()
        Me.btnChgPW = New System.Windows.Forms.Button()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(344, 240)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 24)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Get Loop Values-16"
        Me.Button1.Visible = False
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
        Me.Panel3.Controls.Add(Me.btnSteril)
        Me.Panel3.Controls.Add(Me.btnSetup)
        Me.Panel3.Controls.Add(Me.btnAlarm)
        Me.Panel3.Controls.Add(Me.btnPumps)
        Me.Panel3.Controls.Add(Me.btnTrend)
        Me.Panel3.Controls.Add(Me.btnCasc)
        Me.Panel3.Controls.Add(Me.btnCal)
        Me.Panel3.Controls.Add(Me.btnMain)
        Me.Panel3.Location = New System.Drawing.Point(2, 518)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(796, 40)
        Me.Panel3.TabIndex = 46
        '
        'btnSteril
        '
        Me.btnSteril.Image = CType(resources.GetObject("btnSteril.Image"), System.Drawing.Image)
        Me.btnSteril.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSteril.Location = New System.Drawing.Point(136, 2)
        Me.btnSteril.Name = "btnSteril"
        Me.btnSteril.Size = New System.Drawing.Size(48, 36)
        Me.btnSteril.TabIndex = 7
        Me.btnSteril.Text = "Sterilize"
        Me.btnSteril.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSteril.Visible = False
        '
        'btnSetup
        '
        Me.btnSetup.Image = CType(resources.GetObject("btnSetup.Image"), System.Drawing.Image)
        Me.btnSetup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSetup.Location = New System.Drawing.Point(678, 2)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(112, 36)
        Me.btnSetup.TabIndex = 6
        Me.btnSetup.Text = "Setup"
        Me.btnSetup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAlarm
        '
        Me.btnAlarm.Image = CType(resources.GetObject("btnAlarm.Image"), System.Drawing.Image)
        Me.btnAlarm.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAlarm.Location = New System.Drawing.Point(565, 2)
        Me.btnAlarm.Name = "btnAlarm"
        Me.btnAlarm.Size = New System.Drawing.Size(112, 36)
        Me.btnAlarm.TabIndex = 5
        Me.btnAlarm.Text = "Alarm"
        Me.btnAlarm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPumps
        '
        Me.btnPumps.Image = CType(resources.GetObject("btnPumps.Image"), System.Drawing.Image)
        Me.btnPumps.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPumps.Location = New System.Drawing.Point(452, 2)
        Me.btnPumps.Name = "btnPumps"
        Me.btnPumps.Size = New System.Drawing.Size(112, 36)
        Me.btnPumps.TabIndex = 4
        Me.btnPumps.Text = "Pumps"
        Me.btnPumps.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnTrend
        '
        Me.btnTrend.Image = CType(resources.GetObject("btnTrend.Image"), System.Drawing.Image)
        Me.btnTrend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTrend.Location = New System.Drawing.Point(339, 2)
        Me.btnTrend.Name = "btnTrend"
        Me.btnTrend.Size = New System.Drawing.Size(112, 36)
        Me.btnTrend.TabIndex = 3
        Me.btnTrend.Text = "Trend"
        Me.btnTrend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCasc
        '
        Me.btnCasc.Image = CType(resources.GetObject("btnCasc.Image"), System.Drawing.Image)
        Me.btnCasc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCasc.Location = New System.Drawing.Point(226, 2)
        Me.btnCasc.Name = "btnCasc"
        Me.btnCasc.Size = New System.Drawing.Size(112, 36)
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
        Me.btnCal.Size = New System.Drawing.Size(112, 36)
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
        Me.btnMain.Size = New System.Drawing.Size(112, 36)
        Me.btnMain.TabIndex = 0
        Me.btnMain.Text = "Main"
        Me.btnMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picScrLbl)
        Me.Panel1.Controls.Add(Me.P1LabelMode)
        Me.Panel1.Controls.Add(Me.P1LabelNBS)
        Me.Panel1.Controls.Add(Me.P1LabelForm)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(808, 38)
        Me.Panel1.TabIndex = 47
        '
        'picScrLbl
        '
        Me.picScrLbl.Location = New System.Drawing.Point(2, 2)
        Me.picScrLbl.Name = "picScrLbl"
        Me.picScrLbl.Size = New System.Drawing.Size(40, 32)
        Me.picScrLbl.TabIndex = 4
        Me.picScrLbl.TabStop = False
        '
        'P1LabelMode
        '
        Me.P1LabelMode.Location = New System.Drawing.Point(544, 0)
        Me.P1LabelMode.Name = "P1LabelMode"
        Me.P1LabelMode.Size = New System.Drawing.Size(232, 32)
        Me.P1LabelMode.TabIndex = 2
        Me.P1LabelMode.Text = "Label1"
        '
        'P1LabelNBS
        '
        Me.P1LabelNBS.Location = New System.Drawing.Point(272, 0)
        Me.P1LabelNBS.Name = "P1LabelNBS"
        Me.P1LabelNBS.Size = New System.Drawing.Size(256, 32)
        Me.P1LabelNBS.TabIndex = 1
        Me.P1LabelNBS.Text = "Label1"
        '
        'P1LabelForm
        '
        Me.P1LabelForm.Location = New System.Drawing.Point(48, 0)
        Me.P1LabelForm.Name = "P1LabelForm"
        Me.P1LabelForm.Size = New System.Drawing.Size(224, 32)
        Me.P1LabelForm.TabIndex = 0
        Me.P1LabelForm.Text = "Label1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.P2LabelTime)
        Me.Panel2.Controls.Add(Me.P2LabelErrMsg)
        Me.Panel2.Location = New System.Drawing.Point(2, 558)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(796, 36)
        Me.Panel2.TabIndex = 48
        '
        'P2LabelTime
        '
        Me.P2LabelTime.Location = New System.Drawing.Point(515, 4)
        Me.P2LabelTime.Name = "P2LabelTime"
        Me.P2LabelTime.Size = New System.Drawing.Size(276, 30)
        Me.P2LabelTime.TabIndex = 1
        Me.P2LabelTime.Text = "Label1"
        '
        'P2LabelErrMsg
        '
        Me.P2LabelErrMsg.Location = New System.Drawing.Point(2, 4)
        Me.P2LabelErrMsg.Name = "P2LabelErrMsg"
        Me.P2LabelErrMsg.Size = New System.Drawing.Size(470, 30)
        Me.P2LabelErrMsg.TabIndex = 0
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
        Me.Panel5.Controls.Add(Me.btnSec)
        Me.Panel5.Controls.Add(Me.picLampOff)
        Me.Panel5.Controls.Add(Me.picLampON)
        Me.Panel5.Controls.Add(Me.cmdVesselLight)
        Me.Panel5.Controls.Add(Me.lblPState)
        Me.Panel5.Controls.Add(Me.btnUnit4)
        Me.Panel5.Controls.Add(Me.btnUnit3)
        Me.Panel5.Controls.Add(Me.btnUnit2)
        Me.Panel5.Controls.Add(Me.btnUnit1)
        Me.Panel5.Location = New System.Drawing.Point(2, 40)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(796, 38)
        Me.Panel5.TabIndex = 57
        '
        'btnSec
        '
        Me.btnSec.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSec.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSec.Location = New System.Drawing.Point(0, 0)
        Me.btnSec.Name = "btnSec"
        Me.btnSec.Size = New System.Drawing.Size(64, 35)
        Me.btnSec.TabIndex = 9
        Me.btnSec.Text = "User  "
        Me.btnSec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSec.Visible = False
        '
        'picLampOff
        '
        Me.picLampOff.BackColor = System.Drawing.Color.Gainsboro
        Me.picLampOff.Image = CType(resources.GetObject("picLampOff.Image"), System.Drawing.Image)
        Me.picLampOff.Location = New System.Drawing.Point(616, 8)
        Me.picLampOff.Name = "picLampOff"
        Me.picLampOff.Size = New System.Drawing.Size(20, 20)
        Me.picLampOff.TabIndex = 8
        Me.picLampOff.TabStop = False
        '
        'picLampON
        '
        Me.picLampON.BackColor = System.Drawing.Color.Gainsboro
        Me.picLampON.Image = CType(resources.GetObject("picLampON.Image"), System.Drawing.Image)
        Me.picLampON.Location = New System.Drawing.Point(616, 8)
        Me.picLampON.Name = "picLampON"
        Me.picLampON.Size = New System.Drawing.Size(20, 24)
        Me.picLampON.TabIndex = 7
        Me.picLampON.TabStop = False
        '
        'cmdVesselLight
        '
        Me.cmdVesselLight.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdVesselLight.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdVesselLight.ForeColor = System.Drawing.Color.Black
        Me.cmdVesselLight.Location = New System.Drawing.Point(608, 0)
        Me.cmdVesselLight.Name = "cmdVesselLight"
        Me.cmdVesselLight.Size = New System.Drawing.Size(128, 35)
        Me.cmdVesselLight.TabIndex = 4
        Me.cmdVesselLight.Tag = "Off"
        Me.cmdVesselLight.Text = "Vessel Light"
        Me.cmdVesselLight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdVesselLight.Visible = False
        '
        'lblPState
        '
        Me.lblPState.BackColor = System.Drawing.Color.LightGray
        Me.lblPState.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPState.ForeColor = System.Drawing.Color.White
        Me.lblPState.Location = New System.Drawing.Point(240, 0)
        Me.lblPState.Name = "lblPState"
        Me.lblPState.Size = New System.Drawing.Size(312, 34)
        Me.lblPState.TabIndex = 6
        Me.lblPState.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblPState.Visible = False
        '
        'btnUnit4
        '
        Me.btnUnit4.Location = New System.Drawing.Point(464, 0)
        Me.btnUnit4.Name = "btnUnit4"
        Me.btnUnit4.Size = New System.Drawing.Size(128, 34)
        Me.btnUnit4.TabIndex = 3
        Me.btnUnit4.Text = "Unit 4"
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
        'btnLogOff
        '
        Me.btnLogOff.BackColor = System.Drawing.Color.Gainsboro
        Me.btnLogOff.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogOff.Location = New System.Drawing.Point(2, 80)
        Me.btnLogOff.Name = "btnLogOff"
        Me.btnLogOff.Size = New System.Drawing.Size(152, 40)
        Me.btnLogOff.TabIndex = 65
        Me.btnLogOff.Text = "Log Off"
        Me.btnLogOff.Visible = False
        '
        'btnLogOn
        '
        Me.btnLogOn.BackColor = System.Drawing.Color.Gainsboro
        Me.btnLogOn.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogOn.Location = New System.Drawing.Point(2, 120)
        Me.btnLogOn.Name = "btnLogOn"
        Me.btnLogOn.Size = New System.Drawing.Size(152, 40)
        Me.btnLogOn.TabIndex = 66
        Me.btnLogOn.Text = "Log On"
        Me.btnLogOn.Visible = False
        '
        'btnChgPW
        '
        Me.btnChgPW.BackColor = System.Drawing.Color.Gainsboro
        Me.btnChgPW.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChgPW.Location = New System.Drawing.Point(2, 160)
        Me.btnChgPW.Name = "btnChgPW"
        Me.btnChgPW.Size = New System.Drawing.Size(152, 40)
        Me.btnChgPW.TabIndex = 67
        Me.btnChgPW.Text = "Change Password"
        Me.btnChgPW.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 585)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnChgPW)
        Me.Controls.Add(Me.btnLogOn)
        Me.Controls.Add(Me.btnLogOff)
        Me.Controls.Add(Me.picGauge)
        Me.Controls.Add(Me.picSynoptic)
        Me.Controls.Add(Me.picSummary)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zenbrook BF310"
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
