' Shows a live, scrollable trend chart for up to eight trace slots of one unit, reading logged and
' current values from a shared clsDataLogger and drawing them into picGraph. A full form Paint
' lays out the vertical axes and resizes picGraph; picGraph's own Paint then redraws the grid and
' every trace from logged history. Between repaints, Timer1 fires once a second, moves the window
' ages as the logger advances and appends one live segment per pixel of elapsed time. Zoom mode
' changes how the shared window fields are read: it swaps in miZoomLow, miZoomSpan and the msZoom
' arrays. Cursor mode fixes the value labels at the time under a vertical read line. UnitNumber
' and Logger are expected to be set before the form is activated, since nearly every handler reads
' moLogger.TrendSettings for miUnitNumber.
Option Explicit On 

Imports B310CTRL
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Public Class frmTrend
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the unit being shown; also the first index into msZoomMax and msZoomMin, which hold
    ''' units 0 to 3.
    ''' </summary>
    Dim miUnitNumber As Integer
    Dim moLogger As clsDataLogger
    ''' <summary>
    ''' Re-entry guard for Timer1_Tick: set on entry and cleared on exit, so a tick that arrives
    ''' while the previous one is still running returns at once.
    ''' </summary>
    Dim TimerFlag As Boolean
    ''' <summary>
    ''' True while the read line is shown; the value labels then show logged values at miCursorPos
    ''' instead of live values.
    ''' </summary>
    Dim mbCursorMode As Boolean = False
    ''' <summary>
    ''' True while zoom mode is on; drawing then uses miZoomLow, miZoomSpan and the msZoom arrays in
    ''' place of the TrendSettings time axis and scales.
    ''' </summary>
    Dim mbSearchMode As Boolean = False
    ''' <summary>
    ''' Cursor position in seconds, measured from the left edge of the visible window; the click
    ''' handler and the live-mode arrow handlers keep it a multiple of 5.
    ''' </summary>
    Dim miCursorPos As Long = 0
    ''' <summary>
    ''' Pixel column of the read line, always re-derived from miCursorPos so the line sits on the
    ''' snapped time.
    ''' </summary>
    Dim miOldCurPos As Integer
    ''' <summary>
    ''' Set whenever the cursor moves; the next timer tick clears it and refills the value labels
    ''' from logged data at the cursor time.
    ''' </summary>
    Dim mbNewCurPos As Boolean = False

    ''' <summary>
    ''' Asks the next DrawTrend to re-anchor the window from logged history, recomputing miStartSecs
    ''' and miUpdateSecs; DrawTrend ignores it in zoom mode.
    ''' </summary>
    Dim mbRefGraph As Boolean = True
    ''' <summary>
    ''' Age in seconds of the time at the left edge of the graph; the start time label is Now minus
    ''' this value.
    ''' </summary>
    Dim miStartSecs As Long
    ''' <summary>
    ''' Seconds from the left edge to the newest live point; it grows by one per tick and sets the x
    ''' position of each appended segment.
    ''' </summary>
    Dim miUpdateSecs As Long
    ''' <summary>
    ''' Seconds of window per pixel, rounded up by one and recomputed on every DrawTrend; the timer
    ''' appends a segment each time miTrendSecs reaches it.
    ''' </summary>
    Dim miSecsPerPixel As Long
    Dim miTrendSecs As Integer = 0
    ''' <summary>
    ''' Last LogSeconds value read from the logger; a rise means new samples were stored, and all
    ''' window ages then move on by 5 seconds.
    ''' </summary>
    Dim miLogSeconds As Long
    ''' <summary>
    ''' Last plotted point per trace slot. DrawTrace and AppendTrace share it, so live segments
    ''' continue from the end of the redrawn trace; -1 means there is no point to join to.
    ''' </summary>
    Dim LastX(7) As Integer
    Dim LastY(7) As Integer
    ''' <summary>
    ''' In zoom mode, the ages in seconds of the left edge (miZoomLow, the older one) and the right
    ''' edge (miZoomHigh, the newer one); miZoomSpan is their difference.
    ''' </summary>
    Dim miZoomLow As Long
    Dim miZoomHigh As Long
    Dim miZoomSpan As Long
    Dim miZoomTicks As Long
    ''' <summary>
    ''' False before the first click of a zoom box, True between the first and second clicks.
    ''' </summary>
    Dim mbZoomToggle As Boolean = False
    ''' <summary>
    ''' Vertical zoom bounds as fractions of the plot height, measured from the bottom, 0 to 1,
    ''' taken from the two zoom clicks.
    ''' </summary>
    Dim msVZoomLow As Single
    Dim msVZoomHigh As Single
    ''' <summary>
    ''' Per-unit and per-slot copies of the value scales, loaded from TrendSettings when zoom mode
    ''' starts and narrowed by each zoom, so the saved scales are left untouched.
    ''' </summary>
    Dim msZoomMax(3, 7) As Single
    Dim msZoomMin(3, 7) As Single
    Dim miTickCount As Integer = 0


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        miLogSeconds = 0
        TimerFlag = False
    End Sub

    Public Property UnitNumber() As Integer
        Get
            Return miUnitNumber
        End Get
        Set(ByVal Value As Integer)
            miUnitNumber = Value
        End Set
    End Property
    Public Property Logger() As clsDataLogger
        Get
            Return moLogger
        End Get
        Set(ByVal Value As clsDataLogger)
            moLogger = Value
        End Set
    End Property
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHours.Click

    End Sub

    ''' <summary>
    ''' Draws one vertical axis in the form's own coordinates, left of picGraph, in the slot's
    ''' display color: a spine plus six ticks that split the plot height into five bands. AxisPos
    ''' picks the 50-pixel column and LoopPos picks the color; either one outside 0 to 7 draws
    ''' nothing. With AxisPos 2 and picGraph at top 100 and height 316, the ticks run from x 142 to
    ''' 147 and sit at y 102, 164 and so on to 412, and the spine is at x 147.
    ''' </summary>
    Private Sub DrawVerticalAxis(ByVal AxisPos As Integer, ByVal LoopPos As Integer, ByVal G As Graphics)
        Try
            Dim j As Integer
            Dim x, k As Integer
            Dim p As Pen

            If AxisPos < 0 Or AxisPos > 7 Then Exit Sub
            If LoopPos < 0 Or LoopPos > 7 Then Exit Sub
            p = New Pen(moLogger.TrendSettings.DisplayColor(miUnitNumber, LoopPos))
            ' Each axis column is 50 pixels wide, which matches the 50 pixels per axis that
            ' frmTrend_Paint takes from picGraph's width.
            x = 42 + (AxisPos * 50)
            For j = 0 To 5
                k = (picGraph.Top + 2) + (((picGraph.Height - 4) \ 5) * j)
                G.DrawLine(p, x, k, x + 5, k)
            Next j
            G.DrawLine(p, x + 5, (picGraph.Top + 2), x + 5, (picGraph.Top + picGraph.Height - 4))
            p.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the slot's loop name above its axis and six scale values beside the ticks, top value
    ''' first and low value last, in the slot's color. The scale comes from TrendSettings in live
    ''' mode and from the zoom arrays in zoom mode. Decimal places follow the loop's DecimalPlaces:
    ''' 0 or 2 as given, anything else shows one. A loop number outside 0 to 31 draws nothing.
    ''' </summary>
    Private Sub LabelVerticalAxis(ByVal AxisPos As Integer, ByVal LoopPos As Integer, ByVal G As Graphics)
        Try
            Dim b As SolidBrush
            Dim i, x, y As Integer
            Dim j As Integer
            Dim f As Font
            Dim lp As clsB310Loop
            Dim v, l As Single
            Dim LpNum As Integer
            Dim s As String

            If AxisPos < 0 Or AxisPos > 7 Then Exit Sub
            If LoopPos < 0 Or LoopPos > 7 Then Exit Sub
            b = New SolidBrush(moLogger.TrendSettings.DisplayColor(miUnitNumber, LoopPos))
            f = New Font("Arial", 8, FontStyle.Regular)
            LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, LoopPos)
            If LpNum >= 0 And LpNum < 32 Then
                lp = moLogger.Unit(miUnitNumber, LpNum)
                ' An inactive loop gets no name above its axis and falls back to one decimal
                ' place.
                If lp.Active = True Then
                    s = Strings.Left(lp.LpName, 6)
                    x = 14 + (AxisPos * 50)
                    y = picGraph.Top - 12
                    G.DrawString(s, f, b, x, y)
                    i = lp.DecimalPlaces
                Else
                    i = 1
                End If
                x = 14 + (AxisPos * 50)
                For j = 0 To 5
                    ' Every value except the top one is raised by 4 pixels; the top value stays
                    ' level with the plot's top edge.
                    y = (picGraph.Top) + (((picGraph.Height - 4) \ 5) * j)

                    If j > 0 Then
                        y -= 4
                    End If
                    If mbSearchMode = False Then
                        v = moLogger.TrendSettings.TrendScale(miUnitNumber, LoopPos)
                        l = moLogger.TrendSettings.DisplayLow(miUnitNumber, LoopPos)
                    Else
                        v = msZoomMax(miUnitNumber, LoopPos)
                        l = msZoomMin(miUnitNumber, LoopPos)
                    End If

                    ' The value for tick j steps linearly from v down to l. With v 100, l 0 and
                    ' one decimal, j 2 gives 100 - 40 = 60, shown as "60.0".
                    If i = 0 Then
                        s = Format((v - (((v - l) * (j) / 5))), "###0")
                    ElseIf i = 2 Then
                        s = Format((v - (((v - l) * (j) / 5))), "###0.00")
                    Else
                        s = Format((v - (((v - l) * (j) / 5))), "###0.0")
                    End If
                    ' Text longer than five characters is cut to five to fit the 50-pixel column,
                    ' so 1234.5 shows as "1234.".
                    If Len(s) > 5 Then s = Strings.Left(s, 5)
                    G.DrawString(s, f, b, x, y)
                Next j
            End If
            b.Dispose()
            f.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the chart for the current vertical axis mode: 0 to 7 shows one slot's axis, 8 shows
    ''' all selected slots, 9 slots 0 to 3 and 10 slots 4 to 7. It counts the selected slots in the
    ''' group and narrows picGraph by 50 pixels per axis. It shifts picGraph right so the axes fit
    ''' to its left, then draws and labels each axis and refreshes the captions of all eight slot
    ''' buttons.
    ''' </summary>
    Private Sub frmTrend_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            Dim AxisMode As Integer
            Dim lp As clsB310Loop
            Dim i, n, c As Integer

            AxisMode = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
            n = 0
            If AxisMode = 8 Then
                For i = 0 To 7
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                        n += 1
                    End If
                Next i
            ElseIf AxisMode = 9 Then
                For i = 0 To 3
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                        n += 1
                    End If
                Next i
            ElseIf AxisMode = 10 Then
                For i = 4 To 7
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                        n += 1
                    End If
                Next i
            Else
                n = 1
            End If
            ' An empty group still reserves one axis column, so the width formula never works with
            ' zero axes.
            If n = 0 Then
                n = 1
            End If
            If AxisMode = 8 Then
                ' The right edge stays at 782 whatever the count. With 3 axes the width is 634 and
                ' the left edge 148; with 1 axis the width is 734 and the left edge 48. The last
                ' axis spine, at 47 plus 50 per extra axis, sits one pixel left of the plot.
                picGraph.Width = 784 - (n * 50)
                picGraph.Left = 48 + ((n - 1) * 50)
                n = 0
                For i = 0 To 7
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                        DrawVerticalAxis(n, i, e.Graphics)
                        LabelVerticalAxis(n, i, e.Graphics)
                        n += 1
                    End If
                Next i
                ' With no slot selected in the group, an axis for the group's first slot is still
                ' drawn in column 0.
                If n = 0 Then
                    DrawVerticalAxis(n, 0, e.Graphics)
                    LabelVerticalAxis(n, 0, e.Graphics)
                End If
            ElseIf AxisMode = 9 Then
                picGraph.Width = 784 - (n * 50)
                picGraph.Left = 48 + ((n - 1) * 50)
                n = 0
                For i = 0 To 3
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                        DrawVerticalAxis(n, i, e.Graphics)
                        LabelVerticalAxis(n, i, e.Graphics)
                        n += 1
                        If n >= 4 Then Exit For
                    End If
                Next i
                If n = 0 Then
                    DrawVerticalAxis(n, 0, e.Graphics)
                    LabelVerticalAxis(n, 0, e.Graphics)
                End If
            ElseIf AxisMode = 10 Then
                picGraph.Width = 784 - (n * 50)
                picGraph.Left = 48 + ((n - 1) * 50)
                n = 0
                For i = 4 To 7
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                        DrawVerticalAxis(n, i, e.Graphics)
                        LabelVerticalAxis(n, i, e.Graphics)
                        n += 1
                        If n >= 4 Then Exit For
                    End If
                Next i
                If n = 0 Then
                    DrawVerticalAxis(n, 4, e.Graphics)
                    LabelVerticalAxis(n, 4, e.Graphics)
                End If
            Else
                picGraph.Width = 734
                picGraph.Left = 48
                ' In a single-slot mode, the mode value itself is the slot index.
                DrawVerticalAxis(0, AxisMode, e.Graphics)
                LabelVerticalAxis(0, AxisMode, e.Graphics)
            End If
            ' Captions follow each slot's selection. A process value trace shows the loop name,
            ' cut to 6 characters if it contains "(" and to 8 otherwise. A setpoint trace shows 6
            ' characters plus ".SP". An empty or out-of-range slot is blank.
            For i = 0 To 7
                c = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                If c >= 0 And c < 32 Then
                    lp = moLogger.Unit(miUnitNumber, c)
                    If lp IsNot Nothing Then
                        If moLogger.TrendSettings.TrendParam(miUnitNumber, i) = 0 Then
                            If InStr(lp.LpName, "(", CompareMethod.Binary) > 0 Then
                                WriteCmdBtnText(i, Strings.Left(lp.LpName, 6))
                            Else
                                WriteCmdBtnText(i, Strings.Left(lp.LpName, 8))
                            End If
                        Else
                            WriteCmdBtnText(i, Strings.Left(lp.LpName, 6) & ".SP")
                        End If
                    Else
                        WriteCmdBtnText(i, "")
                    End If
                Else
                    WriteCmdBtnText(i, "")
                End If
            Next i
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws a dashed grey grid inside picGraph: four horizontal lines that split the height into
    ''' five bands, and three vertical lines at the quarter widths. With height 316 the horizontal
    ''' lines fall at 62, 124, 186 and 248; with width 634 the vertical lines fall at 158, 317 and
    ''' 475.
    ''' </summary>
    Private Sub DrawGrids(ByVal G As Graphics)
        Try
            Dim PointX As Integer
            Dim PointY As Integer
            Dim PenGridColor As Pen
            Dim i As Integer

            PenGridColor = New Pen(Color.DarkGray)
            PenGridColor.DashStyle = Drawing2D.DashStyle.Dash
            PointY = (picGraph.Height \ 5) - 1
            PointX = picGraph.Width
            For i = 1 To 4
                G.DrawLine(PenGridColor, 1, PointY * i, PointX - 1, PointY * i)
            Next i
            For i = 1 To 3
                G.DrawLine(PenGridColor, PointX * i \ 4, 0, PointX * i \ 4, picGraph.Height - 1)
            Next i
            PenGridColor.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Steps the group axis mode 8, 9, 10, then back to 8. From a single-slot mode 0 to 7 the
    ''' increment lands below 8 and is forced to 8; 10 + 1 also wraps to 8. A re-anchor is requested
    ''' on every step except 9 to 10, and Refresh repaints the form together with the graph.
    ''' </summary>
    Private Sub cmdSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSummary.Click
        Try
            Dim AxisMode As Integer
            Dim i, n As Integer

            LogOffTimer = 0
            n = 0
            For i = 0 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                    n += 1
                End If
            Next i
            AxisMode = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
            If AxisMode <= 8 Or AxisMode = 10 Then
                mbRefGraph = True
            End If
            AxisMode += 1
            If AxisMode < 8 Or AxisMode > 10 Then
                AxisMode = 8
            End If
            moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = AxisMode
            Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves to the next single-slot mode whose slot holds a loop, searching cyclically from the
    ''' slot after the current mode. From a group mode the search starts at slot 0, since the
    ''' increment wraps to 0 and m is capped at 7. The search stops on reaching m. With only slot 3
    ''' selected and mode 3, it visits 4 to 7 and 0 to 2, then comes back to 3; with no slot
    ''' selected from a group mode, it ends on 7.
    ''' </summary>
    Private Sub cmdSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSingle.Click
        Try
            Dim n, m As Integer

            LogOffTimer = 0
            n = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
            m = n
            If m > 7 Then
                m = 7
            End If
            Do
                n += 1
                If n > 7 Then n = 0
            Loop Until (n = m Or moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, n) <> -1)
            moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = n
            mbRefGraph = True
            Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Full redraw of the plot area: grid first, then every trace from logged history, then the
    ''' read line at miOldCurPos when cursor mode is on, so the line lies over the traces.
    ''' </summary>
    Private Sub picGraph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGraph.Paint
        Try
            DrawGrids(e.Graphics)
            DrawTrend(e.Graphics)
            If mbCursorMode Then
                Dim p As Pen
                p = New Pen(Color.Black, 1)

                e.Graphics.DrawLine(p, miOldCurPos, 2, miOldCurPos, picGraph.Height - 2)
                p.Dispose()
            End If

            e.Graphics.Flush()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs each time the form gets focus. It sets captions from localized strings and disables the
    ''' eight slot buttons, which open trend setup, when CurrentPrivilegeLevel is above 20. It then
    ''' reloads the trend parameters, which also restarts Timer1, and redraws the read line if
    ''' cursor mode is still on.
    ''' </summary>
    Private Sub frmTrend_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Debug, clsNBSEventLogger.LogTargets.File, "frmTrend Acivate")
            Label26.Text = RM.Rs("SETUP") + ":"
            cmdSingle.Text = RM.Rs("SNG")
            cmdSummary.Text = RM.Rs("SUM")
            cmdExport.Text = RM.Rs("EXP")
            cmdSearch.Text = RM.Rs("ZM")
            cmdCursor.Text = RM.Rs("RDLN")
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
            If mbCursorMode Then
                SetReadCursor()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Caption for the time span: anything under 60 minutes reads as 30 minutes, exactly 60 reads
    ''' as one hour, and longer spans read in whole hours, so 4320 minutes shows 72 and 3840 shows
    ''' 64.
    ''' </summary>
    Private Sub SetTimeAxis(ByVal Mins As Integer)
        Try
            If Mins < 60 Then
                lblHours.Text = "30 " & RM.Rs("MINS")
            ElseIf Mins = 60 Then
                lblHours.Text = "1 Hour"
            Else
                lblHours.Text = CStr(Mins \ 60) & " " & RM.Rs("HRS")
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Halves the time window, down to a floor of 30 minutes. The spans form the series 30, 60, 120
    ''' and so on up to 3840 (64 hours), then 4320 (72 hours) and 8640 (144 hours). Because 72 hours
    ''' is off the doubling series, it steps back to 64 hours instead of halving to 36.
    ''' </summary>
    Private Sub cmdTimeLess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTimeLess.Click
        Try
            Dim Mins As Integer

            LogOffTimer = 0
            Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber)
            If Mins = 30 Then
                Exit Sub
            ElseIf Mins = 60 * 72 Then  '72 hours
                Mins = 60 * 64
            Else
                Mins = Mins \ 2
            End If
            moLogger.TrendSettings.TimeAxisMins(miUnitNumber) = Mins
            SetTimeAxis(Mins)
            mbRefGraph = True
            If mbCursorMode = True Then
                ' miCursorPos stays in seconds across the change, so only the pixel column is
                ' recomputed: 900 s on a 3600 s window 634 pixels wide maps to pixel 158.
                miOldCurPos = CInt(miCursorPos * picGraph.Width \ (Mins * 60))
            End If
            picGraph.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Doubles the window up to 144 hours. 64 hours steps to 72 instead of 128, so the next
    ''' doubling lands exactly on 144.
    ''' </summary>
    Private Sub cmdTimeMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTimeMore.Click
        Try
            Dim Mins As Integer

            LogOffTimer = 0
            Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber)
            If Mins = 60 * 144 Then
                Exit Sub
            ElseIf Mins = 60 * 64 Then
                Mins = 60 * 72
            Else
                Mins = Mins * 2
            End If
            moLogger.TrendSettings.TimeAxisMins(miUnitNumber) = Mins
            SetTimeAxis(Mins)
            mbRefGraph = True
            If mbCursorMode Then
                miOldCurPos = CInt(miCursorPos * picGraph.Width \ (Mins * 60))
            End If
            picGraph.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each slot button opens trend setup for its own slot, 0 to 7.
    ''' </summary>
    Private Sub cmdLp0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLp0.Click
        SetupTrend(0)
    End Sub

    Private Sub cmdLP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP1.Click
        SetupTrend(1)
    End Sub

    Private Sub cmdLP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP2.Click
        SetupTrend(2)
    End Sub

    Private Sub cmdLP3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP3.Click
        SetupTrend(3)
    End Sub

    Private Sub cmdLP4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP4.Click
        SetupTrend(4)
    End Sub

    Private Sub cmdLP5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP5.Click
        SetupTrend(5)
    End Sub

    Private Sub cmdLP6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP6.Click
        SetupTrend(6)
    End Sub

    Private Sub cmdLP7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLP7.Click
        SetupTrend(7)
    End Sub

    ''' <summary>
    ''' Opens frmTrendSetup modally for one slot at the screen's top-left corner, passing it the
    ''' logger and this form. ShowDialog blocks until the dialog closes, so the parameter reload and
    ''' forced re-anchor that follow see any settings changed in it.
    ''' </summary>
    Private Sub SetupTrend(ByVal LoopPos As Integer)
        Try
            Dim setuptrendfrm As frmTrendSetup


            LogOffTimer = 0
            setuptrendfrm = New frmTrendSetup
            setuptrendfrm.Logger = moLogger
            setuptrendfrm.TrendRef = Me
            setuptrendfrm.InitializeSetup(miUnitNumber, LoopPos)
            setuptrendfrm.Top = 0
            setuptrendfrm.Left = 0
            setuptrendfrm.ShowDialog()
            SetupTrendParams()
            mbRefGraph = True
            Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Drives live updating once per second, since SetupTrendParams sets a 1000 ms interval. Each
    ''' tick moves the window ages when the logger has stored new data and re-anchors the graph when
    ''' the live point nears the right edge. It appends one live segment each time miSecsPerPixel
    ''' ticks have passed, then refreshes the value labels.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim i, LpNum As Integer
        Dim s, sp, ou As String

        If TimerFlag = True Then Exit Sub
        TimerFlag = True
        Try
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Debug, clsNBSEventLogger.LogTargets.File, "frmTrend Timer Tick")

            ' Ages are counted back from now, so each time LogSeconds rises, the left edge, both
            ' zoom edges and the zoom tick count move on by 5 seconds.
            If moLogger.LogSeconds > miLogSeconds Then
                miLogSeconds = moLogger.LogSeconds
                miStartSecs += 5
                miZoomTicks += 5
                miZoomLow += 5
                miZoomHigh += 5
            End If

            miUpdateSecs += 1
            If mbSearchMode = False Then
                ' Live-mode wrap: once the live point is within 5 seconds of the right edge, a
                ' forced re-anchor puts now back at three quarters of the width. On an 1800 s
                ' window this happens after miUpdateSecs passes 1795, which resets it to 1350 when
                ' at least that much history is logged.
                If miUpdateSecs + 5 > moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60 Then
                    mbRefGraph = True
                    picGraph.Refresh()
                End If
            End If
            miTrendSecs += 1
            ' miTrendSecs counts ticks, so at 3 seconds per pixel a segment is appended on every
            ' third tick.
            If miTrendSecs >= miSecsPerPixel Then
                miTrendSecs = 0
                UpdateTrend()
            End If

            ' Live mode rewrites the current process value, setpoint and output on every tick.
            ' Cursor mode rewrites the labels only after a move, using age miStartSecs (or
            ' miZoomLow) minus miCursorPos, which is the time under the read line, and leaves the
            ' output label blank.
            If mbCursorMode = False Then
                For i = 0 To 7
                    LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                    If LpNum >= 0 And LpNum < 32 Then
                        s = moLogger.GetPV(miUnitNumber, LpNum)
                        sp = moLogger.GetSP(miUnitNumber, LpNum)
                        ou = moLogger.GetOU(miUnitNumber, LpNum)
                        ' A "No Data" reply from the logger is shown as a blank label.
                        If s = "No Data" Then s = ""
                        If sp = "No Data" Then sp = ""
                        If ou = "No Data" Then ou = ""
                        WriteNumLabels(i, s, sp, ou)
                    Else
                        WriteNumLabels(i, "", "", "")
                    End If
                Next i
            ElseIf mbNewCurPos Then
                mbNewCurPos = False
                For i = 0 To 7
                    LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                    If LpNum >= 0 And LpNum < 32 Then
                        If mbSearchMode Then
                            s = moLogger.GetLoggerData(miUnitNumber, LpNum, miZoomLow - miCursorPos)
                            sp = moLogger.GetSPData(miUnitNumber, LpNum, miZoomLow - miCursorPos)
                        Else
                            s = moLogger.GetLoggerData(miUnitNumber, LpNum, miStartSecs - miCursorPos)
                            sp = moLogger.GetSPData(miUnitNumber, LpNum, miStartSecs - miCursorPos)
                        End If
                        If s = "No Data" Then s = ""
                        If sp = "No Data" Then sp = ""
                        WriteNumLabels(i, s, sp, "")
                    Else
                        WriteNumLabels(i, "", "", "")
                    End If
                Next i
            End If
        Catch appExcp As Exception

            ' While this message box is open, TimerFlag stays set, so ticks arriving meanwhile
            ' return at once; it is cleared after the Try so later ticks run again.
            MsgBox("Error Trend timer tick. " & appExcp.ToString())
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Err, clsNBSEventLogger.LogTargets.File, appExcp.Message & appExcp.StackTrace)

        End Try
        If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Debug, clsNBSEventLogger.LogTargets.File, "frmTrend Timer Tick Exit")
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' Jumps from a slot's value labels to a detail screen for that loop. The jump is skipped above
    ''' privilege level 20, when the unit's controller is inactive or OITLocked, when the slot holds
    ''' no loop in 0 to 31, or when the loop is inactive. Loop types 2 and 10 go to screen 4 with
    ''' the pumps image; every other type opens the gauge for the loop.
    ''' </summary>
    Private Sub NumLabelClick(ByVal BtnPos As Integer)
        Dim LpNum As Integer
        Dim LpType As Integer

        LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, BtnPos)
        Try

            LogOffTimer = 0
            If CurrentPrivilegeLevel > 20 Then
                Exit Sub
            End If
            If Not (objController(miUnitNumber).Active) Or objController(miUnitNumber).OITLocked Then
                Exit Sub
            End If
            If LpNum >= 0 And LpNum < 32 Then
                If goLoops(miUnitNumber, LpNum).Active = False Then
                    Exit Sub
                End If
                CurrentScreen = -1
                LpType = CInt(goLoops(miUnitNumber, LpNum).LoopType)
                If LpType = 2 Or LpType = 10 Then
                    MainForm.picScrLbl.Image = MainForm.btnPumps.Image
                    MainForm.ChangeScreen(4)

                Else
                    MainForm.CallGauge(LpNum)
                    MainForm.ChangeScreenDisp(RM.Rs("GAUGE"))
                    MainForm.picScrLbl.Image = MainForm.picGauge.Image
                End If
            End If
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical, "Trend to Gauge")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Err, clsNBSEventLogger.LogTargets.File, ex.Message & ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Writes one slot's three value labels and colors them with the slot button's BackColor, which
    ''' SetupTrendParams set from the slot's display color, so the labels match the trace. An Index
    ''' outside 0 to 7 changes nothing.
    ''' </summary>
    Private Sub WriteNumLabels(ByVal Index As Integer, ByVal PValue As String, ByVal SValue As String, ByVal OValue As String)
        Try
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
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the caption of slot button Index; any other index is ignored.
    ''' </summary>
    Private Sub WriteCmdBtnText(ByVal Index As Integer, ByVal Value As String)
        Try
            Select Case Index
                Case 0
                    cmdLp0.Text = Value
                Case 1
                    cmdLP1.Text = Value
                Case 2
                    cmdLP2.Text = Value
                Case 3
                    cmdLP3.Text = Value
                Case 4
                    cmdLP4.Text = Value
                Case 5
                    cmdLP5.Text = Value
                Case 6
                    cmdLP6.Text = Value
                Case 7
                    cmdLP7.Text = Value
            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Prepares and draws every trace for a full repaint. It sets miSecsPerPixel and re-anchors the
    ''' live window from logged history when mbRefGraph asks for it. It places the five time labels,
    ''' or only the cursor time in cursor mode. It then calls DrawTrace for each slot shown in the
    ''' current axis mode, using the live window or the zoom window. Mins here holds seconds, not
    ''' minutes.
    ''' </summary>
    Private Sub DrawTrend(ByVal G As Graphics)
        Dim EndTime As Date
        Dim StartTime As Date
        Dim i, LpNum As Integer
        Dim Mins As Long
        Try
            If mbSearchMode = False Then
                Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                ' Adding 1 rounds the ratio up so the whole window fits: 1800 s over 634 pixels
                ' gives 2 + 1 = 3.
                miSecsPerPixel = Mins \ picGraph.Width + 1
            Else
                miSecsPerPixel = miZoomSpan \ picGraph.Width + 1
            End If
            If mbRefGraph = True And mbSearchMode = False Then
                Dim ls As Long
                mbRefGraph = False
                ls = 0
                For i = 0 To 7
                    LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                    If LpNum >= 0 And LpNum < 32 Then
                        If moLogger.GetLoggedTime(miUnitNumber, LpNum) > ls Then
                            ls = moLogger.GetLoggedTime(miUnitNumber, LpNum)
                        End If
                    End If
                Next i
                ' The newest point goes at three quarters of the window when more history than
                ' that is logged; otherwise it goes at the longest history among the selected
                ' loops, so the trace starts at the left edge. With an 1800 s window, 5000 s of
                ' history gives 1350 and 600 s gives 600.
                If ls > (Mins * 3) \ 4 Then
                    miStartSecs = ((Mins * 3 \ 4) * 5) \ 5
                Else
                    miStartSecs = ((ls * 5) \ 5)
                End If

                ' The live point starts exactly at now, which is miStartSecs seconds after the
                ' left edge.
                miUpdateSecs = miStartSecs
            End If
            If mbCursorMode = True Then
                ' Cursor mode hides the edge and quarter labels and uses the centre label alone
                ' for the clock time under the read line; this branch does not move that label.
                lblTimeStart.Visible = False
                lblTim1.Visible = False
                lblTim3.Visible = False
                lblTimeStop.Visible = False
                If mbSearchMode Then
                    StartTime = DateAdd(DateInterval.Second, -1 * miZoomLow, Now)
                    EndTime = DateAdd(DateInterval.Second, miCursorPos, StartTime)
                Else
                    StartTime = DateAdd(DateInterval.Second, -1 * miStartSecs, Now)
                    EndTime = DateAdd(DateInterval.Second, miCursorPos, StartTime)
                End If
                lblTim2.Text = Format(EndTime, "HH:mm")
            ElseIf mbSearchMode = True Then
                lblTimeStart.Visible = True
                lblTimeStop.Visible = True
                StartTime = DateAdd(DateInterval.Second, -1 * miZoomLow, Now)
                lblTimeStart.Left = picGraph.Left - (lblTimeStart.Width \ 2)
                lblTimeStart.Text = Format(StartTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, miZoomSpan, StartTime)
                lblTimeStop.Left = picGraph.Left + picGraph.Width - lblTimeStop.Width
                lblTimeStop.Text = Format(EndTime, "HH:mm")

                EndTime = DateAdd(DateInterval.Second, 0.5 * miZoomSpan, StartTime)
                lblTim2.Left = picGraph.Left + (picGraph.Width \ 2) - lblTim2.Width \ 2
                lblTim2.Text = Format(EndTime, "HH:mm")
                ' The quarter labels only appear when the plot is wider than 480 pixels: that
                ' holds for up to six axes (width 484) but not for seven (width 434).
                If picGraph.Width > 480 Then
                    lblTim1.Visible = True
                    lblTim3.Visible = True
                    EndTime = DateAdd(DateInterval.Second, 0.25 * miZoomSpan, StartTime)
                    lblTim1.Left = picGraph.Left + (picGraph.Width \ 4) - lblTim1.Width \ 2
                    lblTim1.Text = Format(EndTime, "HH:mm")
                    EndTime = DateAdd(DateInterval.Second, 0.75 * miZoomSpan, StartTime)
                    lblTim3.Left = picGraph.Left + (3 * picGraph.Width \ 4) - lblTim2.Width \ 2
                    lblTim3.Text = Format(EndTime, "HH:mm")
                Else
                    lblTim1.Visible = False
                    lblTim3.Visible = False
                End If
            Else
                lblTimeStart.Visible = True
                lblTimeStop.Visible = True
                StartTime = DateAdd(DateInterval.Second, -1 * miStartSecs, Now)
                lblTimeStart.Left = picGraph.Left - lblTimeStart.Width \ 2
                lblTimeStart.Text = Format(StartTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, Mins, StartTime)
                lblTimeStop.Left = picGraph.Left + picGraph.Width - lblTimeStop.Width
                lblTimeStop.Text = Format(EndTime, "HH:mm")
                EndTime = DateAdd(DateInterval.Second, 0.5 * Mins, StartTime)
                lblTim2.Left = picGraph.Left + (picGraph.Width \ 2) - lblTim2.Width \ 2
                lblTim2.Text = Format(EndTime, "HH:mm")
                If picGraph.Width > 480 Then
                    lblTim1.Visible = True
                    lblTim3.Visible = True
                    EndTime = DateAdd(DateInterval.Second, 0.25 * Mins, StartTime)
                    lblTim1.Left = picGraph.Left + (picGraph.Width \ 4) - lblTim1.Width \ 2
                    lblTim1.Text = Format(EndTime, "HH:mm")
                    EndTime = DateAdd(DateInterval.Second, 0.75 * Mins, StartTime)
                    lblTim3.Left = picGraph.Left + (3 * picGraph.Width \ 4) - lblTim2.Width \ 2
                    lblTim3.Text = Format(EndTime, "HH:mm")
                Else
                    lblTim1.Visible = False
                    lblTim3.Visible = False
                End If
            End If
            For i = 0 To 7
                ' Same slot filter as frmTrend_Paint: every slot in mode 8, slots 0 to 3 in mode
                ' 9, slots 4 to 7 in mode 10, or the one slot equal to a single-slot mode.
                If moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 8 Or (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 9 And i < 4) _
                    Or (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 10 And i > 3) Or (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = i) Then
                    LpNum = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                    If LpNum >= 0 And LpNum < 32 Then
                        If mbSearchMode = False Then

                            DrawTrace(Mins, miStartSecs, i, LpNum, G)
                        Else
                            DrawTrace(miZoomSpan, miZoomLow, i, LpNum, G)
                        End If
                    End If
                End If
            Next i

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Redraws one slot's trace from logged history across the plot, left to right. Start is the
    ''' age in seconds at the left edge and Width is the window length in seconds. Each pixel column
    ''' Cnt maps to an age, rounded down to the loop's log interval. A value is fetched only when
    ''' that rounded age differs from the previous column's, so each stored sample is read once.
    ''' Drawing stops at the first column whose age reaches now, or at the right edge.
    ''' </summary>
    Private Sub DrawTrace(ByVal Width As Long, ByVal Start As Long, ByVal LpPos As Integer, ByVal LpNum As Integer, ByVal G As Graphics)
        Try
            Dim PenTrend As Pen
            Dim PointX, PointY As Integer
            Dim Cnt As Integer
            Dim Top As Single
            Dim Low As Single
            Dim LogTime As Long
            Dim LastLogTime As Long
            Dim LogInt As Long
            Dim VAL As Single
            Dim SngVal As Single
            Dim s As String

            PenTrend = New Pen(moLogger.TrendSettings.DisplayColor(miUnitNumber, LpPos), 1)

            PointX = picGraph.Width - 2
            ' PointY is the drawable height: values are scaled from 0 to PointY with 0 at the top,
            ' and the bottom 6 pixels are left unused.
            PointY = picGraph.Height - 6
            ' LogInt is the divisor for rounding ages; a zero interval raises an error that the
            ' empty Catch absorbs, and that trace is not drawn.
            LogInt = moLogger.GetLogInterval(miUnitNumber, LpNum)
            If mbSearchMode = False Then
                Top = moLogger.TrendSettings.TrendScale(miUnitNumber, LpPos)
                Low = moLogger.TrendSettings.DisplayLow(miUnitNumber, LpPos)
            Else
                Top = msZoomMax(miUnitNumber, LpPos)
                Low = msZoomMin(miUnitNumber, LpPos)
            End If
            LastX(LpPos) = -1
            LastY(LpPos) = -1
            LastLogTime = 0
            Cnt = 1
            ' Worked example with Start 1350, Width 1800, PointX 632 and LogInt 5: column 1 gives
            ' 1350 - 2 = 1348, rounded to 1345. Column 2 also gives 1345 and is skipped. Column 3
            ' gives 1342, rounded to 1340.
            LogTime = ((Start - (Width * Cnt \ PointX)) \ LogInt) * LogInt
            Do Until LogTime <= 0 Or Cnt >= PointX
                If LogTime <> LastLogTime Then
                    If moLogger.TrendSettings.TrendParam(miUnitNumber, LpPos) = 0 Then
                        s = moLogger.GetLoggerData(miUnitNumber, LpNum, LogTime)
                    Else
                        s = moLogger.GetSPData(miUnitNumber, LpNum, LogTime)
                    End If
                    ' Non-numeric text such as "No Data" gets 1.1, which is outside 0 to 1, so it
                    ' breaks the line just as an out-of-scale value does; the next in-range point
                    ' starts a new segment instead of joining across the gap.
                    If IsNumeric(s) Then
                        SngVal = (CSng(s) - Low) / (Top - Low)
                    Else
                        SngVal = 1.1
                    End If
                    If SngVal >= 0 And SngVal <= 1 Then
                        ' With Low 0, Top 100 and a plot height of 316, a value of 60 scales to
                        ' 0.6 and plots at y = 310 - 186 = 124.
                        VAL = PointY - CInt(PointY * SngVal)
                        If LastX(LpPos) >= 0 And LastY(LpPos) >= 0 Then
                            G.DrawLine(PenTrend, LastX(LpPos), LastY(LpPos), Cnt, CInt(VAL))
                        End If
                        LastX(LpPos) = Cnt
                        LastY(LpPos) = CInt(VAL)
                    Else
                        LastX(LpPos) = -1
                        LastY(LpPos) = -1
                    End If
                    LastLogTime = LogTime
                End If
                Cnt += 1
                LogTime = ((Start - (Width * Cnt \ PointX)) \ LogInt) * LogInt
            Loop

            PenTrend.Dispose()

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Appends the newest live point to each slot shown in the current axis mode, drawing straight
    ''' onto picGraph through CreateGraphics. The control does not keep these strokes; the next
    ''' Paint rebuilds them from logged history. LpPos here holds the loop number, which AppendTrace
    ''' takes as its first argument, with the slot index i second.
    ''' </summary>
    Private Sub UpdateTrend()

        Dim i, LpPos As Integer

        Try
            Dim g As Graphics = picGraph.CreateGraphics

            For i = 0 To 7
                If moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 8 Or (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 9 And i < 4) _
                    Or (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = 10 And i > 3) Or (moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = i) Then
                    LpPos = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                    If LpPos >= 0 And LpPos < 32 Then
                        AppendTrace(LpPos, i, g)
                    End If
                End If
            Next i
            g.Flush()
            g.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Extends one slot's trace with a segment from its last plotted point to the current value at
    ''' the live x position. X is the live point's offset from the left edge, miUpdateSecs (or
    ''' miZoomLow in zoom mode), scaled to the plot width: 1353 s on an 1800 s window 634 pixels
    ''' wide gives 1353 × 633 \ 1800 = 475. A segment is drawn only when that column lies right of
    ''' LastX, so repeated ticks on the same column draw nothing.
    ''' </summary>
    Private Sub AppendTrace(ByVal LpNum As Integer, ByVal LpPos As Integer, ByVal G As Graphics)

        Try

            Dim PenTrend As Pen
            Dim PointX As Integer
            Dim PointY As Integer
            Dim Top As Single
            Dim Low As Single
            Dim s As String
            Dim SngVal As Single
            Dim Mins As Long
            Dim XVal As Integer
            Dim VAL As Single

            PenTrend = New Pen(moLogger.TrendSettings.DisplayColor(miUnitNumber, LpPos), 1)
            If mbSearchMode = False Then
                Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                XVal = CInt(miUpdateSecs * (picGraph.Width - 1) \ Mins)
            Else
                ' In zoom mode, a left-edge age larger than the span means now lies beyond the
                ' right edge, so there is nothing to append.
                If miZoomLow > miZoomSpan Then
                    PenTrend.Dispose()
                    Exit Sub
                Else
                    Mins = miZoomSpan
                    XVal = CInt(miZoomLow * (picGraph.Width - 1) \ Mins)
                End If
            End If
            PointY = picGraph.Height - 6
            If XVal > LastX(LpPos) Then
                If mbSearchMode = False Then
                    Top = moLogger.TrendSettings.TrendScale(miUnitNumber, LpPos)
                    Low = moLogger.TrendSettings.DisplayLow(miUnitNumber, LpPos)
                Else
                    Top = msZoomMax(miUnitNumber, LpPos)
                    Low = msZoomMin(miUnitNumber, LpPos)
                End If

                If moLogger.TrendSettings.TrendParam(miUnitNumber, LpPos) = 0 Then
                    s = moLogger.GetPV(miUnitNumber, LpNum)
                Else
                    s = moLogger.GetSP(miUnitNumber, LpNum)
                End If
                If IsNumeric(s) Then
                    SngVal = (CSng(s) - Low) / (Top - Low)
                Else
                    SngVal = 1.1
                End If

                ' Unlike in DrawTrace, an out-of-range or non-numeric value leaves LastX and LastY
                ' unchanged here, so the next in-range value is joined to the last good point.
                If SngVal >= 0 And SngVal <= 1 Then
                    VAL = PointY - CInt(PointY * SngVal)
                    If LastX(LpPos) >= 0 And LastY(LpPos) >= 0 Then
                        G.DrawLine(PenTrend, LastX(LpPos), LastY(LpPos), XVal, CInt(VAL))
                    End If
                    LastX(LpPos) = XVal
                    LastY(LpPos) = CInt(VAL)
                End If
            End If
            PenTrend.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the read line. Turning it on places the line at now, which is miStartSecs (or
    ''' miZoomLow) seconds from the left edge, so the labels first show the newest logged values:
    ''' 1350 s on an 1800 s window 634 pixels wide is pixel 475.
    ''' </summary>
    Private Sub cmdCursor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCursor.Click
        Try
            LogOffTimer = 0
            If mbCursorMode = False Then
                mbCursorMode = True

                If mbSearchMode Then
                    miCursorPos = miZoomLow
                    miOldCurPos = CInt(miCursorPos * picGraph.Width \ miZoomSpan)
                Else
                    miCursorPos = miStartSecs
                    miOldCurPos = CInt(miCursorPos * picGraph.Width \ (moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60))
                End If
                SetReadCursor()
            Else
                mbCursorMode = False
                ResetReadCursor()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Puts the controls into cursor state: both arrows on and red, zoom disabled. It draws the
    ''' line at once through CreateGraphics instead of waiting for a repaint. Setting mbNewCurPos
    ''' makes the next tick fill the labels for the cursor time.
    ''' </summary>
    Private Sub SetReadCursor()
        Try
            Dim p As Pen

            Dim g As Graphics = picGraph.CreateGraphics
            cmdCursorLeft.Enabled = True
            cmdCursorLeft.BackColor = Color.Red
            cmdCursorRight.Enabled = True
            cmdCursorRight.BackColor = Color.Red
            cmdSearch.Enabled = False
            cmdCursor.BackColor = Color.Red

            p = New Pen(Color.Black, 1)
            g.DrawLine(p, miOldCurPos, 2, miOldCurPos, picGraph.Height - 2)
            p.Dispose()
            mbNewCurPos = True

            g.Flush()
            g.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the controls to their normal state and forces a re-anchored redraw, which removes
    ''' the read line. Because its caller has already cleared mbCursorMode, the next tick puts live
    ''' values back in the labels.
    ''' </summary>
    Private Sub ResetReadCursor()
        Try

            mbNewCurPos = False
            cmdCursorLeft.Enabled = False
            cmdCursorLeft.BackColor = Color.DarkGray
            cmdCursorRight.Enabled = False
            cmdCursorRight.BackColor = Color.DarkGray
            cmdCursor.BackColor = Color.MediumBlue
            cmdSearch.Enabled = True

            mbRefGraph = True
            picGraph.Refresh()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A click on the plot moves the read line in cursor mode; in zoom mode, two clicks define a
    ''' zoom box; otherwise it does nothing. In cursor mode the pixel is converted to seconds from
    ''' the left edge and snapped to a multiple of 5, then the pixel is re-derived from the snapped
    ''' time so the line sits on it.
    ''' </summary>
    Private Sub picGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseUp
        Try
            If mbCursorMode Then
                Dim Mins As Long
                miOldCurPos = e.X
                If mbSearchMode Then
                    Mins = miZoomSpan
                Else
                    Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                End If
                miCursorPos = (miOldCurPos * Mins) \ picGraph.Width
                ' Snap example on an 1800 s window 634 pixels wide: x 300 gives 851 s, (851 + 3) \
                ' 5 × 5 = 850 s, and the pixel becomes 850 × 634 \ 1800 = 299.
                miCursorPos = ((miCursorPos + 3) \ 5) * 5
                miOldCurPos = CInt(miCursorPos * picGraph.Width \ Mins)
                mbNewCurPos = True
                mbRefGraph = True
                Refresh()
            ElseIf mbSearchMode Then
                Dim sTemp As Single
                Dim lTemp As Long
                Dim Vlow As Single
                Dim Vhigh As Single
                Dim Vtop As Single
                Dim Vbottom As Single
                Dim i As Integer
                Dim LpPos As Integer

                If mbZoomToggle = False Then

                    ' First click: moves the left edge to the age under the click and keeps the
                    ' click height as a fraction from the bottom. With a left-edge age and span of
                    ' 1800 and a width of 634, x 317 moves miZoomLow to 900. miZoomHigh and
                    ' miZoomSpan stay unchanged until the second click.
                    miZoomLow -= (e.X * miZoomSpan) \ picGraph.Width
                    msVZoomLow = 1 - (CSng(e.Y) / CSng((picGraph.Height)))
                    mbZoomToggle = True
                    Dim g As Graphics = picGraph.CreateGraphics
                    Dim p As Pen = New Pen(Color.Black)
                    g.DrawEllipse(p, e.X - 4, e.Y - 4, 8, 8)
                    g.DrawLine(p, e.X - 4, e.Y, e.X + 3, e.Y)
                    g.DrawLine(p, e.X, e.Y - 4, e.X, e.Y + 3)
                    p.Dispose()
                    g.Dispose()
                Else
                    mbZoomToggle = False
                    ' Second click: converts x into an age using the unchanged miZoomHigh and
                    ' span, so both clicks are measured in the same old window. If the second
                    ' point is newer than the first, it becomes the right edge; otherwise the two
                    ' swap. Either way the window keeps at least 120 seconds.
                    lTemp = miZoomHigh + (((picGraph.Width - e.X) * miZoomSpan) \ picGraph.Width)
                    If lTemp <= miZoomLow Then
                        miZoomHigh = lTemp
                        If miZoomLow - miZoomHigh < 120 Then miZoomHigh = miZoomLow - 120
                    Else
                        miZoomHigh = miZoomLow
                        miZoomLow = lTemp
                        If miZoomLow - miZoomHigh < 120 Then miZoomLow = miZoomHigh + 120
                    End If
                    sTemp = 1 - (CSng(e.Y) / CSng((picGraph.Height)))
                    ' The two height fractions are sorted so msVZoomLow holds the lower one, and
                    ' equal clicks get a 0.01 band so the value range never collapses to zero.
                    If sTemp < msVZoomLow Then
                        msVZoomHigh = msVZoomLow
                        msVZoomLow = sTemp
                    Else
                        msVZoomHigh = sTemp
                    End If
                    If msVZoomHigh = msVZoomLow Then
                        msVZoomHigh = msVZoomLow + 0.01
                    End If
                    miZoomTicks = 0
                    ' Each selected slot's zoom scale is narrowed to the chosen band of its
                    ' current range: min 0 and max 100 with fractions 0.2 and 0.7 become 20 to 70.
                    ' Repeated zooms compound on the already narrowed range.
                    For i = 0 To 7
                        LpPos = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                        If LpPos <> -1 Then
                            Vtop = msZoomMax(miUnitNumber, i)
                            Vbottom = msZoomMin(miUnitNumber, i)
                            Vlow = Vbottom + ((Vtop - Vbottom) * msVZoomLow)
                            Vhigh = Vbottom + ((Vtop - Vbottom) * msVZoomHigh)
                            msZoomMin(miUnitNumber, i) = Vlow
                            msZoomMax(miUnitNumber, i) = Vhigh
                        End If
                    Next i
                    ' Span caption: under 600 s it shows seconds, under an hour whole minutes,
                    ' otherwise hours to one decimal. So 450 shows "450 Seconds", 1800 shows "30
                    ' Minutes" and 5400 shows "1.5 Hours".
                    lTemp = miZoomLow - miZoomHigh
                    If lTemp < 600 Then
                        lblHours.Text = CStr(lTemp) & " Seconds"
                    ElseIf lTemp < 3600 Then
                        lblHours.Text = CStr(lTemp \ 60) & " Minutes"
                    Else
                        lblHours.Text = Format(lTemp / 3600, "###.0") & " Hours"
                    End If
                    miZoomSpan = miZoomLow - miZoomHigh
                    mbRefGraph = True
                    Refresh()
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Stops Timer1 so no tick runs against a closing form.
    ''' </summary>
    Private Sub frmTrend_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Timer1.Stop()
            Timer1.Enabled = False
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Toggles zoom mode; the toggle is refused while the read line is on. Entering disables the
    ''' time span buttons and starts the zoom window equal to the live window: left edge at
    ''' miStartSecs, span equal to the axis length. Nothing is repainted until a zoom box is chosen.
    ''' Leaving restores the buttons and the span caption and forces a re-anchored live redraw.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Try
            Dim i, j As Integer

            LogOffTimer = 0
            If mbCursorMode = True Then
                Exit Sub
            End If
            If mbSearchMode = False Then
                cmdTimeLess.Enabled = False
                cmdTimeLess.BackColor = Color.DarkGray
                cmdTimeMore.Enabled = False
                cmdTimeMore.BackColor = Color.DarkGray
                cmdSearch.BackColor = Color.Red
                mbSearchMode = True
                miZoomLow = miStartSecs
                miZoomHigh = miZoomLow - (moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60)
                miZoomSpan = miZoomLow - miZoomHigh
                ' Scales are copied for all four units and all eight slots, so each zoom narrows
                ' these copies while TrendSettings keeps the saved scales.
                For i = 0 To 3
                    For j = 0 To 7
                        msZoomMax(i, j) = moLogger.TrendSettings.TrendScale(i, j)
                        msZoomMin(i, j) = moLogger.TrendSettings.DisplayLow(i, j)
                    Next j
                Next i
                mbZoomToggle = False
            Else
                cmdTimeMore.Enabled = True
                cmdTimeMore.BackColor = Color.MediumBlue
                cmdTimeLess.Enabled = True
                cmdTimeLess.BackColor = Color.MediumBlue
                cmdSearch.BackColor = Color.MediumBlue
                mbSearchMode = False
                SetTimeAxis(moLogger.TrendSettings.TimeAxisMins(miUnitNumber))
                mbRefGraph = True
                Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves the read line left. In zoom mode it steps 5 seconds. In live mode it steps 2 pixels
    ''' and then snaps to a multiple of 5 seconds, so on an 1800 s window 634 pixels wide one step
    ''' is about 5 to 6 seconds. Both paths clamp at the left edge and then re-derive the pixel from
    ''' the time.
    ''' </summary>
    Private Sub cmdCursorLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCursorLeft.Click
        Try


            LogOffTimer = 0
            If mbCursorMode = True Then
                Dim Mins As Long
                If mbSearchMode = True Then
                    miCursorPos -= 5
                    If miCursorPos < 0 Then miCursorPos = 0
                    Mins = miZoomSpan
                Else
                    miOldCurPos -= 2
                    If miOldCurPos < 0 Then miOldCurPos = 0
                    Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                    miCursorPos = (miOldCurPos * Mins) \ picGraph.Width
                    miCursorPos = ((miCursorPos + 3) \ 5) * 5
                End If
                miOldCurPos = CInt(miCursorPos * picGraph.Width \ Mins)
                mbNewCurPos = True
                mbRefGraph = True
                Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the left step, clamped at the window span in zoom mode and at the last pixel
    ''' column in live mode.
    ''' </summary>
    Private Sub cmdCursorRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCursorRight.Click
        Try


            LogOffTimer = 0
            If mbCursorMode = True Then
                Dim Mins As Long
                If mbSearchMode = True Then
                    Mins = miZoomSpan
                    miCursorPos += 5
                    If miCursorPos > Mins Then miCursorPos = Mins
                Else
                    miOldCurPos += 2
                    If miOldCurPos > picGraph.Width - 1 Then miOldCurPos = picGraph.Width - 1
                    Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber) * 60
                    miCursorPos = (miOldCurPos * Mins) \ picGraph.Width
                    miCursorPos = ((miCursorPos + 3) \ 5) * 5
                End If
                miOldCurPos = CInt(miCursorPos * picGraph.Width \ Mins)
                mbNewCurPos = True
                mbRefGraph = True
                Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Logs the load and passes the form to PositionScreen; trend parameters are applied later, in
    ''' Activated.
    ''' </summary>
    Private Sub frmTrend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Debug, clsNBSEventLogger.LogTargets.File, "frmTrend Load")
        PositionScreen(Me)
    End Sub

    ''' <summary>
    ''' Switches the display to another unit. If that unit's controller is OITLocked, the form
    ''' closes and screen 0 is shown instead. Otherwise the unit number changes, the parameters
    ''' reload, the read line is redrawn if it is on, and a re-anchored full repaint follows.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        Try


            If objController(NewUnit).OITLocked Then
                Close()
                MainForm.ChangeScreen(0)
            Else
                miUnitNumber = NewUnit
                SetupTrendParams()
                If mbCursorMode Then
                    SetReadCursor()
                End If
                mbRefGraph = True
                Me.Refresh()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies the unit's trend settings to the form. It fixes picGraph's top and height, colors
    ''' the slot buttons, sets the span caption and restarts Timer1 at one second. It also
    ''' normalises the axis mode and sets the cursor arrows' state.
    ''' </summary>
    Private Sub SetupTrendParams()
        Try
            Dim i As Integer
            Dim Mins As Integer
            Dim v, c As Integer

            ' Top 100 and height 316 are the values behind the tick and label positions computed
            ' in DrawVerticalAxis and LabelVerticalAxis.
            picGraph.Top = 100
            picGraph.Height = 316
            cmdLp0.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 0)
            cmdLP1.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 1)
            cmdLP2.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 2)
            cmdLP3.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 3)
            cmdLP4.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 4)
            cmdLP5.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 5)
            cmdLP6.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 6)
            cmdLP7.BackColor = moLogger.TrendSettings.DisplayColor(miUnitNumber, 7)

            Mins = moLogger.TrendSettings.TimeAxisMins(miUnitNumber)

            SetTimeAxis(Mins)

            Timer1.Interval = 1000
            Timer1.Enabled = True
            Timer1.Start()
            c = 0
            For i = 0 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) <> -1 Then
                    c += 1
                End If
            Next i
            v = moLogger.TrendSettings.VerticalAxisMode(miUnitNumber)
            ' Group modes 9 and 10 are kept only when five or more slots are selected; with fewer,
            ' any group mode becomes 8. A single-slot mode is kept as it is.
            If c < 5 And v > 7 Then
                v = 8
            End If
            moLogger.TrendSettings.VerticalAxisMode(miUnitNumber) = v
            ' The arrow state follows mbCursorMode, which persists across unit changes and
            ' reactivation.
            If mbCursorMode = False Then
                cmdCursorLeft.Enabled = False
                cmdCursorLeft.BackColor = Color.DarkGray
                cmdCursorRight.Enabled = False
                cmdCursorRight.BackColor = Color.DarkGray
            Else
                cmdCursorLeft.Enabled = True
                cmdCursorLeft.BackColor = Color.Red
                cmdCursorRight.Enabled = True
                cmdCursorRight.BackColor = Color.Red
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears any selection as the mouse moves over the box, so text never stays selected there.
    ''' </summary>
    Private Sub txtExpFile_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtExpFile.MouseMove
        txtExpFile.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Asks for confirmation, with No as the default button, before clearing the logger's data
    ''' arrays for this unit and redrawing.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Try
            Dim v As Long
            v = MsgBox("Clear will erase trend data for all loops in this unit. Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Clear Trend Data")
            If v = MsgBoxResult.Yes Then

                If moLogger IsNot Nothing Then moLogger.ResetAllDataArrays(miUnitNumber)

                mbRefGraph = True
                Me.Refresh()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' All three value labels of a slot (PV, SP and OU) lead to the same NumLabelClick for that
    ''' slot.
    ''' </summary>
    Private Sub lblPV0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV0.Click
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
    ''' Stops Timer1 when the form is hidden; SetupTrendParams restarts it on the next activation or
    ''' unit change.
    ''' </summary>
    Private Sub frmTrend_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If Me.Visible = False Then
                Timer1.Stop()
                Timer1.Enabled = False
            End If
        Catch
        End Try
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click

        ExportTrendData()

    End Sub
    ''' <summary>
    ''' Writes the logged history of every selected slot to a tab-separated text file. The target is
    ''' chosen through frmFile. The data goes to a fixed staging file for this unit while a progress
    ''' form is shown, and is copied to the target only at the end. Rows are built by walking each
    ''' slot from its oldest sample position to its newest, skipping positions that have no data.
    ''' </summary>
    Private Sub ExportTrendData()
        Dim vTime As Date
        Dim i As Integer
        Dim TrackArr(7) As Long
        Dim Fnm As String = ""
        Dim NumOfRecs As Long
        Dim SampRates(7) As Integer
        Dim k As Integer
        Dim j As Long
        Dim s As String
        Dim LogTime As Long
        Dim bAllTracesProcessed As Boolean
        Dim HdrStr As String
        Dim HdrStr2 As String
        Dim sw As IO.StreamWriter
        Dim p As frmProgress
        Dim swT As IO.StreamWriter
        Dim PathNm As String
        Dim objFileForm As frmFile
        Try


            objFileForm = New frmFile
            objFileForm.Visible = False
            objFileForm.DirectoryName = ""
            objFileForm.Mode = frmFile.DialogMode.Export
            objFileForm.FillTextbox(txtExpFile)
            objFileForm.TempFile = ""
            objFileForm.ShowDialog()
            Fnm = objFileForm.TempFile
            If Fnm = "" Then Exit Sub

            ' A target that does not exist is created and then deleted, so a path that cannot be
            ' written fails here, before any work starts; an existing target is deleted too,
            ' before the staging file is later copied to it.
            If IO.File.Exists(Fnm) = False Then
                swT = IO.File.CreateText(Fnm)
                swT.Write("Export File")
                swT.Close()
            End If
            IO.File.Delete(Fnm)
            mbRefGraph = True
        Catch ex As System.Exception
            MsgBox(ex.Message, vbCritical, "ERROR:Trend - Export")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Err, clsNBSEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            Exit Sub
        Finally
        End Try
        Try

            ' The button shows Busy and stays disabled for the whole export, so a second export
            ' cannot start meanwhile.
            cmdExport.Text = "Busy"
            cmdExport.BackColor = clrcmdOffBack
            cmdExport.Enabled = False
            ' The staging file name carries the unit number, and any earlier file of that name is
            ' replaced.
            PathNm = "D:\Active\TrendData0" + CStr(miUnitNumber) + ".txt"
            If IO.File.Exists(PathNm) Then
                IO.File.Delete(PathNm)
            End If
            sw = IO.File.CreateText(PathNm)

            vTime = Now()
            sw.WriteLine(UnitIni(miUnitNumber).UnitName + " Trend Data Export")
            sw.WriteLine("Data Exported " & CStr(vTime))
            ' Header rows: one Time and loop-name column pair per selected slot, with ".SP" for
            ' setpoint traces, then a row of sample intervals. TrackArr, each slot's position
            ' count, starts at 0 for every slot.
            For i = 0 To 7
                If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) >= 0 Then
                    k = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                    If moLogger.TrendSettings.TrendParam(miUnitNumber, i) = 0 Then
                        HdrStr = HdrStr + "Time" + vbTab + moLogger.Unit(miUnitNumber, k).LpName + vbTab
                    Else
                        HdrStr = HdrStr + "Time" + vbTab + moLogger.Unit(miUnitNumber, k).LpName + ".SP" + vbTab
                    End If
                    SampRates(i) = moLogger.GetLogInterval(miUnitNumber, k)
                    HdrStr2 = HdrStr2 + "Smpl Rate" + vbTab + CStr(SampRates(i)) + vbTab
                End If

                TrackArr(i) = 0
            Next i

            sw.WriteLine(HdrStr)
            sw.WriteLine(HdrStr2)
            p = New frmProgress
            p.Text = RM.Rs("EXPD")
            p.lblStatus.Text = RM.Rs("EXPL") & " " & "1"
            p.pbProgress.Minimum = 0
            p.pbProgress.Maximum = 8640
            p.pbProgress.Value = 0
            j = 0
            p.Show()
            p.Refresh()

            ' Up to 8641 rows. Each slot has its own sample rate, so a row holds the next
            ' available sample of each slot with that sample's own timestamp, and the columns of
            ' one row can carry different times.
            For NumOfRecs = 0 To 8640
                HdrStr = ""
                bAllTracesProcessed = True
                For i = 0 To 7
                    If moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i) >= 0 Then
                        k = moLogger.TrendSettings.SelectedLoopNumber(miUnitNumber, i)
                        s = "No Data"
                        Do While s = "No Data" And TrackArr(i) < 8640
                            ' The position counts up from the oldest age, 8640 × rate: at 5 s per
                            ' sample the first age is 43200 s and the next is 43195 s. Positions
                            ' with "No Data" are skipped until a value is found or all 8640
                            ' positions are used.
                            LogTime = (8640 - TrackArr(i)) * SampRates(i)
                            If moLogger.TrendSettings.TrendParam(miUnitNumber, i) = 0 Then
                                s = moLogger.GetLoggerData(miUnitNumber, k, LogTime)
                            Else
                                s = moLogger.GetSPData(miUnitNumber, k, LogTime)
                            End If
                            TrackArr(i) += 1
                        Loop
                        ' A slot with positions still left keeps the export going. Once every
                        ' selected slot has used all of its positions, the current row is written
                        ' and the loop ends. A slot with nothing left gets a blank pair of
                        ' columns.
                        If TrackArr(i) < 8640 Then
                            bAllTracesProcessed = False
                        End If
                        If s = "No Data" Then
                            HdrStr = HdrStr & "   " & vbTab & "   " & vbTab
                        Else
                            ' Each value's timestamp is the export time minus that sample's age.
                            HdrStr = HdrStr & CStr(DateAdd(DateInterval.Second, -1 * LogTime, vTime)) & vbTab
                            HdrStr = HdrStr & s & vbTab
                        End If
                    End If
                Next i
                sw.WriteLine(HdrStr)
                If bAllTracesProcessed = True Then
                    Exit For
                End If
                ' Progress advances every 120 rows, against a maximum of 8640.
                If NumOfRecs Mod 120 = 0 Then
                    p.pbProgress.Value = CInt(NumOfRecs)
                    p.lblStatus.Text = RM.Rs("EXPL") + " " + CStr(NumOfRecs)
                    p.Refresh()
                End If
            Next NumOfRecs
            p.Visible = False
            p.Hide()
            sw.Flush()
            sw.Close()
            cmdExport.Enabled = True
            cmdExport.Text = "Export"
            cmdExport.BackColor = clrInnerButtonBack
            FileCopy(PathNm, Fnm)

        Catch ex As System.Exception
            ' On failure, the progress form and the staging writer are closed and the button is
            ' restored before the message is shown.
            If p IsNot Nothing Then p.Hide()
            If sw IsNot Nothing Then sw.Close()
            cmdExport.Enabled = True
            cmdExport.Text = "Export"
            cmdExport.BackColor = clrInnerButtonBack
            MsgBox(ex.Message, vbCritical, "ERROR:Trend - Export")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsNBSEventLogger.LogType.Err, clsNBSEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        End Try

    End Sub


End Class
