' Drives the setup tab. It swaps the main form's MDI child, toggles the status display, resets
' per-module counters, and tracks unsaved option changes. Those changes are offered for saving
' when the tab is hidden. It can also rename the computer, commit the protected C: volume and
' reboot. It shows the first IP-enabled adapter's address, gateway and mask read through WMI, and
' scans removable drives for a maintenance key file. bChanged links the checkbox handlers, which
' set it, with VisibleChanged, which reads and clears it; Activated also clears it after reloading
' the unit.
Imports System.Management
Imports B310CTRL

Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

#Region "Local Forms"

    '*********************************
    '* LOCAL FORMS
    '*

#End Region

#Region "BOOLEANS"

    '********************
    '* BOOLEANS
    '*


#End Region

#Region "INTEGERS"


    '********************
    '* INTEGERS
    '*

#End Region


    '***********************************************************************************************
    '	Maintenance Key present
    '		Looks for the maintenance key on removable drives other than A, C and D
    '		Updated on 5/16/06
    '***********************************************************************************************
    ' Purpose : Indicates if maintenance key is present
    ' Inputs  : none
    ' Returns : indicates success or failure (Boolean) 


    ' File = NBSCTLV2.VBP
    ' Function = MaintKeyPresent
    ' Date = 5/16/2006


    Private Function MaintKeyPresent() As Boolean

        ' Only indices 0 to 255 of this buffer are filled and checked.
        Dim MaintKeyArray(512) As Byte
        Dim BytesRead As Integer
        Dim ix As Integer
        Dim mFSDevice As IO.FileStream
        Try
            ' Cleared first so a failed search leaves no stale path; it is set only when a key
            ' passes the check.
            Globals.MaintKeyFile = ""
            For Each libDrive As String In IO.Directory.GetLogicalDrives()
                If GetDriveType(libDrive) = 2 Then ' Removable Disks
                    ' Roots come from GetLogicalDrives in the form "E:\", so the excluded letters
                    ' are compared with their trailing backslash.
                    If Not libDrive = "C:\" And Not libDrive = "D:\" And Not libDrive = "A:\" Then
                        ' Now try file open for each possible key drive label
                        Try

                            ' FileMode.Open needs the file to exist; any open or read failure on
                            ' this drive falls to the empty inner Catch, and the loop moves to the
                            ' next drive.
                            mFSDevice = IO.File.Open(libDrive & "MaintFolder\MaintKey.lic", IO.FileMode.Open)
                            BytesRead = mFSDevice.Read(MaintKeyArray, 0, 256)

                            ' A valid key holds a descending pattern where byte ix equals 255 -
                            ' ix, so byte 0 is 255, byte 1 is 254 and byte 255 is 0. The first
                            ' mismatch closes the stream and jumps to contits to try the next
                            ' drive.
                            For ix = 0 To 255
                                If MaintKeyArray(ix) <> (255 - ix) Then
                                    'This is not the key - try next drive
                                    mFSDevice.Close()
                                    GoTo contits
                                End If
                            Next ix
                            mFSDevice.Close()
                            ' The first matching drive wins, and its full key path is stored in
                            ' the shared MaintKeyFile.
                            MaintKeyFile = libDrive & "MaintFolder\MaintKey.lic"
                            Return True

                        Catch excpt As Exception
                        End Try
