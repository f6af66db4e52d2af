#Region " Imports "
Imports System.IO.Ports
Imports System.IO
Imports B310CTRL
Imports QUAVOVEXSerial
Imports System.Management
Imports DORVONIA.RalmeVo.Globals
#End Region
Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region "Fill"

    ''' <summary>
    ''' Fills the three pump panels on the page with the pump records PumpData(iStart),
    ''' PumpData(iStart + 1) and PumpData(iStart + 2), then enables the Prev and Next buttons from
    ''' IsNextPump. Each panel is handled the same way. If the slot's LoopNum is "255", the panel is
    ''' hidden. Otherwise the panel is shown, its timer and amount fields are reset, and every mode
    ''' and assignment button goes back to the default colours before the one matching ControlMode
    ''' and PumpAsgn is highlighted. The reset matters because the same controls are reused on every
    ''' page, so a highlight left from the last page would otherwise stay lit. Any exception stops
    ''' the fill where it happens, and is reported and logged.
    ''' </summary>
    Private Sub FillControls(ByVal iStart As Integer)
        ' Holds the loop index a cascaded loop takes its setpoint from, so that loop's name can be
        ' shown on the assignment label.
        Dim iAsgn As Integer
        Dim sMode() As String
        Dim iCount As Integer = 0
        Dim iDummy As Integer = 0
        ReDim sMode(10)
        Try

            ' Only start indexes 0 to 10 are filled; anything else returns before any control is
            ' touched. With iStart = 10 the panels read PumpData(10), PumpData(11) and
            ' PumpData(12), so the array must reach iStart + 2 for the last page.
            If iStart < 0 Then Exit Sub
            If iStart > 10 Then Exit Sub
            ' The shared form field iPanel is set to 255 on every fill, before any panel is
            ' rebuilt.
            iPanel = 255
            ' iCount is the base record index: panel 1 shows iCount, panel 2 shows iCount + 1 and
            ' panel 3 shows iCount + 2.
            iCount = iStart
            'Pump 1 Variables
            'Label Header Block
            lblLoop1.BackColor = clrButtonDefaultBack
            'Label Header Block
            If PumpData(iCount).LoopNum = "255" Then    'Disable Not Assiged
                ' The check is a string comparison against "255". A slot holding it is both hidden
                ' and disabled, so none of its buttons can be clicked, and the rest of its
                ' controls keep whatever the previous page left in them.
                Panel1.Enabled = False
                Panel1.Visible = False
            Else
                Panel1.Visible = True
                Panel1.Enabled = True
                lblLoop1.Text = PumpData(iCount).LoopName
                ' The prime button's Tag gets the slot's loop number again on every fill, so it
                ' always matches the pump now shown in this panel rather than the pump that was
                ' shown there before.
                cmdPrime1.Tag = PumpData(iCount).LoopNum
                txtPWM1.Text = PumpData(iCount).PWM
                ' Puts the panel's group boxes back to their starting layout, with 11 and 12 shown
                ' and 13 and 14 hidden, whatever layout the previous pump in this panel was left
                ' in.
                GroupBox14.Visible = False
                GroupBox13.Visible = False
                GroupBox11.Visible = True
                GroupBox12.Visible = True
                ' The amount field, the three duration buttons and iTime1 are cleared, so a
                ' duration picked for one pump is not carried over to the next pump paged into
                ' this panel.
                txtAmount1.Text = "0.0"
                cmd15Min1.BackColor = clrCmdBack
                cmd15Min1.ForeColor = clrCmdFore
                cmd30Min1.BackColor = clrCmdBack
                cmd30Min1.ForeColor = clrCmdFore
                cmd60Min1.BackColor = clrCmdBack
                cmd60Min1.ForeColor = clrCmdFore
                iTime1 = 0
                ' The calibrated flow rate goes through CStr and then AutoFormat before it is
                ' shown on the label.
                lblCalVal1.Text = AutoFormat(CStr(PumpData(iCount).CalFlowRate))
                ' All three mode buttons get the default colours first, so after the Select below
                ' at most one of them is highlighted.
                cmdOff1.BackColor = clrCmdBack
                cmdOff1.ForeColor = clrCmdFore
                cmdPrime1.BackColor = clrCmdBack
                cmdPrime1.ForeColor = clrCmdFore
                cmdManual1.BackColor = clrCmdBack
                cmdManual1.ForeColor = clrCmdFore
                ' LpType 10 shows the remove button and hides the PWM label and field; any other
                ' type does the reverse. Both branches set every one of these controls, so nothing
                ' is left over from the pump shown here before.
                If PumpData(iCount).LpType = 10 Then        'Pacing Wheel
                    cmdRmv1.Visible = True
                    cmdRmv1.Enabled = True
                    lblPWM1.Visible = False
                    txtPWM1.Visible = False
                Else
                    cmdRmv1.Visible = False
                    cmdRmv1.Enabled = False
                    lblPWM1.Visible = True
                    txtPWM1.Visible = True
                End If
                ' ControlMode 0 highlights Off, 2 highlights Manual and 8 highlights Prime. For
                ' example, a record with ControlMode 8 leaves Off and Manual in the default
                ' colours and paints Prime. Any other value shows a message with the record index,
                ' and all three buttons stay in the default colours.
                Select Case PumpData(iCount).ControlMode
                    Case 0      'Off
                        cmdOff1.BackColor = clrOFFBack
                        cmdOff1.ForeColor = clrOFFFore
                        iDummy = 0
                    Case 2
                        cmdManual1.BackColor = clrManualBack
                        cmdManual1.ForeColor = clrManualFore
                        iDummy = 2
                    Case 8
                        cmdPrime1.BackColor = clrPrimeBack
                        cmdPrime1.ForeColor = clrPrimeFore
                        iDummy = 0
                    Case Else
                        MsgBox("Fail Case xx " & CStr(iCount))
                End Select
                ' The eight assignment buttons are reset to the default colours before the one
                ' matching PumpAsgn is picked, so only one of them is highlighted.
                cmdNone1.BackColor = clrCmdBack
                cmdNone1.ForeColor = clrCmdFore
                cmdAcid1.BackColor = clrCmdBack
                cmdAcid1.ForeColor = clrCmdFore
                cmdBase1.BackColor = clrCmdBack
                cmdBase1.ForeColor = clrCmdFore
                cmdFoam1.BackColor = clrCmdBack
                cmdFoam1.ForeColor = clrCmdFore
                cmdLv2Wet1.BackColor = clrCmdBack
                cmdLv2Wet1.ForeColor = clrCmdFore
                cmdLv2Dry1.BackColor = clrCmdBack
                cmdLv2Dry1.ForeColor = clrCmdFore
                cmdLv3Wet1.BackColor = clrCmdBack
                cmdLv3Wet1.ForeColor = clrCmdFore
                cmdLv3Dry1.BackColor = clrCmdBack
                cmdLv3Dry1.ForeColor = clrCmdFore
                ' UnitType 1 hides the two level-3 buttons. UnitType 2 renames them "Vol. Add."
                ' and "Vol. Harv.". Any other type leaves their text and visibility as they were.
                If UnitIni(UnitNumber).UnitType = 1 Then                'Standard CCS
                    cmdLv3Wet1.Visible = False                          'Level 3 wet and Level 3 Dry don't exist
                    cmdLv3Dry1.Visible = False
                ElseIf UnitIni(UnitNumber).UnitType = 2 Then            'Down Hole 620
                    cmdLv3Wet1.Text = "Vol. Add."
                    cmdLv3Dry1.Text = "Vol. Harv."
                End If
                ' PumpAsgn 0 to 7 picks one of the eight buttons and copies that button's caption
                ' to lblAsgn1, so the label follows any renaming done above. For example, PumpAsgn
                ' 6 on a UnitType 2 unit highlights cmdLv3Wet1 and sets lblAsgn1 to "Vol. Add.".
                Select Case PumpData(iCount).PumpAsgn
                    Case 0
                        cmdNone1.BackColor = clrCmdSelBack
                        cmdNone1.ForeColor = clrcmdSelFore
                        ' With no assignment, the label shows the source loop's name only when the
                        ' pump's loop has a CascadeFrom other than -1 and CascadeEnable is True.
                        ' The loop is looked up by this unit and the slot's LoopNum. Because VB's
                        ' And evaluates both operands, both properties are always read.
                        If goLoops(UnitNumber, PumpData(iCount).LoopNum).CascadeFrom <> -1 And goLoops(UnitNumber, PumpData(iCount).LoopNum).CascadeEnable Then 'Loop is asgn to Auto Valve Cascade Loop
                            ' CascadeFrom is used directly as the loop index into goLoops for the
                            ' same unit, so it must be a valid loop index whenever cascading is
                            ' enabled.
                            iAsgn = goLoops(UnitNumber, PumpData(iCount).LoopNum).CascadeFrom
                            lblAsgn1.Text = goLoops(UnitNumber, iAsgn).LpName
                        Else
                            lblAsgn1.Text = cmdNone1.Text
                        End If
                    Case 1
                        cmdAcid1.BackColor = clrCmdSelBack
                        cmdAcid1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdAcid1.Text
                    Case 2
                        cmdBase1.BackColor = clrCmdSelBack
                        cmdBase1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdBase1.Text
                    Case 3
                        cmdFoam1.BackColor = clrCmdSelBack
                        cmdFoam1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdFoam1.Text
                        If iDummy = 2 Then iDummy = 3
                    Case 4
                        cmdLv2Wet1.BackColor = clrCmdSelBack
                        cmdLv2Wet1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdLv2Wet1.Text
                        If iDummy = 2 Then iDummy = 4
                    Case 5
                        cmdLv2Dry1.BackColor = clrCmdSelBack
                        cmdLv2Dry1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdLv2Dry1.Text
                        If iDummy = 2 Then iDummy = 12
                    Case 6
                        cmdLv3Wet1.BackColor = clrCmdSelBack
                        cmdLv3Wet1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdLv3Wet1.Text
                        If iDummy = 2 Then
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                iDummy = 19
                            Else
                                iDummy = 13
                            End If
                        End If
                    Case 7
                        cmdLv3Dry1.BackColor = clrCmdSelBack
                        cmdLv3Dry1.ForeColor = clrcmdSelFore
                        lblAsgn1.Text = cmdLv3Dry1.Text
                        If iDummy = 2 Then
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                iDummy = 20
                            Else
                                iDummy = 5
                            End If
                        End If
                    ' An assignment outside 0 to 7 shows a message and highlights no button, and
                    ' lblAsgn1 keeps the text it had before.
                    Case Else
                        MsgBox("Fail Case Asgn1")
                End Select
            End If
            'Pump 2 Variables
            'Label Header Block
            lblLoop2.BackColor = clrButtonDefaultBack
            'Label Header Block
            If PumpData(iCount + 1).LoopNum = "255" Then    'Disable Not Assiged
                ' Panel 2 repeats the panel 1 logic for record iCount + 1, using the controls
                ' numbered 2 and group boxes 21 to 24.
                Panel2.Enabled = False
                Panel2.Visible = False
            Else
                Panel2.Visible = True
                Panel2.Enabled = True
                lblLoop2.Text = PumpData(iCount + 1).LoopName
                ' Stores the loop number of record iCount + 1 on this panel's prime button.
                cmdPrime2.Tag = PumpData(iCount + 1).LoopNum
                txtPWM2.Text = PumpData(iCount + 1).PWM
                lblCalVal2.Text = AutoFormat(CStr(PumpData(iCount + 1).CalFlowRate))
                GroupBox24.Visible = False
                GroupBox23.Visible = False
                GroupBox21.Visible = True
                GroupBox22.Visible = True
                ' Clears panel 2's amount, duration highlights and iTime2 when a new pump is
                ' loaded into it.
                txtAmount2.Text = "0.0"
                cmd15Min2.BackColor = clrCmdBack
                cmd15Min2.ForeColor = clrCmdFore
                cmd30Min2.BackColor = clrCmdBack
                cmd30Min2.ForeColor = clrCmdFore
                cmd60Min2.BackColor = clrCmdBack
                cmd60Min2.ForeColor = clrCmdFore
                iTime2 = 0
                cmdOff2.BackColor = clrCmdBack
                cmdOff2.ForeColor = clrCmdFore
                cmdPrime2.BackColor = clrCmdBack
                cmdPrime2.ForeColor = clrCmdFore
                cmdManual2.BackColor = clrCmdBack
                cmdManual2.ForeColor = clrCmdFore
                ' Type 10 swaps the PWM field for the remove button, as in panel 1.
                If PumpData(iCount + 1).LpType = 10 Then    'Pacing Wheel
                    cmdRmv2.Visible = True
                    cmdRmv2.Enabled = True
                    lblPWM2.Visible = False
                    txtPWM2.Visible = False
                Else
                    cmdRmv2.Visible = False
                    cmdRmv2.Enabled = False
                    lblPWM2.Visible = True
                    txtPWM2.Visible = True
                End If
                ' Mode highlighting is the same as for panel 1; an unknown mode reports index
                ' iCount + 1.
                Select Case PumpData(iCount + 1).ControlMode
                    Case 0      'Off
                        cmdOff2.BackColor = clrOFFBack
                        cmdOff2.ForeColor = clrOFFFore
                        iDummy = 0
                    Case 2
                        cmdManual2.BackColor = clrManualBack
                        cmdManual2.ForeColor = clrManualFore
                        iDummy = 2
                    Case 8
                        cmdPrime2.BackColor = clrPrimeBack
                        cmdPrime2.ForeColor = clrPrimeFore
                        iDummy = 0
                    Case Else
                        MsgBox("Fail Case yy " & CStr(iCount + 1))
                End Select
                cmdNone2.BackColor = clrCmdBack
                cmdNone2.ForeColor = clrCmdFore
                cmdAcid2.BackColor = clrCmdBack
                cmdAcid2.ForeColor = clrCmdFore
                cmdBase2.BackColor = clrCmdBack
                cmdBase2.ForeColor = clrCmdFore
                cmdFoam2.BackColor = clrCmdBack
                cmdFoam2.ForeColor = clrCmdFore
                cmdLv2Wet2.BackColor = clrCmdBack
                cmdLv2Wet2.ForeColor = clrCmdFore
                cmdLv2Dry2.BackColor = clrCmdBack
                cmdLv2Dry2.ForeColor = clrCmdFore
                cmdLv3Wet2.BackColor = clrCmdBack
                cmdLv3Wet2.ForeColor = clrCmdFore
                cmdLv3Dry2.BackColor = clrCmdBack
                cmdLv3Dry2.ForeColor = clrCmdFore
                ' The level-3 buttons are hidden or renamed by unit type here as well, before
                ' their captions are copied to lblAsgn2.
                If UnitIni(UnitNumber).UnitType = 1 Then                'Standard CCS
                    cmdLv3Wet2.Visible = False                          'Level 3 wet and Level 3 Dry don't exist
                    cmdLv3Dry2.Visible = False
                ElseIf UnitIni(UnitNumber).UnitType = 2 Then            'Down Hole 620
                    cmdLv3Wet2.Text = "Vol. Add."
                    cmdLv3Dry2.Text = "Vol. Harv."
                End If
                ' PumpAsgn picks the highlighted button and the lblAsgn2 text, with the same 0 to
                ' 7 mapping as panel 1.
                Select Case PumpData(iCount + 1).PumpAsgn
                    Case 0
                        cmdNone2.BackColor = clrCmdSelBack
                        cmdNone2.ForeColor = clrcmdSelFore
                        ' Same cascade rule as panel 1: the source loop's name replaces "none"
                        ' only when CascadeFrom is not -1 and CascadeEnable is set.
                        If goLoops(UnitNumber, PumpData(iCount + 1).LoopNum).CascadeFrom <> -1 And goLoops(UnitNumber, PumpData(iCount + 1).LoopNum).CascadeEnable Then 'Loop is asgn to Auto Valve Cascade Loop
                            iAsgn = goLoops(UnitNumber, PumpData(iCount + 1).LoopNum).CascadeFrom
                            lblAsgn2.Text = goLoops(UnitNumber, iAsgn).LpName
                        Else
                            lblAsgn2.Text = cmdNone2.Text
                        End If
                    Case 1
                        cmdAcid2.BackColor = clrCmdSelBack
                        cmdAcid2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdAcid2.Text
                    Case 2
                        cmdBase2.BackColor = clrCmdSelBack
                        cmdBase2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdBase2.Text
                    Case 3
                        cmdFoam2.BackColor = clrCmdSelBack
                        cmdFoam2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdFoam2.Text
                        If iDummy = 2 Then iDummy = 3
                    Case 4
                        cmdLv2Wet2.BackColor = clrCmdSelBack
                        cmdLv2Wet2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdLv2Wet2.Text
                        If iDummy = 2 Then iDummy = 4
                    Case 5
                        cmdLv2Dry2.BackColor = clrCmdSelBack
                        cmdLv2Dry2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdLv2Dry2.Text
                        If iDummy = 2 Then iDummy = 12
                    Case 6
                        cmdLv3Wet2.BackColor = clrCmdSelBack
                        cmdLv3Wet2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdLv3Wet2.Text
                        If iDummy = 2 Then
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                iDummy = 19
                            Else
                                iDummy = 13
                            End If
                        End If
                    Case 7
                        cmdLv3Dry2.BackColor = clrCmdSelBack
                        cmdLv3Dry2.ForeColor = clrcmdSelFore
                        lblAsgn2.Text = cmdLv3Dry2.Text
                        If iDummy = 2 Then
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                iDummy = 20
                            Else
                                iDummy = 5
                            End If
                        End If
                    Case Else
                        MsgBox("Fail Case Asgn2")
                End Select
            End If
            'Pump 3 Variables            'Label Header Block
            lblLoop3.BackColor = clrButtonDefaultBack
            'Label Header Block
            If PumpData(iCount + 2).LoopNum = "255" Then    'Disable Not Assiged
                ' Panel 3 shows record iCount + 2, the last record the page reads, using the
                ' controls numbered 3 and group boxes 31 to 34.
                Panel3.Enabled = False
                Panel3.Visible = False
            Else
                Panel3.Visible = True
                Panel3.Enabled = True
                lblLoop3.Text = PumpData(iCount + 2).LoopName
                txtPWM3.Text = PumpData(iCount + 2).PWM
                lblCalVal3.Text = AutoFormat(CStr(PumpData(iCount + 2).CalFlowRate))
                GroupBox34.Visible = False
                GroupBox33.Visible = False
                GroupBox31.Visible = True
                GroupBox32.Visible = True
                ' Clears panel 3's amount, duration highlights and iTime3.
                txtAmount3.Text = "0.0"
                cmd15Min3.BackColor = clrCmdBack
                cmd15Min3.ForeColor = clrCmdFore
                cmd30Min3.BackColor = clrCmdBack
                cmd30Min3.ForeColor = clrCmdFore
                cmd60Min3.BackColor = clrCmdBack
                cmd60Min3.ForeColor = clrCmdFore
                iTime3 = 0
                ' Here the prime button's Tag is set after the timer reset, but it is still
                ' rewritten on every fill, as in the other panels.
                cmdPrime3.Tag = PumpData(iCount + 2).LoopNum
                cmdOff3.BackColor = clrCmdBack
                cmdOff3.ForeColor = clrCmdFore
                cmdPrime3.BackColor = clrCmdBack
                cmdPrime3.ForeColor = clrCmdFore
                cmdManual3.BackColor = clrCmdBack
                cmdManual3.ForeColor = clrCmdFore
                ' Type 10 shows the remove button in place of the PWM field, as in the other
                ' panels.
                If PumpData(iCount + 2).LpType = 10 Then    'Pacing Wheel
                    cmdRmv3.Visible = True
                    cmdRmv3.Enabled = True
                    lblPWM3.Visible = False
                    txtPWM3.Visible = False
                Else
                    cmdRmv3.Visible = False
                    cmdRmv3.Enabled = False
                    lblPWM3.Visible = True
                    txtPWM3.Visible = True
                End If
                ' Off, Manual and Prime are highlighted for modes 0, 2 and 8; any other value
                ' reports index iCount + 2 and leaves all three in the default colours.
                Select Case PumpData(iCount + 2).ControlMode
                    Case 0      'Off
                        cmdOff3.BackColor = clrOFFBack
                        cmdOff3.ForeColor = clrOFFFore
                    Case 2
                        cmdManual3.BackColor = clrManualBack
                        cmdManual3.ForeColor = clrManualFore
                    Case 8
                        cmdPrime3.BackColor = clrPrimeBack
                        cmdPrime3.ForeColor = clrPrimeFore
                    Case Else
                        MsgBox("Fail Case zz " & CStr(iCount + 2))
                End Select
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
                cmdLv3Wet3.BackColor = clrCmdBack
                cmdLv3Wet3.ForeColor = clrCmdFore
                cmdLv3Dry3.BackColor = clrCmdBack
                cmdLv3Dry3.ForeColor = clrCmdFore
                ' Applies the same unit-type hiding or renaming of the level-3 buttons to panel 3.
                If UnitIni(UnitNumber).UnitType = 1 Then                'Standard CCS
                    cmdLv3Wet3.Visible = False                          'Level 3 wet and Level 3 Dry don't exist
                    cmdLv3Dry3.Visible = False
                ElseIf UnitIni(UnitNumber).UnitType = 2 Then            'Down Hole 620
                    cmdLv3Wet3.Text = "Vol. Add."
                    cmdLv3Dry3.Text = "Vol. Harv."
                End If
                ' Highlights the button matching PumpAsgn and copies its caption to lblAsgn3; an
                ' unknown value shows a message and leaves the label unchanged.
                Select Case PumpData(iCount + 2).PumpAsgn
                    Case 0
                        cmdNone3.BackColor = clrCmdSelBack
                        cmdNone3.ForeColor = clrcmdSelFore
                        ' The cascade lookup uses record iCount + 2's loop number.
                        If goLoops(UnitNumber, PumpData(iCount + 2).LoopNum).CascadeFrom <> -1 And goLoops(UnitNumber, PumpData(iCount + 2).LoopNum).CascadeEnable Then 'Loop is asgn to Auto Valve Cascade Loop
                            iAsgn = goLoops(UnitNumber, PumpData(iCount + 2).LoopNum).CascadeFrom
                            lblAsgn3.Text = goLoops(UnitNumber, iAsgn).LpName
                        Else
                            lblAsgn3.Text = cmdNone3.Text
                        End If
                    Case 1
                        cmdAcid3.BackColor = clrCmdSelBack
                        cmdAcid3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdAcid3.Text
                    Case 2
                        cmdBase3.BackColor = clrCmdSelBack
                        cmdBase3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdBase3.Text
                    Case 3
                        cmdFoam3.BackColor = clrCmdSelBack
                        cmdFoam3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdFoam3.Text
                    Case 4
                        cmdLv2Wet3.BackColor = clrCmdSelBack
                        cmdLv2Wet3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdLv2Wet3.Text
                    Case 5
                        cmdLv2Dry3.BackColor = clrCmdSelBack
                        cmdLv2Dry3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdLv2Dry3.Text
                    Case 6
                        cmdLv3Wet3.BackColor = clrCmdSelBack
                        cmdLv3Wet3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdLv3Wet3.Text
                        If iDummy = 2 Then
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                iDummy = 19
                            Else
                                iDummy = 13
                            End If
                        End If
                    Case 7
                        cmdLv3Dry3.BackColor = clrCmdSelBack
                        cmdLv3Dry3.ForeColor = clrcmdSelFore
                        lblAsgn3.Text = cmdLv3Dry3.Text
                        If iDummy = 2 Then
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                iDummy = 20
                            Else
                                iDummy = 5
                            End If
                        End If
                    Case Else
                        MsgBox("Fail Case Asgn2")
                End Select
            End If

            ' Prev is enabled only when IsNextPump(-1) returns True, and Next only when
            ' IsNextPump(1) does. These run only after all three panels are filled, so an
            ' exception earlier in the fill leaves both buttons in their previous state.
            If IsNextPump(-1) = False Then
                cmdPrev.Enabled = False
            Else
                cmdPrev.Enabled = True
            End If
            If IsNextPump(1) = False Then
                cmdNext.Enabled = False
            Else
                cmdNext.Enabled = True
            End If

        Catch ex As Exception
            ' Any exception, such as an index past the end of PumpData or goLoops, is shown as a
            ' critical message box. Controls filled before the throw keep their new values, and
            ' the later ones keep the previous page's values.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR-FillControls")
            ' The message and stack trace are written to the file error log only when EvLogger
            ' exists; otherwise the message box is the only report.
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

#End Region

End Class
