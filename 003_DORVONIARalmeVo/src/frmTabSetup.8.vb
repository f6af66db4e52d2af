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
                    If Not objControlBus Is Nothing Then objControlBus.PauseBusCommThread = False
                    Exit Sub
                End If
                If Not objControlBus Is Nothing Then objControlBus.Dispose()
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
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.All, ex.Message & ex.StackTrace)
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
        objInputNumber.Dispose()

        ' Runs after every close of the dialog, whether or not the address changed.
        SetupSCADAInterface()
    End Sub

    Private Sub cmdSetSCADA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetSCADA.Click
        SetupSCADAInterface()
    End Sub

    ''' <summary>
    ''' Asks the control bus to probe again for the units that have not answered, and opens the scan
    ''' progress window that Timer1_Tick advances and closes.
    ''' </summary>
    Private Sub ScanHardware()
        If Not objControlBus Is Nothing Then objControlBus.ScanFlag = True
        If Not frmWait Is Nothing Then Exit Sub
        ScanWait = 0
        frmWait = New frmProgress
        frmWait.Text = RM.Rs("HSET")
        frmWait.lblStatus.Text = RM.Rs("SCAN")
        frmWait.pbProgress.Minimum = 0
        frmWait.pbProgress.Maximum = 20
        frmWait.pbProgress.Value = 0
        frmWait.Show()
        frmWait.Refresh()
    End Sub

    Private Sub cmdScanX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScanX.Click
        ScanHardware()
    End Sub

    ''' <summary>
    ''' ">>>": new hardware for a unit; the scan waits the longer adding-hardware time for it.
    ''' </summary>
    Private Sub cmdSet1X_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet1X.Click, cmdSet2X.Click, cmdSet3X.Click, cmdSet4X.Click
        bAddingHdw = True
        ScanHardware()
    End Sub

    ''' <summary>
    ''' "<<<": clears the good and error counts of that unit's modules (as btnClrErrs does for all
    ''' units) and scans again.
    ''' </summary>
    Private Sub cmdReset1X_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset1X.Click, cmdReset2X.Click, cmdReset3X.Click, cmdReset4X.Click
        Dim buttons() As Button = {cmdReset1X, cmdReset2X, cmdReset3X, cmdReset4X}
        Dim iUnit As Integer = Array.IndexOf(buttons, sender)
        Dim iModule As Integer

        If Not objController(iUnit) Is Nothing Then
            For iModule = 0 To 7
                If Not objController(iUnit).HdwModules(iModule) Is Nothing Then
                    objController(iUnit).HdwModules(iModule).GoodCount = 0
                    objController(iUnit).HdwModules(iModule).ErrorCount = 0
                End If
            Next
        End If
        ScanHardware()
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
            If ipAddr Is Nothing Then ReDim ipAddr(2)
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
            Using s As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")
            Using moc As ManagementObjectCollection = s.Get()

            ' The function returns inside the loop, so only the first adapter enumerated is
            ' reported; later adapters are never read.
            For Each mO In moc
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
            End Using
            End Using
        Catch MOException As ManagementException

            MessageBox.Show(("An error occurred while querying for WMI data: " + MOException.Message))

        Finally
            If mO IsNot Nothing Then mO.Dispose()
        End Try
        ' Reached when no IP-enabled adapter exists or the query failed.
        Return Nothing

    End Function


#Region " Unit values "
    ''' <summary>
    ''' Loads the screen's working copy of the unit settings (type, mode, TMFCs, gas mix, vessel,
    ''' aux pH and the option boxes) from UnitIni for NewUnit and shows it. While edits are pending
    ''' (bChanged) on the same unit the working copy is kept, so coming back from an entry dialog
    ''' does not undo them; SaveSettings is what writes them to the unit.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        If bChanged And NewUnit = miUnitNumber And Not bNewLoad Then
            RefreshScreen()
            Exit Sub
        End If
        miUnitNumber = NewUnit
        With UnitIni(miUnitNumber)
            TempType = .UnitType
            Ferm = (.ControlMode = "Fermentation")
            NumTMFC = .NumTMFCs
            TMFCRange = .TMFCRange
            GasMixMd = .GasMixMode
            VesselSize = .VesselSize
            DualpH = (.AuxpHMode = pHMode.pHDual)
            txtUnitName.Text = .UnitName
            chkOvlTMFC.Checked = (.OvlyTMFC > 0)
            chkOvlMix.Checked = (.OvlyMix > 0 And .OvlyTMFC = 0)
            chkGlycol.Checked = (.CoolingMode = 1)
            chkFOvl.Checked = (.FermOverlay = 1)
            chkMagDrv.Checked = (.MagneticDrive = 1)
            chkExCond.Checked = (.ExhaustCondenser = 1)
            chkPress.Checked = (.PressureCtrl = 1)
        End With
        optDualpH.Checked = DualpH
        optRedox.Checked = Not DualpH
        If Ferm Then
            SetFerm()
            cmbMode.SelectedIndex = 0
        Else
            SetCell()
            cmbMode.SelectedIndex = 1
        End If
        ' The gas option of the stored gas mix mode (the values the option Click handlers set).
        Select Case GasMixMd
            Case 0
                optO2Enrh.Checked = True
            Case 1
                If Ferm Then opt3GasCO2.Checked = True Else opt3GasCCpH.Checked = True
            Case 2
                opt3GasNH3.Checked = True
            Case 3
                opt2Gas.Checked = True
            Case 4
                opt3GasDO.Checked = True
            Case 5
                opt4Gas.Checked = True
        End Select
        FillVesselList()
        RefreshCycle()
        RefreshSCADA()
        RefreshTMFC()
        RefreshAuxPh()
        RefreshController()
        RefreshLogFilter()
        RefreshScreen()
        bChanged = False
        bNewLoad = False
    End Sub

    ''' <summary>
    ''' Fermentation mode: the fermentation gas options are offered and the cell culture ones hidden.
    ''' </summary>
    Private Sub SetFerm()
        Ferm = True
        optO2Enrh.Visible = True
        opt3GasCO2.Visible = True
        opt3GasNH3.Visible = True
        opt2Gas.Visible = False
        opt3GasDO.Visible = False
        opt3GasCCpH.Visible = False
        opt4Gas.Visible = False
    End Sub

    ''' <summary>
    ''' Cell culture mode: the cell culture gas options are offered and the fermentation ones hidden.
    ''' </summary>
    Private Sub SetCell()
        Ferm = False
        optO2Enrh.Visible = False
        opt3GasCO2.Visible = False
        opt3GasNH3.Visible = False
        opt2Gas.Visible = True
        opt3GasDO.Visible = True
        opt3GasCCpH.Visible = True
        opt4Gas.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the unit's gas mix cycle and off times; a cycle time below the 10 s the entry accepts
    ''' shows the 120 s default.
    ''' </summary>
    Private Sub RefreshCycle()
        If UnitIni(miUnitNumber).GasMixCycleTime < 10 Then
            txtCyTime.Text = "120"
        Else
            txtCyTime.Text = CStr(UnitIni(miUnitNumber).GasMixCycleTime)
        End If
        txtOffTime.Text = CStr(UnitIni(miUnitNumber).GasMixOffTime)
    End Sub

    ''' <summary>
    ''' Number of TMFCs and their range; the range reads "NA" when the unit has no TMFC.
    ''' </summary>
    Private Sub RefreshTMFC()
        lblNumTMFC.Text = CStr(NumTMFC)
        If NumTMFC = 0 Then
            lblRange.Text = "NA"
        Else
            lblRange.Text = Format(TMFCRange, "##0.0") & " SLPM"
        End If
    End Sub

    ''' <summary>
    ''' The dual pH / Redox choice applies only to a unit with the aux pH module.
    ''' </summary>
    Private Sub RefreshAuxPh()
        GroupBox5.Visible = (UnitIni(miUnitNumber).AuxPhModule = 1)
    End Sub

    ''' <summary>
    ''' Fills the four unit module lists (row 0 is the header the DrawItem handlers paint) with
    ''' "name|status|good|errors|" for the modules 0 to 7 each controller has named, and shows
    ''' whether the SCADA link answered a master in the last minute.
    ''' </summary>
    Private Sub RefreshController()
        Dim lists() As ListBox = {Unit1Modules, Unit2Modules, Unit3Modules, Unit4Modules}
        Dim iUnit, iMod, iSel As Integer
        Dim oMod As B310CTRL.clsB310HdwModule
        Dim sStatus As String

        For iUnit = 0 To 3
            iSel = lists(iUnit).SelectedIndex
            lists(iUnit).BeginUpdate()
            lists(iUnit).Items.Clear()
            lists(iUnit).Items.Add("")
            If bHasHdw AndAlso Not objController(iUnit) Is Nothing Then
                For iMod = 0 To 7
                    oMod = objController(iUnit).HdwModules(iMod)
                    If Not oMod Is Nothing AndAlso oMod.ModuleName <> "" Then
                        If oMod.Active Then sStatus = "OK" Else sStatus = "Missing"
                        lists(iUnit).Items.Add(oMod.ModuleName & "|" & sStatus & "|" & CStr(oMod.GoodCount) & "|" & CStr(oMod.ErrorCount) & "|")
                    End If
                Next
            End If
            If iSel >= 0 And iSel < lists(iUnit).Items.Count Then lists(iUnit).SelectedIndex = iSel
            lists(iUnit).EndUpdate()
        Next
        ' SCADA_Active is cleared when read: frmMain's timer reads it once a minute into ScadaPortActive.
        lblScadaActive.Text = "InActive"
        If ScadaPortActive Then lblScadaActive.Text = "Active"
    End Sub

    ''' <summary>
    ''' Shows the current date and time in the time setting fields, unless one is being edited.
    ''' </summary>
    Private Sub RefreshScreen()
        If TimeEditFlag Then Exit Sub
        Dim dNow As Date = Now
        If cmbMonth.Items.Count >= 12 Then cmbMonth.SelectedIndex = dNow.Month - 1
        txtDay.Text = CStr(dNow.Day)
        txtYear.Text = CStr(dNow.Year)
        txtHours.Text = CStr(dNow.Hour)
        txtMins.Text = Format(dNow.Minute, "00")
        ' Filling the fields raises their TextChanged handlers; the time is not being edited.
        TimeEditFlag = False
    End Sub

    ''' <summary>
    ''' The error log filter is offered in maintenance mode only, showing the logger's present level
    ''' in the order cmbLogFilter_SelectedIndexChanged maps: info, warn, alarm, debug, extra debug,
    ''' ignore.
    ''' </summary>
    Private Sub RefreshLogFilter()
        Dim bMaint As Boolean = (MaintModeTimer > 0)
        lblErLog.Visible = bMaint
        cmbLogFilter.Visible = bMaint
        If Not bMaint Then Exit Sub
        If cmbLogFilter.Items.Count = 0 Then
            cmbLogFilter.Items.AddRange(New Object() {"Info", "Warning", "Alarm", "Debug", "Extra Debug", "Ignore"})
        End If
        If EvLogger Is Nothing Then Exit Sub
        Select Case EvLogger.FilterLevel
            Case LogType.INFO
                cmbLogFilter.SelectedIndex = 0
            Case LogType.WARNING
                cmbLogFilter.SelectedIndex = 1
            Case LogType.ERR
                cmbLogFilter.SelectedIndex = 2
            Case LogType.DEBUG
                cmbLogFilter.SelectedIndex = 3
            Case LogType.ALL
                cmbLogFilter.SelectedIndex = 4
            Case LogType.NONE
                cmbLogFilter.SelectedIndex = 5
        End Select
    End Sub

    ''' <summary>
    ''' Applies the SCADA choice on screen: list index 0 is AFS over serial (SCADAMode 1), index 1
    ''' Modbus over serial (SCADAMode 2). A numeric unit address in txtUnitID is stored for that
    ''' protocol ("Off" keeps the stored one), both are saved, and SetBioCmd hands them to the
    ''' controller's SCADA port.
    ''' </summary>
    Private Sub SetupSCADAInterface()
        Dim nMode As Integer = cmbSCADAMode.SelectedIndex
        If nMode < 0 Then Exit Sub

        If MainIni.SCADAMode <> nMode + 1 Then
            MainIni.SCADAMode = nMode + 1
            SaveIniValue("SCADAMode", CStr(MainIni.SCADAMode))
        End If
        If IsNumeric(txtUnitID.Text) Then
            If nMode = 0 Then
                UnitIni(miUnitNumber).AFSAddress = CInt(txtUnitID.Text)
                SaveControlIniValue(miUnitNumber, "AFSAddress", CStr(UnitIni(miUnitNumber).AFSAddress))
            Else
                UnitIni(miUnitNumber).ModbusAddress = CInt(txtUnitID.Text)
                SaveControlIniValue(miUnitNumber, "ModbusAddress", CStr(UnitIni(miUnitNumber).ModbusAddress))
            End If
        End If
        SetBioCmd(miUnitNumber)
    End Sub

    ''' <summary>
    ''' Loads a configuration file (the unit's factory default one) into this unit as the start
    ''' does: copies it over the unit's D:\Active\CONTROLn.CFG, reads that (FillUnitIni) and, with
    ''' hardware, sends the unit settings and every loop of it to the controller.
    ''' </summary>
    Private Sub LoadFile(ByVal sFile As String)
        Dim i As Integer
        Dim frmWaiter As New frmProgress
        Dim sCfg As String = "D:\Active\CONTROL" & CStr(miUnitNumber) & ".CFG"

        frmWaiter.Text = RM.Rs("LD")
        frmWaiter.pbProgress.Minimum = 0
        frmWaiter.pbProgress.Maximum = 100
        frmWaiter.Show()
        frmWaiter.Refresh()
        bNewCfgUnit = miUnitNumber
        Try
            FileCopy(sFile, sCfg)
            FlushFileToDisk(sCfg)
            FillUnitIni(miUnitNumber)
            If bHasHdw Then
                SendUnitIniToDLL(miUnitNumber)
                For i = 0 To 31
                    goLoops(miUnitNumber, i) = objController(miUnitNumber).Loops(i)
                    SendFileDBtoDLL(miUnitNumber, i)
                Next
            End If
        Finally
            bNewCfgUnit = 255
            frmWaiter.Close()
        End Try
        bNewLoad = True
    End Sub
#End Region

End Class
