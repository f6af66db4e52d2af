' Runs the setup form's interactive behaviour. It covers keypad entry and range clamping for the
' cycle and off times, mapping the log filter combo onto the event logger, owner-drawn tabs gated
' by privilege level, and owner-drawn module status lists. The option handlers and the off-time
' text set the shared bChanged flag; on closing, that flag decides whether SaveSettings runs,
' which writes UnitIni and the ini file and then rebuilds all loops. MaintModeTimer links the
' maintenance toggle to the module lists, which show their Good and Errors columns only while it
' is above zero. Option Strict Off lets these handlers compare Object tags to numbers and call
' GetItemRectangle on an untyped sender.
Option Strict Off
Option Explicit On

Imports B310CTRL.clsQUAVOVEXEventLogger

Partial Public Class frmTabSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the numeric keypad dialog bound to txtCyTime, then checks whatever text the dialog
    ''' left in the box. Non-numeric text becomes "120", values above 10000 become "10000", values
    ''' below 10 become "10", and anything else is normalised through CInt, so "0150" becomes "150".
    ''' </summary>
    Private Sub txtCyTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCyTime.Click
        Try
            Dim d As New frmInNumber

            d.Visible = False
            d.SetMasterCtl(txtCyTime)
            d.SetUnitLoop(miUnitNumber, -1)
            ' The dialog prompt comes from resource key CCTM and starts from the box's current
            ' text.
            d.SetExistingValue(RM.Rs("CCTM"), txtCyTime.Text)
            d.SetLimits(10, 10000)
            d.ShowDialog()
            ' The dialog writes its result back into the master control, so the check re-reads
            ' txtCyTime.Text rather than a return value; SetLimits alone does not stop
            ' out-of-range text from reaching the box.
            If IsNumeric(txtCyTime.Text) = False Then
                txtCyTime.Text = "120"
            Else
                If CInt(txtCyTime.Text) > 10000 Then
                    txtCyTime.Text = "10000"
                Else
                    If CInt(txtCyTime.Text) < 10 Then
                        txtCyTime.Text = "10"
                    Else
                        ' CInt also rounds a decimal entry, so "12.7" is stored as "13".
                        txtCyTime.Text = CStr(CInt(txtCyTime.Text))
                    End If
                End If
            End If
            d.Dispose()
        Catch ex As Exception
            ' Any failure, including one raised inside the dialog, is shown with its stack trace
            ' and written to the event log when a logger exists.
            MsgBox(ex.Message & ControlChars.CrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:AddLp-Keybd")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(LogType.Error, LogTargets.EvLog, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same keypad flow as the cycle time, but the upper bound is the current cycle time. With a
    ''' cycle time of 120, an entry of 150 is stored as "120" and non-numeric text becomes "0".
    ''' CInt(txtCyTime.Text) is evaluated here, so txtCyTime must already hold an integer; otherwise
    ''' the conversion throws and the catch block reports it.
    ''' </summary>
    Private Sub txtOffTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.Click
        Try
            Dim d As New frmInNumber

            d.Visible = False
            d.SetMasterCtl(txtOffTime)
            d.SetExistingValue(RM.Rs("CCOF"), txtOffTime.Text)
            d.SetUnitLoop(miUnitNumber, -1)
            d.SetLimits(0, CInt(txtCyTime.Text))
            d.ShowDialog()
            If IsNumeric(txtOffTime.Text) = False Then
                txtOffTime.Text = "0"
            Else
                ' Comparing against the cycle time keeps the off time from ever exceeding the
                ' whole cycle.
                If CInt(txtOffTime.Text) > CInt(txtCyTime.Text) Then
                    txtOffTime.Text = txtCyTime.Text
                Else
                    If CInt(txtOffTime.Text) < 0 Then
                        txtOffTime.Text = "0"
                    Else
                        txtOffTime.Text = CStr(CInt(txtOffTime.Text))
                    End If
                End If
            End If
            d.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:AddLp-Keybd")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(LogType.Error, LogTargets.EvLog, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Maps the combo position to a log filter level: 0 All, 1 Information, 2 Error, 3 Warning, 4
    ''' Serial, 5 Debug. The combo items must stay in this order. Any other index, such as -1 when
    ''' nothing is selected, leaves the filter unchanged, and nothing happens when no logger exists.
    ''' </summary>
    Private Sub cmbLogFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLogFilter.SelectedIndexChanged
        Dim iIndx As Integer
        iIndx = cmbLogFilter.SelectedIndex

        If Not EvLogger Is Nothing Then
            Select Case iIndx
                Case 0
                    EvLogger.FilterLevel = LogType.All
                Case 1
                    EvLogger.FilterLevel = LogType.Information
                Case 2
                    EvLogger.FilterLevel = LogType.Error
                Case 3
                    EvLogger.FilterLevel = LogType.Warning
                Case 4
                    EvLogger.FilterLevel = LogType.Serial
                Case 5
                    EvLogger.FilterLevel = LogType.Debug
            End Select
        End If
    End Sub

    Private Sub cmbLogFilter_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLogFilter.BackColorChanged

    End Sub

    ''' <summary>
    ''' If settings changed, asks whether to save; Yes calls SaveSettings, which asks for a second
    ''' confirmation of its own. bChanged is cleared whatever the answer, so closing again does not
    ''' prompt twice. The close itself is never cancelled.
    ''' </summary>
    Private Sub frmTabSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim I As Short

        If bChanged = True Then
            I = MsgBox(RM.Rs("SVCHG"), MsgBoxStyle.YesNo, lblUnitType.Text)
            If I = MsgBoxResult.Yes Then
                SaveSettings()
            End If
            bChanged = False
        End If

        ' A wait window still open is closed with this form and its reference cleared.
        If Not frmWait Is Nothing Then
            frmWait.Close()
            frmWait = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws the whole tab strip on every call, not only the tab named by e.Index. A page is
    ''' reachable only when its numeric Tag is greater than or equal to CurrentPrivilegeLevel. For
    ''' example, with a level of 2, a page tagged 1 is drawn as a blank control-coloured rectangle
    ''' and is disabled and hidden, while a page tagged 3 stays usable.
    ''' </summary>
    Private Sub tabSetup_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles tabSetup.DrawItem
        Dim sbBrh_Wht As Brush = New System.Drawing.SolidBrush(Color.White)
        Dim sbBrh_Blk As Brush = New System.Drawing.SolidBrush(Color.Black)
        Dim sbBrh_Grn As Brush = New System.Drawing.SolidBrush(Color.LimeGreen)
        Dim sbBrh_Btn As Brush = New System.Drawing.SolidBrush(SystemColors.Control)
        Dim FntControl As Font

        Dim p As New Pen(Color.Black)
        Dim pw As New Pen(Color.White)

        Dim g As Graphics = e.Graphics
        FntControl = New System.Drawing.Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point)


        ' If the selected page is not reachable at the current level, selection is forced back to
        ' tabController, so a restricted page cannot remain shown.
        If tabSetup.TabPages(tabSetup.SelectedIndex).Tag < CurrentPrivilegeLevel Then
            tabSetup.SelectedTab = tabController
        End If

        For I As Integer = 0 To tabSetup.TabPages.Count - 1
            Dim tabR As Rectangle = tabSetup.GetTabRect(I)

            If tabSetup.TabPages(I).Tag >= CurrentPrivilegeLevel Then
                tabSetup.TabPages(I).Enabled = True
                'Check if tab page should be active
                If tabSetup.SelectedIndex = I Then
                    ' The selected tab is drawn lime green with white text and a white divider on
                    ' its right edge; its page is the only one made visible.
                    g.FillRectangle(sbBrh_Grn, tabR)
                    g.DrawLine(pw, tabR.Right - 1, tabR.Top, tabR.Right - 1, tabR.Bottom - 1) 'Line betwen tabs.
                    g.DrawString(tabSetup.TabPages(I).Text, FntControl, sbBrh_Wht, tabR.Left, tabR.Top + 2)
                    tabSetup.TabPages(I).Visible = True
                Else
                    ' Reachable but unselected tabs get the system control colour and black text,
                    ' and their pages are hidden.
                    g.FillRectangle(sbBrh_Btn, tabR)
                    g.DrawLine(p, tabR.Right - 1, tabR.Top - 1, tabR.Right - 1, tabR.Bottom - 1) 'Line betwen tabs.
                    g.DrawString(tabSetup.TabPages(I).Text, FntControl, sbBrh_Blk, tabR.Left, tabR.Top + 2)
                    tabSetup.TabPages(I).Visible = False
                End If
            Else
                ' Unreachable tabs get a fill only, with no caption, so their names are not shown.
                g.FillRectangle(sbBrh_Btn, tabR)
                tabSetup.TabPages(I).Enabled = False
                tabSetup.TabPages(I).Visible = False
            End If
        Next

        ' Every pen, brush and font is created fresh on each draw call and released here before
        ' returning.
        p.Dispose()
        pw.Dispose()
        sbBrh_Wht.Dispose()
        sbBrh_Blk.Dispose()
        sbBrh_Grn.Dispose()
        sbBrh_Btn.Dispose()
        FntControl.Dispose()
    End Sub
    ''' <summary>
    ''' Starts the Windows volume control program in a normal, focused window.
    ''' </summary>
    Private Sub cmdVol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdVol.Click
        Dim PID As Integer
        PID = Shell("sndvol32.exe", AppWinStyle.NormalFocus)
    End Sub
    ''' <summary>
    ''' Asks for confirmation with No as the default button. On Yes, it copies the form's state into
    ''' UnitIni(miUnitNumber) and persists most fields through SaveControlIniValue. It then removes
    ''' all 16 loop slots and rebuilds the configuration, with the main form's timer stopped for the
    ''' duration.
    ''' </summary>
    Private Sub SaveSettings()
        Dim fProg As frmProgress
        Dim iRC As Short = MsgBox(RM.Rs("CFSAV"), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm Save Configuration")
        ' Repaints the form after the message box closes, so the area it covered is redrawn before
        ' the long save begins.
        Me.Refresh()
        If iRC <> MsgBoxResult.Yes Then
            Exit Sub
        Else
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.Information, LogTargets.EvLog, "Saving new configuration information")
            End If

            ' The unit type is written only when TempType differs from the stored value.
            If TempType <> UnitIni(miUnitNumber).UnitType Then
                UnitIni(miUnitNumber).UnitType = TempType
                SaveControlIniValue(miUnitNumber, "UnitType", CStr(TempType))
            End If

            UnitIni(miUnitNumber).UnitName = txtUnitName.Text
            SaveControlIniValue(miUnitNumber, "UnitName", txtUnitName.Text)

            UnitIni(miUnitNumber).TMFCRange = TMFCRange

            ' The control mode text is picked here but written to the ini file further down, after
            ' the module flags.
            If Ferm = True Then
                UnitIni(miUnitNumber).ControlMode = "Fermentation"
            Else
                UnitIni(miUnitNumber).ControlMode = "Cell Culture"
            End If

            ' Each module check box is stored as 1 when checked and 0 otherwise, and each is saved
            ' immediately after it is set.
            If chkTMFC.Checked = True Then
                UnitIni(miUnitNumber).TMFCMod = 1
            Else
                UnitIni(miUnitNumber).TMFCMod = 0
            End If
            SaveControlIniValue(miUnitNumber, "TMFCModule", CStr(UnitIni(miUnitNumber).TMFCMod))
            If chkFoam.Checked = True Then
                UnitIni(miUnitNumber).FoamMod = 1
            Else
                UnitIni(miUnitNumber).FoamMod = 0
            End If
            SaveControlIniValue(miUnitNumber, "FoamModule", CStr(UnitIni(miUnitNumber).FoamMod))
            If chkGasMix.Checked = True Then
                UnitIni(miUnitNumber).GasMixMod = 1
            Else
                UnitIni(miUnitNumber).GasMixMod = 0
            End If
            SaveControlIniValue(miUnitNumber, "GasMixModule", CStr(UnitIni(miUnitNumber).GasMixMod))
            If chkPumps.Checked = True Then
                UnitIni(miUnitNumber).PumpsMod = 1
            Else
                UnitIni(miUnitNumber).PumpsMod = 0
            End If
            SaveControlIniValue(miUnitNumber, "PumpsModule", CStr(UnitIni(miUnitNumber).PumpsMod))
            If chkpHDO.Checked = True Then
                UnitIni(miUnitNumber).pHDOMod = 1
            Else
                UnitIni(miUnitNumber).pHDOMod = 0
            End If
            SaveControlIniValue(miUnitNumber, "pHDOModule", CStr(UnitIni(miUnitNumber).pHDOMod))

            SaveControlIniValue(miUnitNumber, "ControlMode", UnitIni(miUnitNumber).ControlMode)

            ' When no vessel size is selected (SelectedIndex -1), size index 0 is stored instead.
            If cmbVesselSize.SelectedIndex >= 0 Then
                UnitIni(miUnitNumber).VesselSize = cmbVesselSize.SelectedIndex
            Else
                UnitIni(miUnitNumber).VesselSize = 0
            End If
            SaveControlIniValue(miUnitNumber, "VesselSize", CStr(UnitIni(miUnitNumber).VesselSize))

            UnitIni(miUnitNumber).GasMixMode = GasMixMd
            SaveControlIniValue(miUnitNumber, "GasMixMode", CStr(GasMixMd))

            ' The stored value is the inverse of the option: DualpH True saves AuxpHMode 0, and
            ' False saves 1.
            If DualpH = True Then
                UnitIni(miUnitNumber).AuxpHMode = 0
            Else
                UnitIni(miUnitNumber).AuxpHMode = 1
            End If
            SaveControlIniValue(miUnitNumber, "AuxpHMode", CStr(UnitIni(miUnitNumber).AuxpHMode))

            ' The progress bar runs from 0 to 32. Steps 1 to 16 track the loop removals below, and
            ' the bar is passed to BuildCfgInfo for the rest.
            fProg = New frmProgress
            fProg.Text = RM.Rs("NWCFG")
            fProg.lblStatus.Text = "Removing Old Loops..."
            fProg.pbProgress.Minimum = 0
            fProg.pbProgress.Maximum = 32
            fProg.pbProgress.Value = 0
            fProg.Show()
            fProg.Refresh()
            ' The loop count is reset and the main form's timer is stopped before loops are
            ' removed, so the timer does not fire against a half-removed configuration.
            UserLpCount = 0
            MainForm.Timer1.Enabled = False
            ' Removes loop slots 0 through 15 for this unit, advancing the bar by one per slot.
            For m As Integer = 0 To 15
                RemoveLoop(miUnitNumber, m, False)
                fProg.pbProgress.Value = m + 1
                fProg.Refresh()
            Next

            fProg.lblStatus.Text = "Building new config file."
            fProg.Refresh()
            fProg.pbProgress.Value = 16

            ' Rebuilds the unit's configuration, reporting progress on the same window.
            BuildCfgInfo(miUnitNumber, True, fProg)

            fProg.Close()
            fProg = Nothing

            ' The main buttons are rebuilt from the new configuration before the timer is
            ' restarted.
            MainForm.ConfigureMainButtons()
            MainForm.SetMainButtonText(False)
            MainForm.Timer1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Each of these option handlers only marks the settings as changed, so the Closing handler
    ''' will offer to save.
    ''' </summary>
    Private Sub opt2Gas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt2Gas.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasCCpH_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasCCpH.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasCO2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bChanged = True
    End Sub

    Private Sub opt3GasDO_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasDO.CheckedChanged
        bChanged = True
    End Sub

    Private Sub opt3GasNH3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opt3GasNH3.CheckedChanged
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
    ''' Editing the off time also counts as an unsaved change.
    ''' </summary>
    Private Sub txtOffTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffTime.TextChanged
        bChanged = True
    End Sub

    ''' <summary>
    ''' These MouseMove handlers keep each text box from showing a mouse-drag selection by resetting
    ''' the selection length as the pointer moves.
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

    Private Sub txtOffTime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtOffTime.MouseMove
        txtOffTime.SelectionLength = 0
    End Sub

    Private Sub txtPort_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPort.MouseMove
        txtPort.SelectionLength = 0
    End Sub

    Private Sub txtUnitID_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUnitID.MouseMove
        txtUnitID.SelectionLength = 0
    End Sub

    Private Sub txtUnitName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUnitName.MouseMove
        txtUnitName.SelectionLength = 0
    End Sub

    Private Sub txtYear_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtYear.MouseMove
        txtYear.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Owner-draws unit 1's module list. Row 0 is a header. Each other row is a pipe-delimited
    ''' string drawn in columns at x offsets 2, 122, 182 and 242, and the last two columns appear
    ''' only while MaintModeTimer is above zero. A field is drawn only if a pipe follows it and it
    ''' is not empty. So "Pumps|OK|5|0|" draws all four fields, while "Pumps|OK" draws only "Pumps",
    ''' because no pipe follows "OK".
    ''' </summary>
    Private Sub Unit1Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit1Modules.DrawItem

        Dim FntControl As Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim sbBrh_Blk As Brush = New System.Drawing.SolidBrush(Color.Black)
        Dim sbBrh_Blu As Brush = New System.Drawing.SolidBrush(Color.Gainsboro)

        ' Relies on late binding through the untyped sender to get the row's bounds; the whole row
        ' is filled grey before any text is drawn.
        Dim rectItem As Rectangle = sender.GetItemRectangle(e.Index)
        e.Graphics.FillRectangle(sbBrh_Blu, rectItem)
        Dim nIndx As Integer
        Dim sMod As String
        Dim sItem As String
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", FntControl, sbBrh_Blk, rectItem.Left + 2, rectItem.Top)
            ' The header's Errors caption sits at offset 232, while error values are drawn at 242.
            e.Graphics.DrawString("Status", FntControl, sbBrh_Blk, rectItem.Left + 122, rectItem.Top)
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", FntControl, sbBrh_Blk, rectItem.Left + 182, rectItem.Top)
                e.Graphics.DrawString("Errors", FntControl, sbBrh_Blk, rectItem.Left + 232, rectItem.Top)
            End If
        ElseIf e.Index < Unit1Modules.Items.Count Then
            sItem = CStr(Unit1Modules.Items(e.Index))

            nIndx = InStr(sItem, "|")
            ' nIndx > 1 also rejects an empty leading field. In that case the text is not trimmed,
            ' so the next search finds the same pipe and that field is skipped as well.
            If nIndx > 1 Then
                sMod = Strings.Left(sItem, nIndx - 1)
                e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 2, rectItem.Top)
                sItem = Strings.Right(sItem, Len(sItem) - nIndx)
            End If

            nIndx = InStr(sItem, "|")
            If nIndx > 1 Then
                sMod = Strings.Left(sItem, nIndx - 1)
                e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 122, rectItem.Top)
                sItem = Strings.Right(sItem, Len(sItem) - nIndx)
            End If

            If MaintModeTimer > 0 Then
                nIndx = InStr(sItem, "|")
                If nIndx > 1 Then
                    sMod = Strings.Left(sItem, nIndx - 1)
                    e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 182, rectItem.Top)
                    sItem = Strings.Right(sItem, Len(sItem) - nIndx)
                End If

                nIndx = InStr(sItem, "|")
                If nIndx > 1 Then
                    sMod = Strings.Left(sItem, nIndx - 1)
                    e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 242, rectItem.Top)
                End If
            End If
        End If
        FntControl.Dispose()
        sbBrh_Blk.Dispose()
        sbBrh_Blu.Dispose()
    End Sub

    ''' <summary>
    ''' Same row format, columns and maintenance-only fields as the unit 1 list, applied to unit 2's
    ''' list.
    ''' </summary>
    Private Sub Unit2Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit2Modules.DrawItem

        Dim FntControl As Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim sbBrh_Blk As Brush = New System.Drawing.SolidBrush(Color.Black)
        Dim sbBrh_Blu As Brush = New System.Drawing.SolidBrush(Color.Gainsboro)

        Dim rectItem As Rectangle = sender.GetItemRectangle(e.Index)
        e.Graphics.FillRectangle(sbBrh_Blu, rectItem)
        Dim nIndx As Integer
        Dim sMod As String
        Dim sItem As String
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", FntControl, sbBrh_Blk, rectItem.Left + 2, rectItem.Top)
            e.Graphics.DrawString("Status", FntControl, sbBrh_Blk, rectItem.Left + 122, rectItem.Top)
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", FntControl, sbBrh_Blk, rectItem.Left + 182, rectItem.Top)
                e.Graphics.DrawString("Errors", FntControl, sbBrh_Blk, rectItem.Left + 232, rectItem.Top)
            End If
        ElseIf e.Index < Unit2Modules.Items.Count Then
            sItem = CStr(Unit2Modules.Items(e.Index))

            nIndx = InStr(sItem, "|")
            If nIndx > 1 Then
                sMod = Strings.Left(sItem, nIndx - 1)
                e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 2, rectItem.Top)
                sItem = Strings.Right(sItem, Len(sItem) - nIndx)
            End If

            nIndx = InStr(sItem, "|")
            If nIndx > 1 Then
                sMod = Strings.Left(sItem, nIndx - 1)
                e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 122, rectItem.Top)
                sItem = Strings.Right(sItem, Len(sItem) - nIndx)
            End If

            If MaintModeTimer > 0 Then
                nIndx = InStr(sItem, "|")
                If nIndx > 1 Then
                    sMod = Strings.Left(sItem, nIndx - 1)
                    e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 182, rectItem.Top)
                    sItem = Strings.Right(sItem, Len(sItem) - nIndx)
                End If

                nIndx = InStr(sItem, "|")
                If nIndx > 1 Then
                    sMod = Strings.Left(sItem, nIndx - 1)
                    e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 242, rectItem.Top)
                End If
            End If
        End If
        FntControl.Dispose()
        sbBrh_Blk.Dispose()
        sbBrh_Blu.Dispose()

    End Sub

    ''' <summary>
    ''' Same row format, columns and maintenance-only fields as the unit 1 list, applied to unit 3's
    ''' list.
    ''' </summary>
    Private Sub Unit3Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit3Modules.DrawItem
        Dim FntControl As Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim sbBrh_Blk As Brush = New System.Drawing.SolidBrush(Color.Black)
        Dim sbBrh_Blu As Brush = New System.Drawing.SolidBrush(Color.Gainsboro)

        Dim rectItem As Rectangle = sender.GetItemRectangle(e.Index)
        e.Graphics.FillRectangle(sbBrh_Blu, rectItem)
        Dim nIndx As Integer
        Dim sMod As String
        Dim sItem As String
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", FntControl, sbBrh_Blk, rectItem.Left + 2, rectItem.Top)
            e.Graphics.DrawString("Status", FntControl, sbBrh_Blk, rectItem.Left + 122, rectItem.Top)
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", FntControl, sbBrh_Blk, rectItem.Left + 182, rectItem.Top)
                e.Graphics.DrawString("Errors", FntControl, sbBrh_Blk, rectItem.Left + 232, rectItem.Top)
            End If
        ElseIf e.Index < Unit3Modules.Items.Count Then
            sItem = CStr(Unit3Modules.Items(e.Index))

            nIndx = InStr(sItem, "|")
            If nIndx > 1 Then
                sMod = Strings.Left(sItem, nIndx - 1)
                e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 2, rectItem.Top)
                sItem = Strings.Right(sItem, Len(sItem) - nIndx)
            End If

            nIndx = InStr(sItem, "|")
            If nIndx > 1 Then
                sMod = Strings.Left(sItem, nIndx - 1)
                e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 122, rectItem.Top)
                sItem = Strings.Right(sItem, Len(sItem) - nIndx)
            End If

            If MaintModeTimer > 0 Then
                nIndx = InStr(sItem, "|")
                If nIndx > 1 Then
                    sMod = Strings.Left(sItem, nIndx - 1)
                    e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 182, rectItem.Top)
                    sItem = Strings.Right(sItem, Len(sItem) - nIndx)
                End If

                nIndx = InStr(sItem, "|")
                If nIndx > 1 Then
                    sMod = Strings.Left(sItem, nIndx - 1)
                    e.Graphics.DrawString(sMod, FntControl, sbBrh_Blk, rectItem.Left + 242, rectItem.Top)
                End If
            End If
        End If
        FntControl.Dispose()
        sbBrh_Blk.Dispose()
        sbBrh_Blu.Dispose()
    End Sub

    ''' <summary>
    ''' Deselects every item one by one, which covers multi-select lists, and then sets
    ''' SelectedIndex to -1. An empty list returns at once.
    ''' </summary>
    Private Sub UnSelectAll(ByVal LB As ListBox)
        Dim I As Integer

        If LB.Items.Count <= 0 Then Exit Sub

        For I = 0 To LB.Items.Count - 1
            LB.SetSelected(I, False)
        Next

        LB.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Toggles maintenance mode based on the button's caption. Leaving it zeroes the state and
    ''' timer, hides the maintenance controls and calls SetNormalMode. Entering it requires
    ''' MaintKeyPresent to return True; it then sets MaintModeTimer to 300 and shows the extra
    ''' controls. Both paths, including a refused entry, end by refreshing the log filter controls
    ''' and repainting.
    ''' </summary>
    Private Sub cmdMaint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMaint.Click
        If cmdMaint.Text = "Exit Maint. Mode" Then
            MaintModeState = 0
            ' Setting the timer to zero also hides the Good and Errors columns in the module lists
            ' the next time they are drawn.
            MaintModeTimer = 0
            cmdExit.Visible = False 'Exit maintenance mode
            cmdVol.Visible = False
            Button1.Visible = False
            btnStatus.Visible = False
            btnTrend.Visible = False
            btnClrErrs.Visible = False
            lblDLLRev.Visible = False
            lblBios.Visible = False
            cmbVesselSize.Enabled = False
            cmbMode.Enabled = False
            chkOvlMix.Enabled = False
            chkGasMix.Enabled = False

            lblErLog.Visible = False
            cmbLogFilter.Visible = False

            SetNormalMode()
        Else
            If MaintKeyPresent() = True Then
                If Not EvLogger Is Nothing Then
                    EvLogger.LogEvent(LogType.Information, LogTargets.EvLog, "Entered Maintenance Mode")
                End If

                MaintModeTimer = 300
                cmdExit.Visible = True 'Exit maintenance mode setup tab.
                cmdVol.Visible = True
                Button1.Visible = True
                cmbVesselSize.Enabled = True
                cmbMode.Enabled = True
                chkPumps.Enabled = True
                chkFoam.Enabled = True
                chkGasMix.Enabled = True
                ' On entry, the TMFC box reflects whether the unit has any TMFCs configured, not
                ' its stored module flag.
                If UnitIni(miUnitNumber).NumTMFCs > 0 Then
                    chkTMFC.Checked = True
                Else
                    chkTMFC.Checked = False
                End If

                btnStatus.Visible = True
                btnTrend.Visible = True
                btnClrErrs.Visible = True
                lblDLLRev.Visible = True
                lblBios.Visible = True
            Else
                ' Without the key, the maintenance state is left as it was.
                MsgBox("A USB Maintenance key is required to activate this feature.", vbOKOnly, "QUAVOVEX Maintenance Mode")
            End If
        End If

        'Error log controls
        RefreshLogFilter()
        ' Repainting here redraws the tabs and module lists under the new maintenance state.
        Me.Refresh()
    End Sub

End Class
