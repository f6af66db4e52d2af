' Shows a touch-screen numeric keypad that edits one value for a unit and loop, then sends that
' value to the matching change routine. Before showing the form, the caller passes context through
' the public setters: the master control to update, the caption and starting value, the unit and
' loop, which item to change, the pump flag, the clamp limits and the cascade range. On load the
' form builds its keypad and side buttons in code and lays out the labels. Every button shares one
' click handler, which switches on the button text. OK validates and clamps the entry, copies it
' to the master control, dispatches on the change item and closes; Cancel closes without changes.
Imports B310CTRL

Public Class frmInNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button colours for the keypad and for the OK, Cancel and Clear buttons, applied to ForeColor
    ''' and BackColor as the buttons are built.
    ''' </summary>
    Private clrCmdBack, clrCmdFore As Object
    Private clrCmdSelBack, clrcmdSelFore As Object
    Private clrOKBack, clrOKFore As Object
    Private clrCancelBack, clrCancelFore As Object
    Private clrClearBack, clrClearFore As Object
    ''' <summary>
    ''' Button captions by position. Entries 0-11 fill the keypad grid in FillButtons and entries
    ''' 12-15 fill the right-hand column in FillSPButtons. The click handler recognises buttons by
    ''' this text, so changing a caption changes what the button does.
    ''' </summary>
    Private sNum(15) As String
    Private sFont As System.Drawing.Font
    ''' <summary>
    ''' Layout cursor shared by FillButtons, FillSPButtons and FillLabel. Each resets it before use,
    ''' so their call order does not affect positions.
    ''' </summary>
    Private m_Location As Point
    Private m_Control As System.Windows.Forms.Control
    Private m_ValueString As String
    Private m_LabelString As String
    ''' <summary>
    ''' Stays 0 until the first digit or +/- press. That press clears the preloaded value, so typing
    ''' replaces the value instead of appending to it.
    ''' </summary>
    Private m_FirstTime As Integer
    Private m_Unit As Integer
    Private m_Loop As Integer
    ''' <summary>
    ''' Selects which change routine OK calls. A code with no matching Case still updates the master
    ''' control and closes the dialog.
    ''' </summary>
    Private m_iChangeItem As Integer
    Private m_bIsPump As Boolean

    Private m_sLpName As String         'holds the loop name from the calling proceedure.
    Private m_ICascade As Integer = -1  'Index of the cascade Controller assigned priorly
    Private m_HighLim As Double = -1    'High limit that can be input for display on User Interface.
    Private m_LowLim As Double = -1     'Low limit ...
    Private m_CascMin As Double         'Cascade outpu range minimum.  NOT SCALED!
    Private m_CascMax As Double         'Cascade outpu range maximum.  NOT SCALED!

    ''' <summary>
    ''' Order matters: LoadNumberFile must fill sNum before the buttons take their captions.
    ''' FillLabel reads the values from SetExistingValue and SetUnitLoop, so those setters must run
    ''' before the form is shown. Resetting m_FirstTime here makes the first key press replace the
    ''' existing value.
    ''' </summary>
    Private Sub frmInNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            PositionDialog(Me)

            ' Centres the panel in the form; the division gives a Double that VB rounds when it is
            ' stored in the Integer property.
            Panel1.Left = (Me.Width - Panel1.Width) / 2
            Panel1.Top = (Me.Height - Panel1.Height) / 2

            lblRef.Font = sNumInFont
            lblVal.Font = sNumInFont

            LoadNumberFile()
            FillButtons()
            FillSPButtons()
            FillLabel()

            m_FirstTime = 0
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "INNUMBER_Load")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Stacks the loop name, the reference caption and the value box down the panel, each 50 pixels
    ''' narrower than the panel and 25 pixels in from the left. With m_Location.Y at 10, the
    ''' reference caption lands at 10 + 10 + 30 = 50 and the value box at 50 + 30 + 5 = 85, above
    ''' the buttons that start at 140.
    ''' </summary>
    Private Sub FillLabel()

        Try

            Dim iIndex As Integer
            Dim iCounter, iLoopDeviceID As Integer


            iIndex = 0
            iCounter = 0

            iIndex = 12

            m_Location.X = 50
            m_Location.Y = 10

            lblLoopName.Font = sNumInUdlFont
            lblLoopName.Width = Panel1.Width - 50
            lblLoopName.Height = 30
            lblLoopName.TextAlign = ContentAlignment.MiddleCenter
            lblLoopName.Left = 25
            lblLoopName.Top = m_Location.Y

            lblRef.Font = sNumInFont
            lblRef.Width = Panel1.Width - 50
            lblRef.Height = 30
            lblRef.TextAlign = ContentAlignment.MiddleCenter
            lblRef.Left = lblLoopName.Left
            lblRef.Top = m_Location.Y + lblLoopName.Top + lblLoopName.Height

            lblVal.Font = sNumInFont
            lblVal.Width = Panel1.Width - 50
            lblVal.Height = 40
            lblVal.BorderStyle = BorderStyle.Fixed3D
            lblVal.TextAlign = ContentAlignment.MiddleCenter
            lblVal.Left = lblRef.Left
            lblVal.Width = lblRef.Width
            lblVal.Top = lblRef.Top + lblRef.Height + 5
            lblVal.Font = sNumInFont

            'Set the textboxes.
            lblRef.Text = m_LabelString
            lblVal.Text = m_ValueString

            ' The loop name is filled only when Cascade has not set an index; otherwise the text
            ' Cascade wrote is kept. Loops outside 0-31 get an empty name.
            If m_ICascade = -1 Then
                'The cascade controller dropdown list has a negative
                'value, the index is made negative to flag all units of the same type
                'available, else.
                If m_Loop >= 0 And m_Loop < 32 Then
                    lblLoopName.Text = GetLoopName(m_Unit, m_Loop)
                Else
                    lblLoopName.Text = ""
                End If
            End If

            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-FillLabel")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Builds the right-hand column from sNum(12) to sNum(15) at X 325, each button 150x50,
    ''' stepping 64 pixels down from Y 140. OK sits at 140, Cancel at 204, the blank button at 268
    ''' and Clear at 332, which lines Clear up with the bottom keypad row.
    ''' </summary>
    Private Sub FillSPButtons()

        Try

            Dim iIndex As Integer
            Dim iCounter As Integer
            Dim tmpButton As Windows.Forms.Button

            iIndex = 0
            iCounter = 0

            iIndex = 12

            m_Location.X = 325
            m_Location.Y = 140

            For iCounter = 0 To 3
                tmpButton = New Windows.Forms.Button
                tmpButton.Name = "btn" & iIndex
                tmpButton.Text = sNum(iIndex)
                tmpButton.Enabled = True

                tmpButton.Font = sNumInFont

                If iCounter = 0 Then
                    tmpButton.ForeColor = clrOKFore
                    tmpButton.BackColor = clrOKBack
                End If
                If iCounter = 1 Then
                    tmpButton.ForeColor = clrCancelFore
                    tmpButton.BackColor = clrCancelBack
                End If
                If iCounter = 3 Then
                    tmpButton.ForeColor = clrClearFore
                    tmpButton.BackColor = clrClearBack
                End If
                ' The button with the empty caption is hidden but still placed, which keeps Clear
                ' on the fourth row.
                If iCounter = 2 Then
                    tmpButton.Visible = False
                End If

                tmpButton.Width = 150
                tmpButton.Height = 50

                tmpButton.Location = New Point(m_Location.X, m_Location.Y)
                m_Location.Y = m_Location.Y + 64
                AddHandler tmpButton.Click, AddressOf Me.mycmdNumButtonHandler_Click
                ' Buttons go into Panel1, not the form, so their coordinates are relative to the
                ' panel.
                Me.Panel1.Controls.Add(tmpButton)
                iIndex = iIndex + 1
            Next iCounter


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-FillSPButtons")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Lays out sNum(0) to sNum(11) as four rows of three 80x50 buttons. Columns sit at X 25, 119
    ''' and 213 and rows at Y 140, 204, 268 and 332, giving rows of 7 8 9, 4 5 6, 1 2 3 and +/- 0
    ''' point. Button names btn0 to btn11 follow the same index.
    ''' </summary>
    Private Sub FillButtons()

        Try

            Dim iIndex As Integer
            Dim iCounter, iLCounter As Integer
            Dim tmpButton As Windows.Forms.Button

            iLCounter = 0
            iCounter = 0
            iIndex = 0

            iCounter = 0
            m_Location.X = 25
            m_Location.Y = 140

            For iCounter = 0 To 3
                For iLCounter = 0 To 2

                    tmpButton = New Windows.Forms.Button
                    tmpButton.Name = "btn" & iIndex
                    tmpButton.Text = sNum(iIndex)
                    tmpButton.Enabled = True

                    tmpButton.Font = sNumInFont
                    tmpButton.BackColor = clrCmdBack
                    tmpButton.ForeColor = clrCmdFore
                    tmpButton.Width = 80
                    tmpButton.Height = 50

                    tmpButton.Location = New Point(m_Location.X, m_Location.Y)
                    m_Location.X = m_Location.X + 94
                    AddHandler tmpButton.Click, AddressOf Me.mycmdNumButtonHandler_Click
                    Me.Panel1.Controls.Add(tmpButton)
                    iIndex = iIndex + 1
                Next iLCounter

                m_Location.X = 25
                m_Location.Y = m_Location.Y + 64

            Next iCounter


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-FillButtons")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Single click handler for every button, dispatching on the caption. Any exception is shown
    ''' and logged, and the dialog stays open.
    ''' </summary>
    Private Sub mycmdNumButtonHandler_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim mystr, mynum, mychar, newstring As String
            Dim GainValue, nGain As Double
            Dim dNewCascMax, dNewCascMin, dCascGain, dCascOffset As Double
            Dim iNewIntervalValue As Double
            Dim iOldIntervalValue As Integer

            ' The caption, not the button name, identifies the key. A sender that is not a Button
            ' throws here and is caught below.
            Dim ouststr As String = DirectCast(sender, Windows.Forms.Button).Text

            Select Case ouststr
                'Close
                Case "Close"
                    Me.Close()
                'Cancel
                Case "Cancel"
                    Me.Close()

                'OK
                Case "OK"
                    ' An empty value or a lone minus sign fails this check, so the dialog stays
                    ' open for re-entry.
                    If IsNumeric(lblVal.Text) = False Then
                        MsgBox("Input Error - Value is not numeric.  Please re-enter.", MsgBoxStyle.OkOnly, "QUAVOVEX Numeric Input")
                        Exit Sub
                    End If
                    ' A value of -1 in both limits means no clamping. If only one limit is -1,
                    ' TestLimits still uses it as a bound. Example: with limits 0 and 100, an
                    ' entry of 150 is stored as 100.
                    If m_LowLim = -1 And m_HighLim = -1 Then
                        lblVal.Text = lblVal.Text
                    Else
                        'Test to see if the entered value falls within the limits.
                        lblVal.Text = CStr(TestLimits(CDbl(lblVal.Text)))
                    End If

                    'Store the new Value on the masterControl.
                    m_Control.Text = lblVal.Text

                    ' m_Control must already be set by SetMasterCtl. The master control's Text is
                    ' updated before this dispatch, so if a change routine throws, the dialog
                    ' stays open and the master already shows the new value.
                    Select Case m_iChangeItem
                        Case 0
                            If m_bIsPump Then
                                ChangePumpSetPoint(m_Unit, m_Loop, Val(lblVal.Text))
                            Else
                                ChangeSetPoint(m_Unit, m_Loop, Val(lblVal.Text))
                            End If
                        Case 1
                            ChangeSetLowLimit(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 2
                            ChangeSetHighLimit(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 3
                            ChangeDspLowLimit(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 4
                            ChangeDspHighLimit(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 5
                            ' The entry is in seconds and the period is passed in milliseconds. It
                            ' is clamped to 5-60 s for gas loops and 1-60 s for other loops, and
                            ' only a clamped value rewrites the master text. Example: 0.5 on a
                            ' non-gas loop becomes 1000 ms, and the master shows 1.
                            iNewIntervalValue = CDbl(lblVal.Text) * 1000
                            If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_GAS Then
                                '5 - 60
                                If iNewIntervalValue < 5000 Then
                                    iNewIntervalValue = 5000
                                    m_Control.Text = "5"
                                ElseIf iNewIntervalValue > 60000 Then
                                    iNewIntervalValue = 60000
                                    m_Control.Text = "60"
                                End If
                            Else
                                '1-60
                                If iNewIntervalValue < 1000 Then
                                    iNewIntervalValue = 1000
                                    m_Control.Text = "1"
                                ElseIf iNewIntervalValue > 60000 Then
                                    iNewIntervalValue = 60000
                                    m_Control.Text = "60"
                                End If
                            End If
                            ChangePWMPeriod(m_Unit, m_Loop, iNewIntervalValue)
                        Case 6
                            ChangePGain(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 7
                            ChangeIGain(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 8
                            ChangeNormConst(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 9
                            ChangeDeadBand(m_Unit, m_Loop, Val(lblVal.Text))
                        Case 10

                        Case 11

                        Case 22
                            ChangeSensitivity(m_Unit, m_Loop, Val(lblVal.Text))
                            'Cascade Controller Tuning
                        Case 30
                            'Change Minimum Set Point
                            ChangeCascMinSet(m_Unit, m_Loop, Val(lblVal.Text))

                        Case 31
                            ' New cascade minimum: offset is set to the minimum and gain scales
                            ' the span to 0-100, as the cascade screen's save does. Example: min 10,
                            ' max 60 gives offset 10 and gain 2. The maximum comes from m_CascMax,
                            ' so SetCascOut must be called first or a maximum of 0 is used. A span
                            ' under 1 is widened as there (WidenCascSpan): 100 to 100 gives gain 100.
                            dNewCascMin = CDbl(lblVal.Text)
                            dNewCascMax = m_CascMax
                            frmCasc1.WidenCascSpan(dNewCascMin, dNewCascMax)

                            dCascOffset = dNewCascMin
                            dCascGain = 100.0 / (dNewCascMax - dNewCascMin)

                            ChangeCascOffset(m_Unit, m_Loop, dCascOffset)
                            ChangeCascGain(m_Unit, m_Loop, dCascGain)

                        Case 32
                            ChangeCascMaxSet(m_Unit, m_Loop, Val(lblVal.Text))

                        Case 33
                            dNewCascMin = m_CascMin
                            ' Mirror of case 31. The new maximum is paired with the stored
                            ' m_CascMin, so offset stays at the old minimum (99 when widened at the
                            ' top) and the gain changes. Example: min 10, new max 110 gives gain 1.0.
                            dNewCascMax = CDbl(lblVal.Text)
                            frmCasc1.WidenCascSpan(dNewCascMin, dNewCascMax)

                            dCascOffset = dNewCascMin
                            dCascGain = 100.0 / (dNewCascMax - dNewCascMin)

                            ChangeCascOffset(m_Unit, m_Loop, dCascOffset)
                            ChangeCascGain(m_Unit, m_Loop, dCascGain)

                        Case 40
                            'Change ABS Low Limit
                            ChangeAlarmABSLowLimit(m_Unit, m_Loop, Val(lblVal.Text))

                        Case 41
                            'Change ABS High Limit
                            ChangeAlarmABSHighLimit(m_Unit, m_Loop, Val(lblVal.Text))

                        Case 42
                            'Change DEV Low Limit
                            ChangeAlarmDEVLowLimit(m_Unit, m_Loop, Val(lblVal.Text))

                        Case 43
                            'Change DEV High Limit
                            ChangeAlarmDEVHighLimit(m_Unit, m_Loop, Val(lblVal.Text))

                        Case 50
                            ChangeCO2Multiplier(m_Unit, m_Loop, Val(lblVal.Text))

                        ' The gas mix period is set per unit, so no loop is passed.
                        Case 51
                            'Change the CO2GasMix Period.
                            ChangeGasMixPeriod(m_Unit, Val(lblVal.Text))

                        Case 70
                            'Change the Pump Calibration Value
                            ChangePumpCalibration(m_Unit, m_Loop, Val(lblVal.Text))

                    End Select
                    ' Reached for every change item, including codes with no matching Case, so OK
                    ' always closes the dialog unless an exception occurred.
                    Me.Close()
                'clear
                Case "Clear"
                    lblVal.Text = ""
                'plus or minus sign
                Case "+/-"
                    mychar = "-"
                    mystr = ""
                    newstring = ""
                    ' The first press clears the starting value, so +/- on a preloaded 12 gives -
                    ' rather than -12. Later presses toggle the leading minus: 5 becomes -5, and
                    ' -5 becomes 5.
                    If m_FirstTime = 0 Then
                        m_FirstTime = m_FirstTime + 1
                        lblVal.Text = ""
                    End If
                    mystr = lblVal.Text
                    If mystr = "" Then
                        newstring = "-"
                    Else
                        If Mid(mystr, 1, 1) = "-" Then
                            newstring = Mid(mystr, 2)
                        Else
                            newstring = "-" & mystr
                        End If
                    End If
                    lblVal.Text = newstring

                Case Else
                    ' Appends the pressed digit or point and keeps the result only if it is still
                    ' numeric, so a second decimal point is dropped. A leading point is padded to
                    ' 0. and a leading -. becomes -0., so pressing . after - gives -0.
                    If m_FirstTime = 0 Then
                        m_FirstTime = m_FirstTime + 1
                        lblVal.Text = ""
                    End If
                    mynum = lblVal.Text & DirectCast(sender, Windows.Forms.Button).Text
                    If Mid(mynum, 1, 1) = "." Then
                        mynum = "0" & mynum
                    ElseIf Mid(mynum, 1, 2) = "-." Then
                        mynum = "-0" & Mid(mynum, 2, Len(mynum) - 1)
                    End If
                    If IsNumeric(mynum) Then
                        lblVal.Text = mynum
                    End If
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "INNUMBER_Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Captions are fixed in code. Entry 14 is empty, and FillSPButtons hides its button.
    ''' </summary>
    Private Sub LoadNumberFile()
        Try

            sNum(0) = "7"
            sNum(1) = "8"
            sNum(2) = "9"
            sNum(3) = "4"
            sNum(4) = "5"
            sNum(5) = "6"
            sNum(6) = "1"
            sNum(7) = "2"
            sNum(8) = "3"
            sNum(9) = "+/-"
            sNum(10) = "0"
            sNum(11) = "."
            sNum(12) = "OK"
            sNum(13) = "Cancel"
            sNum(14) = ""
            sNum(15) = "Clear"

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-LoadNumberFile")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Stores the control whose Text receives the accepted value on OK; this must be called before
    ''' the user can press OK.
    ''' </summary>
    Public Sub SetMasterCtl(ByVal x As System.Windows.Forms.Control)
        Try

            m_Control = x

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-SetMasterCtl")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' x is the caption shown above the value and y is the starting value. FillLabel reads both
    ''' during Load, so call this before showing the form.
    ''' </summary>
    Public Sub SetExistingValue(ByVal x As String, ByVal y As String)
        Try

            m_ValueString = y
            m_LabelString = x

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-SetExistingValue")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The unit and loop are passed to every change routine, and FillLabel uses them to look up the
    ''' loop name.
    ''' </summary>
    Public Sub SetUnitLoop(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Try

            m_Unit = iUnit
            m_Loop = iLoop

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-SetUnitLoop")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Public Sub SetChangeItem(ByVal iChg As Integer)
        Try

            m_iChangeItem = iChg

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-SetChangeItem")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' When set, change item 0 calls ChangePumpSetPoint instead of ChangeSetPoint.
    ''' </summary>
    Public Sub IsPump(ByVal bValue As Boolean)
        Try
            m_bIsPump = bValue
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-IsPump")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' With any idx other than -1, FillLabel leaves the loop name alone, so s stays whether this
    ''' runs before or after Load.
    ''' </summary>
    Public Sub Cascade(ByVal idx As Integer, ByVal s As String)
        m_ICascade = idx
        lblLoopName.Text = s
    End Sub

    ''' <summary>
    ''' Bounds applied by TestLimits when OK is pressed; leaving both at the default -1 disables
    ''' clamping.
    ''' </summary>
    Public Sub SetLimits(ByVal iLow As Double, ByVal iHigh As Double)
        Try
            m_LowLim = iLow
            m_HighLim = iHigh
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-SetLimits")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Raises the value to the low bound, then lowers it to the high bound, so the high bound wins
    ''' when the bounds are crossed. Example: low 10 and high 5 turn 7 into 10 and then into 5. If
    ''' an exception is caught, the function falls through and returns 0.
    ''' </summary>
    Private Function TestLimits(ByVal dValue As Double) As Double
        Try
            Dim dNewVal As Double

            dNewVal = dValue

            If dNewVal < m_LowLim Then
                dNewVal = m_LowLim
            Else

            End If

            If dNewVal > m_HighLim Then
                dNewVal = m_HighLim
            Else

            End If

            Return dNewVal

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-TestLimits")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Stores the current cascade output range for cases 31 and 33. Each of those cases keeps one
    ''' end from here and replaces the other end with the entry.
    ''' </summary>
    Public Sub SetCascOut(ByVal iMin As Double, ByVal iMax As Double)
        Try
            m_CascMin = iMin
            m_CascMax = iMax
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, 16, "ERROR:InNumber-SetLimits")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub frmInNumber_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub
End Class
