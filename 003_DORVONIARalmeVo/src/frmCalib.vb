Option Explicit On 

Imports B310CTRL
Imports B310CTRL.clsB310ModuleConfig
Imports B310CTRL.clsB310Hardware
Imports B310CTRL.clsB310Controller
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsMessage
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports B310CTRL.clsQUAVOVEXEventLogger.LogType
Imports B310CTRL.clsQUAVOVEXEventLogger.LogTargets
Imports B310CTRL.clsGSEScale

''' <summary>
''' Drives calibration for one controller unit. When the form activates it lists the calibratable
''' loops (0–31) and the level sensors (32–34); picking one sets m_LoopNumber and lays out the
''' panels for that loop type. A 500 ms timer then calls CalUpdate to refresh the live readings and
''' shows or hides the scale's remote menu panel. Zero and span values come from the frmInNumber
''' keypad and go to ChangeZeroCalib/ChangeSpanCalib, except on TEMPGSE loops, where they go to the
''' scale object: zero first, then span. That scale object is held in mobjScale and released when
''' another entry is selected or the form is hidden. Before it is released, menu mode is exited or a
''' pending calibration is saved.
''' </summary>
Partial Public Class frmCalib

    ''' <summary>
    ''' Re-entry guard for Timer1_Tick. MsgBox and modal dialogs keep pumping messages, so the timer
    ''' can fire again while a tick is still inside one of them.
    ''' </summary>
    Private TimerFlag As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' One ListBox entry. ListBox shows an item's ToString, so the operator sees LoopName while the
    ''' code reads back LPNum.
    ''' </summary>
    Public Structure LpItems
        Public Overrides Function ToString() As String
            Return LoopName
        End Function
        Public LoopName As String
        ''' <summary>
        ''' 0–31 index a loop in goLoops; 32–34 stand for level sensors read through the CMI module
        ''' at index LPNum - 32.
        ''' </summary>
        Public LPNum As Integer
        Public CalibEnable As Integer
        Public DisplayString As String
    End Structure

