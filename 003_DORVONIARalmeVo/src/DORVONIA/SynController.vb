' Two fixed-size synoptic widgets: a valve indicator that shows its on/off state by color, and a
' loop display that shows a name, setpoint, process value and output as text, with a caption
' colored by mode. The host pushes every value in through the properties; neither control computes
' anything from them. Each control turns clicks on itself or its child parts into one CtrlClick
' event that carries the control, so a host needs one handler per control.
Option Strict Off
Option Explicit On
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Partial Public Class SynValve

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	''' <summary>
	''' The picture color only follows this flag once ValveOn has been assigned; until then picV
	''' keeps its designer color.
	''' </summary>
	Dim m_On As Boolean = False
	''' <summary>
	''' Both numbers default to -1 and are only stored and returned by the properties below.
	''' </summary>
	Dim m_ModNum As Integer = -1
	Dim m_DevNum As Integer = -1

	''' <summary>
	''' This runs on every resize, so any size from the designer, docking or code is overridden with
	''' 40 by 46.
	''' </summary>
	Private Sub SynValve_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		'enforce the proper size
		Me.Width = 40
		Me.Height = 46
	End Sub
	Public Property ValveOn() As Boolean
		Get
			Return Me.m_On
		End Get
		Set(ByVal Value As Boolean)
			' The color is set on every assignment, even when the value is unchanged, so setting
			' True always gives green and False always gives red.
			Me.m_On = Value
			If Me.m_On Then
				Me.picV.BackColor = Color.LimeGreen
			Else
				Me.picV.BackColor = Color.Red
			End If
		End Set
	End Property

	Public ReadOnly Property Type() As String
		Get
			Return "SynopticValve"
		End Get
	End Property

	Public Property ValveName() As String
		Get
			Return Me.lblName.Text
		End Get
		Set(ByVal Value As String)
			Me.lblName.Text = Value
		End Set
	End Property

	Public Property ModNum() As Integer
		Get
			Return Me.m_ModNum
		End Get
		Set(ByVal Value As Integer)
			Me.m_ModNum = Value
		End Set
	End Property

	Public Property DevNum() As Integer
		Get
			Return Me.m_DevNum
		End Get
		Set(ByVal Value As Integer)
			Me.m_DevNum = Value
		End Set
	End Property

	Private Sub lblName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub picV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picV.Click
		RaiseEvent CtrlClick(Me)
	End Sub
	Public Event CtrlClick(ByVal sender As Object)

	''' <summary>
	''' These draw two short 3-pixel black horizontal stubs at y = 20, from x 0 to 4 and from x 36
	''' to 40, at the edges of the fixed 40-pixel width.
	''' </summary>
	Private Sub SynValve_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		Using p As New Pen(Color.Black, 3)
			With e.Graphics
				.DrawLine(p, 0, 20, 4, 20)
				.DrawLine(p, 36, 20, 40, 20)
			End With
		End Using
	End Sub

	''' <summary>
	''' The background, the label and the picture all raise CtrlClick with Me rather than the child
	''' control, so handlers can cast the sender to SynValve.
	''' </summary>
	Private Sub SynValve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
		RaiseEvent CtrlClick(Me)
	End Sub
End Class
#Region "SynDisplay"
Partial Public Class SynDisplay

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	Dim m_Unit As Integer = -1
	Dim m_Loop As Integer = -1
	''' <summary>
	''' Mode defaults to 0 (CM_OFF), but the caption colors are only applied once Mode is assigned.
	''' </summary>
	Dim m_Mode As Integer = 0
	Dim m_Style As Integer = 0

	Private Const CM_OFF As Integer = 0
	Private Const CM_AUTO As Integer = 1
	Private Const CM_MANUAL As Integer = 2

	Public Property Unit() As Integer
		Get
			Return Me.m_Unit
		End Get
		Set(ByVal Value As Integer)
			Me.m_Unit = Value
		End Set
	End Property

	Public Property LpNum() As Integer
		Get
			Return Me.m_Loop
		End Get
		Set(ByVal Value As Integer)
			Me.m_Loop = Value
		End Set
	End Property


	Public Property LpName() As String
		Get
			Return Me.lblName.Text
		End Get
		Set(ByVal Value As String)
			Me.lblName.Text = Value
		End Set
	End Property

	Public Property SP() As String
		Get
			Return Me.lblSP.Text
		End Get
		Set(ByVal Value As String)
			Me.lblSP.Text = Value
		End Set
	End Property

	Public Property PV() As String
		Get
			Return Me.lblPV.Text
		End Get
		Set(ByVal Value As String)
			Me.lblPV.Text = Value
		End Set
	End Property

	Public Property OU() As String
		Get
			Return Me.lblOU.Text
		End Get
		Set(ByVal Value As String)
			Me.lblOU.Text = Value
		End Set
	End Property

	Public ReadOnly Property Type() As String
		Get
			Return "SynopticGauge"
		End Get
	End Property

	Public Property Mode() As Integer
		Get
			Return Me.m_Mode
		End Get
		Set(ByVal Value As Integer)
			' The setter stores the mode first, then recolors, so the caption always reflects the
			' last assigned mode.
			Me.m_Mode = Value
			Me.RefreshCaption()
		End Set
	End Property

	Public Property Style() As Integer
		Get
			Return Me.m_Style
		End Get
		Set(ByVal Value As Integer)
		End Set
	End Property
	''' <summary>
	''' Only 0 and 2 have their own colors; CM_AUTO and any other value, for example 5 or -1, fall
	''' through to green on black.
	''' </summary>
	Private Sub RefreshCaption()
		If Me.m_Mode = CM_OFF Then
			Me.lblName.BackColor = Color.Red
			Me.lblName.ForeColor = Color.White
		ElseIf Me.m_Mode = CM_MANUAL Then
			Me.lblName.BackColor = Color.MediumBlue
			Me.lblName.ForeColor = Color.White
		Else
			Me.lblName.BackColor = Color.LimeGreen
			Me.lblName.ForeColor = Color.Black
		End If
	End Sub

	''' <summary>
	''' Like the valve, this display is pinned to 84 by 52 whatever size is requested.
	''' </summary>
	Private Sub SynDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		'enforce the proper size
		Me.Width = 84
		Me.Height = 52
	End Sub

	''' <summary>
	''' Every text label, including the static SPL, PVL and OUL captions, forwards its click as
	''' CtrlClick(Me).
	''' </summary>
	Private Sub lblName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub lblOU_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub lblOUL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOUL.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub lblPV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub lblPVL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPVL.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub lblSP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSP.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub lblSPL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSPL.Click
		RaiseEvent CtrlClick(Me)
	End Sub

	Private Sub picMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMode.Click
	End Sub
	Public Event CtrlClick(ByVal sender As Object)

	Private Sub picMode_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMode.Paint

	End Sub

End Class
#End Region
End Namespace