' The jump target sits inside the loop body, so a rejected key falls through to Next and the
' search continues.
contits:
                    End If
                End If

            Next

            ' Reached when no removable drive holds a matching key.
            Return False

        Catch MyErr As Exception
            ' A failure while enumerating drives is reported the same way as no key found.
            Return False

        Finally
        End Try

    End Function

    ''' <summary>
    ''' Replaces the current MDI child with a new service form for this unit. The old form is
    ''' closed, disposed and released first, so CurrentForm only ever tracks one child.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If Not CurrentForm Is Nothing Then
                CurrentForm.Close()
                CurrentForm.Dispose()
                CurrentForm = Nothing
                GC.Collect()
            End If

            Dim FS As New frmService
            FS.MdiParent = MainForm
            FS.Visible = False
            ' Unit is assigned before Show, so the form already has its unit when it first
            ' appears.
            FS.Unit = miUnitNumber
            FS.Show()

            CurrentForm = FS
            MainForm.ChangeScreenDisp(RM.Rs("Service Screen"))
            CurrentScreen = 10     ' Service screen
        Catch MyErr As Exception
            MsgBox(MyErr.Message & ControlChars.CrLf & ControlChars.CrLf & MyErr.StackTrace, MsgBoxStyle.Critical, "ERROR:frmTabSetup-ShowServiceScreen")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The caption doubles as the toggle state: it is compared to choose show or hide, then
    ''' swapped, so changing the caption text elsewhere changes what this button does.
    ''' </summary>
    Private Sub btnStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus.Click
        If btnStatus.Text = "Show Status" Then
            MainForm.ShowStatus()
            btnStatus.Text = "Hide Status"
        Else
            MainForm.HideStatus()
            btnStatus.Text = "Show Status"
        End If

    End Sub

    ''' <summary>
    ''' Runs when the tab is hidden. Unsaved option changes raise a yes/no prompt, and bChanged is
    ''' cleared whether or not the user saves, so the prompt appears once per set of edits. The wait
    ''' form and Timer1 are shut down to match the start in Activated.
    ''' </summary>
    Private Sub frmTabSetup_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then
            Dim ret As Integer
            If bChanged = True Then
                ret = MsgBox(RM.Rs("SVCHG"), MsgBoxStyle.YesNo, lblUnitType.Text)
                If ret = MsgBoxResult.Yes Then
                    SaveSettings()
                End If
                bChanged = False
            End If

            If Not frmWait Is Nothing Then
                frmWait.Close()
                frmWait = Nothing
            End If
            Timer1.Stop()
            Timer1.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Reloads the current unit each time the form is activated, then restarts Timer1.
    ''' </summary>
    Private Sub frmTabSetup_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        miUnitNumber = UnitNumber
        Call ChangeUnitUpdate(miUnitNumber)

        Timer1.Enabled = True
        Timer1.Start()
        tabSetup.Visible = True
        ' Cleared after ChangeUnitUpdate, so checkbox events raised while loading the unit are not
        ' counted as user edits.
        bChanged = False

        ' The last-restart notice and its clear button stay visible on every activation until
        ' btnClrRst sets RestartAck.
        If RestartAck = False Then
            lblLastRestart.Text = "Last Restart: " & CStr(LastRestartTime)
            lblLastRestart.Visible = True
            btnClrRst.Visible = True
        Else
            lblLastRestart.Visible = False
            btnClrRst.Visible = False
        End If


    End Sub


    '--------------------------------------------------------------------------------------
    '	Clear CPC Error Events
    '		This method clears all CPCs errors
    '		Updated on 4/28/03 - handles microswitch errors with this command
    '--------------------------------------------------------------------------------------
    '*******************************************************************************************
    ' Subroutine : CPCClearError
    ' Purpose  : clears CPC errors
    ' Inputs   : none
    ' Returns  : none


    '*******************************************************************************************

    Private Sub btnClrErrs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClrErrs.Click
        Dim c As Integer
        Dim h As Integer


        ' Walks every controller slot and every module slot, skipping empty ones, and zeroes both
        ' counters. For example, with gMaxNumUnits 4 and MAX_NUM_MODULES 8, up to 32 modules are
        ' reset.
        For c = 0 To gMaxNumUnits - 1
            If objController(c) Is Nothing = False Then
                For h = 0 To MAX_NUM_MODULES - 1
                    If objController(c).HdwModules(h) Is Nothing = False Then
                        objController(c).HdwModules(h).GoodCount = 0
                        objController(c).HdwModules(h).ErrorCount = 0
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Owner-draw handler that paints each item as bold white text on a blue rectangle. The font
    ''' and brushes are created per call and disposed at the end, even when nothing is drawn.
    ''' </summary>
    Private Sub NewHardware_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles NewHardware.DrawItem
        Dim font1 As New Font("Arial", 9, FontStyle.Bold)
        Dim br2 As System.Drawing.Brush = New SolidBrush(Color.White)
        Dim br3 As System.Drawing.Brush = New SolidBrush(Color.Blue)
        Dim txt As String
        Dim rect As Rectangle
        ' DrawItem can be raised with index -1, for example for an empty list, so this check
        ' guards both GetItemRectangle and the Items lookup.
        If e.Index >= 0 And e.Index < NewHardware.Items.Count Then
            ' sender is late-bound here and must be the list control that owns the items.
            rect = sender.GetItemRectangle(e.Index)
            e.Graphics.FillRectangle(br3, rect)
            txt = NewHardware.Items(e.Index)
            e.Graphics.DrawString(txt, font1, br2, rect.Left + 2, rect.Top)
        End If
        font1.Dispose()
        br2.Dispose()
        br3.Dispose()
    End Sub

    Private Sub btnTrend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrend.Click
        MainForm.ChangeScreen(3)     ' Trends screen
    End Sub


    '--------------------------------------------------------------------------------------
    '	Set Compname
    '		This function sets QUAVOVEX_Master name
    '		Updated on 4/09/03
    '		Updated ChgCompName to do complete reboot on 4/09/03
    '		Updated ChgCompName to eliminate MON file read (no longer needed) on 4/7/06
    '--------------------------------------------------------------------------------------
    '*******************************************************************************************
    ' Subroutine : ChgCompName
    ' Purpose  : changes the computer name, commits it and reboots
    ' Inputs   : none
    ' Returns  : none


    '*******************************************************************************************
    Private Sub btnSetCompName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCompName.Click
        Dim ret As Boolean

        ' An empty name is ignored, and the restart sequence runs only if SetComputerName reports
        ' success.
        If txtCompName.Text <> "" Then
            If SetComputerName(txtCompName.Text) Then
                MsgBox("The Master Station name has been changed.  The system will restart to complete the change.", MsgBoxStyle.Information, "QUAVOVEX Process Control")

                Dim drivePath As String = "\\.\C:"
                Dim pszDrivePath(40) As Byte   ' array to hold unicode chr/chr0 drive path including NUL terminator
                Dim hVolume As Integer         ' handle to open volume

                ' Fills the byte buffer from drivePath. The six characters of \\.\C: plus the
                ' terminator take 14 bytes, within the 41-byte array.
                BuildUnicodeArray(drivePath, pszDrivePath)

                hVolume = EwfMgrOpenProtected(pszDrivePath)

                ' On failure the routine stops before the bus is disposed, so no reboot happens
                ' and the program keeps running.
                If hVolume = -1 Then
                    MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                    Exit Sub
                End If

                ' The bus thread is paused and the bus disposed before the commit, so no bus
                ' communication runs during the commit and reboot.
                If Not objControlBus Is Nothing Then
                    objControlBus.PauseBusCommThread = True
                    objControlBus.Dispose()
                End If

                ' A failed commit is only reported; closing the handle, the reboot and the exit
                ' still follow.
                If EwfMgrCommit(hVolume) Then
                    ' EwfMgrCommit() succeeded

                Else
                    ' EwfMgrCommit failed - report error
                    MsgBox("EWF Commit Failed.")
                End If

                ret = EwfMgrClose(hVolume)

                System.Threading.Thread.Sleep(1000)
                ' The one-second pause separates closing the volume handle from requesting the
                ' reboot.
                RebootComputer()

                ' After the forms close, End stops the process at once while the requested reboot
                ' proceeds.
                Close()
                MainForm.Close()
                End

            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the on-screen keyboard modally, bound to txtCompName through SetMasterCtl.
    ''' </summary>
    Private Sub txtCompName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompName.Click
        Try

            Dim fkbd As New frmkbd
            Dim origString As String = (txtCompName.Text)


            fkbd.Visible = False
            fkbd.SetMasterCtl(txtCompName)
            fkbd.SetExistingValue("Master Station Name", txtCompName.Text)
            fkbd.ShowDialog()
            fkbd.Dispose()

            ' Compared with the text captured before the dialog. Only a real change arms the
            ' rename button by turning it red and enabling it.
            If txtCompName.Text <> origString Then
                btnSetCompName.BackColor = System.Drawing.Color.Red
                btnSetCompName.Enabled = True
            End If
        Catch MyErr As Exception

            MsgBox(MyErr.Message & ControlChars.CrLf & ControlChars.CrLf & MyErr.StackTrace, MsgBoxStyle.Critical, "ERROR:ChgCompName")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Exclamation, clsQUAVOVEXEventLogger.LogTargets.File, MyErr.Message & MyErr.StackTrace)
            End If
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' Each option checkbox only marks the settings as changed; saving happens through the prompt
    ''' in VisibleChanged.
    ''' </summary>
    Private Sub chkFoam_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFoam.CheckedChanged
        bChanged = True
    End Sub

    Private Sub chkTMFC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTMFC.CheckedChanged
        bChanged = True
    End Sub

    Private Sub chkPumps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPumps.CheckedChanged
        bChanged = True
    End Sub

    Private Sub chkpHDO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkpHDO.CheckedChanged
        bChanged = True
    End Sub

    Private Sub chkGasMix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGasMix.CheckedChanged
        bChanged = True
    End Sub

    ''' <summary>
    ''' A click anywhere on the combo opens its list, not only a click on the arrow.
    ''' </summary>
    Private Sub cmbVesselSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVesselSize.Click
        cmbVesselSize.DroppedDown = True
    End Sub

    Private Sub cmbMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMode.Click
        cmbMode.DroppedDown = True

    End Sub

    Private Sub cmbSCADAMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSCADAMode.Click
        cmbSCADAMode.DroppedDown = True
    End Sub

    Private Sub cmbLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguage.Click
        cmbLanguage.DroppedDown = True
    End Sub

    Private Sub cmbMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMonth.Click
        cmbMonth.DroppedDown = True
    End Sub

    Private Sub cmbLogFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLogFilter.Click
        cmbLogFilter.DroppedDown = True
    End Sub


    ''' <summary>
    ''' Acknowledges the last restart. RestartAck stays set, so Activated keeps the notice hidden on
    ''' later visits.
    ''' </summary>
    Private Sub btnClrRst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClrRst.Click
        lblLastRestart.Visible = False
        btnClrRst.Visible = False
        RestartAck = True

    End Sub

    ''' <summary>
    ''' Fills the three network boxes from GetMgmtTCPIPInfo, which can return Nothing when no
    ''' adapter matches or WMI fails.
    ''' </summary>
    Private Sub RefreshIPAddr()

        Try
            ' Find IP address object controlled by DHCP and retrieve iP info.
            Dim arrIPInfo() As String
            arrIPInfo = GetMgmtTCPIPInfo()
            If arrIPInfo Is Nothing Then
                ' A fresh three-slot array of Nothing makes every box fall back to its placeholder
                ' below.
                ReDim arrIPInfo(2)
            End If

            If Not arrIPInfo(0) Is Nothing Then
                txtIP.Text = arrIPInfo(0)
            Else
                txtIP.Text = "000.000.000.000"
            End If

            If Not arrIPInfo(1) Is Nothing Then
                txtDG.Text = arrIPInfo(1)
            Else
                txtDG.Text = "000.000.000.000"
            End If

            If Not arrIPInfo(2) Is Nothing Then
                txtSN.Text = arrIPInfo(2)
            Else
                ' The subnet placeholder is all 255s, unlike the zero placeholders for address and
                ' gateway.
                txtSN.Text = "255.255.255.255"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Queries WMI for IP-enabled adapters and returns address, gateway and mask from the first
    ''' adapter only, because the Return inside the loop ends the enumeration. Each WMI property is
    ''' an array, and only its first element is kept.
    ''' </summary>
    Private Function GetMgmtTCPIPInfo() As String()
        Try

            Dim objMO As ManagementObject
            Dim strDGW() As String
            Dim strIPAddr() As String
            Dim strIPSubnet() As String

            'Selected adapter only
            Dim arrIPDetail(2) As String
            ' Look for all NICs with IP protocol enabled
            Using objMOs As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")

            ' Execute WMI query and list the returned data objs
            Using objMOC As ManagementObjectCollection = objMOs.Get()
            For Each objMO In objMOC

                ' Get IP, DGW and subnet mask
                If (objMO("IPAddress") Is Nothing) Then
                    ' A missing property leaves that slot Nothing, which RefreshIPAddr turns into
                    ' a placeholder.
                    arrIPDetail(0) = (objMO("IPAddress"))
                Else
                    strIPAddr = (objMO("IPAddress"))
                    arrIPDetail(0) = strIPAddr(0)
                End If

                If (objMO("DefaultIPGateway") Is Nothing) Then
                    arrIPDetail(1) = (objMO("DefaultIPGateway"))
                Else
                    strDGW = (objMO("DefaultIPGateway"))
                    arrIPDetail(1) = strDGW(0)
                End If

                If (objMO("IPSubnet") Is Nothing) Then
                    arrIPDetail(2) = (objMO("IPSubnet"))
                Else
                    strIPSubnet = (objMO("IPSubnet"))
                    arrIPDetail(2) = strIPSubnet(0)
                End If
                Return arrIPDetail
            Next
            End Using
            End Using

        Catch eWMI As ManagementException
            MessageBox.Show("An error occurred while querying for WMI data: " & _
            eWMI.Message)
        End Try
        ' Reached when no adapter matches or after a ManagementException is shown. Other exception
        ' types propagate to RefreshIPAddr's catch.
        Return Nothing
    End Function


End Class
