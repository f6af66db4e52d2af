Partial Class frmFile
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlFile As System.Windows.Forms.Panel
    Friend WithEvents lstFilename As System.Windows.Forms.ListBox
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblFiles As System.Windows.Forms.Label
    Friend WithEvents lstDrives As System.Windows.Forms.ListBox
    Friend WithEvents lblDrives As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlFile = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblDrives = New System.Windows.Forms.Label
        Me.lstDrives = New System.Windows.Forms.ListBox
        Me.lblFiles = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lstFilename = New System.Windows.Forms.ListBox
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.lblFilename = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFile
        '
        Me.pnlFile.Controls.Add(Me.ProgressBar1)
        Me.pnlFile.Controls.Add(Me.lblDrives)
        Me.pnlFile.Controls.Add(Me.lstDrives)
        Me.pnlFile.Controls.Add(Me.lblFiles)
        Me.pnlFile.Controls.Add(Me.cmdCancel)
        Me.pnlFile.Controls.Add(Me.cmdOK)
        Me.pnlFile.Controls.Add(Me.lstFilename)
        Me.pnlFile.Controls.Add(Me.txtFilename)
        Me.pnlFile.Controls.Add(Me.lblFilename)
        Me.pnlFile.Location = New System.Drawing.Point(16, 32)
        Me.pnlFile.Name = "pnlFile"
        Me.pnlFile.Size = New System.Drawing.Size(400, 208)
        Me.pnlFile.TabIndex = 0
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(88, 184)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(216, 16)
        Me.ProgressBar1.TabIndex = 11
        '
        'lblDrives
        '
        Me.lblDrives.Location = New System.Drawing.Point(8, 72)
        Me.lblDrives.Name = "lblDrives"
        Me.lblDrives.Size = New System.Drawing.Size(56, 16)
        Me.lblDrives.TabIndex = 10
        Me.lblDrives.Text = "Label1"
        Me.lblDrives.Visible = False
        '
        'lstDrives
        '
        Me.lstDrives.Location = New System.Drawing.Point(8, 96)
        Me.lstDrives.Name = "lstDrives"
        Me.lstDrives.Size = New System.Drawing.Size(64, 69)
        Me.lstDrives.TabIndex = 9
        Me.lstDrives.Visible = False
        '
        'lblFiles
        '
        Me.lblFiles.Location = New System.Drawing.Point(8, 40)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.Size = New System.Drawing.Size(64, 16)
        Me.lblFiles.TabIndex = 5
        Me.lblFiles.Text = "Label1"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(304, 48)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 16)
        Me.cmdCancel.TabIndex = 4
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(304, 24)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 16)
        Me.cmdOK.TabIndex = 3
        '
        'lstFilename
        '
        Me.lstFilename.Location = New System.Drawing.Point(80, 40)
        Me.lstFilename.Name = "lstFilename"
        Me.lstFilename.Size = New System.Drawing.Size(160, 121)
        Me.lstFilename.TabIndex = 2
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(80, 16)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(152, 20)
        Me.txtFilename.TabIndex = 1
        Me.txtFilename.Text = "txtFilename"
        '
        'lblFilename
        '
        Me.lblFilename.Location = New System.Drawing.Point(8, 16)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(80, 16)
        Me.lblFilename.TabIndex = 0
        Me.lblFilename.Text = "lblFilename"
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'frmFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 266)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFile"
        Me.pnlFile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