#Region " Form Variables "

    ''' <summary>
    ''' Passed to frmInNumber.SetChangeItem so the keypad dialog knows which calibration item it is
    ''' editing: zero, span or sensitivity.
    ''' </summary>
    Private Const iZERO As Integer = 20
    Private Const iSPAN As Integer = 21
    Private Const iSENS As Integer = 22

    Dim sFilePath As String
    Dim sFilename As String
    Dim sFile As String
    Dim sLoopName As String
    ''' <summary>
    ''' 255 means no unit chosen yet; CalUpdate blanks the raw count display while it holds that
    ''' value.
    ''' </summary>
    Private m_UnitNumber As Integer = 255
    ''' <summary>
    ''' 255 means no list entry selected. ChangeUnitUpdate resets it to 255, and
    ''' CalUpdate blanks the loop fields while it holds that value.
    ''' </summary>
    Private m_LoopNumber As Integer = 255


    Private miPrevMode As Integer = 0
    ''' <summary>
    ''' Countdown in timer ticks for the lblCV/lblRawCounts click sequence; at 500 ms per tick, 14
    ''' ticks is about 7 seconds.
    ''' </summary>
    Private miEnTimer As Integer = 0
    ''' <summary>
    ''' Set only when MaintModeTimer &gt; 0 at activation and cleared when the form is hidden; while
    ''' set, FillControls also lists TMFC loops.
    ''' </summary>
    Private mbEnCalTMFC As Boolean = False
    ''' <summary>
    ''' Click-sequence state: 1 after lblCV, 2 after lblRawCounts while still in state 1; it drops
    ''' back to 0 when miEnTimer runs out.
    ''' </summary>
    Private miEnState As Integer = 0
    ''' <summary>
    ''' Scale object from objController(0).GSEScaleObj, fetched only when needed. Only unit 0's
    ''' scale is used anywhere in this form.
    ''' </summary>
    Private mobjScale As clsGSEScale = Nothing
    ''' <summary>
    ''' Set after CalZero or CalSpan so that SaveSettings is called once when the scale is released.
    ''' </summary>
    Private mbScaleCalFlag As Boolean = False

    Public offColor As Object = System.Drawing.Color.Red

    ''' <summary>
    ''' Button colours are read from Globals when the form is constructed, so later changes to
    ''' Globals won't reach this form.
    ''' </summary>
    Private clrCmdBack As Object = Globals.clrInnerButtonBack
    Private clrCmdFore As Object = Globals.clrInnerButtonFore
    Private clrCmdSelBack As Object = Globals.clrInnerButtonSelBack
    Private clrcmdSelFore As Object = Globals.clrInnerButtonSelFore

#End Region

#Region " Form Build and Destroy "

    ''' <summary>
    ''' Logs the load, applies the global back colour and lets PositionScreen place the form; all
    ''' the content is built later in Activated.
    ''' </summary>
    Private Sub frmCalib_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmCalib Load")
            Me.BackColor = Globals.clrFormBack
            Call PositionScreen(Me)

        Catch ex As Exception

            ' &H10 is MsgBoxStyle.Critical, the error icon used by every handler in this form.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-Load")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Applies fonts, localised captions and button colours to the static controls. It runs on
    ''' every activation, so any caption changed by a selection (for example cmdSpan's "Probe Data")
    ''' is reset here.
    ''' </summary>
    Private Sub FillCAL()

        Try

            lblLoops.Font = sNumInUdlFont
            lblLoops.Text = RM.Rs("LPS")

            lblCalLoop.Font = s16Font
            lblCalLoop.Text = RM.Rs("CALLP") 'Loop ID:

            lblRawCounts.Font = s16Font
            lblRawCounts.Text = RM.Rs("RAW") 'Raw Cnt:

            lblCV.Font = s16Font
            lblCV.Text = RM.Rs("CV")  'CV:

            cmdZero.Font = s16Font
            cmdZero.Text = RM.Rs("SETZ")

            cmdZero.BackColor = clrCmdBack
            cmdZero.ForeColor = clrCmdFore

            cmdSpan.Font = s16Font
            cmdSpan.Text = RM.Rs("SETS")
            cmdSpan.BackColor = clrCmdBack
            cmdSpan.ForeColor = clrCmdFore

            cmdGSESetup.Font = s16Font
            cmdGSESetup.BackColor = clrCmdBack
            cmdGSESetup.ForeColor = clrCmdFore

            cmdGSEDef.Font = s16Font
            cmdGSEDef.BackColor = clrCmdBack
            cmdGSEDef.ForeColor = clrCmdFore

            cmdPrbSet.Font = s16Font
            cmdPrbSet.Text = "Apply"
            cmdPrbSet.BackColor = clrCmdBack
            cmdPrbSet.ForeColor = clrCmdFore

            cmdClose.Font = s16Font
            cmdClose.Text = "Close"
            cmdClose.BackColor = clrCmdBack
            cmdClose.ForeColor = clrCmdFore

            cmdN2ON.Font = s16Font
            cmdN2ON.Text = RM.Rs("N2ON")
            cmdN2ON.BackColor = clrCmdBack
            cmdN2ON.ForeColor = clrCmdFore
            ' The N2 controls start hidden; the ListBox selection shows them only for WPH or
            ' AUX_PH loops.
            cmdN2ON.Visible = False

            cmdN2Off.Font = s16Font
            cmdN2Off.Text = RM.Rs("N2OFF")
            cmdN2Off.BackColor = clrCmdBack
            cmdN2Off.ForeColor = clrCmdFore
            cmdN2Off.Visible = False

            lblN2.Visible = False

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-FillCal")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds ListBox1 for the current unit from goLoops, then appends the level-sensor entries.
    ''' m_UnitNumber must already be set.
    ''' </summary>
    Private Sub FillControls()
        Dim item As LpItems
        Dim bactive As Boolean
        Dim bEnableCalibration As Boolean

        Dim s1 As String
        Dim iLoopType As Integer
        Dim lp As Integer

        Try
            ListBox1.Items.Clear()

            ' A loop is listed only if it is active, has calibration enabled, is not a CALC loop
            ' and has a non-zero InputType. TMFC loops also need mbEnCalTMFC.
            For lp = 0 To 31
                bactive = goLoops(m_UnitNumber, lp).Active
                bEnableCalibration = goLoops(m_UnitNumber, lp).EnableCalibration
                s1 = goLoops(m_UnitNumber, lp).LpName
                iLoopType = goLoops(m_UnitNumber, lp).LoopType
                If bactive And bEnableCalibration And iLoopType <> LpType.CALC And goLoops(m_UnitNumber, lp).InputType <> 0 _
                  And (iLoopType <> LpType.LT_TMFC Or mbEnCalTMFC) Then
                    ' Assigning Nothing resets every field of the structure, so nothing carries
                    ' over from the previous loop.
                    item = Nothing
                    With item
                        .LoopName = s1  'Set the loop name & number
                        .LPNum = lp
                        ' LpItems is a structure, so Add stores a boxed copy; changing item after
                        ' this does not alter entries already in the list.
                        ListBox1.Items.Add(item)  'Add it to the listbox
                    End With
                End If
            Next

            ' The level-sensor entries use numbers 32–34 in place of loop indexes; the code sends
            ' numbers of 32 and above down the CMI path.
            item = Nothing
            With item
                .LoopName = RM.Rs("LV1")
                .LPNum = 32
                ListBox1.Items.Add(item)

                .LoopName = RM.Rs("LV2")
                .LPNum = 33
                ListBox1.Items.Add(item)
                ' The third level sensor (LPNum 34) is listed only when the unit's UnitType is 0.
                If UnitIni(m_UnitNumber).UnitType = 0 Then
                    .LoopName = RM.Rs("LV3")
                    .LPNum = 34
                    ListBox1.Items.Add(item)
                End If
            End With

            ' Starts with nothing selected; m_LoopNumber stays at the 255 set by the caller until
            ' the operator picks an entry.
            ListBox1.SelectedIndex = -1

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-FillControls")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Centres Panel1 horizontally and puts a quarter of the spare height above it.
    ''' </summary>
    Private Sub frmCalib_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

            ' Worked example: with a form 800 wide and 600 high and Panel1 at 648×408, Left = 76
            ' and Top = (600-408)/4 = 48.
            Panel1.Left = CInt((Me.Width - Panel1.Width) / 2)
            Panel1.Top = CInt((Me.Height - Panel1.Height) / 4)

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-Resize")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Only stores the unit number. Call it before the form is activated, because Activated is what
    ''' rebuilds the list from m_UnitNumber.
    ''' </summary>
    Public Sub UnitNumber(ByVal iValue As Integer)
        Try

            m_UnitNumber = iValue

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-UnitNumber")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Stops the refresh timer so no tick runs against a closing form.
    ''' </summary>
    Private Sub frmCalib_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Timer1.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-Closing")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes the live readings for the current selection. Timer1_Tick calls it every 500 ms. It
    ''' does nothing when bHasHdw is false.
    ''' </summary>
    Public Sub CalUpdate()


        Try
            If bHasHdw Then

                Dim fSensitivity As Single
                Dim iDI As Integer

                ' No unit yet: clear the raw count and leave everything else as it is.
                If m_UnitNumber = 255 Then
                    'get out we do not close unit here
                    lblRawCnt.Text = ""
                ElseIf m_LoopNumber = 255 Then
                    ' No loop selected: blank the readings, restore the CV caption and hide the
                    ' zero/span panel.
                    lblRawCnt.Text = ""
                    lblCV.Text = RM.Rs("CV")
                    lblLoop.Text = ""
                    txtCV.Text = ""
                    Panel3.Visible = False
                ElseIf m_LoopNumber >= 32 Then 'Handles CMI's
                    ' Level-sensor entry: the CV box shows probe sensitivity instead, and the raw
                    ' box shows the wet/dry state of the sensor's digital input.
                    lblCV.Text = RM.Rs("SENS")
                    Panel2.Visible = True
                    Panel3.Visible = False

                    With objController(m_UnitNumber)
                        With .HdwModules(clsB310Controller.HdwType.Probe)
                            ' If the CMI module is missing, the readings fall back to 0 and 0.0,
                            ' so the display shows DRY and 0.0.
                            If Not .ModulePtr Is Nothing Then
                                ' The entry number maps to the sensor index, e.g. LPNum 33 reads
                                ' DigitalIn(1) and ProbeSensitivity(1).
                                iDI = CType(.ModulePtr, clsB310HdwModule).DigitalIn(m_LoopNumber - 32)
                                fSensitivity = CType(.ModulePtr, clsB310HdwModule).ProbeSensitivity(m_LoopNumber - 32)
                            Else
                                iDI = 0
                                fSensitivity = 0.0
                            End If
                        End With
                    End With

                    'Screen sensitivity decimal to 1 place.
                    txtCV.Text = Strings.Format(fSensitivity, "##0.0")

                    ' Any positive digital input reads as WET; 0 or a negative value reads as DRY.
                    If iDI > 0 Then
                        lblRawCnt.Text = RM.Rs("WET")
                    Else
                        lblRawCnt.Text = RM.Rs("DRY")
                    End If

                Else
                    'Update for loops or TEMPS
                    lblCV.Text = RM.Rs("CV")

                    'Changed to allow raw count update with delay. This will show input hysteresis.
                    If goLoops(m_UnitNumber, m_LoopNumber).LoopType <> LpType.REALCALC Then
                        ' Calculated (REALCALC) loops have no raw input, so only other loop types
                        ' show raw counts and the zero/span panel.
                        Panel3.Visible = True
                        lblRawCnt.Text = CStr(goLoops(m_UnitNumber, m_LoopNumber).RawInput)
                    End If
                    'SPH calibration box does not reflect SPH raw counts in front panel display
                    If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.REALCALC Then
                        ' REALCALC values are shown unformatted; every other type goes through
                        ' FormatDecimal with the unit and loop so the loop's own decimal places
                        ' apply.
                        txtCV.Text = CStr(goLoops(m_UnitNumber, m_LoopNumber).CurrValue)
                    Else
                        txtCV.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, CStr(goLoops(m_UnitNumber, m_LoopNumber).CurrValue))
                    End If

                    ' For a WPH loop, lblN2 shows the output percent of the WPHAGIT loop whose
                    ' output device is 1; if several loops match, the last one found wins.
                    If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_PH Then
                        Dim i As Integer
                        For i = 0 To 31
                            If goLoops(m_UnitNumber, i).LoopType = LpType.LT_GAS Then
                                If goLoops(m_UnitNumber, i).OutputADevice = 1 Then 'N2
                                    ' Shows one decimal place, e.g. 12.34 appears as "12.3" and
                                    ' 0.04 as "0.0".
                                    lblN2.Text = Strings.Format(goLoops(m_UnitNumber, i).OutPercent, "##0.0")
                                End If
                            End If
                        Next
                    End If
                    ' Same lookup for AUX_PH loops, using their AUX_PH_AGIT partner.
                    If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_PH Then
                        Dim i As Integer
                        For i = 0 To 31
                            If goLoops(m_UnitNumber, i).LoopType = LpType.LT_GAS Then
                                If goLoops(m_UnitNumber, i).OutputADevice = 1 Then 'N2
                                    lblN2.Text = Strings.Format(goLoops(m_UnitNumber, i).OutPercent, "##0.0")
                                End If
                            End If
                        Next
                    End If

                End If
            End If

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-Update")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Runs every 500 ms while the form is active. It counts down the click sequence, swaps between
    ''' the scale menu panel and the normal panels, then refreshes the readings through CalUpdate.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try

            ' If a tick is still in progress, exit at once and leave TimerFlag set; the running
            ' tick clears it.
            If TimerFlag Then Exit Sub
            TimerFlag = True

            ' When the countdown reaches 0, the lblCV/lblRawCounts click sequence returns to its
            ' start state.
            If miEnTimer > 0 Then
                miEnTimer = miEnTimer - 1
                If miEnTimer = 0 Then
                    miEnState = 0
                End If
            End If

            ' The scale panel is managed only for unit 0 with a real loop selected, and only once
            ' mobjScale exists (after zero, span, setup or defaults).
            If m_UnitNumber = 0 And m_LoopNumber >= 0 And m_LoopNumber < 32 Then
                If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_SERIAL Then
                    If Not mobjScale Is Nothing Then
                        Select Case mobjScale.Status
                            ' In menu mode the scale's own display text is mirrored into
                            ' lblRawDisp, and the normal panels are hidden so the menu keys
                            ' replace them.
                            Case "MenuMode"
                                'Enter set-up mode
                                cmdGSESetup.Enabled = False
                                pnlGSESetup.Visible = True
                                lblRawDisp.Text = mobjScale.RawMenuDisplay

                                Panel2.Visible = False
                                Panel3.Visible = False
                            ' Any other status returns to the normal zero/span layout.
                            Case Else
                                cmdGSESetup.Enabled = True

                                Panel2.Visible = True
                                Panel3.Visible = True

                                pnlGSESetup.Visible = False
                        End Select
                    End If
                End If
            End If

            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmCalib Timer Tick")

            ' CalUpdate runs after the panel switch, so its visibility changes for the loop have
            ' the last word on this tick.
            CalUpdate()
            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmCalib Timer Tick Exit")


        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-Timer1")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
        ' Cleared after the Try block so an exception can't leave the guard stuck on and stop all
        ' later ticks.
        TimerFlag = False
    End Sub


    ''' <summary>
    ''' For a TEMPGSE loop the scale zero runs first. After that, and for every other loop, a
    ''' non-empty txtZero is applied as a zero calibration and then cleared.
    ''' </summary>
    Private Sub cmdZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero.Click

        Try

            ' ZeroGSEScale asks the operator to confirm, then zeroes the scale and unlocks span
            ' entry.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_SERIAL Then
                ZeroGSEScale()
            End If

            ' An empty box means there is nothing to apply; TEMPGSE loops hide txtZero, so they
            ' normally stop here.
            If txtZero.Text = "" Then
                Exit Sub
            End If

            ' A non-numeric entry throws in the Single conversion and is reported by the Catch
            ' without changing the calibration.
            Call ChangeZeroCalib(m_UnitNumber, m_LoopNumber, CType(txtZero.Text, Single))


            txtZero.Text = ""

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-cmdZero")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Zeroes unit 0's scale after an OK/Cancel prompt. Only a confirmed zero enables the span
    ''' button and box, which enforces zero-before-span, and marks the settings to be saved.
    ''' </summary>
    Private Sub ZeroGSEScale()
        Dim iRet As Long

        If m_UnitNumber = 0 Then
            If mobjScale Is Nothing Then
                ' Fetch the scale object on first use; it stays held until the ListBox selection
                ' changes or the form is hidden.
                mobjScale = objController(0).GSEScaleObj
            End If
            If Not mobjScale Is Nothing Then
                ' MsgBox returns a MsgBoxResult; converting it to Long lets it be compared with
                ' MsgBoxResult.Ok.
                iRet = CLng(MsgBox(RM.Rs("GSEZ"), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, "Zero Scale"))
                If iRet = MsgBoxResult.Ok Then
                    mobjScale.CalZero()
                    cmdSpan.Enabled = True
                    txtSpan.Enabled = True
                    txtSpan.BackColor = Color.White
                    mbScaleCalFlag = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Spans unit 0's scale to the value in txtSpan after an OK/Cancel prompt. It needs a non-empty
    ''' span value; a non-numeric one throws and the handler's Catch reports it.
    ''' </summary>
    Private Sub SpanGSEScale()
        Dim iRet As Long

        If txtSpan.Text = "" Then
            MsgBox("You must enter a span value.")
            Exit Sub
        End If

        If m_UnitNumber = 0 Then
            If mobjScale Is Nothing Then
                mobjScale = objController(0).GSEScaleObj
            End If
            If Not mobjScale Is Nothing Then
                iRet = CLng(MsgBox(RM.Rs("GSES"), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, "Calibrate Scale"))
                If iRet = MsgBoxResult.Ok Then
                    mobjScale.CalSpan(CType(txtSpan.Text, Single))
                    mbScaleCalFlag = True
                End If

                ' Span entry is locked again whether the operator confirmed or cancelled, so
                ' another span needs another zero first.
                cmdSpan.Enabled = False
                txtSpan.Enabled = False
                txtSpan.BackColor = Color.Gainsboro


            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes the span button by loop type: the scale span for TEMPGSE, the probe data panel for
    ''' SSPH, and a span calibration from txtSpan for everything else.
    ''' </summary>
    Private Sub cmdSpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpan.Click

        Try

            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_SERIAL Then
                SpanGSEScale()
                Exit Sub
            ElseIf goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.SSPH Then
                ShowPanel4()
            Else
                If txtSpan.Text = "" Then
                    Exit Sub
                End If

                ' Applies the typed span to the loop, then clears the box so the same value isn't
                ' applied twice.
                Call ChangeSpanCalib(m_UnitNumber, m_LoopNumber, CType(txtSpan.Text, Single))
                txtSpan.Text = ""
            End If

            ' The general branch has just cleared txtSpan, so this exits for it; only the SSPH
            ' path can reach the second ChangeSpanCalib, and only if txtSpan holds text.
            If txtSpan.Text = "" Then
                Exit Sub
            End If

            Call ChangeSpanCalib(m_UnitNumber, m_LoopNumber, CType(txtSpan.Text, Single))
            txtSpan.Text = ""

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-cmdSpan")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Opens the frmInNumber keypad modally, bound to txtZero and showing its current text, so the
    ''' zero value is entered on the keypad and not typed into the box.
    ''' </summary>
    Private Sub txtZero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZero.Click

        Try

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtZero)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = RM.Rs("CALZ")
            pii.SetExistingValue(stitle, txtZero.Text)
            ' Tells the keypad the value being entered is the zero point.
            pii.SetChangeItem(iZERO)
            pii.ShowDialog()
            pii.Dispose()

            lblFocus.Select()

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textZero")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same keypad flow as txtZero_Click, tagged as the span value.
    ''' </summary>
    Private Sub txtSpan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpan.Click

        Try

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtSpan)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = RM.Rs("CALSP")
            pii.SetExistingValue(stitle, txtSpan.Text)
            pii.SetChangeItem(iSPAN)
            pii.ShowDialog()
            pii.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textSpan")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Applies a new selection: stores the loop number, clears any pending zero/span text, resets
    ''' controls to their defaults, then changes them per loop type. When the new entry is not a
    ''' TEMPGSE loop, it also releases the scale object.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged


        Try
            ' Clearing or resetting the list leaves no entry selected (-1): nothing to apply.
            If ListBox1.SelectedIndex < 0 Then Exit Sub
            ' Casting back to LpItems unboxes the copy stored by FillControls.
            Dim item As LpItems = CType(ListBox1.Items(ListBox1.SelectedIndex), LpItems)


            lblLoop.Text = item.LoopName
            m_LoopNumber = item.LPNum
            txtZero.Text = ""
            txtSpan.Text = ""

            lblRawCnt.Visible = True
            lblRawCounts.Visible = True
            cmdGSESetup.Visible = False
            cmdGSEDef.Visible = False

            ' Defaults that the TEMPGSE branch below may override.
            cmdZero.Enabled = True
            cmdSpan.Enabled = True
            txtSpan.Enabled = True

            txtSpan.BackColor = Color.White
            txtZero.Visible = True
            pnlGSESetup.Visible = False


            If m_LoopNumber < 32 Then
                ' The N2 buttons appear only for WPH or AUX_PH loops on units with fewer than two
                ' TMFCs.
                If (goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_PH Or goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_PH) And UnitIni(m_UnitNumber).NumTMFCs < 2 Then
                    cmdN2ON.BackColor = clrInnerButtonBack
                    cmdN2ON.ForeColor = clrInnerButtonFore
                    ' The Off button always starts highlighted here, whatever the N2 loops are
                    ' actually doing.
                    cmdN2Off.BackColor = clrInnerButtonSelBack
                    cmdN2Off.ForeColor = clrInnerButtonSelFore
                    cmdN2ON.Visible = True
                    cmdN2Off.Visible = True
                    lblN2.Visible = True
                Else
                    cmdN2ON.Visible = False
                    cmdN2Off.Visible = False
                    lblN2.Visible = False
                End If

                ' Solid-state pH loops have no span value; the span button opens the probe data
                ' panel instead.
                If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.SSPH Then
                    txtSpan.Visible = False
                    cmdSpan.Text = "Probe Data"
                Else
                    txtSpan.Visible = True
                    cmdSpan.Text = RM.Rs("SETS")
                End If

                ' Gainsboro marks txtCV as read-only: txtCV_Click ignores clicks while it has this
                ' colour.
                txtCV.BackColor = Color.Gainsboro
                lblRawCnt.BackColor = Color.Gainsboro


                ' For scale loops the zero button gates span entry, and raw counts and the zero
                ' text box are hidden because the scale takes no typed zero value.
                If goLoops(m_UnitNumber, m_LoopNumber).LoopType = LpType.LT_SERIAL Then
                    ' Outside maintenance mode only an Administrator may zero the scale.
                    If CurrentPrivilegeLevel = PL_ADMIN Then
                        cmdZero.Enabled = True
                    Else
                        cmdZero.Enabled = False
                    End If

                    cmdSpan.Enabled = False
                    txtSpan.Enabled = False
                    txtSpan.BackColor = Color.Gainsboro

                    ' Maintenance mode enables zero for any user, opens the span box and shows the
                    ' remote setup and default buttons; cmdSpan stays disabled until a zero is
                    ' done.
                    If MaintModeTimer > 0 Then
                        cmdZero.Enabled = True
                        cmdSpan.Enabled = False
                        txtSpan.Enabled = True
                        txtSpan.BackColor = Color.White
                        cmdGSESetup.Visible = True
                        cmdGSEDef.Visible = True
                    Else
                        cmdSpan.Enabled = False
                        cmdGSESetup.Visible = False
                        cmdGSEDef.Visible = False
                        txtSpan.Enabled = False
                        txtSpan.BackColor = Color.Gainsboro
                    End If


                    lblRawCounts.Visible = False
                    lblRawCnt.Visible = False
                    txtZero.Visible = False
                    pnlGSESetup.Visible = False

                    Panel2.Visible = True
                    Panel3.Visible = True
                Else
                    ' Leaving a scale loop releases the scale: if it is in menu mode, Setup() is
                    ' called as btnExit does; otherwise a pending calibration is saved.
                    If Not mobjScale Is Nothing Then
                        If mobjScale.Status = "MenuMode" Then
                            mobjScale.Setup()
                        Else
                            If mbScaleCalFlag Then
                                mbScaleCalFlag = False
                                mobjScale.SaveSettings()
                            End If
                        End If
                        ' Drop the reference so the next scale action fetches it again from
                        ' objController(0).
                        mobjScale = Nothing
                    End If
                End If

            Else
                'CMI's
                cmdN2ON.Visible = False
                cmdN2Off.Visible = False
                lblN2.Visible = False

                ' White unlocks txtCV so the operator can click it and edit probe sensitivity.
                txtCV.BackColor = Color.White
                lblRawCnt.BackColor = Color.Gainsboro

            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-ListboxSelect")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    ''' <summary>
    ''' Stops refreshing while another window is active; Activated starts the timer again.
    ''' </summary>
    Private Sub frmCalib_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Timer1.Enabled = False
    End Sub


    ''' <summary>
    ''' Rebuilds captions and the list on an activation while no entry is selected, so the view
    ''' reflects loop changes made on other screens. A selected entry is kept, as the form is also
    ''' activated again when its own keypad or confirm box closes.
    ''' </summary>
    Private Sub frmCalib_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmCalib Activate")
        If m_LoopNumber = 255 Then
            lblLoop.Text = ""
            txtCV.Text = ""

            ' Must be set before FillControls so that TMFC loops are included in maintenance mode.
            If MaintModeTimer > 0 Then mbEnCalTMFC = True

            FillCAL()
            FillControls()
            Panel1.Visible = True
            lblRawCnt.BackColor = Color.Gainsboro
            cmdGSESetup.Visible = False
            cmdGSEDef.Visible = False
        End If

        lblFocus.Select()
        ' Start the timer last, once the list and the sentinel loop number are in place.
        Timer1.Enabled = True
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Opens the keypad for a level sensor's sensitivity, and only after the ListBox selection has
    ''' unlocked txtCV.
    ''' </summary>
    Private Sub txtCV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCV.Click
        Try
            ' Both sides render as the colour name ("Color [Gainsboro]"), so this matches whenever
            ' the ListBox handler set the box to Color.Gainsboro.
            If txtCV.BackColor.ToString = Color.Gainsboro.ToString Then Exit Sub
            ' Real loops show their current value here, which is not editable.
            If m_LoopNumber < 32 Then Exit Sub

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtCV)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = lblLoop.Text
            pii.SetExistingValue(stitle, txtCV.Text)
            ' CalUpdate rewrites txtCV every tick from ProbeSensitivity, so the box always shows
            ' the module's value rather than the keypad text.
            pii.SetChangeItem(iSENS)
            pii.ShowDialog()
            pii.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textZero")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Highlights Off, puts every WPHAGIT loop in ModeOff and sets the setpoint of those driving
    ''' output device 1 to 0.
    ''' </summary>
    Private Sub cmdN2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdN2Off.Click

        cmdN2ON.BackColor = clrInnerButtonBack
        cmdN2ON.ForeColor = clrInnerButtonFore
        cmdN2Off.BackColor = clrInnerButtonSelBack
        cmdN2Off.ForeColor = clrInnerButtonSelFore

        Dim lp As Integer
        For lp = 0 To 31
            If goLoops(m_UnitNumber, lp).LoopType = LpType.LT_GAS Then
                ChangeControlMode(m_UnitNumber, lp, CM_OFF)
                If goLoops(m_UnitNumber, lp).OutputADevice = 1 Then
                    ChangeSetPoint(m_UnitNumber, lp, 0#)
                End If
            End If
        Next lp


    End Sub

    ''' <summary>
    ''' WPHAGIT loops driving output device 1 run open loop at a 100 setpoint; every other WPHAGIT
    ''' loop is switched off.
    ''' </summary>
    Private Sub cmdN2ON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdN2ON.Click
        ' Only have to do this once for any wph/agit n2 output device to turn all to on.
        cmdN2ON.BackColor = clrInnerButtonSelBack
        cmdN2ON.ForeColor = clrInnerButtonSelFore
        cmdN2Off.BackColor = clrInnerButtonBack
        cmdN2Off.ForeColor = clrInnerButtonFore

        Dim lp As Integer
        For lp = 0 To 31
            If goLoops(m_UnitNumber, lp).LoopType = LpType.LT_GAS Then
                If goLoops(m_UnitNumber, lp).OutputADevice = 1 Then
                    ChangeControlMode(m_UnitNumber, lp, CM_MANUAL)
                    ChangeSetPoint(m_UnitNumber, lp, 100.0#)
                Else
                    ChangeControlMode(m_UnitNumber, lp, CM_OFF)
                End If
            End If
        Next lp
    End Sub

    ''' <summary>
    ''' Switches the form to another unit unless that unit's OIT is locked, in which case the form
    ''' closes and the main form shows the run screen. mbEnCalTMFC is kept across the switch.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer) ' Called when the unit is changed in the update call
        If objController(NewUnit).OITLocked Then
            Me.Close()
            Globals.MainForm.ChangeScreen(0)
        Else

            ' Rebuild the list for the new unit and go back to no selection, so no loop number
            ' from the old unit is kept.
            m_UnitNumber = NewUnit
            FillControls()
            lblLoop.Text = ""
            m_LoopNumber = 255

            txtSpan.Text = ""
            txtZero.Text = ""
        End If
    End Sub

    Private Sub txtZero_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZero.TextChanged

    End Sub

    Private Sub txtSpan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSpan.TextChanged

    End Sub

    ''' <summary>
    ''' Starts the click sequence: state 1, with 14 ticks (about 7 s) to click lblRawCounts.
    ''' </summary>
    Private Sub lblCV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCV.Click
        miEnState = 1
        miEnTimer = 14
    End Sub


    ''' <summary>
    ''' Advances to state 2 only if lblCV was clicked first and the countdown has not run out.
    ''' </summary>
    Private Sub lblRawCounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRawCounts.Click
        If miEnState = 1 Then miEnState = 2
    End Sub

    Private Sub lblCalLoop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCalLoop.Click

    End Sub

    Private Sub txtCV_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCV.TextChanged

    End Sub

    ''' <summary>
    ''' Cancels any selection made by dragging so the read-only box never shows highlighted text.
    ''' </summary>
    Private Sub txtCV_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCV.MouseMove
        txtCV.SelectionLength = 0
    End Sub

    Private Sub txtSpan_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSpan.MouseMove
        txtSpan.SelectionLength = 0
    End Sub

    Private Sub txtZero_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtZero.MouseMove
        txtZero.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Fills the probe data panel from the loop, whose values are stored in hundredths; e.g.
    ''' Sensitivity 5916 shows as "59.16". It then shows the panel.
    ''' </summary>
    Private Sub ShowPanel4()
        'WPH probe settings
        txtIMax.Text = Strings.Format(CSng(goLoops(m_UnitNumber, m_LoopNumber).AgitBoostInc / 100), "#0.00")
        txtIMin.Text = Strings.Format(CSng(goLoops(m_UnitNumber, m_LoopNumber).AgitBoostStart / 100), "#0.00")
        txtdpH.Text = Strings.Format(CSng(goLoops(m_UnitNumber, m_LoopNumber).Sensitivity / 100), "#0.00")
        txtpH0.Text = Strings.Format(goLoops(m_UnitNumber, m_LoopNumber).InputOffset / 100.0F, "#0.00")
        ' Panel4 is drawn over the ListBox area, hiding the loop list until Close is pressed.
        Panel4.Visible = True
    End Sub

    ''' <summary>
    ''' Hides the probe panel without writing anything; the values are applied only by cmdPrbSet.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Panel4.Visible = False
    End Sub

    Private Sub txtIMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIMax.TextChanged

    End Sub

    Private Sub txtIMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIMax.Click
        Try

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtIMax)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = "I max"
            pii.SetExistingValue(stitle, txtIMax.Text)
            pii.SetChangeItem(-1)
            pii.ShowDialog()
            pii.Dispose()
            lblFocus.Select()


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textIMax")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    Private Sub txtIMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIMin.Click
        Try

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtIMin)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = "I min"
            pii.SetExistingValue(stitle, txtIMin.Text)
            pii.SetChangeItem(-1)
            pii.ShowDialog()
            pii.Dispose()

            lblFocus.Select()

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textIMin")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    Private Sub txtdpH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdpH.Click
        Try

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtdpH)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = "dpH"
            pii.SetExistingValue(stitle, txtdpH.Text)
            pii.SetChangeItem(-1)

            pii.ShowDialog()
            pii.Dispose()
            lblFocus.Select()

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textdpH")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    Private Sub txtpH0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtpH0.Click
        Try

            Dim pii As frmInNumber = New frmInNumber
            pii.Visible = False
            pii.SetMasterCtl(txtpH0)
            pii.SetUnitLoop(m_UnitNumber, m_LoopNumber)

            pii.IsPump(False)
            Dim stitle As String
            stitle = "pH0"
            pii.SetExistingValue(stitle, txtpH0.Text)
            pii.SetChangeItem(-1)

            pii.ShowDialog()
            pii.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, &H10, "ERROR:Calib-textpH0")
            EvLogger?.LogEvent(LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' Writes the four probe values to the loop and the database in hundredths, then sends them
    ''' unscaled to the probe. Fields are handled in order, and a non-numeric field aborts the rest,
    ''' so fields before it have already been saved.
    ''' </summary>
    Private Sub cmdPrbSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrbSet.Click

        If IsNumeric(txtIMax.Text) = True Then
            ' Scaling example: "0.125" gives 12.5, which CInt rounds to the even 12, so the stored
            ' value is 12.
            goLoops(m_UnitNumber, m_LoopNumber).AgitBoostInc = CInt(100 * CSng(txtIMax.Text))
            SaveDBValue(m_UnitNumber, m_LoopNumber, "AgitBoostInc", CStr(CInt(100 * CSng(txtIMax.Text))), False)
        Else
            MsgBox("I-Max value is not numeric - operation aborted.")
            Exit Sub
        End If

        If IsNumeric(txtIMin.Text) = True Then
            goLoops(m_UnitNumber, m_LoopNumber).AgitBoostStart = CInt(100 * CSng(txtIMin.Text))
            SaveDBValue(m_UnitNumber, m_LoopNumber, "AgitBoostStart", CStr(CInt(100 * CSng(txtIMin.Text))), False)
        Else
            MsgBox("I-Min value is not numeric - operation aborted.")
            Exit Sub
        End If

        If IsNumeric(txtdpH.Text) = True Then

            goLoops(m_UnitNumber, m_LoopNumber).Sensitivity = CInt(100 * CSng(txtdpH.Text))
            SaveDBValue(m_UnitNumber, m_LoopNumber, "Sensitivity", CStr(CInt(100 * CSng(txtdpH.Text))), False)
        Else
            MsgBox("dpH value is not numeric - operation aborted.")
            Exit Sub
        End If

        If IsNumeric(txtpH0.Text) = True Then

            goLoops(m_UnitNumber, m_LoopNumber).InputOffset = CInt(100 * CSng(txtpH0.Text))
            ' Only this last save passes True as the final argument; the three before it pass
            ' False.
            SaveDBValue(m_UnitNumber, m_LoopNumber, "InputOffset", CStr(CInt(100 * CSng(txtpH0.Text))), True)
        Else
            MsgBox("pH0 value is not numeric - operation aborted.")
            Exit Sub
        End If

        ' Runs only after all four fields have passed IsNumeric.
        goLoops(m_UnitNumber, m_LoopNumber).SendSSpHCalParams(CType(txtIMax.Text, Single), CType(txtIMin.Text, Single), CType(txtdpH.Text, Single), CType(txtpH0.Text, Single))

    End Sub

    ''' <summary>
    ''' On hide: stop the timer, drop the maintenance TMFC listing and release the scale object the
    ''' same way the ListBox handler does.
    ''' </summary>
    Private Sub frmCalib_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
            Timer1.Stop()
            Timer1.Enabled = False
            mbEnCalTMFC = False

            If Not mobjScale Is Nothing Then
                If mobjScale.Status = "MenuMode" Then
                    mobjScale.Setup()
                Else
                    If mbScaleCalFlag Then
                        mobjScale.SaveSettings()
                        mbScaleCalFlag = False
                    End If
                End If
                mobjScale = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fetches unit 0's scale and calls Setup(). The next tick sees the MenuMode status and swaps
    ''' in the remote setup panel.
    ''' </summary>
    Private Sub cmdGSESetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGSESetup.Click
        mobjScale = objController(0).GSEScaleObj
        If Not mobjScale Is Nothing Then
            mobjScale.Setup()
        End If
    End Sub

    ''' <summary>
    ''' Calls Setup() again while in menu mode to leave it; the next tick restores the normal
    ''' panels.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If Not mobjScale Is Nothing Then
            mobjScale.Setup()
        End If
    End Sub

    ''' <summary>
    ''' Each of the five menu buttons sends its own key code to the scale through MenuKey; the
    ''' result shows in lblRawDisp on the next tick.
    ''' </summary>
    Private Sub btnGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrp.Click
        If Not mobjScale Is Nothing Then
            mobjScale.MenuKey(2)
        End If

    End Sub

    Private Sub btnItm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItm.Click
        If Not mobjScale Is Nothing Then
            mobjScale.MenuKey(3)
        End If
    End Sub

    Private Sub btnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSel.Click
        If Not mobjScale Is Nothing Then
            mobjScale.MenuKey(4)
        End If

    End Sub

    Private Sub btnEdt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdt.Click
        If Not mobjScale Is Nothing Then
            mobjScale.MenuKey(5)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not mobjScale Is Nothing Then
            mobjScale.MenuKey(6)
        End If
    End Sub

    ''' <summary>
    ''' Sends the fixed default configuration to the scale.
    ''' </summary>
    Private Sub cmdGSEDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGSEDef.Click
        SetQUAVOVEXScaleDefaults()
    End Sub

    ''' <summary>
    ''' Sends six configuration values to unit 0's scale one at a time, advancing a progress form
    ''' after each, then saves them. It does nothing if the controller has no scale object.
    ''' </summary>
    Private Sub SetQUAVOVEXScaleDefaults()
        Dim frm As frmProgress

        mobjScale = objController(0).GSEScaleObj
        If Not mobjScale Is Nothing Then
            frm = New frmProgress
            frm.Text = "Setup GSE Scale"
            frm.lblStatus.Text = "Sending scale configuration..."
            ' Maximum 6 matches the six settings sent below, so the bar is full after the last
            ' one.
            frm.pbProgress.Maximum = 6
            frm.pbProgress.Value = 0
            frm.Show()

            mobjScale.SetDecimalPlaces(1)
            frm.pbProgress.Value = 1

            mobjScale.SetFullScale(100.0F)
            frm.pbProgress.Value = 2

            mobjScale.SetResolution(0)
            frm.pbProgress.Value = 3

            mobjScale.SetUnits(2)
            frm.pbProgress.Value = 4

            mobjScale.SetHiResMode(0)
            frm.pbProgress.Value = 5

            mobjScale.SetCableMode(1)
            frm.pbProgress.Value = 6

            ' Saved only after all six settings have been sent.
            mobjScale.SaveSettings()

            ' The progress form is hidden, not closed.
            frm.Hide()
        End If
    End Sub


    Private Sub lblN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblN2.Click

    End Sub

End Class
