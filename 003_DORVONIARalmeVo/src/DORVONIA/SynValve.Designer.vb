Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Partial Class SynValve
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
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
	Friend WithEvents picV As System.Windows.Forms.PictureBox
	Friend WithEvents lblName As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SynValve))
		Me.picV = New System.Windows.Forms.PictureBox
		Me.lblName = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'picV
		'
		Me.picV.BackColor = System.Drawing.Color.Red
		Me.picV.Image = CType(resources.GetObject("picV.Image"), System.Drawing.Image)
		Me.picV.Location = New System.Drawing.Point(4, 1)
		Me.picV.Name = "picV"
		Me.picV.Size = New System.Drawing.Size(32, 32)
		Me.picV.TabIndex = 0
		Me.picV.TabStop = False
		'
		'lblName
		'
		Me.lblName.BackColor = System.Drawing.Color.White
		Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.Location = New System.Drawing.Point(0, 32)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(40, 14)
		Me.lblName.TabIndex = 1
		'
		'SynValve
		'
		Me.BackColor = System.Drawing.Color.White
		Me.Controls.Add(Me.lblName)
		Me.Controls.Add(Me.picV)
		Me.Name = "SynValve"
		Me.Size = New System.Drawing.Size(40, 46)
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
