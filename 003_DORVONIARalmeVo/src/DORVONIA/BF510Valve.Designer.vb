Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Partial Class BF510Valve
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents picV As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BF510Valve))
        Me.picV = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'picV
        '
        Me.picV.BackColor = System.Drawing.Color.Red
        Me.picV.Image = CType(resources.GetObject("picV.Image"), System.Drawing.Image)
        Me.picV.Location = New System.Drawing.Point(0, 0)
        Me.picV.Name = "picV"
        Me.picV.Size = New System.Drawing.Size(25, 22)
        Me.picV.TabIndex = 0
        Me.picV.TabStop = False
        '
        'BF510Valve
        '
        Me.Controls.Add(Me.picV)
        Me.Name = "BF510Valve"
        Me.Size = New System.Drawing.Size(25, 22)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
