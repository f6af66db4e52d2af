Option Strict Off
Option Explicit On

Partial Class frmAlarmCurrent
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

#Region "Windows Form Designer generated code "
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdAckAll As System.Windows.Forms.Button
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdAck As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents lblLoop As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents lblLpName As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents lblStat As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents lblSt1 As System.Windows.Forms.Label
    Friend WithEvents lblDes1 As System.Windows.Forms.Label
    Friend WithEvents lblTm1 As System.Windows.Forms.Label
    Friend WithEvents lblLpN1 As System.Windows.Forms.Label
    Friend WithEvents lblSt2 As System.Windows.Forms.Label
    Friend WithEvents lblDes2 As System.Windows.Forms.Label
    Friend WithEvents lblTm2 As System.Windows.Forms.Label
    Friend WithEvents lblLpN2 As System.Windows.Forms.Label
    Friend WithEvents lblSt3 As System.Windows.Forms.Label
    Friend WithEvents lblTm3 As System.Windows.Forms.Label
    Friend WithEvents lblLpN3 As System.Windows.Forms.Label
    Friend WithEvents lblSt4 As System.Windows.Forms.Label
    Friend WithEvents lblDes4 As System.Windows.Forms.Label
    Friend WithEvents lblTm4 As System.Windows.Forms.Label
    Friend WithEvents lblLpN4 As System.Windows.Forms.Label
    Friend WithEvents lblSt5 As System.Windows.Forms.Label
    Friend WithEvents lblDes5 As System.Windows.Forms.Label
    Friend WithEvents lblTm5 As System.Windows.Forms.Label
    Friend WithEvents lblLpN5 As System.Windows.Forms.Label
    Friend WithEvents lblSt6 As System.Windows.Forms.Label
    Friend WithEvents lblDes6 As System.Windows.Forms.Label
    Friend WithEvents lblTm6 As System.Windows.Forms.Label
    Friend WithEvents lblLpN6 As System.Windows.Forms.Label
    Friend WithEvents lblSt7 As System.Windows.Forms.Label
    Friend WithEvents lblDes7 As System.Windows.Forms.Label
    Friend WithEvents lblTm7 As System.Windows.Forms.Label
    Friend WithEvents lblLpN7 As System.Windows.Forms.Label
    Friend WithEvents lblSt8 As System.Windows.Forms.Label
    Friend WithEvents lblDes8 As System.Windows.Forms.Label
    Friend WithEvents lblTm8 As System.Windows.Forms.Label
    Friend WithEvents lblLpN8 As System.Windows.Forms.Label
    Friend WithEvents lblSt9 As System.Windows.Forms.Label
    Friend WithEvents lblDes9 As System.Windows.Forms.Label
    Friend WithEvents lblTm9 As System.Windows.Forms.Label
    Friend WithEvents lblLpN9 As System.Windows.Forms.Label
    Friend WithEvents lblSt10 As System.Windows.Forms.Label
    Friend WithEvents lblDes10 As System.Windows.Forms.Label
    Friend WithEvents lblTm10 As System.Windows.Forms.Label
    Friend WithEvents lblLpN10 As System.Windows.Forms.Label
    Friend WithEvents lblSt11 As System.Windows.Forms.Label
    Friend WithEvents lblDes11 As System.Windows.Forms.Label
    Friend WithEvents lblTm11 As System.Windows.Forms.Label
    Friend WithEvents lblLpN11 As System.Windows.Forms.Label
    Friend WithEvents lblSt12 As System.Windows.Forms.Label
    Friend WithEvents lblDes12 As System.Windows.Forms.Label
    Friend WithEvents lblTm12 As System.Windows.Forms.Label
    Friend WithEvents lblLpN12 As System.Windows.Forms.Label
    Friend WithEvents lblDes3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAlarmCurrent))
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdAck = New System.Windows.Forms.Button
        Me.cmdAckAll = New System.Windows.Forms.Button
        Me.cmdDown = New System.Windows.Forms.Button
        Me.cmdUp = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.Button12 = New System.Windows.Forms.Button
        Me.lblSt12 = New System.Windows.Forms.Label
        Me.lblDes12 = New System.Windows.Forms.Label
        Me.lblTm12 = New System.Windows.Forms.Label
        Me.lblLpN12 = New System.Windows.Forms.Label
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.Button11 = New System.Windows.Forms.Button
        Me.lblSt11 = New System.Windows.Forms.Label
        Me.lblDes11 = New System.Windows.Forms.Label
        Me.lblTm11 = New System.Windows.Forms.Label
        Me.lblLpN11 = New System.Windows.Forms.Label
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.Button10 = New System.Windows.Forms.Button
        Me.lblSt10 = New System.Windows.Forms.Label
        Me.lblDes10 = New System.Windows.Forms.Label
        Me.lblTm10 = New System.Windows.Forms.Label
        Me.lblLpN10 = New System.Windows.Forms.Label
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.Button9 = New System.Windows.Forms.Button
        Me.lblSt9 = New System.Windows.Forms.Label
        Me.lblDes9 = New System.Windows.Forms.Label
        Me.lblTm9 = New System.Windows.Forms.Label
        Me.lblLpN9 = New System.Windows.Forms.Label
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.Button8 = New System.Windows.Forms.Button
        Me.lblSt8 = New System.Windows.Forms.Label
        Me.lblDes8 = New System.Windows.Forms.Label
        Me.lblTm8 = New System.Windows.Forms.Label
        Me.lblLpN8 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Button7 = New System.Windows.Forms.Button
        Me.lblSt7 = New System.Windows.Forms.Label
        Me.lblDes7 = New System.Windows.Forms.Label
        Me.lblTm7 = New System.Windows.Forms.Label
        Me.lblLpN7 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Button6 = New System.Windows.Forms.Button
        Me.lblSt6 = New System.Windows.Forms.Label
        Me.lblDes6 = New System.Windows.Forms.Label
        Me.lblTm6 = New System.Windows.Forms.Label
        Me.lblLpN6 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.Button5 = New System.Windows.Forms.Button
        Me.lblSt5 = New System.Windows.Forms.Label
        Me.lblDes5 = New System.Windows.Forms.Label
        Me.lblTm5 = New System.Windows.Forms.Label
        Me.lblLpN5 = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Button4 = New System.Windows.Forms.Button
        Me.lblSt4 = New System.Windows.Forms.Label
        Me.lblDes4 = New System.Windows.Forms.Label
        Me.lblTm4 = New System.Windows.Forms.Label
        Me.lblLpN4 = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Button3 = New System.Windows.Forms.Button
        Me.lblSt3 = New System.Windows.Forms.Label
        Me.lblDes3 = New System.Windows.Forms.Label
        Me.lblTm3 = New System.Windows.Forms.Label
        Me.lblLpN3 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Button2 = New System.Windows.Forms.Button
        Me.lblSt2 = New System.Windows.Forms.Label
        Me.lblDes2 = New System.Windows.Forms.Label
        Me.lblTm2 = New System.Windows.Forms.Label
        Me.lblLpN2 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblSt1 = New System.Windows.Forms.Label
        Me.lblDes1 = New System.Windows.Forms.Label
        Me.lblTm1 = New System.Windows.Forms.Label
        Me.lblLpN1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblStat = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblTime = New System.Windows.Forms.Label
        Me.lblLpName = New System.Windows.Forms.Label
        Me.lblIndex = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblLoop = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.cmdBack)
        Me.Panel3.Controls.Add(Me.cmdAck)
        Me.Panel3.Controls.Add(Me.cmdAckAll)
        Me.Panel3.Location = New System.Drawing.Point(0, 392)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 40)
        Me.Panel3.TabIndex = 9
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(592, 1)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(104, 34)
        Me.cmdBack.TabIndex = 4
        Me.cmdBack.Text = "<<<"
        '
        'cmdAck
        '
        Me.cmdAck.Location = New System.Drawing.Point(32, 1)
        Me.cmdAck.Name = "cmdAck"
        Me.cmdAck.Size = New System.Drawing.Size(152, 34)
        Me.cmdAck.TabIndex = 3
        '
        'cmdAckAll
        '
        Me.cmdAckAll.Location = New System.Drawing.Point(216, 1)
        Me.cmdAckAll.Name = "cmdAckAll"
        Me.cmdAckAll.Size = New System.Drawing.Size(152, 34)
        Me.cmdAckAll.TabIndex = 2
        '
        'cmdDown
        '
        Me.cmdDown.BackColor = System.Drawing.Color.LightGray
        Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
        Me.cmdDown.Location = New System.Drawing.Point(752, 336)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(38, 56)
        Me.cmdDown.TabIndex = 8
        '
        'cmdUp
        '
        Me.cmdUp.BackColor = System.Drawing.Color.LightGray
        Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        Me.cmdUp.Location = New System.Drawing.Point(752, 40)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(38, 56)
        Me.cmdUp.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Panel16)
        Me.Panel1.Controls.Add(Me.Panel15)
        Me.Panel1.Controls.Add(Me.Panel14)
        Me.Panel1.Controls.Add(Me.Panel13)
        Me.Panel1.Controls.Add(Me.Panel12)
        Me.Panel1.Controls.Add(Me.Panel11)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Location = New System.Drawing.Point(0, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(748, 339)
        Me.Panel1.TabIndex = 5
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.Button12)
        Me.Panel16.Controls.Add(Me.lblSt12)
        Me.Panel16.Controls.Add(Me.lblDes12)
        Me.Panel16.Controls.Add(Me.lblTm12)
        Me.Panel16.Controls.Add(Me.lblLpN12)
        Me.Panel16.Location = New System.Drawing.Point(0, 308)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(746, 28)
        Me.Panel16.TabIndex = 11
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(1, 1)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(70, 26)
        Me.Button12.TabIndex = 15
        Me.Button12.Text = "Button12"
        '
        'lblSt12
        '
        Me.lblSt12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt12.Location = New System.Drawing.Point(619, 0)
        Me.lblSt12.Name = "lblSt12"
        Me.lblSt12.Size = New System.Drawing.Size(128, 29)
        Me.lblSt12.TabIndex = 14
        Me.lblSt12.Text = "Status"
        '
        'lblDes12
        '
        Me.lblDes12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes12.Location = New System.Drawing.Point(376, 0)
        Me.lblDes12.Name = "lblDes12"
        Me.lblDes12.Size = New System.Drawing.Size(244, 29)
        Me.lblDes12.TabIndex = 13
        Me.lblDes12.Text = "Decription"
        '
        'lblTm12
        '
        Me.lblTm12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm12.Location = New System.Drawing.Point(184, 0)
        Me.lblTm12.Name = "lblTm12"
        Me.lblTm12.Size = New System.Drawing.Size(192, 29)
        Me.lblTm12.TabIndex = 12
        Me.lblTm12.Text = " Time"
        '
        'lblLpN12
        '
        Me.lblLpN12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN12.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN12.Name = "lblLpN12"
        Me.lblLpN12.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN12.TabIndex = 11
        Me.lblLpN12.Text = "LoopName"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.Button11)
        Me.Panel15.Controls.Add(Me.lblSt11)
        Me.Panel15.Controls.Add(Me.lblDes11)
        Me.Panel15.Controls.Add(Me.lblTm11)
        Me.Panel15.Controls.Add(Me.lblLpN11)
        Me.Panel15.Location = New System.Drawing.Point(0, 280)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(746, 28)
        Me.Panel15.TabIndex = 10
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(1, 1)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(70, 26)
        Me.Button11.TabIndex = 15
        Me.Button11.Text = "Button11"
        '
        'lblSt11
        '
        Me.lblSt11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt11.Location = New System.Drawing.Point(620, 0)
        Me.lblSt11.Name = "lblSt11"
        Me.lblSt11.Size = New System.Drawing.Size(128, 29)
        Me.lblSt11.TabIndex = 14
        Me.lblSt11.Text = "Status"
        '
        'lblDes11
        '
        Me.lblDes11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes11.Location = New System.Drawing.Point(376, 0)
        Me.lblDes11.Name = "lblDes11"
        Me.lblDes11.Size = New System.Drawing.Size(244, 29)
        Me.lblDes11.TabIndex = 13
        Me.lblDes11.Text = "Decription"
        '
        'lblTm11
        '
        Me.lblTm11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm11.Location = New System.Drawing.Point(184, 0)
        Me.lblTm11.Name = "lblTm11"
        Me.lblTm11.Size = New System.Drawing.Size(192, 29)
        Me.lblTm11.TabIndex = 12
        Me.lblTm11.Text = " Time"
        '
        'lblLpN11
        '
        Me.lblLpN11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN11.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN11.Name = "lblLpN11"
        Me.lblLpN11.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN11.TabIndex = 11
        Me.lblLpN11.Text = "LoopName"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Button10)
        Me.Panel14.Controls.Add(Me.lblSt10)
        Me.Panel14.Controls.Add(Me.lblDes10)
        Me.Panel14.Controls.Add(Me.lblTm10)
        Me.Panel14.Controls.Add(Me.lblLpN10)
        Me.Panel14.Location = New System.Drawing.Point(0, 252)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(746, 28)
        Me.Panel14.TabIndex = 9
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(1, 1)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(70, 26)
        Me.Button10.TabIndex = 15
        Me.Button10.Text = "Button10"
        '
        'lblSt10
        '
        Me.lblSt10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt10.Location = New System.Drawing.Point(620, 0)
        Me.lblSt10.Name = "lblSt10"
        Me.lblSt10.Size = New System.Drawing.Size(128, 29)
        Me.lblSt10.TabIndex = 14
        Me.lblSt10.Text = "Status"
        '
        'lblDes10
        '
        Me.lblDes10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes10.Location = New System.Drawing.Point(376, 0)
        Me.lblDes10.Name = "lblDes10"
        Me.lblDes10.Size = New System.Drawing.Size(244, 29)
        Me.lblDes10.TabIndex = 13
        Me.lblDes10.Text = "Decription"
        '
        'lblTm10
        '
        Me.lblTm10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm10.Location = New System.Drawing.Point(184, 0)
        Me.lblTm10.Name = "lblTm10"
        Me.lblTm10.Size = New System.Drawing.Size(192, 29)
        Me.lblTm10.TabIndex = 12
        Me.lblTm10.Text = " Time"
        '
        'lblLpN10
        '
        Me.lblLpN10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN10.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN10.Name = "lblLpN10"
        Me.lblLpN10.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN10.TabIndex = 11
        Me.lblLpN10.Text = "LoopName"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.Button9)
        Me.Panel13.Controls.Add(Me.lblSt9)
        Me.Panel13.Controls.Add(Me.lblDes9)
        Me.Panel13.Controls.Add(Me.lblTm9)
        Me.Panel13.Controls.Add(Me.lblLpN9)
        Me.Panel13.Location = New System.Drawing.Point(0, 224)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(746, 28)
        Me.Panel13.TabIndex = 8
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(1, 1)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(70, 26)
        Me.Button9.TabIndex = 15
        Me.Button9.Text = "Button9"
        '
        'lblSt9
        '
        Me.lblSt9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt9.Location = New System.Drawing.Point(620, 0)
        Me.lblSt9.Name = "lblSt9"
        Me.lblSt9.Size = New System.Drawing.Size(128, 29)
        Me.lblSt9.TabIndex = 14
        Me.lblSt9.Text = "Status"
        '
        'lblDes9
        '
        Me.lblDes9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes9.Location = New System.Drawing.Point(376, 0)
        Me.lblDes9.Name = "lblDes9"
        Me.lblDes9.Size = New System.Drawing.Size(244, 29)
        Me.lblDes9.TabIndex = 13
        Me.lblDes9.Text = "Decription"
        '
        'lblTm9
        '
        Me.lblTm9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm9.Location = New System.Drawing.Point(184, 0)
        Me.lblTm9.Name = "lblTm9"
        Me.lblTm9.Size = New System.Drawing.Size(192, 29)
        Me.lblTm9.TabIndex = 12
        Me.lblTm9.Text = " Time"
        '
        'lblLpN9
        '
        Me.lblLpN9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN9.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN9.Name = "lblLpN9"
        Me.lblLpN9.Size = New System.Drawing.Size(116, 29)
        Me.lblLpN9.TabIndex = 11
        Me.lblLpN9.Text = "LoopName"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.Button8)
        Me.Panel12.Controls.Add(Me.lblSt8)
        Me.Panel12.Controls.Add(Me.lblDes8)
        Me.Panel12.Controls.Add(Me.lblTm8)
        Me.Panel12.Controls.Add(Me.lblLpN8)
        Me.Panel12.Location = New System.Drawing.Point(0, 196)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(746, 28)
        Me.Panel12.TabIndex = 7
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(1, 1)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(70, 26)
        Me.Button8.TabIndex = 15
        Me.Button8.Text = "Button8"
        '
        'lblSt8
        '
        Me.lblSt8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt8.Location = New System.Drawing.Point(620, 0)
        Me.lblSt8.Name = "lblSt8"
        Me.lblSt8.Size = New System.Drawing.Size(128, 29)
        Me.lblSt8.TabIndex = 14
        Me.lblSt8.Text = "Status"
        '
        'lblDes8
        '
        Me.lblDes8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes8.Location = New System.Drawing.Point(376, 0)
        Me.lblDes8.Name = "lblDes8"
        Me.lblDes8.Size = New System.Drawing.Size(244, 29)
        Me.lblDes8.TabIndex = 13
        Me.lblDes8.Text = "Decription"
        '
        'lblTm8
        '
        Me.lblTm8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm8.Location = New System.Drawing.Point(184, 0)
        Me.lblTm8.Name = "lblTm8"
        Me.lblTm8.Size = New System.Drawing.Size(192, 29)
        Me.lblTm8.TabIndex = 12
        Me.lblTm8.Text = " Time"
        '
        'lblLpN8
        '
        Me.lblLpN8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN8.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN8.Name = "lblLpN8"
        Me.lblLpN8.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN8.TabIndex = 11
        Me.lblLpN8.Text = "LoopName"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.Button7)
        Me.Panel11.Controls.Add(Me.lblSt7)
        Me.Panel11.Controls.Add(Me.lblDes7)
        Me.Panel11.Controls.Add(Me.lblTm7)
        Me.Panel11.Controls.Add(Me.lblLpN7)
        Me.Panel11.Location = New System.Drawing.Point(0, 168)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(746, 28)
        Me.Panel11.TabIndex = 6
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(1, 1)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(70, 26)
        Me.Button7.TabIndex = 15
        Me.Button7.Text = "Button7"
        '
        'lblSt7
        '
        Me.lblSt7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt7.Location = New System.Drawing.Point(620, 0)
        Me.lblSt7.Name = "lblSt7"
        Me.lblSt7.Size = New System.Drawing.Size(128, 29)
        Me.lblSt7.TabIndex = 14
        Me.lblSt7.Text = "Status"
        '
        'lblDes7
        '
        Me.lblDes7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes7.Location = New System.Drawing.Point(376, 0)
        Me.lblDes7.Name = "lblDes7"
        Me.lblDes7.Size = New System.Drawing.Size(244, 29)
        Me.lblDes7.TabIndex = 13
        Me.lblDes7.Text = "Decription"
        '
        'lblTm7
        '
        Me.lblTm7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm7.Location = New System.Drawing.Point(184, 0)
        Me.lblTm7.Name = "lblTm7"
        Me.lblTm7.Size = New System.Drawing.Size(192, 29)
        Me.lblTm7.TabIndex = 12
        Me.lblTm7.Text = " Time"
        '
        'lblLpN7
        '
        Me.lblLpN7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN7.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN7.Name = "lblLpN7"
        Me.lblLpN7.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN7.TabIndex = 11
        Me.lblLpN7.Text = "LoopName"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Button6)
        Me.Panel10.Controls.Add(Me.lblSt6)
        Me.Panel10.Controls.Add(Me.lblDes6)
        Me.Panel10.Controls.Add(Me.lblTm6)
        Me.Panel10.Controls.Add(Me.lblLpN6)
        Me.Panel10.Location = New System.Drawing.Point(0, 140)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(746, 28)
        Me.Panel10.TabIndex = 5
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(1, 1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(70, 26)
        Me.Button6.TabIndex = 15
        Me.Button6.Text = "Button6"
        '
        'lblSt6
        '
        Me.lblSt6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt6.Location = New System.Drawing.Point(620, 0)
        Me.lblSt6.Name = "lblSt6"
        Me.lblSt6.Size = New System.Drawing.Size(128, 29)
        Me.lblSt6.TabIndex = 14
        Me.lblSt6.Text = "Status"
        '
        'lblDes6
        '
        Me.lblDes6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes6.Location = New System.Drawing.Point(376, 0)
        Me.lblDes6.Name = "lblDes6"
        Me.lblDes6.Size = New System.Drawing.Size(244, 29)
        Me.lblDes6.TabIndex = 13
        Me.lblDes6.Text = "Decription"
        '
        'lblTm6
        '
        Me.lblTm6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm6.Location = New System.Drawing.Point(184, 0)
        Me.lblTm6.Name = "lblTm6"
        Me.lblTm6.Size = New System.Drawing.Size(192, 29)
        Me.lblTm6.TabIndex = 12
        Me.lblTm6.Text = " Time"
        '
        'lblLpN6
        '
        Me.lblLpN6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN6.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN6.Name = "lblLpN6"
        Me.lblLpN6.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN6.TabIndex = 11
        Me.lblLpN6.Text = "LoopName"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.Button5)
        Me.Panel9.Controls.Add(Me.lblSt5)
        Me.Panel9.Controls.Add(Me.lblDes5)
        Me.Panel9.Controls.Add(Me.lblTm5)
        Me.Panel9.Controls.Add(Me.lblLpN5)
        Me.Panel9.Location = New System.Drawing.Point(0, 112)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(746, 28)
        Me.Panel9.TabIndex = 4
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(1, 1)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(70, 26)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = "Button5"
        '
        'lblSt5
        '
        Me.lblSt5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt5.Location = New System.Drawing.Point(620, 0)
        Me.lblSt5.Name = "lblSt5"
        Me.lblSt5.Size = New System.Drawing.Size(128, 29)
        Me.lblSt5.TabIndex = 14
        Me.lblSt5.Text = "Status"
        '
        'lblDes5
        '
        Me.lblDes5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes5.Location = New System.Drawing.Point(376, 0)
        Me.lblDes5.Name = "lblDes5"
        Me.lblDes5.Size = New System.Drawing.Size(244, 29)
        Me.lblDes5.TabIndex = 13
        Me.lblDes5.Text = "Decription"
        '
        'lblTm5
        '
        Me.lblTm5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm5.Location = New System.Drawing.Point(184, 0)
        Me.lblTm5.Name = "lblTm5"
        Me.lblTm5.Size = New System.Drawing.Size(192, 29)
        Me.lblTm5.TabIndex = 12
        Me.lblTm5.Text = " Time"
        '
        'lblLpN5
        '
        Me.lblLpN5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN5.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN5.Name = "lblLpN5"
        Me.lblLpN5.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN5.TabIndex = 11
        Me.lblLpN5.Text = "LoopName"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Button4)
        Me.Panel8.Controls.Add(Me.lblSt4)
        Me.Panel8.Controls.Add(Me.lblDes4)
        Me.Panel8.Controls.Add(Me.lblTm4)
        Me.Panel8.Controls.Add(Me.lblLpN4)
        Me.Panel8.Location = New System.Drawing.Point(0, 84)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(746, 28)
        Me.Panel8.TabIndex = 3
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(1, 1)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(70, 26)
        Me.Button4.TabIndex = 15
        Me.Button4.Text = "Button4"
        '
        'lblSt4
        '
        Me.lblSt4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt4.Location = New System.Drawing.Point(620, 0)
        Me.lblSt4.Name = "lblSt4"
        Me.lblSt4.Size = New System.Drawing.Size(128, 29)
        Me.lblSt4.TabIndex = 14
        Me.lblSt4.Text = "Status"
        '
        'lblDes4
        '
        Me.lblDes4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes4.Location = New System.Drawing.Point(376, 0)
        Me.lblDes4.Name = "lblDes4"
        Me.lblDes4.Size = New System.Drawing.Size(244, 29)
        Me.lblDes4.TabIndex = 13
        Me.lblDes4.Text = "Decription"
        '
        'lblTm4
        '
        Me.lblTm4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm4.Location = New System.Drawing.Point(184, 0)
        Me.lblTm4.Name = "lblTm4"
        Me.lblTm4.Size = New System.Drawing.Size(192, 29)
        Me.lblTm4.TabIndex = 12
        Me.lblTm4.Text = " Time"
        '
        'lblLpN4
        '
        Me.lblLpN4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN4.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN4.Name = "lblLpN4"
        Me.lblLpN4.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN4.TabIndex = 11
        Me.lblLpN4.Text = "LoopName"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Button3)
        Me.Panel7.Controls.Add(Me.lblSt3)
        Me.Panel7.Controls.Add(Me.lblDes3)
        Me.Panel7.Controls.Add(Me.lblTm3)
        Me.Panel7.Controls.Add(Me.lblLpN3)
        Me.Panel7.Location = New System.Drawing.Point(0, 56)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(746, 28)
        Me.Panel7.TabIndex = 2
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(1, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(70, 26)
        Me.Button3.TabIndex = 15
        Me.Button3.Text = "Button3"
        '
        'lblSt3
        '
        Me.lblSt3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt3.Location = New System.Drawing.Point(620, 0)
        Me.lblSt3.Name = "lblSt3"
        Me.lblSt3.Size = New System.Drawing.Size(128, 29)
        Me.lblSt3.TabIndex = 14
        Me.lblSt3.Text = "Status"
        '
        'lblDes3
        '
        Me.lblDes3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes3.Location = New System.Drawing.Point(376, 0)
        Me.lblDes3.Name = "lblDes3"
        Me.lblDes3.Size = New System.Drawing.Size(244, 29)
        Me.lblDes3.TabIndex = 13
        Me.lblDes3.Text = "Decription"
        '
        'lblTm3
        '
        Me.lblTm3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm3.Location = New System.Drawing.Point(184, 0)
        Me.lblTm3.Name = "lblTm3"
        Me.lblTm3.Size = New System.Drawing.Size(192, 29)
        Me.lblTm3.TabIndex = 12
        Me.lblTm3.Text = " Time"
        '
        'lblLpN3
        '
        Me.lblLpN3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN3.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN3.Name = "lblLpN3"
        Me.lblLpN3.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN3.TabIndex = 11
        Me.lblLpN3.Text = "LoopName"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Button2)
        Me.Panel6.Controls.Add(Me.lblSt2)
        Me.Panel6.Controls.Add(Me.lblDes2)
        Me.Panel6.Controls.Add(Me.lblTm2)
        Me.Panel6.Controls.Add(Me.lblLpN2)
        Me.Panel6.Location = New System.Drawing.Point(0, 28)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(746, 28)
        Me.Panel6.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1, 1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(70, 26)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Button2"
        '
        'lblSt2
        '
        Me.lblSt2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt2.Location = New System.Drawing.Point(620, 0)
        Me.lblSt2.Name = "lblSt2"
        Me.lblSt2.Size = New System.Drawing.Size(128, 29)
        Me.lblSt2.TabIndex = 14
        Me.lblSt2.Text = "Status"
        '
        'lblDes2
        '
        Me.lblDes2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes2.Location = New System.Drawing.Point(376, 0)
        Me.lblDes2.Name = "lblDes2"
        Me.lblDes2.Size = New System.Drawing.Size(244, 29)
        Me.lblDes2.TabIndex = 13
        Me.lblDes2.Text = "Decription"
        '
        'lblTm2
        '
        Me.lblTm2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm2.Location = New System.Drawing.Point(184, 0)
        Me.lblTm2.Name = "lblTm2"
        Me.lblTm2.Size = New System.Drawing.Size(192, 29)
        Me.lblTm2.TabIndex = 12
        Me.lblTm2.Text = " Time"
        '
        'lblLpN2
        '
        Me.lblLpN2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN2.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN2.Name = "lblLpN2"
        Me.lblLpN2.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN2.TabIndex = 11
        Me.lblLpN2.Text = "LoopName"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Button1)
        Me.Panel5.Controls.Add(Me.lblSt1)
        Me.Panel5.Controls.Add(Me.lblDes1)
        Me.Panel5.Controls.Add(Me.lblTm1)
        Me.Panel5.Controls.Add(Me.lblLpN1)
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(746, 28)
        Me.Panel5.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(70, 26)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Button1"
        '
        'lblSt1
        '
        Me.lblSt1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSt1.Location = New System.Drawing.Point(620, 0)
        Me.lblSt1.Name = "lblSt1"
        Me.lblSt1.Size = New System.Drawing.Size(128, 29)
        Me.lblSt1.TabIndex = 9
        Me.lblSt1.Text = "Status"
        '
        'lblDes1
        '
        Me.lblDes1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDes1.Location = New System.Drawing.Point(376, 0)
        Me.lblDes1.Name = "lblDes1"
        Me.lblDes1.Size = New System.Drawing.Size(248, 29)
        Me.lblDes1.TabIndex = 8
        Me.lblDes1.Text = "Decription"
        '
        'lblTm1
        '
        Me.lblTm1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTm1.Location = New System.Drawing.Point(184, 0)
        Me.lblTm1.Name = "lblTm1"
        Me.lblTm1.Size = New System.Drawing.Size(192, 29)
        Me.lblTm1.TabIndex = 7
        Me.lblTm1.Text = " Time"
        '
        'lblLpN1
        '
        Me.lblLpN1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpN1.Location = New System.Drawing.Point(72, 0)
        Me.lblLpN1.Name = "lblLpN1"
        Me.lblLpN1.Size = New System.Drawing.Size(112, 29)
        Me.lblLpN1.TabIndex = 6
        Me.lblLpN1.Text = "LoopName"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblStat)
        Me.Panel2.Controls.Add(Me.lblDesc)
        Me.Panel2.Controls.Add(Me.lblTime)
        Me.Panel2.Controls.Add(Me.lblLpName)
        Me.Panel2.Controls.Add(Me.lblIndex)
        Me.Panel2.Location = New System.Drawing.Point(0, 22)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(748, 24)
        Me.Panel2.TabIndex = 6
        '
        'lblStat
        '
        Me.lblStat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStat.Location = New System.Drawing.Point(620, 0)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(128, 22)
        Me.lblStat.TabIndex = 4
        Me.lblStat.Text = "Status"
        '
        'lblDesc
        '
        Me.lblDesc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDesc.Location = New System.Drawing.Point(376, 0)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(248, 22)
        Me.lblDesc.TabIndex = 3
        Me.lblDesc.Text = "Decription"
        '
        'lblTime
        '
        Me.lblTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTime.Location = New System.Drawing.Point(184, 0)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(192, 22)
        Me.lblTime.TabIndex = 2
        Me.lblTime.Text = " Time"
        '
        'lblLpName
        '
        Me.lblLpName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpName.Location = New System.Drawing.Point(72, 0)
        Me.lblLpName.Name = "lblLpName"
        Me.lblLpName.Size = New System.Drawing.Size(112, 22)
        Me.lblLpName.TabIndex = 1
        Me.lblLpName.Text = "LoopName"
        '
        'lblIndex
        '
        Me.lblIndex.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIndex.Location = New System.Drawing.Point(0, 0)
        Me.lblIndex.Name = "lblIndex"
        Me.lblIndex.Size = New System.Drawing.Size(72, 22)
        Me.lblIndex.TabIndex = 0
        Me.lblIndex.Text = "Index"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.lblLoop)
        Me.Panel4.Controls.Add(Me.lblTitle)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(748, 20)
        Me.Panel4.TabIndex = 10
        '
        'lblLoop
        '
        Me.lblLoop.Location = New System.Drawing.Point(-248, 8)
        Me.lblLoop.Name = "lblLoop"
        Me.lblLoop.Size = New System.Drawing.Size(304, 16)
        Me.lblLoop.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(240, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(288, 20)
        Me.lblTitle.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 10000
        '
        'frmAlarmCurrent
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 438)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.cmdDown)
        Me.Controls.Add(Me.cmdUp)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlarmCurrent"
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
