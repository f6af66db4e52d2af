Imports B310CTRL
Imports B310CTRL.clsQUAVOVEXEventLogger

Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' AuxpHMode of a unit with the aux pH module: 0 makes its first channel a second pH probe,
    ''' any other value makes it Redox.
    ''' </summary>
    Private Enum pHMode
        pHDual = 0
        pHAuxTMFC = 1
    End Enum

    ''' <summary>
    ''' Opens the numeric keypad for the off time, then forces the text into the range 0 to the
    ''' cycle time. Any exception, including a cycle-time box that CInt cannot convert, is shown in
    ''' a message box and logged as an alarm.
    ''' </summary>
    Private Sub txtOffTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.Click
            Try
                Dim frmNumEntry As New frmInNumber
                frmNumEntry.Visible = False
                frmNumEntry.SetMasterCtl(txtOffTime)
                frmNumEntry.SetExistingValue(RM.Rs("CCOF"), txtOffTime.Text)
                frmNumEntry.SetUnitLoop(miUnitNumber, -1)
                ' The keypad's upper limit comes from the cycle-time box, so the off time can
                ' never be entered above the cycle time.
                frmNumEntry.SetLimits(0, CInt(txtCyTime.Text))
                frmNumEntry.ShowDialog()
                frmNumEntry.Dispose()

                ' Clamping runs after the dialog closes. With cycle time 60, "75" becomes "60",
                ' "-3" becomes "0", and "abc" becomes "0". Each rewrite fires TextChanged and so
                ' sets bChanged.
                If IsNumeric(txtOffTime.Text) = False Then
                    txtOffTime.Text = "0"
                    Exit Sub
                Else
                    If CInt(txtOffTime.Text) > CInt(txtCyTime.Text) Then
                        txtOffTime.Text = txtCyTime.Text
                        Exit Sub
                    ElseIf CInt(txtOffTime.Text) < 0 Then
                        txtOffTime.Text = "0"
                        Exit Sub
                    Else
                        ' Rewrites an in-range value in canonical integer form, so "07" becomes
                        ' "7". CInt rounds fractions to the nearest even integer, so "4.5" becomes
                        ' "4" and "5.5" becomes "6".
                        txtOffTime.Text = CStr(CInt(txtOffTime.Text))
                    End If
                End If

            Catch ex As Exception

                MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:AddLp-Keybd")
                If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, ex.Message & ex.StackTrace)
            Finally
            End Try
    End Sub

    ''' <summary>
    ''' Maps the list position straight to a logger filter level, so the combo items must stay in
    ''' this order: info, warn, alarm, debug, extra debug, ignore. A position outside 0 to 5, such
    ''' as -1 with nothing selected, leaves the current level unchanged, and nothing happens when no
    ''' logger exists.
    ''' </summary>
    Private Sub cmbLogFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLogFilter.SelectedIndexChanged

        Dim iTemp As Integer = cmbLogFilter.SelectedIndex
        If Not EvLogger Is Nothing Then
            Select Case iTemp
                Case 0
                    EvLogger.FilterLevel = LogType.INFO
                Case 1
                    EvLogger.FilterLevel = LogType.WARNING
                Case 2
                    EvLogger.FilterLevel = LogType.ERR
                Case 3
                    EvLogger.FilterLevel = LogType.DEBUG
                Case 4
                    EvLogger.FilterLevel = LogType.ALL
                Case 5
                    EvLogger.FilterLevel = LogType.NONE
            End Select
        End If

    End Sub

    Private Sub cmbLogFilter_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLogFilter.BackColorChanged

    End Sub

    ''' <summary>
    ''' On close, a pending change prompts for a save. SaveSettings asks again for confirmation, so
    ''' a change is written only after two Yes answers. bChanged is cleared in every case so the
    ''' prompt cannot repeat.
    ''' </summary>
    Private Sub frmTabSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim intAns As Integer
        If bChanged = True Then
            intAns = MsgBox(RM.Rs("SVCHG"), MsgBoxStyle.YesNo, lblUnitType.Text)
            If intAns = MsgBoxResult.Yes Then
                SaveSettings()
            End If
            bChanged = False
        End If
        ' Releases any progress window still held in frmWait so it does not outlive the form.
        If Not frmWait Is Nothing Then
            frmWait.Close()
            frmWait = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Owner-draws the five tab headers and enforces privilege. A page is usable only when its Tag
    ''' is at least CurrentPrivilegeLevel; other headers are painted blank and their pages disabled
    ''' and hidden.
    ''' </summary>
    Private Sub tabSetup_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles tabSetup.DrawItem

        Dim grE As Graphics
        Dim penBlack As New Pen(Color.Black)
        Dim penWhite As New Pen(Color.White)
        Dim brushBlack As SolidBrush
        Dim brushWhite As New SolidBrush(Color.White)
        Dim brushGreen As New SolidBrush(Color.LimeGreen)
        Dim brushFace As New SolidBrush(SystemColors.Control)
        Dim fntTab As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
        Dim rctTab As Rectangle
        Dim i As Integer

        grE = e.Graphics
        brushBlack = New SolidBrush(Color.Black)

        'Make sure that the current active tab is enabled and visible.
        If tabSetup.TabPages(tabSetup.SelectedIndex).Tag < CurrentPrivilegeLevel Then
            tabSetup.SelectedIndex = 1
        End If

        ' The bound 4 assumes exactly five tab pages; GetTabRect and TabPages throw for an index
        ' that does not exist.
        For i = 0 To 4
            rctTab = tabSetup.GetTabRect(i)
            If tabSetup.TabPages(i).Tag >= CurrentPrivilegeLevel Then
                tabSetup.TabPages(i).Enabled = True
                ' The selected permitted tab is drawn white on lime green and the others black on
                ' the control face colour. Only the selected page is left visible.
                If tabSetup.SelectedIndex = i Then
                    grE.FillRectangle(brushGreen, rctTab)
                    grE.DrawLine(penWhite, rctTab.Right - 1, rctTab.Top, rctTab.Right - 1, rctTab.Bottom - 1)
                    grE.DrawString(tabSetup.TabPages(i).Text, fntTab, brushWhite, rctTab.Left, rctTab.Top + 2)
                    tabSetup.TabPages(i).Visible = True
                Else
                    grE.FillRectangle(brushFace, rctTab)
                    grE.DrawLine(penBlack, rctTab.Right - 1, rctTab.Top - 1, rctTab.Right - 1, rctTab.Bottom - 1)
                    grE.DrawString(tabSetup.TabPages(i).Text, fntTab, brushBlack, rctTab.Left, rctTab.Top + 2)
                    tabSetup.TabPages(i).Visible = False
                End If
            Else
                grE.FillRectangle(brushFace, rctTab)
                tabSetup.TabPages(i).Enabled = False
                tabSetup.TabPages(i).Visible = False
            End If

        Next i
        ' Every pen, brush and font created above is disposed on each paint, since this handler
        ' runs on every redraw.
        penBlack.Dispose()
        penWhite.Dispose()
        brushWhite.Dispose()
        brushBlack.Dispose()
        brushGreen.Dispose()
        brushFace.Dispose()
        fntTab.Dispose()

    End Sub

    Private Sub cmdVol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdVol.Click
        ' Launches the Windows volume control with focus and returns at once without waiting for
        ' it.
        Call Shell("sndvol32.exe", AppWinStyle.NormalFocus)
    End Sub

    Private Sub tabController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabController.Click

    End Sub

    Private Sub GroupBox9_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox9.Enter

    End Sub

    ''' <summary>
    ''' Applies the screen's settings in a fixed order: confirm, write unit options to UnitIni and
    ''' the ini file, copy user-added loops, remove all loops, rebuild the config, refresh the main
    ''' form's buttons, and reboot when the unit type changed. The main form's Timer1 is stopped
    ''' during the rebuild.
    ''' </summary>
    Private Sub SaveSettings()
        Dim i, cMd As Integer
        Dim frmWaiter As frmProgress 'Progress frm instance
        Dim bNewUnit As Boolean
        Dim sTemp As String
        Dim p As Integer
        Dim tf As Boolean

        cMd = MsgBox(RM.Rs("CFSAV"), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm Save Configuration")
        Me.Refresh()

        If cMd = MsgBoxResult.No Then Exit Sub

        If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.WARNING, LogTargets.ALL, "Saving new configuration information")

        ' The reboot decision uses the type reported by GetCurrentUnitType, while the comparison
        ' below only decides whether the stored UnitType key needs rewriting. The two can differ
        ' when the ini already holds a type that is not yet running.
        If TempType <> GetCurrentUnitType() Then
            bNewUnit = True
        Else
            bNewUnit = False
        End If
        If TempType <> UnitIni(miUnitNumber).UnitType Then
            UnitIni(miUnitNumber).UnitType = TempType
            SaveControlIniValue(miUnitNumber, "UnitType", CStr(TempType))
        End If
        UnitIni(miUnitNumber).UnitName = txtUnitName.Text
        SaveControlIniValue(miUnitNumber, "UnitName", txtUnitName.Text)

        UnitIni(miUnitNumber).TMFCRange = TMFCRange

        If Ferm = True Then
            UnitIni(miUnitNumber).ControlMode = "Fermentation"
        Else
            UnitIni(miUnitNumber).ControlMode = "Cell Culture"
        End If

        ' Cooling, fermentation overlay, magnetic drive, exhaust condenser and pressure control
        ' are stored only for unit type 2; for any other type their existing values are left as
        ' they are.
        If UnitIni(miUnitNumber).UnitType = 2 Then
            If chkGlycol.Checked Then
                UnitIni(miUnitNumber).CoolingMode = 1
            Else
                UnitIni(miUnitNumber).CoolingMode = 0
            End If
            SaveControlIniValue(miUnitNumber, "CoolingMode", CStr(UnitIni(miUnitNumber).CoolingMode))

            If chkFOvl.Checked And Ferm Then
                UnitIni(miUnitNumber).FermOverlay = 1
            Else
                UnitIni(miUnitNumber).FermOverlay = 0
            End If
            SaveControlIniValue(miUnitNumber, "FermOverlay", CStr(UnitIni(miUnitNumber).FermOverlay))

            If chkMagDrv.Checked Then
                UnitIni(miUnitNumber).MagneticDrive = 1
            Else
                UnitIni(miUnitNumber).MagneticDrive = 0
            End If
            SaveControlIniValue(miUnitNumber, "MagneticDrive", CStr(UnitIni(miUnitNumber).MagneticDrive))

            If chkExCond.Checked Then
                UnitIni(miUnitNumber).ExhaustCondenser = 1
            Else
                UnitIni(miUnitNumber).ExhaustCondenser = 0
            End If
            SaveControlIniValue(miUnitNumber, "ExhaustCondenser", CStr(UnitIni(miUnitNumber).ExhaustCondenser))

            If chkPress.Checked Then
                UnitIni(miUnitNumber).PressureCtrl = 1
            Else
                UnitIni(miUnitNumber).PressureCtrl = 0
            End If
            SaveControlIniValue(miUnitNumber, "PressureControl", CStr(UnitIni(miUnitNumber).PressureCtrl))
        End If

        SaveControlIniValue(miUnitNumber, "ControlMode", UnitIni(miUnitNumber).ControlMode)

        ' With no vessel selected, the in-memory size falls back to 0, and the ini value written
        ' next is that same in-memory size.
        If cmbVesselSize.SelectedIndex >= 0 Then
            UnitIni(miUnitNumber).VesselSize = cmbVesselSize.SelectedIndex
        Else
            UnitIni(miUnitNumber).VesselSize = 0
        End If
        SaveControlIniValue(miUnitNumber, "VesselSize", CStr(UnitIni(miUnitNumber).VesselSize))

        UnitIni(miUnitNumber).GasMixMode = GasMixMd
        SaveControlIniValue(miUnitNumber, "GasMixMode", CStr(GasMixMd))

        If DualpH = True Then
            UnitIni(miUnitNumber).AuxpHMode = pHMode.pHDual
        Else
            UnitIni(miUnitNumber).AuxpHMode = pHMode.pHAuxTMFC
        End If
        SaveControlIniValue(miUnitNumber, "AuxpHMode", CStr(UnitIni(miUnitNumber).AuxpHMode))

        ' The overlay boxes are exclusive in priority. A checked TMFC box stores both OvlyTMFC and
        ' OvlyMix as 1, whatever the mix box says; mix alone gives 0 and 1; neither gives 0 and 0.
        If chkOvlTMFC.Checked = True Then
            UnitIni(miUnitNumber).OvlyTMFC = 1
            UnitIni(miUnitNumber).OvlyMix = 1
        ElseIf chkOvlMix.Checked = True Then
            UnitIni(miUnitNumber).OvlyTMFC = 0
            UnitIni(miUnitNumber).OvlyMix = 1
        Else
            UnitIni(miUnitNumber).OvlyTMFC = 0
            UnitIni(miUnitNumber).OvlyMix = 0
        End If
        SaveControlIniValue(miUnitNumber, "OverlayTMFC", CStr(UnitIni(miUnitNumber).OvlyTMFC))
        SaveControlIniValue(miUnitNumber, "OverlayMix", CStr(UnitIni(miUnitNumber).OvlyMix))

        'Delete all loops; we will recreate them
        frmWaiter = New frmProgress
        frmWaiter.Text = RM.Rs("NWCFG")
        frmWaiter.lblStatus.Text = RM.Rs("RMVLP") & " 0"
        frmWaiter.pbProgress.Minimum = 0
        frmWaiter.pbProgress.Maximum = 32
        frmWaiter.pbProgress.Value = 0
        frmWaiter.Show()
        frmWaiter.Refresh()

        'Save all loops that have been added by the user
        UserLpCount = 0
        ' Stops the main form's Timer1 while loops are torn down and rebuilt, so it does not run
        ' against half-removed loops. It is switched back on only when no reboot follows.
        MainForm.Timer1.Enabled = False

        ' Goes through all 32 loop slots of the unit. Each slot is removed whether or not its
        ' settings are kept, and its settings are copied out first so BuildCfgInfo can add the
        ' loop back.
        For i = 0 To 31
            ' VB's And binds tighter than Or, so a loop is kept when it is an analog loop not
            ' named "ExhstHtr" or "Volume" (analog loops that BuildCfgInfo builds itself), a pump
            ' past slots 2 to 4 (where BuildCfgInfo builds Pump1 to Pump3), or any serial or aux
            ' output loop. All other loop types are dropped from UserLoops.
            If goLoops(miUnitNumber, i).LoopType = clsB310Loop.LpType.LT_ANALOG And goLoops(miUnitNumber, i).LpName <> "ExhstHtr" And goLoops(miUnitNumber, i).LpName <> "Volume" _
                    Or goLoops(miUnitNumber, i).LoopType = clsB310Loop.LpType.VarSpdLo And i > 4 _
                    Or goLoops(miUnitNumber, i).LoopType = clsB310Loop.LpType.LT_SERIAL _
                    Or goLoops(miUnitNumber, i).LoopType = clsB310Loop.LpType.ChtLp Then
                ' UserLpCount is reset to 0 above and raised once per kept loop, so UserLoops
                ' holds the kept loops packed from index 0 in slot order.
                UserLoops(UserLpCount) = New clsLoopConfig(goLoops(miUnitNumber, i).LpName)

                UserLoops(UserLpCount).ABSAudible = goLoops(miUnitNumber, i).ABSAudible
                UserLoops(UserLpCount).ABSEnable = goLoops(miUnitNumber, i).ABSEnable
                UserLoops(UserLpCount).ABSHigh = goLoops(miUnitNumber, i).ABSHighLimit
                UserLoops(UserLpCount).ABSLow = goLoops(miUnitNumber, i).ABSLowLimit
                UserLoops(UserLpCount).AgitBoostInc = goLoops(miUnitNumber, i).AgitBoostInc
                UserLoops(UserLpCount).AgitBoostStart = goLoops(miUnitNumber, i).AgitBoostStart
                UserLoops(UserLpCount).CalFlowRate = goLoops(miUnitNumber, i).PumpCalFlowRate
                UserLoops(UserLpCount).CalSpanGain = goLoops(miUnitNumber, i).CalSpanGain
                UserLoops(UserLpCount).CascadeEnable = goLoops(miUnitNumber, i).CascadeEnable
                UserLoops(UserLpCount).CascadeFrom = goLoops(miUnitNumber, i).CascadeFrom
                UserLoops(UserLpCount).CascadeGain = goLoops(miUnitNumber, i).CascadeGain
                UserLoops(UserLpCount).CascadeHighLimit = goLoops(miUnitNumber, i).CascadeHiLim
                UserLoops(UserLpCount).CascadeLinear = goLoops(miUnitNumber, i).CascLinear
                UserLoops(UserLpCount).CascadeLowLimit = goLoops(miUnitNumber, i).CascadeLoLim
                UserLoops(UserLpCount).CascadeOffset = goLoops(miUnitNumber, i).CascadeOffset
                UserLoops(UserLpCount).Deadband = goLoops(miUnitNumber, i).DeadBand
                UserLoops(UserLpCount).DecimalPlaces = goLoops(miUnitNumber, i).DecimalPlaces
                UserLoops(UserLpCount).DEVAudible = goLoops(miUnitNumber, i).DEVAudible
                UserLoops(UserLpCount).DEVEnable = goLoops(miUnitNumber, i).DEVEnable
                UserLoops(UserLpCount).DEVHigh = goLoops(miUnitNumber, i).DEVHighLimit
                UserLoops(UserLpCount).DEVLow = goLoops(miUnitNumber, i).DEVLowLimit
                UserLoops(UserLpCount).DisplayHighLimit = goLoops(miUnitNumber, i).DisplayHighLimit
                UserLoops(UserLpCount).DisplayLowLimit = goLoops(miUnitNumber, i).DisplayLowLimit
                UserLoops(UserLpCount).EnableCalibration = goLoops(miUnitNumber, i).EnableCalibration
                UserLoops(UserLpCount).IGain = goLoops(miUnitNumber, i).IGain
                UserLoops(UserLpCount).InputDevice = goLoops(miUnitNumber, i).InputDevice
                UserLoops(UserLpCount).InputModule = goLoops(miUnitNumber, i).InputModule
                UserLoops(UserLpCount).InputOffset = goLoops(miUnitNumber, i).InputOffset
                UserLoops(UserLpCount).InputType = goLoops(miUnitNumber, i).InputType
                UserLoops(UserLpCount).LoopType = goLoops(miUnitNumber, i).LoopType
                UserLoops(UserLpCount).mAmp0To20 = goLoops(miUnitNumber, i).mAmp0To20
                UserLoops(UserLpCount).NormConst = goLoops(miUnitNumber, i).NormConst
                UserLoops(UserLpCount).OutputAction = goLoops(miUnitNumber, i).OutputAction
                UserLoops(UserLpCount).OutputADevice = goLoops(miUnitNumber, i).OutputADevice
                UserLoops(UserLpCount).OutputModuleA = goLoops(miUnitNumber, i).OutputModuleA
                UserLoops(UserLpCount).OutputTypeA = goLoops(miUnitNumber, i).OutputTypeA
                UserLoops(UserLpCount).PGain = goLoops(miUnitNumber, i).PGain
                UserLoops(UserLpCount).PumpAsgn = goLoops(miUnitNumber, i).PumpAssign
                UserLoops(UserLpCount).PumpMode = goLoops(miUnitNumber, i).PumpMode
                UserLoops(UserLpCount).PWMPeriod = goLoops(miUnitNumber, i).PWMPeriod
                sTemp = goLoops(miUnitNumber, i).SerialConfigFile
                ' Strips every directory part from the serial config path, keeping only the file
                ' name. For example, "C:\cfg\pump.cfg" becomes "cfg\pump.cfg" and then "pump.cfg".
                ' A name with no backslash, or an empty string, passes through unchanged.
                Do
                    p = InStr(sTemp, "\")
                    If p > 0 Then sTemp = Microsoft.VisualBasic.Right(sTemp, Len(sTemp) - p)
                Loop While p > 0
                UserLoops(UserLpCount).SerialConfigFile = sTemp
                UserLoops(UserLpCount).Setpoint = goLoops(miUnitNumber, i).SetPoint
                UserLoops(UserLpCount).SetpointHighLimit = goLoops(miUnitNumber, i).SPHighLimit
                UserLoops(UserLpCount).SetpointLowLimit = goLoops(miUnitNumber, i).SPLowLimit
                ' The shutdown flag comes from the separate gAlmShut table rather than from the
                ' loop object, indexed by the same unit and slot.
                UserLoops(UserLpCount).ShutDown = gAlmShut(miUnitNumber, i)
                UserLoops(UserLpCount).TotalFlowRate = goLoops(miUnitNumber, i).PumpTotalFlowRate
                UserLoops(UserLpCount).TrendColor = goLoops(miUnitNumber, i).TrendColor
                UserLoops(UserLpCount).TrendHigh = goLoops(miUnitNumber, i).TrendHighLimit
                UserLoops(UserLpCount).TrendLow = goLoops(miUnitNumber, i).TrendLowLimit
                UserLoops(UserLpCount).Units = goLoops(miUnitNumber, i).Units
                UserLoops(UserLpCount).ZeroStandard = goLoops(miUnitNumber, i).ZeroStandard
                UserLpCount = UserLpCount + 1
            End If
            ' Only the removal of the last slot, 31, passes True to RemoveLoop; slots 0 to 30 pass
            ' False.
            If i < 31 Then
                tf = False
            Else
                tf = True
            End If
            Call RemoveLoop(miUnitNumber, i, tf)
            frmWaiter.lblStatus.Text = RM.Rs("RMVLP") & " " & CStr(i)
            frmWaiter.pbProgress.Value = i + 1
            frmWaiter.Refresh()
        Next i

        frmWaiter.lblStatus.Text = "Building new config file."
        frmWaiter.Refresh()
        frmWaiter.pbProgress.Value = 32

        'Create file and add back loops
        Call BuildCfgInfo(miUnitNumber, Not bNewUnit)

        frmWaiter.Close()
        frmWaiter = Nothing

        ' The main form's buttons are refreshed after the rebuild, because the loop set they
        ' reflect has just been replaced.
        MainForm.ConfigureMainButtons()
        MainForm.SetMainButtonText(SynopticOn(UnitNumber))

        ' A unit type change ends the program. The bus thread is paused and the bus disposed
        ' before a one-second wait, then the reboot is requested, both forms are closed, and End
        ' terminates the process. Timer1 is therefore never re-enabled on this path.
        If bNewUnit = True Then
            Call MsgBox("The Unit Type has changed.  The system must reboot.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Velrora Control")
            If Not objControlBus Is Nothing Then
                objControlBus.PauseBusCommThread = True
                objControlBus.Dispose()
            End If
            Threading.Thread.Sleep(1000)
            RebootComputer()
            Me.Close()
            MainForm.Close()
            End
        End If

        MainForm.Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' "Save and Close": SaveSettings asks its own Yes/No, then the screen closes to the main one.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        SaveSettings()
        bChanged = False
        Me.Close()
        MainForm.ChangeScreen(0)
    End Sub

    ''' <summary>
    ''' Each gas-mix and pH option change only marks the screen dirty; the option values themselves
    ''' are read when SaveSettings runs.
    ''' </summary>
    Private Sub opt2Gas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt2Gas.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasCCpH_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasCCpH.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasCO2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasCO2.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasDO_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasDO.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasNH3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasNH3.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt4Gas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt4Gas.CheckedChanged
        bChanged = True
    End Sub

    Private Sub optDualpH_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDualpH.CheckedChanged
        bChanged = True
    End Sub

    Private Sub optO2Enrh_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optO2Enrh.CheckedChanged
        bChanged = True
    End Sub

    Private Sub optRedox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRedox.CheckedChanged
        bChanged = True
    End Sub

    ''' <summary>
    ''' Fires for typed edits and for the clamped rewrites in txtOffTime_Click alike, so any
    ''' off-time change prompts a save on close.
    ''' </summary>
    Private Sub txtOffTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.TextChanged
        bChanged = True
    End Sub

    ''' <summary>
    ''' These MouseMove handlers clear any selection while the pointer moves over the field, so a
    ''' touch or mouse drag cannot leave its text highlighted.
    ''' </summary>
    Private Sub txtAMPM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAMPM.MouseMove
        txtAMPM.SelectionLength = 0
    End Sub

    Private Sub txtCyTime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCyTime.MouseMove
        txtCyTime.SelectionLength = 0
    End Sub

    Private Sub txtDay_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDay.MouseMove
        txtDay.SelectionLength = 0
    End Sub

    Private Sub txtHours_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtHours.MouseMove
        txtHours.SelectionLength = 0
    End Sub

    Private Sub txtMins_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMins.MouseMove
        txtMins.SelectionLength = 0
    End Sub

    Private Sub txtMonth_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMonth.MouseMove
        txtMonth.SelectionLength = 0
    End Sub

    Private Sub txtOffTime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtOffTime.MouseMove
        txtOffTime.SelectionLength = 0
    End Sub

    Private Sub txtPort_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPort.MouseMove
        txtPort.SelectionLength = 0
    End Sub

    Private Sub txtUnitName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUnitName.MouseMove
        txtUnitName.SelectionLength = 0
    End Sub

    Private Sub txtYear_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtYear.MouseMove
        txtYear.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Owner-draws the module status list. Row 0 is a fixed header; other rows are strings of
    ''' pipe-terminated fields drawn in columns at x offsets 2, 122, 182 and 242. The Good and
    ''' Errors columns appear only while MaintModeTimer is positive.
    ''' </summary>
    Private Sub Unit1Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit1Modules.DrawItem


        Dim BrushFG As Brush
        Dim BrushBG As Brush

        Dim fntHead As New Font("Arial", 9, FontStyle.Bold)
        ' Selected rows are drawn white on blue and other rows black on gainsboro. The same
        ' brushes are used for the header row.
        If Unit1Modules.GetSelected(e.Index) Then
            BrushFG = New SolidBrush(Color.White)
            BrushBG = New SolidBrush(Color.Blue)
        Else
            BrushFG = New SolidBrush(Color.Black)
            BrushBG = New SolidBrush(Color.Gainsboro)
        End If

        Dim r As Rectangle = sender.GetItemRectangle(e.Index)

        e.Graphics.FillRectangle(BrushBG, r)
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", fntHead, BrushFG, r.Left + 2, r.Top)
            e.Graphics.DrawString("Status", fntHead, BrushFG, r.Left + 122, r.Top)
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", fntHead, BrushFG, r.Left + 182, r.Top)
                e.Graphics.DrawString("Errors", fntHead, BrushFG, r.Left + 232, r.Top)
            End If
        ElseIf e.Index < Unit1Modules.Items.Count Then
            Dim s As String
            Dim p As Integer
            Dim m As String

            s = CStr(Unit1Modules.Items(e.Index))

            ' Each field is drawn only when its terminating pipe is found after at least one
            ' character. For example, "Pump A|OK|120|3|" draws "Pump A", "OK", "120" and "3". A
            ' last field without a closing pipe is not drawn.
            p = InStr(s, "|")
            If p > 1 Then
                m = Microsoft.VisualBasic.Left(s, p - 1)
                e.Graphics.DrawString(m, fntHead, BrushFG, r.Left + 2, r.Top)
                s = Microsoft.VisualBasic.Right(s, Len(s) - p)
            End If
            p = InStr(s, "|")
            If p > 1 Then
                m = Microsoft.VisualBasic.Left(s, p - 1)
                e.Graphics.DrawString(m, fntHead, BrushFG, r.Left + 122, r.Top)
                s = Microsoft.VisualBasic.Right(s, Len(s) - p)
            End If
            ' The two counter fields are parsed only in maintenance mode; otherwise everything
            ' after the status field is ignored.
            If MaintModeTimer > 0 Then
                p = InStr(s, "|")
                If p > 1 Then
                    m = Microsoft.VisualBasic.Left(s, p - 1)
                    e.Graphics.DrawString(m, fntHead, BrushFG, r.Left + 182, r.Top)
                    s = Microsoft.VisualBasic.Right(s, Len(s) - p)
                End If
                p = InStr(s, "|")
                If p > 1 Then
                    m = Microsoft.VisualBasic.Left(s, p - 1)
                    e.Graphics.DrawString(m, fntHead, BrushFG, r.Left + 242, r.Top)
                End If
            End If
        End If

        ' The font and both brushes are created per item, so they are disposed before each paint
        ' returns.
        fntHead.Dispose()
        BrushFG.Dispose()
        BrushBG.Dispose()

    End Sub

End Class
