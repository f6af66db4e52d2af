' Shows the alarm summary for one unit as ten rows and colours each row's button by the live alarm
' state of the loop it holds. Each row button's Tag carries a loop number, with 255 marking an
' empty row. SetAlarmButton reads those Tags, checks gAlmActive against the goLoops enable flags,
' and sets alarm or normal colours. Activated runs FillTable2 and SetAlarmButton and starts
' Timer1, which repeats the colouring each tick until VisibleChanged stops it on hide. Clicking a
' row's button or any of its six labels passes that row button's Tag to CallAlarmSettings, which
' opens the per-loop alarm form. Paging moves iLpIdx in steps of 8; unit changes swap iUnit, or
' close the form when the new unit is locked.
#Region "Imports"

Imports System.Threading
Imports System.Management

Imports B310CTRL
Imports DordaFen

#End Region


Partial Public Class FrmAlarmMain

#Region "Locals"




#End Region

#Region "Selgen- Forecolor Backcolor"

    ''' <summary>
    ''' Recolours Button1 to Button10 for unit iUnt by reading each button's Tag as a loop index
    ''' into gAlmActive and goLoops. It reads whatever Tags are present when it runs, so every
    ''' caller here runs FillTable2 first. A Tag that CInt cannot convert raises an exception, and
    ''' the catch ends the pass early, so buttons after that row keep their old colours until the
    ''' next call.
    ''' </summary>
    Private Sub SetAlarmButton(ByVal iUnt As Integer)

        Dim idx As Integer
        ' 255 is the empty-row marker used throughout this form; it is set once before the loop
        ' rather than on each pass.
        Dim iLp As Integer = 255
        Dim cmd As Button

        Try

            ' Ten rows, indices 0 to 9, which are exactly the indices GetButton maps to a control.
            For idx = 0 To 9

                ' GetButton returns Nothing only for indices outside 0 to 9, which this loop never
                ' passes.
                cmd = GetButton(idx)
                'Make sure we actually got something (Should not be needed, but....)
                If Not cmd Is Nothing Then iLp = CInt(cmd.Tag)

                ' An empty row gets the normal button colours, so a row that earlier showed an
                ' alarm loses its alarm colour once its Tag is 255.
                If iLp = 255 Then
                    If Not cmd Is Nothing Then

                        cmd.BackColor = clrCmdBack
                        cmd.ForeColor = clrCmdFore

                    End If
                Else
                    ' A row is in alarm when an absolute high or low alarm is active and absolute
                    ' alarms are enabled for the loop, or a deviation high or low alarm is active
                    ' and deviation alarms are enabled, or communication has failed. CommFail
                    ' needs no enable flag. Example: ABSHigh True with ABSEnable False gives False
                    ' for the first term; DEVLow True with DEVEnable True gives True for the
                    ' second, so the button turns alarm-coloured. With only ABSHigh True and
                    ' ABSEnable False, and CommFail False, the button stays normal.
                    If (((gAlmActive(iUnt, iLp).ABSHigh Or gAlmActive(iUnt, iLp).ABSLow) _
                    And goLoops(iUnt, iLp).ABSEnable) _
                    Or ((gAlmActive(iUnt, iLp).DEVHigh Or gAlmActive(iUnt, iLp).DEVLow) _
                    And goLoops(iUnt, iLp).DEVEnable) _
                    Or (gAlmActive(iUnt, iLp).CommFail)) Then

                        cmd.BackColor = clrAlmCmdBack
                        cmd.ForeColor = clrAlmCmdFore

                    Else

                        cmd.BackColor = clrCmdBack
                        cmd.ForeColor = clrCmdFore

                    End If
                End If
            Next

        Catch ex As Exception
            ' The caption tells this handler apart from the others in the form; the stack trace
            ' goes in the message box and not to EvLogger.
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:AlarmMain-SetAlarmButton")

        Finally
        End Try

    End Sub

#End Region

#Region "Activate"

    ''' <summary>
    ''' Every activation refreshes the table, recolours the buttons at once instead of waiting for
    ''' the first tick, and restarts Timer1.
    ''' </summary>
    Private Sub FrmAlarmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try

            ' Logging is skipped when EvLogger has not been created, so activation does not depend
            ' on the logger.
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.File, "frmAlarmMain Activated")

            ' FillTable2 runs before SetAlarmButton, so the colours are computed from the Tags
            ' that FillTable2 leaves in place.
            FillTable2()

            SetAlarmButton(iUnit)

            Panel1.Focus()

            ' Timer1 is stopped by FrmAlarmMain_VisibleChanged when the form is hidden, so
            ' activation is where colouring restarts.
            Timer1.Enabled = True
            Timer1.Start()

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:AlarmMain-Activate")

        Finally
        End Try

    End Sub

#End Region

#Region "Timer"

    ''' <summary>
    ''' Repeats SetAlarmButton for the current iUnit on each tick so button colours follow alarm
    ''' changes while the form is shown.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try

            If TimerFlag Then Exit Sub

            TimerFlag = True

            ' The entry and exit log lines bracket one colouring pass, which shows in the log file
            ' how long the pass took.
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.File, "frmAlarmMain Timer Tick")

            SetAlarmButton(iUnit)

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.File, "frmAlarmMain Timer Tick Exit")

        Catch ex As Exception
            ' Unlike the other handlers, this box shows only the message, without the stack trace.
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:AlarmMain-Timer")

        End Try

        TimerFlag = False

    End Sub

    ''' <summary>
    ''' Opens the alarm settings form for loop ilp on the current unit. Every button and label click
    ''' handler in this form routes here with the Tag of its row's button.
    ''' </summary>
    Private Sub CallAlarmSettings(ByVal ilp As Integer)

        Try

            ' 255 is an empty row, so clicking a blank row does nothing.
            If ilp = 255 Then 'Do nothing
            Else 'Load Loop Information (Loop,Unit)

                ' iLoop keeps the selected loop for the rest of the form after the settings form
                ' is shown.
                iLoop = ilp

                ' A new Frmalarm is created on each click rather than reused.
                Dim frmAlm As New Frmalarm
                With frmAlm
                    .MdiParent = MainForm
                    ' The form is hidden while UnitNumber, LoopNumber and PreviousScreenLabel are
                    ' set, and is only shown by Show() after they are all in place.
                    .Visible = False
                    .UnitNumber = iUnit
                    .LoopNumber = ilp
                    .PreviousScreenLabel = RM.Rs("ALSUM")
                    .Show()

                    ' CurrentForm is pointed at the new form after Show(), and then MainForm's
                    ' screen caption is changed.
                    CurrentForm = frmAlm
                    MainForm.ChangeScreenDisp(RM.Rs("ALMS"))

                End With

            End If

        Catch ex As Exception
            ' The caption differs from the other handlers' "ERROR:AlarmMain-" pattern, so search
            ' for this text when tracing reports from here.
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "INNUMBER_Button")
        End Try

    End Sub

    ''' <summary>
    ''' Maps row index 0 to 9 onto Button1 to Button10, so a row can be handled by number in a loop.
    ''' </summary>
    Private Function GetButton(ByVal Index As Integer) As Button
        Select Case Index
            Case 0
                Return Button1
            Case 1
                Return Button2
            Case 2
                Return Button3
            Case 3
                Return Button4
            Case 4
                Return Button5
            Case 5
                Return Button6
            Case 6
                Return Button7
            Case 7
                Return Button8
            Case 8
                Return Button9
            Case 9
                Return Button10
        End Select
        ' Any index outside 0 to 9 falls through the Select and returns Nothing; callers must
        ' check for it before using the result.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps row index 0 to 9 onto the row's lblAbsL label and returns Nothing for any other index;
    ''' GetAbsH, GetAbsEn, GetDevL, GetDevH and GetDevEn follow the same pattern for their label
    ''' columns.
    ''' </summary>
    Private Function GetAbsL(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblAbsL1
            Case 1
                Return lblAbsL2
            Case 2
                Return lblAbsL3
            Case 3
                Return lblAbsL4
            Case 4
                Return lblAbsL5
            Case 5
                Return lblAbsL6
            Case 6
                Return lblAbsL7
            Case 7
                Return lblAbsL8
            Case 8
                Return lblAbsL9
            Case 9
                Return lblAbsL10
        End Select
        ' Out-of-range indices return Nothing here, as in the other row-lookup functions.
        Return Nothing
    End Function

    Private Function GetAbsH(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblAbsH1
            Case 1
                Return lblAbsH2
            Case 2
                Return lblAbsH3
            Case 3
                Return lblAbsH4
            Case 4
                Return lblAbsH5
            Case 5
                Return lblAbsH6
            Case 6
                Return lblAbsH7
            Case 7
                Return lblAbsH8
            Case 8
                Return lblAbsH9
            Case 9
                Return lblAbsH10
        End Select
        Return Nothing
    End Function

    Private Function GetAbsEn(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblAbsEn1
            Case 1
                Return lblAbsEn2
            Case 2
                Return lblAbsEn3
            Case 3
                Return lblAbsEn4
            Case 4
                Return lblAbsEn5
            Case 5
                Return lblAbsEn6
            Case 6
                Return lblAbsEn7
            Case 7
                Return lblAbsEn8
            Case 8
                Return lblAbsEn9
            Case 9
                Return lblAbsEn10
        End Select
        Return Nothing
    End Function

    Private Function GetDevL(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblDevL1
            Case 1
                Return lblDevL2
            Case 2
                Return lblDevL3
            Case 3
                Return lblDevL4
            Case 4
                Return lblDevL5
            Case 5
                Return lblDevL6
            Case 6
                Return lblDevL7
            Case 7
                Return lblDevL8
            Case 8
                Return lblDevL9
            Case 9
                Return lblDevL10
        End Select
        Return Nothing
    End Function

    Private Function GetDevH(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblDevH1
            Case 1
                Return lblDevH2
            Case 2
                Return lblDevH3
            Case 3
                Return lblDevH4
            Case 4
                Return lblDevH5
            Case 5
                Return lblDevH6
            Case 6
                Return lblDevH7
            Case 7
                Return lblDevH8
            Case 8
                Return lblDevH9
            Case 9
                Return lblDevH10
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row-to-label mapping for the lblDevEn column.
    ''' </summary>
    Private Function GetDevEn(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblDevEn1
            Case 1
                Return lblDevEn2
            Case 2
                Return lblDevEn3
            Case 3
                Return lblDevEn4
            Case 4
                Return lblDevEn5
            Case 5
                ' Visual Basic identifiers are not case-sensitive, so lblDEvEn6 names the same
                ' control as the lblDEvEn6_Click handler below.
                Return lblDEvEn6
            Case 6
                Return lblDevEn7
            Case 7
                Return lblDevEn8
            Case 8
                Return lblDevEn9
            Case 9
                Return lblDevEn10
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Row 1's button passes its own Tag, which holds the loop shown on that row, or 255 when the
    ''' row is empty. The 255 default is overwritten at once by the Tag.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ilp As Integer = 255
        ' CInt converts the Tag, and an empty Tag converts to 0. The row handlers have no Try
        ' block, so a Tag that cannot be converted raises out of the click event instead of
        ' reaching CallAlarmSettings' catch.
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    ''' <summary>
    ''' Row 10 follows the same pattern with Button10's Tag; the handlers for rows 2 to 9 below do
    ''' the same with their own buttons.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)

    End Sub

#End Region

#Region "User Actions/Label Alarms"

    ''' <summary>
    ''' Clicking any label in a row opens the same settings as that row's button, because it reads
    ''' the row button's Tag and not a Tag on the label. All six labels of row 1 (AbsEn, AbsH, AbsL,
    ''' DevEn, DevH, DevL) read Button1.Tag.
    ''' </summary>
    Private Sub lblAbsEn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn1.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH1.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL1.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn1.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH1.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL1.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button1.Tag)
        CallAlarmSettings(ilp)
    End Sub

    ''' <summary>
    ''' The row-10 labels read Button10.Tag, and labels on rows 2 to 9 read the button with the
    ''' matching number. A new label column needs a handler per row with the same button mapping.
    ''' </summary>
    Private Sub lblDevL10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevL9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevL9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevH9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevH9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)
    End Sub

    ''' <summary>
    ''' The handler name keeps the mixed casing of lblDEvEn6, and it reads Button6.Tag like the rest
    ''' of row 6.
    ''' </summary>
    Private Sub lblDEvEn6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDEvEn6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblDevEn9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDevEn9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsEn9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsEn9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsH9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsH9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL10.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button10.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL2.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button2.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL3.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button3.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL4.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button4.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL5.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button5.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL6.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button6.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL7.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button7.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL8.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button8.Tag)
        CallAlarmSettings(ilp)
    End Sub

    Private Sub lblAbsL9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbsL9.Click
        Dim ilp As Integer = 255
        ilp = CInt(Button9.Tag)
        CallAlarmSettings(ilp)
    End Sub

#End Region

#Region "Change Unit"
    'CHANGE UNIT
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        ' Need to see whether the new unit is in password mode
        If (objController(NewUnit).OITLocked) Then
            ' The form is closed and MainForm.ChangeScreen(0) is called when the new unit's
            ' controller is OITLocked. In that case iUnit keeps its old value.
            Me.Close()
            MainForm.ChangeScreen(0)
        Else
            ' For an unlocked unit, iUnit switches and iLoop resets to 0 before FillTable2 runs.
            ' iLpIdx is not changed here, so the page offset carries over to the new unit.
            iUnit = NewUnit
            iLoop = 0
            ' SetAlarmButton is not called here; when Timer1 is running, the next tick recolours
            ' the buttons for the new iUnit.
            FillTable2()
        End If

    End Sub

#End Region

#Region "PageUp / PageDown"

    ''' <summary>
    ''' Moves the first displayed loop back by 8 and clamps at 0, then runs FillTable2 and
    ''' SetAlarmButton so Tags and colours match the new page. Example: iLpIdx 5 becomes -3, which
    ''' is clamped to 0.
    ''' </summary>
    Private Sub cmdPageUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPageUp.Click

        Try
            iLpIdx = iLpIdx - 8
            ' Without this clamp a negative start index would be left in iLpIdx for FillTable2.
            If iLpIdx < 0 Then iLpIdx = 0

            FillTable2()

            SetAlarmButton(iUnit)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:AlarmMain-cmdUP")

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Moves the first displayed loop forward by 8 within two limits: iNumLps minus DISPROWS, and
    ''' 22.
    ''' </summary>
    Private Sub cmdPageDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPageDn.Click

        Try
            ' When there are fewer loops than DISPROWS, one page holds them all, so paging is
            ' skipped. When iNumLps equals DISPROWS, the clamp below sets iLpIdx to 0.
            If iNumLps < DISPROWS Then Exit Sub

            iLpIdx = iLpIdx + 8
            ' Keeps the last page full instead of paging past the end. Example: if iNumLps is 20
            ' and DISPROWS is 10, iLpIdx 8 becomes 16, which is over 10, so it is clamped to 10.
            If iLpIdx > (iNumLps - DISPROWS) Then iLpIdx = iNumLps - DISPROWS
            ' A second, fixed cap applies after the first. Example: if iNumLps is 40 and DISPROWS
            ' is 10, iLpIdx 16 becomes 24, which passes the first check (24 is not over 30) but is
            ' then cut to 22.
            If iLpIdx > 22 Then iLpIdx = 22

            FillTable2()

            SetAlarmButton(iUnit)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "ERROR:AlarmMain-cmdDown")

        Finally
        End Try

    End Sub

#End Region

#Region "Visibile Changed"

    ''' <summary>
    ''' Hiding the form stops Timer1, so no colouring passes run while it is not shown;
    ''' FrmAlarmMain_Activated starts the timer again. Showing the form does nothing here.
    ''' </summary>
    Private Sub FrmAlarmMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
            Timer1.Stop()
            Timer1.Enabled = False
        End If

    End Sub

#End Region

End Class
