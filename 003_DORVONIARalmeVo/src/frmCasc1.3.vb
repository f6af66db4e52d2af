' Drives the cascade setup form for the working unit. FillAllcasc1 copies each loop's cascade
' settings from goLoops into AllCasc, turning gain and offset into a start and end output, and
' adds a none entry at slot MAXSET. FillLpFrom lists the loops that may feed a cascade, SetFromLp
' selects one of them by name, and FillRow shows the row for each of the five target loops held in
' iLp1 to ilp5. SaveCasc turns a row's output span back into gain and offset and writes it through
' the ChangeCasc calls. AllCasc must be filled before the list, the rows or a save read it, and
' WrkgUnit, set on load, picks the unit for every call.
Option Explicit On


Partial Public Class frmCasc1
    Inherits System.Windows.Forms.Form

    '***********************************************************************

    Public Sub SetFromLp(ByVal FromLp As Integer)
        Dim i As Integer
        Dim sFrom As String

        ' Any loop index outside 0 to MAXSET-1, including the MAXSET value itself, falls back to
        ' the none text, so the search below looks for the none entry by that name.
        If FromLp >= 0 And FromLp < MAXSET Then
            sFrom = goLoops(WrkgUnit, FromLp).LpName

        Else
            sFrom = RM.Rs("NONE")
        End If
        ' Matching is by display name, not by loop number. The loop does not stop at the first
        ' hit, so the last entry with that name wins. If no entry matches, the current selection
        ' is left unchanged.
        For i = 0 To cboLpFrom.Items.Count - 1
            ' The items are the SimpleLpItems that FillLpFrom adds. LoopName is read late-bound
            ' through the Object item.
            If cboLpFrom.Items(i).LoopName = sFrom Then
                cboLpFrom.SelectedIndex = i
            End If
        Next
    End Sub
    Private Sub frmCasc1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Try
            ' The load is logged only when a logger exists, so the form still opens without one.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmCasc1 Load")
            BackColor = clrFormBack

            '' check workingunit here
            WrkgUnit = UnitNumber

            PositionScreen(Me)
            ' The cascade panel is kept 20 smaller than the form in each direction and placed at
            ' 5,5, which leaves a margin around it.
            Pnlcasc.Width = Width - 20
            Pnlcasc.Height = Height - 20
            Pnlcasc.Top = 5

            Pnlcasc.Left = 5
            Panel1.Visible = True
            Panel2.Visible = True
            Panel3.Visible = True
            Panel4.Visible = True
            Panel5.Visible = True
            Pnlcasc.Visible = True
            ' Clears the dirty flags for the five rows, which are indexed 0 to 4, so a freshly
            ' opened form starts with nothing pending.
            For i = 0 To 4
                bCascDirty(i) = False
            Next
        Catch ex As Exception
            ' Errors are shown with their stack trace and also written to the log file when a
            ' logger exists. The same pattern is used by every method below.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Cascade-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' A span under 1 in either direction is widened to 1 so the gain stays finite, e.g. MinOut 50
    ''' and MaxOut 50.5 become 50 and 51, giving gain 100. SaveCasc and the number pad use it.
    ''' </summary>
    Friend Shared Sub WidenCascSpan(ByRef dMinOut As Double, ByRef maxout As Double)
        Dim difference As Single
        ' The span is taken as an absolute value, so a reversed pair such as MinOut 60 and MaxOut
        ' 59.5 also counts as 0.5 and becomes 60 and 61.
        If maxout > dMinOut Then
            difference = CSng(maxout - dMinOut)
        Else
            difference = CSng(dMinOut - maxout)
        End If
        If difference < 1 Then 'differnce is Zero
            maxout = dMinOut + 1
            ' The cap keeps the end output within 100. For example, MinOut 99.5 and MaxOut 99.8
            ' would become 99.5 and 100.5, so they are set to 99 and 100 instead.
            If maxout > 100 Then
                maxout = 100
                dMinOut = 99  ' Added because people could not save their data
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one row, idx 1 to 5, back to the loop it targets. For example, MinOut 20 and MaxOut
    ''' 70 give gain 100/50 = 2 and offset 20. FillAllcasc1 turns those back into 20 and 70.
    ''' </summary>
    Private Sub SaveCasc(ByVal idx As Integer)
        Dim sel As Boolean
        Dim offset, minset, dMaxSet, maxout, dMinOut As Double
        Dim gain As Double
        Dim i, indx, linear, cascenable As Integer
        Dim udtLoop As LpItems = New LpItems

        sel = False
        linear = 0
        cascenable = 0
        Try
            ' Maps the row number to the loop chosen for that row. Any other idx leaves indx at
            ' its default of 0.
            Select Case idx
                Case 1
                    indx = iLp1
                Case 2
                    indx = ilp2
                Case 3
                    indx = ilp3
                Case 4
                    indx = ilp4
                Case 5
                    indx = ilp5

            End Select
            ' Indexes past the last loop slot end the save before anything is written.
            If indx > MINOUT Then
                Exit Sub
            End If
            ' Row values are read from AllCasc, not from the text boxes, so edits must already be
            ' stored there. If no entry has this loop number, every value stays 0, and the loop is
            ' written with gain 0 and offset 0.
            For i = 0 To MINOUT
                If indx = AllCasc(i).LoopNumber Then
                    sel = AllCasc(i).LoopActive
                    If sel Then
                        cascenable = 1
                    Else
                        cascenable = 0
                    End If
                    minset = AllCasc(i).MinSet
                    dMaxSet = AllCasc(i).MaxSet
                    dMinOut = AllCasc(i).MinOut
                    maxout = AllCasc(i).MaxOut
                    WidenCascSpan(dMinOut, maxout)
                    ' A reversed span of 1 or more is not changed by WidenCascSpan and gives a
                    ' negative gain. For example, MinOut 60 and MaxOut 40 give 100/(40-60) = -5.
                    gain = 100 / (maxout - dMinOut)
                    offset = dMinOut
                    Exit For
                End If
            Next i

            ' Linear is 0 only when a proportional-only source drives an on/off target. Every
            ' other pairing writes 1.
            If goLoops(WrkgUnit, iLpFrom).LoopType = clsB310Loop.LpType.Prop_Only And goLoops(WrkgUnit, indx).LoopType = clsB310Loop.LpType.On_Off Then
                linear = 0
            Else
                linear = 1
            End If
            ' The source, the limits, the scaling and the linear flag are written first. Enable is
            ' sent last, together with the source loop.
            ChangeCascFrom(WrkgUnit, indx, iLpFrom)
            ChangeCascMinSet(WrkgUnit, indx, minset)
            ChangeCascMaxSet(WrkgUnit, indx, dMaxSet)
            ChangeCascOffset(WrkgUnit, indx, offset)
            ChangeCascGain(WrkgUnit, indx, gain)
            ChangeCascLinear(WrkgUnit, indx, linear)

            ChangeCascEnable(WrkgUnit, indx, iLpFrom, cascenable)


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Cascade-SaveCasc")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub
    Private Sub FillControls()
        Try
            ' The slots are filled out of screen order. Slots 1 and 3 carry an "@ " prefix so the
            ' output labels read as "at" the set point beside them.
            sLabels(0) = RM.Rs("STSP") '  Start Set Point
            sLabels(2) = RM.Rs("ENDSP") ' End Set Point
            sLabels(1) = "@ " & RM.Rs("STOU") 'Start Output
            sLabels(3) = "@ " & RM.Rs("ENDOU") 'End Output
            sLabels(4) = RM.Rs("EN") ' Enabled
            sLabels(5) = RM.Rs("LPS") ' Loops

            lblMinSet.Text = sLabels(0)  ' Start Set Point
            lblMinOut.Text = sLabels(1)  'Start Output
            lblMaxSet.Text = sLabels(2) 'End Set Point
            lblMaxOut.Text = sLabels(3) 'End Output
            lblLoop.Text = sLabels(5) ' Loops
            lblEnable.Text = sLabels(4) ' Enabled

            'Setting Active button Colours/Fore Colours
            cmdActive1.BackColor = clrCmdBack
            ' Every Active button starts with the normal colours. FillRow later switches a button
            ' to the selected colours when its loop is active.
            cmdActive1.ForeColor = clrCmdFore
            cmdActive2.BackColor = clrCmdBack
            cmdActive2.ForeColor = clrCmdFore
            cmdActive3.BackColor = clrCmdBack
            cmdActive3.ForeColor = clrCmdFore
            cmdActive4.BackColor = clrCmdBack
            cmdActive4.ForeColor = clrCmdFore
            cmdActive5.BackColor = clrCmdBack
            cmdActive5.ForeColor = clrCmdFore
            lblCascFrom.Text = RM.Rs("CASFR")
            lblTo.Text = RM.Rs("CASTO")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Cascade-FillControls")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillAllcasc1()
        Try
            Dim i As Integer
            Dim udt As LpItems
            Dim udt1 As LpItems
            i = 0

            ' Slots 0 to MINOUT mirror the same-numbered loops of the working unit. LoopNumber and
            ' CboIdx both equal the slot, which is how the other methods find a loop again.
            For i = 0 To MINOUT
                Dim MaxOutput, minOutput As Double
                udt = New LpItems
                udt.LoopNumber = i
                udt.LoopName = goLoops(WrkgUnit, i).LpName
                udt.LoopType = goLoops(WrkgUnit, i).LoopType
                udt.MinSet = goLoops(WrkgUnit, i).CascadeLoLim
                udt.MaxSet = goLoops(WrkgUnit, i).CascadeHiLim
                udt.CascGain = goLoops(WrkgUnit, i).CascadeGain
                udt.casclinear = CShort(goLoops(WrkgUnit, i).CascLinear)
                udt.CascOffset = goLoops(WrkgUnit, i).CascadeOffset
                udt.OutDevA = goLoops(WrkgUnit, i).OutputADevice
                udt.InpDev = goLoops(WrkgUnit, i).InputDevice
                udt.InpType = goLoops(WrkgUnit, i).InputType
                udt.OutAType = goLoops(WrkgUnit, i).OutputTypeA
                If Not goLoops(WrkgUnit, i).CascadeEnable Then
                    udt.LoopActive = False
                Else
                    udt.LoopActive = True
                End If
                udt.CboIdx = i


                If goLoops(WrkgUnit, i).Primary Then
                    udt.Primary = 1
                Else
                    udt.Primary = 0
                End If
                ' Rebuilds the output span from gain and offset. For example, gain 2 and offset 20
                ' give MinOut 20 and MaxOut 100/2 + 20 = 70, while gain 0.5 and offset 10 give
                ' 210, which is not capped here.
                minOutput = udt.CascOffset
                ' A gain of 0 would divide by zero, so it is shown as an end output of 100.
                If udt.CascGain = 0 Then
                    MaxOutput = 100
                Else
                    MaxOutput = 100 / udt.CascGain + udt.CascOffset
                End If
                udt.MaxOut = MaxOutput
                udt.MinOut = minOutput
                AllCasc(i) = udt
            Next

            ' The none entry sits in slot MAXSET and has LoopType -1, so it matches none of the
            ' loop types that FillLpFrom accepts. FillRow shows a row pointing at MAXSET as blank.
            udt1 = New LpItems
            udt1.LoopNumber = MAXSET
            udt1.LoopName = RM.Rs("NONE")
            udt1.LoopType = -1
            udt1.MinSet = 0
            udt1.MaxSet = 0
            udt1.CascGain = 0
            udt1.casclinear = 0
            udt1.CascOffset = 0
            udt1.Primary = 0
            udt1.CboIdx = MAXSET
            AllCasc(MAXSET) = udt1
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Cascade-FillAllCasc1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillLpFrom()
        Dim i, j, indx As Integer
        Dim udt As SimpleLpItems
        i = 0
        j = 0
        indx = 0
        Try
            ' The list is rebuilt from AllCasc, so FillAllcasc1 must run first. Otherwise the
            ' types and names tested below are stale or empty.
            cboLpFrom.Items.Clear()
            For i = 0 To MINOUT
                ' An analog loop (LT_ANALOG, Remote_OA in another version) qualifies except for the
                ' loop named "ExhstHtr", and Stepper only when its input is a setpoint program. The
                ' unit's own kinds that FillLp1 finds targets for (pH, DO, flow) qualify as well.
                If AllCasc(i).LoopType = CInt(clsB310Loop.LpType.LT_PH) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.LT_DO) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.LT_FLOW) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.PID) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.Prop_Only) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.Flow_Distrib) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.Man_Chooser) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.Lo_Wins) Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.Hi_Wins) Or (AllCasc(i).LoopType = CInt(clsB310Loop.LpType.LT_ANALOG) And Not AllCasc(i).LoopName = "ExhstHtr") Or AllCasc(i).LoopType = CInt(clsB310Loop.LpType.SP_Prgm) Or (AllCasc(i).LoopType = CInt(clsB310Loop.LpType.Stepper) And AllCasc(i).InpType = clsB310Loop.InType.SetpointProgram) Then
                    udt = New SimpleLpItems
                    udt.LoopNumber = AllCasc(i).LoopNumber
                    udt.LoopName = AllCasc(i).LoopName
                    ' CboIdx keeps the AllCasc slot, not the list position, because skipped loops
                    ' make the two differ.
                    udt.CboIdx = i
                    cboLpFrom.Items.Add(udt)
                End If
            Next

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Cascade-FillLpFrom")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The five cases differ only in which loop field and which row controls they use, so a change
    ''' to one case must be repeated in all of them.
    ''' </summary>
    Private Sub FillRow(ByVal idx As Integer)
        Dim i, index As Integer
        index = MAXSET
        i = MAXSET
        Try
            Select Case idx
                Case 1
                    ' A row pointing at MAXSET shows empty fields and a NO button, because the
                    ' none entry has no span of its own.
                    If iLp1 = MAXSET Then
                        txtMinSet1.Text = ""
                        txtMaxSet1.Text = ""
                        txtMinOut1.Text = ""
                        txtMaxOut1.Text = ""
                        cmdActive1.ForeColor = clrCmdFore
                        cmdActive1.BackColor = clrCmdBack
                        cmdActive1.Text = RM.Rs("NO")

                    Else
                        ' The scan does not stop at the first match. If no AllCasc entry has this
                        ' loop number, the fields keep whatever text they held before.
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = iLp1 Then
                                ' Set points go through FormatDecimal for this loop, while outputs
                                ' use a fixed "##0.0". For example, 70 shows as "70.0" and 123.456
                                ' as "123.5".
                                txtMinSet1.Text = FormatDecimal(WrkgUnit, iLp1, CStr(AllCasc(i).MinSet))
                                txtMaxSet1.Text = FormatDecimal(WrkgUnit, iLp1, CStr(AllCasc(i).MaxSet))
                                txtMinOut1.Text = Format(AllCasc(i).MinOut, "##0.0")
                                txtMaxOut1.Text = Format(AllCasc(i).MaxOut, "##0.0")
                                ' An active loop gets the selected colours and YES. Otherwise the
                                ' button is reset to the normal colours, so a row never keeps the
                                ' look of a loop shown earlier.
                                If AllCasc(i).LoopActive Then
                                    cmdActive1.ForeColor = clrcmdSelFore
                                    cmdActive1.BackColor = clrCmdSelBack
                                    cmdActive1.Text = RM.Rs("YES")
                                Else
                                    cmdActive1.ForeColor = clrCmdFore
                                    cmdActive1.BackColor = clrCmdBack
                                    cmdActive1.Text = RM.Rs("NO")
                                End If
                            End If
                        Next
                    End If
                Case 2
                    ' Same as row 1, using ilp2 and the row 2 controls.
                    If ilp2 = MAXSET Then
                        txtMinSet2.Text = ""
                        txtMaxSet2.Text = ""
                        txtMinOut2.Text = ""
                        txtMaxOut2.Text = ""
                        cmdActive2.ForeColor = clrCmdFore
                        cmdActive2.BackColor = clrCmdBack
                        cmdActive2.Text = RM.Rs("NO")
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp2 Then
                                txtMinSet2.Text = FormatDecimal(WrkgUnit, ilp2, CStr(AllCasc(i).MinSet))
                                txtMaxSet2.Text = FormatDecimal(WrkgUnit, ilp2, CStr(AllCasc(i).MaxSet))
                                txtMinOut2.Text = Format(AllCasc(i).MinOut, "##0.0")
                                txtMaxOut2.Text = Format(AllCasc(i).MaxOut, "##0.0")
                                If AllCasc(i).LoopActive Then
                                    cmdActive2.ForeColor = clrcmdSelFore
                                    cmdActive2.BackColor = clrCmdSelBack
                                    cmdActive2.Text = RM.Rs("YES")
                                Else
                                    cmdActive2.ForeColor = clrCmdFore
                                    cmdActive2.BackColor = clrCmdBack
                                    cmdActive2.Text = RM.Rs("NO")
                                End If
                            End If
                        Next
                    End If
                Case 3
                    ' Same as row 1, using ilp3 and the row 3 controls.
                    If ilp3 = MAXSET Then
                        txtMinSet3.Text = ""
                        txtMaxSet3.Text = ""
                        txtMinOut3.Text = ""
                        txtMaxOut3.Text = ""
                        cmdActive3.ForeColor = clrCmdFore
                        cmdActive3.BackColor = clrCmdBack
                        cmdActive3.Text = RM.Rs("NO")
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp3 Then
                                txtMinSet3.Text = FormatDecimal(WrkgUnit, ilp3, CStr(AllCasc(i).MinSet))
                                txtMaxSet3.Text = FormatDecimal(WrkgUnit, ilp3, CStr(AllCasc(i).MaxSet))
                                txtMinOut3.Text = Format(AllCasc(i).MinOut, "##0.0")
                                txtMaxOut3.Text = Format(AllCasc(i).MaxOut, "##0.0")
                                If AllCasc(i).LoopActive Then
                                    cmdActive3.ForeColor = clrcmdSelFore
                                    cmdActive3.BackColor = clrCmdSelBack
                                    cmdActive3.Text = RM.Rs("YES")
                                Else
                                    cmdActive3.ForeColor = clrCmdFore
                                    cmdActive3.BackColor = clrCmdBack
                                    cmdActive3.Text = RM.Rs("NO")
                                End If
                            End If
                        Next
                    End If
                Case 4
                    ' Same as row 1, using ilp4 and the row 4 controls.
                    If ilp4 = MAXSET Then
                        txtMinSet4.Text = ""
                        txtMaxSet4.Text = ""
                        txtMinOut4.Text = ""
                        txtMaxOut4.Text = ""
                        cmdActive4.ForeColor = clrCmdFore
                        cmdActive4.BackColor = clrCmdBack
                        cmdActive4.Text = RM.Rs("NO")
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp4 Then
                                txtMinSet4.Text = FormatDecimal(WrkgUnit, ilp4, CStr(AllCasc(i).MinSet))
                                txtMaxSet4.Text = FormatDecimal(WrkgUnit, ilp4, CStr(AllCasc(i).MaxSet))
                                txtMinOut4.Text = Format(AllCasc(i).MinOut, "##0.0")
                                txtMaxOut4.Text = Format(AllCasc(i).MaxOut, "##0.0")
                                If AllCasc(i).LoopActive Then
                                    cmdActive4.ForeColor = clrcmdSelFore
                                    cmdActive4.BackColor = clrCmdSelBack
                                    cmdActive4.Text = RM.Rs("YES")
                                Else
                                    cmdActive4.ForeColor = clrCmdFore
                                    cmdActive4.BackColor = clrCmdBack
                                    cmdActive4.Text = RM.Rs("NO")
                                End If
                            End If
                        Next
                    End If
                Case 5
                    ' Same as row 1, using ilp5 and the row 5 controls.
                    If ilp5 = MAXSET Then
                        txtMinSet5.Text = ""
                        txtMaxSet5.Text = ""
                        txtMinOut5.Text = ""
                        txtMaxOut5.Text = ""
                        cmdActive5.ForeColor = clrCmdFore
                        cmdActive5.BackColor = clrCmdBack
                        cmdActive5.Text = RM.Rs("NO")
                    Else
                        For i = 0 To MINOUT
                            If AllCasc(i).LoopNumber = ilp5 Then
                                txtMinSet5.Text = FormatDecimal(WrkgUnit, ilp5, CStr(AllCasc(i).MinSet))
                                txtMaxSet5.Text = FormatDecimal(WrkgUnit, ilp5, CStr(AllCasc(i).MaxSet))
                                txtMinOut5.Text = Format(AllCasc(i).MinOut, "##0.0")
                                txtMaxOut5.Text = Format(AllCasc(i).MaxOut, "##0.0")
                                If AllCasc(i).LoopActive Then
                                    cmdActive5.ForeColor = clrcmdSelFore
                                    cmdActive5.BackColor = clrCmdSelBack
                                    cmdActive5.Text = RM.Rs("YES")
                                Else
                                    cmdActive5.ForeColor = clrCmdFore
                                    cmdActive5.BackColor = clrCmdBack
                                    cmdActive5.Text = RM.Rs("NO")
                                End If
                            End If
                        Next
                    End If

            End Select
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Cascade-FillRow")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

End Class
