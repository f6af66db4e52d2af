' Small progress dialog. A caller sets the bar's range and position through ProgMin, ProgMax and
' ProgVal while work runs, then reads Canceled to tell a user Cancel from its own CloseForm call.
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Public Class frmPumpCal
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Public Property ProgMin() As Integer
		Get
			Return ProgressBar1.Minimum
		End Get
		Set(ByVal Value As Integer)
			ProgressBar1.Minimum = Value
		End Set
	End Property

	Public Property ProgMax() As Integer
		Get
			Return ProgressBar1.Maximum
		End Get
		Set(ByVal Value As Integer)
			ProgressBar1.Maximum = Value
		End Set
	End Property

	Public Property ProgVal() As Integer
		Get
			Return ProgressBar1.Value
		End Get
		Set(ByVal Value As Integer)
			' ProgressBar throws if the value lies outside Minimum..Maximum, so set ProgMin and
			' ProgMax before ProgVal.
			ProgressBar1.Value = Value
		End Set
	End Property

	Public ReadOnly Property Canceled() As Boolean
		Get
			Return mbCancel
		End Get
	End Property

	Public Sub CloseForm()
		Close()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		mbCancel = True
		Close()
	End Sub

	Private mbCancel As Boolean = False

End Class
End Namespace
