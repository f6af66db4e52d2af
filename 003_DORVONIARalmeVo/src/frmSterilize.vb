' Lets an operator view, edit and run one unit's sterilize sequence. A grid on pnlSeqDiag shows
' the sequencer's phases against its output devices. Text boxes hold the drain time, the heat,
' sterilize and cool temperatures, the sterilize time and the reset temperature. Clicking a box
' opens frmInNumber bound to that box, and a numeric TextChanged calls a Save routine that updates
' the matching phase and rewrites the unit's XML sequence file. Activated chooses that file and
' the sequencer from UnitNumber, fills the boxes through UpdateSettings and starts Timer1, which
' refreshes times and temperature until the form is hidden. The cached temperatures bound the
' entry limits and are checked again before Start.
Imports SequenceController
Imports B310CTRL
Partial Public Class frmSterilize

    ''' <summary>
    ''' The unit's sequencer, copied from gobjSeq(miUnit) on each activation; Nothing until the form
    ''' is first activated, and the drawing and saving routines check for that before using it.
    ''' </summary>
    Private SeqCtrlr As clsSequencer
    ''' <summary>
    ''' Phase shown in the first data column minus one: the grid shows phases DispPhaseOffSet+1 to
    ''' DispPhaseOffSet+7.
    ''' </summary>
    Private DispPhaseOffSet As Integer = 0
    ''' <summary>
    ''' Output shown in the first data row minus one: rows show outputs DispOutDevOffset+1 to +11.
    ''' Kept between 0 and 24 in steps of 8, so output 35 is the last one reachable.
    ''' </summary>
    Private DispOutDevOffset As Integer = 0
    ''' <summary>
    ''' Sequence file that every Save routine rewrites; set on each activation from the unit type
    ''' and unit number.
    ''' </summary>
    Private SeqFile As String
    Private miUnit As Integer
    ''' <summary>
    ''' Trigger value of the phase named "Heat A", shown and edited in the Heat B box.
    ''' </summary>
    Private msHeatBTemp As Single
    ''' <summary>
    ''' Trigger value of the phase named "Heat B", which this form treats as the sterilize
    ''' temperature. The "Steril" phase's own trigger holds the reset temperature instead.
    ''' </summary>
    Private msSterTemp As Single
    ''' <summary>
    ''' Trigger value of the phase named "Cool A", shown and edited in the Cool B box.
    ''' </summary>
    Private msCoolBTemp As Single

    ''' <summary>
    ''' Index into gobjSeq, goLoops and objController. It must be set before the form is activated,
    ''' because Activated reads it to pick the sequencer and the file.
    ''' </summary>
    Public Property UnitNumber() As Integer
        Get
            Return miUnit
        End Get
        Set(ByVal Unit As Integer)
            miUnit = Unit
        End Set
    End Property

    ''' <summary>
    ''' Draws an 8-column by 12-row grid. Column 0 holds device names, row 0 holds phase names, and
    ''' each other cell shows that output's mode in that phase. Example: a 802x362 panel gives RowHt
    ''' 30, ColWd 100 and a 9-point font.
    ''' </summary>
    Private Sub pnlSeqDiag_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlSeqDiag.Paint
        Dim State As String
        Dim RowHt As Integer
        Dim ColWd As Integer
        Dim PctOpen As Single
        Dim NumHEight As Integer
        Dim caption As String
        Dim g As Graphics
        Dim pn As Pen
        Dim RecF As RectangleF
        Dim sf As StringFormat
        Dim Fnt As Font
        Dim TextBrush As Brush
        Dim OnBrush As Brush
        Dim OffBrush As Brush
        Dim DefaultBrush As Brush

        ' sender is late-bound. Two pixels are held back so the last grid line, drawn one pixel
        ' in, still fits.
        RowHt = (sender.Height - 2) \ 12
        ColWd = (sender.Width - 2) \ 8

        ' The font size follows the row height so that a name split over two lines fits one row;
        ' for example, RowHt 30 gives 9.
        NumHEight = RowHt \ 3 - 1
        g = e.Graphics

        pn = New Pen(Color.Black, 2)
        Fnt = New Font("Arial", NumHEight, System.Drawing.FontStyle.Bold)
        sf = New StringFormat
        sf.Alignment = StringAlignment.Center

        TextBrush = New SolidBrush(Color.White)
        OnBrush = New SolidBrush(Color.Red)
        OffBrush = New SolidBrush(Color.White)
        DefaultBrush = New SolidBrush(Color.GreenYellow)

        ' Whole-grid white background, then the header row in the default button colour. TextBrush
        ' is then reused as the black text and DEF brush.
        g.FillRectangle(TextBrush, 0, 0, ColWd * 8 + 1, RowHt * 12 + 1)
        TextBrush.Dispose()

        TextBrush = New SolidBrush(clrButtonDefaultBack)
        g.FillRectangle(TextBrush, 0, 0, ColWd * 8 + 1, RowHt)
        TextBrush.Dispose()
        TextBrush = New SolidBrush(Color.Black)

        ' Lines are offset by one pixel so the 2-pixel pen is not clipped at the top and left
        ' edges.
        For i As Integer = 0 To 12
            g.DrawLine(pn, 0, i * RowHt + 1, ColWd * 8 + 1, i * RowHt + 1)
        Next i
        For i As Integer = 0 To 8
            g.DrawLine(pn, i * ColWd + 1, 0, i * ColWd + 1, RowHt * 12 + 1)
        Next

        RecF = New RectangleF(1, RowHt \ 4, ColWd - 2, RowHt \ 2)
        g.DrawString("Device", Fnt, TextBrush, RecF, sf)

        If Not SeqCtrlr Is Nothing Then
            For i As Integer = 1 To 7
                ' A column whose Phase is Nothing is left blank, which is how scrolling right past
                ' the last phase shows up.
                If Not SeqCtrlr.Phase(i + DispPhaseOffSet) Is Nothing Then
                    RecF = New RectangleF(ColWd * i, RowHt \ 4, ColWd, RowHt \ 2)
                    g.DrawString(SeqCtrlr.Phase(i + DispPhaseOffSet).Name, Fnt, TextBrush, RecF, sf)
                    For j As Integer = 1 To 11
                        State = SeqCtrlr.Phase(i + DispPhaseOffSet).OutMode(j + DispOutDevOffset)
                        PctOpen = SeqCtrlr.Phase(i + DispPhaseOffSet).OutPct(j + DispOutDevOffset)
                        ' Cell symbols: OFF and NO OUTPUT draw nothing. ON draws a full-width red
                        ' bar at 100 percent, or a narrow centre bar below it. CTRL draws red bars
                        ' in the outer thirds, and DEF draws the same shape in black.
                        Select Case UCase(State)
                            Case "OFF"

                            Case "ON"
                                ' The 99.99 threshold lets a Single that is meant to be 100 count
                                ' as full. Any value at or below 99.99 falls to the narrow bar.
                                If PctOpen > 99.99 Then
                                    g.FillRectangle(OnBrush, ColWd * i + 4, RowHt * j + RowHt \ 8 + 2, ColWd - 8, RowHt * 3 \ 4)
                                ElseIf PctOpen < 100 Then
                                    g.FillRectangle(OnBrush, ColWd * i + ColWd \ 3 + 2, RowHt * j + RowHt \ 8 + 2, ColWd \ 3, RowHt * 3 \ 4)
                                End If
                            Case "CTRL"
                                ' With ColWd 100, the left bar spans x+4 to x+37 and the right bar
                                ' spans x+64 to x+97, leaving the centre third empty.
                                g.FillRectangle(OnBrush, ColWd * i + 4, RowHt * j + RowHt \ 8 + 2, ColWd \ 3, RowHt * 3 \ 4)
                                g.FillRectangle(OnBrush, ColWd * i + ColWd * 2 \ 3 - 2, RowHt * j + RowHt \ 8 + 2, ColWd \ 3, RowHt * 3 \ 4)
                            Case "DEF"
                                ' TextBrush is black at this point, which keeps DEF apart from
                                ' CTRL's red.
                                g.FillRectangle(TextBrush, ColWd * i + 4, RowHt * j + RowHt \ 8 + 2, ColWd \ 3, RowHt * 3 \ 4)
                                g.FillRectangle(TextBrush, ColWd * i + ColWd * 2 \ 3 - 2, RowHt * j + RowHt \ 8 + 2, ColWd \ 3, RowHt * 3 \ 4)
                            Case "NO OUTPUT"
                        End Select
                    Next
                End If
            Next
            For i As Integer = 1 To 11
                If Not SeqCtrlr.Output(i + DispOutDevOffset) Is Nothing Then
                    caption = SeqCtrlr.Output(i + DispOutDevOffset).Name
                    ' Names longer than 9 characters go on two half-height lines. The first 8
                    ' characters always go on line one. From the 9th character on, characters stay
                    ' on line one up to and including the first comma, and the rest go on line
                    ' two. With no comma there, line two stays empty.
                    If Len(caption) > 9 Then
                        Dim s1 As String = ""
                        Dim s2 As String = ""
                        For j As Integer = 1 To Len(caption)
                            If s2 <> "" Then
                                s2 = s2 & Mid(caption, j, 1)
                            ElseIf j < 9 Then
                                s1 = s1 & Mid(caption, j, 1)
                            ElseIf Mid(caption, j, 1) = "," Then
                                s1 = s1 & ","
                                ' Advancing j makes the character after the comma the first one on
                                ' line two; the loop's own step then moves past it. Example:
                                ' "VALVE-12,DRAIN" splits into "VALVE-12," and "DRAIN". A trailing
                                ' comma leaves line two empty.
                                j = j + 1
                                s2 = Mid(caption, j, 1)
                            Else
                                s1 = s1 & Mid(caption, j, 1)
                            End If
                        Next
                        g.DrawString(s1, Fnt, TextBrush, 1, RowHt * i + 2)
                        g.DrawString(s2, Fnt, TextBrush, 1, RowHt * i + RowHt \ 2 + 1)
                    Else
                        g.DrawString(caption, Fnt, TextBrush, 1, RowHt * i + RowHt \ 4)
                    End If
                End If
            Next
        End If
        ' Only the GDI objects made here are disposed; e.Graphics belongs to the paint event.
        OnBrush.Dispose()
        OffBrush.Dispose()
        DefaultBrush.Dispose()
        TextBrush.Dispose()
        pn.Dispose()
        Fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Maps a left click to a grid cell using the same row and column sizes as the paint handler,
    ''' where row 0 is the phase header and column 0 the device names.
    ''' </summary>
    Private Sub pnlSeqDiag_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlSeqDiag.MouseUp
        Dim iCol, iRow As Integer
        Dim lClickX As Single = e.X
        Dim lClickY As Single = e.Y
        Dim RowHt As Integer
        Dim ColWd As Integer

        RowHt = (pnlSeqDiag.Height - 2) \ 12
        ColWd = (pnlSeqDiag.Width - 2) \ 8

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            iRow = CInt(lClickY) \ RowHt
            iCol = CInt(lClickX) \ ColWd

            If iCol = 0 And iRow > 0 Then
            ElseIf iRow = 0 And iCol > 0 Then
            ElseIf iRow > 0 And iCol > 0 Then

            End If
        End If
    End Sub
    ''' <summary>
    ''' Scrolling left stops at the first phase. Scrolling right has no limit here; the paint
    ''' handler blanks any column whose phase is Nothing.
    ''' </summary>
    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        If DispPhaseOffSet > 0 Then
            DispPhaseOffSet -= 1
        End If
        pnlSeqDiag.Refresh()
    End Sub

    Private Sub cmdRt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRt.Click
        DispPhaseOffSet += 1
        pnlSeqDiag.Refresh()
    End Sub

    Private Sub cmdDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDn.Click
        ' Pages by 8 of the 11 visible rows, so 3 rows stay in view across a page; 24 is the
        ' highest offset.
        DispOutDevOffset += 8
        If DispOutDevOffset > 24 Then
            DispOutDevOffset = 24
        End If
        pnlSeqDiag.Refresh()
    End Sub

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        DispOutDevOffset -= 8
        If DispOutDevOffset < 0 Then
            DispOutDevOffset = 0
        End If
        pnlSeqDiag.Refresh()
    End Sub

    ''' <summary>
    ''' Loads the boxes from the sequencer's phases. Each assignment raises that box's TextChanged,
    ''' so loading also runs the Save routines and rewrites the file. Heat B is read before Steril
    ''' because the Steril block displays msSterTemp.
    ''' </summary>
    Private Sub UpdateSettings()
        Dim Phase As clsPhase

        ' The two overlay buttons exist only when the unit's FermOverlay setting is 1.
        If UnitIni(0).FermOverlay = 1 Then
            btnSpg.Visible = True
            btnOvl.Visible = True
        Else
            btnSpg.Visible = False
            btnOvl.Visible = False
        End If

        If Not SeqCtrlr Is Nothing Then
            Phase = SeqCtrlr.GetPhaseByName("Drain")
            If Not Phase Is Nothing Then
                ' PhaseTime is in seconds and the box is in minutes. For example, 90 s shows as
                ' "1.5"; TextChanged then rounds it to 2 with CInt and saves 120 s.
                txtDrainTime.Text = Phase.PhaseTime / 60
            End If
            Phase = SeqCtrlr.GetPhaseByName("Heat A")
            If Not Phase Is Nothing Then
                ' The "Heat A" phase feeds the Heat B box.
                msHeatBTemp = Phase.TrigValue
                txtHeatB.Text = Format$(Phase.TrigValue, "##0.0")

            End If
            Phase = SeqCtrlr.GetPhaseByName("Heat B")
            If Not Phase Is Nothing Then
                ' Cached only; it is shown through txtSterTemp inside the Steril block below, so
                ' it stays off screen when there is no Steril phase.
                msSterTemp = Phase.TrigValue
            End If

            Phase = SeqCtrlr.GetPhaseByName("Steril")
            If Not Phase Is Nothing Then
                txtSterTime.Text = Phase.PhaseTime / 60
                ' The Steril phase's trigger is shown as the reset temperature.
                txtReset.Text = Format$(Phase.TrigValue, "##0.0")
                txtSterTemp.Text = Format$(msSterTemp, "##0.0")
            End If
            Phase = SeqCtrlr.GetPhaseByName("Cool A")
            If Not Phase Is Nothing Then
                msCoolBTemp = Phase.TrigValue
                txtCoolB.Text = Format$(Phase.TrigValue, "##0.0")
            End If
            ' Loop 1 of this unit supplies the growth setpoint that the temperature limits and the
            ' Start checks compare against.
            txtGrowthSP.Text = Format$(goLoops(miUnit, 1).SetPoint, "##0.0")
        End If
    End Sub

    ''' <summary>
    ''' A numeric entry is normalized to whole minutes. Writing the box back raises TextChanged
    ''' again when the text changes, for example "1.5" becomes "2". Non-numeric text becomes "0",
    ''' which then saves a zero drain time.
    ''' </summary>
    Private Sub txtDrainTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDrainTime.TextChanged
        If IsNumeric(txtDrainTime.Text) Then
            txtDrainTime.Text = CInt(txtDrainTime.Text)
            SaveDrainTime(txtDrainTime.Text)
        Else
            txtDrainTime.Text = "0"
        End If

    End Sub

    Private Sub txtDrainTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDrainTime.LostFocus
    End Sub

    ''' <summary>
    ''' Converts minutes to seconds, for example 30 becomes 1800, and stores them on the Drain
    ''' phase. The file is rewritten even when that phase is missing.
    ''' </summary>
    Private Sub SaveDrainTime(ByVal Time As String)
        Dim Phase As clsPhase
        Dim iTime As Integer

        iTime = CInt(Time) * 60
        If Not SeqCtrlr Is Nothing Then
            Phase = SeqCtrlr.GetPhaseByName("Drain")
            If Not Phase Is Nothing Then
                Phase.PhaseTime = iTime
            End If
        End If

        If Not SeqCtrlr Is Nothing Then
            SeqCtrlr.WriteSeqConfig(SeqFile)
        End If

    End Sub

    ''' <summary>
    ''' The cache changes only when the "Heat A" phase exists, so msHeatBTemp always matches a
    ''' stored trigger.
    ''' </summary>
    Private Sub SaveHeatBTemp(ByVal Temp As String)
        Dim Phase As clsPhase
        Dim HeatBTemp As Single

        HeatBTemp = CSng(Temp)
        If Not SeqCtrlr Is Nothing Then
            Phase = SeqCtrlr.GetPhaseByName("Heat A")
            If Not Phase Is Nothing Then
                msHeatBTemp = HeatBTemp
                Phase.TrigValue = HeatBTemp
            End If
        End If

        If Not SeqCtrlr Is Nothing Then
            SeqCtrlr.WriteSeqConfig(SeqFile)
        End If

    End Sub

    ''' <summary>
    ''' Applies the sterilize temperature in three places: the "Heat B" phase trigger, the control
    ''' setpoint of each output in CTRL mode during Steril, and the cache. It also refreshes the
    ''' Steril trigger from the reset box, using 0 if that box is not numeric.
    ''' </summary>
    Private Sub SaveSterTemp(ByVal Temp As String)
        Dim Phase As clsPhase
        Dim SterilTemp As Single
        Dim I As Integer
        Dim Output As clsOutputCtrl

        ' CSng raises on non-numeric text. Any exception here is reported, and nothing is changed
        ' or saved after the failing step.
        Try
            SterilTemp = CSng(Temp)
            If Not SeqCtrlr Is Nothing Then
                Phase = SeqCtrlr.GetPhaseByName("Heat B")
                If Not Phase Is Nothing Then
                    Phase.TrigValue = SterilTemp
                End If
                Phase = SeqCtrlr.GetPhaseByName("Steril")
                If Not Phase Is Nothing Then
                    If IsNumeric(txtReset.Text) Then
                        Phase.TrigValue = CSng(txtReset.Text)
                    Else
                        Phase.TrigValue = 0
                    End If
                    ' OutMode and Output share the same 1-based output index, so output I's mode
                    ' in Steril decides whether Output(I) gets the setpoint.
                    For I = 1 To SeqCtrlr.GetNumOutputs
                        If UCase$(Phase.OutMode(I)) = "CTRL" Then
                            Output = SeqCtrlr.Output(I)
                            If Not Output Is Nothing Then
                                Output.CtrlSP = SterilTemp
                            End If
                        End If
                    Next
                    ' Cached only when the Steril phase exists, so the setpoint and the cache
                    ' change together.
                    msSterTemp = SterilTemp
                End If
            End If

            If Not SeqCtrlr Is Nothing Then
                SeqCtrlr.WriteSeqConfig(SeqFile)
            End If
        Catch ex As Exception
            ' The message and stack trace are both shown to the user and logged when an event
            ' logger exists.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Sterilize-SaveSterTemp")
            If Not EvLogger Is Nothing Then _
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Minutes to seconds for the Steril phase; for example 121 becomes 7260.
    ''' </summary>
    Private Sub SaveSterTime(ByVal Time As String)
        Dim Phase As clsPhase
        Dim iTime As Integer

        iTime = CInt(Time) * 60
        If Not SeqCtrlr Is Nothing Then
            Phase = SeqCtrlr.GetPhaseByName("Steril")
            If Not Phase Is Nothing Then
                Phase.PhaseTime = iTime
            End If
        End If

        If Not SeqCtrlr Is Nothing Then
            SeqCtrlr.WriteSeqConfig(SeqFile)
        End If

    End Sub

    ''' <summary>
    ''' Stores the Cool B box on the "Cool A" phase trigger, updating the cache only when that phase
    ''' exists.
    ''' </summary>
    Private Sub SaveCoolBTemp(ByVal Temp As String)
        Dim Phase As clsPhase
        Dim CoolBTemp As Single
        Dim OutDev As clsOutputCtrl

        CoolBTemp = CSng(Temp)
        If Not SeqCtrlr Is Nothing Then
            Phase = SeqCtrlr.GetPhaseByName("Cool A")
            If Not Phase Is Nothing Then
                msCoolBTemp = CoolBTemp
                Phase.TrigValue = CoolBTemp
            End If
        End If

        If Not SeqCtrlr Is Nothing Then
            SeqCtrlr.WriteSeqConfig(SeqFile)
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric text is ignored and saves nothing; no reformatting happens here, unlike the time
    ''' boxes.
    ''' </summary>
    Private Sub txtHeatB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeatB.TextChanged
        If IsNumeric(txtHeatB.Text) Then
            SaveHeatBTemp(txtHeatB.Text)
        End If
    End Sub

    Private Sub txtHeatB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeatB.LostFocus
    End Sub

    Private Sub txtSterTemp_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSterTemp.LostFocus
    End Sub

    Private Sub txtSterTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSterTime.LostFocus
    End Sub

    Private Sub txtCoolB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCoolB.LostFocus
    End Sub

    Private Sub txtCoolB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCoolB.TextChanged
        If IsNumeric(txtCoolB.Text) Then
            SaveCoolBTemp(txtCoolB.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same normalize-and-save path as the drain time. Non-numeric text falls back to "121", which
    ''' is numeric and so saves 121 minutes.
    ''' </summary>
    Private Sub txtSterTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSterTime.TextChanged
        If IsNumeric(txtSterTime.Text) Then
            txtSterTime.Text = CInt(txtSterTime.Text)
            SaveSterTime(txtSterTime.Text)
        Else
            txtSterTime.Text = "121"
        End If
    End Sub

    Private Sub txtSterTemp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSterTemp.TextChanged
        If IsNumeric(txtSterTemp.Text) Then
            SaveSterTemp(txtSterTemp.Text)
        End If
    End Sub

    Private Sub frmSterilize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PositionScreen(Me)
    End Sub

    ''' <summary>
    ''' Drain time entry, limited to 0 to 240 minutes. Item -1 and loop (0, -1) set the dialog up
    ''' for this form's own field rather than a loop setpoint.
    ''' </summary>
    Private Sub txtDrainTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDrainTime.Click
        Dim fNum As frmInNumber

        fNum = New frmInNumber
        fNum.Visible = False

        fNum.SetMasterCtl(txtDrainTime)
        fNum.SetChangeItem(-1)
        fNum.IsPump(False)
        fNum.SetUnitLoop(0, -1)
        fNum.SetExistingValue(RM.Rs("DTIME"), txtDrainTime.Text)
        fNum.SetLimits(0, 240)
        fNum.ShowDialog()
        fNum.Dispose()

    End Sub

    Private Sub txtHeatB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeatB.Click
        Dim fNum As frmInNumber

        fNum = New frmInNumber
        fNum.Visible = False

        fNum.SetMasterCtl(txtHeatB)
        fNum.SetChangeItem(-1)
        fNum.IsPump(False)
        fNum.SetUnitLoop(0, -1)
        fNum.SetExistingValue(RM.Rs("HEATB"), txtHeatB.Text)
        ' Heat B must lie strictly between the growth setpoint and the sterilize temperature,
        ' which is the same order cmdStart checks. Example: growth 37.0 and sterilize 121.0 allow
        ' 37.1 to 120.9.
        fNum.SetLimits(goLoops(miUnit, 1).SetPoint + 0.1, msSterTemp - 0.1)
        fNum.ShowDialog()
        fNum.Dispose()

        ' Reformatting to one decimal raises TextChanged, which saves the value again in its
        ' formatted form.
        txtHeatB.Text = Format$(CSng(txtHeatB.Text), "##0.0")

    End Sub

    Private Sub txtSterTemp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSterTemp.Click
        Dim fNum As frmInNumber
        Dim MinVal As Single

        fNum = New frmInNumber
        ' The lower limit is 0.1 above the larger of Heat B and Cool B. Example: Heat B 80 and
        ' Cool B 45 allow 80.1 to 130.
        If msHeatBTemp >= msCoolBTemp Then
            MinVal = msHeatBTemp
        Else
            MinVal = msCoolBTemp
        End If
        fNum.Visible = False
        fNum.SetMasterCtl(txtSterTemp)
        fNum.SetChangeItem(-1)
        fNum.IsPump(False)
        fNum.SetUnitLoop(0, -1)
        fNum.SetExistingValue(RM.Rs("STEMP"), txtSterTemp.Text)
        fNum.SetLimits(MinVal + 0.1, 130)
        fNum.ShowDialog()
        fNum.Dispose()

        txtSterTemp.Text = Format$(CSng(txtSterTemp.Text), "##0.0")

    End Sub

    Private Sub txtSterTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSterTime.Click
        Dim fNum As frmInNumber

        fNum = New frmInNumber
        fNum.Visible = False

        fNum.SetMasterCtl(txtSterTime)
        fNum.SetChangeItem(-1)
        fNum.IsPump(False)
        fNum.SetUnitLoop(0, -1)
        fNum.SetExistingValue(RM.Rs("STIME"), txtSterTime.Text)
        ' Same 0 to 600 range that cmdStart accepts for the sterilize time.
        fNum.SetLimits(0, 600)
        fNum.ShowDialog()
        fNum.Dispose()

    End Sub

    Private Sub txtCoolB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCoolB.Click
        Dim fNum As frmInNumber

        fNum = New frmInNumber
        fNum.Visible = False

        fNum.SetMasterCtl(txtCoolB)
        fNum.SetChangeItem(-1)
        fNum.IsPump(False)
        fNum.SetUnitLoop(0, -1)
        fNum.SetExistingValue(RM.Rs("COOLB"), txtCoolB.Text)
        ' The lower limit is one whole degree above growth, matching the warning in cmdStart,
        ' rather than the 0.1 used for Heat B.
        fNum.SetLimits(goLoops(miUnit, 1).SetPoint + 1, msSterTemp - 0.1)
        fNum.ShowDialog()
        fNum.Dispose()

        txtCoolB.Text = Format$(CSng(txtCoolB.Text), "##0.0")
    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Black bars in the outer thirds, the same shape the grid draws for DEF cells.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim pColor As Brush
        Dim Temp1 As Integer
        Dim G As Graphics
        Dim LWd, LHt As Integer

        LHt = sender.Height
        LWd = sender.Width

        G = e.Graphics
        pColor = New SolidBrush(Color.Black)
        G.FillRectangle(pColor, 1, 1, LWd \ 3 - 1, LHt - 4)
        G.FillRectangle(pColor, LWd * 2 \ 3 - 1, 1, LWd \ 3 - 1, LHt - 4)

        pColor.Dispose()
    End Sub

    ''' <summary>
    ''' Set for the length of a tick so that a nested tick returns at once instead of updating the
    ''' labels twice.
    ''' </summary>
    Dim TimerFlag As Boolean = False
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim I As Integer
        Dim OutDev As clsOutputCtrl
        Dim Phase As clsPhase
        Dim iElapsed As Long
        Dim iHold As Integer
        Dim iThrs As Integer

        If TimerFlag Then Exit Sub
        TimerFlag = True
        If Not SeqCtrlr Is Nothing Then
            ' The paging buttons show only when output 9 exists.
            If SeqCtrlr.Output(9) Is Nothing Then
                cmdUp.Visible = False
                cmdDn.Visible = False
            Else
                cmdUp.Visible = True
                cmdDn.Visible = True
            End If

            ' Colours the overlay buttons from the Growth phase's mode for the first output named
            ' "FY-23A". ON shows btnSpg green and btnOvl red, and any other mode shows the
            ' reverse.
            If UnitIni(0).FermOverlay = 1 Then
                For I = 1 To SeqCtrlr.GetNumOutputs
                    OutDev = SeqCtrlr.Output(I)
                    If Not OutDev Is Nothing Then
                        If OutDev.Name = "FY-23A" Then
                            Phase = SeqCtrlr.GetPhaseByName("Growth")
                            If Not Phase Is Nothing Then
                                If UCase$(Phase.OutMode(I)) = "ON" Then
                                    btnSpg.BackColor = Color.LimeGreen
                                    btnOvl.BackColor = Color.Red
                                Else
                                    btnSpg.BackColor = Color.Red
                                    btnOvl.BackColor = Color.LimeGreen
                                End If
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If
            ' Phase 1 is handled as the idle state: Start is highlighted and the last cycle's
            ' total time is shown.
            iHold = SeqCtrlr.CurrentPhase
            If iHold = 1 Then
                cmdAbort.BackColor = Color.Gainsboro
                cmdStart.BackColor = Color.MediumBlue
                ' Seconds to minutes and seconds; for example 3725 shows as "62:05".
                lblETime.Text = CStr(objController(miUnit).LastSterCycleSeconds \ 60) & ":" & Format$(objController(miUnit).LastSterCycleSeconds Mod 60, "00")
            Else
                cmdAbort.BackColor = Color.MediumBlue
                cmdStart.BackColor = Color.Gainsboro
                ' CDate(Nothing) is the default date, so this skips units that have never been
                ' started. The elapsed time is stored so it is still shown once the sequence is
                ' back at phase 1.
                If objController(miUnit).SterilizeStartTime <> CDate(Nothing) Then
                    iElapsed = DateDiff(DateInterval.Second, objController(miUnit).SterilizeStartTime, Now())
                    lblETime.Text = CStr(iElapsed \ 60) & ":" & Format$(iElapsed Mod 60, "00")
                    objController(miUnit).LastSterCycleSeconds = iElapsed
                End If
            End If

            ' TIME-triggered phases show time remaining, for example 1800 - 125 = 1675 shows as
            ' "27:55", with the field blanked once that goes negative. Other phases show time
            ' spent in the phase, and phase 1 shows nothing.
            If UCase$(SeqCtrlr.Phase(iHold).TrigMode) = "TIME" Then
                iThrs = SeqCtrlr.Phase(iHold).PhaseTime
                iThrs = iThrs - SeqCtrlr.CurrentPhaseTimer
                If iThrs >= 0 Then
                    lblPhTime.Text = Format$(iThrs \ 60, "#00") & ":" & Format$(iThrs Mod 60, "00")
                Else
                    lblPhTime.Text = ""
                End If
            Else
                If iHold = 1 Then
                    lblPhTime.Text = ""
                Else
                    iThrs = SeqCtrlr.CurrentPhaseTimer

                    lblPhTime.Text = Format$(iThrs \ 60, "#00") & ":" & Format$(iThrs Mod 60, "00")
                End If
            End If

            ' Current value of loop 1, the same loop whose setpoint is the growth setpoint.
            lblVTemp.Text = Format$(goLoops(miUnit, 1).CurrValue, "##0.0")
        Else
            lblPhTime.Text = ""
            lblVTemp.Text = ""
        End If

        TimerFlag = False
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        Dim pColor As Brush
        Dim Temp1 As Integer
        Dim G As Graphics
        Dim LWd, LHt As Integer

        LHt = sender.Height
        LWd = sender.Width

        G = e.Graphics
        pColor = New SolidBrush(Color.Red)
        G.FillRectangle(pColor, 1, 1, LWd - 4, LHt - 4)
        pColor.Dispose()
    End Sub

    Private Sub Panel4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint
        Dim pColor As Brush
        Dim Temp1 As Integer
        Dim G As Graphics
        Dim LWd, LHt As Integer

        LHt = sender.Height
        LWd = sender.Width

        G = e.Graphics

        pColor = New SolidBrush(Color.Red)
        G.FillRectangle(pColor, LWd \ 3, 1, LWd \ 3 - 1, LHt - 4)

        pColor.Dispose()
    End Sub

    Private Sub Panel5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint
        Dim pColor As Brush
        Dim Temp1 As Integer
        Dim G As Graphics
        Dim LWd, LHt As Integer

        LHt = sender.Height
        LWd = sender.Width

        G = e.Graphics
        pColor = New SolidBrush(Color.Red)
        G.FillRectangle(pColor, 1, 1, LWd \ 3 - 1, LHt - 4)
        G.FillRectangle(pColor, LWd * 2 \ 3 - 1, 1, LWd \ 3 - 1, LHt - 4)

        pColor.Dispose()
    End Sub

    ''' <summary>
    ''' Nothing starts unless both times are 0 to 600 and the temperatures keep Growth &lt; Heat B
    ''' &lt; Sterilize and Cool B &lt; Sterilize. Cool B within one degree of growth only asks for
    ''' confirmation. The current phase must also have trigger mode START.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim Result As Long

        If Not SeqCtrlr Is Nothing Then
            If Not IsNumeric(txtSterTime.Text) Then
                MsgBox("Invalid Sterilize Time was entered.", , "Sterilize Parameter Error")
                Exit Sub
            ElseIf CInt(txtSterTime.Text) < 0 Or CInt(txtSterTime.Text) > 600 Then
                MsgBox("Invalid Sterilize Time was entered.", , "Sterilize Parameter Error")
                Exit Sub
            End If
            If Not IsNumeric(txtDrainTime.Text) Then
                MsgBox("Invalid Drain Time was entered.", , "Sterilize Parameter Error")
                Exit Sub
            ElseIf CInt(txtDrainTime.Text) < 0 Or CInt(txtDrainTime.Text) > 600 Then
                MsgBox("Invalid Drain Time was entered.", , "Sterilize Parameter Error")
                Exit Sub
            End If

            If msHeatBTemp <= goLoops(miUnit, 1).SetPoint Then
                MsgBox("Heat B Temperature must be greater than the Growth temperature setpoint.", , "Sterilize Parameter Error")

                Exit Sub
            ElseIf msSterTemp <= msHeatBTemp Then
                MsgBox("Sterilize Temperature must be greater than the Heat B Temperature.", , "Sterilize Parameter Error")
                Exit Sub
            ElseIf msCoolBTemp >= msSterTemp Then
                MsgBox("Cool B Temperature must be less than the Sterilize Temperature.", , "Sterilize Parameter Error")
                Exit Sub
            ElseIf msCoolBTemp < goLoops(miUnit, 1).SetPoint + 1 Then
                ' 260 is YesNo plus DefaultButton2, so No is the default answer.
                Result = MsgBox("The Cool B Temperature should be at least one Degree above the Growth temperature setpoint.  Are you sure you want to continue?", 260, "Sterilize Parameter Error")
                If Result = MsgBoxResult.No Then Exit Sub
            End If

            Dim i As Integer

            i = SeqCtrlr.CurrentPhase
            If UCase$(SeqCtrlr.Phase(i).TrigMode) = "START" Then
                SeqCtrlr.Start()
                ' Recorded for Timer1's elapsed-time display, which reads it while the sequence is
                ' past phase 1.
                objController(miUnit).SterilizeStartTime = Now()
            Else
                MsgBox("Sterilize cannot be started from the current phase.")
                Exit Sub
            End If
        End If
    End Sub

    Private Sub cmdAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbort.Click
        If Not SeqCtrlr Is Nothing Then
            SeqCtrlr.Abort()

        End If
    End Sub

    Private Sub frmSterilize_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    ''' <summary>
    ''' The box is reloaded from the loop's SetPoint after the dialog closes, so it shows what the
    ''' loop holds rather than what was typed.
    ''' </summary>
    Private Sub txtGrowthSP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrowthSP.Click
        Dim fNum As frmInNumber
        Dim Low, High As Double

        Try
            Low = goLoops(miUnit, 1).SPLowLimit
            High = goLoops(miUnit, 1).SPHighLimit

            fNum = New frmInNumber
            fNum.Visible = False

            fNum.SetMasterCtl(txtGrowthSP)
            fNum.SetUnitLoop(miUnit, 1)
            fNum.IsPump(False)
            ' Item 0 and loop (miUnit, 1) pass the growth setpoint to the dialog; the limits are that
            ' loop's own setpoint limits.
            fNum.SetExistingValue(RM.Rs("SP") & " Deg C", txtGrowthSP.Text)
            fNum.SetChangeItem(0)
            fNum.SetLimits(Low, High)
            fNum.ShowDialog()
            fNum.Dispose()
            txtGrowthSP.Text = Format$(goLoops(miUnit, 1).SetPoint, "##0.0")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Sterilize-txtGrowthSP_Click")
            If Not EvLogger Is Nothing Then _
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped when the form is hidden and restarted only by Activated.
    ''' </summary>
    Private Sub frmSterilize_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then
            Timer1.Stop()
            Timer1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Runs on every activation, so returning to the form rebinds the sequencer, resets both scroll
    ''' offsets and reloads the boxes, which also rewrites the file through the Save routines. Unit
    ''' type 1 uses one sequence file name and every other type uses the other.
    ''' </summary>
    Private Sub frmSterilize_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If UnitIni(0).UnitType = 1 Then
            SeqFile = "D:\Active\415STERCFG" & CStr(miUnit) & ".XML"
        Else
            SeqFile = "D:\Active\510STERCFG" & CStr(miUnit) & ".XML"
        End If

        SeqCtrlr = gobjSeq(miUnit)
        DispOutDevOffset = 0
        DispPhaseOffSet = 0
        UpdateSettings()
        Timer1.Enabled = True
        Timer1.Start()

    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click

    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click

    End Sub

    ''' <summary>
    ''' Puts the Growth phase on overlay: the first output named "FY-23A" is set to OFF and the
    ''' first named "FY-23B" to ON at 100 percent. The grid is then redrawn and the file saved. Each
    ''' search stops at its first match, and a missing device or phase leaves that half unchanged.
    ''' </summary>
    Private Sub btnOvl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOvl.Click
        Dim I As Integer
        Dim OutDev As clsOutputCtrl
        Dim Phase As clsPhase

        If UnitIni(0).FermOverlay = 1 AndAlso Not SeqCtrlr Is Nothing Then
            For I = 1 To SeqCtrlr.GetNumOutputs
                OutDev = SeqCtrlr.Output(I)
                If Not OutDev Is Nothing Then
                    If OutDev.Name = "FY-23A" Then
                        Phase = SeqCtrlr.GetPhaseByName("Growth")
                        If Not Phase Is Nothing Then
                            Phase.OutMode(I) = "OFF"
                            btnSpg.BackColor = Color.Red
                        End If
                        Exit For
                    End If
                End If
            Next
            For I = 1 To SeqCtrlr.GetNumOutputs
                OutDev = SeqCtrlr.Output(I)
                If Not OutDev Is Nothing Then
                    If OutDev.Name = "FY-23B" Then
                        Phase = SeqCtrlr.GetPhaseByName("Growth")
                        If Not Phase Is Nothing Then
                            Phase.OutMode(I) = "ON"
                            Phase.OutPct(I) = 100
                            btnOvl.BackColor = Color.LimeGreen
                        End If
                        Exit For
                    End If
                End If
            Next
            pnlSeqDiag.Refresh()
            If Not SeqCtrlr Is Nothing Then
                SeqCtrlr.WriteSeqConfig(SeqFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reverse of btnOvl_Click: FY-23A is set to ON at 100 percent and FY-23B to OFF in the Growth
    ''' phase, then the grid is redrawn and the file saved.
    ''' </summary>
    Private Sub btnSpg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpg.Click
        Dim I As Integer
        Dim OutDev As clsOutputCtrl
        Dim Phase As clsPhase

        If UnitIni(0).FermOverlay = 1 AndAlso Not SeqCtrlr Is Nothing Then
            For I = 1 To SeqCtrlr.GetNumOutputs
                OutDev = SeqCtrlr.Output(I)
                If Not OutDev Is Nothing Then
                    If OutDev.Name = "FY-23A" Then
                        Phase = SeqCtrlr.GetPhaseByName("Growth")
                        If Not Phase Is Nothing Then
                            Phase.OutMode(I) = "ON"
                            Phase.OutPct(I) = 100
                            btnSpg.BackColor = Color.LimeGreen
                        End If
                        Exit For
                    End If
                End If
            Next
            For I = 1 To SeqCtrlr.GetNumOutputs
                OutDev = SeqCtrlr.Output(I)
                If Not OutDev Is Nothing Then
                    If OutDev.Name = "FY-23B" Then
                        Phase = SeqCtrlr.GetPhaseByName("Growth")
                        If Not Phase Is Nothing Then
                            Phase.OutMode(I) = "OFF"
                            btnOvl.BackColor = Color.Red
                        End If
                        Exit For
                    End If
                End If
            Next
            pnlSeqDiag.Refresh()
            If Not SeqCtrlr Is Nothing Then
                SeqCtrlr.WriteSeqConfig(SeqFile)
            End If
        End If
    End Sub

    Private Sub txtGrowthSP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrowthSP.TextChanged
    End Sub

    ''' <summary>
    ''' The reset temperature can be set from 0 up to the current sterilize temperature.
    ''' </summary>
    Private Sub txtReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReset.Click
        Dim fNum As frmInNumber

        fNum = New frmInNumber
        fNum.Visible = False
        fNum.SetMasterCtl(txtReset)
        fNum.SetChangeItem(-1)
        fNum.IsPump(False)
        fNum.SetUnitLoop(0, -1)
        fNum.SetExistingValue("Ster Phase Reset Temp", txtReset.Text)
        fNum.SetLimits(0, msSterTemp)
        fNum.ShowDialog()
        fNum.Dispose()

        txtReset.Text = Format$(CSng(txtReset.Text), "##0.0")
    End Sub

    ''' <summary>
    ''' The reset value is saved by re-running SaveSterTemp with the cached sterilize temperature.
    ''' That call reads txtReset into the Steril trigger and reapplies the unchanged setpoints.
    ''' </summary>
    Private Sub txtReset_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReset.TextChanged
        SaveSterTemp(msSterTemp)
    End Sub
End Class
