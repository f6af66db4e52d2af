Option Explicit On
Imports System.Threading
Imports System.IO.Ports
Imports System.Data.OleDb

Imports NBSXMLTags.NBSXMLXPATH
Imports AppLib.OmniLibrary
Imports System.ComponentModel

Partial Public Class frmService
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Runs the base Form constructor first and then InitializeComponent, which creates every
    ''' control field declared below. Until that call returns those fields are Nothing, so any setup
    ''' that reads or wires a control must come after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each control field is declared WithEvents, so a method with a Handles clause for it is
    ''' attached when InitializeComponent assigns the field, and detached if the field is later
    ''' reassigned. Friend access lets other code in the same assembly reach these controls
    ''' directly.
    ''' </summary>
    Friend WithEvents btnGS2 As System.Windows.Forms.Button
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    ''' <summary>
    ''' A GroupBox is a container, so the buttons and labels placed inside it move, hide and show
    ''' with it. When the box is disabled, its children also act as disabled whatever their own
    ''' Enabled value is.
    ''' </summary>
    Friend WithEvents grpVSPumps As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    ''' <summary>
    ''' On and Off buttons are separate controls rather than one toggle. The labels next to them are
    ''' plain Label controls, so they show only text that code writes into them.
    ''' </summary>
    Friend WithEvents btnS7On As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents lblFSP3Out As System.Windows.Forms.Label
    Friend WithEvents grpFSPumps As System.Windows.Forms.GroupBox
    Friend WithEvents btnP3On As System.Windows.Forms.Button
    Friend WithEvents btnP3Off As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents grpGasMix As System.Windows.Forms.GroupBox
    Friend WithEvents lblFSP2Out As System.Windows.Forms.Label
    Friend WithEvents btnP2On As System.Windows.Forms.Button
    Friend WithEvents btnP2Off As System.Windows.Forms.Button
    Friend WithEvents grpOvlMix As System.Windows.Forms.GroupBox
    Friend WithEvents lblFSP1Out As System.Windows.Forms.Label
    Friend WithEvents lblFSP3 As System.Windows.Forms.Label
    Friend WithEvents grpTMFC As System.Windows.Forms.GroupBox
    Friend WithEvents lblFSP2 As System.Windows.Forms.Label
    Friend WithEvents btnSGO2 As System.Windows.Forms.Button
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread through the message loop. A
    ''' handler can therefore write label text without Invoke. Ticks never overlap, but a slow
    ''' handler freezes the screen and holds back later ticks until it returns.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents lblFSP1 As System.Windows.Forms.Label
    Friend WithEvents btnSGCO2 As System.Windows.Forms.Button
    Friend WithEvents btnP1On As System.Windows.Forms.Button
    Friend WithEvents btnP1Off As System.Windows.Forms.Button
    Friend WithEvents btnS7Off As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents btnSGAir As System.Windows.Forms.Button
    Friend WithEvents btnOGOff As System.Windows.Forms.Button
    Friend WithEvents btnOGCO2 As System.Windows.Forms.Button
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents btnOGN2 As System.Windows.Forms.Button
    Friend WithEvents btnOGO2 As System.Windows.Forms.Button
    Friend WithEvents btnOGAir As System.Windows.Forms.Button
    Friend WithEvents lblSO8Out As System.Windows.Forms.Label
    Friend WithEvents lblSO7Out As System.Windows.Forms.Label
    Friend WithEvents lblSO7 As System.Windows.Forms.Label
    Friend WithEvents btnS8On As System.Windows.Forms.Button
    Friend WithEvents lblSO6Out As System.Windows.Forms.Label
    Friend WithEvents btnSGOff As System.Windows.Forms.Button
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents btnGS3 As System.Windows.Forms.Button
    Friend WithEvents btnS6On As System.Windows.Forms.Button
    Friend WithEvents btnGS1 As System.Windows.Forms.Button
    ''' <summary>
    ''' The setpoint, output and PV labels are plain Label controls with nothing bound to them, so
    ''' they change only when code assigns their Text.
    ''' </summary>
    Friend WithEvents lblVSSP1 As System.Windows.Forms.Label
    Friend WithEvents btnS8Off As System.Windows.Forms.Button
    Friend WithEvents lblVSOU1 As System.Windows.Forms.Label
    Friend WithEvents lblVSSP2 As System.Windows.Forms.Label
    Friend WithEvents lblVSOU2 As System.Windows.Forms.Label
    Friend WithEvents lblG1PV As System.Windows.Forms.Label
    Friend WithEvents lblG1SP As System.Windows.Forms.Label
    Friend WithEvents lblG1OU As System.Windows.Forms.Label
    Friend WithEvents lblG2PV As System.Windows.Forms.Label
    Friend WithEvents lblG2SP As System.Windows.Forms.Label
    Friend WithEvents lblG2OU As System.Windows.Forms.Label
    Friend WithEvents lblG3PV As System.Windows.Forms.Label
    Friend WithEvents lblG3SP As System.Windows.Forms.Label
    Friend WithEvents lblG3OU As System.Windows.Forms.Label
    Friend WithEvents lblG4PV As System.Windows.Forms.Label
    Friend WithEvents lblG4SP As System.Windows.Forms.Label
    Friend WithEvents lblG4OU As System.Windows.Forms.Label
    Friend WithEvents lblSO1 As System.Windows.Forms.Label
    Friend WithEvents btnS1Off As System.Windows.Forms.Button
    Friend WithEvents btnS1On As System.Windows.Forms.Button
    Friend WithEvents lblSO1Out As System.Windows.Forms.Label
    Friend WithEvents lblSO2 As System.Windows.Forms.Label
    Friend WithEvents btnS2Off As System.Windows.Forms.Button
    Friend WithEvents btnS2On As System.Windows.Forms.Button
    Friend WithEvents lblSO2Out As System.Windows.Forms.Label
    Friend WithEvents lblSO3 As System.Windows.Forms.Label
    Friend WithEvents btnS3Off As System.Windows.Forms.Button
    Friend WithEvents btnS3On As System.Windows.Forms.Button
    Friend WithEvents lblSO3Out As System.Windows.Forms.Label
    Friend WithEvents lblSO4 As System.Windows.Forms.Label
    Friend WithEvents btnS4Off As System.Windows.Forms.Button
    Friend WithEvents btnS4On As System.Windows.Forms.Button
    Friend WithEvents lblSO8 As System.Windows.Forms.Label
    Friend WithEvents lblSO4Out As System.Windows.Forms.Label
    Friend WithEvents lblSO5 As System.Windows.Forms.Label
    Friend WithEvents btnS5Off As System.Windows.Forms.Button
    Friend WithEvents btnS5On As System.Windows.Forms.Button
    Friend WithEvents lblSO5Out As System.Windows.Forms.Label
    Friend WithEvents lblSO6 As System.Windows.Forms.Label
    Friend WithEvents btnS6Off As System.Windows.Forms.Button
    Friend WithEvents btnSGN2 As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Called with disposing True from an explicit Dispose or Close, and with False from the
    ''' finalizer. Only the True path touches managed objects, because on the finalizer path they
    ''' may already have been finalized.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components stays Nothing unless something assigns a container to it. The check
            ' avoids a NullReferenceException when the form holds no such components.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so that Form can release its window handle and dispose its child
        ' controls, including every control field above.
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' Has no initializer, so it starts at 0 like any Integer field. It is an instance field, so
    ''' each frmService carries its own value.
    ''' </summary>
    Private mUnit As Integer
    ''' <summary>
    ''' Starts at 0 for every new frmService. An offset from an earlier instance of the form does
    ''' not carry over when a new one opens.
    ''' </summary>
    Private mSterOffset As Integer = 0
    ''' <summary>
    ''' Has no initializer, so it starts False on each new instance.
    ''' </summary>
    Private mMsgFlag As Boolean
    ''' <summary>
    ''' The explicit False matches the Boolean default. Like the other fields here it is per
    ''' instance and not Shared.
    ''' </summary>
    Private TimerFlag As Boolean = False

End Class
