' Runs a setup screen with several jobs. It changes the interface language and saves the choice to
' the settings file. It switches the Modbus fields between unit-ID and TCP layouts, collects a
' date and time through modal number-entry dialogs, and then sets the system clock. It also
' redraws live status on a timer. Load must set miUnitNumber and TempType before LocalizeText
' runs, because LocalizeText calls RefreshSCADA, which reads UnitIni(miUnitNumber), and
' FillVesselList, which reads TempType. The form shares module-level state with other code, such
' as UnitIni, VesselSize, MaintModeTimer, frmWait, ScanWait, TimerFlag and TimeEditFlag.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Threading
Imports System.Management

Imports B310CTRL

Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form

    Private Sub Label4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Unit1Modules_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Unit1Modules.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Each case acts only when the stored language differs from the selected one, then saves it,
    ''' switches the resource manager and relabels the form. That guard matters because LocalizeText
    ''' refills this combo and resets its SelectedIndex, which raises this handler again; at that
    ''' point the language already matches, so the handler does nothing and the loop ends.
    ''' </summary>
    Private Sub cmbLanguage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLanguage.SelectedIndexChanged
        Select Case cmbLanguage.SelectedIndex
            Case 0
                If MainIni.Language <> "English" Then
                    MainIni.Language = "English"
                    SaveIniValue("Language", MainIni.Language)
                    RM.Language = clsResMgr.Lang.English
                    LocalizeText()
                End If

            Case 1
                If MainIni.Language <> "German" Then
                    MainIni.Language = "German"
                    SaveIniValue("Language", MainIni.Language)
                    RM.Language = clsResMgr.Lang.German
                    LocalizeText()
                End If

            Case 2
                If MainIni.Language <> "French" Then
                    MainIni.Language = "French"
                    SaveIniValue("Language", MainIni.Language)
                    RM.Language = clsResMgr.Lang.French
                    LocalizeText()
                End If

            Case 3
                If MainIni.Language <> "Spanish" Then
                    MainIni.Language = "Spanish"
                    SaveIniValue("Language", MainIni.Language)
                    RM.Language = clsResMgr.Lang.Spanish
                    LocalizeText()
                End If

            ' Any other index, including -1 when nothing is selected, falls back to English.
            Case Else
                If MainIni.Language <> "English" Then
                    MainIni.Language = "English"
                    SaveIniValue("Language", MainIni.Language)
                    RM.Language = clsResMgr.Lang.English
                    LocalizeText()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the SCADA interface first, then refreshes which port, unit-ID and station-name
    ''' fields are visible for the new mode.
    ''' </summary>
    Private Sub cmbSCADAMode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSCADAMode.SelectedIndexChanged
        SetupSCADAInterface()
        Call RefreshSCADA()
    End Sub

    ''' <summary>
    ''' Index 0, or -1 when nothing is selected, gives the unit-ID layout: the comm-port value is
    ''' loaded but stays hidden. Any higher index gives the TCP layout, which shows the station name
    ''' and its button. In both layouts btnSetCompName ends up disabled.
    ''' </summary>
    Private Sub RefreshSCADA()
        Dim i As Integer

        i = cmbSCADAMode.SelectedIndex

        If i < 1 Then
            'hide TCP address stuff
            lblPort.Text = "Comm Port:"
            txtPort.Text = MainIni.SCADACommPort
            lblPort.Visible = False
            txtPort.Visible = False
            lblUID.Visible = True
            txtUnitID.Visible = True
            lblStName.Visible = False
            txtCompName.Visible = False
            btnSetCompName.Visible = False
            btnSetCompName.Enabled = False
        Else
            lblPort.Visible = False
            txtPort.Visible = False
            lblUID.Visible = False
            txtUnitID.Visible = False
            lblPort.Text = "TCP Port:"
            txtPort.Text = MainIni.SCADATCPPort
            lblStName.Visible = True
            txtCompName.Visible = True
            btnSetCompName.Visible = True
            btnSetCompName.Enabled = False

        End If

        ' Only modes 0 and 1 update the unit ID. An address outside 0 to 31 is shown as "Off": for
        ' example, -1 or 40 gives "Off", while 5 gives "5".
        If i = 0 Or i = 1 Then
            If UnitIni(miUnitNumber).ModbusAddress < 0 Or UnitIni(miUnitNumber).ModbusAddress > 31 Then
                txtUnitID.Text = "Off"
            Else
                txtUnitID.Text = CStr(UnitIni(miUnitNumber).ModbusAddress)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the modal number-entry dialog, tied to txtYear, with limits 2005 to 3000. The dialog
    ''' is disposed once ShowDialog returns. The hour, minute and day handlers below follow the same
    ''' steps with their own limits and labels.
    ''' </summary>
    Private Sub txtYear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYear.Click
        Dim LowLimit As Integer
        Dim HighLimit As Integer
        LowLimit = 2005
        HighLimit = 3000
        Dim frmNumber As New frmInNumber
        frmNumber.Visible = False
        frmNumber.SetMasterCtl(txtYear)
        frmNumber.SetUnitLoop(0, 255)
        frmNumber.IsPump(False)
        frmNumber.SetExistingValue("Year", txtYear.Text)
        frmNumber.SetChangeItem(255)
        frmNumber.SetLimits(LowLimit, HighLimit)
        frmNumber.ShowDialog()
        frmNumber.Dispose()
    End Sub

    ''' <summary>
    ''' Hours are limited to 0 through 23, matching the check in cmdSetTime_Click.
    ''' </summary>
    Private Sub txtHours_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHours.Click
        Dim LowLimit As Integer
        Dim HighLimit As Integer
        LowLimit = 0
        HighLimit = 23
        Dim frmNumber As New frmInNumber
        frmNumber.Visible = False
        frmNumber.SetMasterCtl(txtHours)
        frmNumber.SetUnitLoop(0, 255)
        frmNumber.IsPump(False)
        frmNumber.SetExistingValue("Hour", txtHours.Text)
        frmNumber.SetChangeItem(255)
        frmNumber.SetLimits(LowLimit, HighLimit)
        frmNumber.ShowDialog()
        frmNumber.Dispose()
    End Sub

    ''' <summary>
    ''' Minutes are limited to 0 through 59.
    ''' </summary>
    Private Sub txtMins_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMins.Click
        Dim LowLimit As Integer
        Dim HighLimit As Integer
        LowLimit = 0
        HighLimit = 59
        Dim frmNumber As New frmInNumber
        frmNumber.Visible = False
        frmNumber.SetMasterCtl(txtMins)
        frmNumber.SetUnitLoop(0, 255)
        frmNumber.IsPump(False)
        frmNumber.SetExistingValue("Minutes", txtMins.Text)
        frmNumber.SetChangeItem(255)
        frmNumber.SetLimits(LowLimit, HighLimit)
        frmNumber.ShowDialog()
        frmNumber.Dispose()
    End Sub

    ''' <summary>
    ''' Days are limited to 1 through 31 here; cmdSetTime_Click later applies the real month length.
    ''' </summary>
    Private Sub txtDay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDay.Click
        Dim LowLimit As Integer
        Dim HighLimit As Integer
        LowLimit = 1
        HighLimit = 31
        Dim frmNumber As New frmInNumber
        frmNumber.Visible = False
        frmNumber.SetMasterCtl(txtDay)
        frmNumber.SetUnitLoop(0, 255)
        frmNumber.IsPump(False)
        frmNumber.SetExistingValue("Day", txtDay.Text)
        frmNumber.SetChangeItem(255)
        frmNumber.SetLimits(LowLimit, HighLimit)
        frmNumber.ShowDialog()
        frmNumber.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a month-first date string and an hour:minute:00 time string from the controls, checks
    ''' each part, and then sets the system clock. For example, February (index 1), day 29, year
    ''' 2024, hour 7 and minute 5 give "2/29/2024" and "7:5:00". Any failed check paints that field
    ''' red and leaves at once, so TimeEditFlag and the button colour are not reset.
    ''' </summary>
    Private Sub cmdSetTime_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetTime.Click
        Dim NumValue As Integer
        Dim MaxDays As Integer
        Dim ErrString As String
        Dim ChangeString As String
        Dim j As Integer
        Dim DateString As String
        Dim TimeString As String
        Dim hgdd As String
        Dim hgmm As String
        hgdd = "/"
        hgmm = ":"
        NumValue = 0
        MaxDays = 31
        j = 0

        Try
            DateString = ""
            ' The combo index is zero-based, so 1 is added to get the month number. With no
            ' selection, j becomes 0, takes the Case Else length of 30, and the later parse of a
            ' "0/..." date throws.
            j = cmbMonth.SelectedIndex + 1
            ChangeString = cmbMonth.SelectedIndex + 1
            DateString = DateString & ChangeString & hgdd
            ' With Option Strict Off the text is converted implicitly. Empty or non-numeric text
            ' throws here and is reported by the Catch block below.
            NumValue = txtDay.Text

            Select Case j
                Case 1, 3, 5, 7, 8, 10, 12
                    MaxDays = 31
                Case 2
                    ' February always allows 29 days whatever the year. A 29th in a non-leap year
                    ' passes here, and parsing then rejects it with an exception.
                    MaxDays = 29
                Case Else
                    MaxDays = 30
            End Select

            ' For example, day 31 with month 4 fails because MaxDays is 30, so txtDay turns red
            ' and nothing is set.
            If (NumValue > 0 And NumValue <= MaxDays) Then
                ChangeString = CStr(NumValue)
                txtDay.ForeColor = System.Drawing.Color.Black
            Else
                txtDay.ForeColor = System.Drawing.Color.Red
                Exit Sub
            End If

            DateString = DateString & ChangeString & hgdd

            ChangeString = txtYear.Text

            ' Only the year's length is checked (one to four characters), not its digits. Text
            ' that is not a number passes here and fails later when the date is parsed.
            If Len(ChangeString) > 0 And Len(ChangeString) < 5 Then
                txtYear.ForeColor = System.Drawing.Color.Black
            Else
                txtYear.ForeColor = System.Drawing.Color.Red
                Exit Sub
            End If

            DateString = DateString & ChangeString
            ErrString = DateString

            ' Time Now
            TimeString = ""

            ' Hours
            NumValue = txtHours.Text
            ' Hours are checked to 0 through 23; text that is not a number throws during the
            ' conversion above.
            If NumValue >= 0 And NumValue < 24 Then
                ChangeString = CStr(NumValue)
                txtHours.ForeColor = System.Drawing.Color.Black
            Else
                txtHours.ForeColor = System.Drawing.Color.Red
                Exit Sub
            End If
            TimeString = TimeString & ChangeString & hgmm

            ' minutes
            NumValue = txtMins.Text
            ' Minutes are checked to 0 through 59.
            If NumValue >= 0 And NumValue < 60 Then
                ChangeString = CStr(NumValue)
                txtMins.ForeColor = System.Drawing.Color.Black
            Else
                txtMins.ForeColor = System.Drawing.Color.Red
                Exit Sub
            End If
            TimeString = TimeString & ChangeString & hgmm

            'seconds
            TimeString = TimeString & "00"

            Dim strTimeStr As String 'String To set time To
            Dim strDateStr As String 'String to set date to
            strTimeStr = TimeString
            strDateStr = ErrString

            ' Assigning TimeOfDay and Today changes the system clock, not just a value in this
            ' program. The time uses CDate; the date is parsed month first with the invariant culture.
            TimeOfDay = CDate(strTimeStr) 'set TimeOfDay to time
            Today = Date.Parse(strDateStr, System.Globalization.CultureInfo.InvariantCulture) 'set Today to date

            TimeOfDay = CDate(strTimeStr) 'set TimeOfDay to time
            Today = Date.Parse(strDateStr, System.Globalization.CultureInfo.InvariantCulture) 'set Today to date

        Catch ex As Exception
            ' Shows the message and stack trace in a box, then writes a fatal entry if an event
            ' logger exists.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:SaveNewTime")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Fatal, clsQUAVOVEXEventLogger.LogTargets.LFT, ex.Message & ex.StackTrace)
        Finally

        End Try

        ' This runs after a successful set or a caught exception, but not after a failed field
        ' check, because those checks leave the method earlier.
        TimeEditFlag = False
        cmdSetTime.BackColor = System.Drawing.Color.MediumBlue

    End Sub

#Region "setup form load"
    Private Sub frmTabSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Sets the unit number and type here, before LocalizeText, because LocalizeText reads both
        ' through RefreshSCADA and FillVesselList.
        PositionScreen(Me)

        miUnitNumber = UnitNumber
        TempType = UnitIni(miUnitNumber).UnitType


        ' The gas-mix option starts disabled; Timer1_Tick enables it only while MaintModeTimer is
        ' not zero.
        chkGasMix.Enabled = False
        LocalizeText()

        'Get the computer name
        Dim strName As String
        Dim byteName(255) As Byte
        Dim dwNameSize As Integer
        Dim i As Integer

        ' The size passed in matches the 256-byte buffer (indexes 0 to 255).
        dwNameSize = 256

        If GetComputerName(byteName, dwNameSize) Then
            strName = ""
            i = 0
            ' Copies bytes up to the first zero byte into the name, one character per byte through
            ' Chr.
            Do While byteName(i) <> 0
                strName &= Chr(byteName(i))
                i += 1
            Loop

            txtCompName.Text = strName
        Else
            ' A failed lookup only logs an entry; the computer-name box keeps whatever it held.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Fatal, clsQUAVOVEXEventLogger.LogTargets.LFT, "In frmTabSetup.Load: GetComputerName failed.")
        End If

        ' Opens on the controller tab and clears the change and time-edit flags, so loading the
        ' form does not count as an edit.
        tabSetup.SelectedTab = tabController
        tabSetup.Refresh()
        bChanged = False
        TimeEditFlag = False

    End Sub
#End Region

    ''' <summary>
    ''' Reapplies every label from the resource manager. For each list it saves the current
    ''' SelectedIndex, clears and refills the items, then restores the index, so the selection
    ''' survives a language change. Any exception is logged and the labels after the failing line
    ''' keep their old text.
    ''' </summary>
    Private Sub LocalizeText()
        Try

            tabController.Text = RM.Rs("CTSET")
            tabHardware.Text = RM.Rs("HSET")
            tabRegional.Text = RM.Rs("SSET")

            lblType.Text = RM.Rs("UT") '"Unit Type:"
            lblName.Text = RM.Rs("UN") '"Unit Name:"
            lblSize.Text = RM.Rs("VS") '"Vessel Size:"

            Label12.Text = RM.Rs("NTMFC") '"# of TMFCs:"
            Label22.Text = RM.Rs("RNG") '"Range:"
            Label26.Text = RM.Rs("OPMD") '"Operating Mode:"
            Label16.Text = RM.Rs("GOP") '"Gas Control Options:"
            Label18.Text = RM.Rs("DOP") '"DO Control Options:"
            optDualpH.Text = RM.Rs("2DO") '"DO and pH control "
            optRedox.Text = RM.Rs("RDX") '"Reduction-Oxidation Potential control"
            cmdDone.Text = RM.Rs("SAVC") '"Save Controller Settings"
            opt2Gas.Text = RM.Rs("CC2G") '"pH control with two feed gases: CO2 and air"
            opt3GasDO.Text = RM.Rs("CC3G") '"pH control with three gases: air, pure O2, and CO2"
            opt3GasCCpH.Text = RM.Rs("CCPH") '"DO control with three gases: air, pure O2, and pH-Adjust"
            opt4Gas.Text = RM.Rs("C4G") '"DO and pH control with four feed gases: CO2, pure O2, and air"
            optO2Enrh.Text = RM.Rs("FO2") '"Gas feed O2 enrichment/in vivo DO control"
            opt3GasNH3.Text = RM.Rs("FNH3") '"pH control with NH3-water and pH Adjust"
            Label14.Text = RM.Rs("LANG") '"Language:"
            cmdUpdate.Text = RM.Rs("UPD") '"Update"
            cmdCal.Text = RM.Rs("CAL") '"Calibrate"
            cmdSetTime.Text = RM.Rs("SET") '"SET"
            cmdRefresh.Text = RM.Rs("REF") '"Refresh"

            GroupBox9.Text = RM.Rs("TS") '"Timer Settings"
            GroupBox4.Text = RM.Rs("DATE") '"Date and Time"
            GroupBox8.Text = RM.Rs("SW") '"Software Version"

            Label1.Text = RM.Rs("NHW") '"Number and Setup of Hardware"

            Label6.Text = RM.Rs("UNM") & "1"
            Label5.Text = RM.Rs("UNM") & "2"
            Label4.Text = RM.Rs("UNM") & "3"

            GroupBox3.Text = RM.Rs("SCADA") '"Modbus Setup"
            Label13.Text = RM.Rs("SCMD") '"Communication Mode"
            lblPort.Text = RM.Rs("TCP") '"TCP Port #"
            lblUID.Text = RM.Rs("UID") '"Unit ID #"
            cmdSetSCADA.Text = RM.Rs("SET") '"SET"
            cmdScan.Text = RM.Rs("SCAN") '"Hardware Scan"

            Dim i As Integer
            i = cmbLanguage.SelectedIndex
            cmbLanguage.Items.Clear()
            cmbLanguage.Items.Add(RM.Rs("LAN1")) ' "English")
            cmbLanguage.SelectedIndex = i

            i = cmbMode.SelectedIndex
            cmbMode.Items.Clear()
            cmbMode.Items.Add(RM.Rs("FERM")) '"Fermenter")
            cmbMode.Items.Add(RM.Rs("CELL")) '"Cell Culture")
            cmbMode.SelectedIndex = i

            i = cmbMonth.SelectedIndex
            cmbMonth.Items.Clear()
            cmbMonth.Items.Add(RM.Rs("JAN"))  ' "January")
            cmbMonth.Items.Add(RM.Rs("FEB"))  '"February")
            cmbMonth.Items.Add(RM.Rs("MAR"))  '"March")
            cmbMonth.Items.Add(RM.Rs("APR"))  '"April")
            cmbMonth.Items.Add(RM.Rs("MAY"))  '"May")
            cmbMonth.Items.Add(RM.Rs("JUN"))  '"June")
            cmbMonth.Items.Add(RM.Rs("JUL"))  '"July")
            cmbMonth.Items.Add(RM.Rs("AUG"))  '"August")
            cmbMonth.Items.Add(RM.Rs("SEP"))  '"September")
            cmbMonth.Items.Add(RM.Rs("OCT"))  '"October")
            cmbMonth.Items.Add(RM.Rs("NOV"))  '"November")
            cmbMonth.Items.Add(RM.Rs("DEC"))  '"December")
            cmbMonth.SelectedIndex = i


            ' The SCADA list is always rebuilt with one entry and set to index 0. Moving from -1
            ' to 0 raises cmbSCADAMode_SelectedIndexChanged, and the two calls below then run the
            ' same refresh again.
            i = 0
            cmbSCADAMode.Items.Clear()
            cmbSCADAMode.Items.Add("QUAVOVEX Modbus")


            cmbSCADAMode.SelectedIndex = i

            RefreshSCADA()
            SetupSCADAInterface()

            ' The IP, gateway and subnet fields are shown, and filled by RefreshIPAddr, only when
            ' gSBCType equals that exact board string; otherwise they stay hidden.
            If gSBCType = "PCM-9562" Then
                Label7.Visible = True
                Label11.Visible = True
                Label19.Visible = True
                txtIP.Visible = True
                txtDG.Visible = True
                txtSN.Visible = True
                RefreshIPAddr()
            Else
                Label7.Visible = False
                Label11.Visible = False
                Label19.Visible = False
                txtIP.Visible = False
                txtDG.Visible = False
                txtSN.Visible = False
            End If

            FillVesselList()

            lblCycle.Text = RM.Rs("CCMC") '"Cell Culture Maintenance Mode Cycle"
            lblCyTime.Text = RM.Rs("CCTM") '"Cycle Sterilize Time"
            lblOffTime.Text = RM.Rs("CCOF") '"TMFC Be Off When Sterilizing"


        Catch ex As Exception
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Fatal, clsQUAVOVEXEventLogger.LogTargets.LFT, "In frmTabSetup.LocalizeText: " & ex.Message & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the vessel sizes for the unit type and clamps VesselSize to the list just built. Type
    ''' 0 has four sizes (index 0 to 3), type 2 has two (0 to 1), and any other type has one fixed
    ''' entry. For example, type 2 with VesselSize 3 resets VesselSize to 0 before it is selected.
    ''' </summary>
    Private Sub FillVesselList()
        cmbVesselSize.Items.Clear()

        If TempType = 0 Then
            cmbVesselSize.Items.Add("1.3 " & RM.Rs("LIT")) '"Liters")
            cmbVesselSize.Items.Add("3.0 " & RM.Rs("LIT")) '"Liters")
            cmbVesselSize.Items.Add("7.5 " & RM.Rs("LIT")) '"Liters")
            cmbVesselSize.Items.Add("14 " & RM.Rs("LIT")) '"Liters")
            If VesselSize > 3 Then VesselSize = 0
        ElseIf TempType = 2 Then
            cmbVesselSize.Items.Add("19.5 " & RM.Rs("LIT")) '"Liters")
            cmbVesselSize.Items.Add("40 " & RM.Rs("LIT")) '"Liters")
            If VesselSize > 1 Then VesselSize = 0
        Else
            cmbVesselSize.Items.Add("BF415 Vessel")
            VesselSize = 0
        End If

        cmbVesselSize.SelectedIndex = VesselSize

        ' The size can be changed in every case except type 2 outside maintenance mode
        ' (MaintModeTimer equal to 0).
        If TempType = 2 And MaintModeTimer = 0 Then
            cmbVesselSize.Enabled = False
        Else
            cmbVesselSize.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' TimerFlag stops a tick from starting its work while another tick's work is still in
    ''' progress. Nothing runs while bSSFlag is True.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        If TimerFlag = True Then Exit Sub
        TimerFlag = True
        If bSSFlag = False Then

            ' While a wait form exists, each tick only advances its progress bar and skips the
            ' status refresh.
            If frmWait IsNot Nothing Then
                Dim nWaitTime As Integer
                ' Integer division sets the step: with 6 the bar moves 0, 3, 6 and closes on the
                ' third tick; with 3 it moves 0, 6 and closes on the second.
                If bAddingHdw Then nWaitTime = 6 Else nWaitTime = 3
                If ScanWait < nWaitTime Then
                    ScanWait = ScanWait + 20 \ nWaitTime
                    frmWait.pbProgress.Value = ScanWait
                    frmWait.Refresh()
                Else
                    ' Resets the counter and the hardware-adding flag so the next scan starts from
                    ' zero. Clearing frmWait sends later ticks to the status branch.
                    ScanWait = 0
                    bAddingHdw = False
                    frmWait.Hide()
                    frmWait.Close()
                    frmWait = Nothing
                End If
                Refresh()
            Else
                ' Refreshes the flow controllers, the main and auxiliary pH readings, and the
                ' controller, then sets the controls for maintenance mode.
                RefreshTMFC()
                RefreshMainpH()
                RefreshAuxPh()

                RefreshController()

                ' With MaintModeTimer at 0, the maintenance-only buttons, the revision labels and
                ' the mixing options are hidden or disabled. The TMFC box is checked only when the
                ' unit has TMFCs.
                If MaintModeTimer = 0 Then
                    btnStatus.Visible = False
                    btnTrend.Visible = False
                    cmdMaint.BackColor = System.Drawing.Color.MediumBlue
                    cmdMaint.ForeColor = System.Drawing.Color.White
                    cmdMaint.Text = "Maintenance"
                    cmdVol.Visible = False
                    cmdExit.Visible = False
                    Button1.Visible = False

                    btnClrErrs.Visible = False
                    chkOvlMix.Enabled = False

                    chkGasMix.Enabled = False

                    If UnitIni(miUnitNumber).NumTMFCs = 0 Then
                        chkTMFC.Checked = False
                    Else
                        ' The box is set only when it is not already checked, so an
                        ' already-checked box is left alone on every tick.
                        If chkTMFC.Checked = False Then chkTMFC.Checked = True
                    End If

                    lblDLLRev.Visible = False
                    lblBios.Visible = False
                Else
                    ' In maintenance mode the foam, gas-mix and pump options are enabled, and the
                    ' TMFC box follows NumTMFCs.
                    chkFoam.Enabled = True
                    chkGasMix.Enabled = True
                    chkPumps.Enabled = True
                    If UnitIni(miUnitNumber).NumTMFCs > 0 Then
                        chkTMFC.Checked = True
                    Else
                        chkTMFC.Checked = False
                    End If

                    lblDLLRev.Visible = True
                    lblBios.Visible = True

                End If
            End If

            ' The whole-screen refresh runs after either branch, whenever bSSFlag is False.
            RefreshScreen()
        End If

        ' Releases the guard so the next tick can run.
        TimerFlag = False
    End Sub


End Class
