' Shows the alarm summary for one unit as a scrolling table, with one row per configured loop
' giving its absolute and deviation limits and whether each alarm is on. InitDisplay must run
' before the table is filled, because SetupPanel1 styles the row controls and SetupPanel2 and
' SetupPanel3 set the header and button text from RM.Rs lookups. FillTable2 reads goLoops for the
' unit stored in iUnit, starting at the slot in iLpIdx. The up and down buttons move iLpIdx and
' refill the table. The remaining buttons acknowledge every current alarm or open the current or
' history alarm form for the same unit.
Option Strict Off
Option Explicit On

Imports B310CTRL
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports B310CTRL.clsQUAVOVEXEventLogger.LogType
Imports B310CTRL.clsQUAVOVEXEventLogger.LogTargets

Partial Public Class FrmAlarmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts as write-only in practice because the getter always returns Nothing, so callers cannot
    ''' read the loop back through this property; the value is only stored in iLoop.
    ''' </summary>
    Public Property LoopNumber() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            iLoop = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the unit in iUnit, which FillTable2, cmdAckAll and both alarm-form buttons
    ''' read, so set it before InitDisplay or any fill; the getter always returns Nothing.
    ''' </summary>
    Public Property UnitNumber() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            iUnit = Value
        End Set
    End Property
    Private Sub FrmAlarmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Logging is skipped when no logger has been created, so the form can still load
            ' without one.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(INFO, FILE, "frmAlarmMain Load")
            Panel1.Visible = True
            Panel2.Visible = True
            Panel3.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-Load")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' PositionScreen runs before the panels are styled, and the three setup calls run in that
    ''' order. This method is not called from the Load handler, so the owner must call it after
    ''' creating the form.
    ''' </summary>
    Public Sub InitDisplay()
        PositionScreen(Me)
        BackColor = clrFormBack
        SetupPanel1()
        SetupPanel2()
        SetupPanel3()

    End Sub
    ''' <summary>
    ''' Gives every display row the same default look; the values loaded later by FillTable2
    ''' overwrite only text and tags.
    ''' </summary>
    Private Sub SetupPanel1()
        Try
            Dim lblClass As Label
            Dim cmdClass As Button
            Dim j As Integer = 0

            Panel1.BackColor = clrFormBack
            ' Each getter returns the control for row j, or Nothing when that row has no such
            ' control; the null checks skip the missing control so the row's other controls still
            ' get styled.
            For j = 0 To DISPROWS - 1
                Panel4.BackColor = clrTextDefaultBack
                Panel5.BackColor = clrTextDefaultBack
                Panel6.BackColor = clrTextDefaultBack
                Panel7.BackColor = clrTextDefaultBack
                Panel8.BackColor = clrTextDefaultBack
                Panel9.BackColor = clrTextDefaultBack
                Panel10.BackColor = clrTextDefaultBack
                Panel11.BackColor = clrTextDefaultBack
                Panel12.BackColor = clrTextDefaultBack
                Panel13.BackColor = clrTextDefaultBack
                cmdClass = GetButton(j)
                If Not cmdClass Is Nothing Then
                    ' The button tag starts as the row index, and FillTable2 later replaces it
                    ' with the loop number of the row it fills.
                    cmdClass.Tag = j
                    cmdClass.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    cmdClass.BackColor = clrCmdBack
                    cmdClass.ForeColor = clrCmdFore
                    cmdClass.Font = sFont
                End If

                lblClass = GetAbsL(j)
                If Not lblClass Is Nothing Then
                    ' 255 matches the tag that FillTable2 gives to empty rows, so a label is
                    ' marked empty until a loop is loaded into it.
                    lblClass.Tag = 255
                    lblClass.Text = ""
                    lblClass.TextAlign = ContentAlignment.MiddleCenter
                    lblClass.Font = sFont
                    lblClass.BackColor = clrTextDefaultBack
                    lblClass.ForeColor = clrTextDefaultFore
                End If

                lblClass = GetAbsH(j)
                If Not lblClass Is Nothing Then
                    lblClass.Tag = 255
                    lblClass.Text = ""
                    lblClass.TextAlign = ContentAlignment.MiddleCenter
                    lblClass.Font = sFont
                    lblClass.BackColor = clrTextDefaultBack
                    lblClass.ForeColor = clrTextDefaultFore
                End If

                lblClass = GetAbsEn(j)
                If Not lblClass Is Nothing Then
                    lblClass.Tag = 255
                    lblClass.Text = ""
                    lblClass.TextAlign = ContentAlignment.MiddleCenter
                    lblClass.Font = sFont
                    lblClass.BackColor = clrTextDefaultBack
                    lblClass.ForeColor = clrTextDefaultFore
                End If

                lblClass = GetDevL(j)
                If Not lblClass Is Nothing Then
                    lblClass.Tag = 255
                    lblClass.Text = ""
                    lblClass.TextAlign = ContentAlignment.MiddleCenter
                    lblClass.Font = sFont
                    lblClass.BackColor = clrTextDefaultBack
                    lblClass.ForeColor = clrTextDefaultFore
                End If

                lblClass = GetDevH(j)
                If Not lblClass Is Nothing Then
                    lblClass.Tag = 255
                    lblClass.Text = ""
                    lblClass.TextAlign = ContentAlignment.MiddleCenter
                    lblClass.Font = sFont
                    lblClass.BackColor = clrTextDefaultBack
                    lblClass.ForeColor = clrTextDefaultFore
                End If

                lblClass = GetDevEn(j)
                If Not lblClass Is Nothing Then
                    lblClass.Tag = 255
                    lblClass.Text = ""
                    lblClass.TextAlign = ContentAlignment.MiddleCenter
                    lblClass.Font = sFont
                    lblClass.BackColor = clrTextDefaultBack
                    lblClass.ForeColor = clrTextDefaultFore
                End If
            Next
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-SetupPanel1")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Sets the column headers from resource keys through RM.Rs, so their text depends on the
    ''' loaded resource set; all headers share one font and colour scheme.
    ''' </summary>
    Private Sub SetupPanel2()
        Try
            lblLpName.Text = RM.Rs("LPNM")
            lblLpName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblLpName.Font = stbFont
            lblLpName.BackColor = System.Drawing.Color.LightBlue
            lblLpName.ForeColor = System.Drawing.Color.Black
            lblAbsL.Text = RM.Rs("ABL")
            lblAbsL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblAbsL.Font = stbFont
            lblAbsL.BackColor = System.Drawing.Color.LightBlue
            lblAbsL.ForeColor = System.Drawing.Color.Black
            lblAbsH.Text = RM.Rs("ABH")
            lblAbsH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblAbsH.Font = stbFont
            lblAbsH.BackColor = System.Drawing.Color.LightBlue
            lblAbsH.ForeColor = System.Drawing.Color.Black
            lblAbsEn.Text = RM.Rs("ABEN")
            lblAbsEn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblAbsEn.Font = stbFont
            lblAbsEn.BackColor = System.Drawing.Color.LightBlue
            lblAbsEn.ForeColor = System.Drawing.Color.Black
            lblDevL.Text = RM.Rs("DVL")
            lblDevL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblDevL.Font = stbFont
            lblDevL.BackColor = System.Drawing.Color.LightBlue
            lblDevL.ForeColor = System.Drawing.Color.Black
            lblDevH.Text = RM.Rs("DVH")
            lblDevH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblDevH.Font = stbFont
            lblDevH.BackColor = System.Drawing.Color.LightBlue
            lblDevH.ForeColor = System.Drawing.Color.Black
            lblDEvEn.Text = RM.Rs("DVEN")
            lblDEvEn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblDEvEn.Font = stbFont
            lblDEvEn.BackColor = System.Drawing.Color.LightBlue
            lblDEvEn.ForeColor = System.Drawing.Color.Black
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-SetupPanel2")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Styles the three command buttons and loads their captions from RM.Rs; their click handlers
    ''' appear further down.
    ''' </summary>
    Private Sub SetupPanel3()
        Try
            Panel3.BackColor = clrFormBack
            cmdCAlarm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            cmdCAlarm.Text = RM.Rs("CALM")
            cmdCAlarm.Font = sFont
            cmdCAlarm.BackColor = clrCmdBack
            cmdCAlarm.ForeColor = clrCmdFore
            cmdHAlarm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            cmdHAlarm.Text = RM.Rs("HIS")
            cmdHAlarm.Font = sFont
            cmdHAlarm.BackColor = clrCmdBack
            cmdHAlarm.ForeColor = clrCmdFore
            cmdAckAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            cmdAckAll.Text = RM.Rs("ACKA")
            cmdAckAll.Font = sFont
            cmdAckAll.BackColor = clrCmdBack
            cmdAckAll.ForeColor = clrCmdFore

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-SetupPanel3")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Fills the visible rows from goLoops, starting at slot iLpIdx. It also updates iNumLps, which
    ''' the down button uses to limit scrolling, and blanks any rows that are left over.
    ''' </summary>
    Private Sub FillTable2()
        Dim sID As String
        Dim sSID As String
        Dim sDesc As String
        Dim dAbsL, dAbsH As Double
        Dim iAbsEn As Boolean
        Dim iAbsAud As Boolean
        Dim dDevL, dDevH As Double
        Dim iDevEn As Boolean
        Dim iDevAud As Boolean
        Dim cmdClass As Button
        Dim lblClass As Label
        Dim iID As Integer = 255
        Dim i, j, iNumLines, iTempIdx As Integer

        Try
            j = 0
            i = 0
            iTempIdx = iLpIdx
            ' Walks slots iLpIdx through 31, which is 32 - iLpIdx passes. If iLpIdx is 32 or more
            ' the range is empty, so nothing is filled and every row is blanked.
            For iNumLines = 0 To (32 - iLpIdx) - 1
                ' Without hardware (bHasHdw False) no loop is shown and iNumLps ends up equal to
                ' iLpIdx.
                If bHasHdw Then
                    If goLoops(iUnit, iNumLines + iLpIdx).LoopType <> LT_NONE Then
                        ' In Fermentation mode, a gas loop whose OutputADevice is 1 is left out of
                        ' the table. It is still counted in iTempIdx below.
                        If UnitIni(iUnit).ControlMode = "Fermentation" And goLoops(iUnit, iNumLines + iLpIdx).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(iUnit, iNumLines + iLpIdx).OutputADevice = 1 Then 'Gui 3.2 dont display SRC loop in Ferm mode - 970
                            'Exclude this loop
                        Else                        'Gui 3.2 dont display - 970
                            ' Once all DISPROWS rows are used, later loops are not drawn, but the
                            ' loop keeps running so that iTempIdx counts them.
                            If j < DISPROWS Then
                                sSID = CStr(goLoops(iUnit, iNumLines + iLpIdx).LpNumber)
                                sDesc = goLoops(iUnit, iNumLines + iLpIdx).LpName
                                dAbsH = goLoops(iUnit, iNumLines + iLpIdx).ABSHighLimit
                                dAbsL = goLoops(iUnit, iNumLines + iLpIdx).ABSLowLimit
                                iAbsEn = goLoops(iUnit, iNumLines + iLpIdx).ABSEnable
                                iAbsAud = goLoops(iUnit, iNumLines + iLpIdx).ABSAudible
                                dDevH = goLoops(iUnit, iNumLines + iLpIdx).DEVHighLimit
                                dDevL = goLoops(iUnit, iNumLines + iLpIdx).DEVLowLimit
                                iDevEn = goLoops(iUnit, iNumLines + iLpIdx).DEVEnable
                                iDevAud = goLoops(iUnit, iNumLines + iLpIdx).DEVAudible

                                cmdClass = GetButton(j)
                                If Not cmdClass Is Nothing Then
                                    ' Left returns the whole name when it is shorter than 12
                                    ' characters, so short names show unchanged.
                                    cmdClass.Text = Microsoft.VisualBasic.Left(sDesc, 12)
                                    ' Every control in the row is tagged with the loop number as a
                                    ' string, so a click on any of them can find its loop.
                                    cmdClass.Tag = sSID
                                End If
                                lblClass = GetAbsL(j)
                                If Not lblClass Is Nothing Then
                                    ' FormatDecimal is given the unit and the slot as well as the
                                    ' value, so the number of decimals shown can differ from loop
                                    ' to loop.
                                    lblClass.Text = FormatDecimal(iUnit, iNumLines + iLpIdx, CStr(dAbsL))
                                    lblClass.Tag = sSID
                                End If
                                lblClass = GetAbsH(j)
                                If Not lblClass Is Nothing Then
                                    lblClass.Text = FormatDecimal(iUnit, iNumLines + iLpIdx, CStr(dAbsH))
                                    lblClass.Tag = sSID
                                End If
                                lblClass = GetAbsEn(j)
                                If Not lblClass Is Nothing Then
                                    ' Audible takes priority: both flags set gives Audible, enable
                                    ' alone gives Active, and enable off gives InActive whatever
                                    ' the audible flag says.
                                    If iAbsEn And iAbsAud Then
                                        lblClass.Text = "Audible"
                                    ElseIf iAbsEn Then
                                        lblClass.Text = "Active"
                                    Else
                                        lblClass.Text = "InActive"
                                    End If
                                    lblClass.Tag = sSID
                                End If
                                lblClass = GetDevL(j)
                                If Not lblClass Is Nothing Then
                                    lblClass.Text = FormatDecimal(iUnit, iNumLines + iLpIdx, CStr(dDevL))

                                    lblClass.Tag = sSID
                                End If
                                lblClass = GetDevH(j)
                                If Not lblClass Is Nothing Then
                                    lblClass.Text = FormatDecimal(iUnit, iNumLines + iLpIdx, CStr(dDevH))
                                    lblClass.Tag = sSID
                                End If
                                lblClass = GetDevEn(j)
                                If Not lblClass Is Nothing Then
                                    If iDevEn And iDevAud Then
                                        lblClass.Text = "Audible"
                                    ElseIf iDevEn Then
                                        lblClass.Text = "Active"
                                    Else
                                        lblClass.Text = "InActive"
                                    End If
                                    lblClass.Tag = sSID
                                End If
                                j = j + 1
                            End If
                        End If
                        ' Counts every configured loop from iLpIdx onward, whether it is shown,
                        ' excluded or beyond the visible rows.
                        iTempIdx = iTempIdx + 1
                    End If
                End If
            Next
            ' iNumLps is the start slot plus that count. For example, with iLpIdx 2 and 15
            ' configured loops in slots 2 to 31, iNumLps becomes 17.
            iNumLps = iTempIdx
            ' Rows not used by a loop get empty text and the tag "255", the same marker
            ' SetupPanel1 gives labels, so old values do not stay on screen after a scroll.
            While j < DISPROWS
                sID = CStr(iID)
                sDesc = ""
                cmdClass = GetButton(j)
                If Not cmdClass Is Nothing Then
                    cmdClass.Text = sDesc
                    cmdClass.Tag = sID
                End If
                lblClass = GetAbsL(j)
                If Not lblClass Is Nothing Then
                    lblClass.Text = ""
                    lblClass.Tag = sID
                End If
                lblClass = GetAbsH(j)
                If Not lblClass Is Nothing Then
                    lblClass.Text = ""
                    lblClass.Tag = sID
                End If
                lblClass = GetAbsEn(j)
                If Not lblClass Is Nothing Then
                    lblClass.Text = ""
                    lblClass.Tag = sID
                End If
                lblClass = GetDevL(j)
                If Not lblClass Is Nothing Then
                    lblClass.Text = ""
                    lblClass.Tag = sID
                End If
                lblClass = GetDevH(j)
                If Not lblClass Is Nothing Then
                    lblClass.Text = ""
                    lblClass.Tag = sID
                End If
                lblClass = GetDevEn(j)
                If Not lblClass Is Nothing Then
                    lblClass.Text = ""
                    lblClass.Tag = sID
                End If
                j = j + 1
            End While
        Catch ex As Exception
            ' This handler shows only the message, with no stack trace, unlike the other handlers
            ' in this form.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - FillTable2")
        End Try
    End Sub
    ''' <summary>
    ''' Acknowledges every current alarm of unit iUnit by moving it to history. Before that, it
    ''' records any pending power restore once.
    ''' </summary>
    Private Sub cmdAckAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAckAll.Click
        Dim i As Integer = 0
        Dim iNumLines As Integer
        Dim iAlarmId As Integer = 0
        Dim tAlarms(0) As AlarmStruct

        iNumLines = 0
        Try
            Dim tHisList() As AlarmStruct
            Dim iHisCount As Integer
            Dim tHisAlarms() As AlarmStruct
            Dim s As String

            'IF POWER RESTORED, Log with MAIN and other units - 860
            If MainForm.RestartTime <> Nothing Then
                ReDim tHisAlarms(0)
                ReDim tHisList(0)
                ' The history count for unit 0 is read only to number the new record one past the
                ' existing entries; 200 is passed as the read limit.
                iHisCount = GetFileHisAlarms(0, 200, tHisList)
                tHisAlarms(0).idx = iHisCount + 1
                tHisAlarms(0).Description = "Power Restored"
                ' The restart time and the acknowledge time use the same text layout, so the
                ' record matches the layout of other history entries.
                tHisAlarms(0).TimeOfAlarm = Strings.Format(MainForm.RestartTime, "dd MMM yyyy   HH:mm:ss")
                tHisAlarms(0).TimeOfAck = Now.ToString("dd MMM yyyy   HH:mm:ss")
                s = AlarmStructToString(tHisAlarms(0))
                ' The same Power Restored record is written to units 0 to 3, so each unit's
                ' history shows the restart.
                AddHISData(0, s) 'MAIN
                AddHISData(1, s) 'B1
                AddHISData(2, s) 'B2
                AddHISData(3, s) 'B3
            End If
            ' The restart time is cleared after logging so the record is written only once. If
            ' AddHISData throws first, this line is skipped and the next click tries again.
            MainForm.RestartTime = Nothing

            ' Moves each listed alarm by its idx. When the read returns 0 the loop does not run,
            ' but the error message is still cleared.
            iNumLines = GetFileCurAlarms(iUnit, 200, tAlarms)
            For i = 0 To iNumLines - 1
                iAlarmId = tAlarms(i).idx
                MoveCurrentToHistory(iUnit, iAlarmId)
            Next i

            ' Clears the main form's error message once the alarms have been moved to history.
            Call MainForm.ChangeErrorMsg("") ' this was moved from module to MainForm

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-cmdAckAll")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Opens the current-alarm screen for this unit as an MDI child of MainForm.
    ''' </summary>
    Private Sub cmdCAlarm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCAlarm.Click
        Dim CurrentForm As FrmAlarmCurrent

        Try
            CurrentForm = New FrmAlarmCurrent
            CurrentForm.MdiParent = MainForm
            ' The form is kept hidden while its properties are set. Show raises Load, so
            ' UnitNumber and LoopNumber already hold their values when the new form's Load runs.
            CurrentForm.Visible = False
            CurrentForm.UnitNumber = iUnit
            ' 255 is passed as the loop number, the same value this form uses as the tag of empty
            ' rows.
            CurrentForm.LoopNumber = 255
            CurrentForm.PreviousScreenLabel = RM.Rs("ALSUM")
            CurrentForm.Show()
            ' Registers the new form as the active screen in modForms, then updates the main
            ' form's screen caption to match.
            modForms.CurrentForm = CurrentForm
            MainForm.ChangeScreenDisp(RM.Rs("CURAL"))
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-cmdCurrent")
        Finally
        End Try

    End Sub
  	''' <summary>
  	''' Follows the same steps as cmdCAlarm_Click but opens the alarm history form, with the same
  	''' unit and loop 255.
  	''' </summary>
  	Private Sub cmdHAlarm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHAlarm.Click
        Dim HistoryForm As FrmAlarmHistory

        Try
            HistoryForm = New FrmAlarmHistory
            HistoryForm.MdiParent = MainForm
            HistoryForm.Visible = False
            HistoryForm.UnitNumber = iUnit
            HistoryForm.LoopNumber = 255
            HistoryForm.PreviousScreenLabel = RM.Rs("ALSUM")
            HistoryForm.Show()
            modForms.CurrentForm = HistoryForm
            MainForm.ChangeScreenDisp(RM.Rs("HISAL"))
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-cmdHistory")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Scrolls the table down one loop and stops when the last rows are in view.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        '140 - added to prevent un necessary calculation upon page scrolling
        Try
            'Gui Version 2 - Feb072006 Same as Cal screen, if 10 or less, disable move buttons
            If iNumLps < DISPROWS Then Exit Sub '310
            iLpIdx = iLpIdx + 1
            ' Keeps the last window full. If iNumLps is 14 and DISPROWS is 10, the start index
            ' stops at 4. The early exit above keeps this from going below 0.
            If iLpIdx > iNumLps - DISPROWS Then '310 - IndexProblem - 1)
                iLpIdx = iNumLps - DISPROWS '310 - IndexProblem - 1
            End If
            ' Caps the start slot at 22 whatever iNumLps is, so FillTable2 still walks at least
            ' the last ten slots (32 - 22).
            If iLpIdx > 22 Then iLpIdx = 22 '310 - IndexProblem
            FillTable2()
            ' The table is refilled first and SetAlarmButton then runs for the same unit; each
            ' click that moves the index does both.
            SetAlarmButton(iUnit)
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-cmdDown")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Scrolls up one loop. At index 0 nothing is refilled, and the Else branch only sets the index
    ''' to 0 again.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        Try
            If iLpIdx > 0 Then
                iLpIdx = iLpIdx - 1
                FillTable2()
                SetAlarmButton(iUnit)
            Else : iLpIdx = 0
            End If
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-cmdUP")
        Finally
        End Try
    End Sub

End Class
