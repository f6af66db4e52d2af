' Declares one part of a Windows Forms window that shows a synoptic display built from labels,
' picture boxes, BF510SynCtrl gauge controls, BF510Valve controls and two timers. Each control
' sits in a Friend WithEvents field, so event handlers elsewhere in the partial class can attach
' through Handles clauses. The constructor runs the designer setup first and then passes the
' finished form to PositionScreen. Dispose releases the components container before the base form
' cleans up. Private fields hold per-form state, such as gauge and valve collections, a step
' counter and circulation pump values.
Option Strict Off
Option Explicit On 

Partial Public Class BF510Synoptic
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new instance to one moves any Handles-bound
    ''' handlers to the new control and detaches them from the old one.
    ''' </summary>
    Friend WithEvents synAgit As BF510SynCtrl
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents synExHtr As BF510SynCtrl
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents synPress As BF510SynCtrl
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents synVol As BF510SynCtrl
    Friend WithEvents picAN1 As System.Windows.Forms.PictureBox
    Friend WithEvents synP1 As BF510SynCtrl
    Friend WithEvents synP2 As BF510SynCtrl
    Friend WithEvents synP3 As BF510SynCtrl
    Friend WithEvents lblOvlMix As System.Windows.Forms.Label
    Friend WithEvents lblAir As System.Windows.Forms.Label
    Friend WithEvents lblOvlLine As System.Windows.Forms.Label
    Friend WithEvents picGasOvlFilt As System.Windows.Forms.PictureBox
    Friend WithEvents picMotor As System.Windows.Forms.PictureBox
    Friend WithEvents picCircPump As System.Windows.Forms.PictureBox
    Friend WithEvents valTY6A As BF510Valve
    Friend WithEvents LabelFY23 As System.Windows.Forms.Label
    Friend WithEvents valFY23A As BF510Valve
    Friend WithEvents synAir As BF510SynCtrl
    Friend WithEvents valTY5H As BF510Valve
    Friend WithEvents valTY35C As BF510Valve
    Friend WithEvents valTY5M As BF510Valve
    Friend WithEvents valTY5K As BF510Valve
    Friend WithEvents valFY23B As BF510Valve
    Friend WithEvents valTY5A As BF510Valve
    Friend WithEvents valTY5L As BF510Valve
    Friend WithEvents valTY35B As BF510Valve
    Friend WithEvents valTY35A As BF510Valve
    Friend WithEvents valTY5B As BF510Valve
    Friend WithEvents valTY17A As BF510Valve
    Friend WithEvents valTY4A As BF510Valve
    Friend WithEvents synpH2 As BF510SynCtrl
    Friend WithEvents valTY5E As BF510Valve
    Friend WithEvents valFY2B As BF510Valve
    Friend WithEvents valTY5C As BF510Valve
    Friend WithEvents valTY24A As BF510Valve
    Friend WithEvents valTY5N As BF510Valve
    Friend WithEvents valFY3A As BF510Valve
    Friend WithEvents valPY7B As BF510Valve
    Friend WithEvents synOvlFlo As BF510SynCtrl
    Friend WithEvents synRedox As BF510SynCtrl
    Friend WithEvents synDO2 As BF510SynCtrl
    Friend WithEvents synDO As BF510SynCtrl
    Friend WithEvents synTemp As BF510SynCtrl
    Friend WithEvents synCO2 As BF510SynCtrl
    Friend WithEvents picP2 As System.Windows.Forms.PictureBox
    Friend WithEvents picP1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so a handler can update the labels, gauges
    ''' and valves here directly without marshalling through Invoke.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents synN2 As BF510SynCtrl
    Friend WithEvents picAN4 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents synO2 As BF510SynCtrl
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLv2 As System.Windows.Forms.Label
    Friend WithEvents picAN2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents synpH1 As BF510SynCtrl
    Friend WithEvents synGasFlo As BF510SynCtrl
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLv1 As System.Windows.Forms.Label
    Friend WithEvents picAN3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents picP3 As System.Windows.Forms.PictureBox

#End Region

#Region "Fermenter Synoptic Forms"
    ''' <summary>
    ''' Integer fields start at 0 when no initializer is given, so Unit reads as 0 until something
    ''' assigns it.
    ''' </summary>
    Private Unit As Integer
    Private AnStep As Integer = 0
    ''' <summary>
    ''' These are Microsoft.VisualBasic Collection objects, which are one-based, and both fields
    ''' stay Nothing until they are assigned; enumerating or indexing either one before that throws
    ''' a NullReferenceException.
    ''' </summary>
    Private mSynGauges As Collection
    Private mValves As Collection
    ''' <summary>
    ''' The module and device values have no initializer and start at 0, while the prime count is
    ''' set to 0 explicitly below.
    ''' </summary>
    Private mCircPumpMod As Integer
    Private mCircPumpDev As Integer
    Private mCircPrimeCnt As Integer = 0

    ''' <summary>
    ''' A Dim at class level declares a private field, so both flags are private to the form like
    ''' the fields above, and both start False.
    ''' </summary>
    Dim Timer1Flag As Boolean = False
    Dim Timer2Flag As Boolean = False

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent has to run before PositionScreen so that the WithEvents fields already
    ''' hold live controls when the form is handed over. Swapping the order would pass a form whose
    ''' controls have not been created yet.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        PositionScreen(Me)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing argument is False when the call comes from the finalizer, so the component
        ' container is released only on an explicit Dispose call, when touching managed objects is
        ' still valid.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whichever way disposing is set, so the form's own window handle and
        ' child controls are always released.
        MyBase.Dispose(disposing)
    End Sub
#End Region
End Class
