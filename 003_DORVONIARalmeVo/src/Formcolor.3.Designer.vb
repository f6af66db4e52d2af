Partial Class Formcolor
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.lblOU9 = New System.Windows.Forms.Label
        Me.lblCM9 = New System.Windows.Forms.Label
        Me.lblUN9 = New System.Windows.Forms.Label
        Me.lblCas9 = New System.Windows.Forms.Label
        Me.lblSP9 = New System.Windows.Forms.Label
        Me.lblPV9 = New System.Windows.Forms.Label
        Me.btn9 = New System.Windows.Forms.Button
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.lblOU7 = New System.Windows.Forms.Label
        Me.lblCM7 = New System.Windows.Forms.Label
        Me.lblUN7 = New System.Windows.Forms.Label
        Me.lblCas7 = New System.Windows.Forms.Label
        Me.lblSP7 = New System.Windows.Forms.Label
        Me.lblPV7 = New System.Windows.Forms.Label
        Me.btn7 = New System.Windows.Forms.Button
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.lblOU6 = New System.Windows.Forms.Label
        Me.lblCM6 = New System.Windows.Forms.Label
        Me.lblUN6 = New System.Windows.Forms.Label
        Me.lblCas6 = New System.Windows.Forms.Label
        Me.lblSP6 = New System.Windows.Forms.Label
        Me.lblPV6 = New System.Windows.Forms.Label
        Me.btn6 = New System.Windows.Forms.Button
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.lblOU5 = New System.Windows.Forms.Label
        Me.lblCM5 = New System.Windows.Forms.Label
        Me.lblUN5 = New System.Windows.Forms.Label
        Me.lblCas5 = New System.Windows.Forms.Label
        Me.lblSP5 = New System.Windows.Forms.Label
        Me.lblPV5 = New System.Windows.Forms.Label
        Me.btn5 = New System.Windows.Forms.Button
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.lblOU4 = New System.Windows.Forms.Label
        Me.lblCM4 = New System.Windows.Forms.Label
        Me.lblUN4 = New System.Windows.Forms.Label
        Me.lblCas4 = New System.Windows.Forms.Label
        Me.lblSP4 = New System.Windows.Forms.Label
        Me.lblPV4 = New System.Windows.Forms.Label
        Me.btn4 = New System.Windows.Forms.Button
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.lblOU3 = New System.Windows.Forms.Label
        Me.lblCM3 = New System.Windows.Forms.Label
        Me.lblUN3 = New System.Windows.Forms.Label
        Me.lblCas3 = New System.Windows.Forms.Label
        Me.lblSP3 = New System.Windows.Forms.Label
        Me.lblPV3 = New System.Windows.Forms.Label
        Me.btn3 = New System.Windows.Forms.Button
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lblOU2 = New System.Windows.Forms.Label
        Me.lblCM2 = New System.Windows.Forms.Label
        Me.lblUN2 = New System.Windows.Forms.Label
        Me.lblCas2 = New System.Windows.Forms.Label
        Me.lblSP2 = New System.Windows.Forms.Label
        Me.lblPV2 = New System.Windows.Forms.Label
        Me.btn2 = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblOU1 = New System.Windows.Forms.Label
        Me.lblCM1 = New System.Windows.Forms.Label
        Me.lblUN1 = New System.Windows.Forms.Label
        Me.lblCas1 = New System.Windows.Forms.Label
        Me.lblSP1 = New System.Windows.Forms.Label
        Me.lblPV1 = New System.Windows.Forms.Label
        Me.btn1 = New System.Windows.Forms.Button
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.lblOU8 = New System.Windows.Forms.Label
        Me.lblCM8 = New System.Windows.Forms.Label
        Me.lblUN8 = New System.Windows.Forms.Label
        Me.lblCas8 = New System.Windows.Forms.Label
        Me.lblSP8 = New System.Windows.Forms.Label
        Me.lblPV8 = New System.Windows.Forms.Label
        Me.btn8 = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblOU = New System.Windows.Forms.Label
        Me.lblSP = New System.Windows.Forms.Label
        Me.lblCM = New System.Windows.Forms.Label
        Me.lblUN = New System.Windows.Forms.Label
        Me.lblCas = New System.Windows.Forms.Label
        Me.lblPV = New System.Windows.Forms.Label
        Me.lblLpName = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Panel12)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel11)
        Me.Panel1.Location = New System.Drawing.Point(4, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 484)
        Me.Panel1.TabIndex = 0
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.lblOU9)
        Me.Panel12.Controls.Add(Me.lblCM9)
        Me.Panel12.Controls.Add(Me.lblUN9)
        Me.Panel12.Controls.Add(Me.lblCas9)
        Me.Panel12.Controls.Add(Me.lblSP9)
        Me.Panel12.Controls.Add(Me.lblPV9)
        Me.Panel12.Controls.Add(Me.btn9)
        Me.Panel12.Location = New System.Drawing.Point(0, 400)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(800, 50)
        Me.Panel12.TabIndex = 8
        '
        'lblOU9
        '
        Me.lblOU9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU9.Location = New System.Drawing.Point(352, 0)
        Me.lblOU9.Name = "lblOU9"
        Me.lblOU9.Size = New System.Drawing.Size(112, 50)
        Me.lblOU9.TabIndex = 7
        Me.lblOU9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM9
        '
        Me.lblCM9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM9.Location = New System.Drawing.Point(464, 0)
        Me.lblCM9.Name = "lblCM9"
        Me.lblCM9.Size = New System.Drawing.Size(112, 50)
        Me.lblCM9.TabIndex = 6
        Me.lblCM9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN9
        '
        Me.lblUN9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN9.Location = New System.Drawing.Point(576, 0)
        Me.lblUN9.Name = "lblUN9"
        Me.lblUN9.Size = New System.Drawing.Size(112, 50)
        Me.lblUN9.TabIndex = 5
        Me.lblUN9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas9
        '
        Me.lblCas9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas9.Location = New System.Drawing.Point(688, 0)
        Me.lblCas9.Name = "lblCas9"
        Me.lblCas9.Size = New System.Drawing.Size(112, 50)
        Me.lblCas9.TabIndex = 4
        Me.lblCas9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP9
        '
        Me.lblSP9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP9.Location = New System.Drawing.Point(240, 0)
        Me.lblSP9.Name = "lblSP9"
        Me.lblSP9.Size = New System.Drawing.Size(112, 50)
        Me.lblSP9.TabIndex = 3
        Me.lblSP9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV9
        '
        Me.lblPV9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV9.Location = New System.Drawing.Point(128, 0)
        Me.lblPV9.Name = "lblPV9"
        Me.lblPV9.Size = New System.Drawing.Size(112, 50)
        Me.lblPV9.TabIndex = 2
        Me.lblPV9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn9
        '
        Me.btn9.Location = New System.Drawing.Point(0, 0)
        Me.btn9.Name = "btn9"
        Me.btn9.Size = New System.Drawing.Size(128, 50)
        Me.btn9.TabIndex = 0
        Me.btn9.TabStop = False
        Me.btn9.Text = "Button9"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.lblOU7)
        Me.Panel10.Controls.Add(Me.lblCM7)
        Me.Panel10.Controls.Add(Me.lblUN7)
        Me.Panel10.Controls.Add(Me.lblCas7)
        Me.Panel10.Controls.Add(Me.lblSP7)
        Me.Panel10.Controls.Add(Me.lblPV7)
        Me.Panel10.Controls.Add(Me.btn7)
        Me.Panel10.Location = New System.Drawing.Point(0, 300)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(800, 50)
        Me.Panel10.TabIndex = 6
        '
        'lblOU7
        '
        Me.lblOU7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU7.Location = New System.Drawing.Point(352, 0)
        Me.lblOU7.Name = "lblOU7"
        Me.lblOU7.Size = New System.Drawing.Size(112, 50)
        Me.lblOU7.TabIndex = 7
        Me.lblOU7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM7
        '
        Me.lblCM7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM7.Location = New System.Drawing.Point(464, 0)
        Me.lblCM7.Name = "lblCM7"
        Me.lblCM7.Size = New System.Drawing.Size(112, 50)
        Me.lblCM7.TabIndex = 6
        Me.lblCM7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN7
        '
        Me.lblUN7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN7.Location = New System.Drawing.Point(576, 0)
        Me.lblUN7.Name = "lblUN7"
        Me.lblUN7.Size = New System.Drawing.Size(112, 50)
        Me.lblUN7.TabIndex = 5
        Me.lblUN7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas7
        '
        Me.lblCas7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas7.Location = New System.Drawing.Point(688, 0)
        Me.lblCas7.Name = "lblCas7"
        Me.lblCas7.Size = New System.Drawing.Size(112, 50)
        Me.lblCas7.TabIndex = 4
        Me.lblCas7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP7
        '
        Me.lblSP7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP7.Location = New System.Drawing.Point(240, 0)
        Me.lblSP7.Name = "lblSP7"
        Me.lblSP7.Size = New System.Drawing.Size(112, 50)
        Me.lblSP7.TabIndex = 3
        Me.lblSP7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV7
        '
        Me.lblPV7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV7.Location = New System.Drawing.Point(128, 0)
        Me.lblPV7.Name = "lblPV7"
        Me.lblPV7.Size = New System.Drawing.Size(112, 50)
        Me.lblPV7.TabIndex = 2
        Me.lblPV7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn7
        '
        Me.btn7.Location = New System.Drawing.Point(0, 0)
        Me.btn7.Name = "btn7"
        Me.btn7.Size = New System.Drawing.Size(128, 50)
        Me.btn7.TabIndex = 0
        Me.btn7.TabStop = False
        Me.btn7.Text = "Button7"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.lblOU6)
        Me.Panel9.Controls.Add(Me.lblCM6)
        Me.Panel9.Controls.Add(Me.lblUN6)
        Me.Panel9.Controls.Add(Me.lblCas6)
        Me.Panel9.Controls.Add(Me.lblSP6)
        Me.Panel9.Controls.Add(Me.lblPV6)
        Me.Panel9.Controls.Add(Me.btn6)
        Me.Panel9.Location = New System.Drawing.Point(0, 250)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(800, 50)
        Me.Panel9.TabIndex = 5
        '
        'lblOU6
        '
        Me.lblOU6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU6.Location = New System.Drawing.Point(352, 0)
        Me.lblOU6.Name = "lblOU6"
        Me.lblOU6.Size = New System.Drawing.Size(112, 50)
        Me.lblOU6.TabIndex = 7
        Me.lblOU6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM6
        '
        Me.lblCM6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM6.Location = New System.Drawing.Point(464, 0)
        Me.lblCM6.Name = "lblCM6"
        Me.lblCM6.Size = New System.Drawing.Size(112, 50)
        Me.lblCM6.TabIndex = 6
        Me.lblCM6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN6
        '
        Me.lblUN6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN6.Location = New System.Drawing.Point(576, 0)
        Me.lblUN6.Name = "lblUN6"
        Me.lblUN6.Size = New System.Drawing.Size(112, 50)
        Me.lblUN6.TabIndex = 5
        Me.lblUN6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas6
        '
        Me.lblCas6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas6.Location = New System.Drawing.Point(688, 0)
        Me.lblCas6.Name = "lblCas6"
        Me.lblCas6.Size = New System.Drawing.Size(112, 50)
        Me.lblCas6.TabIndex = 4
        Me.lblCas6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP6
        '
        Me.lblSP6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP6.Location = New System.Drawing.Point(240, 0)
        Me.lblSP6.Name = "lblSP6"
        Me.lblSP6.Size = New System.Drawing.Size(112, 50)
        Me.lblSP6.TabIndex = 3
        Me.lblSP6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV6
        '
        Me.lblPV6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV6.Location = New System.Drawing.Point(128, 0)
        Me.lblPV6.Name = "lblPV6"
        Me.lblPV6.Size = New System.Drawing.Size(112, 50)
        Me.lblPV6.TabIndex = 2
        Me.lblPV6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn6
        '
        Me.btn6.Location = New System.Drawing.Point(0, 0)
        Me.btn6.Name = "btn6"
        Me.btn6.Size = New System.Drawing.Size(128, 50)
        Me.btn6.TabIndex = 0
        Me.btn6.TabStop = False
        Me.btn6.Text = "Button6"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.lblOU5)
        Me.Panel8.Controls.Add(Me.lblCM5)
        Me.Panel8.Controls.Add(Me.lblUN5)
        Me.Panel8.Controls.Add(Me.lblCas5)
        Me.Panel8.Controls.Add(Me.lblSP5)
        Me.Panel8.Controls.Add(Me.lblPV5)
        Me.Panel8.Controls.Add(Me.btn5)
        Me.Panel8.Location = New System.Drawing.Point(0, 200)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(800, 50)
        Me.Panel8.TabIndex = 4
        '
        'lblOU5
        '
        Me.lblOU5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU5.Location = New System.Drawing.Point(352, 0)
        Me.lblOU5.Name = "lblOU5"
        Me.lblOU5.Size = New System.Drawing.Size(112, 50)
        Me.lblOU5.TabIndex = 7
        Me.lblOU5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM5
        '
        Me.lblCM5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM5.Location = New System.Drawing.Point(464, 0)
        Me.lblCM5.Name = "lblCM5"
        Me.lblCM5.Size = New System.Drawing.Size(112, 50)
        Me.lblCM5.TabIndex = 6
        Me.lblCM5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN5
        '
        Me.lblUN5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN5.Location = New System.Drawing.Point(576, 0)
        Me.lblUN5.Name = "lblUN5"
        Me.lblUN5.Size = New System.Drawing.Size(112, 50)
        Me.lblUN5.TabIndex = 5
        Me.lblUN5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas5
        '
        Me.lblCas5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas5.Location = New System.Drawing.Point(688, 0)
        Me.lblCas5.Name = "lblCas5"
        Me.lblCas5.Size = New System.Drawing.Size(112, 50)
        Me.lblCas5.TabIndex = 4
        Me.lblCas5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP5
        '
        Me.lblSP5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP5.Location = New System.Drawing.Point(240, 0)
        Me.lblSP5.Name = "lblSP5"
        Me.lblSP5.Size = New System.Drawing.Size(112, 50)
        Me.lblSP5.TabIndex = 3
        Me.lblSP5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV5
        '
        Me.lblPV5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV5.Location = New System.Drawing.Point(128, 0)
        Me.lblPV5.Name = "lblPV5"
        Me.lblPV5.Size = New System.Drawing.Size(112, 50)
        Me.lblPV5.TabIndex = 2
        Me.lblPV5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn5
        '
        Me.btn5.Location = New System.Drawing.Point(0, 0)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(128, 50)
        Me.btn5.TabIndex = 0
        Me.btn5.TabStop = False
        Me.btn5.Text = "Button5"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.lblOU4)
        Me.Panel7.Controls.Add(Me.lblCM4)
        Me.Panel7.Controls.Add(Me.lblUN4)
        Me.Panel7.Controls.Add(Me.lblCas4)
        Me.Panel7.Controls.Add(Me.lblSP4)
        Me.Panel7.Controls.Add(Me.lblPV4)
        Me.Panel7.Controls.Add(Me.btn4)
        Me.Panel7.Location = New System.Drawing.Point(0, 150)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(800, 50)
        Me.Panel7.TabIndex = 3
        '
        'lblOU4
        '
        Me.lblOU4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU4.Location = New System.Drawing.Point(352, 0)
        Me.lblOU4.Name = "lblOU4"
        Me.lblOU4.Size = New System.Drawing.Size(112, 50)
        Me.lblOU4.TabIndex = 7
        Me.lblOU4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM4
        '
        Me.lblCM4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM4.Location = New System.Drawing.Point(464, 0)
        Me.lblCM4.Name = "lblCM4"
        Me.lblCM4.Size = New System.Drawing.Size(112, 50)
        Me.lblCM4.TabIndex = 6
        Me.lblCM4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN4
        '
        Me.lblUN4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN4.Location = New System.Drawing.Point(576, 0)
        Me.lblUN4.Name = "lblUN4"
        Me.lblUN4.Size = New System.Drawing.Size(112, 50)
        Me.lblUN4.TabIndex = 5
        Me.lblUN4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas4
        '
        Me.lblCas4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas4.Location = New System.Drawing.Point(688, 0)
        Me.lblCas4.Name = "lblCas4"
        Me.lblCas4.Size = New System.Drawing.Size(112, 50)
        Me.lblCas4.TabIndex = 4
        Me.lblCas4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP4
        '
        Me.lblSP4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP4.Location = New System.Drawing.Point(240, 0)
        Me.lblSP4.Name = "lblSP4"
        Me.lblSP4.Size = New System.Drawing.Size(112, 50)
        Me.lblSP4.TabIndex = 3
        Me.lblSP4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV4
        '
        Me.lblPV4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV4.Location = New System.Drawing.Point(128, 0)
        Me.lblPV4.Name = "lblPV4"
        Me.lblPV4.Size = New System.Drawing.Size(112, 50)
        Me.lblPV4.TabIndex = 2
        Me.lblPV4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn4
        '
        Me.btn4.Location = New System.Drawing.Point(0, 0)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(128, 50)
        Me.btn4.TabIndex = 0
        Me.btn4.TabStop = False
        Me.btn4.Text = "Button4"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lblOU3)
        Me.Panel6.Controls.Add(Me.lblCM3)
        Me.Panel6.Controls.Add(Me.lblUN3)
        Me.Panel6.Controls.Add(Me.lblCas3)
        Me.Panel6.Controls.Add(Me.lblSP3)
        Me.Panel6.Controls.Add(Me.lblPV3)
        Me.Panel6.Controls.Add(Me.btn3)
        Me.Panel6.Location = New System.Drawing.Point(0, 100)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(800, 50)
        Me.Panel6.TabIndex = 2
        '
        'lblOU3
        '
        Me.lblOU3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU3.Location = New System.Drawing.Point(352, 0)
        Me.lblOU3.Name = "lblOU3"
        Me.lblOU3.Size = New System.Drawing.Size(112, 50)
        Me.lblOU3.TabIndex = 7
        Me.lblOU3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM3
        '
        Me.lblCM3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM3.Location = New System.Drawing.Point(464, 0)
        Me.lblCM3.Name = "lblCM3"
        Me.lblCM3.Size = New System.Drawing.Size(112, 50)
        Me.lblCM3.TabIndex = 6
        Me.lblCM3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN3
        '
        Me.lblUN3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN3.Location = New System.Drawing.Point(576, 0)
        Me.lblUN3.Name = "lblUN3"
        Me.lblUN3.Size = New System.Drawing.Size(112, 50)
        Me.lblUN3.TabIndex = 5
        Me.lblUN3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas3
        '
        Me.lblCas3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas3.Location = New System.Drawing.Point(688, 0)
        Me.lblCas3.Name = "lblCas3"
        Me.lblCas3.Size = New System.Drawing.Size(112, 50)
        Me.lblCas3.TabIndex = 4
        Me.lblCas3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP3
        '
        Me.lblSP3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP3.Location = New System.Drawing.Point(240, 0)
        Me.lblSP3.Name = "lblSP3"
        Me.lblSP3.Size = New System.Drawing.Size(112, 50)
        Me.lblSP3.TabIndex = 3
        Me.lblSP3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV3
        '
        Me.lblPV3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV3.Location = New System.Drawing.Point(128, 0)
        Me.lblPV3.Name = "lblPV3"
        Me.lblPV3.Size = New System.Drawing.Size(112, 50)
        Me.lblPV3.TabIndex = 2
        Me.lblPV3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn3
        '
        Me.btn3.Location = New System.Drawing.Point(0, 0)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(128, 50)
        Me.btn3.TabIndex = 0
        Me.btn3.TabStop = False
        Me.btn3.Text = "Button3"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblOU2)
        Me.Panel5.Controls.Add(Me.lblCM2)
        Me.Panel5.Controls.Add(Me.lblUN2)
        Me.Panel5.Controls.Add(Me.lblCas2)
        Me.Panel5.Controls.Add(Me.lblSP2)
        Me.Panel5.Controls.Add(Me.lblPV2)
        Me.Panel5.Controls.Add(Me.btn2)
        Me.Panel5.Location = New System.Drawing.Point(0, 50)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(800, 50)
        Me.Panel5.TabIndex = 1
        '
        'lblOU2
        '
        Me.lblOU2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU2.Location = New System.Drawing.Point(352, 0)
        Me.lblOU2.Name = "lblOU2"
        Me.lblOU2.Size = New System.Drawing.Size(112, 50)
        Me.lblOU2.TabIndex = 7
        Me.lblOU2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM2
        '
        Me.lblCM2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM2.Location = New System.Drawing.Point(464, 0)
        Me.lblCM2.Name = "lblCM2"
        Me.lblCM2.Size = New System.Drawing.Size(112, 50)
        Me.lblCM2.TabIndex = 6
        Me.lblCM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN2
        '
        Me.lblUN2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN2.Location = New System.Drawing.Point(576, 0)
        Me.lblUN2.Name = "lblUN2"
        Me.lblUN2.Size = New System.Drawing.Size(112, 50)
        Me.lblUN2.TabIndex = 5
        Me.lblUN2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas2
        '
        Me.lblCas2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas2.Location = New System.Drawing.Point(688, 0)
        Me.lblCas2.Name = "lblCas2"
        Me.lblCas2.Size = New System.Drawing.Size(112, 50)
        Me.lblCas2.TabIndex = 4
        Me.lblCas2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP2
        '
        Me.lblSP2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP2.Location = New System.Drawing.Point(240, 0)
        Me.lblSP2.Name = "lblSP2"
        Me.lblSP2.Size = New System.Drawing.Size(112, 50)
        Me.lblSP2.TabIndex = 3
        Me.lblSP2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV2
        '
        Me.lblPV2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV2.Location = New System.Drawing.Point(128, 0)
        Me.lblPV2.Name = "lblPV2"
        Me.lblPV2.Size = New System.Drawing.Size(112, 50)
        Me.lblPV2.TabIndex = 2
        Me.lblPV2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn2
        '
        Me.btn2.Location = New System.Drawing.Point(0, 0)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(128, 50)
        Me.btn2.TabIndex = 0
        Me.btn2.TabStop = False
        Me.btn2.Text = "Button2"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblOU1)
        Me.Panel4.Controls.Add(Me.lblCM1)
        Me.Panel4.Controls.Add(Me.lblUN1)
        Me.Panel4.Controls.Add(Me.lblCas1)
        Me.Panel4.Controls.Add(Me.lblSP1)
        Me.Panel4.Controls.Add(Me.lblPV1)
        Me.Panel4.Controls.Add(Me.btn1)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(800, 50)
        Me.Panel4.TabIndex = 0
        '
        'lblOU1
        '
        Me.lblOU1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU1.Location = New System.Drawing.Point(352, 0)
        Me.lblOU1.Name = "lblOU1"
        Me.lblOU1.Size = New System.Drawing.Size(112, 50)
        Me.lblOU1.TabIndex = 6
        Me.lblOU1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM1
        '
        Me.lblCM1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM1.Location = New System.Drawing.Point(464, 0)
        Me.lblCM1.Name = "lblCM1"
        Me.lblCM1.Size = New System.Drawing.Size(112, 50)
        Me.lblCM1.TabIndex = 5
        Me.lblCM1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN1
        '
        Me.lblUN1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN1.Location = New System.Drawing.Point(576, 0)
        Me.lblUN1.Name = "lblUN1"
        Me.lblUN1.Size = New System.Drawing.Size(112, 50)
        Me.lblUN1.TabIndex = 4
        Me.lblUN1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas1
        '
        Me.lblCas1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas1.Location = New System.Drawing.Point(688, 0)
        Me.lblCas1.Name = "lblCas1"
        Me.lblCas1.Size = New System.Drawing.Size(112, 50)
        Me.lblCas1.TabIndex = 3
        Me.lblCas1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP1
        '
        Me.lblSP1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP1.Location = New System.Drawing.Point(240, 0)
        Me.lblSP1.Name = "lblSP1"
        Me.lblSP1.Size = New System.Drawing.Size(112, 50)
        Me.lblSP1.TabIndex = 2
        Me.lblSP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV1
        '
        Me.lblPV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV1.Location = New System.Drawing.Point(128, 0)
        Me.lblPV1.Name = "lblPV1"
        Me.lblPV1.Size = New System.Drawing.Size(112, 50)
        Me.lblPV1.TabIndex = 1
        Me.lblPV1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn1
        '
        Me.btn1.Location = New System.Drawing.Point(0, 0)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(128, 50)
        Me.btn1.TabIndex = 0
        Me.btn1.TabStop = False
        Me.btn1.Text = "Button1"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.lblOU8)
        Me.Panel11.Controls.Add(Me.lblCM8)
        Me.Panel11.Controls.Add(Me.lblUN8)
        Me.Panel11.Controls.Add(Me.lblCas8)
        Me.Panel11.Controls.Add(Me.lblSP8)
        Me.Panel11.Controls.Add(Me.lblPV8)
        Me.Panel11.Controls.Add(Me.btn8)
        Me.Panel11.Location = New System.Drawing.Point(0, 350)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(800, 50)
        Me.Panel11.TabIndex = 7
        '
        'lblOU8
        '
        Me.lblOU8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU8.Location = New System.Drawing.Point(352, 0)
        Me.lblOU8.Name = "lblOU8"
        Me.lblOU8.Size = New System.Drawing.Size(112, 50)
        Me.lblOU8.TabIndex = 7
        Me.lblOU8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM8
        '
        Me.lblCM8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM8.Location = New System.Drawing.Point(464, 0)
        Me.lblCM8.Name = "lblCM8"
        Me.lblCM8.Size = New System.Drawing.Size(112, 50)
        Me.lblCM8.TabIndex = 6
        Me.lblCM8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN8
        '
        Me.lblUN8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN8.Location = New System.Drawing.Point(576, 0)
        Me.lblUN8.Name = "lblUN8"
        Me.lblUN8.Size = New System.Drawing.Size(112, 50)
        Me.lblUN8.TabIndex = 5
        Me.lblUN8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas8
        '
        Me.lblCas8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas8.Location = New System.Drawing.Point(688, 0)
        Me.lblCas8.Name = "lblCas8"
        Me.lblCas8.Size = New System.Drawing.Size(112, 50)
        Me.lblCas8.TabIndex = 4
        Me.lblCas8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP8
        '
        Me.lblSP8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP8.Location = New System.Drawing.Point(240, 0)
        Me.lblSP8.Name = "lblSP8"
        Me.lblSP8.Size = New System.Drawing.Size(112, 50)
        Me.lblSP8.TabIndex = 3
        Me.lblSP8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV8
        '
        Me.lblPV8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV8.Location = New System.Drawing.Point(128, 0)
        Me.lblPV8.Name = "lblPV8"
        Me.lblPV8.Size = New System.Drawing.Size(112, 50)
        Me.lblPV8.TabIndex = 2
        Me.lblPV8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn8
        '
        Me.btn8.Location = New System.Drawing.Point(0, 0)
        Me.btn8.Name = "btn8"
        Me.btn8.Size = New System.Drawing.Size(128, 50)
        Me.btn8.TabIndex = 0
        Me.btn8.TabStop = False
        Me.btn8.Text = "Button8"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblOU)
        Me.Panel2.Controls.Add(Me.lblSP)
        Me.Panel2.Controls.Add(Me.lblCM)
        Me.Panel2.Controls.Add(Me.lblUN)
        Me.Panel2.Controls.Add(Me.lblCas)
        Me.Panel2.Controls.Add(Me.lblPV)
        Me.Panel2.Controls.Add(Me.lblLpName)
        Me.Panel2.Location = New System.Drawing.Point(4, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(800, 25)
        Me.Panel2.TabIndex = 1
        '
        'lblOU
        '
        Me.lblOU.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOU.Location = New System.Drawing.Point(352, 0)
        Me.lblOU.Name = "lblOU"
        Me.lblOU.Size = New System.Drawing.Size(112, 26)
        Me.lblOU.TabIndex = 6
        Me.lblOU.Text = "Output %"
        Me.lblOU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP
        '
        Me.lblSP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP.Location = New System.Drawing.Point(240, 0)
        Me.lblSP.Name = "lblSP"
        Me.lblSP.Size = New System.Drawing.Size(112, 26)
        Me.lblSP.TabIndex = 5
        Me.lblSP.Text = "Setpoint"
        Me.lblSP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCM
        '
        Me.lblCM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCM.Location = New System.Drawing.Point(464, 0)
        Me.lblCM.Name = "lblCM"
        Me.lblCM.Size = New System.Drawing.Size(112, 26)
        Me.lblCM.TabIndex = 4
        Me.lblCM.Text = "Control"
        Me.lblCM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUN
        '
        Me.lblUN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUN.Location = New System.Drawing.Point(576, 0)
        Me.lblUN.Name = "lblUN"
        Me.lblUN.Size = New System.Drawing.Size(112, 26)
        Me.lblUN.TabIndex = 3
        Me.lblUN.Text = "Unit"
        Me.lblUN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCas
        '
        Me.lblCas.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCas.Location = New System.Drawing.Point(688, 0)
        Me.lblCas.Name = "lblCas"
        Me.lblCas.Size = New System.Drawing.Size(112, 26)
        Me.lblCas.TabIndex = 2
        Me.lblCas.Text = "Cascade"
        Me.lblCas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV
        '
        Me.lblPV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV.Location = New System.Drawing.Point(128, 0)
        Me.lblPV.Name = "lblPV"
        Me.lblPV.Size = New System.Drawing.Size(112, 26)
        Me.lblPV.TabIndex = 1
        Me.lblPV.Text = "PV"
        Me.lblPV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLpName
        '
        Me.lblLpName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLpName.Location = New System.Drawing.Point(0, 0)
        Me.lblLpName.Name = "lblLpName"
        Me.lblLpName.Size = New System.Drawing.Size(128, 26)
        Me.lblLpName.TabIndex = 0
        Me.lblLpName.Text = "Loop Name"
        Me.lblLpName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Formcolor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 478)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Formcolor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Panel1.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
