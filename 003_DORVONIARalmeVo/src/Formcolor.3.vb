Imports B310CTRL


Partial Public Class Formcolor
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Runs InitDisplay once when the form loads. An exception during setup is shown in a critical
    ''' message box and then logged with its stack trace, and the form stays open. Every handler
    ''' here follows the same rule: logging is skipped entirely while EvLogger is Nothing.
    ''' </summary>
    Private Sub Formcolor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitDisplay()
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.ALL, "formColor Load")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:FormColor-Load")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the fixed ten-row grid and the column headers. It must run before the timer or any
    ''' click touches the rows, because both read the Tag values set here. Rows are reached only
    ''' through the Get* index functions, so the 0 to 9 loop bounds must stay inside the range those
    ''' functions map.
    ''' </summary>
    Public Sub InitDisplay()
        '******************************************************
        '* Initialize the Forms position
        '******************************************************
        PositionScreen(Me)

        ' The form and Panel1 both take clrFormBack, so the panel holding the rows blends into the
        ' form.
        Me.BackColor = clrFormBack
        Panel1.BackColor = clrFormBack

        ' Each pass resets one row: its button and six labels are blanked and given the same font,
        ' alignment and default colors.
        For iLooper As Integer = 0 To 9
            Dim newButton As Button
            Dim newPVLabel As Label
            Dim newSPLabel As Label
            Dim newOULabel As Label
            Dim newCMLabel As Label
            Dim newUNLabel As Label
            Dim newCasLabel As Label

            'Set the Properties for the Command buttons
            newButton = GetButton(iLooper)
            newButton.Text = ""
            ' A Tag of 255 marks the row as holding no loop. LoopButtonClick treats a 255 button
            ' as a request to add a loop, and SetAlarmButton skips the alarm lookup for it.
            newButton.Tag = 255
            newButton.TextAlign = ContentAlignment.MiddleCenter
            newButton.BackColor = clrCmdBack
            newButton.ForeColor = clrCmdFore
            newButton.Font = sFont

            'Set the properties for the PV Label
            newPVLabel = GetPVLabel(iLooper)
            newPVLabel.Text = ""
            newPVLabel.TextAlign = ContentAlignment.MiddleCenter
            newPVLabel.Font = sFont
            newPVLabel.BackColor = clrTextDefaultBack
            newPVLabel.ForeColor = clrTextDefaultFore
            ' Labels carry the same 255 marker in Tag. Label_Click reads a label's Tag as the loop
            ' number it passes to CallGauge.
            newPVLabel.Tag = 255

            'Set the properties for the SP Label
            newSPLabel = GetSPLabel(iLooper)
            newSPLabel.Text = ""
            newSPLabel.TextAlign = ContentAlignment.MiddleCenter
            newSPLabel.Font = sFont
            newSPLabel.BackColor = clrTextDefaultBack
            newSPLabel.ForeColor = clrTextDefaultFore
            newSPLabel.Tag = 255

            'Set the properties for the OU Label
            newOULabel = GetOULabel(iLooper)
            newOULabel.Text = ""
            newOULabel.TextAlign = ContentAlignment.MiddleCenter
            newOULabel.Font = sFont
            newOULabel.BackColor = clrTextDefaultBack
            newOULabel.ForeColor = clrTextDefaultFore
            newOULabel.Tag = 255

            'Set the Properties for the CM Label
            newCMLabel = GetCMLabel(iLooper)
            newCMLabel.Text = ""
            newCMLabel.TextAlign = ContentAlignment.MiddleCenter
            newCMLabel.Font = sFont
            newCMLabel.BackColor = clrTextDefaultBack
            newCMLabel.ForeColor = clrTextDefaultFore
            newCMLabel.Tag = 255


            'Set the Properties for the units Label
            newUNLabel = GetUNLabel(iLooper)
            newUNLabel.Text = ""
            newUNLabel.TextAlign = ContentAlignment.MiddleCenter
            newUNLabel.Font = sFont
            newUNLabel.BackColor = clrTextDefaultBack
            newUNLabel.ForeColor = clrTextDefaultFore
            newUNLabel.Tag = 255

            'Set the Properties for the Cas Label
            newCasLabel = GetCasLabel(iLooper)
            newCasLabel.Text = ""
            newCasLabel.TextAlign = ContentAlignment.MiddleCenter
            newCasLabel.Font = sFont
            newCasLabel.BackColor = clrTextDefaultBack
            newCasLabel.ForeColor = clrTextDefaultFore
            newCasLabel.Tag = 255

        Next

        'Set the header default values
        lblLpName.Text = RM.Rs("LPNM")
        lblLpName.TextAlign = ContentAlignment.MiddleCenter
        lblLpName.Font = sFont
        lblLpName.BackColor = Color.LightBlue
        lblLpName.ForeColor = Color.Black

        lblPV.Text = RM.Rs("PV")
        lblPV.TextAlign = ContentAlignment.MiddleCenter
        lblPV.Font = sFont
        lblPV.BackColor = Color.LightBlue
        lblPV.ForeColor = Color.Black

        lblSP.Text = RM.Rs("SP")
        lblSP.TextAlign = ContentAlignment.MiddleCenter
        lblSP.Font = sFont
        lblSP.BackColor = Color.LightBlue
        lblSP.ForeColor = Color.Black

        lblOU.Text = RM.Rs("OUT")
        lblOU.TextAlign = ContentAlignment.MiddleCenter
        lblOU.Font = sFont
        lblOU.BackColor = Color.LightBlue
        lblOU.ForeColor = Color.Black

        lblCM.Text = RM.Rs("MODE")
        lblCM.TextAlign = ContentAlignment.MiddleCenter
        lblCM.Font = sFont
        lblCM.BackColor = Color.LightBlue
        lblCM.ForeColor = Color.Black

        lblUN.Text = RM.Rs("UNITS")
        lblUN.TextAlign = ContentAlignment.MiddleCenter
        lblUN.Font = sFont
        lblUN.BackColor = Color.LightBlue
        lblUN.ForeColor = Color.Black

        lblCas.Text = RM.Rs("CASC")
        lblCas.TextAlign = ContentAlignment.MiddleCenter
        lblCas.Font = sFont
        lblCas.BackColor = Color.LightBlue
        lblCas.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Every row button and row label click ends up here. Index is the zero-based row, 0 to 9. The
    ''' row button's Tag decides the action: a loop number opens that loop's gauge, and 255 starts
    ''' adding a loop. For example, a click on row 3 whose button Tag is 12 calls CallGauge(12).
    ''' </summary>
    Private Sub LoopButtonClick(ByVal Index As Integer)
        '************************************
        '* Find out if the loop is defined
        '   and if not the create it
        '   Send control to frmPid
        '   Throw our screen declaration
        '************************************
        Dim myBtn As Button
        ' Starts at 255, so a missing button counts as an empty row.
        Dim iLoopNum As Integer = 255

        ' Privilege levels are compared as integers. Any level numerically greater than OPER ends
        ' the click with no action.
        If Globals.CurrentPrivilegeLevel > Globals.PL_OPER Then Exit Sub

        ' From here on, any exception is caught, shown and logged, the same as in the other
        ' handlers in this form.
        Try
            ' Not binds tighter than Or, so this exits when the controller is inactive or when its
            ' OIT lock is set.
            If Not Globals.objController(Globals.UnitNumber).Active Or Globals.objController(Globals.UnitNumber).OITLocked Then Exit Sub

            myBtn = GetButton(Index)
            ' The button's Tag holds the loop number shown on that row. Any other value, such as
            ' 255, leads to the add-loop path below.
            If Not (myBtn Is Nothing) Then iLoopNum = CType(myBtn.Tag, Integer)

            '****** Seck if we need to create or select the loop *******************
            If ((iLoopNum = 255) And (CurrentPrivilegeLevel > Globals.PL_SUPV)) Then Exit Sub

            '****** Set a global that we exited a screen so it gets closed
            Globals.CurrentScreen = -1

            ' An empty row reaches here only when the level is not above SUPER. AddLoop then looks
            ' for a free slot itself, so it may still refuse.
            If iLoopNum = 255 Then
                AddLoop()
            Else
                ' Rows holding a loop hand the stored loop number to the main form to open its
                ' gauge.
                Globals.MainForm.CallGauge(iLoopNum)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - LoopButtonClick")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Classifies one loop slot. It returns False for numbers outside 0 to 31, True for an inactive
    ''' slot, False for an active loop of type LCS, and True for any other active loop.
    ''' </summary>
    Private Function IsNextRecord(ByVal iLoopNum As Integer) As Boolean
        'We've cycled all the way thru so go to the page that has the add record button.
        Dim bGetNext As Boolean = False
        Try
            Dim IsLoopLCSLayer As Integer = 0

            ' Range guard: slots run 0 to 31, the same range AddLoop scans.
            If iLoopNum > 31 Then Return bGetNext
            If iLoopNum < 0 Then Return bGetNext

            ' If the goLoops entry is Nothing, reading Active throws. The catch then shows a
            ' message and the function returns False, because bGetNext is never changed.
            If Not Globals.goLoops(Globals.UnitNumber, iLoopNum).Active Then
                If iLoopNum > 31 Then
                    bGetNext = False
                Else
                    bGetNext = True
                End If
            Else
                'Now check if the loop is Not in LCS Layer, pg 1 and it's an LCS loop..
                If Globals.goLoops(Globals.UnitNumber, iLoopNum).LoopType = clsB310Loop.LpType.LCS Then
                    ' Active LCS loops make the function return False.
                    bGetNext = False
                Else
                    ' Active loops of any other type make the function return True.
                    bGetNext = True
                End If
            End If

        Catch ex As Exception
            ' After an exception the result stays at its initial False.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - FillTable2")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try

        Return bGetNext
    End Function

    ''' <summary>
    ''' Copies the Tag of the first child control of Panel1.Controls(iOld) onto the first child of
    ''' Panel1.Controls(iNew). Both indexes follow Panel1's control order, so reordering controls in
    ''' the designer changes which rows are touched. A negative iNew is ignored. An out-of-range
    ''' iOld throws, and the catch shows and logs it.
    ''' </summary>
    Private Sub MoveRecordUp(ByVal iOld As Integer, ByVal iNew As Integer)
        Dim iLoopCntr As Integer = 0

        Try
            If iNew < 0 Then Exit Sub
            Panel1.Controls(iNew).Controls(iLoopCntr).Tag = Panel1.Controls(iOld).Controls(iLoopCntr).Tag
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - MoveRecordUp")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Scrolls the table down one row. iRec is the index of the top displayed row. It is saved in
    ''' MainForm.TopLoopNum for the current unit so the position is kept per unit.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        '************************************
        '* Scroll down one record
        '************************************
        Try
            ' Any scroll counts as operator activity and resets the log-off counter.
            Globals.LogOffTimer = 0
            iRec += 1
            ' Clamps so the last of the ten rows never passes the end of the list. For example,
            ' with iNumDispLps at 14 the limit is 5, so an iRec of 5 goes to 6 and is pulled back
            ' to 5.
            If iRec > (iNumDispLps - 9) Then iRec = (iNumDispLps - 9)
            ' Hard cap: with ten rows, a top row of 22 puts the last row at 31, the highest slot
            ' AddLoop scans.
            If (iRec > 22) Then iRec = 22
            If iRec < 0 Then iRec = 0

            Globals.MainForm.TopLoopNum(Globals.UnitNumber) = iRec

            ' Redraws the rows from the new top position.
            FillTable(Globals.UnitNumber)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - CmdScrollDown")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Scrolls the table up one row. iRec is kept at 0 or above, then stored and redrawn the same
    ''' way as in cmdDown_Click.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        '************************************
        '* Scroll up one record
        '************************************
        Try
            Globals.LogOffTimer = 0
            ' Decrements only while positive, so the top row index never goes below 0.
            If iRec > 0 Then
                iRec -= 1
            Else
                iRec = 0
            End If

            ' Saves the position per unit so the same top row comes back later.
            Globals.MainForm.TopLoopNum(Globals.UnitNumber) = iRec

            FillTable(Globals.UnitNumber)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - CmdScrollUp")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer while closing so no tick refreshes a form that is going away.
    ''' </summary>
    Private Sub Formcolor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.ALL, "formColor Closing")
            Timer1.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - FormColor-Closing")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

#Region "Form Events"
    ''' <summary>
    ''' The periodic refresh reloads loop data and redraws the table. Error message boxes here pump
    ''' messages, so another Tick can arrive while one is still running. TimerFlag makes that later
    ''' tick return at once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '************************************
        '* If we already have a thread in here then
        '	just leave
        '************************************
        Try
            ' A tick that finds the flag set exits before the reset at the end, leaving the
            ' running tick to clear the flag.
            If TimerFlag Then Exit Sub

            TimerFlag = True
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.ALL, "formColor Timer Tick")

            ' FillLoops runs before FillTable on each tick. The scroll buttons call only
            ' FillTable.
            FillLoops(Globals.UnitNumber)
            FillTable(Globals.UnitNumber)

            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.ALL, "formColor Timer Tick Exit")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:Color-Timer")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        End Try

        ' The reset is outside the Try, so the flag clears after a caught error as well as after a
        ' normal pass.
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' Colors the ten row buttons. Empty rows and rows with no unacknowledged alarm get the command
    ''' colors, with gray text while the OIT lock is set. Rows with an unacknowledged alarm get the
    ''' alarm colors whether or not the lock is set. iUnt picks the alarm table's unit, while the
    ''' lock is always read from Globals.UnitNumber.
    ''' </summary>
    Private Sub SetAlarmButton(ByVal iUnt As Integer)
        Dim iLoop As Integer = 0
        Dim myBtn As Button
        Dim iLooper As Integer = 255

        Try

            For iLoop = 0 To 9
                myBtn = GetButton(iLoop)
                ' The Tag is the loop number, or 255 for an empty row. The loop stays within 0 to
                ' 9, so GetButton always returns a control here.
                iLooper = CType(myBtn.Tag, Integer)
                If (iLooper = 255) Then
                    myBtn.BackColor = clrCmdBack
                    If (Globals.objController(Globals.UnitNumber).OITLocked) Then
                        myBtn.ForeColor = Color.LightGray
                    Else
                        myBtn.ForeColor = clrCmdFore
                    End If
                Else
                    ' gAlmActive is indexed by unit and loop number. For example, row 0 tagged 7
                    ' checks gAlmActive(iUnt, 7).
                    If gAlmActive(iUnt, iLooper).UnAckAlarm Then
                        myBtn.BackColor = clrAlmCmdBack
                        myBtn.ForeColor = clrAlmCmdFore
                    Else
                        myBtn.BackColor = clrCmdBack
                        If (Globals.objController(Globals.UnitNumber).OITLocked) Then
                            myBtn.ForeColor = Color.LightGray
                        Else
                            myBtn.ForeColor = clrCmdFore
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:FrmColor-SetAlarmButton")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the unit and starts the timer only when bHasHdw is set. Deactivate and Closing
    ''' both disable the timer, so ticks run only while the form is active.
    ''' </summary>
    Private Sub Formcolor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If bHasHdw Then
                ChangeUnitUpdate(Globals.UnitNumber)
                Timer1.Enabled = True
                Timer1.Start()
            End If
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.ALL, "formColor Activate")
        Catch ex As Exception
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
#End Region


    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub pnl_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.Click
        MsgBox("panel = ")
    End Sub

    ''' <summary>
    ''' Reads the loop number from the clicked label's Tag and opens its gauge. Labels whose names
    ''' begin with lblOVCasca are ignored.
    ''' </summary>
    Private Sub Label_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim LoopNum As Integer = 255
        Dim LblName As String

        LoopNum = CInt(CType(sender, Label).Tag)
        ' Mid is 1-based, so this takes the first ten characters. sender is typed Object, so Name
        ' is resolved late-bound at run time.
        LblName = Mid(sender.Name, 1, 10)
        If (LblName = "lblOVCasca") Then Exit Sub
        Globals.MainForm.CallGauge(LoopNum)

    End Sub

    ''' <summary>
    ''' Stops refreshing as soon as another window takes focus. Activated restarts the timer when
    ''' the form comes back.
    ''' </summary>
    Private Sub Formcolor_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Timer1.Enabled = False
        If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.ALL, "formColor DeActivate")
    End Sub

    ''' <summary>
    ''' Finds the first free loop slot for the current unit and opens the add-loop dialog for it. If
    ''' no slot is free, it tells the operator and returns without opening the dialog.
    ''' </summary>
    Private Sub AddLoop()
        '******************************************************
        '* Users wants to add a loop so open a request screen
        '******************************************************
        Dim newLoop As frmAddLoop
        Dim iLooper As Integer
        Dim EmptyLoop As Integer = -1

        ' Opening the add dialog counts as activity, so the log-off counter restarts.
        LogOffTimer = 0
        'Find a "open" loop record to add
        For iLooper = 0 To 31
            ' Slots that are Nothing are skipped. The first slot that exists and is inactive wins.
            ' For example, with slots 0 to 4 active and slot 5 inactive, EmptyLoop becomes 5.
            If Not goLoops(Globals.UnitNumber, iLooper) Is Nothing Then
                If Not (goLoops(Globals.UnitNumber, iLooper).Active) Then
                    EmptyLoop = iLooper
                    Exit For
                End If
            End If
        Next

        ' EmptyLoop stays -1 only when none of the 32 slots is free.
        If EmptyLoop = -1 Then
            MsgBox("Un-able to add another loop.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        'Add a loops
        newLoop = New frmAddLoop
        ' The dialog is given the unit and slot before it is shown, so it opens on the chosen
        ' record.
        newLoop.Visible = False
        newLoop.Unit = Globals.UnitNumber
        newLoop.LoopNum = EmptyLoop
        ' ShowDialog blocks until the dialog closes. The screen caption is switched before it
        ' opens and set back to the main caption after it returns.
        MainForm.ChangeScreenDisp(RM.Rs("USRSC"))
        newLoop.ShowDialog()
        MainForm.ChangeScreenDisp(RM.Rs("MAIN"))
        newLoop.Dispose()

    End Sub

    ''' <summary>
    ''' Maps a zero-based row index to its designer button, btn1 to btn10. Any other index returns
    ''' Nothing, which LoopButtonClick checks for.
    ''' </summary>
    Private Function GetButton(ByVal Index As Integer) As Button
        Select Case Index
            Case 0
                Return btn1
            Case 1
                Return btn2
            Case 2
                Return btn3
            Case 3
                Return btn4
            Case 4
                Return btn5
            Case 5
                Return btn6
            Case 6
                Return btn7
            Case 7
                Return btn8
            Case 8
                Return btn9
            Case 9
                Return btn10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps row 0 to 9 to the PV labels lblPV1 to lblPV10, and returns Nothing outside that range.
    ''' </summary>
    Private Function GetPVLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblPV1
            Case 1
                Return lblPV2
            Case 2
                Return lblPV3
            Case 3
                Return lblPV4
            Case 4
                Return lblPV5
            Case 5
                Return lblPV6
            Case 6
                Return lblPV7
            Case 7
                Return lblPV8
            Case 8
                Return lblPV9
            Case 9
                Return lblPV10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps row 0 to 9 to the SP labels, and returns Nothing outside that range.
    ''' </summary>
    Private Function GetSPLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblSP1
            Case 1
                Return lblSP2
            Case 2
                Return lblSP3
            Case 3
                Return lblSP4
            Case 4
                Return lblSP5
            Case 5
                Return lblSP6
            Case 6
                Return lblSP7
            Case 7
                Return lblSP8
            Case 8
                Return lblSP9
            Case 9
                Return lblSP10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps row 0 to 9 to the OU labels, and returns Nothing outside that range.
    ''' </summary>
    Private Function GetOULabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblOU1
            Case 1
                Return lblOU2
            Case 2
                Return lblOU3
            Case 3
                Return lblOU4
            Case 4
                Return lblOU5
            Case 5
                Return lblOU6
            Case 6
                Return lblOU7
            Case 7
                Return lblOU8
            Case 8
                Return lblOU9
            Case 9
                Return lblOU10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps row 0 to 9 to the CM labels, and returns Nothing outside that range.
    ''' </summary>
    Private Function GetCMLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblCM1
            Case 1
                Return lblCM2
            Case 2
                Return lblCM3
            Case 3
                Return lblCM4
            Case 4
                Return lblCM5
            Case 5
                Return lblCM6
            Case 6
                Return lblCM7
            Case 7
                Return lblCM8
            Case 8
                Return lblCM9
            Case 9
                Return lblCM10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps row 0 to 9 to the units labels, and returns Nothing outside that range.
    ''' </summary>
    Private Function GetUNLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblUN1
            Case 1
                Return lblUN2
            Case 2
                Return lblUN3
            Case 3
                Return lblUN4
            Case 4
                Return lblUN5
            Case 5
                Return lblUN6
            Case 6
                Return lblUN7
            Case 7
                Return lblUN8
            Case 8
                Return lblUN9
            Case 9
                Return lblUN10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps row 0 to 9 to the cascade labels, and returns Nothing outside that range.
    ''' </summary>
    Private Function GetCasLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblCas1
            Case 1
                Return lblCas2
            Case 2
                Return lblCas3
            Case 3
                Return lblCas4
            Case 4
                Return lblCas5
            Case 5
                Return lblCas6
            Case 6
                Return lblCas7
            Case 7
                Return lblCas8
            Case 8
                Return lblCas9
            Case 9
                Return lblCas10
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Button names are one-based while row indexes are zero-based: btn1 is row 0.
    ''' </summary>
    Private Sub btn1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1.Click
        LoopButtonClick(0)
    End Sub

    ''' <summary>
    ''' btn10 is the last row, index 9.
    ''' </summary>
    Private Sub btn10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn10.Click
        LoopButtonClick(9)
    End Sub

    Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub btn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub btn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub btn5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub btn6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub btn7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub btn8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub btn9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn9.Click
        LoopButtonClick(8)
    End Sub

    ''' <summary>
    ''' Clicking a row's mode label acts exactly like clicking that row's button, so a loop can be
    ''' opened from either.
    ''' </summary>
    Private Sub lblCM1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblCM10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM10.Click
        LoopButtonClick(9)
    End Sub

    Private Sub lblCM2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblCM3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblCM4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblCM5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblCM6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblCM7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblCM8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblCM9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCM9.Click
        LoopButtonClick(8)
    End Sub

    ''' <summary>
    ''' Output labels forward to the same row handler as the button.
    ''' </summary>
    Private Sub lblOU1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblOU10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU10.Click
        LoopButtonClick(9)
    End Sub

    Private Sub lblOU2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblOU3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblOU4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblOU5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblOU6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblOU7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblOU8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblOU9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOU9.Click
        LoopButtonClick(8)
    End Sub

    ''' <summary>
    ''' Process value labels forward to the same row handler as the button.
    ''' </summary>
    Private Sub lblPV1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblPV10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV10.Click
        LoopButtonClick(9)
    End Sub

    Private Sub lblPV2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblPV3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblPV4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblPV5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblPV6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblPV7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblPV8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblPV9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPV9.Click
        LoopButtonClick(8)
    End Sub

    ''' <summary>
    ''' The first row's setpoint label also forwards to row 0.
    ''' </summary>
    Private Sub lblSP1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSP1.Click
        LoopButtonClick(0)
    End Sub


End Class
