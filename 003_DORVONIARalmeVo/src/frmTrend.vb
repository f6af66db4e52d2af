Option Strict Off
Option Explicit On

Imports B310CTRL
''' <summary>
''' Form that draws up to eight trend traces for one controller unit, taken from the data logger in
''' moLogger. The fields below are shared state between the paint path (frmTrend_Paint,
''' picGraph_Paint, DrawTrend, DrawTrace) and the one-second Timer1 path (Timer1_Tick, UpdateTrend,
''' AppendTrace). All time values are held as seconds ago, counted back from the present.
''' </summary>
Partial Public Class frmTrend

    Public Sub New()
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Starting at zero means the first tick that sees any logged data counts it as a new data
        ' set and shifts the time references by 5 seconds.
        miLogSeconds = 0
        ' Cleared so that the reentrancy guard in Timer1_Tick does not skip the first tick.
        TimerFlag = False
        'Add any initialization after the InitializeComponent() call

    End Sub

    'local variable(s) to hold property value(s)
    Private miUnitNumber As Integer
    ''' <summary>
    ''' Source of trend settings, live values and logged data. It must be assigned through Logger
    ''' before the form is activated, because Activated, both Paint handlers and the timer use it
    ''' without a Nothing check; only cmdReset_Click checks it.
    ''' </summary>
    Private moLogger As clsDataLogger
    Private TimerFlag As Boolean 'true if timer event running
    Private mbCursorMode As Boolean = False 'flag indicating cursor mode
    Private mbSearchMode As Boolean = False 'flag indicating search mode'
    ''' <summary>
    ''' Offset of the read cursor in seconds, measured from the left edge of the plot. The value
    ''' under the cursor is read at miStartSecs (or miZoomLow in zoom mode) minus this offset, in
    ''' seconds ago.
    ''' </summary>
    Private miCursorPos As Long = 0 'Cursor pos in min ago
    ''' <summary>
    ''' Pixel x of the read cursor, always rebuilt from miCursorPos as offset * width \ span.
    ''' picGraph_Paint and SetReadCursor draw the line there.
    ''' </summary>
    Private miOldCurPos As Integer 'old cursor pox in x pixel
    ''' <summary>
    ''' Set whenever the cursor moves. The next timer tick reads the values under the cursor once
    ''' and clears it again.
    ''' </summary>
    Private mbNewCurPos As Boolean = False 'new cursor pos flag
    ''' <summary>
    ''' When True, the next DrawTrend outside zoom mode recomputes miStartSecs from the logged data
    ''' and resets miUpdateSecs. Almost every handler sets it before a refresh.
    ''' </summary>
    Private mbRefGraph As Boolean = True 'refresh graph background flag
    ''' <summary>
    ''' Seconds ago shown at the left edge in normal mode. The timer adds 5 for every new logger
    ''' data set, so the edge stays on the same logged instant while time passes.
    ''' </summary>
    Private miStartSecs As Long 's ecs ago at start of trend
    ''' <summary>
    ''' Seconds from the left edge to the point the live trace has reached. It starts equal to
    ''' miStartSecs, grows by one per tick, and AppendTrace turns it into an x pixel.
    ''' </summary>
    Private miUpdateSecs As Long 'secs since last trend update
    ''' <summary>
    ''' Seconds covered by one pixel column, plus one. The timer appends a live point every this
    ''' many ticks.
    ''' </summary>
    Private miSecsPerPixel As Long  'secs update per pixel
    Private miTrendSecs As Integer = 0 'counts updates for trend
    Private miLogSeconds As Long 'seconds when trend last updated
    ''' <summary>
    ''' LastX and LastY are shared by DrawTrace and AppendTrace. DrawTrace leaves each position's
    ''' last plotted point here so that AppendTrace can continue the line. -1 means there is no
    ''' previous point, so the next valid point starts a new segment.
    ''' </summary>
    Private LastX(7) As Integer 'last x plot point for each loop
    Private LastY(7) As Integer 'last y plot point for each loop
    ''' <summary>
    ''' miZoomLow and miZoomHigh hold the seconds ago at the left and right edges of the zoom
    ''' window. The right edge can be negative, which means it lies in the future.
    ''' </summary>
    Private miZoomLow As Long 'low time on zoom in mins ago
    Private miZoomHigh As Long 'high time on zoom in mins ago
    Private miZoomSpan As Long 'span of zoom time
    Private miZoomTicks As Long 'elapsed time since last zoom
    Private mbZoomToggle As Boolean = False 'toggle for corner selection
    Private msVZoomLow As Single 'low vertical position on zoom window
    Private msVZoomHigh As Single 'high vertical position on zoom window
    ''' <summary>
    ''' Indexed by unit (0 to 3) and loop position (0 to 7). The arrays are copied from the trend
    ''' settings when zoom mode is entered and are narrowed by every completed zoom box.
    ''' </summary>
    Private msZoomMax(3, 7) As Single 'max for each loop under current zoom window
    Private msZoomMin(3, 7) As Single 'min for each loop under current zoom window
    Private miTickCount As Integer = 0
    '
    Public Property UnitNumber() As Integer
        Get
            UnitNumber = miUnitNumber
        End Get
        Set(ByVal Value As Integer)
            miUnitNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' The logger has to be set here before the form is shown; see moLogger.
    ''' </summary>
    Public Property Logger() As clsDataLogger
        Get
            Logger = moLogger
        End Get
        Set(ByVal Value As clsDataLogger)
            moLogger = Value
        End Set
    End Property

    Private Sub Label9_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles lblHours.Click

    End Sub

    ''' <summary>
    ''' Ticks are drawn from X to X+5 and the axis line at X+5, so axis n stands at x 47 + 50*n.
    ''' With N axes the last one therefore falls at 47 + 50*(N-1), one pixel left of the
    ''' picGraph.Left that frmTrend_Paint sets. The axis is drawn on the form's surface, so it uses
    ''' picGraph's position on the form. A position outside 0 to 7 draws nothing.
    ''' </summary>
    Private Sub DrawVerticalAxis(ByVal AxisPos As Integer, ByVal LoopPos As Integer, ByVal G As Graphics)
        'Draws a vertical axis with 6 tick marks
        'Parameters
        '   AxisPos - position of axis from 0 to 7
        '   LoopPos - position of loop on this axis
        Dim D As Pen 'pen to draw axis
        Dim I As Integer
        Dim X As Integer 'x position of this axis
        Dim Y As Integer 'y position of tick mark
        'validate
        If AxisPos < 0 Or AxisPos > 7 Then Exit Sub 'invalid axispos
        If LoopPos < 0 Or LoopPos > 7 Then Exit Sub 'invalid looppos
        D = New Pen(moLogger.TrendSettings.DisplayColor(miUnitNumber, LoopPos))
        X = 42 + AxisPos * 50
        'Draw ticks first
        For I = 0 To 5
            ' With Height 286, (286-4)\5 = 56, so the ticks fall at Top+2, +58, +114, +170, +226
            ' and +282. The last tick meets the bottom of the axis line at Top+Height-4.
            Y = picGraph.Top + 2 + ((picGraph.Height - 4) \ 5) * I 'vertical axis 6 ticks
            G.DrawLine(D, X, Y, X + 5, Y)
        Next
        'draw vertical line
        G.DrawLine(D, X + 5, picGraph.Top + 2, X + 5, picGraph.Top + picGraph.Height - 4)
        D.Dispose()
    End Sub

    ''' <summary>
    ''' Writes six values from the top of the axis down to its low value in fifths, using the tick
    ''' spacing of DrawVerticalAxis. Above the axis it writes the loop name when the loop is active.
    ''' In zoom mode it uses msZoomMax and msZoomMin, so the labels match the scale DrawTrace uses.
    ''' </summary>
    Private Sub LabelVerticalAxis(ByVal AxisPos As Integer, ByVal LoopPos As Integer, ByVal G As Graphics)
        'draws labels for vertical axis
        '   AxisPos - position of axis from 0 to 3
        '   LoopPos - position of loop on this axis
        Dim B As SolidBrush 'brush to write text
        Dim D As Integer 'decimals to output
        Dim F As Font 'font to display text
        Dim I As Integer
        Dim LV As clsB310Loop 'loop to display text for
        Dim lpValue As Single
        Dim lpLow As Single
        Dim MValue As String 'value to be written on Axis
        Dim X As Integer 'x position of labels
        Dim Y As Integer
        Dim LoopNum As Integer 'loop number of loop for this axis
        'validate
        If AxisPos < 0 Or AxisPos > 7 Then Exit Sub 'invalid axis pos
        If LoopPos < 0 Or LoopPos > 7 Then Exit Sub 'invalid looppos
        B = New SolidBrush(moLogger.TrendSettings.DisplayColor(miUnitNumber, LoopPos))
        F = New Font("Arial", 8, FontStyle.Regular)
        LoopNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LoopPos)
        ' An unselected or inactive loop prints no name and falls back to one decimal place.
        If LoopNum >= 0 And LoopNum < 32 Then  'we got a loop so use it
            LV = moLogger(miUnitNumber, LoopNum)
            If LV.Active = True Then 'write loop name for active loop
                MValue = Strings.Left(LV.LpName, 6)
                X = 14 + AxisPos * 50
                Y = picGraph.Top - 12
                G.DrawString(MValue, F, B, X, Y)
                D = LV.DecimalPlaces
            Else 'Loop not active so set decimals
                D = 1
            End If
        Else 'invalid loop 
            D = 1
        End If
        X = 14 + AxisPos * 50
        For I = 0 To 5
            ' The labels use the tick spacing without its +2 offset, and every label below the
            ' first is raised 4 pixels.
            Y = picGraph.Top + ((picGraph.Height - 4) \ 5) * I
            If I > 0 Then Y = Y - 4 'adjust for text height
            If mbSearchMode = False Then
                lpValue = moLogger.TrendSettings(miUnitNumber, LoopPos) 'vertical axis 6 labels
                lpLow = moLogger.TrendSettings.DisplayLow(miUnitNumber, LoopPos)
            Else
                lpValue = msZoomMax(miUnitNumber, LoopPos)
                lpLow = msZoomMin(miUnitNumber, LoopPos)
            End If
            ' A DecimalPlaces value of 0 gives whole numbers, 2 gives two decimals, and any other
            ' value gives one decimal.
            If D = 0 Then
                MValue = Format(lpValue - (lpValue - lpLow) * I / 5, "###0")
            ElseIf D = 2 Then
                MValue = Format(lpValue - (lpValue - lpLow) * I / 5, "###0.00")
            Else 'give one decimal place
                MValue = Format(lpValue - (lpValue - lpLow) * I / 5, "###0.0")
            End If
            ' Longer text is cut from the right and keeps only its leading characters, so 1234.5
            ' becomes "1234." and 12345.6 becomes "12345".
            If Len(MValue) > 5 Then MValue = Strings.Left(MValue, 5) 'cut down to 5 chars
            G.DrawString(MValue, F, B, X, Y)
        Next
        B.Dispose()
        F.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for a destination through frmFile. It then writes a per-unit text file at a fixed path:
    ''' two title lines, a header of loop names, a row of sample intervals, and one row per pass
    ''' holding a time and value pair for each selected position. Finally it copies that file to the
    ''' chosen name. The export button stays disabled while this runs, and frmProgress shows up to
    ''' 8640 passes.
    ''' </summary>
    Private Sub ExportTrendData()
        'Does the actual export of trend data
        'Opens file for output, gets data and sends it to file
        'Closes the file at the end
        Dim D As Integer 'loop number of selected loop
        Dim DateVar As Date 'time variable for writing values to file
        Dim FirstLine As String 'value for line to export
        Dim LastUpdate As Long
        Dim More As Boolean 'more values in file flag
        Dim P As frmProgress 'progress form
        Dim S1 As String 'attribute string
        Dim SecsEachFile(7) As Long 'seconds for each file
        Dim Sec As Long 'seconds back to record
        Dim SecsPerLine(7) As Integer
        Dim SR As System.IO.StreamWriter 'export streamwriter
        Dim TD As String 'value of trend data at given time
        Dim TrendFile As String 'filename for trend data
        Dim L As Integer 'loop pos
        Dim T5 As String 'sample rate string
        Dim ExpName As String
        Dim tw As System.IO.StreamWriter
        Dim frmF As frmFile 'form for file selection
        ' The chosen file is created if missing and then deleted. A path that cannot be created or
        ' deleted therefore fails here, is reported in the Catch, and ends the export before the
        ' button is disabled.
        Try
            ExpName = ""
            SR = Nothing
            frmF = New frmFile()
            frmF.Visible = False
            frmF.DirectoryName = ""
            frmF.Mode = frmFile.MODE_SAVE_XL
            frmF.FillTextbox(txtExpFile)
            frmF.TempFile = ""
            frmF.ShowDialog()
            ExpName = frmF.TempFile
            frmF.Dispose()
            ' An empty TempFile ends the export with nothing written.
            If ExpName = "" Then Return
            'create file 
            If Not (System.IO.File.Exists(ExpName)) Then
                tw = System.IO.File.CreateText(ExpName)
                tw.Write("Export File")
                tw.Close()
            End If
            System.IO.File.Delete(ExpName) 'Delete the temp.file chosen by user.
            mbRefGraph = True
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:Trend - Export")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
            Exit Sub
        Finally
        End Try
        cmdExport.Text = "Busy"
        cmdExport.BackColor = clrcmdOffBack 'busy
        cmdExport.Enabled() = False
        'export file is set so open temp file and create stream writer
        TrendFile = "D:\Active\TrendData0" & miUnitNumber & ".txt"
        If System.IO.File.Exists(TrendFile) Then
            System.IO.File.Delete(TrendFile)
        End If
        SR = System.IO.File.CreateText(TrendFile)
        'Put some comment lines at tye top of the file
        DateVar = Now  'store current time
        SR.WriteLine(UnitIni(miUnitNumber).UnitName & " Trend Data Export")
        SR.WriteLine("Data Exported " & DateVar)
        'Cycle though and get loop numbers, sample rate
        'also set seconds for 4 Flags in array
        For L = 0 To 7
            If (moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, L) >= 0) Then
                D = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, L)
                If moLogger.TrendSettings.TrendParam(miUnitNumber, L) = 0 Then
                    S1 = S1 & "Time" & vbTab & moLogger(miUnitNumber, D).LpName & vbTab
                Else
                    S1 = S1 & "Time" & vbTab & moLogger(miUnitNumber, D).LpName & ".SP" & vbTab
                End If
                SecsPerLine(L) = moLogger.GetLogInterval(miUnitNumber, D)
                T5 = T5 & "Smpl Rate" & vbTab & CType(SecsPerLine(L), String) & vbTab
            End If
            SecsEachFile(L) = 0
        Next
        'write file header visuals
        SR.WriteLine(S1)
        SR.WriteLine(T5)
        'set up the progress indicator
        P = New frmProgress()
        P.Text = Rm.Rs("EXPD")
        P.lblStatus.Text = Rm.Rs("EXPL") + " 1"
        P.pbProgress.Minimum = 0
        P.pbProgress.Maximum = 8640
        P.pbProgress.Value = 0
        LastUpdate = 0
        P.Show()
        P.Refresh()

        ' Each pass writes one row. For each selected position, the inner While moves that
        ' position's index past empty samples. The sample read is (8640 - index) * interval
        ' seconds ago, so with a 10-second interval the first lookup is 86400 seconds back and the
        ' last, at index 8639, is 10 seconds back.
        For Sec = 0 To 8640 'go through the file minutes
            FirstLine = ""
            More = True
            For L = 0 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, L) >= 0 Then 'selected a loop
                    D = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, L)
                    TD = "No Data"
                    While TD = "No Data" And SecsEachFile(L) < 8640 'less than a days worth of data 
                        LastUpdate = (8640 - SecsEachFile(L)) * SecsPerLine(L) 'seconds ago last update
                        If (moLogger.TrendSettings.TrendParam(miUnitNumber, L) = 0) Then
                            TD = moLogger.GetLoggerData(miUnitNumber, D, LastUpdate)
                        Else
                            TD = moLogger.GetSPData(miUnitNumber, D, LastUpdate)
                        End If
                        SecsEachFile(L) += 1 'increment to set current point in file
                    End While
                    ' More stays True only when every selected position has used all 8640 indexes;
                    ' a single position with samples left keeps the export going. With no position
                    ' selected, More stays True and one empty row is written.
                    If SecsEachFile(L) < 8640 Then More = False
                    ' A position whose search found nothing writes two blank cells, so the columns
                    ' to its right stay aligned.
                    If (TD = "No Data") Then 'issue blanks 
                        FirstLine = FirstLine & "   " & vbTab & "   " & vbTab
                    Else
                        ' The time cell is the export start time minus LastUpdate seconds, so each
                        ' position's column runs from its oldest sample towards the newest.
                        FirstLine = FirstLine & CType(DateAdd(DateInterval.Second, -1 * LastUpdate, DateVar), String) & vbTab
                        FirstLine = FirstLine & TD & vbTab
                    End If
                End If
            Next L
            SR.WriteLine(FirstLine) 'send a line to the file
            If More = True Then Exit For 'All the files have now data exported
            ' The progress bar and status text are updated only every 120 passes; its Maximum of
            ' 8640 matches the pass count.
            If Sec Mod 120 = 0 Then
                P.pbProgress.Value = Sec
                P.lblStatus.Text = Rm.Rs("EXPL") & " " & CType(Sec, String)
                P.Refresh()
            End If
        Next Sec
        P.Visible = False
        P.Hide()
        SR.Flush()
        SR.Close()
        cmdExport.Enabled() = True
        cmdExport.Text = "Export"
        cmdExport.BackColor = clrInnerButtonBack 'back to normal
        FileCopy(TrendFile, ExpName) 'Copy the user selected file name.
    End Sub

    ''' <summary>
    ''' Lays the graph out from the vertical axis mode. Modes 0 to 7 show that single position on
    ''' one axis. Mode 8 draws an axis for every selected position, mode 9 only for positions 0 to
    ''' 3, and mode 10 only for positions 4 to 7. picGraph loses 50 pixels per axis: 3 axes give
    ''' Width 634 and Left 148, so its right edge stays at 782, as in the single-axis layout (48 +
    ''' 734). The handler also rewrites the captions of the eight loop buttons.
    ''' </summary>
    Private Sub frmTrend_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
     Handles MyBase.Paint
        'draws grid on picgraph for trend screen
        Dim LP As Integer 'loop count
        Dim AxisPos As Integer 'position for this axis
        Dim LoopNum As Integer 'loop number to put on axis
        Dim LV As clsB310Loop 'loop to get units
        Dim NumVAxes As Integer = 0
        Dim AxisMode As Integer = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
        ' sets the loop trends over
        If AxisMode = 8 Then '8 overlay
            For LP = 0 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                    NumVAxes += 1
                End If
            Next
        ElseIf AxisMode = 9 Then '9 flags
            For LP = 0 To 3
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                    NumVAxes += 1
                End If
            Next
        ElseIf AxisMode = 10 Then '10 8 to 11
            For LP = 4 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                    NumVAxes += 1
                End If
            Next
        Else 'Single axis mode
            NumVAxes = 1
        End If
        ' With nothing selected one axis is still laid out; below it is drawn for position 0, or
        ' for position 4 in mode 10.
        If NumVAxes = 0 Then NumVAxes = 1 'if none selected to show something
        If AxisMode = 8 Then 'overlaid all loops selected on single axis
            picGraph.Width = 784 - NumVAxes * 50 ' sets the width of the display based on loops assigned to it
            picGraph.Left = 48 + (NumVAxes - 1) * 50 ' sets the left side of the display based on loops assigned to it 
            AxisPos = 0
            For LP = 0 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                    DrawVerticalAxis(AxisPos, LP, e.Graphics)
                    LabelVerticalAxis(AxisPos, LP, e.Graphics)
                    AxisPos += 1
                End If
            Next
            If AxisPos = 0 Then 'no loops attached to axis
                DrawVerticalAxis(AxisPos, 0, e.Graphics)
                LabelVerticalAxis(AxisPos, 0, e.Graphics)
            End If
        ElseIf AxisMode = 9 Then
            picGraph.Width = 784 - NumVAxes * 50 ' sets the width of the display based on loops assigned to it
            picGraph.Left = 48 + (NumVAxes - 1) * 50 ' sets the left side of the display based on loops assigned to it 
            AxisPos = 0
            For LP = 0 To 3
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                    DrawVerticalAxis(AxisPos, LP, e.Graphics)
                    LabelVerticalAxis(AxisPos, LP, e.Graphics)
                    AxisPos += 1
                    If AxisPos >= 4 Then Exit For 'max of 4 axes reached
                End If
            Next
            If AxisPos = 0 Then 'no loops attached to axis
                DrawVerticalAxis(AxisPos, 0, e.Graphics)
                LabelVerticalAxis(AxisPos, 0, e.Graphics)
            End If
        ElseIf AxisMode = 10 Then
            picGraph.Width = 784 - NumVAxes * 50 ' sets the width of the display based on loops assigned to it
            picGraph.Left = 48 + (NumVAxes - 1) * 50 ' sets the left side of the display based on loops assigned to it 
            AxisPos = 0
            For LP = 4 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                    DrawVerticalAxis(AxisPos, LP, e.Graphics)
                    LabelVerticalAxis(AxisPos, LP, e.Graphics)
                    AxisPos += 1
                    If AxisPos >= 4 Then Exit For 'max of 4 axes reached
                End If
            Next
            If AxisPos = 0 Then 'no loops attached to axis
                DrawVerticalAxis(AxisPos, 4, e.Graphics)
                LabelVerticalAxis(AxisPos, 4, e.Graphics)
            End If
        Else 'single axis for display
            picGraph.Width = 734 ' sets the width of the display 
            picGraph.Left = 48 ' sets the left side of the display
            ' In single mode the mode number itself is the loop position that gets the axis.
            DrawVerticalAxis(0, AxisMode, e.Graphics) ' sets the axis 
            LabelVerticalAxis(0, AxisMode, e.Graphics) ' sets the axis 
        End If

        ' Button caption rules: 6 characters of the loop name when it contains "(", 8 characters
        ' otherwise, and 6 characters plus ".SP" for a setpoint trend. Positions without a loop
        ' get an empty caption.
        For LP = 0 To 7
            LoopNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP)
            If LoopNum >= 0 And LoopNum < 32 Then
                LV = moLogger(miUnitNumber, LoopNum)
                If Not LV Is Nothing Then 'show loop name in command button
                    If moLogger.TrendSettings.TrendParam(miUnitNumber, LP) = 0 Then
                        If InStr(LV.LpName, "(") > 0 Then
                            WriteCmdBtnText(LP, Strings.Left(LV.LpName, 6))
                        Else
                            WriteCmdBtnText(LP, Strings.Left(LV.LpName, 8))
                        End If
                    Else
                        WriteCmdBtnText(LP, Strings.Left(LV.LpName, 6) & ".SP")
                    End If
                Else 'no loop to show
                    WriteCmdBtnText(LP, "")
                End If
            Else 'no loop to show
                WriteCmdBtnText(LP, "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws four dashed horizontal lines at multiples of Height\5 - 1 (for Height 286 that is 56,
    ''' 112, 168 and 224) and three vertical lines at the quarter widths. These match the
    ''' five-division axes and the quarter time labels. Coordinates are picGraph's own.
    ''' </summary>
    Private Sub DrawGrids(ByVal G As Graphics)
        'draws background grids on graph
        Dim D As Pen
        Dim I As Integer
        Dim H As Integer
        Dim W As Integer
        D = New Pen(Color.DarkGray)
        D.DashStyle = Drawing2D.DashStyle.Dash
        H = picGraph.Height \ 5 - 1
        W = picGraph.Width
        For I = 1 To 4
            G.DrawLine(D, 1, H * I, W - 1, H * I)
        Next
        For I = 1 To 3
            G.DrawLine(D, W * I \ 4, 0, W * I \ 4, picGraph.Height - 1)
        Next
        D.Dispose()
    End Sub

    ''' <summary>
    ''' Steps the multi-axis mode 8 → 9 → 10 → 8. Any single-position mode (0 to 7) goes to 8. The
    ''' start time is recalculated except when leaving mode 9.
    ''' </summary>
    Private Sub cmdSummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cmdSummary.Click
        Dim AxMode As Integer
        Dim LP As Integer
        Dim LpCount As Integer
        LogOffTimer = 0
        'cycle axis mode
        LpCount = 0
        For LP = 0 To 7 'set loop count from 1 to 4
            If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                LpCount += 1
            End If
        Next LP
        AxMode = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
        If AxMode <= 8 Or AxMode = 10 Then mbRefGraph = True
        AxMode = AxMode + 1
        If AxMode < 8 Or AxMode > 10 Then AxMode = 8
        moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = AxMode
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Moves single mode to the next selected position, wrapping from 7 to 0. If no other position
    ''' is selected it comes back to where it started. For example, from 3 with positions 1 and 5
    ''' selected it goes to 5, and the next press goes to 1. From a multi-axis mode the search
    ''' starts at 0 and stops at 7 at the latest.
    ''' </summary>
    Private Sub cmdSingle_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cmdSingle.Click
        Dim AxMode As Integer
        LogOffTimer = 0
        AxMode = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
        Dim AxModeX As Integer = AxMode
        If AxModeX > 7 Then AxModeX = 7
        Do
            AxMode = AxMode + 1
            If AxMode > 7 Then AxMode = 0
        Loop Until (AxMode = AxModeX) Or moLogger.TrendSettings.SelectedLoopNumber _
             (miUnitNumber, AxMode) <> -1
        moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = AxMode
        mbRefGraph = True
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' The order matters: grid first, then the traces over it, then the read cursor line on top.
    ''' DrawTrend also recomputes miSecsPerPixel and the start time that the timer relies on.
    ''' </summary>
    Private Sub picGraph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
     Handles picGraph.Paint
        DrawGrids(e.Graphics)
        DrawTrend(e.Graphics)
        If mbCursorMode = True Then
            Dim P As Pen 'pen to draw read cursor
            P = New Pen(Color.Black, 1)
            'draw read cursor
            e.Graphics.DrawLine(P, miOldCurPos, 2, miOldCurPos, picGraph.Height - 2)
            P.Dispose()
        End If
        e.Graphics.Flush()
    End Sub

    ''' <summary>
    ''' Reloads the localised captions and enables the loop setup buttons only for
    ''' CurrentPrivilegeLevel of 20 or less. It then restarts timing through SetupTrendParams and
    ''' redraws the read cursor if cursor mode was left on.
    ''' </summary>
    Private Sub frmTrend_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not EvLogger Is Nothing Then
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmTrend Acivate")
        End If
        Label26.Text = Rm.Rs("SETUP") + ":"
        cmdSingle.Text = Rm.Rs("SNG")
        cmdSummary.Text = Rm.Rs("SUM")
        cmdExport.Text = Rm.Rs("EXP")
        cmdSearch.Text = Rm.Rs("ZM")
        cmdCursor.Text = Rm.Rs("RDLN")
        If CurrentPrivilegeLevel > 20 Then
            cmdLp0.Enabled = False
            cmdLP1.Enabled = False
            cmdLP2.Enabled = False
            cmdLP3.Enabled = False
            cmdLP4.Enabled = False
            cmdLP5.Enabled = False
            cmdLP6.Enabled = False
            cmdLP7.Enabled = False
        Else
            cmdLp0.Enabled = True
            cmdLP1.Enabled = True
            cmdLP2.Enabled = True
            cmdLP3.Enabled = True
            cmdLP4.Enabled = True
            cmdLP5.Enabled = True
            cmdLP6.Enabled = True
            cmdLP7.Enabled = True
        End If
        SetupTrendParams()
        If mbCursorMode = True Then SetReadCursor()
    End Sub

    ''' <summary>
    ''' Any span below 60 minutes shows the fixed 30-minute text, since 30 is the shortest span
    ''' cmdTimeLess allows. Longer spans show whole hours, so 3840 minutes shows 64.
    ''' </summary>
    Private Sub SetTimeAxis(ByVal Mins As Integer)
        'Set the time axis to the right lbl text
        If Mins < 60 Then
            lblHours.Text = "30 " + Rm.Rs("MINS")
        Else
            lblHours.Text = CType(Mins \ 60, String) + " " + Rm.Rs("HRS")
        End If
    End Sub

    ''' <summary>
    ''' Spans step 8640 → 4320 → 3840 → 1920 → 960 → 480 → 240 → 120 → 60 → 30. Each step halves the
    ''' span except the step from 4320 to 3840, and 30 is the floor.
    ''' </summary>
    Private Sub cmdTimeLess_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cmdTimeLess.Click
        Dim TAM As Integer
        LogOffTimer = 0
        TAM = moLogger.TrendSettings.TimeAxisMins(miUnitNumber)
        If TAM = 30 Then
            Exit Sub
        ElseIf TAM = 4320 Then
            TAM = 3840
        Else
            TAM = TAM \ 2
        End If
        moLogger.TrendSettings.TimeAxisMins(miUnitNumber) = TAM
        SetTimeAxis(TAM)
        mbRefGraph = True
        If mbCursorMode = True Then 'recalc cursor pos
            ' The cursor keeps its time offset and moves to the matching pixel. For example, 1800
            ' seconds on a 734-pixel graph with a 60-minute span lands at x 367.
            miOldCurPos = (miCursorPos * picGraph.Width) \ (TAM * 60)
        End If
        picGraph.Refresh()
    End Sub

    ''' <summary>
    ''' Spans step 30 → 60 → … → 3840, then to 4320, then to 8640, which is the ceiling. This is the
    ''' reverse of cmdTimeLess, so both buttons always land on the same set of values.
    ''' </summary>
    Private Sub cmdTimeMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cmdTimeMore.Click
        Dim TAM As Integer
        LogOffTimer = 0
        TAM = moLogger.TrendSettings.TimeAxisMins(miUnitNumber)
        If TAM = 8640 Then
            Exit Sub
        ElseIf TAM = 3840 Then
            TAM = 4320
        Else
            TAM = TAM * 2
        End If
        moLogger.TrendSettings.TimeAxisMins(miUnitNumber) = TAM
        SetTimeAxis(TAM)
        mbRefGraph = True
        If mbCursorMode = True Then 'recalc cursor pos
            miOldCurPos = (miCursorPos * picGraph.Width) \ (TAM * 60)
        End If
        picGraph.Refresh()
    End Sub

    Private Sub cmdLp0_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cmdLp0.Click
        SetupTrend(0) 'setup loop one
    End Sub

    Private Sub cmdLP1_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP1.Click
        SetupTrend(1)
    End Sub

    Private Sub cmdLP2_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP2.Click
        SetupTrend(2)
    End Sub

    Private Sub cmdLP3_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP3.Click
        SetupTrend(3)
    End Sub

    Private Sub cmdLP4_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP4.Click
        SetupTrend(4)
    End Sub

    Private Sub cmdLP5_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP5.Click
        SetupTrend(5)
    End Sub

    Private Sub cmdLP6_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP6.Click
        SetupTrend(6)
    End Sub

    Private Sub cmdLP7_Click(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cmdLP7.Click
        SetupTrend(7)
    End Sub

    ''' <summary>
    ''' Opens frmTrendSetup modally for one position. After it closes, the colors, timing and axis
    ''' mode are reloaded and the form is repainted, so changed selections take effect.
    ''' </summary>
    Private Sub SetupTrend(ByVal LoopPos As Integer)
        'sets up loop in given position to trend
        Dim F As frmTrendSetup 'trend setup screen
        LogOffTimer = 0
        F = New frmTrendSetup()
        F.Logger = moLogger
        F.TrendRef = Me
        F.InitializeSetup(miUnitNumber, LoopPos)
        F.Top = 0
        F.Left = 0
        F.ShowDialog()
        F.Dispose()
        SetupTrendParams()
        mbRefGraph = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Runs once a second, since SetupTrendParams sets 1000 ms. TimerFlag makes a tick that arrives
    ''' while another is still running return at once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Event operates on last updated seconds which is different from frmOverview
        If TimerFlag = True Then Exit Sub
        Dim I As Integer 'loop count
        Dim LoopNum As Integer 'loop number 
        Dim OU As String 'output data
        Dim PV As String 'pv data
        Dim SP As String 'sp data
        TimerFlag = True
        If Not EvLogger Is Nothing Then
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmTrend Timer Tick")
        End If

        Try
            ' A new logger data set makes every seconds-ago reference 5 larger, so the window
            ' edges and the zoom edges stay on the same logged instants.
            If moLogger.LogSeconds > miLogSeconds Then 'we got another data set
                miLogSeconds = moLogger.LogSeconds
                miStartSecs = miStartSecs + 5
                miZoomTicks = miZoomTicks + 5
                miZoomLow = miZoomLow + 5
                miZoomHigh = miZoomHigh + 5
            End If
            ' Once miUpdateSecs comes within 5 seconds of the axis span, the live trace has
            ' reached the right edge, and a full redraw recalculates the start. For example, a
            ' span of 3600 and a start of 2700 give 896 ticks before the redraw.
            miUpdateSecs = miUpdateSecs + 1
            ' refresh the graph every 5 minutes -  uses data from time axis in mins stored in the trend display parameters
            If mbSearchMode = False AndAlso miUpdateSecs + 5 > moLogger.TrendSettings.TimeAxisMins( _
             miUnitNumber) * 60 Then ' ajusts on the time axis on the trend display
                mbRefGraph = True
                picGraph.Refresh()
            End If
            ' A point is appended every miSecsPerPixel ticks; for a 60-minute span on 734 pixels
            ' that is 3600 \ 734 + 1 = 5 ticks.
            miTrendSecs += 1
            If miTrendSecs >= miSecsPerPixel Then 'time to update trend
                miTrendSecs = 0
                UpdateTrend()
            End If
            ' Live mode shows the current PV, SP and output of every position. A logger reply of
            ' "No Data" becomes an empty label.
            If mbCursorMode = False Then
                For I = 0 To 7
                    LoopNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, I)
                    If LoopNum >= 0 And LoopNum < 32 Then 'valid loop
                        PV = moLogger.GetPV(miUnitNumber, LoopNum) 'load PV
                        SP = moLogger.GetSP(miUnitNumber, LoopNum) 'load SP
                        OU = moLogger.GetOU(miUnitNumber, LoopNum) 'load OU
                        If PV = "No Data" Then 'set to empty string
                            PV = ""
                        End If
                        If SP = "No Data" Then 'set to empty string
                            SP = ""
                        End If
                        If OU = "No Data" Then 'set to empty string
                            OU = ""
                        End If
                        WriteNumLabels(I, PV, SP, OU)
                    Else 'not valid so show blanks
                        WriteNumLabels(I, "", "", "")
                    End If
                Next
            Else 'read cursor mode 
                ' Cursor mode reads the logged PV and SP at the cursor time only once per cursor
                ' move, and leaves the output label blank.
                If mbNewCurPos = True Then  'time to update data for this pos
                    mbNewCurPos = False
                    For I = 0 To 7
                        LoopNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, I)
                        If LoopNum >= 0 And LoopNum < 32 Then 'valid loop
                            ' Zoom mode counts from miZoomLow and normal mode from miStartSecs. A
                            ' start of 2700 with a cursor at 1800 reads the sample from 900
                            ' seconds ago.
                            If mbSearchMode = True Then 'sub value from zoom low
                                PV = moLogger.GetLoggerData(miUnitNumber, LoopNum, _
                                 miZoomLow - miCursorPos) 'load PV
                                SP = moLogger.GetSPData(miUnitNumber, LoopNum, _
                                 miZoomLow - miCursorPos) 'load SP
                            Else
                                PV = moLogger.GetLoggerData(miUnitNumber, LoopNum, _
                                 miStartSecs - miCursorPos) 'load PV
                                SP = moLogger.GetSPData(miUnitNumber, LoopNum, _
                                 miStartSecs - miCursorPos) 'load SP
                            End If
                            If PV = "No Data" Then 'set to empty string
                                PV = ""
                            End If
                            If SP = "No Data" Then 'set to empty string
                                SP = ""
                            End If
                            WriteNumLabels(I, PV, SP, "")
                        Else 'not valid so show blanks
                            WriteNumLabels(I, "", "", "")
                        End If
                    Next
                End If
            End If
        Catch err As System.Exception
            MsgBox("Error Trend timer tick. " & err.ToString())
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.FILE, err.Message & err.StackTrace)
            End If
        End Try
        If Not EvLogger Is Nothing Then
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmTrend Timer Tick Exit")
        End If
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' Clicking a position's value opens that loop's own screen: an overlay form, the pumps screen
    ''' for pump and valve loops, or a gauge form for any other type. Nothing happens for a
    ''' privilege level above 20, an inactive or locked controller, an empty position or an inactive
    ''' loop.
    ''' </summary>
    Private Sub NumLabelClick(ByVal BtnPos As Integer)
        'processes click on numeric label
        Dim LoopNumber As Integer 'loop in current position
        LoopNumber = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, BtnPos)
        Try
            LogOffTimer = 0
            If CurrentPrivilegeLevel > 20 Then Exit Sub
            If Not objController(miUnitNumber).Active Or objController(miUnitNumber).OITLocked Then Exit Sub
            If LoopNumber >= 0 And LoopNumber < 32 Then 'we got a valid loop
                If Not goLoops(miUnitNumber, LoopNumber).Active Then Exit Sub 'loop not active
                ' -1 marks that no main screen button owns the form being opened, and the trend
                ' button is drawn unselected to match.
                CurrentScreen = -1 'means non of the normal screen buttons have focus
                MainForm.btnTrend.BackColor = clrButtonDefaultBack 'unhighlight trend button
                MainForm.btnTrend.ForeColor = clrButtonDefaultFore
                Select Case goLoops(miUnitNumber, LoopNumber).LoopType
                    Case clsB310Loop.LpType.LT_MIX 'open overlay form
                        Dim F1 As frmOvrly
                        F1 = New frmOvrly()
                        F1.MdiParent = MainForm
                        F1.Visible = False
                        F1.UnitNum = miUnitNumber
                        F1.LoopNum = LoopNumber
                        F1.Show()
                        CurrentForm = F1
                        MainForm.ChangeScreenDisp(Rm.Rs("OVLS"))
                    Case clsB310Loop.LpType.LT_FS_PUMP, clsB310Loop.LpType.LT_VSPUMP 'open pump screen
                        MainForm.picScrLbl.Image = MainForm.btnPumps.Image
                        MainForm.ChangeScreen(4)
                    Case Else 'open gauge screen
                        Dim F2 As frmGauge = New frmGauge
                        F2.MdiParent = MainForm
                        F2.Visible = False
                        F2.UnitNumber = miUnitNumber
                        F2.LoopNumber = LoopNumber
                        F2.Show()
                        CurrentForm = F2
                        MainForm.ChangeScreenDisp(Rm.Rs("GAUGE"))
                        MainForm.picScrLbl.Image = MainForm.picGauge.Image
                End Select
            End If
        Catch myerr As Exception
            MsgBox(myerr.Message, MsgBoxStyle.Critical, "Trend to Gauge")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Critical, clsQUAVOVEXEventLogger.LogTargets.FILE, myerr.Message & myerr.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The three value labels of a position take that position's button color, which
    ''' SetupTrendParams copies from the trend display color, so the numbers match their trace. An
    ''' index outside 0 to 7 changes nothing.
    ''' </summary>
    Private Sub WriteNumLabels(ByVal Index As Integer, ByVal PValue As String, ByVal SValue As String, _
     ByVal OValue As String)
        'Write the PV and SP numbers below cmd buttons for loop in position index
        Select Case Index
            Case 0
                lblPV0.ForeColor = cmdLp0.BackColor
                lblSP0.ForeColor = cmdLp0.BackColor
                lblOU0.ForeColor = cmdLp0.BackColor
                lblPV0.Text = PValue
                lblSP0.Text = SValue
                lblOU0.Text = OValue
            Case 1
                lblPV1.ForeColor = cmdLP1.BackColor
                lblSP1.ForeColor = cmdLP1.BackColor
                lblOU1.ForeColor = cmdLP1.BackColor
                lblPV1.Text = PValue
                lblSP1.Text = SValue
                lblOU1.Text = OValue
            Case 2
                lblPV2.ForeColor = cmdLP2.BackColor
                lblSP2.ForeColor = cmdLP2.BackColor
                lblOU2.ForeColor = cmdLP2.BackColor
                lblPV2.Text = PValue
                lblSP2.Text = SValue
                lblOU2.Text = OValue
            Case 3
                lblPV3.ForeColor = cmdLP3.BackColor
                lblSP3.ForeColor = cmdLP3.BackColor
                lblOU3.ForeColor = cmdLP3.BackColor
                lblPV3.Text = PValue
                lblSP3.Text = SValue
                lblOU3.Text = OValue
            Case 4
                lblPV4.ForeColor = cmdLP4.BackColor
                lblSP4.ForeColor = cmdLP4.BackColor
                lblOU4.ForeColor = cmdLP4.BackColor
                lblPV4.Text = PValue
                lblSP4.Text = SValue
                lblOU4.Text = OValue
            Case 5
                lblPV5.ForeColor = cmdLP5.BackColor
                lblSP5.ForeColor = cmdLP5.BackColor
                lblOU5.ForeColor = cmdLP5.BackColor
                lblPV5.Text = PValue
                lblSP5.Text = SValue
                lblOU5.Text = OValue
            Case 6
                lblPV6.ForeColor = cmdLP6.BackColor
                lblSP6.ForeColor = cmdLP6.BackColor
                lblOU6.ForeColor = cmdLP6.BackColor
                lblPV6.Text = PValue
                lblSP6.Text = SValue
                lblOU6.Text = OValue
            Case 7
                lblPV7.ForeColor = cmdLP7.BackColor
                lblSP7.ForeColor = cmdLP7.BackColor
                lbloU7.ForeColor = cmdLP7.BackColor
                lblPV7.Text = PValue
                lblSP7.Text = SValue
                lbloU7.Text = OValue
        End Select
    End Sub

    ''' <summary>
    ''' An index outside 0 to 7 leaves every button unchanged.
    ''' </summary>
    Private Sub WriteCmdBtnText(ByVal Index As Integer, ByVal Value As String)
        'Writes descriptor in command button below
        Select Case Index
            Case 0 : cmdLp0.Text = Value
            Case 1 : cmdLP1.Text = Value
            Case 2 : cmdLP2.Text = Value
            Case 3 : cmdLP3.Text = Value
            Case 4 : cmdLP4.Text = Value
            Case 5 : cmdLP5.Text = Value
            Case 6 : cmdLP6.Text = Value
            Case 7 : cmdLP7.Text = Value
        End Select
    End Sub

    ''' <summary>
    ''' Computes miSecsPerPixel and recalculates the left-edge time when mbRefGraph is set outside
    ''' zoom mode. It then writes the time labels under the graph and calls DrawTrace for every
    ''' position the axis mode shows, with either the normal span or the zoom window.
    ''' </summary>
    Private Sub DrawTrend(ByVal G As Graphics)
        'displays trends for all loops
        'background colors are reset or whole picgraph is cleared by other code
        'Just draws the actual trends
        Dim EndTime As Date 'end time in current time for axis
        Dim StartTime As Date 'start time in current time for axis
        Dim LpCount As Integer 'loop counter
        Dim LpNum As Integer 'selected loop number
        Dim LpTestSecs As Long 'test time in back seconds
        Dim TAS As Long 'total trend time in seconds
        If mbSearchMode = False Then
            TAS = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
            ' The +1 keeps the value at least 1 when the span is shorter than the width in pixels;
            ' for example, 1800 seconds on 734 pixels gives 2 + 1 = 3.
            miSecsPerPixel = TAS \ picGraph.Width + 1
        Else
            miSecsPerPixel = miZoomSpan \ picGraph.Width + 1
        End If
        ' The start is the longest logged time among the selected loops, capped at three quarters
        ' of the span. A span of 3600 with 5000 seconds logged gives 2700, so the newest data
        ' lands three quarters across and the live trace has room to grow.
        If mbRefGraph And mbSearchMode = False Then  'need to recalc start time for axis
            mbRefGraph = False
            LpTestSecs = 0
            For LpCount = 0 To 7 'find oldest loop
                LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LpCount)
                If LpNum >= 0 And LpNum < 32 Then 'valid loop
                    If moLogger.GetLoggedTime(miUnitNumber, LpNum) > LpTestSecs Then _
                     LpTestSecs = moLogger.GetLoggedTime(miUnitNumber, LpNum)
                End If
            Next
            If LpTestSecs > (TAS * 3) \ 4 Then
                miStartSecs = ((TAS * 3 \ 4) * 5) \ 5 'set to 4/5ths of length
            Else 'start is last data point
                miStartSecs = ((LpTestSecs * 5) \ 5)
            End If
            ' miUpdateSecs restarts at the start, so AppendTrace continues from the column where
            ' DrawTrace stops.
            miUpdateSecs = miStartSecs
        End If
        'write horizontal (time) axis on picgraph
        If mbCursorMode = True Then
            lblTimeStart.Visible = False
            lblTim1.Visible = False
            lblTim3.Visible = False
            lblTimeStop.Visible = False
            If mbSearchMode = True Then
                StartTime = DateAdd(DateInterval.Second, -1 * miZoomLow, Now)
                EndTime = DateAdd(DateInterval.Second, miCursorPos, StartTime)
            Else
                StartTime = DateAdd(DateInterval.Second, -1 * miStartSecs, Now)
                EndTime = DateAdd(DateInterval.Second, miCursorPos, StartTime)
            End If
            lblTim2.Text = Format(EndTime, "HH:mm")
        Else 'Not cursor mode
            ' Zoom labels: the left edge is now minus miZoomLow, the right edge is that plus
            ' miZoomSpan, and the middle label is at half the span. The quarter labels appear only
            ' on a graph wider than 480 pixels, which is true for the single-axis layout and for
            ' one to six axes.
            If mbSearchMode = True Then
                lblTimeStart.Visible = True
                lblTimeStop.Visible = True
                StartTime = DateAdd(DateInterval.Second, -1 * miZoomLow, Now)
                lblTimeStart.Left = picGraph.Left - lblTimeStart.Width \ 2
                lblTimeStart.Text = Format(StartTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, miZoomSpan, StartTime)
                lblTimeStop.Left = picGraph.Left + picGraph.Width - lblTimeStop.Width
                lblTimeStop.Text = Format(EndTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, 0.5 * miZoomSpan, StartTime)
                lblTim2.Left = picGraph.Left + picGraph.Width \ 2 - lblTim2.Width \ 2
                lblTim2.Text = Format(EndTime, "HH:mm")
                If picGraph.Width > 480 Then
                    lblTim1.Visible = True
                    lblTim3.Visible = True
                    EndTime = DateAdd(DateInterval.Second, 0.25 * miZoomSpan, StartTime)
                    lblTim1.Left = picGraph.Left + picGraph.Width \ 4 - lblTim1.Width \ 2
                    lblTim1.Text = Format(EndTime, "HH:mm")
                    EndTime = DateAdd(DateInterval.Second, 0.75 * miZoomSpan, StartTime)
                    lblTim3.Left = picGraph.Left + (3 * picGraph.Width) \ 4 - lblTim2.Width \ 2
                    lblTim3.Text = Format(EndTime, "HH:mm")
                Else
                    lblTim1.Visible = False
                    lblTim3.Visible = False
                End If
            Else 'not search mode so a trend time given
                ' Normal labels follow the same pattern with the full span TAS, starting
                ' miStartSecs before now.
                lblTimeStart.Visible = True
                lblTimeStop.Visible = True
                StartTime = DateAdd(DateInterval.Second, -1 * miStartSecs, Now)
                lblTimeStart.Left = picGraph.Left - lblTimeStart.Width \ 2
                lblTimeStart.Text = Format(StartTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, CType(TAS, Double), StartTime)
                lblTimeStop.Left = picGraph.Left + picGraph.Width - lblTimeStop.Width
                lblTimeStop.Text = Format(EndTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, 0.5 * TAS, StartTime)
                lblTim2.Left = picGraph.Left + picGraph.Width \ 2 - lblTim2.Width \ 2
                lblTim2.Text = Format(EndTime, "HH:mm")
                If picGraph.Width > 480 Then
                    lblTim1.Visible = True
                    lblTim3.Visible = True
                    EndTime = DateAdd(DateInterval.Second, 0.25 * TAS, StartTime)
                    lblTim1.Left = picGraph.Left + picGraph.Width \ 4 - lblTim1.Width \ 2
                    lblTim1.Text = Format(EndTime, "HH:mm")
                    EndTime = DateAdd(DateInterval.Second, 0.75 * TAS, StartTime)
                    lblTim3.Left = picGraph.Left + (3 * picGraph.Width) \ 4 - lblTim2.Width \ 2
                    lblTim3.Text = Format(EndTime, "HH:mm")
                Else
                    lblTim1.Visible = False
                    lblTim3.Visible = False
                End If
            End If
        End If
        ' A position is drawn in mode 8; in mode 9 when it is 0 to 3; in mode 10 when it is 4 to
        ' 7; and in single mode when the mode equals the position. UpdateTrend uses the same test,
        ' so the two must change together.
        For LpCount = 0 To 7
            If moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 8 Or _
                (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 9 And LpCount < 4) Or _
                (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 10 And LpCount > 3) Or _
                moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = LpCount Then
                LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LpCount)
                If LpNum >= 0 And LpNum < 32 Then  'a valid loop
                    If mbSearchMode = False Then
                        DrawTrace(TAS, miStartSecs, LpCount, LpNum, G)
                    Else
                        DrawTrace(miZoomSpan, miZoomLow, LpCount, LpNum, G)
                    End If
                End If
            End If
        Next LpCount
    End Sub

    ''' <summary>
    ''' Plots one position's logged values, stepping one pixel column at a time from the left edge
    ''' towards the present.
    ''' </summary>
    Private Sub DrawTrace(ByVal Width As Long, ByVal Start As Long, ByVal LpPos As Integer, ByVal LpNum As Integer, _
     ByVal G As Graphics)
        'draws trend for given loop 
        '   Width     - time width of display in seconds
        '   Start     - secs back of start 
        '   LpPos     - loop pos in list
        '   LpNum     - number of loop to draw trends for
        '   G         - graphics object
        Dim LP As Pen 'pen to draw loop trend
        Dim VH As Integer 'height of vertical axis - 3 bottom margin, 3 top
        Dim VPos As Integer 'calculated position for dot for this loop
        Dim LogInt As Long 'log interval for this loop
        Dim LpTestSecs As Long 'time for database lookup
        Dim LastTestSecs As Long 'time of last database lookup
        Dim VMin As Single 'min value of display window
        Dim VMax As Single 'max value of display window
        Dim VRef As Single 'calculated reference value
        Dim VW As Integer 'view area pixel width
        Dim X As Integer 'x position to write point in pixels
        Dim LC As Integer 'loop count for x position
        Dim DV As String 'value of current loop param
        ' VW makes columns run 1 to Width-3, and VH is 280 for the usual Height of 286.
        LP = New Pen(moLogger.TrendSettings.DisplayColor(miUnitNumber, LpPos), 1)
        VW = picGraph.Width - 2
        VH = picGraph.Height - 6
        LogInt = moLogger.GetLogInterval(miUnitNumber, LpNum)
        ' VMin takes the top-of-axis value and VMax takes DisplayLow (or the zoom pair). VRef =
        ' (value - VMax) / (VMin - VMax) is therefore 0 at the bottom of the axis and 1 at the
        ' top.
        If mbSearchMode = False Then 'just current settings
            VMin = moLogger.TrendSettings(miUnitNumber, LpPos)
            VMax = moLogger.TrendSettings.DisplayLow(miUnitNumber, LpPos)
        Else
            VMin = msZoomMax(miUnitNumber, LpPos)
            VMax = msZoomMin(miUnitNumber, LpPos)
        End If
        ' Resetting here drops whatever AppendTrace left for this position, so the redrawn trace
        ' starts fresh.
        LastX(LpPos) = -1
        LastY(LpPos) = -1
        'Old method reads data points from db
        LastTestSecs = 0
        LC = 1
        ' Column LC stands for Start - Width*LC\VW seconds ago, rounded down to a multiple of the
        ' log interval. With Start 2700, Width 3600, VW 732 and LogInt 10, column 1 gives 2696 →
        ' 2690. Column 2 gives 2691 → 2690 again and is skipped by the LastTestSecs check.
        LpTestSecs = ((Start - (Width * LC \ VW)) \ LogInt) * LogInt
        ' The loop ends when the time reaches 0 (the present) or at the last column. In the
        ' example above the last point is at column 547, about three quarters across.
        While LpTestSecs > 0 And LC < VW
            If LpTestSecs <> LastTestSecs Then
                If moLogger.TrendSettings.TrendParam(miUnitNumber, LpPos) = 0 Then
                    DV = moLogger.GetLoggerData(miUnitNumber, LpNum, LpTestSecs)
                Else
                    DV = moLogger.GetSPData(miUnitNumber, LpNum, LpTestSecs)
                End If
                ' Non-numeric data such as "No Data" gets 1.1 so it fails the range test.
                ' Out-of-range and missing points both break the line rather than being clamped to
                ' an edge.
                If IsNumeric(DV) Then
                    VRef = (CType(DV, Single) - VMax) / (VMin - VMax)
                Else
                    VRef = 1.1
                End If
                If VRef >= 0 And VRef <= 1 Then 'valid point draw it
                    ' y grows downward, so larger values sit higher. With VH 280, a VRef of 0.25
                    ' lands at y 210.
                    VPos = VH - CInt(VH * VRef)
                    If LastX(LpPos) >= 0 And LastY(LpPos) >= 0 Then
                        G.DrawLine(LP, LastX(LpPos), LastY(LpPos), LC, VPos)
                    End If
                    LastX(LpPos) = LC
                    LastY(LpPos) = VPos
                Else 'invalid point
                    LastX(LpPos) = -1
                    LastY(LpPos) = -1
                End If
                LastTestSecs = LpTestSecs
            End If
            LC = LC + 1
            LpTestSecs = ((Start - (Width * LC \ VW)) \ LogInt) * LogInt
        End While
        LP.Dispose()
    End Sub

    ''' <summary>
    ''' Called from the timer to add one point per shown position without a full paint. It draws
    ''' through CreateGraphics, so these points last only until the next paint, which redraws them
    ''' from the log through DrawTrace.
    ''' </summary>
    Private Sub UpdateTrend()
        'updates the display in non-search mode
        Dim G As Graphics 'graphics object
        Dim LP As Integer 'loop count of loop in current position
        Dim LpNum As Integer 'number of loop in current position
        G = picGraph.CreateGraphics
        For LP = 0 To 7
            If moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 8 Or _
                (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 9 And LP < 4) Or _
                (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 10 And LP > 3) Or _
                moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = LP Then
                LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP)
                If LpNum >= 0 And LpNum < 32 Then  'a valid loop
                    AppendTrace(LpNum, LP, G)
                End If
            End If
        Next LP
        G.Flush() 'updates display
        G.Dispose()
    End Sub

    ''' <summary>
    ''' Adds the current PV, or the current SP for a setpoint trend, at the x pixel of the live
    ''' time, and joins it to the point held in LastX/LastY.
    ''' </summary>
    Private Sub AppendTrace(ByVal LpNum As Integer, ByVal LpPos As Integer, ByVal G As Graphics)
        'appends last data point to end of existing trace
        '   LpNum - number of loop
        '   LpPos - position in loop setup
        '   G  - carrier graphics object
        Dim LC As Pen 'loop color pen
        Dim VH As Integer 'graphics area width
        Dim VMin As Single 'min value of display window
        Dim VMax As Single 'max value of display window
        Dim VRef As Single 'calculated reference value
        Dim LpDt As String 'loop data
        Dim TotalSecs As Long 'total time to be displayed in secs
        Dim VPos As Integer 'pixel vert pos in the area
        Dim HPos As Integer 'pixel horizontal pos in the area
        LC = New Pen(moLogger.TrendSettings.DisplayColor(miUnitNumber, LpPos), 1)
        If mbSearchMode = False Then
            TotalSecs = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
            ' For example, miUpdateSecs 2705, a span of 3600 and a width of 734 give 2705*733\3600
            ' = 550.
            HPos = (miUpdateSecs * (picGraph.Width - 1)) \ TotalSecs
        Else
            ' In zoom mode x comes from miZoomLow, which the timer grows by 5 per data set. Once
            ' that passes the zoom span, nothing is drawn.
            If miZoomLow > miZoomSpan Then
                LC.Dispose()
                Exit Sub 'shift of trend data
            End If
            TotalSecs = miZoomSpan
            HPos = (miZoomLow * (picGraph.Width - 1)) \ TotalSecs
        End If
        VH = picGraph.Height - 6
        ' Only a move to a new column draws, so several ticks within one column add nothing. An
        ' invalid value leaves LastX/LastY as they were, so the next valid point joins to the last
        ' valid one.
        If HPos > LastX(LpPos) Then
            If mbSearchMode = False Then 'just current settings
                VMin = moLogger.TrendSettings(miUnitNumber, LpPos) 'min is max
                VMax = moLogger.TrendSettings.DisplayLow(miUnitNumber, LpPos)
            Else
                VMin = msZoomMax(miUnitNumber, LpPos)
                VMax = msZoomMin(miUnitNumber, LpPos)
            End If
            If moLogger.TrendSettings.TrendParam(miUnitNumber, LpPos) = 0 Then
                LpDt = moLogger.GetPV(miUnitNumber, LpNum)
            Else
                LpDt = moLogger.GetSP(miUnitNumber, LpNum)
            End If
            If IsNumeric(LpDt) Then
                VRef = (CType(LpDt, Single) - VMax) / (VMin - VMax)
            Else
                VRef = 1.1
            End If
            If VRef >= 0 And VRef <= 1 Then 'valid point draw it
                VPos = VH - CInt(VH * VRef)
                If LastX(LpPos) >= 0 And LastY(LpPos) >= 0 Then
                    G.DrawLine(LC, LastX(LpPos), LastY(LpPos), HPos, VPos)
                End If
                LastX(LpPos) = HPos
                LastY(LpPos) = VPos
            End If
        End If
        LC.Dispose()
    End Sub

    ''' <summary>
    ''' Toggles the read cursor. On entry the cursor is placed miStartSecs (or miZoomLow) seconds
    ''' from the left edge, where data from 0 seconds ago lies, which is the newest point. For
    ''' example, 2700 of 3600 seconds on 734 pixels gives x 550.
    ''' </summary>
    Private Sub cmdCursor_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cmdCursor.Click
        LogOffTimer = 0
        If mbCursorMode = False Then
            mbCursorMode = True
            If mbSearchMode = True Then
                miCursorPos = miZoomLow 'Put the cursor at start of trend
                miOldCurPos = miCursorPos * picGraph.Width \ miZoomSpan
            Else
                miCursorPos = miStartSecs 'Put the cursor at start of trend
                miOldCurPos = miCursorPos * picGraph.Width \ (moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60)
            End If
            SetReadCursor()
        Else
            mbCursorMode = False
            ResetReadCursor()
        End If
    End Sub

    ''' <summary>
    ''' Enables the arrow buttons and disables zoom while the cursor is on. It draws the cursor line
    ''' straight onto the control and sets mbNewCurPos, so the next tick reads the values under the
    ''' cursor.
    ''' </summary>
    Private Sub SetReadCursor()
        'prepares for the cursor search
        Dim G As Graphics
        G = picGraph.CreateGraphics
        cmdCursorLeft.Enabled = True
        cmdCursorLeft.BackColor = Color.Red
        cmdCursorRight.Enabled = True
        cmdCursorRight.BackColor = Color.Red
        cmdSearch.Enabled = False
        cmdCursor.BackColor = Color.Red
        Dim P As Pen 'pen to draw read cursor
        P = New Pen(Color.Black, 1)
        'draw read cursor
        G.DrawLine(P, miOldCurPos, 2, miOldCurPos, picGraph.Height - 2)
        P.Dispose()
        mbNewCurPos = True
        G.Flush()
        G.Dispose()
    End Sub

    ''' <summary>
    ''' Restores the buttons and repaints the graph without the cursor line. The live labels return
    ''' on the next tick because mbCursorMode is already False.
    ''' </summary>
    Private Sub ResetReadCursor()
        Dim G As Graphics
        G = picGraph.CreateGraphics
        mbNewCurPos = False
        cmdCursorLeft.Enabled = False
        cmdCursorLeft.BackColor = Color.DarkGray
        cmdCursorRight.Enabled = False
        cmdCursorRight.BackColor = Color.DarkGray
        cmdCursor.BackColor = Color.MediumBlue
        cmdSearch.Enabled = True
        mbRefGraph = True
        picGraph.Refresh()
        G.Flush()
        G.Dispose()

    End Sub

    ''' <summary>
    ''' In cursor mode a click moves the cursor. In zoom mode the first click sets one corner of the
    ''' zoom box and the second click completes it, rescaling both time and values.
    ''' </summary>
    Private Sub picGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
     Handles picGraph.MouseUp
        'Processes the mouse click on the graph in cursot and search mpdes
        Dim AxisMode As Integer
        Dim HiLimit As Single
        Dim LoLimit As Single
        Dim MinVal As Single
        Dim MaxVal As Single
        Dim MT As Long
        Dim VP As Single
        If mbCursorMode = True Then  'set cursor
            miOldCurPos = e.X
            Dim TimePeriod As Long
            If mbSearchMode = True Then
                TimePeriod = miZoomSpan
            Else
                TimePeriod = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
            End If
            ' Converts pixel to seconds and rounds with (s+3)\5*5, so 1801 gives 1800 and 1802
            ' gives 1805. It then converts back to a pixel, so the line sits on the rounded time.
            miCursorPos = (miOldCurPos * TimePeriod) \ picGraph.Width
            miCursorPos = ((miCursorPos + 3) \ 5) * 5 'round to nearest five
            miOldCurPos = (miCursorPos * picGraph.Width) \ TimePeriod
            mbNewCurPos = True
            mbRefGraph = True
            Me.Refresh()
        ElseIf mbSearchMode = True Then  'setup zoom search or process zoom search
            If mbZoomToggle = False Then
                ' First corner: miZoomLow becomes the age at the clicked x, and msVZoomLow becomes
                ' the height fraction measured from the bottom (0 at the bottom, 1 at the top).
                miZoomLow = miZoomLow - (e.X * miZoomSpan) \ picGraph.Width
                msVZoomLow = 1 - e.Y / picGraph.Height
                mbZoomToggle = True
            Else
                mbZoomToggle = False
                ' Second corner: MT is the age at this x, measured from the right edge miZoomHigh.
                ' If it is at or right of the first corner it becomes the new right edge;
                ' otherwise the two corners swap. Either way the window is at least 120 seconds
                ' wide.
                MT = miZoomHigh + ((picGraph.Width - e.X) * miZoomSpan) \ picGraph.Width 'new mintime
                If MT <= miZoomLow Then
                    miZoomHigh = MT
                    If miZoomLow - miZoomHigh < 120 Then miZoomHigh = miZoomLow - 120
                Else
                    miZoomHigh = miZoomLow
                    miZoomLow = MT
                    If miZoomLow - miZoomHigh < 120 Then miZoomLow = miZoomHigh + 120
                End If
                'get new vertical data for new zoom display

                VP = 1 - e.Y / picGraph.Height
                ' The fractions are ordered so that msVZoomLow is the lower one. Equal fractions
                ' are set 0.01 apart, so the value range that DrawTrace divides by is never zero.
                If VP < msVZoomLow Then
                    msVZoomHigh = msVZoomLow
                    msVZoomLow = VP
                Else
                    msVZoomHigh = VP
                End If
                If msVZoomHigh = msVZoomLow Then msVZoomHigh = CType(msVZoomLow + 0.01, Single)
                miZoomTicks = 0
                Dim L As Integer
                ' Each selected position's new limits are interpolated inside its current zoom
                ' limits. Limits of 0 to 100 with fractions 0.2 and 0.6 become 20 to 60, and
                ' repeated zooms narrow the limits further.
                For L = 0 To 7 'find max and min for this new zoom window
                    AxisMode = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, L)
                    'need to refine data to only update values for visible settings
                    If AxisMode <> -1 Then
                        HiLimit = msZoomMax(miUnitNumber, L)
                        LoLimit = msZoomMin(miUnitNumber, L)
                        MinVal = LoLimit + (HiLimit - LoLimit) * msVZoomLow
                        MaxVal = LoLimit + (HiLimit - LoLimit) * msVZoomHigh
                        msZoomMin(miUnitNumber, L) = MinVal
                        msZoomMax(miUnitNumber, L) = MaxVal
                    End If
                Next L

                ' Spans under 600 seconds show in seconds, spans under an hour in whole minutes,
                ' and longer spans in hours with one decimal; 5400 seconds gives "1.5 Hours".
                MT = miZoomLow - miZoomHigh
                If MT < 600 Then
                    lblHours.Text() = CType(MT, String) + " Seconds"
                ElseIf MT < 3600 Then
                    lblHours.Text() = CType(MT \ 60, String) + " Minutes"
                Else
                    lblHours.Text() = Format(MT / 3600, "###.0") + " Hours"
                End If
                ' Set only after the edges settle. DrawTrend and AppendTrace use it for seconds
                ' per pixel and for x positions.
                miZoomSpan = miZoomLow - miZoomHigh
                mbRefGraph = True
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stopping the timer keeps ticks from reaching a form that is closing.
    ''' </summary>
    Private Sub frmTrend_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Timer1.Stop()
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Toggles zoom mode and is ignored while the cursor is on. Entering zoom disables the time
    ''' buttons, starts the zoom window at the current normal window, and copies every unit's axis
    ''' limits into the zoom arrays. Leaving zoom restores the span label and repaints the normal
    ''' view.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        'change in search mode
        Dim LP As Integer  'LP count
        Dim VP As Integer 'vertical axis count
        LogOffTimer = 0
        If mbCursorMode Then Return
        If mbSearchMode = False Then 'change to search mode
            cmdTimeLess.Enabled() = False
            cmdTimeLess.BackColor() = Color.DarkGray
            cmdTimeMore.Enabled() = False
            cmdTimeMore.BackColor() = Color.DarkGray
            cmdSearch.BackColor = Color.Red
            mbSearchMode = True
            'setup this zoom initialization
            miZoomLow = miStartSecs
            miZoomHigh = miZoomLow - moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
            miZoomSpan = miZoomLow - miZoomHigh
            'set up zoom array for initial zoom settings
            For LP = 0 To 3
                For VP = 0 To 7
                    msZoomMax(LP, VP) = moLogger.TrendSettings(LP, VP)
                    msZoomMin(LP, VP) = moLogger.TrendSettings.DisplayLow(LP, VP)
                Next VP
            Next LP
            mbZoomToggle = False
        Else
            cmdTimeMore.Enabled() = True
            cmdTimeMore.BackColor() = Color.MediumBlue
            cmdTimeLess.Enabled() = True
            cmdTimeLess.BackColor() = Color.MediumBlue
            cmdSearch.BackColor() = Color.MediumBlue
            mbSearchMode = False
            SetTimeAxis(moLogger.TrendSettings.TimeAxisMins(miUnitNumber))
            mbRefGraph = True
            Me.Refresh()
        End If
    End Sub
    Private Sub picGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles picGraph.Click
    End Sub

    ''' <summary>
    ''' In zoom mode the cursor moves 5 seconds, stopping at 0. Otherwise it moves 2 pixels, and
    ''' that position is converted to seconds, rounded as in picGraph_MouseUp, and converted back to
    ''' a pixel.
    ''' </summary>
    Private Sub cmdCursorLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCursorLeft.Click
        'move cursor left
        Dim TimeSpan As Long
        LogOffTimer = 0
        If mbCursorMode = True Then
            If mbSearchMode = True Then
                miCursorPos = miCursorPos - 5
                If miCursorPos < 0 Then miCursorPos = 0
                TimeSpan = miZoomSpan
            Else '                non search mode
                miOldCurPos = miOldCurPos - 2
                If miOldCurPos < 0 Then miOldCurPos = 0
                TimeSpan = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                miCursorPos = miOldCurPos * TimeSpan \ picGraph.Width
                miCursorPos = ((miCursorPos + 3) \ 5) * 5 'round to nearest five
            End If
            miOldCurPos = miCursorPos * picGraph.Width \ TimeSpan
            mbNewCurPos = True
            mbRefGraph = True
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdCursorLeft. The limit is the zoom span in zoom mode and the last pixel column in
    ''' normal mode.
    ''' </summary>
    Private Sub cmdCursorRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCursorRight.Click
        'move cursor right
        Dim TimeSpan As Long
        LogOffTimer = 0
        If mbCursorMode = True Then
            If mbSearchMode = True Then
                TimeSpan = miZoomSpan
                miCursorPos = miCursorPos + 5
                If miCursorPos > TimeSpan Then miCursorPos = TimeSpan
            Else
                miOldCurPos = miOldCurPos + 2
                If miOldCurPos > picGraph.Width - 1 Then miOldCurPos = picGraph.Width - 1
                TimeSpan = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                miCursorPos = miOldCurPos * TimeSpan \ picGraph.Width
                miCursorPos = ((miCursorPos + 3) \ 5) * 5 'round to nearest five
            End If
            miOldCurPos = miCursorPos * picGraph.Width \ TimeSpan
            mbNewCurPos = True
            mbRefGraph = True
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Only logs the load and positions the form. Timing is started later by SetupTrendParams from
    ''' Activated.
    ''' </summary>
    Private Sub frmTrend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not EvLogger Is Nothing Then
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmTrend Load")
        End If
        PositionScreen(Me)
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        ExportTrendData()
    End Sub

    ''' <summary>
    ''' Called when the active unit changes. A locked unit closes this form and opens unit
    ''' selection; otherwise the settings are reloaded for the new unit and the graph is redrawn.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        'processes change of units event
        'calls base exit sub to initialize exiting
        'updates display to new active unit
        If objController(NewUnit).OITLocked Then
            Me.Close()
            MainForm.ChangeScreen(0)
        Else
            miUnitNumber = NewUnit
            SetupTrendParams()
            If mbCursorMode = True Then SetReadCursor()
            mbRefGraph = True
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Restores the graph's Top and Height, copies each position's display color to its button,
    ''' shows the time span and starts the one-second timer. It then normalises the axis mode and
    ''' sets the arrow buttons to match cursor mode. Because Activated, SetupTrend and
    ''' ChangeUnitUpdate call it, the timer restarts here after VisibleChanged has stopped it.
    ''' </summary>
    Private Sub SetupTrendParams()
        'sets up loop descriptors and also calls timer1 & timeaxis to set up timing
        Dim AxMode As Integer
        Dim LC As Integer
        Dim LP As Integer
        picGraph.Top = 100
        picGraph.Height = 286
        cmdLp0.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 0)
        cmdLP1.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 1)
        cmdLP2.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 2)
        cmdLP3.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 3)
        cmdLP4.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 4)
        cmdLP5.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 5)
        cmdLP6.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 6)
        cmdLP7.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 7)
        AxMode = moLogger.TrendSettings.TimeAxisMins(miUnitNumber)
        SetTimeAxis(AxMode)
        Timer1.Interval = 1000 'ms for 1 second timer
        Timer1.Enabled = True
        Timer1.Start()
        LC = 0
        For LP = 0 To 7
            If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LP) <> -1 Then
                LC += 1
            End If
        Next
        AxMode = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
        ' With four or fewer positions selected, modes 9 and 10 become 8. Single modes 0 to 7 are
        ' kept, and the result is written back to the settings.
        If LC < 5 And AxMode > 7 Then AxMode = 8
        moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = AxMode
        If mbCursorMode = False Then
            cmdCursorLeft.Enabled = False  'set up for search cursor mode
            cmdCursorLeft.BackColor = Color.DarkGray
            cmdCursorRight.Enabled = False
            cmdCursorRight.BackColor = Color.DarkGray
        Else
            cmdCursorLeft.Enabled = True  'set up for search cursor mode
            cmdCursorLeft.BackColor = Color.Red
            cmdCursorRight.Enabled = True
            cmdCursorRight.BackColor = Color.Red
        End If
    End Sub

    Private Sub txtExpFile_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtExpFile.MouseMove
        txtExpFile.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' The confirmation defaults to No. On Yes, the logged data of every loop in this unit is
    ''' cleared and the graph repainted with a recalculated start.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        'Provides clearing of trend data.
        Dim response As Long
        response = MsgBox("Clear will erase trend data for all loops in this unit. Continue?", _
            MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Clear Trend Data")
        If response = MsgBoxResult.Yes Then 'check for response
            If moLogger Is Nothing = False Then 'check logger object
                moLogger.ResetAllDataArrays(miUnitNumber)
            End If
            mbRefGraph = True
            Me.Refresh()
        End If
    End Sub

    Private Sub lblPV0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV0.Click
        'NumLabelClick event handlers for all labels
        NumLabelClick(0)
    End Sub

    Private Sub lblPV1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV1.Click
        NumLabelClick(1)
    End Sub

    Private Sub lblPV2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV2.Click
        NumLabelClick(2)
    End Sub

    Private Sub lblPV3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV3.Click
        NumLabelClick(3)
    End Sub

    Private Sub lblPV4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV4.Click
        NumLabelClick(4)
    End Sub

    Private Sub lblPV5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV5.Click
        NumLabelClick(5)
    End Sub

    Private Sub lblPV6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV6.Click
        NumLabelClick(6)
    End Sub

    Private Sub lblPV7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV7.Click
        NumLabelClick(7)
    End Sub

    Private Sub lblSP0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP0.Click
        NumLabelClick(0)
    End Sub

    Private Sub lblSP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP1.Click
        NumLabelClick(1)
    End Sub

    Private Sub lblSP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP2.Click
        NumLabelClick(2)
    End Sub

    Private Sub lblSP3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP3.Click
        NumLabelClick(3)
    End Sub

    Private Sub lblSP4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP4.Click
        NumLabelClick(4)
    End Sub

    Private Sub lblSP5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP5.Click
        NumLabelClick(5)
    End Sub

    Private Sub lblSP6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP6.Click
        NumLabelClick(6)
    End Sub

    Private Sub lblSP7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP7.Click
        NumLabelClick(7)
    End Sub

    Private Sub lblOU0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU0.Click
        NumLabelClick(0)
    End Sub

    Private Sub lblOU1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU1.Click
        NumLabelClick(1)
    End Sub

    Private Sub lblOU2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU2.Click
        NumLabelClick(2)
    End Sub

    Private Sub lblOU3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU3.Click
        NumLabelClick(3)
    End Sub

    Private Sub lblOU4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU4.Click
        NumLabelClick(4)
    End Sub

    Private Sub lblOU5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU5.Click
        NumLabelClick(5)
    End Sub

    Private Sub lblOU6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU6.Click
        NumLabelClick(6)
    End Sub

    Private Sub lbloU7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbloU7.Click
        NumLabelClick(7)
    End Sub

    ''' <summary>
    ''' Hiding the form stops the timer. SetupTrendParams starts it again the next time the form is
    ''' activated.
    ''' </summary>
    Private Sub frmTrend_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        'Disable timers when forms is not visible
        If Me.Visible = False Then
            Timer1.Stop()
            Timer1.Enabled = False
        End If
    End Sub

End Class
