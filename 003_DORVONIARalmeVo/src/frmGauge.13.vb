Imports System.ComponentModel
Imports B310CTRL.B310Ctrllib
Imports System.Data.SqlClient
Imports DORVONIA.NBSDB
Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Public Sub New()
        ' In Visual Basic, the base constructor call must be the first statement in the
        ' constructor.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent, so the flag is False once all designer controls exist. A
        ' Boolean field already starts as False, so this line only restates that default.
        TimerFlag = False

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. On the finalizer path
        ' (False), they may already be finalized and must not be touched.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form must be disposed on both paths, so this call stays outside the disposing
        ' check.
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer

#End Region

    ' $Description: Constant declaration
    ' $browser: constants for the sensor ( PV  reading from the sensor ) 

    ''' <summary>
    ''' Declared without an As clause, so these four fields are typed Object, not Color. They are
    ''' read once per form instance, when field initializers run after MyBase.New and before
    ''' InitializeComponent.
    ''' </summary>
    Dim clrCmdBack = clrInnerButtonBack
    Dim clrCmdFore = clrInnerButtonFore
    Dim clrCmdSelBack = clrInnerButtonSelBack
    Dim clrcmdSelFore = clrInnerButtonSelFore

    ''' <summary>
    ''' GraphicsUnit.Pixel fixes the text at 18 pixels. Unlike a point size, it does not scale with
    ''' screen DPI.
    ''' </summary>
    Public sHdwUdlFont As New System.Drawing.Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Pixel)
End Class
