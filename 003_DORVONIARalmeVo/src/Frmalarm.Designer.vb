<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frmalarm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblShutDown = New System.Windows.Forms.Label
        Me.opnlShutDown = New System.Windows.Forms.Panel
        Me.cmdBack = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblDeviation = New System.Windows.Forms.Label
        Me.chkAudibleD = New System.Windows.Forms.CheckBox
        Me.chkEnableD = New System.Windows.Forms.CheckBox
        Me.txtHighLimitD = New System.Windows.Forms.TextBox
        Me.txtLowLimitD = New System.Windows.Forms.TextBox
        Me.lblHighLimitD = New System.Windows.Forms.Label
        Me.lblLowLimitD = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblCVal = New System.Windows.Forms.Label
        Me.lblSelectedLp = New System.Windows.Forms.Label
        Me.lblAlmCondition = New System.Windows.Forms.Label
        Me.txtSetpoint = New System.Windows.Forms.TextBox
        Me.lblCV = New System.Windows.Forms.Label
        Me.lblSetpoint = New System.Windows.Forms.Label
        Me.lblSelectedLoop = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblAbsolute = New System.Windows.Forms.Label
        Me.chkAudibleA = New System.Windows.Forms.CheckBox
        Me.chkEnableA = New System.Windows.Forms.CheckBox
        Me.txtHighLimitA = New System.Windows.Forms.TextBox
        Me.txtLowLimitA = New System.Windows.Forms.TextBox
        Me.lblHighLimitA = New System.Windows.Forms.Label
        Me.lblLowLimitA = New System.Windows.Forms.Label
        Me.cmdAlarmHistory = New System.Windows.Forms.Button
        Me.cmdCurrentAlarms = New System.Windows.Forms.Button
        Me.cmdAck = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblShutDown)
        Me.Panel1.Controls.Add(Me.opnlShutDown)
        Me.Panel1.Controls.Add(Me.cmdBack)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.cmdAlarmHistory)
        Me.Panel1.Controls.Add(Me.cmdCurrentAlarms)
        Me.Panel1.Controls.Add(Me.cmdAck)
        Me.Panel1.Location = New System.Drawing.Point(10, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(752, 470)
        Me.Panel1.TabIndex = 0
        '
        'lblShutDown
        '
        Me.lblShutDown.BackColor = System.Drawing.Color.LightGray
        Me.lblShutDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShutDown.ForeColor = System.Drawing.Color.Black
        Me.lblShutDown.Location = New System.Drawing.Point(488, 2)
        Me.lblShutDown.Name = "lblShutDown"
        Me.lblShutDown.Size = New System.Drawing.Size(250, 40)
        Me.lblShutDown.TabIndex = 53
        Me.lblShutDown.Text = "Choose loops to be shut down when this alarm is trigerred:"
        '
        'opnlShutDown
        '
        Me.opnlShutDown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.opnlShutDown.Location = New System.Drawing.Point(480, 44)
        Me.opnlShutDown.Name = "opnlShutDown"
        Me.opnlShutDown.Size = New System.Drawing.Size(264, 320)
        Me.opnlShutDown.TabIndex = 52
        '
        'cmdBack
        '
        Me.cmdBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.Location = New System.Drawing.Point(480, 400)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(112, 32)
        Me.cmdBack.TabIndex = 50
        Me.cmdBack.Text = "<<<"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblDeviation)
        Me.Panel2.Controls.Add(Me.chkAudibleD)
        Me.Panel2.Controls.Add(Me.chkEnableD)
        Me.Panel2.Controls.Add(Me.txtHighLimitD)
        Me.Panel2.Controls.Add(Me.txtLowLimitD)
        Me.Panel2.Controls.Add(Me.lblHighLimitD)
        Me.Panel2.Controls.Add(Me.lblLowLimitD)
        Me.Panel2.Location = New System.Drawing.Point(24, 280)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(448, 152)
        Me.Panel2.TabIndex = 49
        '
        'lblDeviation
        '
        Me.lblDeviation.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeviation.Location = New System.Drawing.Point(8, 0)
        Me.lblDeviation.Name = "lblDeviation"
        Me.lblDeviation.Size = New System.Drawing.Size(192, 24)
        Me.lblDeviation.TabIndex = 39
        '
        'chkAudibleD
        '
        Me.chkAudibleD.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAudibleD.Location = New System.Drawing.Point(264, 112)
        Me.chkAudibleD.Name = "chkAudibleD"
        Me.chkAudibleD.Size = New System.Drawing.Size(152, 32)
        Me.chkAudibleD.TabIndex = 38
        '
        'chkEnableD
        '
        Me.chkEnableD.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableD.Location = New System.Drawing.Point(72, 112)
        Me.chkEnableD.Name = "chkEnableD"
        Me.chkEnableD.Size = New System.Drawing.Size(152, 32)
        Me.chkEnableD.TabIndex = 37
        '
        'txtHighLimitD
        '
        Me.txtHighLimitD.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHighLimitD.Location = New System.Drawing.Point(264, 56)
        Me.txtHighLimitD.Name = "txtHighLimitD"
        Me.txtHighLimitD.Size = New System.Drawing.Size(112, 29)
        Me.txtHighLimitD.TabIndex = 36
        Me.txtHighLimitD.Text = ""
        Me.txtHighLimitD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtLowLimitD
        '
        Me.txtLowLimitD.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLowLimitD.Location = New System.Drawing.Point(72, 56)
        Me.txtLowLimitD.Name = "txtLowLimitD"
        Me.txtLowLimitD.Size = New System.Drawing.Size(112, 29)
        Me.txtLowLimitD.TabIndex = 35
        Me.txtLowLimitD.Text = ""
        Me.txtLowLimitD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblHighLimitD
        '
        Me.lblHighLimitD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighLimitD.Location = New System.Drawing.Point(264, 32)
        Me.lblHighLimitD.Name = "lblHighLimitD"
        Me.lblHighLimitD.Size = New System.Drawing.Size(112, 24)
        Me.lblHighLimitD.TabIndex = 34
        '
        'lblLowLimitD
        '
        Me.lblLowLimitD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLowLimitD.Location = New System.Drawing.Point(72, 32)
        Me.lblLowLimitD.Name = "lblLowLimitD"
        Me.lblLowLimitD.Size = New System.Drawing.Size(112, 24)
        Me.lblLowLimitD.TabIndex = 33
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.lblCVal)
        Me.Panel4.Controls.Add(Me.lblSelectedLp)
        Me.Panel4.Controls.Add(Me.lblAlmCondition)
        Me.Panel4.Controls.Add(Me.txtSetpoint)
        Me.Panel4.Controls.Add(Me.lblCV)
        Me.Panel4.Controls.Add(Me.lblSetpoint)
        Me.Panel4.Controls.Add(Me.lblSelectedLoop)
        Me.Panel4.Location = New System.Drawing.Point(24, 8)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(448, 104)
        Me.Panel4.TabIndex = 48
        '
        'lblCVal
        '
        Me.lblCVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCVal.Location = New System.Drawing.Point(320, 40)
        Me.lblCVal.Name = "lblCVal"
        Me.lblCVal.Size = New System.Drawing.Size(112, 30)
        Me.lblCVal.TabIndex = 44
        '
        'lblSelectedLp
        '
        Me.lblSelectedLp.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSelectedLp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSelectedLp.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedLp.Location = New System.Drawing.Point(16, 40)
        Me.lblSelectedLp.Name = "lblSelectedLp"
        Me.lblSelectedLp.Size = New System.Drawing.Size(168, 30)
        Me.lblSelectedLp.TabIndex = 43
        '
        'lblAlmCondition
        '
        Me.lblAlmCondition.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlmCondition.ForeColor = System.Drawing.Color.Red
        Me.lblAlmCondition.Location = New System.Drawing.Point(72, 80)
        Me.lblAlmCondition.Name = "lblAlmCondition"
        Me.lblAlmCondition.Size = New System.Drawing.Size(328, 16)
        Me.lblAlmCondition.TabIndex = 42
        Me.lblAlmCondition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSetpoint
        '
        Me.txtSetpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSetpoint.Location = New System.Drawing.Point(192, 40)
        Me.txtSetpoint.Name = "txtSetpoint"
        Me.txtSetpoint.Size = New System.Drawing.Size(120, 29)
        Me.txtSetpoint.TabIndex = 40
        Me.txtSetpoint.Text = ""
        Me.txtSetpoint.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCV
        '
        Me.lblCV.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCV.Location = New System.Drawing.Point(328, 8)
        Me.lblCV.Name = "lblCV"
        Me.lblCV.Size = New System.Drawing.Size(80, 24)
        Me.lblCV.TabIndex = 39
        Me.lblCV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSetpoint
        '
        Me.lblSetpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetpoint.Location = New System.Drawing.Point(192, 8)
        Me.lblSetpoint.Name = "lblSetpoint"
        Me.lblSetpoint.Size = New System.Drawing.Size(88, 24)
        Me.lblSetpoint.TabIndex = 38
        Me.lblSetpoint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSelectedLoop
        '
        Me.lblSelectedLoop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedLoop.Location = New System.Drawing.Point(8, 8)
        Me.lblSelectedLoop.Name = "lblSelectedLoop"
        Me.lblSelectedLoop.Size = New System.Drawing.Size(160, 24)
        Me.lblSelectedLoop.TabIndex = 36
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.lblAbsolute)
        Me.Panel3.Controls.Add(Me.chkAudibleA)
        Me.Panel3.Controls.Add(Me.chkEnableA)
        Me.Panel3.Controls.Add(Me.txtHighLimitA)
        Me.Panel3.Controls.Add(Me.txtLowLimitA)
        Me.Panel3.Controls.Add(Me.lblHighLimitA)
        Me.Panel3.Controls.Add(Me.lblLowLimitA)
        Me.Panel3.Location = New System.Drawing.Point(24, 120)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(448, 152)
        Me.Panel3.TabIndex = 47
        '
        'lblAbsolute
        '
        Me.lblAbsolute.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbsolute.Location = New System.Drawing.Point(8, 0)
        Me.lblAbsolute.Name = "lblAbsolute"
        Me.lblAbsolute.Size = New System.Drawing.Size(192, 24)
        Me.lblAbsolute.TabIndex = 39
        '
        'chkAudibleA
        '
        Me.chkAudibleA.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAudibleA.Location = New System.Drawing.Point(264, 112)
        Me.chkAudibleA.Name = "chkAudibleA"
        Me.chkAudibleA.Size = New System.Drawing.Size(152, 32)
        Me.chkAudibleA.TabIndex = 38
        '
        'chkEnableA
        '
        Me.chkEnableA.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableA.Location = New System.Drawing.Point(72, 112)
        Me.chkEnableA.Name = "chkEnableA"
        Me.chkEnableA.Size = New System.Drawing.Size(152, 32)
        Me.chkEnableA.TabIndex = 37
        '
        'txtHighLimitA
        '
        Me.txtHighLimitA.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHighLimitA.Location = New System.Drawing.Point(264, 56)
        Me.txtHighLimitA.Name = "txtHighLimitA"
        Me.txtHighLimitA.Size = New System.Drawing.Size(112, 29)
        Me.txtHighLimitA.TabIndex = 36
        Me.txtHighLimitA.Text = ""
        Me.txtHighLimitA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtLowLimitA
        '
        Me.txtLowLimitA.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLowLimitA.Location = New System.Drawing.Point(72, 56)
        Me.txtLowLimitA.Name = "txtLowLimitA"
        Me.txtLowLimitA.Size = New System.Drawing.Size(112, 29)
        Me.txtLowLimitA.TabIndex = 35
        Me.txtLowLimitA.Text = ""
        Me.txtLowLimitA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblHighLimitA
        '
        Me.lblHighLimitA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighLimitA.Location = New System.Drawing.Point(264, 32)
        Me.lblHighLimitA.Name = "lblHighLimitA"
        Me.lblHighLimitA.Size = New System.Drawing.Size(112, 24)
        Me.lblHighLimitA.TabIndex = 34
        '
        'lblLowLimitA
        '
        Me.lblLowLimitA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLowLimitA.Location = New System.Drawing.Point(72, 32)
        Me.lblLowLimitA.Name = "lblLowLimitA"
        Me.lblLowLimitA.Size = New System.Drawing.Size(112, 24)
        Me.lblLowLimitA.TabIndex = 33
        '
        'cmdAlarmHistory
        '
        Me.cmdAlarmHistory.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlarmHistory.Location = New System.Drawing.Point(632, 400)
        Me.cmdAlarmHistory.Name = "cmdAlarmHistory"
        Me.cmdAlarmHistory.Size = New System.Drawing.Size(112, 32)
        Me.cmdAlarmHistory.TabIndex = 46
        '
        'cmdCurrentAlarms
        '
        Me.cmdCurrentAlarms.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCurrentAlarms.Location = New System.Drawing.Point(632, 364)
        Me.cmdCurrentAlarms.Name = "cmdCurrentAlarms"
        Me.cmdCurrentAlarms.Size = New System.Drawing.Size(112, 32)
        Me.cmdCurrentAlarms.TabIndex = 45
        Me.cmdCurrentAlarms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAck
        '
        Me.cmdAck.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAck.Location = New System.Drawing.Point(480, 364)
        Me.cmdAck.Name = "cmdAck"
        Me.cmdAck.Size = New System.Drawing.Size(112, 32)
        Me.cmdAck.TabIndex = 42
        Me.cmdAck.Text = "Acknowledge Alarm"
        Me.cmdAck.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'Frmalarm
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(778, 478)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frmalarm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents chkEnableD As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblDeviation As System.Windows.Forms.Label
    Friend WithEvents cmdAlarmHistory As System.Windows.Forms.Button
    Friend WithEvents cmdCurrentAlarms As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents txtLowLimitD As System.Windows.Forms.TextBox
    Friend WithEvents lblSelectedLp As System.Windows.Forms.Label
    Friend WithEvents lblHighLimitD As System.Windows.Forms.Label
    Friend WithEvents chkAudibleD As System.Windows.Forms.CheckBox
    Friend WithEvents lblLowLimitD As System.Windows.Forms.Label
    Friend WithEvents txtSetpoint As System.Windows.Forms.TextBox
    Friend WithEvents lblCV As System.Windows.Forms.Label
    Friend WithEvents lblSetpoint As System.Windows.Forms.Label
    Friend WithEvents lblSelectedLoop As System.Windows.Forms.Label
    Friend WithEvents lblAbsolute As System.Windows.Forms.Label
    Friend WithEvents chkAudibleA As System.Windows.Forms.CheckBox
    Friend WithEvents txtHighLimitA As System.Windows.Forms.TextBox
    Friend WithEvents txtLowLimitA As System.Windows.Forms.TextBox
    Friend WithEvents lblCVal As System.Windows.Forms.Label
    Friend WithEvents lblHighLimitA As System.Windows.Forms.Label
    Friend WithEvents lblAlmCondition As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblLowLimitA As System.Windows.Forms.Label
    Friend WithEvents cmdAck As System.Windows.Forms.Button
    Friend WithEvents lblShutDown As System.Windows.Forms.Label
    Friend WithEvents opnlShutDown As System.Windows.Forms.Panel
    Friend WithEvents chkEnableA As System.Windows.Forms.CheckBox
    Friend WithEvents txtHighLimitD As System.Windows.Forms.TextBox
End Class
