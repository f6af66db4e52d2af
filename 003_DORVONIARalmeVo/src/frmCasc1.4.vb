' Manages a cascade setup form on which one source loop (iLpFrom) can drive up to five target
' loops, picked in the combo boxes cboLp1 to cboLp5. Choosing a source in cboLpFrom first saves
' any pending cascade edits, then FillLp1 rebuilds all five target lists for that source and
' SetSelIdx selects the loops that already cascade from it. CallNumber opens a modal number-entry
' dialog for one target slot, SetButton toggles a target's active flag in AllCasc, and RemoveItem
' keeps a loop picked in one box out of the other four. The methods share the slot variables iLp1
' to ilp5, the bCascDirty flags, the AllCasc array and the goLoops table for the working unit.
Option Strict Off
Option Explicit On

Imports B310CTRL
Imports B310CTRL.clsB310Loop
Imports DordaFen
Imports SequenceController

Partial Public Class frmCasc1
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region
#Region "Fill Combo Boxes"
    ''' <summary>
    ''' Rebuilds the five target combo boxes for the current source loop iLpFrom. Which loop types
    ''' and output types may become targets depends on the source's LoopType. A candidate is also
    ''' listed only if it is not yet cascaded (CascadeFrom = -1) or is already cascaded from this
    ''' same source.
    ''' </summary>
    Private Sub FillLp1(ByVal lpfrm As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Selected As Integer
        Dim oNew As LpItems = Nothing
        Dim bNoSetpoint As Boolean

        bNoSetpoint = False

        Try
            ' All five lists are cleared and rebuilt together, so every box offers the same
            ' candidates in the same order.
            cboLp1.Items.Clear()
            cboLp2.Items.Clear()
            cboLp3.Items.Clear()
            cboLp4.Items.Clear()
            cboLp5.Items.Clear()

            ' Each slot starts as MAXSET, meaning no target loop is assigned to it.
            iLp1 = MAXSET
            ilp2 = MAXSET
            ilp3 = MAXSET
            ilp4 = MAXSET
            ilp5 = MAXSET
            Selected = 0

            'Load loops
            Dim cboLp As SimpleLpItems = New SimpleLpItems
            ' MAXSET doubles as the loop number of the NONE entry, which is always at index 0.
            ' SetSelIdx and CallNumber rely on that value to mean an empty slot.
            cboLp.LoopNumber = MAXSET
            cboLp.LoopName = RM.Rs("NONE")
            cboLp.CboIdx = Selected
            ' The same item instance goes into all five lists, so removing it by reference removes
            ' exactly that entry from a box.
            cboLp1.Items.Add(cboLp)
            cboLp2.Items.Add(cboLp)
            cboLp3.Items.Add(cboLp)
            cboLp4.Items.Add(cboLp)
            cboLp5.Items.Add(cboLp)
            Selected += 1

            i = 0
            ' Finds the AllCasc entry whose LoopNumber equals iLpFrom, then scans every entry j
            ' again for candidates. If more than one entry matches, a candidate pass runs once for
            ' each match.
            Do While i <= MINOUT
                If AllCasc(i).LoopNumber = iLpFrom Then
                    Select Case AllCasc(i).LoopType
                        ' Weight and probe sources accept temperature, pressure, frequency and
                        ' density targets, flow targets with a 4-20 mA output, and on/off discrete
                        ' targets. An analog target is left out only when the unit is in
                        ' Fermentation mode and the target's output is DAC. For example, a
                        ' Fermentation unit with a DAC analog loop skips it, while the same loop
                        ' with any other output is listed.
                        Case LpType.Weight, LpType.WeightProbe, LpType.PhaseProbe
                            j = 0
                            Do While j <= MINOUT
                                'Fill with loops that accept a weight/probe cascade
                                If AllCasc(j).LoopType = LpType.LT_TEMP _
                                  Or AllCasc(j).LoopType = LpType.LT_PRESSURE _
                                  Or AllCasc(j).LoopType = LpType.Frequency _
                                  Or (AllCasc(j).LoopType = LpType.LT_FLOW And (AllCasc(j).OutAType = OutType._4_20Ma Or AllCasc(j).OutAType = OutType._4_20MaOCV)) _
                                  Or AllCasc(j).LoopType = LpType.Density _
                                  Or (AllCasc(j).LoopType = LpType.LT_ANALOG And (Not (UnitIni(WrkgUnit).ControlMode = "Fermentation") Or Not (AllCasc(j).OutAType = OutType.DAC))) _
                                  Or (AllCasc(j).LoopType = LpType.DiscreteCntr And AllCasc(j).OutAType = OutType.OnOff) Then
                                    ' The i = j test keeps the source loop out of its own target
                                    ' list. CascadeFrom = iLpFrom keeps existing targets listed,
                                    ' so SetSelIdx can find and select them.
                                    If (goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = -1 Or goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = iLpFrom) And Not (i = j) Then
                                        ' CboIdx records the position the item was added at,
                                        ' counting the NONE entry as 0.
                                        Dim itm2 As SimpleLpItems = New SimpleLpItems
                                        itm2.LoopNumber = AllCasc(j).LoopNumber
                                        itm2.LoopName = AllCasc(j).LoopName
                                        itm2.CboIdx = Selected
                                        cboLp1.Items.Add(itm2)
                                        cboLp2.Items.Add(itm2)
                                        cboLp3.Items.Add(itm2)
                                        cboLp4.Items.Add(itm2)
                                        cboLp5.Items.Add(itm2)
                                        Selected += 1

                                    End If
                                End If
                                j += 1
                            Loop
                        ' For pH and DensityNC sources, an analog target is listed if its output
                        ' is on/off or the unit is not in Fermentation mode. Agitation and level
                        ' targets are accepted here as well.
                        Case LpType.LT_PH, LpType.DensityNC
                            j = 0
                            Do While j <= MINOUT
                                If AllCasc(j).LoopType = LpType.LT_AGIT _
                                  Or (AllCasc(j).LoopType = LpType.LT_ANALOG And AllCasc(j).OutAType = OutType.OnOff) _
                                  Or (AllCasc(j).LoopType = LpType.LT_ANALOG And (Not (UnitIni(WrkgUnit).ControlMode = "Fermentation"))) _
                                  Or AllCasc(j).LoopType = LpType.Frequency _
                                  Or AllCasc(j).LoopType = LpType.LT_TEMP _
                                  Or AllCasc(j).LoopType = LpType.LT_LEVEL _
                                  Or (AllCasc(j).LoopType = LpType.LT_FLOW And (AllCasc(j).OutAType = OutType._4_20Ma Or AllCasc(j).OutAType = OutType._4_20MaOCV)) _
                                  Or AllCasc(j).LoopType = LpType.LT_PRESSURE _
                                  Or (AllCasc(j).LoopType = LpType.DiscreteCntr And AllCasc(j).OutAType = OutType.OnOff) Then
                                    If (goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = -1 Or goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = iLpFrom) And Not (i = j) Then
                                        Dim itm3 As SimpleLpItems = New SimpleLpItems
                                        itm3.LoopNumber = AllCasc(j).LoopNumber
                                        itm3.LoopName = AllCasc(j).LoopName
                                        itm3.CboIdx = Selected
                                        cboLp1.Items.Add(itm3)
                                        cboLp2.Items.Add(itm3)
                                        cboLp3.Items.Add(itm3)
                                        cboLp4.Items.Add(itm3)
                                        cboLp5.Items.Add(itm3)
                                        Selected += 1

                                    End If
                                End If
                                j += 1
                            Loop
                        ' DO and Density2 sources allow the narrowest set of targets: temperature,
                        ' pressure, 4-20 mA flow and on/off discrete loops.
                        Case LpType.LT_DO, LpType.Density2
                            j = 0
                            Do While j <= MINOUT
                                If AllCasc(j).LoopType = LpType.LT_TEMP _
                                  Or AllCasc(j).LoopType = LpType.LT_PRESSURE _
                                  Or (AllCasc(j).LoopType = LpType.LT_FLOW And (AllCasc(j).OutAType = OutType._4_20Ma Or AllCasc(j).OutAType = OutType._4_20MaOCV)) _
                                  Or (AllCasc(j).LoopType = LpType.DiscreteCntr And AllCasc(j).OutAType = OutType.OnOff) Then
                                    If (goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = -1 Or goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = iLpFrom) And Not (i = j) Then
                                        Dim itm4 As SimpleLpItems = New SimpleLpItems
                                        itm4.LoopNumber = AllCasc(j).LoopNumber
                                        itm4.LoopName = AllCasc(j).LoopName
                                        itm4.CboIdx = Selected
                                        cboLp1.Items.Add(itm4)
                                        cboLp2.Items.Add(itm4)
                                        cboLp3.Items.Add(itm4)
                                        cboLp4.Items.Add(itm4)
                                        cboLp5.Items.Add(itm4)
                                        Selected += 1

                                    End If
                                End If
                                j += 1
                            Loop
                        ' Discrete and flow sources accept analog targets with no mode or output
                        ' restriction.
                        Case LpType.DiscreteCntr, LpType.LT_FLOW
                            j = 0
                            Do While j <= MINOUT
                                If AllCasc(j).LoopType = LpType.LT_TEMP _
                                  Or AllCasc(j).LoopType = LpType.LT_PRESSURE _
                                  Or AllCasc(j).LoopType = LpType.Frequency _
                                  Or (AllCasc(j).LoopType = LpType.LT_FLOW And (AllCasc(j).OutAType = OutType._4_20Ma Or AllCasc(j).OutAType = OutType._4_20MaOCV)) _
                                  Or AllCasc(j).LoopType = LpType.Density _
                                  Or AllCasc(j).LoopType = LpType.LT_ANALOG _
                                  Or (AllCasc(j).LoopType = LpType.DiscreteCntr And AllCasc(j).OutAType = OutType.OnOff) Then
                                    If (goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = -1 Or goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = iLpFrom) And Not (i = j) Then
                                        Dim itm5 As SimpleLpItems = New SimpleLpItems
                                        itm5.LoopNumber = AllCasc(j).LoopNumber
                                        itm5.LoopName = AllCasc(j).LoopName
                                        itm5.CboIdx = Selected
                                        cboLp1.Items.Add(itm5)
                                        cboLp2.Items.Add(itm5)
                                        cboLp3.Items.Add(itm5)
                                        cboLp4.Items.Add(itm5)
                                        cboLp5.Items.Add(itm5)
                                        Selected += 1

                                    End If
                                End If
                                j += 1
                            Loop
                        ' A frequency source can cascade only into flow loops, whatever the flow
                        ' loop's output type.
                        Case LpType.Frequency
                            j = 0
                            Do While j <= MINOUT
                                'Fill with loops that accept a frequency cascade
                                If AllCasc(j).LoopType = LpType.LT_FLOW Then
                                    If (goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = -1 Or goLoops(WrkgUnit, AllCasc(j).LoopNumber).CascadeFrom = iLpFrom) And Not (i = j) Then
                                        Dim itm6 As SimpleLpItems = New SimpleLpItems
                                        itm6.LoopNumber = AllCasc(j).LoopNumber
                                        itm6.LoopName = AllCasc(j).LoopName
                                        itm6.CboIdx = Selected
                                        cboLp1.Items.Add(itm6)
                                        cboLp2.Items.Add(itm6)
                                        cboLp3.Items.Add(itm6)
                                        cboLp4.Items.Add(itm6)
                                        cboLp5.Items.Add(itm6)
                                        Selected += 1

                                    End If
                                End If
                                j += 1
                            Loop
                    End Select
                End If
                i += 1
            Loop
            ' Selection must come after filling, because SetSelIdx looks up items already present
            ' in the lists.
            SetSelIdx()

        Catch ex As Exception
            ' The exception is reported and logged, not rethrown, so after an error the lists may
            ' be only partly filled.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-FillLp1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Selects, in each target box, the loops that already cascade from iLpFrom. The
    ''' lowest-numbered match goes in box 1, the next in box 2, and so on, up to five. Slots without
    ''' a match keep MAXSET, which selects the NONE entry.
    ''' </summary>
    Public Sub SetSelIdx()
        Dim i As Integer
        Dim Selected As Integer
        Dim FirstSel(4) As Integer

        i = 0
        Selected = 0

        Try
            ' FirstSel holds one loop number per box. MAXSET marks a box that has no existing
            ' cascade.
            For i = 0 To 4
                FirstSel(i) = MAXSET
            Next
            ' With no source chosen, every box shows NONE at index 0.
            If iLpFrom = MAXSET Then
                cboLp1.SelectedIndex = 0
                cboLp2.SelectedIndex = 0
                cboLp3.SelectedIndex = 0
                cboLp4.SelectedIndex = 0
                cboLp5.SelectedIndex = 0
            Else
                Dim CascadeLp As Integer
                ' The loop index i into goLoops is used as the loop number. For example, if loops
                ' 3 and 7 have CascadeFrom equal to iLpFrom, FirstSel becomes {3, 7, MAXSET,
                ' MAXSET, MAXSET}.
                For i = 0 To MINOUT
                    CascadeLp = goLoops(WrkgUnit, i).CascadeFrom
                    ' Matches beyond the fifth are ignored, because the form has only five target
                    ' boxes.
                    If CascadeLp = iLpFrom And Selected < 5 Then
                        FirstSel(Selected) = i
                        Selected += 1
                    End If
                Next

                Dim oNew As SimpleLpItems = New SimpleLpItems

                'Finds the index on the combo box for the controlling loop.
                For i = 0 To cboLp1.Items.Count - 1
                    ' The items are read late-bound, which works because Option Strict is Off. A
                    ' FirstSel value of MAXSET matches the NONE item, and a loop number that is
                    ' not in the list leaves that box's selection unchanged.
                    If FirstSel(0) = cboLp1.Items(i).LoopNumber Then
                        cboLp1.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i = 0 To cboLp2.Items.Count - 1
                    If FirstSel(1) = cboLp2.Items(i).LoopNumber Then
                        cboLp2.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i = 0 To cboLp3.Items.Count - 1
                    If FirstSel(2) = cboLp3.Items(i).LoopNumber Then
                        cboLp3.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i = 0 To cboLp4.Items.Count - 1
                    If FirstSel(3) = cboLp4.Items(i).LoopNumber Then
                        cboLp4.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i = 0 To cboLp5.Items.Count - 1
                    If FirstSel(4) = cboLp5.Items(i).LoopNumber Then
                        cboLp5.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-SetSelIdx")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Switches the form to a new source loop. Pending edits are saved first, while iLpFrom still
    ''' holds the previous source, and then the target lists are rebuilt for the new one.
    ''' </summary>
    Private Sub cboLpFrom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLpFrom.SelectedIndexChanged
        Dim i As Integer
        Dim sTmpStr As String
        Try
            For i = 0 To 4
                ' One dirty slot is enough to trigger a single SaveAllCascades call for all slots,
                ' so the loop stops at the first dirty flag.
                If bCascDirty(i) Then
                    'Save loop if different from loops in memory
                    Call SaveAllCascades()
                    Exit For
                End If
            Next
            ' The cast assumes every item in cboLpFrom is a SimpleLpItems. A SelectedIndex of -1
            ' would throw, and the Catch block below reports it.
            Dim oNew As SimpleLpItems = CType(cboLpFrom.Items(cboLpFrom.SelectedIndex), SimpleLpItems)
            iLpFrom = oNew.LoopNumber
            sTmpStr = oNew.LoopName
            ' The min and max output labels show the chosen source's name between the "@" prefix
            ' and the localized start-of-output and end-of-output strings.
            lblMinOut.Text = "@ " & sTmpStr & " " & RM.Rs("STOU")
            lblMaxOut.Text = "@ " & sTmpStr & " " & RM.Rs("ENDOU")
            ' FillLp1 receives iLpFrom as its argument, but it also reads the shared iLpFrom field
            ' directly.
            Call FillLp1(iLpFrom)

            ' The flags are cleared only after the rebuild, so the new source starts with no
            ' pending edits as far as this form tracks.
            For i = 0 To 4
                bCascDirty(i) = False
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cboLPFromSelect")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

#Region "Number entry and buttons"

    ''' <summary>
    ''' Opens the number-entry dialog for the target slot idx (1 to 5), for the value kind iType,
    ''' with obj as the text box the dialog works on. The prompt names the source and the target
    ''' loop. Output-range kinds also pass the target's current MinOut and MaxOut to the dialog.
    ''' </summary>
    Private Sub CallNumber(ByVal obj As TextBox, ByVal idx As Integer, ByVal iType As Integer)
        Dim LpFrom As Integer 'Holds cascFrom loop ID
        Dim LngNum As Integer
        Dim ToName As String
        Dim CascFromName As String
        Dim sTxt As String
        Dim dblMaxOut As Double
        Dim dblMinOut As Double
        Dim i As Integer

        Try
            LpFrom = iLpFrom

            ' With no source loop there is no cascade to edit, so no dialog opens.
            If iLpFrom = MAXSET Then
                Exit Sub
            End If

            ' idx - 1 maps slot 1 to 5 onto flag index 0 to 4. Any idx outside 1 to 5 raises an
            ' index error here, which the Catch block reports.
            bCascDirty(idx - 1) = False
            ' Each case resolves the slot's loop number to its name by scanning AllCasc, and an
            ' empty slot (MAXSET) exits without a dialog. If no entry matches, ToName stays
            ' Nothing and LngNum stays 0.
            Select Case idx
                Case 1
                    If iLp1 = MAXSET Then
                        Exit Sub
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = iLp1 Then
                                ToName = AllCasc(i).LoopName
                                LngNum = iLp1
                                Exit For
                            End If
                        Next
                    End If
                Case 2
                    If ilp2 = MAXSET Then
                        Exit Sub
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp2 Then
                                ToName = AllCasc(i).LoopName
                                LngNum = ilp2
                                Exit For
                            End If
                        Next
                    End If
                Case 3
                    If ilp3 = MAXSET Then
                        Exit Sub
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp3 Then
                                ToName = AllCasc(i).LoopName
                                LngNum = ilp3
                                Exit For
                            End If
                        Next

                    End If
                Case 4
                    If ilp4 = MAXSET Then
                        Exit Sub
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp4 Then
                                ToName = AllCasc(i).LoopName
                                LngNum = ilp4
                                Exit For
                            End If
                        Next
                    End If
                Case 5
                    If ilp5 = MAXSET Then
                        Exit Sub
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp5 Then
                                ToName = AllCasc(i).LoopName
                                LngNum = ilp5
                                Exit For
                            End If
                        Next
                    End If
            End Select

            ' Looks up the source loop's display name in the same way.
            For i = 0 To MINOUT
                If AllCasc(i).LoopNumber = iLpFrom Then
                    CascFromName = AllCasc(i).LoopName
                    Exit For
                End If
            Next
            ' The prompt text is built from localized "from" and "to" resource strings placed
            ' around the two loop names.
            sTxt = RM.Rs("CASFR") & " " & CascFromName & " " & RM.Rs("CASTO") & " " & ToName

            Dim FrmInForm As New frmInNumber
            FrmInForm.Visible = False
            FrmInForm.SetMasterCtl(obj)
            ' SetUnitLoop is called first with the source loop and then with the target loop, on
            ' the same working unit.
            FrmInForm.SetUnitLoop(WrkgUnit, LpFrom)
            FrmInForm.SetUnitLoop(WrkgUnit, LngNum)
            FrmInForm.IsPump(False)
            ' The label index is iType offset by MINSET, so iType is expected to be at least
            ' MINSET.
            FrmInForm.SetExistingValue(sLabels(iType - MINSET), obj.Text)

            ' For the output-range kinds, entry is limited to -100 through 100. The target's range
            ' is read by indexing AllCasc directly with the loop number LngNum, unlike the
            ' searches above, which match on LoopNumber.
            If iType = MINOUT Or iType = MAXOUT Then 'Set within out limits (out ranges)
                dblMinOut = AllCasc(LngNum).MinOut
                dblMaxOut = AllCasc(LngNum).MaxOut
                FrmInForm.SetLimits(-100, 100)
                FrmInForm.SetCascOut(dblMinOut, dblMaxOut)
            Else
                ' Every other value kind passes a zero output range.
                FrmInForm.SetCascOut(0, 0)
            End If

            FrmInForm.SetChangeItem(iType)
            FrmInForm.Cascade(idx, sTxt)
            ' ShowDialog blocks until the user closes the dialog, and the form is then disposed
            ' because it was created only for this call.
            FrmInForm.ShowDialog()
            FrmInForm.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-CallNumber")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Toggles a target's Yes/No button and copies the new state into LoopActive on every AllCasc
    ''' entry whose LoopNumber equals iLp.
    ''' </summary>
    Private Sub SetButton(ByVal oCmd As Button, ByVal iLp As Integer)
        Dim Bool As Boolean
        Dim Idx As Integer
        Dim strNo As String
        Dim strYes As String

        Idx = 255
        Bool = False
        Try
            ' The comparison uses the localized strings, so any button text other than the
            ' localized NO, including YES or an empty text, switches the button to NO and the loop
            ' to inactive.
            strNo = RM.Rs("NO")
            strYes = RM.Rs("YES")
            'Toggle between Yes and No
            If oCmd.Text = strNo Then 'Turn selected
                oCmd.ForeColor = clrcmdSelFore
                oCmd.BackColor = clrCmdSelBack
                oCmd.Text = strYes
                Bool = True
            Else 'Turn non-selected
                oCmd.ForeColor = clrCmdFore
                oCmd.BackColor = clrCmdBack
                oCmd.Text = strNo
                Bool = False
            End If

            'Set LoopActive
            For Idx = 0 To MINOUT

                ' Every matching entry is updated, not only the first one found.
                If AllCasc(Idx).LoopNumber = iLp Then
                    AllCasc(Idx).LoopActive = Bool
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-SetButton")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' When obj is chosen in box idx, removes that loop from the other four boxes, so one loop
    ''' cannot fill two slots. Choosing NONE removes nothing, since NONE must remain in every list.
    ''' </summary>
    Private Sub RemoveItem(ByVal obj As SimpleLpItems, ByVal idx As Integer)
        'Removes the item from the other combo boxes.
        Dim oNew As SimpleLpItems = Nothing
        Try
            If obj.LoopNumber = MAXSET Then
                Exit Sub
            End If
            'idx depends on which box this is.
            'For cboLp1.
            If idx = 1 Then
            Else
                ' If the other box currently holds this loop, the shared instance is removed by
                ' reference and that box falls back to NONE at index 0.
                If iLp1 = obj.LoopNumber Then
                    cboLp1.Items.Remove(obj)
                    'Select the NONE item on the list.
                    cboLp1.SelectedIndex = 0
                    cboLp1.Refresh()

                Else  'Check the rest of the list.
                    ' Otherwise the list is searched by loop number. Exit For right after Remove
                    ' matters, because continuing a For Each over a collection that has just been
                    ' changed would throw.
                    For Each oNew In cboLp1.Items
                        If oNew.LoopNumber = obj.LoopNumber Then
                            cboLp1.Items.Remove(oNew)
                            cboLp1.Refresh()
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Boxes 2 to 5 repeat the same steps against their own slot variables, and the box
            ' that made the choice is skipped.
            If idx = 2 Then
            Else
                If ilp2 = obj.LoopNumber Then
                    cboLp2.Items.Remove(obj)
                    'Select the NONE item on the list.
                    cboLp2.SelectedIndex = 0
                    cboLp2.Refresh()
                Else  'Check the rest of the list.
                    For Each oNew In cboLp2.Items
                        If oNew.LoopNumber = obj.LoopNumber Then
                            cboLp2.Items.Remove(oNew)
                            cboLp2.Refresh()
                            Exit For
                        End If
                    Next
                End If
            End If
            If idx = 3 Then
            Else
                If ilp3 = obj.LoopNumber Then
                    cboLp3.Items.Remove(obj)
                    'Select the NONE item on the list.
                    cboLp3.SelectedIndex = 0
                    cboLp3.Refresh()
                Else  'Check the rest of the list.
                    For Each oNew In cboLp3.Items
                        If oNew.LoopNumber = obj.LoopNumber Then
                            cboLp3.Items.Remove(oNew)
                            cboLp3.Refresh()
                            Exit For
                        End If
                    Next
                End If
            End If
            If idx = 4 Then
            Else
                If ilp4 = obj.LoopNumber Then
                    cboLp4.Items.Remove(obj)
                    'Select the NONE item on the list.
                    cboLp4.SelectedIndex = 0
                    cboLp4.Refresh()

                Else  'Check the rest of the list.
                    For Each oNew In cboLp4.Items
                        If oNew.LoopNumber = obj.LoopNumber Then
                            cboLp4.Items.Remove(oNew)
                            cboLp4.Refresh()
                            Exit For
                        End If
                    Next
                End If
            End If
            If idx = 5 Then
            Else
                If ilp5 = obj.LoopNumber Then
                    cboLp5.Items.Remove(obj)
                    'Select the NONE item on the list.
                    cboLp5.SelectedIndex = 0
                    cboLp5.Refresh()
                Else  'Check the rest of the list.
                    For Each oNew In cboLp5.Items
                        If oNew.LoopNumber = obj.LoopNumber Then
                            cboLp5.Items.Remove(oNew)
                            cboLp5.Refresh()
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ' A failure part-way leaves the boxes already processed changed and the rest
            ' untouched.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-RemoveItem")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

End Class
