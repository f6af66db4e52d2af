' Lets the user pick what pump 3 of the displayed group does, and pushes that choice to the
' controller loop the pump drives. Asgn3Handler reads that loop from the shared PumpData array at
' iDisplay + 2. It first clears the loop's cascade and input settings, then applies the chosen
' mode. After that it refreshes PumpData and the controls. IsNextPump uses the same iDisplay
' offset and the 255 "no loop" marker to decide whether paging up or down lands on a real pump.
' Closing the form clears m_Active and stops Timer1.
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports B310CTRL.clsB310Loop
Imports DORVONIA.DrawFunctions
Imports DORVONIA.Constants
Imports System.ComponentModel

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Member Variables"

#End Region

#Region "Button Event Handlers"
    ''' <summary>
    ''' Index is the chosen assignment, 0 to 5, matching the None, Acid, Base, Foam, Lv2Wet and
    ''' Lv2Dry buttons in that order. Any other value still clears the cascade and is still sent to
    ''' ChangePumpAsgn, but no button gets highlighted.
    ''' </summary>
    Private Sub Asgn3Handler(ByVal Index As Integer)

        'handles clicking of Pump 3 Assignment Buttons
        'should only be visible if second pump assignment to a loop

        Dim oldasgn As Integer
        Dim iSelectedLoop As Int32
        Dim LoopIdx As Integer

        Try
            ' The group box swap happens before the loop range check, so an invalid loop leaves
            ' the boxes switched and changes nothing else.
            GroupBox33.Visible = False
            GroupBox31.Visible = True
            GroupBox32.Visible = True

            Refresh()

            oldasgn = Index
            iSelectedLoop = PumpData(iDisplay + 2).LoopNum
            ' Only controller loops 0 to 15 can be changed. The unassigned marker 255 exits here,
            ' before any controller writes.
            If iSelectedLoop < 0 Or iSelectedLoop > 15 Then Exit Sub

            ' Every button is reset to the unselected colours so that only the branch taken below
            ' highlights one.
            cmdNone3.BackColor = clrCmdBack
            cmdNone3.ForeColor = clrCmdFore

            cmdAcid3.BackColor = clrCmdBack
            cmdAcid3.ForeColor = clrCmdFore

            cmdBase3.BackColor = clrCmdBack
            cmdBase3.ForeColor = clrCmdFore

            cmdFoam3.BackColor = clrCmdBack
            cmdFoam3.ForeColor = clrCmdFore

            cmdLv2Wet3.BackColor = clrCmdBack
            cmdLv2Wet3.ForeColor = clrCmdFore

            cmdLv2Dry3.BackColor = clrCmdBack
            cmdLv2Dry3.ForeColor = clrCmdFore

            'Open communications w/controller module

            ChangeCascFrom(m_UnitNumber, iSelectedLoop, -1)
            ' Together with the ChangeCascFrom(-1) above, this disconnects and disables any
            ' earlier cascade. That way a branch that doesn't set one up leaves the loop with no
            ' cascade.
            ChangeCascEnable(m_UnitNumber, iSelectedLoop, -1, 0)

            ' Resets the loop's input assignment to 255 before any new assignment is applied.
            ChangeLoopInputAssignment(m_UnitNumber, iSelectedLoop, 255, 0, 0, True)

            Select Case oldasgn
                Case 0       'This pump has no assignment
                    PumpData(iDisplay + 2).PumpAsgn = 0

                    ChangeCO2Multiplier(m_UnitNumber, iSelectedLoop, 100.0)
                    ' The controller's control mode is rewritten only when the cached mode is 2.
                    ' Any other mode is left as it is.
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ChangeControlMode(m_UnitNumber, iSelectedLoop, 2)
                    End If

                    'Drop out
                    cmdNone3.BackColor = clrCmdSelBack
                    cmdNone3.ForeColor = clrcmdSelFore
                Case 1
                    'Find and assign CO2 input to cascade from loop
                    For LoopIdx = 0 To 15
                        ' Uses the first loop, in index order, that is both Analog and Primary as
                        ' the cascade source. If there is none, the cascade stays cleared, but
                        ' PumpAsgn is still set to 1 below.
                        If goLoops(m_UnitNumber, LoopIdx).LoopType = LpType.Analog Then
                            If goLoops(m_UnitNumber, LoopIdx).Primary Then

                                ChangeCascFrom(m_UnitNumber, iSelectedLoop, LoopIdx)
                                ChangeCascOffset(m_UnitNumber, iSelectedLoop, 0.0)
                                ' A gain of -1.0 makes this loop's setpoint move opposite to the
                                ' source loop, scaled linearly and kept between 0 and 100. The
                                ' Base branch uses +1.0 instead.
                                ChangeCascGain(m_UnitNumber, iSelectedLoop, -1.0)
                                ChangeCascMinSet(m_UnitNumber, iSelectedLoop, 0.0)
                                ChangeCascMaxSet(m_UnitNumber, iSelectedLoop, 100.0)
                                ChangeCascLinear(m_UnitNumber, iSelectedLoop, 1)
                                ChangeCascEnable(m_UnitNumber, iSelectedLoop, LoopIdx, 1)
                                Exit For
                            End If

                        End If
                    Next LoopIdx

                    PumpData(iDisplay + 2).PumpAsgn = 1
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ChangeControlMode(m_UnitNumber, iSelectedLoop, 2)
                    End If

                    cmdAcid3.BackColor = clrCmdSelBack
                    cmdAcid3.ForeColor = clrcmdSelFore
                Case 2
                    'Find and assign CO2 input to cascade from loop
                    For LoopIdx = 0 To 15
                        If goLoops(m_UnitNumber, LoopIdx).LoopType = LpType.Analog Then
                            If goLoops(m_UnitNumber, LoopIdx).Primary Then

                                ChangeCascFrom(m_UnitNumber, iSelectedLoop, LoopIdx)
                                ChangeCascOffset(m_UnitNumber, iSelectedLoop, 0.0)
                                ' Same cascade as the Acid branch but with a positive gain, so the
                                ' setpoint follows the source loop in the same direction.
                                ChangeCascGain(m_UnitNumber, iSelectedLoop, 1.0)
                                ChangeCascMinSet(m_UnitNumber, iSelectedLoop, 0.0)
                                ChangeCascMaxSet(m_UnitNumber, iSelectedLoop, 100.0)
                                ChangeCascLinear(m_UnitNumber, iSelectedLoop, 1)
                                ChangeCascEnable(m_UnitNumber, iSelectedLoop, LoopIdx, 1)
                                Exit For
                            End If
                        End If
                    Next LoopIdx
                    PumpData(iDisplay + 2).PumpAsgn = 2
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ChangeControlMode(m_UnitNumber, iSelectedLoop, 2)
                    End If

                    cmdBase3.BackColor = clrCmdSelBack
                    cmdBase3.ForeColor = clrcmdSelFore
                Case 3
                    'it appears that CO2 multiplier is used to reduce the pump speed by some percent.  Setting it to 100% would be full speed.
                    PumpData(iDisplay + 2).PumpAsgn = 3
                    ChangeCO2Multiplier(m_UnitNumber, iSelectedLoop, 100.0)
                    ' Unlike the Acid and Base branches, this one sets a fixed cascade source (32)
                    ' and doesn't call ChangeCascEnable, so the enable flag stays at the 0 written
                    ' above.
                    ChangeCascFrom(m_UnitNumber, iSelectedLoop, 32) 'Assign CO2 analog input to loop
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ' Each of these branches maps mode 2 to its own control mode: Foam uses 3,
                        ' Lv2Wet uses 4 and Lv2Dry uses 12.
                        ChangeControlMode(m_UnitNumber, iSelectedLoop, 3)
                    End If

                    cmdFoam3.BackColor = clrCmdSelBack
                    cmdFoam3.ForeColor = clrcmdSelFore
                Case 4
                    PumpData(iDisplay + 2).PumpAsgn = 4
                    ChangeCO2Multiplier(m_UnitNumber, iSelectedLoop, 100.0)
                    ChangeCascFrom(m_UnitNumber, iSelectedLoop, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ChangeControlMode(m_UnitNumber, iSelectedLoop, 4)
                    End If

                    cmdLv2Wet3.BackColor = clrCmdSelBack
                    cmdLv2Wet3.ForeColor = clrcmdSelFore
                Case 5
                    PumpData(iDisplay + 2).PumpAsgn = 5
                    ChangeCO2Multiplier(m_UnitNumber, iSelectedLoop, 100.0)
                    ChangeCascFrom(m_UnitNumber, iSelectedLoop, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ChangeControlMode(m_UnitNumber, iSelectedLoop, 12)
                    End If

                    cmdLv2Dry3.BackColor = clrCmdSelBack
                    cmdLv2Dry3.ForeColor = clrcmdSelFore
            End Select
            'End communications w/controller module
            ChangePumpAsgn(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, Index)
            ' Rereads the pump data after the controller writes, then redraws the controls
            ' starting at iDisplay, so the screen shows the stored values rather than the buttons'
            ' own state.
            FillPumpData()
            FillControls(iDisplay)

        Catch ex As Exception
            ' Any failure is logged to file, stack trace included, and swallowed. Controller
            ' writes made before the failure are not undone.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.Critical, LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "Window Event Handlers"
    'Stops the timer when the form closes
    Private Sub frmPump_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            ' Clearing m_Active and disabling Timer1 stops further periodic updates once the form
            ' is closing.
            m_Active = False
            Timer1.Enabled = False
        Catch ex As Exception
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.Critical, LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' i only gives the direction. A positive i asks about the pump at iDisplay + 3, a negative i
    ''' about the pump at iDisplay - 1, and zero always gives False.
    ''' </summary>
    Private Function IsNextPump(ByVal i As Int32) As Boolean
        Dim bRes As Boolean

        'If called with an increased or decreased Index in mind, the
        'the function can determine if above or below parameters are valid pumps or not

        If i = 0 Then
            bRes = False
        ElseIf i > 0 Then
            ' With iDisplay = 28 the check reads PumpData(31). Anything above 28 is refused
            ' without being read.
            If iDisplay > 28 Then
                bRes = False
            ElseIf PumpData(iDisplay + 3).LoopNum = 255 Then
                bRes = False
            Else
                bRes = True
            End If
        ElseIf i < 0 Then
            bRes = False
            ' At iDisplay = 0 there is nothing before, so the result stays False.
            If iDisplay > 0 Then
                If PumpData(iDisplay - 1).LoopNum = 255 Then
                    bRes = False
                Else
                    bRes = True
                End If
            End If
        Else
            ' This branch can't be reached, because i = 0, i > 0 and i < 0 cover every Int32.
            bRes = False
        End If


        Return bRes
    End Function

End Class
