<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmkbd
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSpace As System.Windows.Forms.Button
    Friend WithEvents cmdBackSp As System.Windows.Forms.Button
    Friend WithEvents lblLoopName As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdCaps As System.Windows.Forms.Button
    Friend WithEvents txtPW As System.Windows.Forms.TextBox
    Friend WithEvents txtCfm As System.Windows.Forms.TextBox
    Friend WithEvents lblPW As System.Windows.Forms.Label
    Friend WithEvents lblCfm As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdCaps = New System.Windows.Forms.Button
        Me.lblLoopName = New System.Windows.Forms.Label
        Me.cmdBackSp = New System.Windows.Forms.Button
        Me.cmdSpace = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtPW = New System.Windows.Forms.TextBox
        Me.txtCfm = New System.Windows.Forms.TextBox
        Me.lblPW = New System.Windows.Forms.Label
        Me.lblCfm = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblCfm)
        Me.Panel1.Controls.Add(Me.lblPW)
        Me.Panel1.Controls.Add(Me.txtCfm)
        Me.Panel1.Controls.Add(Me.txtPW)
        Me.Panel1.Controls.Add(Me.cmdCaps)
        Me.Panel1.Controls.Add(Me.lblLoopName)
        Me.Panel1.Controls.Add(Me.cmdBackSp)
        Me.Panel1.Controls.Add(Me.cmdSpace)
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Controls.Add(Me.cmdClear)
        Me.Panel1.Controls.Add(Me.txtResult)
        Me.Panel1.Controls.Add(Me.lblTitle)
        Me.Panel1.Location = New System.Drawing.Point(8, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(768, 464)
        Me.Panel1.TabIndex = 0
        '
        'cmdCaps
        '
        Me.cmdCaps.Location = New System.Drawing.Point(432, 40)
        Me.cmdCaps.Name = "cmdCaps"
        Me.cmdCaps.Size = New System.Drawing.Size(120, 40)
        Me.cmdCaps.TabIndex = 10
        Me.cmdCaps.Text = "Button1"
        '
        'lblLoopName
        '
        Me.lblLoopName.Location = New System.Drawing.Point(104, 24)
        Me.lblLoopName.Name = "lblLoopName"
        Me.lblLoopName.Size = New System.Drawing.Size(128, 32)
        Me.lblLoopName.TabIndex = 0
        Me.lblLoopName.Text = "Label1"
        '
        'cmdBackSp
        '
        Me.cmdBackSp.Location = New System.Drawing.Point(400, 184)
        Me.cmdBackSp.Name = "cmdBackSp"
        Me.cmdBackSp.TabIndex = 7
        Me.cmdBackSp.Text = "BackSp"
        '
        'cmdSpace
        '
        Me.cmdSpace.Location = New System.Drawing.Point(184, 184)
        Me.cmdSpace.Name = "cmdSpace"
        Me.cmdSpace.Size = New System.Drawing.Size(160, 23)
        Me.cmdSpace.TabIndex = 6
        Me.cmdSpace.Text = "Space"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(264, 224)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(176, 224)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "cmdOK"
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(96, 184)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "Clear"
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(96, 72)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(296, 20)
        Me.txtResult.TabIndex = 1
        Me.txtResult.Text = "TextBox1"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(280, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(96, 32)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Label1"
        '
        'txtPW
        '
        Me.txtPW.Location = New System.Drawing.Point(96, 104)
        Me.txtPW.Name = "txtPW"
        Me.txtPW.Size = New System.Drawing.Size(304, 20)
        Me.txtPW.TabIndex = 11
        Me.txtPW.Text = "TextBox1"
        '
        'txtCfm
        '
        Me.txtCfm.Location = New System.Drawing.Point(96, 136)
        Me.txtCfm.Name = "txtCfm"
        Me.txtCfm.Size = New System.Drawing.Size(312, 20)
        Me.txtCfm.TabIndex = 12
        Me.txtCfm.Text = "TextBox1"
        '
        'lblPW
        '
        Me.lblPW.Location = New System.Drawing.Point(16, 112)
        Me.lblPW.Name = "lblPW"
        Me.lblPW.Size = New System.Drawing.Size(56, 16)
        Me.lblPW.TabIndex = 13
        Me.lblPW.Text = "Label1"
        '
        'lblCfm
        '
        Me.lblCfm.Location = New System.Drawing.Point(16, 136)
        Me.lblCfm.Name = "lblCfm"
        Me.lblCfm.Size = New System.Drawing.Size(56, 24)
        Me.lblCfm.TabIndex = 14
        Me.lblCfm.Text = "Label1"
        '
        'frmkbd
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(786, 490)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmkbd"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
