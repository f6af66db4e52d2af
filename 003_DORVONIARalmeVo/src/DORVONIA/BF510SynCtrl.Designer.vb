Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Partial Class BF510SynCtrl
#Region "Windows Form Designer generated code "
	'UserControl overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Friend WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents lblSPL As System.Windows.Forms.Label
	Friend WithEvents lblPVL As System.Windows.Forms.Label
	Friend WithEvents lblSP As System.Windows.Forms.Label
	Friend WithEvents lblPV As System.Windows.Forms.Label
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.lblSPL = New System.Windows.Forms.Label
        Me.lblPVL = New System.Windows.Forms.Label
        Me.lblSP = New System.Windows.Forms.Label
        Me.lblPV = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(60, 14)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Label1"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSPL
        '
        Me.lblSPL.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSPL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPL.Location = New System.Drawing.Point(0, 14)
        Me.lblSPL.Name = "lblSPL"
        Me.lblSPL.Size = New System.Drawing.Size(21, 13)
        Me.lblSPL.TabIndex = 1
        Me.lblSPL.Text = "SP"
        Me.lblSPL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPVL
        '
        Me.lblPVL.BackColor = System.Drawing.Color.Gainsboro
        Me.lblPVL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPVL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPVL.Location = New System.Drawing.Point(0, 26)
        Me.lblPVL.Name = "lblPVL"
        Me.lblPVL.Size = New System.Drawing.Size(21, 13)
        Me.lblPVL.TabIndex = 2
        Me.lblPVL.Text = "PV"
        Me.lblPVL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSP
        '
        Me.lblSP.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSP.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSP.Location = New System.Drawing.Point(20, 14)
        Me.lblSP.Name = "lblSP"
        Me.lblSP.Size = New System.Drawing.Size(40, 13)
        Me.lblSP.TabIndex = 3
        Me.lblSP.Text = "0.00"
        Me.lblSP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPV
        '
        Me.lblPV.BackColor = System.Drawing.Color.Gainsboro
        Me.lblPV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPV.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPV.Location = New System.Drawing.Point(20, 26)
        Me.lblPV.Name = "lblPV"
        Me.lblPV.Size = New System.Drawing.Size(40, 13)
        Me.lblPV.TabIndex = 4
        Me.lblPV.Text = "0.00"
        Me.lblPV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BF510SynCtrl
        '
        Me.Controls.Add(Me.lblPV)
        Me.Controls.Add(Me.lblSP)
        Me.Controls.Add(Me.lblPVL)
        Me.Controls.Add(Me.lblSPL)
        Me.Controls.Add(Me.lblName)
        Me.Name = "BF510SynCtrl"
        Me.Size = New System.Drawing.Size(60, 40)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
