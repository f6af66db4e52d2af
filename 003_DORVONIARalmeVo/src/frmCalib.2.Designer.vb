Partial Class frmCalib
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblN2 = New System.Windows.Forms.Label
        Me.lblLoop = New System.Windows.Forms.Label
        Me.cmdN2Off = New System.Windows.Forms.Button
        Me.cmdN2ON = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.lblLoops = New System.Windows.Forms.Label
        Me.lblCalLoop = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdSpan = New System.Windows.Forms.Button
        Me.cmdZero = New System.Windows.Forms.Button
        Me.txtZero = New System.Windows.Forms.TextBox
        Me.txtSpan = New System.Windows.Forms.TextBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtIMax = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblRawCnt = New System.Windows.Forms.Label
        Me.txtCV = New System.Windows.Forms.TextBox
        Me.lblCV = New System.Windows.Forms.Label
        Me.lblRawCounts = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblFocus = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblN2)
        Me.Panel1.Controls.Add(Me.lblLoop)
        Me.Panel1.Controls.Add(Me.cmdN2Off)
        Me.Panel1.Controls.Add(Me.cmdN2ON)
        Me.Panel1.Controls.Add(Me.ListBox1)
        Me.Panel1.Controls.Add(Me.lblLoops)
        Me.Panel1.Controls.Add(Me.lblCalLoop)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(680, 456)
        Me.Panel1.TabIndex = 0
        Me.Panel1.Visible = False
        '
        'lblN2
        '
        Me.lblN2.BackColor = System.Drawing.Color.Gainsboro
        Me.lblN2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblN2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblN2.Location = New System.Drawing.Point(456, 392)
        Me.lblN2.Name = "lblN2"
        Me.lblN2.Size = New System.Drawing.Size(72, 40)
        Me.lblN2.TabIndex = 34
        Me.lblN2.Text = "Label6"
        Me.lblN2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLoop
        '
        Me.lblLoop.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLoop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLoop.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoop.Location = New System.Drawing.Point(344, 56)
        Me.lblLoop.Name = "lblLoop"
        Me.lblLoop.Size = New System.Drawing.Size(288, 40)
        Me.lblLoop.TabIndex = 33
        '
        'cmdN2Off
        '
        Me.cmdN2Off.Location = New System.Drawing.Point(544, 392)
        Me.cmdN2Off.Name = "cmdN2Off"
        Me.cmdN2Off.Size = New System.Drawing.Size(112, 40)
        Me.cmdN2Off.TabIndex = 30
        Me.cmdN2Off.Text = "N2 (3) Off"
        Me.cmdN2Off.Visible = False
        '
        'cmdN2ON
        '
        Me.cmdN2ON.Location = New System.Drawing.Point(328, 392)
        Me.cmdN2ON.Name = "cmdN2ON"
        Me.cmdN2ON.Size = New System.Drawing.Size(112, 40)
        Me.cmdN2ON.TabIndex = 29
        Me.cmdN2ON.Text = "N2 (3) On"
        Me.cmdN2ON.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.ItemHeight = 31
        Me.ListBox1.Location = New System.Drawing.Point(8, 40)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(304, 407)
        Me.ListBox1.TabIndex = 28
        '
        'lblLoops
        '
        Me.lblLoops.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoops.Location = New System.Drawing.Point(10, 10)
        Me.lblLoops.Name = "lblLoops"
        Me.lblLoops.Size = New System.Drawing.Size(310, 30)
        Me.lblLoops.TabIndex = 27
        '
        'lblCalLoop
        '
        Me.lblCalLoop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalLoop.Location = New System.Drawing.Point(328, 24)
        Me.lblCalLoop.Name = "lblCalLoop"
        Me.lblCalLoop.Size = New System.Drawing.Size(264, 32)
        Me.lblCalLoop.TabIndex = 21
        Me.lblCalLoop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.cmdSpan)
        Me.Panel3.Controls.Add(Me.cmdZero)
        Me.Panel3.Controls.Add(Me.txtZero)
        Me.Panel3.Controls.Add(Me.txtSpan)
        Me.Panel3.Location = New System.Drawing.Point(328, 216)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(328, 152)
        Me.Panel3.TabIndex = 20
        Me.Panel3.TabStop = True
        Me.Panel3.Visible = False
        '
        'cmdSpan
        '
        Me.cmdSpan.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpan.Location = New System.Drawing.Point(176, 16)
        Me.cmdSpan.Name = "cmdSpan"
        Me.cmdSpan.Size = New System.Drawing.Size(128, 56)
        Me.cmdSpan.TabIndex = 69
        '
        'cmdZero
        '
        Me.cmdZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZero.Location = New System.Drawing.Point(24, 16)
        Me.cmdZero.Name = "cmdZero"
        Me.cmdZero.Size = New System.Drawing.Size(128, 56)
        Me.cmdZero.TabIndex = 68
        '
        'txtZero
        '
        Me.txtZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZero.Location = New System.Drawing.Point(24, 96)
        Me.txtZero.Name = "txtZero"
        Me.txtZero.Size = New System.Drawing.Size(128, 38)
        Me.txtZero.TabIndex = 67
        Me.txtZero.Text = ""
        Me.txtZero.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSpan
        '
        Me.txtSpan.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSpan.Location = New System.Drawing.Point(176, 96)
        Me.txtSpan.Name = "txtSpan"
        Me.txtSpan.Size = New System.Drawing.Size(128, 38)
        Me.txtSpan.TabIndex = 60
        Me.txtSpan.Text = ""
        Me.txtSpan.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.txtIMax)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Location = New System.Drawing.Point(8, 8)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(312, 384)
        Me.Panel4.TabIndex = 32
        Me.Panel4.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(280, 32)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Solid State Probe Data"
        '
        'txtIMax
        '
        Me.txtIMax.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIMax.Location = New System.Drawing.Point(104, 80)
        Me.txtIMax.Name = "txtIMax"
        Me.txtIMax.Size = New System.Drawing.Size(144, 32)
        Me.txtIMax.TabIndex = 1
        Me.txtIMax.Text = ""
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Imax"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lblRawCnt)
        Me.Panel2.Controls.Add(Me.txtCV)
        Me.Panel2.Controls.Add(Me.lblCV)
        Me.Panel2.Controls.Add(Me.lblRawCounts)
        Me.Panel2.Location = New System.Drawing.Point(328, 104)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(328, 96)
        Me.Panel2.TabIndex = 25
        '
        'lblRawCnt
        '
        Me.lblRawCnt.BackColor = System.Drawing.Color.Gainsboro
        Me.lblRawCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRawCnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRawCnt.Location = New System.Drawing.Point(176, 40)
        Me.lblRawCnt.Name = "lblRawCnt"
        Me.lblRawCnt.Size = New System.Drawing.Size(128, 40)
        Me.lblRawCnt.TabIndex = 12
        '
        'txtCV
        '
        Me.txtCV.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCV.Location = New System.Drawing.Point(24, 40)
        Me.txtCV.Name = "txtCV"
        Me.txtCV.Size = New System.Drawing.Size(128, 38)
        Me.txtCV.TabIndex = 10
        Me.txtCV.TabStop = False
        Me.txtCV.Text = ""
        Me.txtCV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCV
        '
        Me.lblCV.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCV.Location = New System.Drawing.Point(8, 16)
        Me.lblCV.Name = "lblCV"
        Me.lblCV.Size = New System.Drawing.Size(152, 16)
        Me.lblCV.TabIndex = 11
        Me.lblCV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRawCounts
        '
        Me.lblRawCounts.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRawCounts.Location = New System.Drawing.Point(160, 16)
        Me.lblRawCounts.Name = "lblRawCounts"
        Me.lblRawCounts.Size = New System.Drawing.Size(136, 16)
        Me.lblRawCounts.TabIndex = 9
        Me.lblRawCounts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'lblFocus
        '
        Me.lblFocus.Location = New System.Drawing.Point(664, 40)
        Me.lblFocus.Name = "lblFocus"
        Me.lblFocus.Size = New System.Drawing.Size(32, 24)
        Me.lblFocus.TabIndex = 1
        Me.lblFocus.Text = "lblfocus"
        Me.lblFocus.Visible = False
        '
        'frmCalib
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(694, 478)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFocus)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalib"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
