Partial Class frmCasc1
    Inherits System.Windows.Forms.Form

    'Windows Form Designer generated code

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMaxOut As System.Windows.Forms.Label
    Friend WithEvents lblMaxSet As System.Windows.Forms.Label
    Friend WithEvents lblMinOut As System.Windows.Forms.Label
    Friend WithEvents lblMinSet As System.Windows.Forms.Label
    Friend WithEvents lblLoop As System.Windows.Forms.Label
    Friend WithEvents lblEnable As System.Windows.Forms.Label
    Friend WithEvents cboLpFrom As System.Windows.Forms.ComboBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblCascFrom As System.Windows.Forms.Label
    Friend WithEvents cmdActive5 As System.Windows.Forms.Button
    Friend WithEvents txtMaxOut5 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinOut5 As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSet5 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinSet5 As System.Windows.Forms.TextBox
    Friend WithEvents cboLp5 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdActive1 As System.Windows.Forms.Button
    Friend WithEvents txtMaxOut1 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinOut1 As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSet1 As System.Windows.Forms.TextBox
    Friend WithEvents cboLp1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtMinSet1 As System.Windows.Forms.TextBox
    Friend WithEvents Pnlcasc As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdActive2 As System.Windows.Forms.Button
    Friend WithEvents txtMaxOut2 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinOut2 As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSet2 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinSet2 As System.Windows.Forms.TextBox
    Friend WithEvents cboLp2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdActive3 As System.Windows.Forms.Button
    Friend WithEvents txtMaxOut3 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinOut3 As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSet3 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinSet3 As System.Windows.Forms.TextBox
    Friend WithEvents cboLp3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdActive4 As System.Windows.Forms.Button
    Friend WithEvents txtMaxOut4 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinOut4 As System.Windows.Forms.TextBox
    Friend WithEvents txtMinSet4 As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSet4 As System.Windows.Forms.TextBox
    Friend WithEvents cboLp4 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel

    Private Const MINSET As Integer = 30

    Private clrCmdBack As Object = Globals.clrInnerButtonBack
    Private clrCmdFore As Object = Globals.clrInnerButtonFore
    Private clrCmdSelBack As Object = Globals.clrInnerButtonSelBack
    Private clrcmdSelFore As Object = Globals.clrInnerButtonSelFore
    Private AllCasc(MAXOUT - 1) As LpItems
    Private WrkgUnit As Integer
    Private casc(MAXOUT - 1, 4) As LpItems
    Private objFrom As LpItems = New LpItems()
    Private objTemp As LpItems = New LpItems()
    Private objLoops(4) As LpItems
    Private sLabels(6) As String
    Private iLpFrom As Integer = MAXSET
    Private iLp1 As Integer = MAXSET
    Private ilp2 As Integer = MAXSET
    Private ilp3 As Integer = MAXSET
    Private ilp4 As Integer = MAXSET
    Private ilp5 As Integer = MAXSET
    Private bCascDirty(4) As Boolean
End Class
