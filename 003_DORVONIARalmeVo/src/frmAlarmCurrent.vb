' Shows the current alarms of one unit, either for a single loop or for all loops, in a fixed grid
' of twelve rows with Up and Down scrolling. FillData reads the records through GetFileCurAlarms
' into aryAlarms and keeps the selection of any alarm index that was selected before; FillInTable
' then paints the window of rows that starts at ibegin. Clicking a row button toggles that alarm's
' selection; Acknowledge moves the selected alarms to history, and Acknowledge All moves every
' listed alarm after first writing a power-restored record when MainForm.RestartTime is set. While
' the form is active, Timer1 repeats the read-and-paint cycle, and TimerFlag guards it against
' re-entry. The title in panel 4 includes sLoop, which only FillData sets, so Load and
' ChangeUnitUpdate paint the title after rereading, while a timer tick paints it with the name
' from the previous read.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports B310CTRL.clsQUAVOVEXEventLogger

Partial Public Class frmAlarmCurrent
    ''' <summary>
    ''' Number of grid rows. FillInTable and cmdDown use it to bound scrolling, and FillInTable also
    ''' uses it as the character limit for loop names.
    ''' </summary>
    Const DISPROWS As Integer = 12

    ''' <summary>
    ''' Index in aryAlarms of the record shown in the top row. cmdUp and cmdDown step it by one,
    ''' cmdAck resets it to 0, and FillInTable pulls it back when the list has shrunk.
    ''' </summary>
    Dim ibegin As Integer = 0 'first index of first line
    ''' <summary>
    ''' Set for the duration of Timer1_Tick, so a tick that arrives while the previous one is still
    ''' running (for example while its error box is open) returns at once.
    ''' </summary>
    Dim TimerFlag As Boolean 'Timer is already intiated by another call.
    ''' <summary>
    ''' Colours taken from Globals when the form is constructed and used for grid labels and row
    ''' buttons; the Sel pair marks a row whose alarm is selected.
    ''' </summary>
    Private clrTtleBack As Object = Globals.clrTitleBack
    Private clrTtleFore As Object = Globals.clrTitleFore
    Private clrLabelBack As Object = Globals.clrTextDefaultBack
    Private clrLabelFore As Object = Globals.clrTextDefaultFore
    Private clrCmdBack As Object = Globals.clrInnerButtonBack
    Private clrCmdFore As Object = Globals.clrInnerButtonFore
    Private clrCmdSelBack As Object = Globals.clrInnerButtonSelBack
    Private clrcmdSelFore As Object = Globals.clrInnerButtonSelFore

    ''' <summary>
    ''' One displayed alarm row, filled from Globals.AlarmStruct in FillData. Index is the alarm
    ''' number shown on the row button and is also the key used to toggle, keep and acknowledge a
    ''' selection; bSelect marks the row for cmdAck. Index -1 marks the placeholder entry stored
    ''' when there are no alarms.
    ''' </summary>
    Private Structure STRAlarms
        Dim Index As Long
        Dim LoopName As String
        Dim TimeOfError As String
        Dim Status As String
        Dim Desc As String
        Dim bSelect As Boolean
    End Structure

    ''' <summary>
    ''' &amp;HFF in iLoop means all loops of the unit; any other value picks one loop, whose name
    ''' comes from goLoops. iUnit is the unit passed to every read and acknowledge call.
    ''' </summary>
    Private iLoop As Integer = &HFF
    Private iUnit As Integer = &HFF
    ''' <summary>
    ''' Loop name appended to the title by SetupPanel4. FillData sets it, and it is empty for the
    ''' all-loops view.
    ''' </summary>
    Private sLoop As String = ""
    Private sprvScreenLabel As String
    ''' <summary>
    ''' Rows from the last FillData. After any read it is never empty: with no alarms it holds a
    ''' single entry with Index -1, which FillInTable skips.
    ''' </summary>
    Private aryAlarms() As STRAlarms
    Private iSelect() As Integer
    ''' <summary>
    ''' Record count returned by the last GetFileCurAlarms call.
    ''' </summary>
    Private iNumRecs As Integer = 0
    Private iRecIdx As Integer = 0

    ''' <summary>
    ''' Positions the form, applies the colours and clears all twelve rows; no alarm data is read
    ''' until Load.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Call PositionScreen(Me)

        'Add any initialization after the InitializeComponent() call.
        Me.BackColor = Globals.clrFormBack
        TimerFlag = False  'Timer is not being used
        ' Fonts and alignment of the grid are set only here, because FillInTable and ClearTable
        ' change just text and colours.
        SetupPanel1()
        SetupPanel2()
        SetupPanel3()
        SetupPanel4()
    End Sub

    ''' <summary>
    ''' The getter returns Nothing, so only the setter has an effect. Under Option Strict Off the
    ''' value is converted to Integer on assignment, and a value that cannot convert raises there.
    ''' Set it before the form loads, because Load reads with the current loop; &amp;HFF selects all
    ''' loops.
    ''' </summary>
    Public Property LoopNumber() As Object
        Get

        End Get
        Set(ByVal Value As Object)
            iLoop = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as LoopNumber. FillData, cmdAck and cmdAckAll all use the unit stored here.
    ''' </summary>
    Public Property UnitNumber() As Object
        Get

        End Get
        Set(ByVal Value As Object)
            iUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Label of the screen to return to; cmdBack hands it to MainForm.ChangeScreenDisp before
    ''' closing.
    ''' </summary>
    Public Property PreviousScreenLabel() As String
        Get
            PreviousScreenLabel = sprvScreenLabel
        End Get
        Set(ByVal Value As String)
            sprvScreenLabel = Value
        End Set
    End Property


    ''' <summary>
    ''' First read of the alarms. UpdateCurrentAlarms runs before SetupPanel4 so that the title
    ''' already includes the loop name found by FillData.
    ''' </summary>
    Private Sub frmAlarmCurrent_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.INFO, LogTargets.ALL, "frmAlarmCurrent Load")
            UpdateCurrentAlarms()
            SetupPanel4()

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Resets all twelve grid rows to blank text with the default font, alignment and colours. Each
    ''' row button's Tag holds its row number 0 to 11, although the click handlers pass the row
    ''' number directly.
    ''' </summary>
    Private Sub SetupPanel1()
        'Things needed to be set up in panel 1:
        'Border Style
        'Background Color
        'Command Button:
        '       Back color,Fore color,Font,TextAlign,Text,TAG

        Dim i As Integer
        Dim lCmdBtn As System.Windows.Forms.Button
        Dim lLabel As System.Windows.Forms.Label

        Try
            Panel1.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            Panel1.BackColor = Globals.clrFormBack
            'Buttons

            For i = 0 To 11
                ' The getters map row i to its designer controls, and each control is checked for
                ' Nothing before use.
                lCmdBtn = GetButton(i)
                If Not (lCmdBtn Is Nothing) Then
                    lCmdBtn.Text = ""
                    lCmdBtn.Tag = i
                    lCmdBtn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    lCmdBtn.BackColor = clrCmdBack
                    lCmdBtn.ForeColor = clrCmdFore
                    lCmdBtn.Font = Globals.sFont
                End If
                lLabel = GetLpName(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    lLabel.Font = Globals.sFont
                    lLabel.BackColor = clrLabelBack
                    lLabel.ForeColor = clrLabelFore
                End If

                lLabel = GetTime(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    lLabel.Font = Globals.sFont
                    lLabel.BackColor = clrLabelBack
                    lLabel.ForeColor = clrLabelFore
                End If
                lLabel = GetDesc(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    lLabel.Font = Globals.sFont
                    lLabel.BackColor = clrLabelBack
                    lLabel.ForeColor = clrLabelFore
                End If

                lLabel = GetStatus(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    lLabel.Font = Globals.sFont
                    lLabel.BackColor = clrLabelBack
                    lLabel.ForeColor = clrLabelFore
                End If

            Next i


        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-SetPanel1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Header captions come from the resource lookup Globals.RM.Rs by key and are drawn in the
    ''' title colours with stbFont.
    ''' </summary>
    Private Sub SetupPanel2()

        'Things needed to be set up in panel 2:
        'Border Style
        'Background Color
        'Command Button:
        '       Back color,Fore color,Font,TextAlign,Text

        Try

            Panel2.BackColor = Globals.clrFormBack

            lblIndex.Text = Globals.RM.Rs("IDX")
            lblIndex.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblIndex.Font = Globals.stbFont
            lblIndex.BackColor = Globals.clrTitleBack
            lblIndex.ForeColor = Globals.clrTitleFore

            lblLpName.Text = Globals.RM.Rs("LPNM")
            lblLpName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblLpName.Font = Globals.stbFont
            lblLpName.BackColor = Globals.clrTitleBack
            lblLpName.ForeColor = Globals.clrTitleFore

            lblTime.Text = Globals.RM.Rs("TIME")
            lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblTime.Font = Globals.stbFont
            lblTime.BackColor = Globals.clrTitleBack
            lblTime.ForeColor = Globals.clrTitleFore

            lblDesc.Text = Globals.RM.Rs("DESC")
            lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblDesc.Font = Globals.stbFont
            lblDesc.BackColor = Globals.clrTitleBack
            lblDesc.ForeColor = Globals.clrTitleFore

            lblStat.Text = Globals.RM.Rs("STAT")
            lblStat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblStat.Font = Globals.stbFont
            lblStat.BackColor = Globals.clrTitleBack
            lblStat.ForeColor = Globals.clrTitleFore


        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-SetupPanel2")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' The Acknowledge and Acknowledge All captions come from resources; the back button shows a
    ''' fixed "&lt;&lt;&lt;".
    ''' </summary>
    Private Sub SetupPanel3()

        'Things needed to be set up in panel 3:
        'Border Style
        'Background Color
        'Command Button:
        '       Back color,Fore color,Font,TextAlign,Text

        Try

            Panel3.BackColor = Globals.clrFormBack

            cmdAck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            cmdAck.Text = Globals.RM.Rs("ACK")
            cmdAck.Font = Globals.sFont
            cmdAck.BackColor = clrCmdBack
            cmdAck.ForeColor = clrCmdFore

            cmdAckAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            cmdAckAll.Text = Globals.RM.Rs("ACKA")
            cmdAckAll.Font = Globals.sFont
            cmdAckAll.BackColor = clrCmdBack
            cmdAckAll.ForeColor = clrCmdFore

            cmdBack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            cmdBack.Text = "<<<"
            cmdBack.Font = Globals.sFont
            cmdBack.BackColor = clrCmdBack
            cmdBack.ForeColor = clrCmdFore

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-SetupPanel3")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Title bar, red on white, built from the "CALMS" resource caption plus sLoop. It is repainted
    ''' on Load, on every timer tick and after a unit change so that the loop name stays current.
    ''' </summary>
    Private Sub SetupPanel4()
        'Things needed to be set up in panel 4:
        'Border Style
        'Background Color
        'Command Button:
        '       Back color,Fore color,Font,TextAlign,Text

        Try

            Panel4.BackColor = Globals.clrTextDefaultBack

            lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblTitle.BackColor = Color.White
            lblTitle.ForeColor = Color.Red
            lblTitle.Font = Globals.sFont
            lblTitle.Text = Globals.RM.Rs("CALMS") & "   " & sLoop


        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-SetupPanel4")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the selection of the alarm shown on row Index. The button text is the alarm index,
    ''' so the toggle is keyed by that number rather than by the row, and it survives scrolling and
    ''' reloads. A blank button, which is an empty row, does nothing.
    ''' </summary>
    Private Sub AlarmBtnHandler(ByVal Index As Integer)
        Dim j As Integer
        Dim lCmd As System.Windows.Forms.Button
        Dim [iN] As Integer = 0
        Dim iLpNum As Integer
        Dim sMsg As String


        Try
            [iN] = 0
            iLpNum = 0
            lCmd = GetButton(Index)
            If Not (lCmd Is Nothing) Then
                If lCmd.Text <> "" Then
                    ' Converts the button text to a number under Option Strict Off; text that is
                    ' not numeric raises, and the Catch below reports it.
                    iLpNum = lCmd.Text
                    ' Every entry with a matching Index is toggled, and the button takes the
                    ' colours of the new state. For example, clicking a row showing 7 while alarm
                    ' 7 is unselected sets bSelect and paints the selected colours.
                    For [iN] = 0 To UBound(aryAlarms)
                        If aryAlarms([iN]).Index = iLpNum Then
                            If aryAlarms([iN]).bSelect = True Then
                                aryAlarms([iN]).bSelect = False
                                lCmd.ForeColor = clrCmdFore
                                lCmd.BackColor = clrCmdBack
                            Else
                                aryAlarms([iN]).bSelect = True
                                lCmd.ForeColor = clrcmdSelFore
                                lCmd.BackColor = clrCmdSelBack
                            End If
                        End If
                    Next [iN]
                End If
            End If

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-LpAlarmButton")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally


        End Try

        j = 0
    End Sub

    ''' <summary>
    ''' Asks the main form to show the previous screen, then closes this form; the Closing handler
    ''' stops the timer.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBack.Click

        Try
            MainForm.ChangeScreenDisp(sprvScreenLabel)
            Me.Close()


        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-CmdBack")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally


        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds aryAlarms from the alarm file for iUnit and iLoop. Before discarding the old rows
    ''' it records which alarm indexes were selected, then marks any new row with one of those
    ''' indexes as selected again, so a refresh keeps the user's selection.
    ''' </summary>
    Private Sub FillData()
        Dim curRec As Integer = 0
        Dim i, j, sel As Integer
        Dim aryLoop() As Globals.AlarmStruct
        ' This local variable hides the field of the same name within this method.
        Dim iRecIdx As Integer
        Dim iiary() As Integer


        Try
            j = 0
            sel = 0
            ReDim aryLoop(0)
            i = 0
            iRecIdx = 0

            ' iiary lines up with the old aryAlarms and holds the index of each selected row, or
            ' -1 for an unselected one. For example, old rows with indexes 3, 5 and 8, where only
            ' 5 is selected, give iiary = {-1, 5, -1}.
            If Not aryAlarms Is Nothing Then
                ReDim iiary(UBound(aryAlarms))
                For j = 0 To UBound(aryAlarms)
                    If aryAlarms(j).bSelect = True Then
                        iiary(j) = aryAlarms(j).Index
                    Else
                        iiary(j) = -1
                    End If
                Next j
            End If
            curRec = 0
            ' In the all-loops case the loop argument is 200 and the title gets no loop name;
            ' otherwise the name is looked up in goLoops for this unit and loop.
            If (iLoop = &HFF) Then
                sLoop = ""
                iNumRecs = GetFileCurAlarms(iUnit, 200, aryLoop)
            Else
                sLoop = goLoops(iUnit, iLoop).LpName
                iNumRecs = GetFileCurAlarms(iUnit, iLoop, aryLoop)
            End If
            ' With no records, a single placeholder with Index -1 is kept instead of an empty
            ' array, so the UBound calls elsewhere stay valid and FillInTable shows blank rows.
            If (iNumRecs = 0) Then
                ReDim aryAlarms(0)
                aryAlarms(0).Index = -1
                Exit Sub
            Else
                ' The copy loop below reads aryLoop(0) to aryLoop(iNumRecs - 1), so it depends on
                ' GetFileCurAlarms having filled at least that many entries.
                ReDim aryAlarms(iNumRecs - 1)
            End If


            ' Errors while copying are reported here without reaching the outer handler, and rows
            ' copied before the error stay in aryAlarms.
            Try
                For j = 0 To UBound(aryAlarms)
                    aryAlarms(j).Index = aryLoop(j).idx
                    aryAlarms(j).LoopName = aryLoop(j).LpName
                    aryAlarms(j).TimeOfError = aryLoop(j).TimeOfAlarm
                    aryAlarms(j).Status = aryLoop(j).Status
                    aryAlarms(j).Desc = aryLoop(j).Description
                    aryAlarms(j).bSelect = False
                    If Not iiary Is Nothing Then
                        For sel = 0 To UBound(iiary)
                            ' Restores the selection. For example, if alarm 5 was selected before
                            ' and the new read still contains an alarm 5 at any position, that row
                            ' is selected again.
                            If aryAlarms(j).Index = iiary(sel) Then aryAlarms(j).bSelect = True
                        Next sel
                    End If
                Next j

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:AlarmCurrent-FillDataInner")
                If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
            End Try


        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-FillDataOuter")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        End Try

    End Sub

    ''' <summary>
    ''' Blanks the grid, then paints up to twelve rows starting at TOfs. Each of the three stages
    ''' has its own Try, so a failure in one stage still lets the later stages run.
    ''' </summary>
    Public Sub FillInTable()
        Dim i As Integer
        Dim TOfs As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0

        Try
            ClearTable()
        Catch ex As Exception
            MsgBox(("Clear Table" & vbCrLf & vbCrLf & ex.Message), MsgBoxStyle.Critical, "ERROR")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        End Try

        Try
            ' Scrolling applies only when there are more than twelve rows, and ibegin is clamped
            ' so that the last window is full. For example, with 15 alarms UBound is 14 and the
            ' largest start is 14 - 12 + 1 = 3, which shows rows 3 to 14.
            If (UBound(aryAlarms)) >= DISPROWS Then
                If ibegin > UBound(aryAlarms) - DISPROWS + 1 Then ibegin = UBound(aryAlarms) - DISPROWS + 1
                TOfs = ibegin
            Else
                TOfs = 0
            End If
        Catch ex As Exception
            MsgBox(("Get I bounds" & vbCrLf & vbCrLf & ex.Message), MsgBoxStyle.Critical, "ERROR")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        End Try


        Try
            For i = 0 To 11
                ' i counts screen rows, and the data row is TOfs + i. The checks on aryAlarms(i)
                ' skip the -1 placeholder of an empty list.
                If i <= UBound(aryAlarms) Then
                    If aryAlarms(i).Index >= 0 Then
                        Dim lCmd As System.Windows.Forms.Button
                        Dim lLabel As System.Windows.Forms.Label

                        lCmd = GetButton(i)
                        If Not (lCmd Is Nothing) Then
                            ' Row button colours follow bSelect, so a selection made elsewhere in
                            ' the list shows again when its row scrolls back into view.
                            If aryAlarms(TOfs + i).bSelect Then
                                lCmd.ForeColor = clrcmdSelFore
                                lCmd.BackColor = clrCmdSelBack
                            Else
                                lCmd.ForeColor = clrCmdFore
                                lCmd.BackColor = clrCmdBack
                            End If
                            lCmd.Text = CStr(aryAlarms(TOfs + i).Index)
                        End If

                        lLabel = GetLpName(i)
                        ' Loop names are cut to DISPROWS characters, that is 12, to fit the
                        ' column.
                        If Not (lLabel Is Nothing) Then lLabel.Text = Strings.Left(aryAlarms(TOfs + i).LoopName, DISPROWS)

                        lLabel = GetTime(i)
                        If Not (lLabel Is Nothing) Then lLabel.Text = aryAlarms(TOfs + i).TimeOfError

                        lLabel = GetDesc(i)
                        If Not (lLabel Is Nothing) Then lLabel.Text = aryAlarms(TOfs + i).Desc

                        lLabel = GetStatus(i)
                        If Not (lLabel Is Nothing) Then

                            ' A Status of 1 shows the active caption and any other number shows
                            ' the inactive one; a non-numeric Status raises in CInt, and the Catch
                            ' below reports it.
                            If CInt(aryAlarms(TOfs + i).Status) = 1 Then
                                lLabel.Text = Globals.RM.Rs("ACT")
                            Else
                                lLabel.Text = Globals.RM.Rs("INACT")
                            End If
                        End If
                    End If
                End If
            Next i

        Catch ex As Exception
            MsgBox(("Fill Table" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        End Try

    End Sub

    ''' <summary>
    ''' Blanks the text and resets the colours of every row, so rows beyond the end of a shorter
    ''' list show nothing after a reload.
    ''' </summary>
    Private Sub ClearTable()
        Dim j As Integer
        Dim i As Integer
        Dim lCmd As System.Windows.Forms.Button
        Dim lLabel As System.Windows.Forms.Label


        Try
            j = 0
            For i = 0 To 11
                lCmd = GetButton(i)
                If Not (lCmd Is Nothing) Then
                    lCmd.Text = ""
                    lCmd.ForeColor = clrCmdFore
                    lCmd.BackColor = clrCmdBack
                End If

                lLabel = GetLpName(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.ForeColor = clrTextDefaultFore
                    lLabel.BackColor = clrTextDefaultBack
                End If
                lLabel = GetTime(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.ForeColor = clrTextDefaultFore
                    lLabel.BackColor = clrTextDefaultBack
                End If
                lLabel = GetDesc(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.ForeColor = clrTextDefaultFore
                    lLabel.BackColor = clrTextDefaultBack
                End If
                lLabel = GetStatus(i)
                If Not (lLabel Is Nothing) Then
                    lLabel.Text = ""
                    lLabel.ForeColor = clrTextDefaultFore
                    lLabel.BackColor = clrTextDefaultBack
                End If
            Next i

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-ClearTable")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Collects the index of every selected alarm, acknowledges each one through
    ''' MoveCurrentToHistory for the current unit, then returns to the top and rereads the list.
    ''' With nothing selected, no alarm is moved but the list is still reread.
    ''' </summary>
    Private Sub cmdAck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAck.Click
        Dim i As Integer = 0
        Dim iCtr As Integer
        ' Starts with one slot and grows with ReDim Preserve as selections are found; iCtr is the
        ' number of entries actually filled.
        Dim aryLoops(0) As Integer

        iCtr = 0
        Try

            If aryAlarms Is Nothing Then Exit Sub

            For i = 0 To UBound(aryAlarms)
                If aryAlarms(i).bSelect Then
                    ReDim Preserve aryLoops(iCtr)
                    aryLoops(iCtr) = aryAlarms(i).Index
                    iCtr = iCtr + 1
                End If
            Next i
            For i = 0 To iCtr - 1
                MoveCurrentToHistory(iUnit, aryLoops(i))
            Next i
            ' The list is reread from the top, because the rows shown before may no longer exist.
            ibegin = 0
            FillData()
            FillInTable()
        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-cmdAcknowledge")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Scrolls one row down while a row remains below the last one shown. For example, with 15
    ''' alarms (UBound 14), ibegin 2 moves to 3, and at 3 the test 3 + 12 &gt; 14 stops it, which
    ''' matches the clamp in FillInTable. With twelve or fewer alarms ibegin stays 0.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDown.Click

        Try
            If aryAlarms Is Nothing Then Exit Sub

            If (ibegin + DISPROWS) > UBound(aryAlarms) Then Exit Sub

            ibegin = ibegin + 1
            FillInTable()

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-cmdDown")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Scrolls one row up and stops at the top of the list.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUp.Click


        Try
            If aryAlarms Is Nothing Then Exit Sub

            If ibegin <= 0 Then Exit Sub

            ibegin = ibegin - 1
            FillInTable()


        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-cmdUp")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try


    End Sub

    ''' <summary>
    ''' Acknowledges every listed alarm of the unit. If MainForm.RestartTime holds a value, a single
    ''' "Power Restored" history record is written first, and RestartTime is then cleared so the
    ''' record is written only once.
    ''' </summary>
    Private Sub cmdAckAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAckAll.Click
        Dim i As Integer = 0
        Dim sMsg As String

        Try
            If MainForm.RestartTime <> Nothing Then
                Dim aryPwr() As Globals.AlarmStruct
                Dim aryHis() As Globals.AlarmStruct
                Dim iNumPwrRec As Integer
                ReDim aryPwr(0)
                ReDim aryHis(0)
                ' The new record's number is one more than the count returned by the history read
                ' with unit 0 and loop argument 200.
                iNumPwrRec = GetFileHisAlarms(0, 200, aryHis)
                aryPwr(0).idx = iNumPwrRec + 1
                aryPwr(0).Description = "Power Restored"
                ' The alarm time is the restart time and the acknowledge time is now, both in the
                ' same "dd MMM yyyy   HH:mm:ss" form.
                aryPwr(0).TimeOfAlarm = Format(MainForm.RestartTime, "dd MMM yyyy   HH:mm:ss")
                aryPwr(0).TimeOfAck = Now.ToString("dd MMM yyyy   HH:mm:ss")
                sMsg = AlarmStructToString(aryPwr(0))
                ' The same text is written through AddHISData once for each of the arguments 0 to
                ' 3.
                AddHISData(&H0, sMsg)
                AddHISData(&H1, sMsg)
                AddHISData(&H2, sMsg)
                AddHISData(&H3, sMsg)
            End If
            MainForm.RestartTime = Nothing

            If aryAlarms Is Nothing Then Exit Sub
            ' Every row's Index is passed, whether or not the row is selected.
            For i = 0 To UBound(aryAlarms)
                MoveCurrentToHistory(iUnit, CInt(aryAlarms(i).Index))
            Next i

            ' ibegin is not reset here. If the list now has twelve rows or fewer, the grid starts
            ' at row 0; otherwise FillInTable clamps ibegin.
            FillData()
            FillInTable()
        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-cmdAckAll")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Rereads and repaints in one step; Load, the timer and unit changes all use it.
    ''' </summary>
    Private Sub UpdateCurrentAlarms()

        Try
            FillData()
            FillInTable()

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-UpdataCurrentAlarms")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub
    ''' <summary>
    ''' Stops the periodic refresh before the form goes away.
    ''' </summary>
    Private Sub frmAlarmCurrent_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            Timer1.Enabled = False

        Catch ex As Exception
            MsgBox((ex.Message & vbCrLf & vbCrLf & ex.StackTrace), MsgBoxStyle.Critical, "ERROR:AlarmCurrent-Closing")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        Finally
            'nop
        End Try

    End Sub

    ''' <summary>
    ''' Periodic refresh. TimerFlag makes a nested tick return at once, and it is cleared after the
    ''' Try, so it is released even when the refresh fails. The title is painted before the reread,
    ''' so it shows the loop name from the previous read.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick

        Try
            If TimerFlag = True Then
                Exit Sub
            End If
            TimerFlag = True
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.INFO, LogTargets.ALL, "frmAlarmCurrent Timer Tick")
            SetupPanel4()
            UpdateCurrentAlarms()
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.INFO, LogTargets.ALL, "frmAlarmCurrent Timer Tick Exit")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:AlarmCurrent-Timer")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.ERR, LogTargets.ALL, (ex.Message & ex.StackTrace))
        End Try
        TimerFlag = False

    End Sub

    ''' <summary>
    ''' The timer runs only while this form is the active window; Deactivate and Closing stop it.
    ''' </summary>
    Private Sub frmAlarmCurrent_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.INFO, LogTargets.ALL, "frmAlarmCurrent Activate")
        Timer1.Enabled = True
    End Sub

    Private Sub frmAlarmCurrent_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Deactivate
        Timer1.Enabled = False
    End Sub

#Region "Getter Functions"

    ''' <summary>
    ''' Maps grid rows 0 to 11 to their row buttons. Any other number gives Nothing, and every
    ''' caller checks for it.
    ''' </summary>
    Private Function GetButton(ByVal Index As Integer) As System.Windows.Forms.Button
        Select Case Index
            Case 0
                Return (Button1)
            Case 1
                Return (Button2)
            Case 2
                Return (Button3)
            Case 3
                Return (Button4)
            Case 4
                Return (Button5)
            Case 5
                Return (Button6)
            Case 6
                Return (Button7)
            Case 7
                Return (Button8)
            Case 8
                Return (Button9)
            Case 9
                Return (Button10)
            Case 10
                Return (Button11)
            Case 11
                Return (Button12)
            Case Else


        End Select
        Return (Nothing)
    End Function

    ''' <summary>
    ''' Same row mapping for the loop-name labels.
    ''' </summary>
    Private Function GetLpName(ByVal Index As Integer) As System.Windows.Forms.Label
        Select Case Index
            Case 0
                Return (lblLpN1)
            Case 1
                Return (lblLpN2)
            Case 2
                Return (lblLpN3)
            Case 3
                Return (lblLpN4)
            Case 4
                Return (lblLpN5)
            Case 5
                Return (lblLpN6)
            Case 6
                Return (lblLpN7)
            Case 7
                Return (lblLpN8)
            Case 8
                Return (lblLpN9)
            Case 9
                Return (lblLpN10)
            Case 10
                Return (lblLpN11)
            Case 11
                Return (lblLpN12)
            Case Else

        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Same row mapping for the time labels.
    ''' </summary>
    Private Function GetTime(ByVal Index As Integer) As System.Windows.Forms.Label
        Select Case Index
            Case 0
                Return (lblTm1)
            Case 1
                Return (lblTm2)
            Case 2
                Return (lblTm3)
            Case 3
                Return (lblTm4)
            Case 4
                Return (lblTm5)
            Case 5
                Return (lblTm6)
            Case 6
                Return (lblTm7)
            Case 7
                Return (lblTm8)
            Case 8
                Return (lblTm9)
            Case 9
                Return (lblTm10)
            Case 10
                Return (lblTm11)
            Case 11
                Return (lblTm12)
            Case Else

        End Select
        Return (Nothing)


    End Function
    ''' <summary>
    ''' Same row mapping for the description labels.
    ''' </summary>
    Private Function GetDesc(ByVal Index As Integer) As System.Windows.Forms.Label
        Select Case Index
            Case 0
                Return (lblDes1)
            Case 1
                Return (lblDes2)
            Case 2
                Return (lblDes3)
            Case 3
                Return (lblDes4)
            Case 4
                Return (lblDes5)
            Case 5
                Return (lblDes6)
            Case 6
                Return (lblDes7)
            Case 7
                Return (lblDes8)
            Case 8
                Return (lblDes9)
            Case 9
                Return (lblDes10)
            Case 10
                Return (lblDes11)
            Case 11
                Return (lblDes12)
            Case Else

        End Select
        Return (Nothing)

    End Function
    ''' <summary>
    ''' Same row mapping for the status labels.
    ''' </summary>
    Private Function GetStatus(ByVal Index As Integer) As System.Windows.Forms.Label
        Select Case Index
            Case 0
                Return (lblSt1)
            Case 1
                Return (lblSt2)
            Case 2
                Return (lblSt3)
            Case 3
                Return (lblSt4)
            Case 4
                Return (lblSt5)
            Case 5
                Return (lblSt6)
            Case 6
                Return (lblSt7)
            Case 7
                Return (lblSt8)
            Case 8
                Return (lblSt9)
            Case 9
                Return (lblSt10)
            Case 10
                Return (lblSt11)
            Case 11
                Return (lblSt12)
            Case Else

        End Select
        Return (Nothing)

    End Function

#End Region

    ''' <summary>
    ''' Each ButtonN click passes row N - 1, which matches GetButton.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        AlarmBtnHandler(0)
    End Sub

    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        AlarmBtnHandler(9)
    End Sub

    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click
        AlarmBtnHandler(10)
    End Sub

    Private Sub Button12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button12.Click
        AlarmBtnHandler(11)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        AlarmBtnHandler(1)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        AlarmBtnHandler(2)
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        AlarmBtnHandler(3)
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        AlarmBtnHandler(4)
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        AlarmBtnHandler(5)
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        AlarmBtnHandler(6)
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        AlarmBtnHandler(7)
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        AlarmBtnHandler(8)
    End Sub

    ''' <summary>
    ''' Called when the displayed unit changes. If that unit's controller reports OITLocked, the
    ''' form closes and the main form switches to screen 0. Otherwise the view moves to the new unit
    ''' and is reread, and the title is painted after the read so it shows the new loop name. ibegin
    ''' is kept, and FillInTable clamps it.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)

        If objController(NewUnit).OITLocked Then
            Me.Close()
            MainForm.ChangeScreen(0)
        Else
            iUnit = NewUnit
            ' A single-loop view moves to loop 0. The all-loops value &HFF is kept.
            If iLoop <> &HFF Then iLoop = 0
            UpdateCurrentAlarms()
            SetupPanel4()
        End If

    End Sub

End Class
