' Shows and edits the alarm settings of one loop on one unit: the setpoint and current value, the
' absolute and deviation limits with their enable and audible flags, the active alarm line, and a
' panel of other loops to shut down with it. The caller sets UnitNumber and LoopNumber before the
' form loads. Load builds the captions and the shutdown buttons and reads the saved shutdown list
' into bShut. Activated and then each Timer1 tick call AlmUpdate, which repaints from the global
' goLoops and gAlmActive tables and calls FillData. Edits go out through the number entry dialog
' and the ChangeAlarm routines, and shutdown toggles pass through bShut to the gAlmShut string and
' then to ChangeAlmShutDown.
Option Strict Off
Option Explicit On
#Region "Imports"
Imports B310CTRL.clsQUAVOVEXEventLogger.LogType
Imports B310CTRL.clsQUAVOVEXEventLogger.LogTargets


#End Region
'UPGRADE_NOTE: Object clrCmdBack may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
'UPGRADE_NOTE: Object clrCmdFore may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
'UPGRADE_NOTE: Object clrCmdSelBack may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
'UPGRADE_NOTE: Object clrcmdSelFore may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
''' <summary>
''' Alarm screen for one loop of one unit. It shows the setpoint, current value, absolute and
''' deviation limits, and the loops chosen for shutdown, and refreshes from the global loop and
''' alarm tables.
''' </summary>
Partial Public Class Frmalarm

    ''' <summary>
    ''' TimerFlag is cleared so the first Timer1 tick is not skipped. Unit and loop keep their 255
    ''' defaults until the caller assigns UnitNumber and LoopNumber.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        TimerFlag = False
    End Sub


    'Alarm Information Screen
    'Shows the current alarm settings that are saved in the controller

    Private TimerFlag As Boolean
    ''' <summary>
    ''' These colours are copied from the shared colour globals when the form is built. Unselected
    ''' shutdown buttons use clrCmdBack and clrCmdFore, selected ones use clrCmdSelBack and
    ''' clrcmdSelFore, and SetupShutBtn switches between the two pairs.
    ''' </summary>
    Private clrCmdBack As Object = clrInnerButtonBack
    Private clrCmdFore As Object = clrInnerButtonFore
    Private clrCmdSelBack As Object = clrInnerButtonSelBack
    Private clrcmdSelFore As Object = clrInnerButtonSelFore
    ''' <summary>
    ''' Caption handed back to MainForm.ChangeScreenDisp by cmdBack_Click. It is set through
    ''' PreviousScreenLabel before the form is shown.
    ''' </summary>
    Private sPrvScreenLabel As String
    ''' <summary>
    ''' Both indexes stay at 255 until they are set. Every lookup into goLoops, gAlmActive and
    ''' gAlmShut uses them, so they must be assigned before the form loads.
    ''' </summary>
    Private iUnit As Integer = 255
    Private iLoop As Integer = 255
    Private sFilePath, sFilename, sFile, sLoopName As String
    ''' <summary>
    ''' One flag per loop slot, indexes 0 to 31: 1 when that loop is chosen to shut down with the
    ''' selected loop, 0 otherwise. ReadShutDownList fills it from gAlmShut, cmdShutHandler_Click
    ''' toggles entries, and CreateShutDownString turns it back into the stored string.
    ''' </summary>
    Private bShut(31) As Integer
    Public Property LoopNumber()
        Get

        End Get
        Set(ByVal Value)
            ' Stores the loop index that all of this form's reads and writes are keyed on. Only
            ' the setter is used within this form.
            iLoop = Value
        End Set
    End Property
    Public Property UnitNumber()
        Get

        End Get
        Set(ByVal Value)
            ' Unit index used alongside the loop index. Assign it before Show, because Load
            ' already reads goLoops and gAlmShut for it.
            iUnit = Value
        End Set
    End Property
    ''' <summary>
    ''' Load styles the form and then runs four steps in a fixed order: captions and Ack visibility,
    ''' one button per eligible loop, the saved shutdown list read into bShut, and button colours.
    ''' ReadShutDownList matches numbers against the buttons already in opnlShutDown, so
    ''' ShowShutDown must come first, and SetupShutBtn needs bShut filled. Limit values are not
    ''' filled here; Activated does that through AlmUpdate.
    ''' </summary>
    Private Sub Frmalarm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(INFO, FILE, "frmAlarm Load")

            BackColor = clrFormBack
            PositionScreen(Me)
            Panel1.Left = 10
            Panel1.Top = 2
            cmdBack.ForeColor = clrCmdFore
            cmdBack.BackColor = clrCmdBack

            cmdCurrentAlarms.ForeColor = clrCmdFore
            cmdCurrentAlarms.BackColor = clrCmdBack
            cmdAlarmHistory.ForeColor = clrCmdFore
            cmdAlarmHistory.BackColor = clrCmdBack
            cmdAck.BackColor = clrCmdSelBack
            cmdAck.ForeColor = clrcmdSelFore


            FillControls()
            ShowShutDown()
            ReadShutDownList()
            SetupShutBtn()

        Catch ex As Exception
            ' Errors are shown to the operator and, when a logger exists, written to the event
            ' log. The form stays open in whatever partly set-up state it reached.
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub FillControls()
        Try

            ' Captions come from the resource lookup RM.Rs by key. The Low Limit, High Limit,
            ' Enable and Audible captions are shared by the absolute and deviation groups.
            lblSelectedLoop.Text = RM.Rs("SELLP") 'CType("Selected Loop", String)
            lblSelectedLoop.Font = s16Font
            lblSetpoint.Text = RM.Rs("SP") 'CType("Setpoint:", String)
            lblSetpoint.Font = s16Font
            lblCV.Text = RM.Rs("PV") 'CType("Cont. Value:", String)
            lblCV.Font = s16Font
            lblAbsolute.Text = RM.Rs("ABS") 'CType("Absolute", String)
            lblAbsolute.Font = sNumInUdlFont
            lblDeviation.Text = RM.Rs("DEV") 'CType("Deviation", String)
            lblDeviation.Font = sNumInUdlFont
            lblLowLimitA.Text = RM.Rs("LL") 'CType("Low Limit:", String)
            lblLowLimitA.Font = s16Font
            lblHighLimitA.Text = RM.Rs("HL") 'CType("High Limit:", String)
            lblHighLimitA.Font = s16Font
            chkEnableA.Font = s20Font
            chkEnableA.Text = RM.Rs("EN") 'CType("Enable", String)
            chkAudibleA.Font = s20Font
            chkAudibleA.Text = RM.Rs("AUD") 'CType("Audible", String)
            lblLowLimitD.Text = RM.Rs("LL") 'CType("Low Limit:", String)
            lblLowLimitD.Font = s16Font
            lblHighLimitD.Text = RM.Rs("HL") 'CType("High Limit:", String)
            lblHighLimitD.Font = s16Font
            chkEnableD.Font = s20Font
            chkEnableD.Text = RM.Rs("EN") 'CType("Enable", String)
            chkAudibleD.Font = s20Font
            chkAudibleD.Text = RM.Rs("AUD") 'CType("Audible", String)


            cmdAck.Text = RM.Rs("ACK") 'CType("Acknowledge Alarm", String)


            ' The Ack button is shown when any of the four alarm states for this loop equals 16,
            ' and hidden otherwise. AlmUpdate can show it again later.
            If gAlmActive(iUnit, iLoop).ABHiState = 16 Or gAlmActive(iUnit, iLoop).ABLoState = 16 Or gAlmActive(iUnit, iLoop).DvHiState = 16 Or gAlmActive(iUnit, iLoop).DvLoState = 16 Then
                cmdAck.Visible = True
            Else
                cmdAck.Visible = False
            End If

            cmdCurrentAlarms.Text = RM.Rs("CALM") 'CType("Cur. Alarms", String)
            cmdAlarmHistory.Text = RM.Rs("AHIS") 'CType("Alarm History", String)
            lblShutDown.TextAlign = ContentAlignment.TopCenter
            lblShutDown.Text = RM.Rs("SHTDN")
            lblShutDown.Font = sFont

        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-FillControls")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Copies the absolute and deviation limits and flags from goLoops into the controls. It runs
    ''' on every AlmUpdate, so each timer tick repaints them from the global table. Setting a check
    ''' box's Checked to a new value raises its CheckedChanged handler, which calls the ChangeAlarm
    ''' routines, so a refresh that flips a box also passes that value on.
    ''' </summary>
    Private Sub FillData()
        Try
            Dim AAS As Boolean
            Dim ADE As Boolean
            Dim AuAAS As Boolean
            Dim AuADE As Boolean
            Dim SPvalue, DWvalue, DevSPvalue, DevDWvalue As Double
            Dim ALoop As String
            Dim uTYPE As Integer
            Dim UlpName As String

            ' Without hardware, fixed placeholders are used: limits 0, flags off and ALoop 255. In
            ' this form FillData is only called from AlmUpdate inside its bHasHdw test.
            If bHasHdw Then
                ALoop = goLoops(iUnit, iLoop).LpNumber
                UlpName = goLoops(iUnit, iLoop).LpName
                SPvalue = goLoops(iUnit, iLoop).ABSHighLimit
                DWvalue = goLoops(iUnit, iLoop).ABSLowLimit
                ADE = goLoops(iUnit, iLoop).ABSEnable
                AAS = goLoops(iUnit, iLoop).ABSAudible

                DevSPvalue = goLoops(iUnit, iLoop).DEVHighLimit
                DevDWvalue = goLoops(iUnit, iLoop).DEVLowLimit
                AuADE = goLoops(iUnit, iLoop).DEVEnable
                AuAAS = goLoops(iUnit, iLoop).DEVAudible

            Else
                ALoop = 255
                UlpName = ""
                SPvalue = 0
                DWvalue = 0
                ADE = False
                AAS = False
                DevSPvalue = 0
                DevDWvalue = 0
                AuADE = False
                AuAAS = False
            End If

            txtLowLimitA.Text = FormatDecimal(iUnit, iLoop, DWvalue)
            txtHighLimitA.Text = FormatDecimal(iUnit, iLoop, SPvalue)

            ' Audible is only set from the table while Enable is on. When Enable is off, the
            ' Audible box is not touched here, although unchecking Enable clears it through
            ' chkEnableA_CheckedChanged.
            If ADE Then


                chkEnableA.Checked = True
                If AAS Then
                    chkAudibleA.Checked = True
                Else
                    chkAudibleA.Checked = False
                End If
            Else
                chkEnableA.Checked = False
            End If

            ' Loops of type LT_VSPUMP, INLET_FAN or UVLIGHT, and any loop named "ExhstHtr", have
            ' their deviation controls cleared and disabled. Unchecking chkEnableD here also
            ' raises chkEnableD_CheckedChanged, which passes 0 to ChangeAlarmDEVEnable for this
            ' loop.
            uTYPE = goLoops(iUnit, iLoop).LoopType
            If uTYPE = B310CTRL.clsB310Loop.LpType.LT_VSPUMP Or uTYPE = B310CTRL.clsB310Loop.LpType.INLET_FAN Or uTYPE = B310CTRL.clsB310Loop.LpType.UVLIGHT Or goLoops(iUnit, iLoop).LpName = "ExhstHtr" Then
                chkAudibleD.Checked = False
                chkAudibleD.Enabled = False
                chkEnableD.Checked = False
                chkEnableD.Enabled = False
                txtLowLimitD.Text = ""
                txtLowLimitD.Enabled = False
                txtHighLimitD.Text = ""
                txtHighLimitD.Enabled = False
            Else
                ' For all other loops, FormatDecimal formats the deviation limits per unit and
                ' loop. The enable and audible boxes follow the same rule as the absolute group.
                txtLowLimitD.Text = FormatDecimal(iUnit, iLoop, DevDWvalue)
                txtHighLimitD.Text = FormatDecimal(iUnit, iLoop, DevSPvalue)

                If AuADE Then
                    chkEnableD.Checked = True
                    If AuAAS Then
                        chkAudibleD.Checked = True
                    Else
                        chkAudibleD.Checked = False
                    End If
                Else
                    chkEnableD.Checked = False
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-FillData")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Closing raises Frmalarm_Closing, which stops Timer1.
            Close()
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-cmdClose")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try

    End Sub
    Private Sub cmdAlarmHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAlarmHistory.Click
        Try
            ' Opens the alarm history screen for the same unit and loop as an MDI child of
            ' MainForm. The new form stays hidden while its unit, loop and back caption are set,
            ' is then shown and recorded in CurrentForm, and the main caption changes last. This
            ' form is not closed.
            Dim fAlarmHist As New frmAlarmHistory
            fAlarmHist.MdiParent = MainForm
            fAlarmHist.Visible = False
            fAlarmHist.UnitNumber = iUnit
            fAlarmHist.LoopNumber = iLoop
            fAlarmHist.PreviousScreenLabel = RM.Rs("ALMS")
            fAlarmHist.Show()
            CurrentForm = fAlarmHist

            MainForm.ChangeScreenDisp(RM.Rs("HISAL")) ' HISTORICAL ALARMS

        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-cmdHistory")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub cmdCurrentAlarms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCurrentAlarms.Click
        Try

            ' Same sequence as the history button, but opens frmAlarmCurrent and sets the caption
            ' for current alarms.
            Dim fAlarmCur As New frmAlarmCurrent
            fAlarmCur.MdiParent = MainForm
            fAlarmCur.Visible = False
            fAlarmCur.UnitNumber = iUnit
            fAlarmCur.LoopNumber = iLoop
            fAlarmCur.PreviousScreenLabel = RM.Rs("ALMS")
            fAlarmCur.Show()
            CurrentForm = fAlarmCur
            MainForm.ChangeScreenDisp(RM.Rs("CURAL")) ' CURRENT ALARMS


        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-cmdCurrent")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try

    End Sub

    Public Sub frmAlarmUpdate()

    End Sub

    Public Property PreviousScreenLabel() As String
        Get
            Return sPrvScreenLabel
        End Get

        Set(ByVal Value As String)
            sPrvScreenLabel = Value
        End Set
    End Property
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Try
            ' The previous caption is restored before closing, so the screen title matches
            ' whatever is shown once this form is gone.
            MainForm.ChangeScreenDisp(sPrvScreenLabel)
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-cmdBack")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Refreshes the live part of the screen: loop name, setpoint, current value, one alarm line,
    ''' and then all limits through FillData. It runs on Activated and on each Timer1 tick, and does
    ''' nothing when bHasHdw is false.
    ''' </summary>
    Private Sub AlmUpdate()
        Try
            Dim LineStr As String

            If bHasHdw Then
                lblSelectedLp.Text = goLoops(iUnit, iLoop).LpName
                txtSetpoint.Text = FormatDecimal(iUnit, iLoop, goLoops(iUnit, iLoop).SetPoint)
                lblCVal.Text = FormatDecimal(iUnit, iLoop, goLoops(iUnit, iLoop).CurrValue)

                LineStr = ""
                ' Only one alarm is reported, picked in this order: absolute high, absolute low,
                ' deviation high, deviation low. With absolute low and deviation high both active,
                ' the line is "Unit n, <loop> --- " followed by the AAL text. The unit shown is
                ' the index plus one, so index 0 shows as "Unit 1".
                If gAlmActive(iUnit, iLoop).ABSHigh Then
                    LineStr = "Unit " & CStr(iUnit + 1) & ", " & lblSelectedLp.Text & " --- " & RM.Rs("AAH")
                ElseIf gAlmActive(iUnit, iLoop).ABSLow Then
                    LineStr = "Unit " & CStr(iUnit + 1) & ", " & lblSelectedLp.Text & " --- " & RM.Rs("AAL")
                ElseIf gAlmActive(iUnit, iLoop).DEVHigh Then
                    LineStr = "Unit " & CStr(iUnit + 1) & ", " & lblSelectedLp.Text & " --- " & RM.Rs("ADH")
                ElseIf gAlmActive(iUnit, iLoop).DEVLow Then
                    LineStr = "Unit " & CStr(iUnit + 1) & ", " & lblSelectedLp.Text & " --- " & RM.Rs("ADL")
                End If
                ' When unit 0's UnitType is 1, the first seven characters are dropped. For "Unit
                ' 1, <loop> --- ..." that removes "Unit 1," and leaves the loop part with its
                ' leading space.
                If Strings.Left(LineStr, 4) = "Unit" And UnitIni(0).UnitType = 1 Then LineStr = Strings.Right(LineStr, Len(LineStr) - 7)

                'if there was an alarm but we are looking at the case where
                'the alarm was cleared but not acknowledged and we went to the
                'alarm info for that loop, then we want the Ack button visible
                'because it was invisible
                If Not LineStr = "" And lblAlmCondition.Text = "" Then
                    cmdAck.Visible = True
                End If
                ' This assignment must come after the test above, which compares against the text
                ' from the previous refresh. Swapping the two lines would stop the Ack button from
                ' reappearing.
                lblAlmCondition.Text = LineStr

                FillData()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-AlmUpdate")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try

    End Sub
    Private Sub Frmalarm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Timer1 is stopped on closing so no tick runs AlmUpdate against a closing form.
            ' Deactivate does the same when another form takes focus.
            Timer1.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-cmdClose")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' TimerFlag blocks re-entry. A tick that arrives while the previous one is still
            ' inside AlmUpdate (for example while an error box is open, since MsgBox pumps
            ' messages) returns at once and leaves the flag alone. The flag is cleared after the
            ' Try block, so it is released even when AlmUpdate throws.
            If TimerFlag Then Exit Sub
            TimerFlag = True
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(INFO, FILE, "frmAlarm Timer Tick")
            AlmUpdate()
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(INFO, FILE, "frmAlarm Timer Tick Exit")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:AlarmSettings-Timer")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        End Try
        TimerFlag = False
    End Sub


    Private Sub txtLowLimitA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLowLimitA.Click
        Try
            ' Clicking a limit box opens the number entry dialog bound to that box for this unit
            ' and loop, showing the box's caption and current text. This box passes change item
            ' 40. The dialog is shown modally and then disposed, because a form shown with
            ' ShowDialog is not disposed when it closes.
            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(Me.txtLowLimitA)
            fNum.SetUnitLoop(iUnit, iLoop)
            fNum.IsPump(False)
            fNum.SetExistingValue(lblLowLimitA.Text, txtLowLimitA.Text)
            fNum.SetChangeItem(40)
            fNum.ShowDialog()
            fNum.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-textLowLimitA")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' No work is done on text change; FillData replaces the text on each refresh.
    ''' </summary>
    Private Sub txtLowLimitA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLowLimitA.TextChanged
    End Sub
    Private Sub txtHighLimitA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHighLimitA.TextChanged
    End Sub
    Private Sub txtHighLimitA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHighLimitA.Click
        Try
            ' Same sequence as the absolute low-limit box, but passes change item 41.
            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(Me.txtHighLimitA)
            fNum.SetUnitLoop(iUnit, iLoop)
            fNum.IsPump(False)
            fNum.SetExistingValue(lblHighLimitA.Text, txtHighLimitA.Text)
            fNum.SetChangeItem(41)
            fNum.ShowDialog()
            fNum.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-TextHighLimitA")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub txtLowLimitD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLowLimitD.TextChanged
    End Sub
    Private Sub txtLowLimitD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLowLimitD.Click
        Try
            ' Same sequence, but passes change item 42. Disabled controls raise no Click, so this
            ' does nothing for the loop types FillData disables.
            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(Me.txtLowLimitD)
            fNum.SetUnitLoop(iUnit, iLoop)
            fNum.IsPump(False)
            fNum.SetExistingValue(lblLowLimitD.Text, txtLowLimitD.Text)
            fNum.SetChangeItem(42)
            fNum.ShowDialog()
            fNum.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-TextLowLimitD")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub txtHighLimitD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHighLimitD.TextChanged
    End Sub
    Private Sub txtHighLimitD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHighLimitD.Click
        Try
            ' Same sequence, but passes change item 43.
            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(Me.txtHighLimitD)
            fNum.SetUnitLoop(iUnit, iLoop)
            fNum.IsPump(False)
            fNum.SetExistingValue(lblHighLimitD.Text, txtHighLimitD.Text)
            fNum.SetChangeItem(43)
            fNum.ShowDialog()
            fNum.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-TextHighLimitD")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub Frmalarm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Each activation refreshes the screen at once and restarts Timer1. Deactivate and Closing
        ' stop the timer, so it only runs while this form is active.
        If Not EvLogger Is Nothing Then EvLogger.LogEvent(INFO, FILE, "frmAlarm Activate")
        AlmUpdate()
        Timer1.Enabled = True
    End Sub
    Private Sub chkEnableA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableA.CheckedChanged
        Try
            ' Passes the absolute enable state to ChangeAlarmABSEnable as 1 or 0. Turning Enable
            ' off also unchecks Audible, which raises chkAudibleA_CheckedChanged and passes
            ' audible 0 as well. This handler also fires when FillData changes the box, not only
            ' on clicks.
            If chkEnableA.Checked Then
                ChangeAlarmABSEnable(iUnit, iLoop, 1)
            Else
                ChangeAlarmABSEnable(iUnit, iLoop, 0)
                chkAudibleA.Checked = False
            End If


        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-CheckEnableA")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub chkAudibleA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAudibleA.CheckedChanged
        Try
            ' Audible implies enabled. Checking Audible first checks Enable, whose handler passes
            ' enable 1, and then passes audible 1. Unchecking Audible leaves Enable as it is.
            If chkAudibleA.Checked Then
                chkEnableA.Checked = True
                ChangeAlarmABSAudible(iUnit, iLoop, 1)
            Else
                ChangeAlarmABSAudible(iUnit, iLoop, 0)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-CheckAudibleA")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub chkEnableD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableD.CheckedChanged
        Try
            ' Same rule as the absolute group: disabling the deviation alarm also clears its
            ' Audible box.
            If chkEnableD.Checked Then
                ChangeAlarmDEVEnable(iUnit, iLoop, 1)
            Else
                ChangeAlarmDEVEnable(iUnit, iLoop, 0)
                chkAudibleD.Checked = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-CheckEnableD")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub chkAudibleD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAudibleD.CheckedChanged
        Try
            ' Same rule as the absolute group: a checked deviation Audible forces deviation Enable
            ' on first.
            If chkAudibleD.Checked Then
                chkEnableD.Checked = True
                ChangeAlarmDEVAudible(iUnit, iLoop, 1)
            Else
                ChangeAlarmDEVAudible(iUnit, iLoop, 0)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-CehckaudibleD")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub Frmalarm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Try
            Timer1.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message & Constants.vbCrLf & Constants.vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Alarm-DeActivate")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(ERR, FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub ShowShutDown()
        ' Builds one button per eligible loop in opnlShutDown, laid out in two columns. Each
        ' button's Tag holds the loop's LpNumber, which the click handler and ReadShutDownList
        ' rely on.
        Dim axis As Integer = 20
        Dim col1 As Integer = 0
        Dim lp As Integer = 0

        ' A loop is offered only when it is active, its LpNumber differs from iLoop, and it is not
        ' a LoopType 5 loop whose OutputADevice is 1 on a unit whose ControlMode is
        ' "Fermentation". The selected loop is matched by LpNumber, while the table is indexed by
        ' lp.
        For lp = 0 To 31
            'goes through each of the 32 possible loops on this unit and
            'offers every active loop except the selected one
            If goLoops(iUnit, lp).Active And Not goLoops(iUnit, lp).LpNumber = iLoop And (Not (goLoops(iUnit, lp).LoopType = 5 And UnitIni(iUnit).ControlMode = "Fermentation" And goLoops(iUnit, lp).OutputADevice = 1)) Then
                'Setting Up Loops that can be shut down 
                Dim cmdShut As New System.Windows.Forms.Button
                col1 = col1 + 1
                cmdShut.Text = goLoops(iUnit, lp).LpName
                cmdShut.Tag = goLoops(iUnit, lp).LpNumber
                ' Buttons fill two columns row by row. col1 = 1 gives Left 12, Top 0; col1 = 2
                ' gives Left 132, Top 0; col1 = 3 gives Left 12, Top 20. Each pair moves down one
                ' 20-pixel row.
                If ((col1 - 1) \ 2) * 2 = col1 - 1 Then
                    cmdShut.Left = 12
                Else
                    cmdShut.Left = 132
                End If
                cmdShut.Top = ((col1 - 1) \ 2) * axis
                cmdShut.Width = 120
                cmdShut.Height = 20
                cmdShut.TextAlign = ContentAlignment.MiddleCenter
                cmdShut.BackColor = clrCmdBack
                cmdShut.ForeColor = clrCmdFore
                cmdShut.Font = sFont
                ' All buttons share one click handler, which finds the loop from the button's Tag,
                ' so the Tag must stay the loop number.
                AddHandler cmdShut.Click, AddressOf Me.cmdShutHandler_Click
                Me.opnlShutDown.Controls.Add(cmdShut)
            End If
        Next lp

    End Sub


    Private Sub cmdShutHandler_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'Setting Up a Click Event for the Shut Down Buttons

        Dim cmdShut As System.Windows.Forms.Button = sender
        ' Toggling a button flips its bShut entry, then rebuilds the gAlmShut string, recolours
        ' all buttons and saves the string, in that order. SaveShutDownList reads gAlmShut, so
        ' CreateShutDownString must run first.
        Dim cmNum As Integer = cmdShut.Tag

        ' A Tag of 255 (&HFF) is ignored. Any other Tag indexes bShut directly, so it must lie
        ' between 0 and 31.
        If cmNum = &HFF Then
        Else

            If bShut(cmNum) = 1 Then
                bShut(cmNum) = 0
            Else
                bShut(cmNum) = 1 'saves the record of which loops are selected
            End If
            CreateShutDownString()
            SetupShutBtn()
            SaveShutDownList()

        End If

    End Sub
    Private Sub ReadShutDownList()
        ' Resets every bShut entry to 0, then marks the loops listed in gAlmShut for this unit and
        ' loop. A stored "255" means nothing is selected and leaves every entry at 0. The string
        ' values "0" and "1" convert to Integer under Option Strict Off.
        Dim CmdShut As System.Windows.Forms.Button
        Dim ch As String = "|"
        Dim cnt1 As Integer
        Dim tmpStr, tmp, slotNum As String

        'initialize array tracking which loops to be shutdown for display
        For cnt1 = 0 To 31
            bShut(cnt1) = "0"
        Next cnt1

        'Update the array tracking which loops to be shutdown for display
        tmp = gAlmShut(iUnit, iLoop)
        If tmp = "255" Then
        Else
            ' A number only counts once a "|" follows it, so "3|12|" marks loops 3 and 12. Reading
            ' covers the whole string, and numbers with no matching button are ignored.
            For cnt1 = 0 To Len(tmp) - 1
                tmpStr = Mid(tmp, cnt1 + 1, 1)
                If tmpStr = "" Then
                    Exit For
                ElseIf tmpStr = ch Then
                    For Each CmdShut In Me.opnlShutDown.Controls
                        ' A number is marked only if some button in opnlShutDown has that Tag, so
                        ' loops that ShowShutDown no longer offers drop out. The stored list is
                        ' rewritten without them on the next toggle.
                        If CmdShut.Tag = CInt(slotNum) Then
                            bShut(CmdShut.Tag) = "1"
                            Exit For
                        End If
                    Next
                    slotNum = ""
                Else
                    ' slotNum collects digits until a "|" arrives, and is emptied after each one.
                    slotNum = slotNum + tmpStr
                End If
            Next cnt1
        End If


    End Sub
    ''' <summary>
    ''' Colours each button by its bShut entry: 0 gives the normal colours, any other value the
    ''' selected colours. Buttons with Tags outside 0 to 31 keep the colours they were created with.
    ''' </summary>
    Private Sub SetupShutBtn()
        Dim cms As System.Windows.Forms.Button
        For Each cms In Me.opnlShutDown.Controls
            If cms.Tag >= 0 And cms.Tag < 32 Then
                If bShut(cms.Tag) = 0 Then
                    cms.BackColor = clrCmdBack
                    cms.ForeColor = clrCmdFore

                Else
                    cms.BackColor = clrCmdSelBack
                    cms.ForeColor = clrcmdSelFore

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the stored list from bShut in ascending loop order, each number followed by "|".
    ''' Loops 12 and 3 selected give "3|12|"; none selected gives "255". The string goes into
    ''' gAlmShut for this unit and loop, and BuildShutDnMask is then called for the same pair.
    ''' </summary>
    Private Sub CreateShutDownString()
        Dim B As String = ""
        Dim J As Integer
        'create record of which loops to be shutdown
        B = ""
        For J = 0 To 31
            If bShut(J) = 1 Then
                B = B & CStr(J) & "|"
            End If
        Next J
        If B = "" Then B = "255"
        gAlmShut(iUnit, iLoop) = B
        BuildShutDnMask(iUnit, iLoop)
    End Sub

    Private Sub SaveShutDownList()
        Dim B As String = ""
        'Record the shut down loops that are selected
        B = gAlmShut(iUnit, iLoop)
        ChangeAlmShutDown(iUnit, iLoop, B)
    End Sub

    Private Sub txtSetpoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint.Click
        Dim sUp As Double
        Dim sDn As Double
        Dim uTYPE As Integer

        ' The setpoint dialog gets the loop's SPLowLimit and SPHighLimit as limits and change item
        ' 0. It is put in pump mode only for LT_VSPUMP loops, and its caption is the literal
        ' "Setpoint" rather than resource text.
        uTYPE = goLoops(iUnit, iLoop).LoopType
        sDn = goLoops(iUnit, iLoop).SPLowLimit
        sUp = goLoops(iUnit, iLoop).SPHighLimit

        Dim fNum As New frmInNumber
        fNum.Visible = False
        fNum.SetMasterCtl(Me.txtSetpoint)
        fNum.SetUnitLoop(iUnit, iLoop)
        If uTYPE = B310CTRL.clsB310Loop.LpType.LT_VSPUMP Then
            fNum.IsPump(True)
        Else
            fNum.IsPump(False)
        End If
        fNum.SetExistingValue("Setpoint", txtSetpoint.Text)
        fNum.SetChangeItem(0)
        fNum.SetLimits(sDn, sUp)
        fNum.ShowDialog()
        fNum.Dispose()
    End Sub
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        ' NewUnit is not read. The form closes and MainForm switches to screen 5 instead of
        ' reloading this form for the new unit.
        Me.Close()
        MainForm.ChangeScreen(5)
    End Sub
    Private Sub cmdAck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAck.Click
        'loop so that only one alarm is being acknowledged at a time;
        'two entries into the C file for one acknowledgement can leave
        'that alarm's state in gAlmActive uncleared once the C file value
        'is cleared, and could load a NOT CLEARED alarm into the C file
        'with the date and time reversed
        Dim AlarmInfo() As Globals.AlarmStruct
        ' AlarmInfo holds one element. Each pass asks GetFileCurAlarms for this unit and loop and
        ' moves the entry at AlarmInfo(0).idx to history, repeating until the count returns 0, so
        ' the loop's current alarms are acknowledged one at a time. The button is then hidden
        ' until AlmUpdate or Load shows it again.
        ReDim AlarmInfo(0)

        While GetFileCurAlarms(iUnit, iLoop, AlarmInfo) > 0
            MoveCurrentToHistory(iUnit, AlarmInfo(0).idx)
        End While
        cmdAck.Visible = False
    End Sub
    Private Sub txtHighLimitA_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtHighLimitA.MouseMove
        ' Clearing the selection on mouse move keeps a drag from highlighting the limit text. The
        ' same holds for the boxes below.
        txtHighLimitA.SelectionLength = 0
    End Sub

    Private Sub txtHighLimitD_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtHighLimitD.MouseMove
        txtHighLimitD.SelectionLength = 0
    End Sub

    Private Sub txtLowLimitA_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtLowLimitA.MouseMove
        txtLowLimitA.SelectionLength = 0
    End Sub

    Private Sub txtLowLimitD_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtLowLimitD.MouseMove
        txtLowLimitD.SelectionLength = 0
    End Sub

    Private Sub txtSetpoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSetpoint.MouseMove
        txtSetpoint.SelectionLength = 0
    End Sub

End Class
