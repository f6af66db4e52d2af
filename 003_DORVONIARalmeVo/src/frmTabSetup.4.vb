Option Strict Off
Option Explicit On

Imports B310CTRL

Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form
#Region "Variables"

#End Region

#Region " Windows Form Designer generated code "

#End Region

#Region " Setup Tab "
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Unit1Modules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Unit1Modules.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Each case saves the language only when it differs from MainIni.Language, then switches RM
    ''' and rebuilds all captions. The guard matters because LocalizeText refills cmbLanguage and
    ''' reassigns its SelectedIndex, which raises this event again; on that second pass the language
    ''' already matches, so nothing is saved or relocalized and the recursion stops.
    ''' </summary>
    Private Sub cmbLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguage.SelectedIndexChanged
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

            ' Any index past 3, including -1 when nothing is selected, falls back to English.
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
    ''' Also fires when LocalizeText refills cmbSCADAMode and restores its selection, so the SCADA
    ''' fields are redrawn after every language change before SetupSCADAInterface runs.
    ''' </summary>
    Private Sub cmbSCADAMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSCADAMode.SelectedIndexChanged
        RefreshSCADA()
        SetupSCADAInterface()
    End Sub

    ''' <summary>
    ''' Sets the visibility of the port, unit ID and computer name controls from
    ''' cmbSCADAMode.SelectedIndex, then fills txtUnitID from the stored address for that mode. It
    ''' runs after LocalizeText has set lblPort.Text, so the fixed port captions here are the ones
    ''' that end up on screen.
    ''' </summary>
    Private Sub RefreshSCADA()
        Dim nMode As Integer

        nMode = cmbSCADAMode.SelectedIndex
        ' Indexes 0 and 1 are the two serial protocols, which use a unit address. Any higher index
        ' takes the computer name branch. An index of -1 (no selection) also lands here, and later
        ' shows "Off".
        If nMode < 2 Then
            lblPort.Text = "Comm Port:"
            txtPort.Text = CStr(MainIni.SCADACommPort)
            lblPort.Visible = False
            txtPort.Visible = False
            lblUID.Visible = True
            txtUnitID.Visible = True

            lblStName.Visible = False
            txtCompName.Visible = False
            btnSetCompName.Visible = False
            btnSetCompName.Enabled = False

        Else
            ' The port controls stay hidden in both branches; only their text differs, loaded from
            ' the comm port or the TCP port setting.
            lblPort.Visible = False
            txtPort.Visible = False
            lblUID.Visible = False
            txtUnitID.Visible = False

            lblPort.Text = "TCP Port:"
            txtPort.Text = CStr(MainIni.SCADATCPPort)

            lblStName.Visible = True
            txtCompName.Visible = True
            btnSetCompName.Visible = True
            ' The computer name controls are shown, but the set button stays disabled here;
            ' nothing in this method enables it.
            btnSetCompName.Enabled = False
        End If
        If nMode = 0 Then
            ' The first mode accepts addresses 0 to 98 inclusive. Any other stored value, such as
            ' -1, is shown as "Off" instead of a number.
            If UnitIni(miUnitNumber).AFSAddress < 0 Or UnitIni(miUnitNumber).AFSAddress > 98 Then
                txtUnitID.Text = "Off"
            Else
                txtUnitID.Text = CStr(UnitIni(miUnitNumber).AFSAddress)
            End If
        ElseIf nMode = 1 Then
            ' The second mode accepts only 0 to 31, so a stored address of 40 shows "Off" even
            ' though it would be valid in the first mode.
            If UnitIni(miUnitNumber).ModbusAddress < 0 Or UnitIni(miUnitNumber).ModbusAddress > 31 Then
                txtUnitID.Text = "Off"
            Else
                txtUnitID.Text = CStr(UnitIni(miUnitNumber).ModbusAddress)
            End If
        Else
            ' No address applies when no mode or a higher mode is selected.
            txtUnitID.Text = "Off"
        End If

    End Sub

    ''' <summary>
    ''' Opens the numeric entry dialog modally for month 1 to 12 (inclusive), seeded with the
    ''' current text and bound to txtMonth. Of the date and time editors, this is the only one that
    ''' sets TimeEditFlag.
    ''' </summary>
    Private Sub txtMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMonth.Click
        Dim InFrm As New frmInNumber
        Dim nMin, nMax As Integer 'Ranges are inclusive
        Dim StrTitle, sTmp As String

        sTmp = Me.txtMonth.Text
        TimeEditFlag = True
        nMin = 1
        nMax = 12
        StrTitle = "Month"
        InFrm.Visible = False
        InFrm.SetMasterCtl(txtMonth)
        InFrm.SetUnitLoop(0, 255) 'Setting samples, not units
        InFrm.IsPump(False)
        InFrm.SetExistingValue(StrTitle, sTmp)
        InFrm.SetChangeItem(255)
        InFrm.SetLimits(nMin, nMax)

        ' ShowDialog blocks until the entry form closes, so InFrm lives only for this click.
        InFrm.ShowDialog()
        InFrm.Dispose()

    End Sub

    Private Sub txtYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear.Click
        Dim InFrm As New frmInNumber
        Dim nMin, nMax As Integer 'Ranges are inclusive
        Dim StrTitle, sTmp As String

        sTmp = Me.txtYear.Text
        ' Years 2005 to 3000 are accepted here, while cmdSetTime_Click accepts any 1 to 4 digit
        ' year above 2004; both bounds match at the low end.
        nMin = 2005
        nMax = 3000
        StrTitle = "Year"
        InFrm.Visible = False
        InFrm.SetMasterCtl(txtYear)
        InFrm.SetUnitLoop(0, 255) 'Setting samples, not units
        InFrm.IsPump(False)
        InFrm.SetExistingValue(StrTitle, sTmp)
        InFrm.SetChangeItem(255)
        InFrm.SetLimits(nMin, nMax)

        InFrm.ShowDialog()
        InFrm.Dispose()

    End Sub

    ''' <summary>
    ''' Same dialog pattern as the month editor, limited to 0 to 23, the same range cmdSetTime_Click
    ''' checks.
    ''' </summary>
    Private Sub txtHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHours.Click
        Dim InFrm As New frmInNumber
        Dim nMin, nMax As Integer 'Ranges are inclusive
        Dim StrTitle, sTmp As String
        sTmp = Me.txtHours.Text
        nMin = 0
        nMax = 23
        StrTitle = "Hour"

        InFrm.Visible = False
        InFrm.SetMasterCtl(txtHours)
        InFrm.SetUnitLoop(0, 255) 'Setting samples, not units
        InFrm.IsPump(False)
        InFrm.SetExistingValue(StrTitle, sTmp)
        InFrm.SetChangeItem(255)
        InFrm.SetLimits(nMin, nMax)

        InFrm.ShowDialog()
        InFrm.Dispose()

    End Sub

    ''' <summary>
    ''' Limited to 0 to 59, matching the minute check in cmdSetTime_Click.
    ''' </summary>
    Private Sub txtMins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMins.Click
        Dim InFrm As New frmInNumber
        Dim nMin, nMax As Integer 'Ranges are inclusive
        Dim StrTitle, sTmp As String
        sTmp = Me.txtMins.Text
        nMin = 0
        nMax = 59
        StrTitle = "Minutes"

        InFrm.Visible = False
        InFrm.SetMasterCtl(txtMins)
        InFrm.SetUnitLoop(0, 255) 'Setting samples, not units
        InFrm.IsPump(False)
        InFrm.SetExistingValue(StrTitle, sTmp)
        InFrm.SetChangeItem(255)
        InFrm.SetLimits(nMin, nMax)

        InFrm.ShowDialog()
        InFrm.Dispose()
    End Sub

    Private Sub txtAMPM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAMPM.Click

    End Sub

    ''' <summary>
    ''' Allows 1 to 31 for every month; cmdSetTime_Click applies the tighter per-month limit when
    ''' the time is set.
    ''' </summary>
    Private Sub txtDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDay.Click
        Dim InFrm As New frmInNumber
        Dim nMin, nMax As Integer 'Ranges are inclusive
        Dim StrTitle, sTmp As String

        sTmp = Me.txtDay.Text
        nMin = 1
        nMax = 31
        StrTitle = "Day"

        InFrm.Visible = False
        InFrm.SetMasterCtl(txtDay)
        InFrm.SetUnitLoop(0, 255) 'Setting samples, not units
        InFrm.IsPump(False)
        InFrm.SetExistingValue(StrTitle, sTmp)
        InFrm.SetChangeItem(255)
        InFrm.SetLimits(nMin, nMax)

        InFrm.ShowDialog()
        InFrm.Dispose()

    End Sub

    ''' <summary>
    ''' Checks the month, day, year, hour and minute fields in order and builds a "M/D/YYYY" date
    ''' string and an "H:M:00" time string, then writes both to the system clock. The first failing
    ''' field is turned red and the method returns without changing the clock.
    ''' </summary>
    Private Sub cmdSetTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetTime.Click
        Dim Hrs, Month, Days, BaseYr, Mins As Integer
        Dim Sep, Sep2 As String
        Dim TimeStr As String
        Dim iIndex As String
        Dim MaxDays As Integer
        Dim SavedDate, SavedTime As String

        Sep2 = "/"
        Sep = ":"
        ' Years must be strictly greater than this value, so 2004 itself is rejected.
        BaseYr = 2004
        MaxDays = 31
        Month = 0

        Try
            TimeStr = ""
            ' The combo is zero-based, so index 2 gives month 3. With no selection the index is
            ' -1, giving month 0, which takes the 30-day case below and puts "0/" in the date.
            Month = cmbMonth.SelectedIndex + 1
            iIndex = CStr(cmbMonth.SelectedIndex + 1)
            TimeStr = TimeStr & iIndex & Sep2
            Days = CInt(txtDay.Text)
            ' Worked example: March (index 2), day 15, year "2024" builds "3/15/2024". Day 31 in
            ' April fails the 30-day limit, and txtDay turns red.
            Select Case Month
                Case 1, 3, 5, 7, 8, 10, 12
                    MaxDays = 31
                ' February always allows 29 days; the year is not consulted, so leap-year
                ' correctness is left to the system call.
                Case 2
                    MaxDays = 29
                Case Else
                    MaxDays = 30
            End Select
            If Days > 0 And Days <= MaxDays Then
                iIndex = CStr(Days)
            Else
                txtDay.ForeColor = Color.Red
                Exit Sub
            End If
            TimeStr = TimeStr & iIndex & Sep2
            iIndex = txtYear.Text
            ' The year text must be 1 to 4 characters long; an empty field or a five-character one
            ' is marked red.
            If Len(iIndex) > 0 And Len(iIndex) < 5 Then
                ' The empty Then branch means a valid year simply continues. A year of 2004 or
                ' lower exits without turning the field red.
                If CInt(iIndex) > BaseYr Then
                Else
                    Exit Sub
                End If
            Else
                txtYear.ForeColor = Color.Red
                Exit Sub
            End If
            TimeStr = TimeStr & iIndex
            SavedDate = TimeStr
            TimeStr = ""
            ' CInt on empty or non-numeric text throws and is handled by the Catch below. The same
            ' applies to the day, month-derived and minute conversions.
            Hrs = CInt(txtHours.Text)
            If Hrs >= 0 And Hrs < 24 Then
                iIndex = CStr(Hrs)
            Else
                txtHours.ForeColor = Color.Red
                Exit Sub
            End If
            TimeStr = TimeStr & iIndex & Sep
            Mins = CInt(txtMins.Text)
            If Mins >= 0 And Mins < 60 Then
                iIndex = CStr(Mins)
            Else
                txtMins.ForeColor = Color.Red
                Exit Sub
            End If
            TimeStr = TimeStr & iIndex & Sep
            ' Seconds are always written as zero, so 9 hours and 5 minutes becomes "9:5:00".
            TimeStr = TimeStr & "00"
            SavedTime = TimeStr

            ' The date is set before the time. Both assignments change the operating system clock
            ' through the Visual Basic runtime, and any failure they raise goes to the Catch.
            DateAndTime.DateString = SavedDate
            DateAndTime.TimeString = SavedTime

        Catch ex As Exception
            ' Shows the message and stack trace to the user, then also writes them to the log file
            ' when an event logger exists.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:SaveNewTime")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try

        ' Reached after success or after a caught exception, but not after the validation exits
        ' above.
        TimeEditFlag = False

        Me.cmdSetTime.BackColor = Color.MediumBlue
        Return
    End Sub

    ''' <summary>
    ''' Load fixes which unit this screen edits and that unit's type before localizing, because
    ''' LocalizeText and FillVesselList both branch on TempType.
    ''' </summary>
    Private Sub frmTabSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PositionScreen(Me)
        ' From here on the screen reads UnitIni only through miUnitNumber.
        miUnitNumber = UnitNumber
        TempType = UnitIni(miUnitNumber).UnitType
        ' This also fills the language, mode, month, SCADA and vessel lists, and runs
        ' RefreshSCADA.
        LocalizeText()

        'Get the local computer name
        Dim nameBuff(255) As Byte
        Dim nBufLen As Integer
        Dim strName, strTmp As String
        Dim bRetCode As Boolean
        Dim i As Integer

        ' The buffer is declared with upper bound 255, so it holds 256 bytes, which is the size
        ' passed in.
        nBufLen = 256
        bRetCode = GetComputerName(nameBuff, nBufLen)

        If bRetCode = True Then
            'Translate the name
            strName = ""
            i = 0
            ' The name is read one byte per character up to the first zero byte. A name of n
            ' characters leaves that zero at index n.
            While nameBuff(i) <> 0
                strTmp = Chr(nameBuff(i))
                strName = strName & strTmp
                i += 1
            End While

            Me.txtCompName.Text = strName
        Else
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "In frmTabSetup.Load: GetComputerName failed.")
            End If
        End If


        Me.lblRecipeFile.Text = ""
        ' Privileged users get index 1 and others index 0, but the SelectedTab assignment right
        ' after always ends on tabController.
        If CurrentPrivilegeLevel > 0 Then
            tabSetup.SelectedIndex = 1
        Else
            tabSetup.SelectedIndex = 0
        End If
        Me.tabSetup.SelectedTab = tabController
        Me.tabSetup.Refresh()
        ' Load resets the change, time-edit and new-load flags so each opening starts clean.
        bChanged = False
        TimeEditFlag = False
        bNewLoad = True

    End Sub

    ''' <summary>
    ''' Sets every caption from the RM string table for the current language, then rebuilds the
    ''' combo lists while keeping their selected indexes. The whole body is in one Try, so a missing
    ''' string stops the remaining captions from being set and shows the exception text.
    ''' </summary>
    Private Sub LocalizeText()
        Dim Index As Integer

        Try
            Me.tabController.Text = RM.Rs("CTSET")
            Me.tabRecipe.Text = RM.Rs("RCP")
            Me.tabHardware.Text = RM.Rs("HSET")
            Me.tabRegional.Text = RM.Rs("SSET")

            Me.lblType.Text = RM.Rs("UT")

            Me.lblName.Text = RM.Rs("UN")
            Me.lblSize.Text = RM.Rs("VS")

            Me.Label12.Text = RM.Rs("NTMFC")
            Me.Label22.Text = RM.Rs("RNG")
            Me.Label26.Text = RM.Rs("OPMD")
            Me.Label16.Text = RM.Rs("GOP")
            Me.Label18.Text = RM.Rs("DOP")
            ' For TempType 2 these two captions are fixed text and are not translated; Timer1_Tick
            ' applies the same choice on every tick.
            If TempType = 2 Then
                Me.chkOvlMix.Text = "0 - 15 SLPM"
                Me.chkOvlTMFC.Text = "0 - 32 SLPM"
            Else
                Me.chkOvlMix.Text = RM.Rs("GMX")
                Me.chkOvlTMFC.Text = RM.Rs("MFC")
            End If
            Me.optDualpH.Text = RM.Rs("2DO")
            Me.optRedox.Text = RM.Rs("RDX")
            Me.cmdDone.Text = RM.Rs("SAVC")

            Me.opt2Gas.Text = RM.Rs("CC2G")
            Me.opt3GasDO.Text = RM.Rs("CC3G")
            Me.opt3GasCCpH.Text = RM.Rs("CCPH")
            Me.opt4Gas.Text = RM.Rs("C4G")

            Me.optO2Enrh.Text = RM.Rs("FO2")
            Me.opt3GasCO2.Text = RM.Rs("FCO2")
            Me.opt3GasNH3.Text = RM.Rs("FNH3")

            Me.Label20.Text = RM.Rs("SRCP")
            Me.Label23.Text = RM.Rs("ARCP")
            Me.cmdSave.Text = RM.Rs("SAV")
            Me.cmdSvAs.Text = RM.Rs("SVAS")
            Me.cmdLoad.Text = RM.Rs("LD")
            Me.cmdFactory.Text = RM.Rs("DEF")
            Me.cmdDelete.Text = RM.Rs("DEL")

            Me.Label14.Text = RM.Rs("LANG")
            Me.grpUpdate.Text = RM.Rs("UPF")
            Me.cmdUpdate.Text = RM.Rs("UPD")
            Me.cmdCal.Text = RM.Rs("CAL")
            Me.cmdSetTime.Text = RM.Rs("SET")
            Me.cmdRefresh.Text = RM.Rs("REF")

            Me.GroupBox9.Text = RM.Rs("TS")
            Me.GroupBox4.Text = RM.Rs("DATE")
            Me.GroupBox8.Text = RM.Rs("SW")

            Me.Label1.Text = RM.Rs("NHW")
            ' The four unit labels share one string with the unit number appended, numbered in
            ' reverse order of the label names.
            Me.Label6.Text = RM.Rs("UNM") & "1"
            Me.Label5.Text = RM.Rs("UNM") & "2"
            Me.Label4.Text = RM.Rs("UNM") & "3"
            Me.Label3.Text = RM.Rs("UNM") & "4"

            Me.GroupBox3.Text = RM.Rs("SCADA")
            Me.Label13.Text = RM.Rs("SCMD")
            Me.lblPort.Text = RM.Rs("TCP")
            Me.lblUID.Text = RM.Rs("UID")
            Me.cmdSetSCADA.Text = RM.Rs("SET")

            Me.cmdScan.Text = RM.Rs("SCAN")


            ' Clearing the items resets SelectedIndex to -1, so restoring the saved index raises
            ' SelectedIndexChanged again. The language handler ignores that because the language
            ' has not changed.
            Index = cmbLanguage.SelectedIndex
            cmbLanguage.Items.Clear()
            cmbLanguage.Items.Add(RM.Rs("LAN1"))
            cmbLanguage.SelectedIndex = Index

            Index = cmbMode.SelectedIndex
            cmbMode.Items.Clear()
            cmbMode.Items.Add(RM.Rs("FERM"))
            cmbMode.Items.Add(RM.Rs("CELL"))
            cmbMode.SelectedIndex = Index

            Index = cmbMonth.SelectedIndex
            cmbMonth.Items.Clear()
            cmbMonth.Items.Add(RM.Rs("JAN"))
            cmbMonth.Items.Add(RM.Rs("FEB"))
            cmbMonth.Items.Add(RM.Rs("MAR"))
            cmbMonth.Items.Add(RM.Rs("APR"))
            cmbMonth.Items.Add(RM.Rs("MAY"))
            cmbMonth.Items.Add(RM.Rs("JUN"))
            cmbMonth.Items.Add(RM.Rs("JUL"))
            cmbMonth.Items.Add(RM.Rs("AUG"))
            cmbMonth.Items.Add(RM.Rs("SEP"))
            cmbMonth.Items.Add(RM.Rs("OCT"))
            cmbMonth.Items.Add(RM.Rs("NOV"))
            cmbMonth.Items.Add(RM.Rs("DEC"))
            cmbMonth.SelectedIndex = Index

            Index = cmbSCADAMode.SelectedIndex
            ' Any saved selection past the last entry is forced back to index 0. A -1 (nothing
            ' selected) is kept as it is.
            If Index > 1 Then
                Index = 0
            End If
            cmbSCADAMode.Items.Clear()
            cmbSCADAMode.Items.Add("AFS")
            cmbSCADAMode.Items.Add("BioFlo Modbus")
            ' Restoring the index raises cmbSCADAMode_SelectedIndexChanged, which already runs
            ' RefreshSCADA and SetupSCADAInterface before the explicit call on the next line.
            cmbSCADAMode.SelectedIndex = Index
            RefreshSCADA()

            ' The IP address fields are shown, and RefreshIPAddr is called, only when gSBCType
            ' matches the one board string tested here; otherwise all six controls are hidden.
            If gSBCType = "PCM-9562" Then
                Me.Label24.Visible = True
                Me.Label21.Visible = True
                Me.Label19.Visible = True
                Me.txtIP.Visible = True
                Me.txtDG.Visible = True
                Me.txtSN.Visible = True
                RefreshIPAddr()
            Else
                Me.Label24.Visible = False
                Me.Label21.Visible = False
                Me.Label19.Visible = False
                Me.txtIP.Visible = False
                Me.txtDG.Visible = False
                Me.txtSN.Visible = False
            End If

            ' Rebuilt here so the litre labels follow the new language.
            FillVesselList()
            Me.lblCycle.Text = RM.Rs("CCMC")
            Me.lblCyTime.Text = RM.Rs("CCTM")
            Me.lblOffTime.Text = RM.Rs("CCOF")

        Catch ex6 As Exception
            ' Shows the full exception text, which already includes the stack trace, followed by
            ' the stack trace again.
            MsgBox(ex6.ToString & ex6.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the vessel size list for the unit type and clamps VesselSize into it, because
    ''' assigning an index past the last entry to SelectedIndex would throw.
    ''' </summary>
    Private Sub FillVesselList()

        cmbVesselSize.Items.Clear()
        ' Type 0 always gets four entries; Ferm only changes their wording. Type 2 gets two, and
        ' every other type gets a single fixed entry.
        If TempType = 0 Then
            If Ferm Then
                cmbVesselSize.Items.Add("1.6 - 2.5 " & RM.Rs("LIT"))
                cmbVesselSize.Items.Add("3.3 - 5" & RM.Rs("LIT"))
                cmbVesselSize.Items.Add("6.6 -7.5 " & RM.Rs("LIT"))
                cmbVesselSize.Items.Add("14 " & RM.Rs("LIT"))
            Else
                cmbVesselSize.Items.Add("2.2 - 2.5 " & RM.Rs("LIT"))
                cmbVesselSize.Items.Add("5 " & RM.Rs("LIT"))
                cmbVesselSize.Items.Add("7.5 " & RM.Rs("LIT"))
                cmbVesselSize.Items.Add("14 " & RM.Rs("LIT"))
            End If
            ' Example: a saved index of 5 on a type 0 unit becomes 0, selecting the first entry.
            If VesselSize > 3 Then
                VesselSize = 0
            End If
        ElseIf TempType = 2 Then
            cmbVesselSize.Items.Add("16 " & RM.Rs("LIT"))
            cmbVesselSize.Items.Add("32 " & RM.Rs("LIT"))
            ' Type 2 has only indexes 0 and 1, so an index of 2 or 3 kept from a four-entry list
            ' resets to 0.
            If VesselSize > 1 Then
                VesselSize = 0
            End If

        Else
            cmbVesselSize.Items.Add("BF415 Vessel")
            ' With a single entry the index is always 0.
            VesselSize = 0
        End If
        cmbVesselSize.SelectedIndex = VesselSize
        'QUAVOVEX-92 and QUAVOVEX-98 enable vessel selection
        If TempType = 2 And MaintModeTimer = 0 Then
            Me.cmbVesselSize.Enabled = False
        Else
            Me.cmbVesselSize.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' While a scan progress window is open, the timer only advances its bar and closes it after a
    ''' fixed number of ticks. Otherwise it refreshes the unit data and sets check box captions,
    ''' visibility and enabled states from TempType and MaintModeTimer. In every case except the
    ''' screen saver skip, it ends with RefreshScreen.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim nWaittime As Integer

        ' A tick arriving while the previous one is still running returns without touching
        ' TimerFlag, so the running tick keeps ownership of the flag.
        If TimerFlag = True Then Exit Sub
        TimerFlag = True

        If bSSFlag Then
            GoTo EndIRQ
        End If

        ' Scan progress path: the refresh calls below are skipped until the window is closed.
        If Not frmWait Is Nothing Then
            If bAddingHdw Then
                nWaittime = 6
            Else
                nWaittime = 3
            End If
            If ScanWait < nWaittime Then
                ' Integer division gives steps of 20\6 = 3 when adding hardware and 20\3 = 6
                ' otherwise. So the bar reads 3 then 6, closing on the third tick, or reads 6,
                ' closing on the second tick.
                ScanWait = ScanWait + 20 \ nWaittime
                frmWait.pbProgress.Value = ScanWait
                frmWait.Refresh()
            Else
                ' Closing resets the counter and the add-hardware flag, and releases frmWait so
                ' the next tick takes the refresh path.
                ScanWait = 0
                bAddingHdw = False
                frmWait.Hide()
                frmWait.Close()
                frmWait = Nothing
            End If
            Me.Refresh()
        Else
            ' The three refreshes run on every tick with no scan window open, before the controls
            ' are set below.
            RefreshTMFC()
            RefreshAuxPh()
            RefreshController()

            ' The captions are set on every tick, overriding whatever LocalizeText left, and
            ' GroupBox11 is shown only for type 2.
            If TempType = 2 Then
                Me.chkOvlMix.Text = "0 - 15 SLPM"
                Me.chkOvlTMFC.Text = "0 - 32 SLPM"
                GroupBox11.Visible = True
            Else
                Me.chkOvlMix.Text = RM.Rs("GMX")
                Me.chkOvlTMFC.Text = RM.Rs("MFC")
                GroupBox11.Visible = False
            End If

            ' A zero MaintModeTimer means maintenance is off. The maintenance-only buttons are
            ' hidden and the Maintenance button gets its idle look.
            If MaintModeTimer = 0 Then
                btnStatus.Visible = False
                cmdMaint.BackColor = Color.MediumBlue
                cmdMaint.ForeColor = Color.White
                cmdMaint.Text = "Maintenance"
                cmdVol.Visible = False
                cmdExit.Visible = False
                Button1.Visible = False
                btnClrErrs.Visible = False
                ' For type 2 all six overlay and monitor check boxes are locked outside
                ' maintenance; other types keep the two overlay boxes enabled.
                If TempType = 2 Then ''Only disable AFC overlay and Monitor overlayflags QUAVOVEX 300
                    chkOvlMix.Enabled = False
                    chkOvlTMFC.Enabled = False
                    chkPress.Enabled = False
                    chkFOvl.Enabled = False
                    chkExCond.Enabled = False
                    chkMagDrv.Enabled = False
                Else
                    chkOvlMix.Enabled = True
                    chkOvlTMFC.Enabled = True
                End If
            Else
                ' In maintenance every type gets both overlay boxes enabled, and type 2 also gets
                ' its four extra check boxes enabled.
                chkOvlMix.Enabled = True
                chkOvlTMFC.Enabled = True
                If TempType = 2 Then
                    chkPress.Enabled = True
                    chkFOvl.Enabled = True
                    chkExCond.Enabled = True
                    chkMagDrv.Enabled = True
                End If
            End If
        End If
        ' Runs after both the progress path and the refresh path, but is skipped by the screen
        ' saver jump.
        RefreshScreen()

EndIRQ:
        ' Reached by the screen saver jump as well as by normal completion, so the guard is always
        ' released on those paths.
        TimerFlag = False

    End Sub

#End Region

End Class
