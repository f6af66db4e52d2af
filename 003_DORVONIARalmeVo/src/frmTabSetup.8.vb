Imports System.Threading
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports DORVONIA.RalmeVo.Module1
Imports System.Management

Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form


    Private Sub frmTabSetup_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Only the hide transition does work here; showing is handled by the Activated handler,
        ' which restarts the timer this branch stops.
        If Not Me.Visible Then

            If (bChanged) Then
                Dim v As Integer = _
                    MsgBox(RM.Rs("SVCHG"), MsgBoxStyle.YesNo, lblUnitType.Text)
                If v = MsgBoxResult.Yes Then SaveSettings()
                ' Reset after either answer, so declining discards the pending edits as far as
                ' this tab is concerned.
                bChanged = False
            End If
            If frmWait IsNot Nothing Then
                frmWait.Close()
                frmWait = Nothing
            End If
            Timer1.Stop()
            Timer1.Enabled = False
        End If
    End Sub


    Private Sub frmTabSetup_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Take the current unit each activation and reload its values before the timer resumes.
        miUnitNumber = UnitNumber
        ChangeUnitUpdate(miUnitNumber)
        Timer1.Enabled = True
        Timer1.Start()
    End Sub


    Private Sub btnClrErrs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClrErrs.Click
        Dim intStationIndex As Integer
        Dim intModuleIndex As Integer

        ' Fixed bounds give up to 4 stations with 8 modules each, so at most 32 modules are reset;
        ' missing controllers or modules are skipped rather than failing.
        For intStationIndex = 0 To 3

            If Not objController(intStationIndex) Is Nothing Then
                For intModuleIndex = 0 To 7

                    If Not objController(intStationIndex).HdwModules(intModuleIndex) Is Nothing Then
                        objController(intStationIndex).HdwModules(intModuleIndex).GoodCount = 0
                        objController(intStationIndex).HdwModules(intModuleIndex).ErrorCount = 0
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub btnSetCompName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCompName.Click

        ' An empty name is ignored, so no rename, commit or restart happens.
        If StrComp(txtCompName.Text, "") <> 0 Then

            Dim bRetVal As Boolean
            Dim vol_Path As String
            Dim vol_Handle As Integer
            Dim vol_NameArray(40) As Byte

            bRetVal = SetComputerName(txtCompName.Text)

            If bRetVal Then
                MsgBox("The Master Station name has been changed.  The system will restart to complete the change.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Process Control")
                ' The bus thread is paused before the bus object is disposed.
                If Not objControlBus Is Nothing Then
                    objControlBus.PauseBusCommThread = True
                    objControlBus.Dispose()
                End If

                ' The volume path is turned into a 41-byte array, which is the form
                ' EwfMgrOpenProtected is called with here.
                vol_Path = "\\.\C:"
                BuildUnicodeArray(vol_Path, vol_NameArray)
                'open an EWF volume
                vol_Handle = EwfMgrOpenProtected(vol_NameArray)
                ' A handle of -1 ends the handler after the name was already set, so neither the
                ' overlay commit nor the restart takes place.
                If vol_Handle = -1 Then
                    MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                    Exit Sub
                End If
                'commit the EWF volume
                If Not EwfMgrCommit(vol_Handle) Then MsgBox("EWF Commit Failed.")
                'close the EWF volume
                bRetVal = EwfMgrClose(vol_Handle)

                Thread.Sleep(1000)

                ' After the reboot request both forms are closed and End stops the process, so
                ' nothing after this handler runs.
                RebootComputer()
                Me.Close()
                MainForm.Close()
                End
            End If
        End If
    End Sub

    Private Sub txtCompName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompName.Click

        Try
            Dim strPrevName As String

            Dim objKeyboard As New frmkbd
            ' The text before the keyboard dialog is kept so that a change can be detected once
            ' the modal dialog returns.
            strPrevName = txtCompName.Text
            objKeyboard.Visible = False
            objKeyboard.SetMasterCtl(txtCompName)
            objKeyboard.SetExistingValue("Master Station Name", txtCompName.Text)
            objKeyboard.ShowDialog()
            objKeyboard.Dispose()

            ' A changed name turns the button red and enables it, showing that a rename is pending
            ' until it is pressed.
            If StrComp(txtCompName.Text, strPrevName) <> 0 Then
                btnSetCompName.BackColor = Color.Red
                btnSetCompName.Enabled = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:ChgCompName")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ErrorMsg, LogTargets.All, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtUnitID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUnitID.Click
        Dim objInputNumber As New frmInNumber
        objInputNumber.Visible = False

        'Set input properties before making visible to parent
        objInputNumber.SetMasterCtl(txtUnitID)
        ' The allowed address range depends on the SCADA mode: with index 0 a value of 50 is
        ' accepted (0 to 98), while with any other index the range is 0 to 31.
        objInputNumber.SetUnitLoop(0, 255)

        If cmbSCADAMode.SelectedIndex = 0 Then
            objInputNumber.SetLimits(0, 98)
        Else
            objInputNumber.SetLimits(0, 31)
        End If

        objInputNumber.IsPump(False)
        objInputNumber.SetExistingValue("Unit Multidrop Address", txtUnitID.Text)
        objInputNumber.SetChangeItem(255)

        'Display and wait for the child window to close
        objInputNumber.ShowDialog()

        ' Runs after every close of the dialog, whether or not the address changed.
        SetupSCADAInterface()
    End Sub

    Private Sub txtUnitID_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUnitID.MouseMove
        ' Clearing the selection on each mouse move keeps the text from being highlighted; editing
        ' goes through the number dialog.
        txtUnitID.SelectionLength = 0
    End Sub

    Private Sub RefreshIPAddr()
        Dim ipAddr() As String

        Try

            ' Slots 0, 1 and 2 hold the IP address, the gateway and the subnet; a slot with no
            ' value shows a placeholder instead.
            ipAddr = GetMgmtTCPIPInfo()
            If ipAddr(0) IsNot Nothing Then
                txtIP.Text = ipAddr(0)
            Else
                txtIP.Text = "000.000.000.000"
            End If
            If ipAddr(1) IsNot Nothing Then
                txtDG.Text = ipAddr(1)
            Else
                txtDG.Text = "000.000.000.000"
            End If
            If ipAddr(2) IsNot Nothing Then
                txtSN.Text = ipAddr(2)
            Else
                ' The missing-subnet placeholder differs from the all-zero one used for the
                ' address and the gateway.
                txtSN.Text = "255.255.255.255"
            End If

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Gets TCP/IP info using .NET and returns an array of 3 string values; subscripted 0,1,2 as:
    ''' 
    '''   0 = IPAddress
    '''   1 = DefaultIPGateway
    '''   2 = IPSubnet
    ''' 
    ''' If all else fails, returns Nothing.
    ''' </summary>
    ''' <returns>Collection of TCP/IP info</returns>
    Private Function GetMgmtTCPIPInfo() As String()
        Dim mO As ManagementObject = Nothing

        Try
            ' Three slots, indexes 0 to 2.
            Dim sTCPIP(2) As String
            ' Only adapters with IP enabled are queried.
            Dim s As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")

            ' The function returns inside the loop, so only the first adapter enumerated is
            ' reported; later adapters are never read.
            For Each mO In s.Get()
                If mO("IPAddress") Is Nothing Then
                    sTCPIP(0) = CStr(mO("IPAddress"))
                Else
                    ' WMI gives these properties as string arrays; only the first entry of each is
                    ' kept.
                    Dim saIP As String() = CType(mO("IPAddress"), String())
                    sTCPIP(0) = saIP(0)
                End If

                If mO("DefaultIPGateway") Is Nothing Then
                    sTCPIP(1) = CStr(mO("DefaultIPGateway"))
                Else
                    Dim saIP As String() = CType(mO("DefaultIPGateway"), String())
                    sTCPIP(1) = saIP(0)
                End If

                If mO("IPSubnet") Is Nothing Then
                    sTCPIP(2) = CStr(mO("IPSubnet"))
                Else
                    Dim saIP As String() = CType(mO("IPSubnet"), String())
                    sTCPIP(2) = saIP(0)
                End If
                Return sTCPIP
            Next
        Catch MOException As ManagementException

            MessageBox.Show(("An error occurred while querying for WMI data: " + MOException.Message))

        End Try
        ' Reached when no IP-enabled adapter exists or the query failed.
        Return Nothing

    End Function


End Class
