' Calibration screen for the loops of one unit. When the form activates it builds a list of the
' loops that can be calibrated, and adds two foam-level probe entries when the unit has the foam
' module. Picking an entry sets m_LoopNumber and sets up the zero, span, sensitivity and N2
' controls for it. A timer then calls CalUpdate to refresh raw counts and current value from
' goLoops or the probe hardware. Numbers are typed through modal frmInNumber keypads, m_UnitNumber
' must be set through UnitNumber or ChangeUnitUpdate before the list is built, and the timer stops
' whenever the form deactivates, hides or closes.
Imports B310CTRL
Imports System.ComponentModel

Partial Public Class frmCalib
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button colours applied by FillCAL to the zero, span and N2 buttons; the N2 click handlers
    ''' and ListBox1_SelectedIndexChanged read the clrInnerButton values directly instead.
    ''' </summary>
    Dim clrCmdBack = clrInnerButtonBack
    Dim clrCmdFore = clrInnerButtonFore
    Dim clrCmdSelBack = clrInnerButtonSelBack
    Dim clrcmdSelFore = clrInnerButtonSelFore

    ''' <summary>
    ''' One list box entry: the name shown and the loop index it maps to, where 0 to 31 index
    ''' goLoops and 32 or 33 refer to the foam-level probes.
    ''' </summary>
    Public Structure LpItems
        Public LoopName As String
        Public LPNum As Integer
        Public CalibEnable As Integer
        Public DisplayString As String

        ''' <summary>
        ''' A list box displays each item's ToString, so ListBox1 shows the loop name while the item
        ''' still carries LPNum for the selection handler.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return LoopName
        End Function

    End Structure


    ''' <summary>
    ''' TimerFlag is cleared so the first Timer1 tick is not skipped by its re-entry guard.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' Only colours and positions the form; the loop list is built in frmCalib_Activated, which
    ''' runs after Load.
    ''' </summary>
    Private Sub frmCalib_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Detail, clsQUAVOVEXEventLogger.LogTargets.File, "frmCalib Load")
            Me.BackColor = clrFormBack
            PositionScreen(Me)

        Catch ex As Exception
            ' Like most handlers here, a failure is shown to the operator and logged to file
            ' rather than rethrown, so the form stays open.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sets localized captions and fonts; the N2 buttons and label start hidden and are shown only
    ''' by ListBox1_SelectedIndexChanged for a qualifying loop.
    ''' </summary>
    Private Sub FillCAL()

        Try
            lblLoops.Font = sNumInUdlFont
            lblLoops.Text = RM.Rs("LPS")
            lblCalLoop.Font = s20Font
            lblCalLoop.Text = RM.Rs("CALLP")
            lblRawCounts.Font = s20Font
            lblRawCounts.Text = RM.Rs("RAW")
            lblCV.Font = s20Font
            lblCV.Text = RM.Rs("CV")

            cmdZero.Font = s20Font
            cmdZero.Text = RM.Rs("SETZ")
            cmdZero.BackColor = clrCmdBack
            cmdZero.ForeColor = clrCmdFore
            cmdSpan.Font = s20Font
            cmdSpan.Text = RM.Rs("SETS")
            cmdSpan.BackColor = clrCmdBack
            cmdSpan.ForeColor = clrCmdFore
            cmdN2ON.Font = s20Font
            cmdN2ON.Text = RM.Rs("N2ON")
            cmdN2ON.BackColor = clrCmdBack
            cmdN2ON.ForeColor = clrCmdFore
            cmdN2ON.Visible = False
            cmdN2Off.Font = s20Font
            cmdN2Off.Text = RM.Rs("N2OFF")
            cmdN2Off.BackColor = clrCmdBack
            cmdN2Off.ForeColor = clrCmdFore
            cmdN2Off.Visible = False
            lblN2.Visible = False

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-FillCal")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox1 from the loop slots of m_UnitNumber, then appends the foam-level entries,
    ''' and ends with nothing selected.
    ''' </summary>
    Private Sub FillControls()

        Try
            Dim bActive, bEnableCal As Boolean
            Dim i As Integer
            Dim sName As String
            Dim iLoopType As Integer

            ListBox1.Items.Clear()


            ' Scans all 32 loop slots of the unit, so list order follows loop index.
            For i = 0 To 31
                bActive = goLoops(m_UnitNumber, i).Active
                bEnableCal = goLoops(m_UnitNumber, i).EnableCalibration
                sName = goLoops(m_UnitNumber, i).LpName
                iLoopType = goLoops(m_UnitNumber, i).LoopType

                If bActive Then
                    ' A loop is listed only when it is active, calibration-enabled, not G2T and
                    ' has an input in use; a TMFC loop also needs mbEnCalTMFC or a thumbwheel
                    ' input. Example: an active TMFC loop with any other input type stays hidden
                    ' until frmCalib_Activated sets mbEnCalTMFC because MaintModeTimer is above
                    ' zero.
                    If (bEnableCal And Not iLoopType = clsB310Loop.LpType.G2T) _
                        And Not goLoops(m_UnitNumber, i).InputType = clsB310Loop.InType.NotUsed _
                        And (Not iLoopType = clsB310Loop.LpType.TMFC Or mbEnCalTMFC Or goLoops(m_UnitNumber, i).InputType = clsB310Loop.InType.ThumbWheel) Then

                        Dim OptTemp As LpItems = New LpItems
                        With OptTemp
                            .LoopName = sName
                            .LPNum = i
                            'Add item to the list box for display
                            ListBox1.Items.Add(OptTemp)
                        End With
                    End If
                End If
            Next

            ' OptTemp2 is reused for both entries; Items.Add stores a boxed copy of the structure,
            ' so changing it to LV2 afterwards leaves the LV1 entry as it was.
            Dim OptTemp2 As LpItems = New LpItems
            With OptTemp2
                If UnitIni(m_UnitNumber).FoamMod = 1 Then
                    .LoopName = RM.Rs("LV1")
                    ' Numbers 32 and 33 lie past the goLoops slots scanned above and are mapped to
                    ' probe indexes 0 and 1 by CalUpdate.
                    .LPNum = 32

                    'Add item to the list box for display
                    ListBox1.Items.Add(OptTemp2)

                    .LoopName = RM.Rs("LV2")
                    .LPNum = 33

                    'Add item to the list box for display
                    ListBox1.Items.Add(OptTemp2)
                End If
            End With

            ' With index -1, SelectedIndexChanged returns at once, so m_LoopNumber keeps its value
            ' until the operator picks an entry.
            ListBox1.SelectedIndex = -1

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-FillControls")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub frmCalib_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Centres Panel1 horizontally and puts it a quarter of the spare height from the top.
            ' Example: a 1024 by 768 form with a 600 by 400 panel gives Left 212 and Top 92.
            Panel1.Left = CInt((Me.Width - Panel1.Width) / 2)
            Panel1.Top = CInt((Me.Height - Panel1.Height) / 4)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-Resize")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Must be called before the form activates, because FillControls and CalUpdate index goLoops
    ''' and UnitIni with m_UnitNumber; unlike ChangeUnitUpdate it does not rebuild the list.
    ''' </summary>
    Public Sub UnitNumber(ByVal iValue As Integer)
        Try
            m_UnitNumber = iValue
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-UnitNumber")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub frmCalib_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Stops the ticks so CalUpdate does not run against the controls while the form
            ' closes.
            Timer1.Enabled = False

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-Closing")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the readings of the selected entry on each Timer1 tick. Without hardware (bHasHdw
    ''' false) nothing changes, and a unit number of 255 only blanks the raw count.
    ''' </summary>
    Public Sub CalUpdate()
        Try
            If bHasHdw Then

                If m_UnitNumber = 255 Then
                    lblRawCnt.Text = ""
                Else
                    'Update values for selected unit/loop 
                    If m_LoopNumber = 255 Then
                        lblRawCnt.Text = ""
                        lblCV.Text = RM.Rs("CV")
                        lblLoop.Text = ""
                        txtCV.Text = ""
                        Panel3.Visible = False

                    ElseIf m_LoopNumber >= 32 Then
                        ' Foam-level entry: the value field shows probe sensitivity and the raw
                        ' field shows WET or DRY from the probe's digital input.
                        lblCV.Text = RM.Rs("SENS")
                        Panel2.Visible = True
                        Panel3.Visible = False
                        Dim ctrl As clsB310Controller
                        ctrl = objController(m_UnitNumber)
                        ' When the controller has no probe module, both readings fall back to
                        ' zero, which shows as 0.0 and DRY.
                        Dim hdw As clsB310HdwModule = ctrl.HdwModules(clsB310Controller.HdwType.Probe)

                        Dim iDI As Integer
                        Dim CV As Single
                        If Not hdw Is Nothing Then
                            ' LPNum 32 maps to probe index 0 and 33 to index 1.
                            iDI = hdw.DigitalIn(m_LoopNumber - 32)
                            CV = hdw.ProbeSensitivity(m_LoopNumber - 32)
                        Else
                            iDI = 0
                            CV = 0
                        End If
                        ' The format keeps one decimal, so 12.345 shows as 12.3 and 0 as 0.0.
                        txtCV.Text = Format(CV, "##0.0")

                        If iDI > 0 Then
                            lblRawCnt.Text = RM.Rs("WET") ' "WET"
                        Else
                            lblRawCnt.Text = RM.Rs("DRY") ' "DRY"
                        End If
                    Else
                        lblCV.Text = RM.Rs("CV")
                        ' Supply loops show no raw counts and their value unformatted; other loops
                        ' show the raw input and a value formatted by FormatDecimal for this unit
                        ' and loop.
                        If clsB310Loop.LpType.Supply <> goLoops(m_UnitNumber, m_LoopNumber).LoopType Then
                            Panel3.Visible = True
                            lblRawCnt.Text = CStr(goLoops(m_UnitNumber, m_LoopNumber).RawInput)
                        End If
                        If clsB310Loop.LpType.Supply = goLoops(m_UnitNumber, m_LoopNumber).LoopType Then
                            txtCV.Text = CStr(goLoops(m_UnitNumber, m_LoopNumber).CurrValue)
                        Else
                            txtCV.Text = FormatDecimal(m_UnitNumber, m_LoopNumber, CStr(goLoops(m_UnitNumber, m_LoopNumber).CurrValue))
                        End If

                        ' For VC or T2G loops, lblN2 shows the output percent of the N2 Rate loop.
                        ' If several match, the last one scanned wins; if none match, the label
                        ' keeps its previous text.
                        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.VC Or goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.T2G Then
                            Dim k As Integer
                            For k = 0 To 31
                                If goLoops(m_UnitNumber, k).LoopType = clsB310Loop.LpType.Rate Then
                                    If goLoops(m_UnitNumber, k).OutputADevice = clsB310Loop.ValveDevice.N2 Then
                                        lblN2.Text = Format(goLoops(m_UnitNumber, k).OutPercent, "##0.0")
                                    End If
                                End If
                            Next
                        End If

                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-Update")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'Update values for selected unit/loop 
        'Call Update subroutine to display current control variable, setpoint and valve setting

        Try
            ' Re-entry guard: a tick that arrives while the previous one is still running is
            ' skipped. The flag is cleared after the Try block, so an exception does not leave
            ' later ticks blocked.
            If TimerFlag Then Exit Sub
            TimerFlag = True

            ' Counts miEnTimer down once per tick and returns miEnState to 0 when it reaches zero,
            ' so the sequence started in lblCV_Click expires after 14 ticks.
            If miEnTimer > 0 Then
                miEnTimer = miEnTimer - 1
                If miEnTimer = 0 Then
                    miEnState = 0
                End If
            End If

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Detail, clsQUAVOVEXEventLogger.LogTargets.File, "frmCalib Timer Tick")
            CalUpdate()
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Detail, clsQUAVOVEXEventLogger.LogTargets.File, "frmCalib Timer Tick Exit")

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-Timer1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try

        TimerFlag = False
    End Sub

    Private Sub cmdZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero.Click
        'Ask user for offset to insert as Zero calibration offset, add to existing offset to calculate new offset
        Try
            ' Empty text is ignored. Non-numeric text makes CSng throw; the Catch reports it and
            ' the text stays in place.
            If txtZero.Text = "" Then Exit Sub
            ChangeZeroCalib(m_UnitNumber, m_LoopNumber, CSng(txtZero.Text))
            ' The box is cleared only after ChangeZeroCalib returns, so a second press with the
            ' box now empty applies nothing.
            txtZero.Text = ""
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-cmdZero")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub cmdSpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpan.Click
        'Calculate new gain based on differense between texted entered and current control variable
        Try

            ' Same handling as cmdZero_Click: empty text is ignored and the box is cleared only
            ' after ChangeSpanCalib returns.
            If txtSpan.Text = "" Then Exit Sub
            ChangeSpanCalib(m_UnitNumber, m_LoopNumber, CSng(txtSpan.Text))
            txtSpan.Text = ""

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-cmdSpan")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the numeric keypad modally, with txtZero as its master control, the current unit and
    ''' loop, and the iZERO change item. The dialog is disposed once it returns, and focus moves to
    ''' lblFocus, away from the text box.
    ''' </summary>
    Private Sub txtZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZero.Click
        Dim sEntered As String
        Try

            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(txtZero)
            fNum.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            fNum.IsPump(False)
            sEntered = RM.Rs("CALZ")
            fNum.SetExistingValue(sEntered, txtZero.Text)
            fNum.SetChangeItem(iZERO)
            fNum.ShowDialog()
            fNum.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-textZero")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Works as txtZero_Click does, but for txtSpan, with the CALSP caption and the iSPAN change
    ''' item.
    ''' </summary>
    Private Sub txtSpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSpan.Click
        Dim sEntered As String
        Try

            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(txtSpan)
            fNum.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            fNum.IsPump(False)
            sEntered = RM.Rs("CALSP")
            fNum.SetExistingValue(sEntered, txtSpan.Text)
            fNum.SetChangeItem(iSPAN)
            fNum.ShowDialog()
            fNum.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-textSpan")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        'Change loop number, name and update values for selected loop 
        'Show/hide controls based on calibration state                         

        Try
            Dim ThisLoop As LpItems

            ' A -1 index, as set by FillControls, leaves the previous setup untouched.
            If ListBox1.SelectedIndex < 0 Then Exit Sub
            ThisLoop = CType(ListBox1.Items.Item(ListBox1.SelectedIndex), LpItems)

            lblLoop.Text = ThisLoop.LoopName
            m_LoopNumber = ThisLoop.LPNum

            ' Every control is first reset to the state of an ordinary loop, so settings left by a
            ' previous Supply or foam-level selection do not carry over.
            txtZero.Text = ""
            txtSpan.Text = ""
            lblRawCnt.Visible = True
            lblRawCounts.Visible = True
            cmdZero.Enabled = True
            cmdSpan.Enabled = True
            txtSpan.Enabled = True
            txtSpan.BackColor = System.Drawing.Color.White
            txtZero.Visible = True
            ' Entries 0 to 31 are goLoops loops; 32 and above are foam-level probes.
            If m_LoopNumber < 32 Then
                'Normal loops
                If (goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.VC Or
                    goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.T2G) _
                    And UnitIni(m_UnitNumber).NumTMFCs < 2 _
                    And UnitIni(m_UnitNumber).GasMixMod = 1 Then
                    ' N2 buttons appear only for VC or T2G loops on units with the gas-mix module
                    ' and fewer than two TMFCs, and Off is drawn as selected each time such a loop
                    ' is picked.
                    cmdN2ON.BackColor = clrInnerButtonBack
                    cmdN2ON.ForeColor = clrInnerButtonFore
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

                ' Sense loops keep the span button under another caption but have no span entry
                ' box; thumbwheel inputs hide both span controls.
                If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Sense Then
                    txtSpan.Visible = False
                    cmdSpan.Visible = True
                    cmdSpan.Text = "Probe Data"
                ElseIf goLoops(m_UnitNumber, m_LoopNumber).InputType = clsB310Loop.InType.ThumbWheel Then
                    txtSpan.Visible = False
                    cmdSpan.Visible = False
                Else
                    txtSpan.Visible = True
                    cmdSpan.Visible = True
                    cmdSpan.Text = RM.Rs("SETS")
                End If

                ' Gainsboro marks txtCV as read-only, because txtCV_Click returns when the box has
                ' this colour.
                txtCV.BackColor = System.Drawing.Color.Gainsboro
                lblRawCnt.BackColor = System.Drawing.Color.Gainsboro
                ' Supply loops hide raw counts and the zero entry box. Zero is enabled only at
                ' privilege level 0 unless MaintModeTimer is running. Span entry opens only while
                ' MaintModeTimer is above zero, and the span button stays disabled in both cases.
                If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Supply Then
                    If CurrentPrivilegeLevel = 0 Then
                        cmdZero.Enabled = True
                    Else
                        cmdZero.Enabled = False
                    End If
                    cmdSpan.Enabled = False
                    txtSpan.Enabled = False
                    txtSpan.BackColor = System.Drawing.Color.Gainsboro
                    If MaintModeTimer > 0 Then
                        cmdZero.Enabled = True
                        cmdSpan.Enabled = False
                        txtSpan.Enabled = True
                        txtSpan.BackColor = System.Drawing.Color.White
                    Else
                        cmdSpan.Enabled = False
                        txtSpan.Enabled = False
                        txtSpan.BackColor = System.Drawing.Color.Gainsboro
                    End If
                    lblRawCounts.Visible = False
                    lblRawCnt.Visible = False
                    txtZero.Visible = False
                    Panel2.Visible = True
                    Panel3.Visible = True
                End If
            Else
                'Foam Level loops
                cmdN2ON.Visible = False
                cmdN2Off.Visible = False
                lblN2.Visible = False
                ' White makes txtCV clickable, so the probe sensitivity can be entered through
                ' txtCV_Click.
                txtCV.BackColor = System.Drawing.Color.White
                lblRawCnt.BackColor = System.Drawing.Color.Gainsboro

            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-ListboxSelect")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Stops refreshing while another window, such as the keypad dialog, is active;
    ''' frmCalib_Activated restarts the timer.
    ''' </summary>
    Private Sub frmCalib_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs whenever the form becomes active again, including after a dialog opened from it closes.
    ''' While no entry is selected (255), the list is rebuilt; a selected entry is kept.
    ''' </summary>
    Private Sub frmCalib_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Detail, clsQUAVOVEXEventLogger.LogTargets.File, "frmCalib Activate")
        If m_LoopNumber = 255 Then
            lblLoop.Text = ""
            txtCV.Text = ""
            ' While MaintModeTimer runs, FillControls includes TMFC loops; frmCalib_VisibleChanged
            ' clears the flag again.
            If MaintModeTimer > 0 Then mbEnCalTMFC = True
            FillCAL()
            FillControls()
            Panel1.Visible = True
            lblRawCnt.BackColor = System.Drawing.Color.Gainsboro
        End If
        ' The timer starts on every activation, whether or not an entry is selected.
        lblFocus.Select()
        Timer1.Enabled = True
        Timer1.Start()
    End Sub

    Private Sub txtCV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCV.Click
        'Pop up Keypad in numeric entry mode to allow user to enter the probe sensitivity for a foam level loop
        Dim sEntered As String
        Try
            ' Colour names are compared, so only a non-Gainsboro box, as set for foam-level
            ' entries, opens the keypad; entries below 32 are refused as well.
            If CType(txtCV.BackColor.ToString, String) = System.Drawing.Color.Gainsboro.ToString Then Exit Sub
            If m_LoopNumber < 32 Then Exit Sub

            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(txtCV)
            fNum.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            fNum.IsPump(False)
            ' The loop name serves as the keypad caption, and the iSENS change item goes with it.
            sEntered = lblLoop.Text
            fNum.SetExistingValue(sEntered, txtCV.Text)
            fNum.SetChangeItem(iSENS)
            fNum.ShowDialog()
            fNum.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-textZero")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub cmdN2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdN2Off.Click
        ' Turns off any active loop set up for N2 (input C) 
        cmdN2ON.BackColor = clrInnerButtonBack
        cmdN2ON.ForeColor = clrInnerButtonFore
        cmdN2Off.BackColor = clrInnerButtonSelBack
        cmdN2Off.ForeColor = clrInnerButtonSelFore

        ' Every Rate loop of the unit is switched to Manual, not only the N2 ones; only the N2
        ' loops also get a setpoint of 0.
        For l As Integer = 0 To 31
            If goLoops(m_UnitNumber, l).LoopType = clsB310Loop.LpType.Rate Then
                ChangeControlMode(m_UnitNumber, l, clsB310Loop.CntrlModes.Manual)
                If goLoops(m_UnitNumber, l).OutputADevice = clsB310Loop.ValveDevice.N2 Then
                    ChangeSetPoint(m_UnitNumber, l, 0)
                End If
            End If
        Next
    End Sub

    Private Sub cmdN2ON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdN2ON.Click
        'Turns on any loops set up for N2 (input C) 
        cmdN2ON.BackColor = clrInnerButtonSelBack
        cmdN2ON.ForeColor = clrInnerButtonSelFore
        cmdN2Off.BackColor = clrInnerButtonBack
        cmdN2Off.ForeColor = clrInnerButtonFore

        ' N2 Rate loops go to AutoAll with setpoint 100, and every other Rate loop is forced to
        ' Manual.
        For l As Integer = 0 To 31
            If goLoops(m_UnitNumber, l).LoopType = clsB310Loop.LpType.Rate Then
                If goLoops(m_UnitNumber, l).OutputADevice = clsB310Loop.ValveDevice.N2 Then
                    ChangeControlMode(m_UnitNumber, l, clsB310Loop.CntrlModes.AutoAll)
                    ChangeSetPoint(m_UnitNumber, l, 100)
                Else
                    ChangeControlMode(m_UnitNumber, l, clsB310Loop.CntrlModes.Manual)
                End If
            End If
        Next
    End Sub

    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        'Called when user selects changes to a new unit
        'Reset display, selected loop
        If objController(NewUnit).OITLocked Then
            Me.Close()
            MainForm.ChangeScreen(0)
            Exit Sub
        End If
        ' The list is rebuilt for the new unit and the selection is reset to 255, so CalUpdate
        ' blanks the readings until a loop is picked.
        Me.m_UnitNumber = NewUnit
        FillControls()
        lblLoop.Text = ""
        m_LoopNumber = 255
        txtSpan.Text = ""
        txtZero.Text = ""


    End Sub

    Private Sub txtZero_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZero.TextChanged

    End Sub

    Private Sub txtSpan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpan.TextChanged

    End Sub

    Private Sub lblCV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCV.Click
        ' Starts a two-click sequence: miEnState goes to 1 with 14 ticks to run, and a click on
        ' lblRawCounts within that time moves it to 2.
        miEnState = 1
        miEnTimer = 14
    End Sub

    Private Sub lblRawCounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRawCounts.Click

        ' Moves on only from state 1, so a click here first, or after the countdown has run out,
        ' changes nothing.
        If miEnState = 1 Then miEnState = 2


    End Sub

    Private Sub lblCalLoop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCalLoop.Click

    End Sub

    Private Sub txtCV_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCV.TextChanged

    End Sub

    Private Sub txtCV_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCV.MouseMove
        'prevent highlight of text from going on mouse move
        txtCV.SelectionLength = 0
    End Sub

    Private Sub txtSpan_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSpan.MouseMove
        'prevent highlight of text from going on mouse move
        txtSpan.SelectionLength = 0
    End Sub

    Private Sub txtZero_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtZero.MouseMove
        'prevent highlight of text from going on mouse move
        txtZero.SelectionLength = 0
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel4.Visible = False
    End Sub

    Private Sub txtIMax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIMax.TextChanged

    End Sub

    ''' <summary>
    ''' Opens the keypad for txtIMax with a fixed caption and change item -1, instead of iZERO,
    ''' iSPAN or iSENS.
    ''' </summary>
    Private Sub txtIMax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIMax.Click
        Dim sEntered As String
        Try

            Dim fNum As New frmInNumber
            fNum.Visible = False
            fNum.SetMasterCtl(txtIMax)
            fNum.SetUnitLoop(m_UnitNumber, m_LoopNumber)
            fNum.IsPump(False)
            sEntered = "I max"
            fNum.SetExistingValue(sEntered, txtIMax.Text)
            fNum.SetChangeItem(-1)
            fNum.ShowDialog()
            fNum.Dispose()
            lblFocus.Select()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Calib-textIMax")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Hiding the form stops the timer and clears mbEnCalTMFC, so the next list leaves TMFC loops
    ''' out unless MaintModeTimer is still running at activation.
    ''' </summary>
    Private Sub frmCalib_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = False Then
            Timer1.Stop()
            Timer1.Enabled = False
            mbEnCalTMFC = False
        Else

        End If

    End Sub

End Class
