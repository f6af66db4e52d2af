' Provides a fixed-size synoptic gauge tile that shows a loop's name, setpoint and process value
' and reports clicks to its host. Name, SP and PV live only in the label texts, while Unit, LpNum,
' Mode and Style are plain fields. Setting Mode recolours the name caption at once. A click on any
' of the five labels raises CtrlClick with the tile as sender, which lets the synoptic form read
' LpNum from it.
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Partial Public Class BF510SynCtrl
	Inherits System.Windows.Forms.UserControl
	''' <summary>
	''' -1 means not yet assigned, and a host that never sets LpNum receives -1 on a click.
	''' </summary>
	Private m_Unit As Integer = -1
	Private m_Loop As Integer = -1
	
	Public Event CtrlClick(ByVal sender As Object)
	
	Private m_Mode As Integer = 0
	Private m_Style As Integer = 0
	
	''' <summary>
	''' Mode codes tested by RefreshCaption. CM_AUTO is never compared there, because auto falls
	''' into the default branch.
	''' </summary>
	Private Const CM_OFF As Integer = 0
	Private Const CM_AUTO As Integer = 1
	Private Const CM_MANUAL As Integer = 2
	
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	Public Property Unit() As Integer
		Get
			Unit = m_Unit
		End Get
		Set(ByVal Value As Integer)
			m_Unit = Value
		End Set
	End Property
	Public Property LpNum() As Integer
		Get
			LpNum = m_Loop
		End Get
		Set(ByVal Value As Integer)
			m_Loop = Value
		End Set
	End Property
	''' <summary>
	''' Reads and writes lblName.Text directly, so the property and the caption cannot disagree.
	''' </summary>
	Public Property LpName() As String
		Get
			LpName = lblName.Text
		End Get
		Set(ByVal Value As String)
			lblName.Text = Value
		End Set
	End Property
	
	Public Property SP() As String
		Get
			SP = lblSP.Text
		End Get
		Set(ByVal Value As String)
			lblSP.Text = Value
		End Set
	End Property
	Public Property PV() As String
		Get
			PV = lblPV.Text
		End Get
		Set(ByVal Value As String)
			lblPV.Text = Value
		End Set
	End Property
	''' <summary>
	''' A fixed string, the same for every instance.
	''' </summary>
	Public ReadOnly Property Type() As String
		Get
			Type = "BF510SynopticGauge"
		End Get
	End Property
	
	Public Property Mode() As Integer
		Get
			Mode = m_Mode
		End Get
		Set(ByVal Value As Integer)
			m_Mode = Value
			' Recolouring happens only through this setter; Style has no visible effect.
			RefreshCaption()
		End Set
	End Property
	
	Public Property Style() As Integer
		Get
			Style = m_Style
		End Get
		Set(ByVal Value As Integer)
			m_Style = Value
		End Set
	End Property
	''' <summary>
	''' Off shows red with white text and manual shows blue with white. Any other value, including
	''' auto or an out-of-range number such as 7, shows green with black.
	''' </summary>
	Private Sub RefreshCaption()
		If m_Mode = CM_OFF Then
			lblName.BackColor = System.Drawing.Color.Red
			lblName.ForeColor = System.Drawing.Color.White
		ElseIf m_Mode = CM_MANUAL Then 
			lblName.BackColor = System.Drawing.Color.MediumBlue
			lblName.ForeColor = System.Drawing.Color.White
		Else 
			lblName.BackColor = System.Drawing.Color.LimeGreen
			lblName.ForeColor = System.Drawing.Color.Black
		End If
	End Sub
	
	Private Sub BF510SynCtrl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	End Sub
	
    ''' <summary>
    ''' Pins the tile at 60 by 40 whatever size a designer or layout requests. Changing the size
    ''' raises Resize again, and that call finds both values already set.
    ''' </summary>
    Private Sub SynDisplay_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Me.Width = 60
        Me.Height = 40
    End Sub
    ''' <summary>
    ''' Each label forwards its click as CtrlClick(Me), so the whole tile acts as one click target.
    ''' </summary>
    Private Sub lblName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblName.Click
        RaiseEvent CtrlClick(Me)
    End Sub
    Private Sub lblPV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblPV.Click
        RaiseEvent CtrlClick(Me)
    End Sub
    Private Sub lblPVL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblPVL.Click
        RaiseEvent CtrlClick(Me)
    End Sub
    Private Sub lblSP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSP.Click
        RaiseEvent CtrlClick(Me)
    End Sub
    Private Sub lblSPL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSPL.Click
        RaiseEvent CtrlClick(Me)
    End Sub
End Class
End Namespace
