' Setup-screen handlers that install software updates from removable drives, back up files to
' them, calibrate the touch screen, save and load unit configurations and track maintenance-mode
' clicks, while option buttons write shared mode fields. For an update, UpdateDriveList checks
' each drive whose GetDriveType is 2, other than A:, C: and D:, and FillUpdateFilesList lists the
' drive's UPDATE_ folders. cmdUpdate_Click then copies the chosen folder to D:\UPDATE through
' CopyFilesRecursive, copies an executable to D:\, starts it and ends the process.
' CopyFilesRecursive advances the shared frmWait progress bar whenever that field is set. Before
' the process ends, both timers are stopped and the control bus is paused and disposed, in that
' order.
Option Strict Off
Option Explicit On

Imports System
Imports System.Threading
Imports System.IO
Imports B310CTRL
Imports SequenceController
Imports DordaFen

Partial Public Class frmTabSetup
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only for a listed folder whose path contains UPDATE_. After a Yes it stops polling and
    ''' copies the folder, then picks an executable to copy to D:\ and starts it. Any copy failure
    ''' restores the timers and returns without touching the bus.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim FromSoft, ToSoft, UpdateName, HelpMsg As String
        Dim iTmp, i As Integer

        If lstUpdateFiles.SelectedIndex < 0 Then Exit Sub

        ' InStr is 1-based and returns 0 when the text is absent, so any path containing UPDATE_
        ' passes, e.g. "E:\UPDATE_V3".
        If InStr(lstUpdateFiles.SelectedItem, "UPDATE_") <= 0 Then
            MsgBox(RM.Rs("NOUPD"))
            Exit Sub
        End If

        FromSoft = "Revision BF510 Rev 02.02.0006"

        iTmp = InStr(lstUpdateFiles.SelectedItem, "_V")
        If iTmp > 0 Then
            ToSoft = Microsoft.VisualBasic.Right(lstUpdateFiles.SelectedItem, Len(lstUpdateFiles.SelectedItem) - iTmp - 1)
        End If

        HelpMsg = RM.Rs("CFUPD") & vbCrLf & vbCrLf & RM.Rs("CFUP3") & "  " & RM.Rs("CFUP4")
        ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the update.
        iTmp = MsgBox(HelpMsg, vbYesNo + vbExclamation + vbDefaultButton2, "Software Update")
        If iTmp <> vbYes Then Exit Sub

        ' Both timers are stopped before copying starts, so their ticks do not run while the
        ' progress form is up.
        Me.Refresh()
        Thread.Sleep(100)
        MainForm.Timer1.Enabled = False
        Me.Timer1.Enabled = False
        Thread.Sleep(100)

        ' frmWait is the shared field that CopyFilesRecursive checks. The bar runs from 0 to 20:
        ' it starts at 1, goes to 2 once the folder exists, rises one step per copied file up to
        ' 19, and is set to 20 after the copy.
        frmWait = New frmProgress()
        frmWait.Text = "Software Update"
        frmWait.lblStatus.Text = "Copying files - Please Wait..."
        frmWait.pbProgress.Minimum = 0
        frmWait.pbProgress.Maximum = 20
        frmWait.pbProgress.Value = 1
        frmWait.Show()
        frmWait.Refresh()

        Try
            ' The trailing backslash is needed because CopyFilesRecursive takes each relative name
            ' by stripping Len(sSourcePath) characters, and it joins names onto a destination that
            ' ends in a backslash.
            UpdateName = lstUpdateFiles.SelectedItem & "\"
            Directory.CreateDirectory("D:\UPDATE\")
            frmWait.pbProgress.Value = 2
            frmWait.Refresh()
            CopyFilesRecursive(UpdateName, "D:\UPDATE\")

            'copy FENNERIO.exe to D:\
            FromSoft = "D:\FENNERIO.EXE"
            ' Any older D:\FENNERIO.EXE is deleted first, so the copy below writes a fresh file.
            If File.Exists(FromSoft) Then File.Delete(FromSoft)
            frmWait.pbProgress.Value = 20
            frmWait.Refresh()

            ' An executable inside the update package is preferred. Otherwise the loop walks an
            ' unbroken run of numbered copies from 1: with FENNERIO1 and FENNERIO2 present and no
            ' FENNERIO3, ToSoft ends at FENNERIO2.EXE. When FENNERIO1 is absent, it stays the
            ' plain FENNERIO.EXE.
            If File.Exists("D:\UPDATE\DRIVE_C\DORVONIA\FENNERIO.EXE") Then
                ToSoft = "D:\UPDATE\DRIVE_C\DORVONIA\FENNERIO.EXE"
            Else
                ToSoft = "C:\DORVONIA\FENNERIO.EXE"
                i = 1
                Do Until File.Exists("C:\DORVONIA\FENNERIO" & i & ".EXE") = False
                    ToSoft = "C:\DORVONIA\FENNERIO" & i & ".EXE"
                    i = i + 1
                Loop
            End If
            ' Here ToSoft is the source of the copy and FromSoft, D:\FENNERIO.EXE, is the
            ' destination that Shell starts below.
            FileCopy(ToSoft, FromSoft)
        Catch ex As Exception
            ' The copy failed: what was copied is removed, as the UPDATE folder alone makes the updater
            ' install it, and the program goes on as before, its bus still running.
            frmWait.Close()
            frmWait = Nothing
            MainForm.Timer1.Enabled = True
            Me.Timer1.Enabled = True
            If Directory.Exists("D:\UPDATE\") Then Directory.Delete("D:\UPDATE\", True)
            MsgBox(ex.Message, 0 + 16, "ERROR:Setup-Update")
            Exit Sub
        End Try
        ' The bus thread is paused before Dispose, and both steps run only after the copy has
        ' succeeded.
        If Not objControlBus Is Nothing Then
            objControlBus.PauseBusCommThread = True
            objControlBus.Dispose()
        End If

        frmWait.Hide()
        frmWait = Nothing

        bChanged = False
        Visible = False
        MainForm.Visible = False

        ' Shell does not wait for the started program. End then stops this whole process, so
        ' nothing after it in the handler runs.
        Shell(FromSoft, vbNormalFocus)
        Me.Close()
        MainForm.Close()
        End

    End Sub

    ''' <summary>
    ''' Both paths must end in a backslash. Each entry's relative name is what remains after
    ''' removing the source prefix. Example: source "E:\UPDATE_X\" has 12 characters, and the file
    ''' "E:\UPDATE_X\A.DLL" has 17, so Right(…, 5) gives "A.DLL". That file is copied to sDestPath
    ''' &amp; "A.DLL".
    ''' </summary>
    Private Sub CopyFilesRecursive(ByVal sSourcePath As String, ByVal sDestPath As String)
        Dim sFiles(), sDirs() As String
        Dim i As Integer
        Dim sDestDir As String

        sFiles = Directory.GetFiles(sSourcePath)

        If sFiles.GetLength(0) > 0 Then
            For i = 0 To sFiles.GetUpperBound(0)
                sDestDir = Microsoft.VisualBasic.Right(sFiles(i), Len(sFiles(i)) - Len(sSourcePath))
                ' An existing target is deleted first, so every copied file replaces what was
                ' there.
                If File.Exists(sDestPath & sDestDir) Then File.Delete(sDestPath & sDestDir)
                If Not frmWait Is Nothing Then
                    ' The bar stops at 19 because a ProgressBar throws when Value exceeds its
                    ' Maximum, which is 20 for the update form. cmdUpdate sets the final 20
                    ' itself.
                    If frmWait.pbProgress.Value < 19 Then
                        frmWait.pbProgress.Value = frmWait.pbProgress.Value + 1
                        frmWait.Refresh()
                    End If
                End If
                FileCopy(sFiles(i), sDestPath & sDestDir)
            Next
        End If

        sDirs = Directory.GetDirectories(sSourcePath)

        If sDirs.GetLength(0) > 0 Then
            For i = 0 To sDirs.GetUpperBound(0)
                ' A subfolder's relative name gets a trailing backslash, so the recursive call
                ' keeps the rule that both paths end in one.
                sDestDir = Microsoft.VisualBasic.Right(sDirs(i), Len(sDirs(i)) - Len(sSourcePath)) & "\"
                ' The target folder is created before recursing, because FileCopy does not create
                ' missing folders.
                If Not Directory.Exists(sDestPath & sDestDir) Then
                    Directory.CreateDirectory(sDestPath & sDestDir)
                End If
                CopyFilesRecursive(sDirs(i) & "\", sDestPath & sDestDir)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the update list from scratch and leaves cmdUpdate disabled unless
    ''' FillUpdateFilesList finds a folder. Floppy, system and data drives are never scanned.
    ''' </summary>
    Private Sub UpdateDriveList()
        Dim sDrives() As String
        Dim sDrive As String

        Try
            lstUpdateFiles.SelectedIndex = -1
            lstUpdateFiles.Items.Clear()
            cmdUpdate.Enabled = False

            sDrives = Directory.GetLogicalDrives()
            For Each sDrive In sDrives
                If GetDriveType(sDrive) = 2 _
                    AndAlso Not (sDrive = "C:\") _
                    And Not (sDrive = "D:\") _
                    And Not (sDrive = "A:\") Then

                    FillUpdateFilesList(sDrive)
                End If
            Next sDrive
            Exit Sub
        Catch e As Exception
            ' Errors are only logged, so the list keeps any entries added before the failure.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE Or clsQUAVOVEXEventLogger.LogTargets.Console, e.Message & e.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' With FileAttribute.Directory, Dir returns folders as well as plain files, so
    ''' Directory.Exists keeps only folders. UCase makes the UPDATE_ match case-blind, and the
    ''' listed path is upper case. Calling Dir() with no argument continues the same listing until
    ''' it returns "".
    ''' </summary>
    Private Sub FillUpdateFilesList(ByVal Drive As String)
        Dim uName As String

        Try
            uName = UCase(Dir(Drive, FileAttribute.Directory))
            Do While uName <> ""
                If InStr(uName, "UPDATE_") > 0 AndAlso Directory.Exists(Drive & uName) Then
                    lstUpdateFiles.Items.Add(Drive & uName)
                    cmdUpdate.Enabled = True
                End If
                uName = UCase(Dir())
            Loop
        Catch e As Exception
            ' Any error while listing a drive ends that drive's scan silently, and the entries
            ' already found stay in the list.
            uName = ""
        End Try
    End Sub

    ''' <summary>
    ''' Every drive that passes the filter and exists gets its own progress box and copies of each
    ''' checked item: D:\RECIPES to RECIPES, D:\Active to ACTIVECFG and C:\DORVONIA to NBSCTLDIR.
    ''' The bar steps 1 to 3 of 4, one step per item. bFnd records whether any drive was written, so
    ''' the operator is prompted when none was.
    ''' </summary>
    Private Sub BackupSelectedFiles()
        Dim sDrives() As String
        Dim sDrive, sRcp, sCfg As String
        Dim frmMsg As frmProgress
        Dim bFnd As Boolean

        Try
            bFnd = False
            sDrives = Directory.GetLogicalDrives()
            For Each sDrive In sDrives
                If GetDriveType(sDrive) = 2 _
                    And Not (sDrive = "C:\") _
                    And Not (sDrive = "D:\") _
                    And Not (sDrive = "A:\") Then

                    ' Directory.Exists on the drive root is false when the drive has no readable
                    ' media, so such a drive is skipped without a box.
                    If Directory.Exists(sDrive) Then
                        frmMsg = New frmProgress
                        frmMsg.lblStatus.Text = "Saving Recipes"
                        frmMsg.Text = "Saving Backup Files - Please Wait ..."
                        frmMsg.pbProgress.Minimum = 0
                        frmMsg.pbProgress.Maximum = 4
                        frmMsg.pbProgress.Value = 1
                        frmMsg.Show()
                        frmMsg.Refresh()

                        If chkRecipes.Checked = True Then
                            If Not Directory.Exists(sDrive & "RECIPES") Then Directory.CreateDirectory(sDrive & "RECIPES")
                            CopyFilesRecursive("D:\RECIPES\", sDrive & "RECIPES\")

                        End If

                        If chkConfig.Checked = True Then
                            frmMsg.lblStatus.Text = "Saving Active Configuration"
                            frmMsg.pbProgress.Value = 2
                            frmMsg.Refresh()
                            If Not Directory.Exists(sDrive & "ACTIVECFG") Then Directory.CreateDirectory(sDrive & "ACTIVECFG")
                            CopyFilesRecursive("D:\Active\", sDrive & "ACTIVECFG\")
                        End If

                        If chkBkupAll.Checked = True Then
                            frmMsg.lblStatus.Text = "Saving Complete System Image"
                            frmMsg.pbProgress.Value = 3
                            frmMsg.Refresh()
                            If Not Directory.Exists(sDrive & "NBSCTLDIR") Then Directory.CreateDirectory(sDrive & "NBSCTLDIR")
                            CopyFilesRecursive("C:\DORVONIA\", sDrive & "NBSCTLDIR\")
                        End If

                        bFnd = True

                        frmMsg.Hide()
                        frmMsg.Close()
                        frmMsg = Nothing
                    End If
                End If
            Next sDrive

            If bFnd = False Then MsgBox("Insert the USB backup device before clicking Save.", , "System Backup")


        Catch e As Exception
            ' The backup stopped partway: its progress box goes and the operator is told why.
            If Not frmMsg Is Nothing Then frmMsg.Close()
            MsgBox(e.Message, 0 + 16, "System Backup")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE Or clsQUAVOVEXEventLogger.LogTargets.Console, e.Message & e.StackTrace)
        Finally

        End Try

    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        ' Shows the update group instead of the backup group and scans the drives again.
        grpBackup.Visible = False
        grpUpdate.Visible = True
        UpdateDriveList()
    End Sub

    Private Sub tabRegional_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabRegional.Click

    End Sub

    ''' <summary>
    ''' The calibration tool is started with Wait set to True, so the question appears only after it
    ''' exits, and a Yes runs it once more. The C: volume is then committed through the Ewf manager
    ''' calls so changes made since boot are kept, and the machine reboots.
    ''' </summary>
    Private Sub cmdCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCal.Click
        Try
            Dim Volume As String
            Shell("C:\Program Files\EloTouchSystems\EloVa.exe", AppWinStyle.NormalFocus, True)
            Dim ans As Integer
            ans = MsgBox(RM.Rs("CALTS"), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Aux TouchScreen")
            If ans = MsgBoxResult.Yes Then
                Shell("C:\Program Files\EloTouchSystems\EloVa.exe", AppWinStyle.NormalFocus, True)
            End If
            Dim EwfHandle As Integer
            Dim Result As Boolean
            ' The 41-byte buffer receives "\\.\C:" as Unicode from BuildUnicodeArray. At two bytes
            ' per character, those 6 characters take 12 bytes.
            Dim bNameArray(40) As Byte


            Volume = "\\.\C:"
            BuildUnicodeArray(Volume, bNameArray)

            EwfHandle = EwfMgrOpenProtected(bNameArray)

            ' A handle of -1 means the open failed. The handler then returns before the commit and
            ' without rebooting.
            If EwfHandle = -1 Then
                MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                Exit Sub
            End If

            Result = EwfMgrCommit(EwfHandle)

            ' A failed commit is only reported, and the close and reboot still follow.
            If Result = False Then
                MsgBox("EWF Commit Failed.")
            End If

            Result = EwfMgrClose(EwfHandle)
            MsgBox(RM.Rs("CALRB"), MsgBoxStyle.OKOnly, "Touchscreen Calibration")
            RebootComputer()
            End
        Catch ex As Exception
            MsgBox("Error in ELO Cal: " + ex.ToString)
        End Try
    End Sub


    Private Sub cmbMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMonth.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Each gas option writes its own code into GasMixMd. Both opt3GasCCpH and opt3GasCO2 write 1.
    ''' </summary>
    Private Sub opt2Gas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt2Gas.Click
        GasMixMd = 3
    End Sub

    Private Sub opt3GasCCpH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt3GasCCpH.Click
        GasMixMd = 1
    End Sub

    Private Sub opt3GasDO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt3GasDO.Click
        GasMixMd = 4
    End Sub

    Private Sub opt4Gas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt4Gas.Click
        GasMixMd = 5
    End Sub

    ''' <summary>
    ''' The fermentation gas options: 0 is O2 enrichment, 1 adds a CO2 loop and 2 an NH3 loop, the
    ''' GasMixMode values BuildCfgInfo builds the gas loops for.
    ''' </summary>
    Private Sub opt3GasCO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt3GasCO2.Click
        GasMixMd = 1
    End Sub

    Private Sub opt3GasNH3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt3GasNH3.Click
        GasMixMd = 2
    End Sub

    Private Sub optO2Enrh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optO2Enrh.Click
        GasMixMd = 0
    End Sub

    Private Sub optDualpH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDualpH.Click
        ' optDualpH sets DualpH and optRedox clears it, so the last of the two clicked wins.
        DualpH = True
    End Sub

    Private Sub optRedox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRedox.Click
        DualpH = False
    End Sub


    Private Sub cmbMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMode.SelectedIndexChanged
        ' A mode switch happens only when the selection differs from the current Ferm state.
        ' Switching to index 0 also resets the cycle to 120 and the off time to 0. Reselecting the
        ' current mode changes nothing except refilling the vessel list.
        If cmbMode.SelectedIndex = 0 And Not Ferm Then
            SetFerm()
            txtCyTime.Text = "120"
            txtOffTime.Text = "0"
            bChanged = True
        ElseIf cmbMode.SelectedIndex = 1 And Ferm Then
            SetCell()
            RefreshCycle()
            bChanged = True
        End If
        FillVesselList()
    End Sub

    ''' <summary>
    ''' SaveSettings reads the selected size itself; FillVesselList's Items.Clear also raises this.
    ''' </summary>
    Private Sub cmbVesselSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVesselSize.SelectedIndexChanged
        bChanged = True
    End Sub

    ''' <summary>
    ''' An edit to any date or time field, including the month box below, sets TimeEditFlag.
    ''' </summary>
    Private Sub txtDay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDay.TextChanged
        TimeEditFlag = True
    End Sub

    Private Sub txtYear_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear.TextChanged
        TimeEditFlag = True
    End Sub

    Private Sub txtHours_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHours.TextChanged
        TimeEditFlag = True
    End Sub

    Private Sub txtMins_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMins.TextChanged
        TimeEditFlag = True
    End Sub

    Private Sub cmbMonth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMonth.TextChanged
        TimeEditFlag = True
    End Sub

    Private Sub txtPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPort.Click
        Dim maxPort, minPort As Integer
        Dim PortStr As String


        ' SCADAMode values above 2 take a TCP port from 1024 to 64000. Lower values take a comm
        ' port from 1 to 99. The number pad writes the accepted value back into txtPort through
        ' SetMasterCtl.
        If MainIni.SCADAMode > 2 Then    ' set port for TCP
            minPort = 1024
            maxPort = 64000
            PortStr = "TCP Port Number"
        Else
            minPort = 1
            maxPort = 99
            PortStr = "Comm Port"
        End If

        Dim frmMsg As New frmInNumber
        frmMsg.Visible = False
        frmMsg.SetMasterCtl(txtPort)
        frmMsg.SetUnitLoop(0, 255)   ' use unit 0 to load comm port if speed matters
        frmMsg.IsPump(False)
        frmMsg.SetExistingValue(PortStr, txtPort.Text)
        frmMsg.SetChangeItem(255)
        frmMsg.SetLimits(minPort, maxPort)
        frmMsg.ShowDialog()
        frmMsg.Dispose()

    End Sub

    Private Sub cmdFactory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFactory.Click
        Dim Ans As Long
        ' 4 + 256 is Yes/No with No as the default button, so Enter keeps the current settings.
        Ans = MsgBox(RM.Rs("CFDEF"), 4 + 256, "Load Factory Defaults")
        If Ans = vbNo Then Exit Sub
        Me.Refresh()
        Try
            Dim SourceFile As String

            ' Loads this unit's default file into the active configuration. It first clears the
            ' recipe name to "None", because the loaded values no longer match any recipe. The
            ' main timer is off only while LoadFile runs, then ChangeUnitUpdate sends the result
            ' to the controllers.
            SourceFile = gsUnitDefFile(miUnitNumber)
            lblRecipeFile.Text = ""
            lstRecipes.SelectedIndex = -1
            UnitIni(miUnitNumber).RecipeFile = "None"
            MainForm.Timer1.Enabled = False
            LoadFile(SourceFile)
            MainForm.Timer1.Enabled = True

            'Send it to the controllers
            ChangeUnitUpdate(miUnitNumber)

        Catch ex As Exception
            ' The defaults could not be loaded: the main screen's polling goes on and the operator is told why.
            MainForm.Timer1.Enabled = True
            MsgBox(ex.Message, 0 + 16, "Load Factory Defaults")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE Or clsQUAVOVEXEventLogger.LogTargets.Console, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    Private Sub lblType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblType.Click

    End Sub

    Private Sub GroupBox9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox9.Click
        ' Initiate Maint Mode

        If MaintModeState = 0 Then
            ' Entering the maintenance sequence resets ModeTimeout. A click while any step is
            ' active cancels back to 0.
            MaintModeState = 1
            ModeTimeout = 0
        Else
            MaintModeState = 0
        End If

    End Sub

    Private Sub GroupBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox8.Click
        ' User confirming mode entry

        If MaintModeState = 1 Then
            MaintModeState = 2
        Else
            MaintModeState = 0
        End If
    End Sub

    Private Sub GroupBox4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox4.Enter

    End Sub

    Private Sub GroupBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox4.Click
        ' user backing out
        MaintModeState = 0
    End Sub

    Private Sub GroupBox6_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox6.Enter

    End Sub

    Private Sub chkOvlMix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOvlMix.CheckedChanged
        ' Checking either overlay box unchecks the other, so at most one is set, though both may
        ' be clear. Unchecking raises the other box's handler once, which does not bounce back
        ' because that box is now clear.
        If chkOvlMix.Checked = True Then chkOvlTMFC.Checked = False
        bChanged = True
    End Sub

    Private Sub chkOvlTMFC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOvlTMFC.CheckedChanged
        If chkOvlTMFC.Checked = True Then chkOvlMix.Checked = False
        bChanged = True
    End Sub

    Private Sub cmdSvDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSvDef.Click
        Dim Ans As Long, DestinationFile, SourceFile As String
        Dim EwfHandle As Integer
        Dim Result As Boolean
        Dim SourceName(40) As Byte
        Dim Volume As String

        ' Copies the active configuration over this unit's default file. Despite its name,
        ' DestinationFile is the source of the copy. The file is then flushed and the C: volume
        ' committed so the new defaults survive the reboot. If the open fails, the file has been
        ' copied but no reboot follows.
        Ans = MsgBox("Are you sure you want to write the current configuration to the Controller Factory Default file?", 4 + 256, "Set Factory Default")
        If Ans = vbNo Then Exit Sub
        SourceFile = gsUnitDefFile(miUnitNumber)
        DestinationFile = "D:\Active\CONTROL" & miUnitNumber & ".CFG"
        ' Dir returns "" when the file is missing, so the delete runs only for an existing file.
        If Dir(SourceFile) <> "" Then
            DeleteFile(SourceFile)
        End If
        FileCopy(DestinationFile, SourceFile)
        FlushFileToDisk(SourceFile)

        Volume = "\\.\C:"
        BuildUnicodeArray(Volume, SourceName)
        EwfHandle = EwfMgrOpenProtected(SourceName)
        If EwfHandle = -1 Then
            MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
            Exit Sub
        End If
        Result = EwfMgrCommit(EwfHandle)
        If Result = False Then
            MsgBox("EWF Commit Failed.")
        End If
        Result = EwfMgrClose(EwfHandle)
        Ans = MsgBox("The system will reboot to save the factory defaults.", 0, "Touchscreen Calibration")
        RebootComputer()
        End
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Dim ans As Long
        ' 4 + 32 + 256 is Yes/No with a question icon and No as the default button.
        ans = MsgBox("Do you really want to EXIT ?", 4 + 32 + 256, "EXIT PROGRAM")
        If ans = MsgBoxResult.Yes Then
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE Or clsQUAVOVEXEventLogger.LogTargets.Console, "frmSetup Exit Button")
            ' The utility is started without waiting. Polling then stops, the bus is paused and
            ' disposed, and the 3-second pause comes before the forms close and End stops the
            ' process.
            Shell("C:\DORVONIA\QUAVOVEXUtility.exe", , False)
            MainForm.Timer1.Enabled = False
            Me.Timer1.Enabled = False
            Thread.Sleep(250)
            If Not objControlBus Is Nothing Then
                objControlBus.PauseBusCommThread = True
                objControlBus.Dispose()
            End If
            Thread.Sleep(3000)
            Me.Close()
            MainForm.Close()
            End        'Close up control bus, close app
        Else
            Exit Sub
        End If

    End Sub


    Private Sub tabSetup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabSetup.SelectedIndexChanged
        '   Refresh the screen

        If MaintModeTimer > 0 Then
            Me.cmdExit.Visible = True
            Me.cmdSvDef.Visible = True
            Me.cmdVol.Visible = True
            Me.Button1.Visible = True
            Me.btnStatus.Visible = True
            Me.btnClrErrs.Visible = True
            If TempType = 2 Then    ' TMFC has temp overlay
                Me.chkOvlMix.Enabled = True
                Me.chkOvlTMFC.Enabled = True
            End If
        Else
            Me.cmdExit.Visible = False
            Me.cmdSvDef.Visible = False
            Me.cmdVol.Visible = False
            Me.Button1.Visible = False
            Me.btnStatus.Visible = False
            Me.btnClrErrs.Visible = False
            If TempType = 2 Then    ' TMFC has temp overlay
                Me.chkOvlMix.Enabled = False
                Me.chkOvlTMFC.Enabled = False
            End If
            ' Setting SelectedIndex raises this event again, so the handler runs a second time for
            ' tab 4 and refreshes the admin page there.
            If tabSetup.SelectedIndex = 5 Then tabSetup.SelectedIndex = 4  'user did not put password in 
        End If

        tabSetup.ForeColor = Color.Red

        ' Only the update, screen and admin tabs reload their content, here tabs 2, 3 and 4.
        If tabSetup.SelectedIndex = 2 Then   ' software update tab
            UpdateDriveList()
        ElseIf tabSetup.SelectedIndex = 3 Then
            Me.Refresh()
            RefreshScreen()
        ElseIf tabSetup.SelectedIndex = 4 Then
            RefreshAdminPage()
        End If

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Asks for a name on the on-screen keyboard and forces the .rcp extension, then copies the
    ''' active unit file into D:\RECIPES and records the name for the unit. Cancel leaves everything
    ''' unchanged.
    ''' </summary>
    Private Sub SaveRecipeAs()
        Try
            Dim n As Integer
            Dim Source As String
            Dim Recipe As String
            Dim kBd As New frmkbd

            kBd.Visible = False
            kBd.SetMasterCtl(lblRecipeFile)
            kBd.SetExistingValue("Save Recipe As", lblRecipeFile.Text)
            kBd.ShowDialog()
            If kBd.Cancel = True Then kBd.Dispose() : Exit Sub
            kBd.Dispose()
            ' Examples: "batch.txt" has its first dot at 6 and becomes "batch.rcp", and ".rcp"
            ' becomes "" because the dot is at 1. "batch" becomes "batch.rcp", and an empty entry
            ' stays "", which ends the save.
            n = InStr(lblRecipeFile.Text, ".")
            If n = 1 Then                       ' cant save extension only
                lblRecipeFile.Text = ""
            ElseIf n > 1 Then
                lblRecipeFile.Text = Microsoft.VisualBasic.Left(lblRecipeFile.Text, n - 1) & ".rcp"
            Else
                If Len(lblRecipeFile.Text) > 0 Then
                    lblRecipeFile.Text = lblRecipeFile.Text & ".rcp"
                Else
                    lblRecipeFile.Text = ""
                End If
            End If
            If lblRecipeFile.Text = "" Then Exit Sub
            Recipe = "D:\RECIPES\" & lblRecipeFile.Text
            Source = "D:\Active\CONTROL" & miUnitNumber & ".CFG"
            ' check for file exist for overwrite
            If Dir(Recipe) <> "" Then
                n = MsgBox(RM.Rs("CFOVW"), 4 + 256, "Confirm Overwrite")
                If n = vbYes Then
                    UnitIni(miUnitNumber).RecipeFile = lblRecipeFile.Text
                    SaveControlIniValue(miUnitNumber, "RecipeFile", lblRecipeFile.Text)
                    DeleteFile(Recipe)
                    FileCopy(Source, Recipe)
                    lstRecipes.SelectedItem = lblRecipeFile.Text
                Else
                    lblRecipeFile.Text = ""
                    lstRecipes.SelectedIndex = -1
                End If
            Else    ' new filename
                UnitIni(miUnitNumber).RecipeFile = lblRecipeFile.Text
                SaveControlIniValue(miUnitNumber, "RecipeFile", lblRecipeFile.Text)
                FileCopy(Source, Recipe)
                FlushFileToDisk(Recipe)
                ' Items.Add returns the new entry's index, so the new recipe becomes the selected
                ' item.
                lstRecipes.SelectedIndex = lstRecipes.Items.Add(lblRecipeFile.Text)
                MsgBox(RM.Rs("RCPSV") & " " & Recipe, MsgBoxStyle.Information, lblUnitType.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0 + 16, "ERROR:Setup-RecipeSave")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE Or clsQUAVOVEXEventLogger.LogTargets.Console, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the file screen on the recipe folder in the given mode: MODE_SAVE writes this unit's
    ''' configuration (SaveConfigFile), MODE_LOAD reads one into it (LoadConfigFile). The name chosen
    ''' there is shown in lblRecipeFile.
    ''' </summary>
    Private Sub ShowFileScreen(ByVal iMode As Integer)
        Dim frmF As New frmFile
        ' The hidden TextBox carries the current name into frmFile through FillTextbox. Once the
        ' dialog closes, lblRecipeFile takes whatever the box holds.
        Dim txtFile As New TextBox

        ' The recipe folder is created first, so frmFile always opens on an existing folder.
        If Not Directory.Exists(WRITEDRIVE & RECIPEDIR) Then Directory.CreateDirectory(WRITEDRIVE & RECIPEDIR)
        txtFile.Text = lblRecipeFile.Text
        frmF.Visible = False
        frmF.DirectoryName = WRITEDRIVE & RECIPEDIR
        frmF.Mode = iMode
        frmF.FillTextbox(txtFile)
        frmF.ShowDialog()
        frmF.Dispose()
        lblRecipeFile.Text = txtFile.Text
    End Sub

    ''' <summary>
    ''' Save keeps the name shown in lblRecipeFile offered; Save As offers the same file screen,
    ''' where another name is typed.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click, cmdSvAs.Click
        ShowFileScreen(frmFile.MODE_SAVE)
    End Sub

    ''' <summary>
    ''' After the load the screen shows the values the file gave the unit (bNewLoad makes
    ''' ChangeUnitUpdate take them even with edits pending).
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        ShowFileScreen(frmFile.MODE_LOAD)
        bNewLoad = True
        ChangeUnitUpdate(miUnitNumber)
    End Sub

    ''' <summary>
    ''' Deletes the configuration file shown in lblRecipeFile from the recipe folder, after a Yes.
    ''' frmFile saves a name typed without extension as name.rp3, so the extension is added the same way.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim sFile As String = lblRecipeFile.Text
        If sFile = "" Then Exit Sub
        ' CompareMethod.Text makes the test case-blind: "Mix.RP3" is kept as typed and "Mix"
        ' becomes "Mix.rp3".
        If InStr(sFile, ".rp3", CompareMethod.Text) = 0 Then sFile = sFile & ".rp3"
        If MsgBox(RM.Rs("DEL") & " " & sFile & "?", 4 + 256, lblUnitType.Text) = vbNo Then Exit Sub
        ' The label and the unit's recipe name are cleared only when DeleteFile reports success.
        If DeleteFile(WRITEDRIVE & RECIPEDIR & sFile) Then
            lblRecipeFile.Text = ""
            UnitIni(miUnitNumber).RecipeFile = "None"
        End If
    End Sub

    Private Sub txtCyTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCyTime.TextChanged
        bChanged = True
    End Sub

    Private Sub txtUnitName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUnitName.TextChanged
        bChanged = True
    End Sub

    Private Sub txtUnitName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUnitName.Click
        ' The keyboard writes into txtUnitName through SetMasterCtl, and the TextChanged handler
        ' above then sets bChanged.
        Dim kBd As New frmkbd
        kBd.Visible = False
        kBd.SetMasterCtl(txtUnitName)
        kBd.SetExistingValue(RM.Rs("UN"), txtUnitName.Text)
        kBd.ShowDialog()
        kBd.Dispose()
    End Sub

    Private Sub txtCyTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCyTime.Click
        Try
            Dim frmKeyBrd As New frmInNumber
            frmKeyBrd.Visible = False
            frmKeyBrd.SetMasterCtl(txtCyTime)
            frmKeyBrd.SetUnitLoop(miUnitNumber, -1)
            frmKeyBrd.SetExistingValue(RM.Rs("CCTM"), txtCyTime.Text)
            frmKeyBrd.SetLimits(10, 10000)
            frmKeyBrd.ShowDialog()
            frmKeyBrd.Dispose()

            ' The value is clamped again after the number pad closes. A non-numeric entry becomes
            ' 120, "20000" becomes 10000 and "5" becomes 10. In range, "0120" is rewritten as
            ' "120", and CInt rounds "12.6" to 13.
            If Not IsNumeric(txtCyTime.Text) Then
                txtCyTime.Text = "120"
            ElseIf CInt(txtCyTime.Text) > 10000 Then
                txtCyTime.Text = "10000"
            ElseIf CInt(txtCyTime.Text) < 10 Then
                txtCyTime.Text = "10"
            Else
                txtCyTime.Text = CStr(CInt(txtCyTime.Text))
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 0 + 16, "ERROR:AddLp-Keybd")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE Or clsQUAVOVEXEventLogger.LogTargets.Console, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


End Class
