Option Strict Off
Option Explicit On
Partial Public Class FrmAlarmMain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmAlarmMain))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.lblDevEn10 = New System.Windows.Forms.Label()
        Me.lblDevH10 = New System.Windows.Forms.Label()
        Me.lblDevL10 = New System.Windows.Forms.Label()
        Me.lblAbsEn10 = New System.Windows.Forms.Label()
        Me.lblAbsH10 = New System.Windows.Forms.Label()
        Me.lblAbsL10 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.lblDevEn9 = New System.Windows.Forms.Label()
        Me.lblDevH9 = New System.Windows.Forms.Label()
        Me.lblDevL9 = New System.Windows.Forms.Label()
        Me.lblAbsEn9 = New System.Windows.Forms.Label()
        Me.lblAbsH9 = New System.Windows.Forms.Label()
        Me.lblAbsL9 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.lblDevEn8 = New System.Windows.Forms.Label()
        Me.lblDevH8 = New System.Windows.Forms.Label()
        Me.lblDevL8 = New System.Windows.Forms.Label()
        Me.lblAbsEn8 = New System.Windows.Forms.Label()
        Me.lblAbsH8 = New System.Windows.Forms.Label()
        Me.lblAbsL8 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lblDevEn7 = New System.Windows.Forms.Label()
        Me.lblDevH7 = New System.Windows.Forms.Label()
        Me.lblDevL7 = New System.Windows.Forms.Label()
        Me.lblAbsEn7 = New System.Windows.Forms.Label()
        Me.lblAbsH7 = New System.Windows.Forms.Label()
        Me.lblAbsL7 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lblDEvEn6 = New System.Windows.Forms.Label()
        Me.lblDevH6 = New System.Windows.Forms.Label()
        Me.lblDevL6 = New System.Windows.Forms.Label()
        Me.lblAbsEn6 = New System.Windows.Forms.Label()
        Me.lblAbsH6 = New System.Windows.Forms.Label()
        Me.lblAbsL6 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.lblDevEn5 = New System.Windows.Forms.Label()
        Me.lblDevH5 = New System.Windows.Forms.Label()
        Me.lblDevL5 = New System.Windows.Forms.Label()
        Me.lblAbsEn5 = New System.Windows.Forms.Label()
        Me.lblAbsH5 = New System.Windows.Forms.Label()
        Me.lblAbsL5 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblDevEn4 = New System.Windows.Forms.Label()
        Me.lblDevH4 = New System.Windows.Forms.Label()
        Me.lblDevL4 = New System.Windows.Forms.Label()
        Me.lblAbsEn4 = New System.Windows.Forms.Label()
        Me.lblAbsH4 = New System.Windows.Forms.Label()
        Me.lblAbsL4 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lblDevEn3 = New System.Windows.Forms.Label()
        Me.lblDevH3 = New System.Windows.Forms.Label()
        Me.lblDevL3 = New System.Windows.Forms.Label()
        Me.lblAbsEn3 = New System.Windows.Forms.Label()
        Me.lblAbsH3 = New System.Windows.Forms.Label()
        Me.lblAbsL3 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblDevEn2 = New System.Windows.Forms.Label()
        Me.lblDevH2 = New System.Windows.Forms.Label()
        Me.lblDevL2 = New System.Windows.Forms.Label()
        Me.lblAbsEn2 = New System.Windows.Forms.Label()
        Me.lblAbsH2 = New System.Windows.Forms.Label()
        Me.lblAbsL2 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblDevEn1 = New System.Windows.Forms.Label()
        Me.lblDevH1 = New System.Windows.Forms.Label()
        Me.lblDevL1 = New System.Windows.Forms.Label()
        Me.lblAbsEn1 = New System.Windows.Forms.Label()
        Me.lblAbsH1 = New System.Windows.Forms.Label()
        Me.lblAbsL1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblDEvEn = New System.Windows.Forms.Label()
        Me.lblDevH = New System.Windows.Forms.Label()
        Me.lblDevL = New System.Windows.Forms.Label()
        Me.lblAbsEn = New System.Windows.Forms.Label()
        Me.lblAbsH = New System.Windows.Forms.Label()
        Me.lblAbsL = New System.Windows.Forms.Label()
        Me.lblLpName = New System.Windows.Forms.Label()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdAckAll = New System.Windows.Forms.Button()
        Me.cmdHAlarm = New System.Windows.Forms.Button()
        Me.cmdCAlarm = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdPageUp = New System.Windows.Forms.Button()
        Me.cmdPageDn = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Panel13)
        Me.Panel1.Controls.Add(Me.Panel12)
        Me.Panel1.Controls.Add(Me.Panel11)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Location = New System.Drawing.Point(0, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(752, 362)
        Me.Panel1.TabIndex = 0
        Me.Panel1.Visible = False
        '
        'Panel13
        '
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Controls.Add(Me.lblDevEn10)
        Me.Panel13.Controls.Add(Me.lblDevH10)
        Me.Panel13.Controls.Add(Me.lblDevL10)
        Me.Panel13.Controls.Add(Me.lblAbsEn10)
        Me.Panel13.Controls.Add(Me.lblAbsH10)
        Me.Panel13.Controls.Add(Me.lblAbsL10)
        Me.Panel13.Controls.Add(Me.Button10)
        Me.Panel13.Location = New System.Drawing.Point(0, 324)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(750, 36)
        Me.Panel13.TabIndex = 9
        '
        'lblDevEn10
        '
        Me.lblDevEn10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn10.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn10.Name = "lblDevEn10"
        Me.lblDevEn10.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn10.TabIndex = 164
        Me.lblDevEn10.Text = "Dev Enable"
        '
        'lblDevH10
        '
        Me.lblDevH10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH10.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH10.Name = "lblDevH10"
        Me.lblDevH10.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH10.TabIndex = 163
        Me.lblDevH10.Text = "Dev High"
        '
        'lblDevL10
        '
        Me.lblDevL10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL10.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL10.Name = "lblDevL10"
        Me.lblDevL10.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL10.TabIndex = 162
        Me.lblDevL10.Text = "Dev Low"
        '
        'lblAbsEn10
        '
        Me.lblAbsEn10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn10.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn10.Name = "lblAbsEn10"
        Me.lblAbsEn10.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn10.TabIndex = 161
        Me.lblAbsEn10.Text = "Abs Enable"
        '
        'lblAbsH10
        '
        Me.lblAbsH10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH10.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH10.Name = "lblAbsH10"
        Me.lblAbsH10.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH10.TabIndex = 160
        Me.lblAbsH10.Text = "Abs High"
        '
        'lblAbsL10
        '
        Me.lblAbsL10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL10.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL10.Name = "lblAbsL10"
        Me.lblAbsL10.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL10.TabIndex = 159
        Me.lblAbsL10.Text = "Abs Low"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(0, 1)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(112, 32)
        Me.Button10.TabIndex = 1
        Me.Button10.Text = "Button10"
        '
        'Panel12
        '
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.lblDevEn9)
        Me.Panel12.Controls.Add(Me.lblDevH9)
        Me.Panel12.Controls.Add(Me.lblDevL9)
        Me.Panel12.Controls.Add(Me.lblAbsEn9)
        Me.Panel12.Controls.Add(Me.lblAbsH9)
        Me.Panel12.Controls.Add(Me.lblAbsL9)
        Me.Panel12.Controls.Add(Me.Button9)
        Me.Panel12.Location = New System.Drawing.Point(0, 288)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(750, 36)
        Me.Panel12.TabIndex = 8
        '
        'lblDevEn9
        '
        Me.lblDevEn9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn9.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn9.Name = "lblDevEn9"
        Me.lblDevEn9.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn9.TabIndex = 164
        Me.lblDevEn9.Text = "Dev Enable"
        '
        'lblDevH9
        '
        Me.lblDevH9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH9.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH9.Name = "lblDevH9"
        Me.lblDevH9.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH9.TabIndex = 163
        Me.lblDevH9.Text = "Dev High"
        '
        'lblDevL9
        '
        Me.lblDevL9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL9.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL9.Name = "lblDevL9"
        Me.lblDevL9.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL9.TabIndex = 162
        Me.lblDevL9.Text = "Dev Low"
        '
        'lblAbsEn9
        '
        Me.lblAbsEn9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn9.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn9.Name = "lblAbsEn9"
        Me.lblAbsEn9.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn9.TabIndex = 161
        Me.lblAbsEn9.Text = "Abs Enable"
        '
        'lblAbsH9
        '
        Me.lblAbsH9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH9.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH9.Name = "lblAbsH9"
        Me.lblAbsH9.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH9.TabIndex = 160
        Me.lblAbsH9.Text = "Abs High"
        '
        'lblAbsL9
        '
        Me.lblAbsL9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL9.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL9.Name = "lblAbsL9"
        Me.lblAbsL9.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL9.TabIndex = 159
        Me.lblAbsL9.Text = "Abs Low"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(0, 1)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(112, 32)
        Me.Button9.TabIndex = 1
        Me.Button9.Text = "Button9"
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.lblDevEn8)
        Me.Panel11.Controls.Add(Me.lblDevH8)
        Me.Panel11.Controls.Add(Me.lblDevL8)
        Me.Panel11.Controls.Add(Me.lblAbsEn8)
        Me.Panel11.Controls.Add(Me.lblAbsH8)
        Me.Panel11.Controls.Add(Me.lblAbsL8)
        Me.Panel11.Controls.Add(Me.Button8)
        Me.Panel11.Location = New System.Drawing.Point(0, 252)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(750, 36)
        Me.Panel11.TabIndex = 7
        '
        'lblDevEn8
        '
        Me.lblDevEn8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn8.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn8.Name = "lblDevEn8"
        Me.lblDevEn8.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn8.TabIndex = 164
        Me.lblDevEn8.Text = "Dev Enable"
        '
        'lblDevH8
        '
        Me.lblDevH8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH8.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH8.Name = "lblDevH8"
        Me.lblDevH8.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH8.TabIndex = 163
        Me.lblDevH8.Text = "Dev High"
        '
        'lblDevL8
        '
        Me.lblDevL8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL8.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL8.Name = "lblDevL8"
        Me.lblDevL8.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL8.TabIndex = 162
        Me.lblDevL8.Text = "Dev Low"
        '
        'lblAbsEn8
        '
        Me.lblAbsEn8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn8.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn8.Name = "lblAbsEn8"
        Me.lblAbsEn8.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn8.TabIndex = 161
        Me.lblAbsEn8.Text = "Abs Enable"
        '
        'lblAbsH8
        '
        Me.lblAbsH8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH8.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH8.Name = "lblAbsH8"
        Me.lblAbsH8.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH8.TabIndex = 160
        Me.lblAbsH8.Text = "Abs High"
        '
        'lblAbsL8
        '
        Me.lblAbsL8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL8.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL8.Name = "lblAbsL8"
        Me.lblAbsL8.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL8.TabIndex = 159
        Me.lblAbsL8.Text = "Abs Low"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(0, 1)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(112, 32)
        Me.Button8.TabIndex = 1
        Me.Button8.Text = "Button8"
        '
        'Panel10
        '
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.lblDevEn7)
        Me.Panel10.Controls.Add(Me.lblDevH7)
        Me.Panel10.Controls.Add(Me.lblDevL7)
        Me.Panel10.Controls.Add(Me.lblAbsEn7)
        Me.Panel10.Controls.Add(Me.lblAbsH7)
        Me.Panel10.Controls.Add(Me.lblAbsL7)
        Me.Panel10.Controls.Add(Me.Button7)
        Me.Panel10.Location = New System.Drawing.Point(0, 216)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(750, 36)
        Me.Panel10.TabIndex = 6
        '
        'lblDevEn7
        '
        Me.lblDevEn7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn7.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn7.Name = "lblDevEn7"
        Me.lblDevEn7.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn7.TabIndex = 164
        Me.lblDevEn7.Text = "Dev Enable"
        '
        'lblDevH7
        '
        Me.lblDevH7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH7.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH7.Name = "lblDevH7"
        Me.lblDevH7.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH7.TabIndex = 163
        Me.lblDevH7.Text = "Dev High"
        '
        'lblDevL7
        '
        Me.lblDevL7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL7.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL7.Name = "lblDevL7"
        Me.lblDevL7.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL7.TabIndex = 162
        Me.lblDevL7.Text = "Dev Low"
        '
        'lblAbsEn7
        '
        Me.lblAbsEn7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn7.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn7.Name = "lblAbsEn7"
        Me.lblAbsEn7.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn7.TabIndex = 161
        Me.lblAbsEn7.Text = "Abs Enable"
        '
        'lblAbsH7
        '
        Me.lblAbsH7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH7.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH7.Name = "lblAbsH7"
        Me.lblAbsH7.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH7.TabIndex = 160
        Me.lblAbsH7.Text = "Abs High"
        '
        'lblAbsL7
        '
        Me.lblAbsL7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL7.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL7.Name = "lblAbsL7"
        Me.lblAbsL7.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL7.TabIndex = 159
        Me.lblAbsL7.Text = "Abs Low"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(0, 0)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(112, 32)
        Me.Button7.TabIndex = 1
        Me.Button7.Text = "Button7"
        '
        'Panel9
        '
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.lblDEvEn6)
        Me.Panel9.Controls.Add(Me.lblDevH6)
        Me.Panel9.Controls.Add(Me.lblDevL6)
        Me.Panel9.Controls.Add(Me.lblAbsEn6)
        Me.Panel9.Controls.Add(Me.lblAbsH6)
        Me.Panel9.Controls.Add(Me.lblAbsL6)
        Me.Panel9.Controls.Add(Me.Button6)
        Me.Panel9.Location = New System.Drawing.Point(0, 180)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(750, 36)
        Me.Panel9.TabIndex = 5
        '
        'lblDEvEn6
        '
        Me.lblDEvEn6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDEvEn6.Location = New System.Drawing.Point(600, 0)
        Me.lblDEvEn6.Name = "lblDEvEn6"
        Me.lblDEvEn6.Size = New System.Drawing.Size(152, 36)
        Me.lblDEvEn6.TabIndex = 164
        Me.lblDEvEn6.Text = "Dev Enable"
        '
        'lblDevH6
        '
        Me.lblDevH6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH6.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH6.Name = "lblDevH6"
        Me.lblDevH6.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH6.TabIndex = 163
        Me.lblDevH6.Text = "Dev High"
        '
        'lblDevL6
        '
        Me.lblDevL6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL6.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL6.Name = "lblDevL6"
        Me.lblDevL6.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL6.TabIndex = 162
        Me.lblDevL6.Text = "Dev Low"
        '
        'lblAbsEn6
        '
        Me.lblAbsEn6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn6.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn6.Name = "lblAbsEn6"
        Me.lblAbsEn6.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn6.TabIndex = 161
        Me.lblAbsEn6.Text = "Abs Enable"
        '
        'lblAbsH6
        '
        Me.lblAbsH6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH6.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH6.Name = "lblAbsH6"
        Me.lblAbsH6.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH6.TabIndex = 160
        Me.lblAbsH6.Text = "Abs High"
        '
        'lblAbsL6
        '
        Me.lblAbsL6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL6.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL6.Name = "lblAbsL6"
        Me.lblAbsL6.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL6.TabIndex = 159
        Me.lblAbsL6.Text = "Abs Low"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(0, 1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(112, 32)
        Me.Button6.TabIndex = 1
        Me.Button6.Text = "Button6"
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.lblDevEn5)
        Me.Panel8.Controls.Add(Me.lblDevH5)
        Me.Panel8.Controls.Add(Me.lblDevL5)
        Me.Panel8.Controls.Add(Me.lblAbsEn5)
        Me.Panel8.Controls.Add(Me.lblAbsH5)
        Me.Panel8.Controls.Add(Me.lblAbsL5)
        Me.Panel8.Controls.Add(Me.Button5)
        Me.Panel8.Location = New System.Drawing.Point(0, 144)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(750, 36)
        Me.Panel8.TabIndex = 4
        '
        'lblDevEn5
        '
        Me.lblDevEn5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn5.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn5.Name = "lblDevEn5"
        Me.lblDevEn5.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn5.TabIndex = 164
        Me.lblDevEn5.Text = "Dev Enable"
        '
        'lblDevH5
        '
        Me.lblDevH5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH5.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH5.Name = "lblDevH5"
        Me.lblDevH5.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH5.TabIndex = 163
        Me.lblDevH5.Text = "Dev High"
        '
        'lblDevL5
        '
        Me.lblDevL5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL5.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL5.Name = "lblDevL5"
        Me.lblDevL5.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL5.TabIndex = 162
        Me.lblDevL5.Text = "Dev Low"
        '
        'lblAbsEn5
        '
        Me.lblAbsEn5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn5.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn5.Name = "lblAbsEn5"
        Me.lblAbsEn5.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn5.TabIndex = 161
        Me.lblAbsEn5.Text = "Abs Enable"
        '
        'lblAbsH5
        '
        Me.lblAbsH5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH5.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH5.Name = "lblAbsH5"
        Me.lblAbsH5.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH5.TabIndex = 160
        Me.lblAbsH5.Text = "Abs High"
        '
        'lblAbsL5
        '
        Me.lblAbsL5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL5.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL5.Name = "lblAbsL5"
        Me.lblAbsL5.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL5.TabIndex = 159
        Me.lblAbsL5.Text = "Abs Low"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(0, 1)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(112, 32)
        Me.Button5.TabIndex = 1
        Me.Button5.Text = "Button5"
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.lblDevEn4)
        Me.Panel7.Controls.Add(Me.lblDevH4)
        Me.Panel7.Controls.Add(Me.lblDevL4)
        Me.Panel7.Controls.Add(Me.lblAbsEn4)
        Me.Panel7.Controls.Add(Me.lblAbsH4)
        Me.Panel7.Controls.Add(Me.lblAbsL4)
        Me.Panel7.Controls.Add(Me.Button4)
        Me.Panel7.Location = New System.Drawing.Point(0, 108)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(750, 36)
        Me.Panel7.TabIndex = 3
        '
        'lblDevEn4
        '
        Me.lblDevEn4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn4.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn4.Name = "lblDevEn4"
        Me.lblDevEn4.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn4.TabIndex = 164
        Me.lblDevEn4.Text = "Dev Enable"
        '
        'lblDevH4
        '
        Me.lblDevH4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH4.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH4.Name = "lblDevH4"
        Me.lblDevH4.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH4.TabIndex = 163
        Me.lblDevH4.Text = "Dev High"
        '
        'lblDevL4
        '
        Me.lblDevL4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL4.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL4.Name = "lblDevL4"
        Me.lblDevL4.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL4.TabIndex = 162
        Me.lblDevL4.Text = "Dev Low"
        '
        'lblAbsEn4
        '
        Me.lblAbsEn4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn4.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn4.Name = "lblAbsEn4"
        Me.lblAbsEn4.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn4.TabIndex = 161
        Me.lblAbsEn4.Text = "Abs Enable"
        '
        'lblAbsH4
        '
        Me.lblAbsH4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH4.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH4.Name = "lblAbsH4"
        Me.lblAbsH4.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH4.TabIndex = 160
        Me.lblAbsH4.Text = "Abs High"
        '
        'lblAbsL4
        '
        Me.lblAbsL4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL4.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL4.Name = "lblAbsL4"
        Me.lblAbsL4.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL4.TabIndex = 159
        Me.lblAbsL4.Text = "Abs Low"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(0, 1)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 32)
        Me.Button4.TabIndex = 1
        Me.Button4.Text = "Button4"
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.lblDevEn3)
        Me.Panel6.Controls.Add(Me.lblDevH3)
        Me.Panel6.Controls.Add(Me.lblDevL3)
        Me.Panel6.Controls.Add(Me.lblAbsEn3)
        Me.Panel6.Controls.Add(Me.lblAbsH3)
        Me.Panel6.Controls.Add(Me.lblAbsL3)
        Me.Panel6.Controls.Add(Me.Button3)
        Me.Panel6.Location = New System.Drawing.Point(0, 72)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(750, 36)
        Me.Panel6.TabIndex = 2
        '
        'lblDevEn3
        '
        Me.lblDevEn3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn3.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn3.Name = "lblDevEn3"
        Me.lblDevEn3.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn3.TabIndex = 164
        Me.lblDevEn3.Text = "Dev Enable"
        '
        'lblDevH3
        '
        Me.lblDevH3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH3.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH3.Name = "lblDevH3"
        Me.lblDevH3.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH3.TabIndex = 163
        Me.lblDevH3.Text = "Dev High"
        '
        'lblDevL3
        '
        Me.lblDevL3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL3.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL3.Name = "lblDevL3"
        Me.lblDevL3.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL3.TabIndex = 162
        Me.lblDevL3.Text = "Dev Low"
        '
        'lblAbsEn3
        '
        Me.lblAbsEn3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn3.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn3.Name = "lblAbsEn3"
        Me.lblAbsEn3.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn3.TabIndex = 161
        Me.lblAbsEn3.Text = "Abs Enable"
        '
        'lblAbsH3
        '
        Me.lblAbsH3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH3.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH3.Name = "lblAbsH3"
        Me.lblAbsH3.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH3.TabIndex = 160
        Me.lblAbsH3.Text = "Abs High"
        '
        'lblAbsL3
        '
        Me.lblAbsL3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL3.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL3.Name = "lblAbsL3"
        Me.lblAbsL3.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL3.TabIndex = 159
        Me.lblAbsL3.Text = "Abs Low"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(0, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(112, 32)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "Button3"
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.lblDevEn2)
        Me.Panel5.Controls.Add(Me.lblDevH2)
        Me.Panel5.Controls.Add(Me.lblDevL2)
        Me.Panel5.Controls.Add(Me.lblAbsEn2)
        Me.Panel5.Controls.Add(Me.lblAbsH2)
        Me.Panel5.Controls.Add(Me.lblAbsL2)
        Me.Panel5.Controls.Add(Me.Button2)
        Me.Panel5.Location = New System.Drawing.Point(0, 36)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(750, 36)
        Me.Panel5.TabIndex = 1
        '
        'lblDevEn2
        '
        Me.lblDevEn2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn2.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn2.Name = "lblDevEn2"
        Me.lblDevEn2.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn2.TabIndex = 164
        Me.lblDevEn2.Text = "Dev Enable"
        '
        'lblDevH2
        '
        Me.lblDevH2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH2.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH2.Name = "lblDevH2"
        Me.lblDevH2.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH2.TabIndex = 163
        Me.lblDevH2.Text = "Dev High"
        '
        'lblDevL2
        '
        Me.lblDevL2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL2.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL2.Name = "lblDevL2"
        Me.lblDevL2.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL2.TabIndex = 162
        Me.lblDevL2.Text = "Dev Low"
        '
        'lblAbsEn2
        '
        Me.lblAbsEn2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn2.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn2.Name = "lblAbsEn2"
        Me.lblAbsEn2.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn2.TabIndex = 161
        Me.lblAbsEn2.Text = "Abs Enable"
        '
        'lblAbsH2
        '
        Me.lblAbsH2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH2.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH2.Name = "lblAbsH2"
        Me.lblAbsH2.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH2.TabIndex = 160
        Me.lblAbsH2.Text = "Abs High"
        '
        'lblAbsL2
        '
        Me.lblAbsL2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL2.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL2.Name = "lblAbsL2"
        Me.lblAbsL2.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL2.TabIndex = 159
        Me.lblAbsL2.Text = "Abs Low"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(0, 1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 32)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Button2"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblDevEn1)
        Me.Panel4.Controls.Add(Me.lblDevH1)
        Me.Panel4.Controls.Add(Me.lblDevL1)
        Me.Panel4.Controls.Add(Me.lblAbsEn1)
        Me.Panel4.Controls.Add(Me.lblAbsH1)
        Me.Panel4.Controls.Add(Me.lblAbsL1)
        Me.Panel4.Controls.Add(Me.Button1)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(750, 36)
        Me.Panel4.TabIndex = 0
        '
        'lblDevEn1
        '
        Me.lblDevEn1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevEn1.Location = New System.Drawing.Point(600, 0)
        Me.lblDevEn1.Name = "lblDevEn1"
        Me.lblDevEn1.Size = New System.Drawing.Size(152, 36)
        Me.lblDevEn1.TabIndex = 158
        Me.lblDevEn1.Text = "Dev Enable"
        '
        'lblDevH1
        '
        Me.lblDevH1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH1.Location = New System.Drawing.Point(510, 0)
        Me.lblDevH1.Name = "lblDevH1"
        Me.lblDevH1.Size = New System.Drawing.Size(90, 36)
        Me.lblDevH1.TabIndex = 157
        Me.lblDevH1.Text = "Dev High"
        '
        'lblDevL1
        '
        Me.lblDevL1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL1.Location = New System.Drawing.Point(420, 0)
        Me.lblDevL1.Name = "lblDevL1"
        Me.lblDevL1.Size = New System.Drawing.Size(90, 36)
        Me.lblDevL1.TabIndex = 156
        Me.lblDevL1.Text = "Dev Low"
        '
        'lblAbsEn1
        '
        Me.lblAbsEn1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn1.Location = New System.Drawing.Point(288, 0)
        Me.lblAbsEn1.Name = "lblAbsEn1"
        Me.lblAbsEn1.Size = New System.Drawing.Size(132, 36)
        Me.lblAbsEn1.TabIndex = 155
        Me.lblAbsEn1.Text = "Abs Enable"
        '
        'lblAbsH1
        '
        Me.lblAbsH1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH1.Location = New System.Drawing.Point(200, 0)
        Me.lblAbsH1.Name = "lblAbsH1"
        Me.lblAbsH1.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsH1.TabIndex = 154
        Me.lblAbsH1.Text = "Abs High"
        '
        'lblAbsL1
        '
        Me.lblAbsL1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL1.Location = New System.Drawing.Point(112, 0)
        Me.lblAbsL1.Name = "lblAbsL1"
        Me.lblAbsL1.Size = New System.Drawing.Size(88, 36)
        Me.lblAbsL1.TabIndex = 153
        Me.lblAbsL1.Text = "Abs Low"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblDEvEn)
        Me.Panel2.Controls.Add(Me.lblDevH)
        Me.Panel2.Controls.Add(Me.lblDevL)
        Me.Panel2.Controls.Add(Me.lblAbsEn)
        Me.Panel2.Controls.Add(Me.lblAbsH)
        Me.Panel2.Controls.Add(Me.lblAbsL)
        Me.Panel2.Controls.Add(Me.lblLpName)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(752, 24)
        Me.Panel2.TabIndex = 1
        Me.Panel2.Visible = False
        '
        'lblDEvEn
        '
        Me.lblDEvEn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDEvEn.Location = New System.Drawing.Point(602, 0)
        Me.lblDEvEn.Name = "lblDEvEn"
        Me.lblDEvEn.Size = New System.Drawing.Size(152, 22)
        Me.lblDEvEn.TabIndex = 152
        Me.lblDEvEn.Text = "Dev Enable"
        '
        'lblDevH
        '
        Me.lblDevH.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevH.Location = New System.Drawing.Point(512, 0)
        Me.lblDevH.Name = "lblDevH"
        Me.lblDevH.Size = New System.Drawing.Size(90, 22)
        Me.lblDevH.TabIndex = 5
        Me.lblDevH.Text = "Dev High"
        '
        'lblDevL
        '
        Me.lblDevL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDevL.Location = New System.Drawing.Point(422, 0)
        Me.lblDevL.Name = "lblDevL"
        Me.lblDevL.Size = New System.Drawing.Size(90, 22)
        Me.lblDevL.TabIndex = 4
        Me.lblDevL.Text = "Dev Low"
        '
        'lblAbsEn
        '
        Me.lblAbsEn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsEn.Location = New System.Drawing.Point(290, 0)
        Me.lblAbsEn.Name = "lblAbsEn"
        Me.lblAbsEn.Size = New System.Drawing.Size(132, 22)
        Me.lblAbsEn.TabIndex = 3
        Me.lblAbsEn.Text = "Abs Enable"
        '
        'lblAbsH
        '
        Me.lblAbsH.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsH.Location = New System.Drawing.Point(202, 0)
        Me.lblAbsH.Name = "lblAbsH"
        Me.lblAbsH.Size = New System.Drawing.Size(88, 22)
        Me.lblAbsH.TabIndex = 2
        Me.lblAbsH.Text = "Abs High"
        '
        'lblAbsL
        '
        Me.lblAbsL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbsL.Location = New System.Drawing.Point(114, 0)
        Me.lblAbsL.Name = "lblAbsL"
        Me.lblAbsL.Size = New System.Drawing.Size(88, 22)
        Me.lblAbsL.TabIndex = 1
        Me.lblAbsL.Text = "Abs Low"
        '
        'lblLpName
        '
        Me.lblLpName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLpName.Location = New System.Drawing.Point(0, 0)
        Me.lblLpName.Name = "lblLpName"
        Me.lblLpName.Size = New System.Drawing.Size(114, 22)
        Me.lblLpName.TabIndex = 0
        Me.lblLpName.Text = "Loop Name"
        '
        'cmdUp
        '
        Me.cmdUp.BackColor = System.Drawing.Color.Silver
        Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        Me.cmdUp.Location = New System.Drawing.Point(754, 88)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(40, 56)
        Me.cmdUp.TabIndex = 2
        '
        'cmdDown
        '
        Me.cmdDown.BackColor = System.Drawing.Color.Silver
        Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
        Me.cmdDown.Location = New System.Drawing.Point(754, 272)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(40, 56)
        Me.cmdDown.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.cmdAckAll)
        Me.Panel3.Controls.Add(Me.cmdHAlarm)
        Me.Panel3.Controls.Add(Me.cmdCAlarm)
        Me.Panel3.Location = New System.Drawing.Point(0, 392)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 40)
        Me.Panel3.TabIndex = 4
        Me.Panel3.Visible = False
        '
        'cmdAckAll
        '
        Me.cmdAckAll.Location = New System.Drawing.Point(32, 3)
        Me.cmdAckAll.Name = "cmdAckAll"
        Me.cmdAckAll.Size = New System.Drawing.Size(152, 32)
        Me.cmdAckAll.TabIndex = 2
        '
        'cmdHAlarm
        '
        Me.cmdHAlarm.Location = New System.Drawing.Point(576, 3)
        Me.cmdHAlarm.Name = "cmdHAlarm"
        Me.cmdHAlarm.Size = New System.Drawing.Size(152, 32)
        Me.cmdHAlarm.TabIndex = 1
        '
        'cmdCAlarm
        '
        Me.cmdCAlarm.Location = New System.Drawing.Point(400, 3)
        Me.cmdCAlarm.Name = "cmdCAlarm"
        Me.cmdCAlarm.Size = New System.Drawing.Size(152, 32)
        Me.cmdCAlarm.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'cmdPageUp
        '
        Me.cmdPageUp.BackColor = System.Drawing.Color.Silver
        Me.cmdPageUp.Image = CType(resources.GetObject("cmdPageUp.Image"), System.Drawing.Image)
        Me.cmdPageUp.Location = New System.Drawing.Point(754, 32)
        Me.cmdPageUp.Name = "cmdPageUp"
        Me.cmdPageUp.Size = New System.Drawing.Size(40, 56)
        Me.cmdPageUp.TabIndex = 5
        '
        'cmdPageDn
        '
        Me.cmdPageDn.BackColor = System.Drawing.Color.Silver
        Me.cmdPageDn.Image = CType(resources.GetObject("cmdPageDn.Image"), System.Drawing.Image)
        Me.cmdPageDn.Location = New System.Drawing.Point(754, 328)
        Me.cmdPageDn.Name = "cmdPageDn"
        Me.cmdPageDn.Size = New System.Drawing.Size(40, 56)
        Me.cmdPageDn.TabIndex = 6
        '
        'FrmAlarmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(802, 438)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdPageDn)
        Me.Controls.Add(Me.cmdPageUp)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.cmdDown)
        Me.Controls.Add(Me.cmdUp)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAlarmMain"
        Me.Panel1.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
