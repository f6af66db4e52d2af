' Shows the serial settings for a SCADA mode in a small dialog that is centred on an 800 by 600
' area when it loads. SetLabel fills the label from the mode name, and the OK button closes the
' form.
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Partial Public Class frmLockInfo
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub frmLockInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Integer division centres the form on a fixed 800 by 600 area rather than the actual
        ' screen, so a form 400 wide gets Left 200.
        Me.Left = (800 - Me.Width) \ 2
        Me.Top = (600 - Me.Height) \ 2
    End Sub

    ''' <summary>
    ''' Only the exact strings "AFS" and "Modbus" match; any other mode leaves CommMsg unset.
    ''' </summary>
    Public Sub SetLabel(ByVal Mode As String)
        Dim CommMsg As String

        If Mode = "AFS" Then
            CommMsg = "SCADA Mode is AFS" & vbCrLf & vbCrLf
            CommMsg = CommMsg & "         Baud Rate:  9600" & vbCrLf
            CommMsg = CommMsg & "         Parity:          Even" & vbCrLf
            CommMsg = CommMsg & "         Word Length:    8" & vbCrLf
            CommMsg = CommMsg & "         Stop Bits:          2" & vbCrLf
        ElseIf Mode = "Modbus" Then
            CommMsg = "SCADA Mode is Modbus" & vbCrLf & vbCrLf
            CommMsg = CommMsg & "         Baud Rate:  19200" & vbCrLf
            CommMsg = CommMsg & "         Parity:          None" & vbCrLf
            CommMsg = CommMsg & "         Word Length:    8" & vbCrLf
            CommMsg = CommMsg & "         Stop Bits:          1" & vbCrLf
        End If

        ' For an unmatched mode this assigns Nothing, which leaves the label blank.
        lblCommSettings.Text = CommMsg
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
End Namespace
