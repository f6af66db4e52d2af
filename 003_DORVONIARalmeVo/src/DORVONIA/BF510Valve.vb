' Shows a two-state valve indicator as a fixed-size control whose picture picV is colored from two
' settings, ValveOn and Action, and passes clicks on that picture to the host through CtrlClick.
' Setting either ValveOn or Action re-runs SetBackColor, so the color always follows the latest
' pair. ModNum and DevNum are only stored here.
Option Explicit On 

Imports DORVONIA.RalmeVo
Imports System.ComponentModel
Namespace Global.DORVONIA
Partial Public Class BF510Valve

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Event CtrlClick()

    Public ReadOnly Property Type() As String
        Get
            Type = "BF510Valve"
        End Get
    End Property

    Private mValveState As Boolean = False
    Public Property ValveOn() As Boolean
        Get
            ValveOn = mValveState
        End Get
        Set(ByVal Value As Boolean)
            mValveState = Value
            SetBackColor()

        End Set
    End Property

    Private mAction As String = "NC"
    Public Property Action() As String
        Get
            Action = mAction
        End Get
        Set(ByVal Value As String)
            ' UCase makes the match case-insensitive, and any other text, including an empty
            ' string, falls back to NC, so mAction only ever holds NO or NC.
            If UCase(Value) = "NO" Then
                mAction = "NO"
            Else
                mAction = "NC"
            End If
            SetBackColor()
        End Set
    End Property

    Private m_ModNum As Integer
    Public Property ModNum() As Integer
        Get
            Return m_ModNum
        End Get
        Set(ByVal Value As Integer)
            m_ModNum = Value
        End Set
    End Property

    Private m_DevNum As Integer
    Public Property DevNum() As Integer
        Get
            Return m_DevNum
        End Get
        Set(ByVal Value As Integer)
            m_DevNum = Value
        End Set
    End Property

    Private Sub SetBackColor()
        ' Green when ValveOn is True with NC or False with NO, red otherwise; for example ValveOn
        ' False with the default NC gives red.
        If (mValveState And mAction = "NC") Or (Not mValveState And mAction = "NO") Then
            picV.BackColor = Color.LimeGreen
        Else
            picV.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Any resize, whether from the designer or the host's layout, is overridden by forcing the
    ''' size back to 25 by 22.
    ''' </summary>
    Private Sub BF510Valve_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Width = 25
        Me.Height = 22
    End Sub

    Private Sub picV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picV.Click
        RaiseEvent CtrlClick()
    End Sub
End Class
End Namespace
