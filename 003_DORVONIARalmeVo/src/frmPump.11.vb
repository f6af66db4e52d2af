Option Strict Off
Option Explicit On
Imports B310CTRL
Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

    'UPGRADE_WARNING: Data type of variable clrCmdBack is not supported in .NET.
    'UPGRADE_WARNING: Data type of variable clrCmdFore is not supported in .NET.
    'UPGRADE_WARNING: Data type of variable clrCmdSelBack is not supported in .NET.
    'UPGRADE_WARNING: Data type of variable clrcmdSelFore is not supported in .NET.


    ''' <summary>
    ''' Applies role Index (0 to 7) to the pump shown in panel 2, slot iDisplay+1. It clears that
    ''' loop's cascade and input assignment, sets up the cascade and control mode the role needs,
    ''' and records the role with ChangePumpAsgn. Finally it reloads PumpData and redraws the
    ''' panels. Asgn3Handler is the same routine for panel 3.
    ''' </summary>
    Private Sub Asgn2Handler(ByVal Index As Integer)
        Try
            Dim LpId As Integer
            Dim sS As Integer
            Dim iSampSel As Integer

            ' The pump's loop number doubles as the loop index for every Change* call below.
            iSampSel = PumpData(iDisplay + 1).LoopNum
            ' Loop numbers outside 0 to 31 leave the method before any colour or unit change, so
            ' clicking a panel with no valid loop has no effect.
            If (iSampSel < 0 Or iSampSel > 31) Then Exit Sub


            sS = Index

            ' All eight role buttons go back to normal colours first, so only the chosen one is
            ' highlighted afterwards. The colour fields are untyped Objects and are converted to
            ' Color at each use.
            cmdNone2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdNone2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdAcid2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdAcid2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdBase2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdBase2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdFoam2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdFoam2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv2Wet2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv2Wet2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv2Dry2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv2Dry2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv3Wet2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv3Wet2.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv3Dry2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv3Dry2.ForeColor = CType(clrCmdFore, System.Drawing.Color)

            'Disable the primary loop first. 
            Call ChangeCascFrom(m_UnitNumber, iSampSel, -1)
            ' Every role starts from an unlinked loop, so the cascade an earlier Acid or Base
            ' choice set up is not carried over into Foam, a level role or None.
            Call ChangeCascEnable(m_UnitNumber, iSampSel, -1, 0)
            Call ChangeLoopInputAssignment(m_UnitNumber, iSampSel, 255, 0, 0, True)

            ' Roles 0 to 2 use the shared primary control loop. Roles 3 to 7 point the cascade at
            ' source 32 instead.
            Select Case sS
                Case 0
                    PumpData(iDisplay + 1).PumpAsgn = 0
                    ' The control mode is rewritten only when the pump's current ControlMode is 2.
                    ' In any other mode only the assignment and cascade change.
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 2)
                    End If

                    cmdNone2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdNone2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 1 'PID Mode
                    ' Scans loops 0 to 31 and uses the first control loop flagged Primary as the
                    ' cascade source. If there is none, the cascade stays cleared from the reset
                    ' above, but the role is still recorded.
                    For LpID = 0 To 31
                        If goLoops(m_UnitNumber, LpID).LoopType = clsB310Loop.LpType.LT_PH AndAlso _
                                    goLoops(m_UnitNumber, LpID).Primary Then
                            'found Loop - assign primary loop
                            Call ChangeCascFrom(m_UnitNumber, iSampSel, LpID)
                            ' Offset 0, limits 0 to 100 and linear mode are set before
                            ' ChangeCascEnable, so the link is switched on only once its
                            ' parameters are in place.
                            Call ChangeCascOffset(m_UnitNumber, iSampSel, 0)
                            ' Acid uses gain -1.0 and Base uses +1.0. With the same primary loop,
                            ' the two pump types therefore respond in opposite directions to its
                            ' output.
                            Call ChangeCascGain(m_UnitNumber, iSampSel, -1.0)
                            Call ChangeCascMinSet(m_UnitNumber, iSampSel, 0)
                            Call ChangeCascMaxSet(m_UnitNumber, iSampSel, 100)
                            Call ChangeCascLinear(m_UnitNumber, iSampSel, 1)
                            Call ChangeCascEnable(m_UnitNumber, iSampSel, LpID, 1)
                            Exit For
                        End If
                    Next
                    ' Set after the scan whether or not a primary loop was found.
                    PumpData(iDisplay + 1).PumpAsgn = 1
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 2)
                    End If
                    cmdAcid2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdAcid2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 2 'Base Mode
                    'look for loop defined as "Primary"
                    For LpID = 0 To 31
                        If goLoops(m_UnitNumber, LpID).LoopType = clsB310Loop.LpType.LT_PH AndAlso _
                                goLoops(m_UnitNumber, LpID).Primary Then
                            'found Loop - assign primary loop
                            Call ChangeCascFrom(m_UnitNumber, iSampSel, LpID)
                            Call ChangeCascOffset(m_UnitNumber, iSampSel, 0)
                            ' Positive gain, the mirror of the Acid case's -1.0. Every other
                            ' cascade setting matches Acid.
                            Call ChangeCascGain(m_UnitNumber, iSampSel, 1.0)
                            Call ChangeCascMinSet(m_UnitNumber, iSampSel, 0)
                            Call ChangeCascMaxSet(m_UnitNumber, iSampSel, 100)
                            Call ChangeCascLinear(m_UnitNumber, iSampSel, 1)
                            Call ChangeCascEnable(m_UnitNumber, iSampSel, LpID, 1)
                            Exit For
                        End If
                    Next
                    PumpData(iDisplay + 1).PumpAsgn = 2
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 2)
                    End If
                    cmdBase2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdBase2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 3 'Foam Mode
                    PumpData(iDisplay + 1).PumpAsgn = 3
                    ' Source 32 lies outside the 0 to 31 range that the primary scan covers.
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32) 'override cascade
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 3)
                    End If
                    cmdFoam2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdFoam2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 4 'LevelPCT Wet
                    PumpData(iDisplay + 1).PumpAsgn = 4
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32) 'override cascade
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 4)
                    End If
                    cmdLv2Wet2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv2Wet2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 5 'LevelPCT Dry
                    PumpData(iDisplay + 1).PumpAsgn = 5
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32) 'override cascade
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        ' Each role passes its own mode code (3, 4, 12, and so on) to
                        ' ChangeControlMode, always from ControlMode 2. The codes are used as they
                        ' stand.
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 12)
                    End If
                    cmdLv2Dry2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv2Dry2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 6
                    PumpData(iDisplay + 1).PumpAsgn = 6
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32) 'override cascade
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        ' The mode code for this role depends on the unit type: type 2 takes 19,
                        ' any other type takes 13. Case 7 branches the same way with 20 and 5.
                        If UnitIni(UnitNumber).UnitType = 2 Then
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 19) 'spWetDepth, soWetDepth
                        Else
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 13) 'spWetDiff, soWetDiff
                            '13 = frmLevelWet - Was cmOnOffCheck, and cmOnOff.
                        End If
                    End If
                    cmdLv3Wet2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv3Wet2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 7
                    PumpData(iDisplay + 1).PumpAsgn = 7
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32) 'override cascade
                    If PumpData(iDisplay + 1).ControlMode = 2 Then
                        If UnitIni(UnitNumber).UnitType = 2 Then
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 20) 'spDryDepth, spDryDepth
                        Else
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 5) 'spDryDepth, spDryDepth
                            '5 = frmLevel - Was cmOnOffCheck, and cmOnOff.
                        End If
                    End If
                    cmdLv3Dry2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv3Dry2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case Else
                    ' Reports an unknown index. The reset calls above have already run by this
                    ' point.
                    MsgBox("Fail Case Asgn2" & Index)
            End Select
            ' Sends the role index to the unit for this loop. LoopNum here is the same value
            ' already checked as iSampSel.
            Call ChangePumpAsgn(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, sS)
            ' Returns panel 2 from the role-choice group box to its normal group boxes.
            GroupBox23.Visible = False
            GroupBox21.Visible = True
            GroupBox22.Visible = True

            ' Reloads PumpData and then redraws from iDisplay, so the displayed state comes from
            ' the refreshed data rather than the local edits above.
            FillPumpData()
            FillControls(iDisplay)
        Catch e As Exception
            ' Style 16 shows a critical-icon box. The log call is skipped when EvLogger is
            ' Nothing.
            Call MsgBox(e.Message, 16, "ERROR-Mode2 Button")
            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, e.Message & e.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Panel 3 counterpart of Asgn2Handler. It works on slot iDisplay+2 with the 3-suffixed buttons
    ''' and group boxes, and it clears, configures and records the role in the same order.
    ''' </summary>
    Private Sub Asgn3Handler(ByVal Index As Integer)
        Try
            Dim LpId As Integer
            Dim sS As Integer
            Dim iSampSel As Integer

            sS = Index
            ' Same 0 to 31 check as panel 2. An out-of-range loop leaves before any colour or unit
            ' change.
            iSampSel = PumpData(iDisplay + 2).LoopNum
            If (iSampSel < 0 Or iSampSel > 31) Then Exit Sub


            cmdNone3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdNone3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdAcid3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdAcid3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdBase3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdBase3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdFoam3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdFoam3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv2Wet3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv2Wet3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv2Dry3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv2Dry3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv3Wet3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv3Wet3.ForeColor = CType(clrCmdFore, System.Drawing.Color)
            cmdLv3Dry3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdLv3Dry3.ForeColor = CType(clrCmdFore, System.Drawing.Color)

            'Disable the primary loop first. 
            Call ChangeCascFrom(m_UnitNumber, iSampSel, -1)
            ' Cleared first, so Acid and Base can rebuild the link from scratch and the other
            ' roles start from no link.
            Call ChangeCascEnable(m_UnitNumber, iSampSel, -1, 0)
            Call ChangeLoopInputAssignment(m_UnitNumber, iSampSel, 255, 0, 0, True)

            Select Case sS
                Case 0
                    PumpData(iDisplay + 2).PumpAsgn = 0
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 2)
                    End If
                    cmdNone3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdNone3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 1 'PID Mode
                    ' The first Ctrl_Loop flagged Primary among loops 0 to 31 becomes the cascade
                    ' source, matching panel 2.
                    For LpID = 0 To 31
                        If goLoops(m_UnitNumber, LpID).LoopType = clsB310Loop.LpType.LT_PH AndAlso _
                                    goLoops(m_UnitNumber, LpID).Primary Then
                            'found Loop - assign primary loop
                            Call ChangeCascFrom(m_UnitNumber, iSampSel, LpID)
                            Call ChangeCascOffset(m_UnitNumber, iSampSel, 0)
                            ' Negative gain for Acid, positive for Base below. Offset, limits 0 to
                            ' 100 and linear mode are identical.
                            Call ChangeCascGain(m_UnitNumber, iSampSel, -1.0)
                            Call ChangeCascMinSet(m_UnitNumber, iSampSel, 0)
                            Call ChangeCascMaxSet(m_UnitNumber, iSampSel, 100)
                            Call ChangeCascLinear(m_UnitNumber, iSampSel, 1)
                            Call ChangeCascEnable(m_UnitNumber, iSampSel, LpID, 1)
                            Exit For
                        End If
                    Next
                    PumpData(iDisplay + 2).PumpAsgn = 1
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 2)
                    End If
                    cmdAcid3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdAcid3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 2 'Base Mode
                    For LpID = 0 To 31
                        If goLoops(m_UnitNumber, LpID).LoopType = clsB310Loop.LpType.LT_PH AndAlso _
                                goLoops(m_UnitNumber, LpID).Primary Then
                            'found Loop - assign primary loop
                            Call ChangeCascFrom(m_UnitNumber, iSampSel, LpID)
                            Call ChangeCascOffset(m_UnitNumber, iSampSel, 0)
                            Call ChangeCascGain(m_UnitNumber, iSampSel, 1.0)
                            Call ChangeCascMinSet(m_UnitNumber, iSampSel, 0)
                            Call ChangeCascMaxSet(m_UnitNumber, iSampSel, 100)
                            Call ChangeCascLinear(m_UnitNumber, iSampSel, 1)
                            Call ChangeCascEnable(m_UnitNumber, iSampSel, LpID, 1)
                            Exit For
                        End If
                    Next
                    PumpData(iDisplay + 2).PumpAsgn = 2
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 2)
                    End If
                    cmdBase3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdBase3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 3 'Foam Mode
                    PumpData(iDisplay + 2).PumpAsgn = 3
                    ' Cascade source 32 for every non-PID role, as in panel 2.
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 3)
                    End If
                    cmdFoam3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdFoam3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 4 'LevelPCT Wet
                    PumpData(iDisplay + 2).PumpAsgn = 4
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 4)
                    End If
                    cmdLv2Wet3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv2Wet3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 5 'LevelPCT Dry
                    PumpData(iDisplay + 2).PumpAsgn = 5
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        Call ChangeControlMode(m_UnitNumber, iSampSel, 12)
                    End If
                    cmdLv2Dry3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv2Dry3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 6
                    PumpData(iDisplay + 2).PumpAsgn = 6
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        ' Unit type 2 selects mode 19; other types select 13.
                        If UnitIni(UnitNumber).UnitType = 2 Then
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 19) 'spWetDepth, soWetDepth
                        Else
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 13) 'spWetDepth, spWetDepth
                        End If
                    End If
                    cmdLv3Wet3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv3Wet3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case 7
                    PumpData(iDisplay + 2).PumpAsgn = 7
                    Call ChangeCascFrom(m_UnitNumber, iSampSel, 32)
                    If PumpData(iDisplay + 2).ControlMode = 2 Then
                        If UnitIni(UnitNumber).UnitType = 2 Then
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 20) 'spDryDepth, soDryDepth
                        Else
                            Call ChangeControlMode(m_UnitNumber, iSampSel, 5) 'spDryDepth, spDryDepth
                        End If
                    End If
                    cmdLv3Dry3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                    cmdLv3Dry3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)

                Case Else
                    MsgBox("Fail Case Asgn3" & Index)
            End Select
            ' Records the role on the unit only after the cascade and mode calls have been made.
            Call ChangePumpAsgn(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, sS)
            GroupBox33.Visible = False
            GroupBox31.Visible = True
            GroupBox32.Visible = True

            ' Refreshes data and controls so both panels reflect the unit after the change.
            FillPumpData()
            FillControls(iDisplay)
        Catch e As Exception
            ' Shows and logs the failure. Any unit calls made before the exception stay in effect.
            Call MsgBox(e.Message, 16, "ERROR-Mode3 Button")
            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, e.Message & e.StackTrace)

        End Try


    End Sub

    ''' <summary>
    ''' Pages the pump window: index 0 moves back one slot, index 1 moves forward one slot.
    ''' FillControls and PumpUpdate run whenever paging is allowed, even when the move was refused.
    ''' </summary>
    Private Sub PanelHandler(ByVal Index As Integer)
        Try
            ' Outside this state, clicks are ignored and nothing is redrawn.
            If iRunCal = 255 Then
                Select Case Index
                    Case 0 'cmdPrev
                        ' A refused move disables the button and leaves iDisplay and the panel
                        ' defaults unchanged.
                        If IsNextPump(-1) = False Then
                            cmdPrev.Enabled = False
                        Else
                            ' Moving back one slot shifts all panels. For example, iDisplay 5
                            ' becomes 4, so panel 2 then shows slot 5.
                            iDisplay = iDisplay - 1
                            cmdPrev.Enabled = True
                            ' Panel defaults are reset only when the window actually moves.
                            Call SetPanelDefaults()
                        End If

                    Case 1 'cmdNext
                        If IsNextPump(1) = False Then
                            cmdNext.Enabled = False
                        Else
                            cmdNext.Enabled = True
                            iDisplay = iDisplay + 1
                            Call SetPanelDefaults()
                        End If
                End Select
                ' Redraws for the current iDisplay whichever branch ran.
                Call FillControls(iDisplay)
                Call PumpUpdate()
            End If
        Catch e As Exception
            ' Paging errors are shown and logged; iDisplay keeps whatever value it had reached.
            Call MsgBox(e.Message, 16, "ERROR-Next/Prev Button")
            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, e.Message & e.StackTrace)

        End Try

    End Sub


    ''' <summary>
    ''' Returns whether the window can shift by one slot in the sign of i, where positive means
    ''' forward, negative means back and zero always answers False.
    ''' </summary>
    Private Function IsNextPump(ByVal i As Integer) As Boolean
        Dim Isnext As Boolean

        Isnext = False

        If i = 0 Then 'bogus
            Isnext = False
        ElseIf i > 0 Then
            ' The window covers iDisplay to iDisplay+2, so moving forward needs slot iDisplay+3 to
            ' exist. At iDisplay 28 the check reads slot 31 and may pass, leaving a window of 29
            ' to 31. At 29 it stops.
            If iDisplay > 28 Then
                Isnext = False
            ElseIf PumpData(iDisplay + 3).LoopNum = 255 Then
                Isnext = False
            Else
                Isnext = True
            End If

        ElseIf i < 0 Then
            Isnext = False

            ' At iDisplay 0 there is no earlier slot, so the answer is False without touching the
            ' array.
            If iDisplay > 0 Then
                ' The slot just before the window must hold a LoopNum other than 255 for Prev to
                ' move.
                If PumpData(iDisplay - 1).LoopNum = 255 Then
                    Isnext = False
                Else
                    Isnext = True
                End If
            End If
        Else 'bogus
            Isnext = False
        End If

        ' False unless one of the directional checks above set it.
        Return Isnext
    End Function


    ''' <summary>
    ''' Stops periodic work when the form starts to close. The Timer is disabled and the active flag
    ''' cleared, so later ticks don't act on a closing form.
    ''' </summary>
    Private Sub frmPump_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            m_Active = False
            Timer1.Enabled = False
        Catch ex As Exception
            ' Unlike the button handlers, this one also shows the stack trace in the message box.
            Call MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-Close")
            EvLogger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

End Class
