' Sets the runtime look and text of a form that holds three matching sets of controls, one set per
' instance, each with setpoint and current-value readouts, a mode group, an assignment group, a
' total and calibration area and two numeric entry boxes. SetupControls walks the sets in order 1,
' 2, 3, giving each control a font from Globals, a caption looked up by key through Globals.RM.Rs,
' an alignment, the form's command colours and a numeric Tag. Mode, assignment and time buttons
' hold choice codes that repeat in every set. The total-reset, start, cancel, amount and set
' controls hold the instance number instead. Any exception ends the setup early and is written to
' the event log file when a logger exists.
Option Strict Off
Option Explicit On

#Region " Imports "
Imports System.IO
Imports B310CTRL.clsNBSEventLogger
#End Region

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region " Methods "


    ''' <summary>
    ''' Fills in appearance and captions for all three control sets but sets no size or position, so
    ''' layout stays as the designer left it. Captions are fetched by key from Globals.RM.Rs, so a
    ''' different key changes what the user reads. Calling it again reassigns the same values, which
    ''' returns every readout and entry box to 0.0 and overwrites any text other code has written
    ''' into them since.
    ''' </summary>
    Private Sub SetupControls()

        ' The whole method is one Try block. If an assignment throws, for example because
        ' Globals.RM is Nothing, every control after that point keeps its designer settings while
        ' those already handled keep the new ones, so the form can end up half styled.
        Try

            ' Panel100 is the only panel tinted light blue, while Panel1, Panel2 and Panel3 all
            ' get light gray.
            Me.Panel100.BackColor = System.Drawing.Color.LightBlue
            Me.Panel1.BackColor = System.Drawing.Color.LightGray

            ' Only font and alignment are set for the loop label. Its text is not assigned
            ' anywhere in this method, so it shows whatever the designer or later code puts there.
            Me.lblLoop1.Font = Globals.s20Font
            Me.lblLoop1.TextAlign = Drawing.ContentAlignment.MiddleCenter

            ' The same font rule holds throughout the method: captions and buttons use s16Font,
            ' while numeric readouts and entry boxes use s20Font.
            Me.lblSetPoint1.Font = Globals.s16Font
            ' The caption is the looked-up text with a colon appended, right-aligned so the colon
            ' ends at the label's right edge.
            Me.lblSetPoint1.Text = Globals.RM.Rs("SP") & ":"
            Me.lblSetPoint1.TextAlign = Drawing.ContentAlignment.MiddleRight

            ' The setpoint readout starts at 0.0 with black text on white, so it reads as a value
            ' box rather than a caption.
            Me.lblSetpt1.Font = Globals.s20Font
            Me.lblSetpt1.Visible = True
            Me.lblSetpt1.Text = "0.0"
            Me.lblSetpt1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblSetpt1.BackColor = System.Drawing.Color.White
            Me.lblSetpt1.ForeColor = System.Drawing.Color.Black
            ' The unit text is a fixed percent sign rather than a lookup, so it stays the same
            ' whatever language the resource lookup serves.
            Me.lblUnit1.Font = Globals.s16Font
            Me.lblUnit1.Text = "%"
            Me.lblUnit1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblUnit1.ForeColor = System.Drawing.Color.Black

            Me.lblCurrVal1.Font = Globals.s16Font
            Me.lblCurrVal1.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.lblCurrVal1.Text = Globals.RM.Rs("PV") & ":"

            ' The current-value readout gets Gainsboro instead of white. Both readouts start at
            ' 0.0, so at first the two boxes differ only by background colour.
            Me.lblCval1.Font = Globals.s20Font
            Me.lblCval1.Text = "0.0"
            Me.lblCval1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblCval1.BackColor = System.Drawing.Color.Gainsboro
            Me.lblCval1.ForeColor = System.Drawing.Color.Black

            Me.lblUnitCV1.Font = Globals.s16Font
            Me.lblUnitCV1.Text = "%"
            Me.lblUnitCV1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblUnitCV1.ForeColor = System.Drawing.Color.Black

            ' The group box takes PumpFont for its title. Each button inside sets its own s16Font
            ' explicitly, so the buttons do not inherit PumpFont from the group.
            Me.GroupBox10.Text = Globals.RM.Rs("MODE")
            Me.GroupBox10.Font = PumpFont

            ' Mode buttons get the Tags 0, 8, 2 and 16 for cmdOff1, cmdPrime1, cmdManual1 and
            ' cmdRmv1. The values differ within the group, so code that reads Tag can tell which
            ' mode button was used.
            Me.cmdOff1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdOff1.Text = Globals.RM.Rs("OFF")
            Me.cmdOff1.Font = Globals.s16Font
            Me.cmdOff1.ForeColor = clrCmdFore
            Me.cmdOff1.BackColor = clrCmdBack
            ' Tag is typed Object, so 0 is stored as a boxed Integer. Comparing it to a number
            ' needs an explicit conversion or the implicit conversions that Option Strict Off
            ' allows.
            Me.cmdOff1.Tag = 0

            Me.cmdPrime1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdPrime1.Text = Globals.RM.Rs("PRM")
            Me.cmdPrime1.Font = Globals.s16Font
            Me.cmdPrime1.ForeColor = clrCmdFore
            Me.cmdPrime1.BackColor = clrCmdBack
            Me.cmdPrime1.Tag = 8

            Me.cmdManual1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdManual1.Text = Globals.RM.Rs("ON")
            Me.cmdManual1.Font = Globals.s16Font
            Me.cmdManual1.ForeColor = clrCmdFore
            Me.cmdManual1.BackColor = clrCmdBack
            Me.cmdManual1.Tag = 2

            ' cmdRmv1 is set up fully but then hidden and disabled, and GroupBox13 is hidden as
            ' well. After this method the user cannot reach either of them until other code sets
            ' Visible and Enabled again.
            Me.cmdRmv1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdRmv1.Text = Globals.RM.Rs("STGS")
            Me.cmdRmv1.Font = Globals.s16Font
            Me.cmdRmv1.Visible = False
            Me.cmdRmv1.ForeColor = clrCmdFore
            Me.cmdRmv1.BackColor = clrCmdBack
            Me.cmdRmv1.Tag = 16
            Me.cmdRmv1.Enabled = False
            Me.GroupBox13.Visible = False

            Me.lblAsignment1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAsignment1.Text = Globals.RM.Rs("ASGN")
            Me.lblAsignment1.Font = Globals.s16Font

            ' Assignment buttons carry the codes 0 to 5: cmdNone1 is 0, cmdAcid1 is 1, cmdBase1 is
            ' 2, cmdFoam1 is 3, cmdLv2Wet1 is 4 and cmdLv2Dry1 is 5. The same codes repeat in
            ' instances 2 and 3, so these Tags identify the choice, not the instance. cmdBase1 and
            ' cmdManual1 both hold 2 but belong to different groups.
            Me.cmdNone1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdNone1.Text = Globals.RM.Rs("NONE")
            Me.cmdNone1.Font = Globals.s16Font
            Me.cmdNone1.ForeColor = clrCmdFore
            Me.cmdNone1.BackColor = clrCmdBack
            Me.cmdNone1.Tag = 0

            Me.cmdFoam1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdFoam1.Text = Globals.RM.Rs("FOAM")
            Me.cmdFoam1.Font = Globals.s16Font
            Me.cmdFoam1.ForeColor = clrCmdFore
            Me.cmdFoam1.BackColor = clrCmdBack
            Me.cmdFoam1.Tag = 3

            Me.cmdAcid1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdAcid1.Text = Globals.RM.Rs("ACID")
            Me.cmdAcid1.Font = Globals.s16Font
            Me.cmdAcid1.ForeColor = clrCmdFore
            Me.cmdAcid1.BackColor = clrCmdBack
            Me.cmdAcid1.Tag = 1

            Me.cmdLv2Wet1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdLv2Wet1.Text = Globals.RM.Rs("LV2W")
            Me.cmdLv2Wet1.Font = Globals.s16Font
            Me.cmdLv2Wet1.ForeColor = clrCmdFore
            Me.cmdLv2Wet1.BackColor = clrCmdBack
            Me.cmdLv2Wet1.Tag = 4

            Me.cmdBase1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdBase1.Text = Globals.RM.Rs("BASE")
            Me.cmdBase1.Font = Globals.s16Font
            Me.cmdBase1.ForeColor = clrCmdFore
            Me.cmdBase1.BackColor = clrCmdBack
            Me.cmdBase1.Tag = 2

            Me.cmdLv2Dry1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdLv2Dry1.Text = Globals.RM.Rs("LV2D")
            Me.cmdLv2Dry1.Font = Globals.s16Font
            Me.cmdLv2Dry1.ForeColor = clrCmdFore
            Me.cmdLv2Dry1.BackColor = clrCmdBack
            Me.cmdLv2Dry1.Tag = 5

            ' cmdPopAsgn1 shares Tag 0 with cmdNone1, so Tag alone does not tell these two buttons
            ' apart. It also uses the same caption key as lblAsignment1.
            Me.cmdPopAsgn1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdPopAsgn1.Text = Globals.RM.Rs("ASGN")
            Me.cmdPopAsgn1.Font = Globals.s16Font
            Me.cmdPopAsgn1.ForeColor = clrCmdFore
            Me.cmdPopAsgn1.BackColor = clrCmdBack
            Me.cmdPopAsgn1.Tag = 0

            ' lblAsgn1 starts with the same text as cmdNone1, because both use the key NONE. It is
            ' styled like the setpoint readout, with black text on white.
            Me.lblAsgn1.Text = Globals.RM.Rs("NONE")
            Me.lblAsgn1.Font = Globals.s16Font
            Me.lblAsgn1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAsgn1.BackColor = System.Drawing.Color.White
            Me.lblAsgn1.ForeColor = System.Drawing.Color.Black

            ' The rate group takes its title by lookup and uses PumpFont, like the mode group.
            Me.GroupBox12.Text = Globals.RM.Rs("FLRT")
            Me.GroupBox12.Font = PumpFont

            Me.cmdCalibrate1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdCalibrate1.Text = Globals.RM.Rs("CALB")
            Me.cmdCalibrate1.Font = Globals.s16Font
            Me.cmdCalibrate1.BackColor = clrCmdBack
            Me.cmdCalibrate1.ForeColor = clrCmdFore

            ' Descriptive labels in this area use PumpFont and left alignment. The numbers under
            ' them use s16Font, TopCenter alignment and a starting text of 0.0.
            Me.lblCalibrated1.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Me.lblCalibrated1.Text = Globals.RM.Rs("CALBD")
            Me.lblCalibrated1.Font = PumpFont

            Me.lblCalVal1.TextAlign = Drawing.ContentAlignment.TopCenter
            Me.lblCalVal1.Text = "0.0"
            Me.lblCalVal1.Font = Globals.s16Font

            Me.lblTotal1.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Me.lblTotal1.Text = Globals.RM.Rs("TOT")
            Me.lblTotal1.Font = PumpFont

            Me.lblTotVal1.TextAlign = Drawing.ContentAlignment.TopCenter
            Me.lblTotVal1.Text = "0.0"
            Me.lblTotVal1.Font = Globals.s16Font
            ' lblTotVal1 also gets Tag 0. In this method it is the only total readout given a Tag.
            Me.lblTotVal1.Tag = 0

            ' From here the per-instance controls hold the instance number as their Tag.
            ' cmdTotalRst1 is 1, and the matching controls in instances 2 and 3 hold 2 and 3, so a
            ' control's set can be read from its Tag.
            Me.cmdTotalRst1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdTotalRst1.Text = Globals.RM.Rs("RST")
            Me.cmdTotalRst1.Font = Globals.s16Font
            Me.cmdTotalRst1.BackColor = clrCmdBack
            Me.cmdTotalRst1.ForeColor = clrCmdFore
            Me.cmdTotalRst1.Tag = 1

            ' GroupBox14 is given its title and font but starts hidden. Everything set up inside
            ' it stays off screen until other code sets Visible to True.
            Me.GroupBox14.Text = Globals.RM.Rs("CAL")
            Me.GroupBox14.Font = PumpFont
            Me.GroupBox14.Visible = False

            Me.lblRTime1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblRTime1.Text = Globals.RM.Rs("RNTM")
            Me.lblRTime1.Font = PumpFont

            ' The three time buttons show 15, 30 and 60 as fixed text, not lookups. Each Tag holds
            ' the same number as an Integer, so Tag gives the shown value without parsing the
            ' caption; for example, cmd30Min1 has Text "30" and Tag 30.
            Me.cmd15Min1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd15Min1.Text = "15"
            Me.cmd15Min1.Font = Globals.s16Font
            Me.cmd15Min1.BackColor = clrCmdBack
            Me.cmd15Min1.ForeColor = clrCmdFore
            Me.cmd15Min1.Tag = 15

            Me.cmd30Min1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd30Min1.Text = "30"
            Me.cmd30Min1.Font = Globals.s16Font
            Me.cmd30Min1.BackColor = clrCmdBack
            Me.cmd30Min1.ForeColor = clrCmdFore
            Me.cmd30Min1.Tag = 30

            Me.cmd60Min1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd60Min1.Text = "60"
            Me.cmd60Min1.Font = Globals.s16Font
            Me.cmd60Min1.BackColor = clrCmdBack
            Me.cmd60Min1.ForeColor = clrCmdFore
            Me.cmd60Min1.Tag = 60

            ' cmdStart1 and cmdCalCancel1 both carry Tag 1. Here that is the instance number, not
            ' a choice code like the one the mode buttons use.
            Me.cmdStart1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdStart1.Text = Globals.RM.Rs("START")
            Me.cmdStart1.Font = Globals.s16Font
            Me.cmdStart1.BackColor = clrCmdBack
            Me.cmdStart1.ForeColor = clrCmdFore
            Me.cmdStart1.Tag = 1

            Me.cmdCalCancel1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdCalCancel1.Text = Globals.RM.Rs("CAN")
            Me.cmdCalCancel1.Font = Globals.s16Font
            Me.cmdCalCancel1.BackColor = clrCmdBack
            Me.cmdCalCancel1.ForeColor = clrCmdFore
            Me.cmdCalCancel1.Tag = 1

            Me.lblAmount1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAmount1.Text = Globals.RM.Rs("AMT")
            Me.lblAmount1.Font = PumpFont

            ' The TextBox uses HorizontalAlignment rather than ContentAlignment, since a TextBox
            ' aligns only horizontally. The entry starts at 0.0 with a sunken Fixed3D border and
            ' uses the same s20Font as the readouts.
            Me.txtAmount1.TextAlign = HorizontalAlignment.Center
            Me.txtAmount1.Text = "0.0"
            Me.txtAmount1.Font = Globals.s20Font
            Me.txtAmount1.BorderStyle = BorderStyle.Fixed3D
            ' txtAmount1 and cmdSet1 below both carry 1, matching the instance they belong to.
            Me.txtAmount1.Tag = 1

            Me.cmdSet1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdSet1.Text = Globals.RM.Rs("SET")
            Me.cmdSet1.Font = Globals.s16Font
            Me.cmdSet1.BackColor = clrCmdBack
            Me.cmdSet1.ForeColor = clrCmdFore
            Me.cmdSet1.Tag = 1

            Me.lblPWM1.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblPWM1.Text = Globals.RM.Rs("PER")
            Me.lblPWM1.Font = Globals.s16Font

            ' txtPWM1 is styled like txtAmount1: centered, s20Font, a starting text of 0.0, a
            ' Fixed3D border and Tag 1. Its caption label uses s16Font rather than PumpFont.
            Me.txtPWM1.TextAlign = HorizontalAlignment.Center
            Me.txtPWM1.Text = "0.0"
            Me.txtPWM1.Font = Globals.s20Font
            Me.txtPWM1.BorderStyle = BorderStyle.Fixed3D
            Me.txtPWM1.Tag = 1

            '********************** instance 2 **************************************

            Me.Panel2.BackColor = System.Drawing.Color.LightGray

            ' Instance 2 repeats the instance 1 setup on controls ending in 2. The mode,
            ' assignment and time buttons keep the same choice codes, while the per-instance
            ' controls hold 2.
            Me.lblLoop2.Font = Globals.s20Font
            Me.lblLoop2.TextAlign = Drawing.ContentAlignment.MiddleCenter

            ' As in instance 1, the caption gets a colon appended and right alignment. The readout
            ' after it starts at 0.0 on white.
            Me.lblSetpoint2.Font = Globals.s16Font
            Me.lblSetpoint2.Text = Globals.RM.Rs("SP") & ":"
            Me.lblSetpoint2.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.lblSetpt2.Font = Globals.s20Font
            Me.lblSetpt2.Text = "0.0"
            Me.lblSetpt2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblSetpt2.BackColor = System.Drawing.Color.White
            Me.lblSetpt2.ForeColor = System.Drawing.Color.Black
            Me.lblUnit2.Font = Globals.s16Font
            Me.lblUnit2.Text = "%"
            Me.lblUnit2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblUnit2.ForeColor = System.Drawing.Color.Black


            Me.lblCurrVal2.Font = Globals.s16Font
            Me.lblCurrVal2.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.lblCurrVal2.Text = Globals.RM.Rs("PV") & ":"

            ' The current-value readout uses Gainsboro here too, matching lblCval1.
            Me.lblCVal2.Font = Globals.s20Font
            Me.lblCVal2.Text = "0.0"
            Me.lblCVal2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblCVal2.BackColor = System.Drawing.Color.Gainsboro
            Me.lblCVal2.ForeColor = System.Drawing.Color.Black

            Me.lblUnitCV2.Font = Globals.s16Font
            Me.lblUnitCV2.Text = "%"
            Me.lblUnitCV2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblUnitCV2.ForeColor = System.Drawing.Color.Black

            ' The mode group and its buttons follow instance 1 exactly: PumpFont for the title,
            ' s16Font for the buttons and Tags 0, 8, 2 and 16.
            Me.GroupBox20.Text = Globals.RM.Rs("MODE")
            Me.GroupBox20.Font = PumpFont

            Me.cmdOff2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdOff2.Text = Globals.RM.Rs("OFF")
            Me.cmdOff2.Font = Globals.s16Font
            Me.cmdOff2.ForeColor = clrCmdFore
            Me.cmdOff2.BackColor = clrCmdBack
            Me.cmdOff2.Tag = 0

            Me.cmdPrime2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdPrime2.Text = Globals.RM.Rs("PRM")
            Me.cmdPrime2.Font = Globals.s16Font
            Me.cmdPrime2.ForeColor = clrCmdFore
            Me.cmdPrime2.BackColor = clrCmdBack
            Me.cmdPrime2.Tag = 8

            Me.cmdManual2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdManual2.Text = Globals.RM.Rs("ON")
            Me.cmdManual2.Font = Globals.s16Font
            Me.cmdManual2.ForeColor = clrCmdFore
            Me.cmdManual2.BackColor = clrCmdBack
            Me.cmdManual2.Tag = 2

            ' cmdRmv2 and GroupBox23 are hidden and cmdRmv2 is disabled, as in instance 1, so
            ' neither can be reached after setup.
            Me.cmdRmv2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdRmv2.Text = Globals.RM.Rs("STGS")
            Me.cmdRmv2.Font = Globals.s16Font
            Me.cmdRmv2.Visible = False
            Me.cmdRmv2.ForeColor = clrCmdFore
            Me.cmdRmv2.BackColor = clrCmdBack
            Me.cmdRmv2.Tag = 16
            Me.cmdRmv2.Enabled = False
            Me.GroupBox23.Visible = False

            Me.lblAsignment2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAsignment2.Text = Globals.RM.Rs("ASGN")
            Me.lblAsignment2.Font = Globals.s16Font

            ' The assignment buttons of instance 2 reuse the codes 0 to 5 from instance 1. That
            ' means a Tag here cannot say which instance was pressed; only the control itself can.
            Me.cmdNone2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdNone2.Text = Globals.RM.Rs("NONE")
            Me.cmdNone2.Font = Globals.s16Font
            Me.cmdNone2.ForeColor = clrCmdFore
            Me.cmdNone2.BackColor = clrCmdBack
            Me.cmdNone2.Tag = 0

            Me.cmdFoam2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdFoam2.Text = Globals.RM.Rs("FOAM")
            Me.cmdFoam2.Font = Globals.s16Font
            Me.cmdFoam2.ForeColor = clrCmdFore
            Me.cmdFoam2.BackColor = clrCmdBack
            Me.cmdFoam2.Tag = 3

            Me.cmdAcid2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdAcid2.Text = Globals.RM.Rs("ACID")
            Me.cmdAcid2.Font = Globals.s16Font
            Me.cmdAcid2.ForeColor = clrCmdFore
            Me.cmdAcid2.BackColor = clrCmdBack
            Me.cmdAcid2.Tag = 1

            Me.cmdLv2Wet2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdLv2Wet2.Text = Globals.RM.Rs("LV2W")
            Me.cmdLv2Wet2.Font = Globals.s16Font
            Me.cmdLv2Wet2.ForeColor = clrCmdFore
            Me.cmdLv2Wet2.BackColor = clrCmdBack
            Me.cmdLv2Wet2.Tag = 4

            Me.cmdBase2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdBase2.Text = Globals.RM.Rs("BASE")
            Me.cmdBase2.Font = Globals.s16Font
            Me.cmdBase2.ForeColor = clrCmdFore
            Me.cmdBase2.BackColor = clrCmdBack
            Me.cmdBase2.Tag = 2

            Me.cmdLv2Dry2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdLv2Dry2.Text = Globals.RM.Rs("LV2D")
            Me.cmdLv2Dry2.Font = Globals.s16Font
            Me.cmdLv2Dry2.ForeColor = clrCmdFore
            Me.cmdLv2Dry2.BackColor = clrCmdBack
            Me.cmdLv2Dry2.Tag = 5

            Me.cmdPopAsgn2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdPopAsgn2.Text = Globals.RM.Rs("ASGN")
            Me.cmdPopAsgn2.Font = Globals.s16Font
            Me.cmdPopAsgn2.ForeColor = clrCmdFore
            Me.cmdPopAsgn2.BackColor = clrCmdBack
            Me.cmdPopAsgn2.Tag = 0

            Me.lblAsgn2.Text = ""
            Me.lblAsgn2.Font = Globals.s16Font
            Me.lblAsgn2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAsgn2.BackColor = System.Drawing.Color.White
            Me.lblAsgn2.ForeColor = System.Drawing.Color.Black

            ' The rate group of instance 2 gets the same title key and PumpFont as GroupBox12.
            Me.GroupBox22.Text = Globals.RM.Rs("FLRT")
            Me.GroupBox22.Font = PumpFont

            Me.cmdCalibrate2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdCalibrate2.Text = Globals.RM.Rs("CALB")
            Me.cmdCalibrate2.Font = Globals.s16Font
            Me.cmdCalibrate2.BackColor = clrCmdBack
            Me.cmdCalibrate2.ForeColor = clrCmdFore

            Me.lblCalibrated2.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Me.lblCalibrated2.Text = Globals.RM.Rs("CALBD")
            Me.lblCalibrated2.Font = PumpFont

            Me.lblCalVal2.TextAlign = Drawing.ContentAlignment.TopCenter
            Me.lblCalVal2.Text = "0.0"
            Me.lblCalVal2.Font = Globals.s16Font

            Me.lblTotal2.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Me.lblTotal2.Text = Globals.RM.Rs("TOT")
            Me.lblTotal2.Font = PumpFont

            Me.lblTotVal2.TextAlign = Drawing.ContentAlignment.TopCenter
            Me.lblTotVal2.Text = "0.0"
            Me.lblTotVal2.Font = Globals.s16Font
            ' cmdTotalRst2 holds 2. cmdStart2, cmdCalCancel2, txtAmount2 and cmdSet2 below also
            ' hold 2.
            Me.cmdTotalRst2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdTotalRst2.Text = Globals.RM.Rs("RST")
            Me.cmdTotalRst2.Font = Globals.s16Font
            Me.cmdTotalRst2.BackColor = clrCmdBack
            Me.cmdTotalRst2.ForeColor = clrCmdFore
            Me.cmdTotalRst2.Tag = 2

            ' GroupBox24 starts hidden, like GroupBox14, so the time, start, cancel and amount
            ' controls set up inside it are not shown yet.
            Me.GroupBox24.Text = Globals.RM.Rs("CAL")
            Me.GroupBox24.Font = PumpFont
            Me.GroupBox24.Visible = False

            Me.lblRTime2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblRTime2.Text = Globals.RM.Rs("RNTM")
            Me.lblRTime2.Font = PumpFont

            ' The time buttons again carry 15, 30 and 60 as both caption and Tag, the same values
            ' used in every instance.
            Me.cmd15Min2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd15Min2.Text = "15"
            Me.cmd15Min2.Font = Globals.s16Font
            Me.cmd15Min2.BackColor = clrCmdBack
            Me.cmd15Min2.ForeColor = clrCmdFore
            Me.cmd15Min2.Tag = 15

            Me.cmd30Min2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd30Min2.Text = "30"
            Me.cmd30Min2.Font = Globals.s16Font
            Me.cmd30Min2.BackColor = clrCmdBack
            Me.cmd30Min2.ForeColor = clrCmdFore
            Me.cmd30Min2.Tag = 30

            Me.cmd60Min2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd60Min2.Text = "60"
            Me.cmd60Min2.Font = Globals.s16Font
            Me.cmd60Min2.BackColor = clrCmdBack
            Me.cmd60Min2.ForeColor = clrCmdFore
            Me.cmd60Min2.Tag = 60

            Me.cmdStart2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdStart2.Text = Globals.RM.Rs("START")
            Me.cmdStart2.Font = Globals.s16Font
            Me.cmdStart2.BackColor = clrCmdBack
            Me.cmdStart2.ForeColor = clrCmdFore
            Me.cmdStart2.Tag = 2
            ' cmdStart2 is explicitly enabled here. Instances 1 and 3 leave Enabled as the
            ' designer set it.
            Me.cmdStart2.Enabled = True

            Me.cmdCalCancel2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdCalCancel2.Text = Globals.RM.Rs("CAN")
            Me.cmdCalCancel2.Font = Globals.s16Font
            Me.cmdCalCancel2.BackColor = clrCmdBack
            Me.cmdCalCancel2.ForeColor = clrCmdFore
            Me.cmdCalCancel2.Tag = 2

            Me.lblAmount2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAmount2.Text = Globals.RM.Rs("AMT")
            Me.lblAmount2.Font = PumpFont

            Me.txtAmount2.TextAlign = HorizontalAlignment.Center
            Me.txtAmount2.Text = "0.0"
            Me.txtAmount2.Font = Globals.s20Font
            Me.txtAmount2.Tag = 2

            ' cmdSet2 gets the shared command colours and Tag 2, the same as the other
            ' per-instance controls of this set.
            Me.cmdSet2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdSet2.Text = Globals.RM.Rs("SET")
            Me.cmdSet2.Font = Globals.s16Font
            Me.cmdSet2.BackColor = clrCmdBack
            Me.cmdSet2.ForeColor = clrCmdFore
            Me.cmdSet2.Tag = 2

            Me.lblPWM2.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblPWM2.Text = Globals.RM.Rs("PER")
            Me.lblPWM2.Font = Globals.s16Font

            Me.txtPWM2.TextAlign = HorizontalAlignment.Center
            Me.txtPWM2.Text = "0.0"
            Me.txtPWM2.Font = Globals.s20Font
            Me.txtPWM2.Tag = 1

            '********************** instance 3 **************************************

            Me.Panel3.BackColor = System.Drawing.Color.LightGray

            ' Instance 3 repeats the same setup once more on controls ending in 3. Its
            ' per-instance controls hold 3, and its choice codes are unchanged.
            Me.lblLoop3.Font = Globals.s20Font
            Me.lblLoop3.TextAlign = Drawing.ContentAlignment.MiddleCenter

            Me.lblSetpoint3.Font = Globals.s16Font
            Me.lblSetpoint3.Text = Globals.RM.Rs("SP") & ":"
            Me.lblSetpoint3.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.lblSetpt3.Font = Globals.s20Font
            Me.lblSetpt3.Text = "0.0"
            Me.lblSetpt3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblSetpt3.BackColor = System.Drawing.Color.White
            Me.lblSetpt3.ForeColor = System.Drawing.Color.Black
            Me.lblUnit3.Font = Globals.s16Font
            Me.lblUnit3.Text = "%"
            Me.lblUnit3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblUnit3.ForeColor = System.Drawing.Color.Black


            Me.lblCurrVal3.Font = Globals.s16Font
            Me.lblCurrVal3.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.lblCurrVal3.Text = Globals.RM.Rs("PV") & ":"

            ' The current-value readout of instance 3 also uses Gainsboro with black text,
            ' matching the other two instances.
            Me.lblCVal3.Font = Globals.s20Font
            Me.lblCVal3.Text = "0.0"
            Me.lblCVal3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblCVal3.BackColor = System.Drawing.Color.Gainsboro
            Me.lblCVal3.ForeColor = System.Drawing.Color.Black

            Me.lblUnitCV3.Font = Globals.s16Font
            Me.lblUnitCV3.Text = "%"
            Me.lblUnitCV3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblUnitCV3.ForeColor = System.Drawing.Color.Black

            Me.GroupBox30.Text = Globals.RM.Rs("MODE")
            Me.GroupBox30.Font = PumpFont

            ' Mode Tags again run 0, 8, 2 and 16 for cmdOff3, cmdPrime3, cmdManual3 and cmdRmv3.
            Me.cmdOff3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdOff3.Text = Globals.RM.Rs("OFF")
            Me.cmdOff3.Font = Globals.s16Font
            Me.cmdOff3.ForeColor = clrCmdFore
            Me.cmdOff3.BackColor = clrCmdBack
            Me.cmdOff3.Tag = 0

            Me.cmdPrime3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdPrime3.Text = Globals.RM.Rs("PRM")
            Me.cmdPrime3.Font = Globals.s16Font
            Me.cmdPrime3.ForeColor = clrCmdFore
            Me.cmdPrime3.BackColor = clrCmdBack
            Me.cmdPrime3.Tag = 8

            Me.cmdManual3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdManual3.Text = Globals.RM.Rs("ON")
            Me.cmdManual3.Font = Globals.s16Font
            Me.cmdManual3.ForeColor = clrCmdFore
            Me.cmdManual3.BackColor = clrCmdBack
            Me.cmdManual3.Tag = 2

            ' cmdRmv3 and GroupBox33 are hidden and cmdRmv3 is disabled, matching the other two
            ' instances.
            Me.cmdRmv3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdRmv3.Text = Globals.RM.Rs("STGS")
            Me.cmdRmv3.Font = Globals.s16Font
            Me.cmdRmv3.Visible = False
            Me.cmdRmv3.ForeColor = clrCmdFore
            Me.cmdRmv3.BackColor = clrCmdBack
            Me.cmdRmv3.Tag = 16
            Me.cmdRmv3.Enabled = False
            Me.GroupBox33.Visible = False

            Me.lblAsignment3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAsignment3.Text = Globals.RM.Rs("ASGN")
            Me.lblAsignment3.Font = Globals.s16Font

            ' The assignment codes 0 to 5 repeat here for cmdNone3 through cmdLv2Dry3, with
            ' cmdPopAsgn3 again sharing 0 with cmdNone3.
            Me.cmdNone3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdNone3.Text = Globals.RM.Rs("NONE")
            Me.cmdNone3.Font = Globals.s16Font
            Me.cmdNone3.ForeColor = clrCmdFore
            Me.cmdNone3.BackColor = clrCmdBack
            Me.cmdNone3.Tag = 0

            Me.cmdFoam3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdFoam3.Text = Globals.RM.Rs("FOAM")
            Me.cmdFoam3.Font = Globals.s16Font
            Me.cmdFoam3.ForeColor = clrCmdFore
            Me.cmdFoam3.BackColor = clrCmdBack
            Me.cmdFoam3.Tag = 3

            Me.cmdAcid3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdAcid3.Text = Globals.RM.Rs("ACID")
            Me.cmdAcid3.Font = Globals.s16Font
            Me.cmdAcid3.ForeColor = clrCmdFore
            Me.cmdAcid3.BackColor = clrCmdBack
            Me.cmdAcid3.Tag = 1

            Me.cmdLv2Wet3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdLv2Wet3.Text = Globals.RM.Rs("LV2W")
            Me.cmdLv2Wet3.Font = Globals.s16Font
            Me.cmdLv2Wet3.ForeColor = clrCmdFore
            Me.cmdLv2Wet3.BackColor = clrCmdBack
            Me.cmdLv2Wet3.Tag = 4

            Me.cmdBase3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdBase3.Text = Globals.RM.Rs("BASE")
            Me.cmdBase3.Font = Globals.s16Font
            Me.cmdBase3.ForeColor = clrCmdFore
            Me.cmdBase3.BackColor = clrCmdBack
            Me.cmdBase3.Tag = 2

            Me.cmdLv2Dry3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdLv2Dry3.Text = Globals.RM.Rs("LV2D")
            Me.cmdLv2Dry3.Font = Globals.s16Font
            Me.cmdLv2Dry3.ForeColor = clrCmdFore
            Me.cmdLv2Dry3.BackColor = clrCmdBack
            Me.cmdLv2Dry3.Tag = 5

            Me.cmdPopAsgn3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdPopAsgn3.Text = Globals.RM.Rs("ASGN")
            Me.cmdPopAsgn3.Font = Globals.s16Font
            Me.cmdPopAsgn3.ForeColor = clrCmdFore
            Me.cmdPopAsgn3.BackColor = clrCmdBack
            Me.cmdPopAsgn3.Tag = 0

            Me.lblAsgn3.Text = ""
            Me.lblAsgn3.Font = Globals.s16Font
            Me.lblAsgn3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAsgn3.BackColor = System.Drawing.Color.White
            Me.lblAsgn3.ForeColor = System.Drawing.Color.Black

            Me.GroupBox32.Text = Globals.RM.Rs("FLRT")
            Me.GroupBox32.Font = PumpFont

            Me.cmdCalibrate3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdCalibrate3.Text = Globals.RM.Rs("CALB")
            Me.cmdCalibrate3.Font = Globals.s16Font
            Me.cmdCalibrate3.BackColor = clrCmdBack
            Me.cmdCalibrate3.ForeColor = clrCmdFore

            Me.lblCalibrated3.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Me.lblCalibrated3.Text = Globals.RM.Rs("CALBD")
            Me.lblCalibrated3.Font = PumpFont

            Me.lblCalVal3.TextAlign = Drawing.ContentAlignment.TopCenter
            Me.lblCalVal3.Text = "0.0"
            Me.lblCalVal3.Font = Globals.s16Font

            Me.lblTotal3.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Me.lblTotal3.Text = Globals.RM.Rs("TOT")
            Me.lblTotal3.Font = PumpFont

            Me.lblTotVal3.TextAlign = Drawing.ContentAlignment.TopCenter
            Me.lblTotVal3.Text = "0.0"
            Me.lblTotVal3.Font = Globals.s16Font

            ' cmdTotalRst3 holds 3, and the start, cancel, amount and set controls of this set
            ' below also hold 3.
            Me.cmdTotalRst3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdTotalRst3.Text = Globals.RM.Rs("RST")
            Me.cmdTotalRst3.Font = Globals.s16Font
            Me.cmdTotalRst3.BackColor = clrCmdBack
            Me.cmdTotalRst3.ForeColor = clrCmdFore
            Me.cmdTotalRst3.Tag = 3

            ' GroupBox34 starts hidden, like the calibration groups of the other two instances.
            Me.GroupBox34.Text = Globals.RM.Rs("CAL")
            Me.GroupBox34.Font = PumpFont
            Me.GroupBox34.Visible = False

            Me.lblRTime3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblRTime3.Text = Globals.RM.Rs("RNTM")
            Me.lblRTime3.Font = PumpFont

            ' The time buttons use the same 15, 30 and 60 Tags in every instance, so for these
            ' buttons the Tag gives the value, not the set.
            Me.cmd15Min3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd15Min3.Text = "15"
            Me.cmd15Min3.Font = Globals.s16Font
            Me.cmd15Min3.BackColor = clrCmdBack
            Me.cmd15Min3.ForeColor = clrCmdFore
            Me.cmd15Min3.Tag = 15

            Me.cmd30Min3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd30Min3.Text = "30"
            Me.cmd30Min3.Font = Globals.s16Font
            Me.cmd30Min3.BackColor = clrCmdBack
            Me.cmd30Min3.ForeColor = clrCmdFore
            Me.cmd30Min3.Tag = 30

            Me.cmd60Min3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmd60Min3.Text = "60"
            Me.cmd60Min3.Font = Globals.s16Font
            Me.cmd60Min3.BackColor = clrCmdBack
            Me.cmd60Min3.ForeColor = clrCmdFore
            Me.cmd60Min3.Tag = 60

            ' cmdStart3 and cmdCalCancel3 carry Tag 3, the instance number of this set.
            Me.cmdStart3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdStart3.Text = Globals.RM.Rs("START")
            Me.cmdStart3.Font = Globals.s16Font
            Me.cmdStart3.BackColor = clrCmdBack
            Me.cmdStart3.ForeColor = clrCmdFore
            Me.cmdStart3.Tag = 3

            Me.cmdCalCancel3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdCalCancel3.Text = Globals.RM.Rs("CAN")
            Me.cmdCalCancel3.Font = Globals.s16Font
            Me.cmdCalCancel3.BackColor = clrCmdBack
            Me.cmdCalCancel3.ForeColor = clrCmdFore
            Me.cmdCalCancel3.Tag = 3

            Me.lblAmount3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblAmount3.Text = Globals.RM.Rs("AMT")
            Me.lblAmount3.Font = PumpFont

            ' txtAmount3 gets the Fixed3D border and Tag 3. Like the other entry boxes, it starts
            ' at 0.0 in s20Font.
            Me.txtAmount3.TextAlign = HorizontalAlignment.Center
            Me.txtAmount3.Text = "0.0"
            Me.txtAmount3.Font = Globals.s20Font
            Me.txtAmount3.BorderStyle = BorderStyle.Fixed3D
            Me.txtAmount3.Tag = 3

            Me.cmdSet3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.cmdSet3.Text = Globals.RM.Rs("SET")
            Me.cmdSet3.Font = Globals.s16Font
            Me.cmdSet3.BackColor = clrCmdBack
            Me.cmdSet3.ForeColor = clrCmdFore
            Me.cmdSet3.Tag = 3

            Me.lblPWM3.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lblPWM3.Text = Globals.RM.Rs("PER")
            Me.lblPWM3.Font = Globals.s16Font

            ' txtPWM3 is centered, starts at 0.0 and uses s20Font, like the entry boxes of the
            ' other two instances.
            Me.txtPWM3.TextAlign = HorizontalAlignment.Center
            Me.txtPWM3.Text = "0.0"
            Me.txtPWM3.Font = Globals.s20Font
            Me.txtPWM3.Tag = 1

        Catch exc As Exception
            ' Checking for Nothing keeps the handler itself from throwing. When no logger exists,
            ' the error is dropped and the method returns normally with the setup left unfinished.
            If Not Globals.EvLogger Is Nothing Then
                ' The message and the stack trace are joined with no separator into one entry of
                ' type Err, written only to the file target.
                Globals.EvLogger.LogEvent(LogType.Err, LogTargets.File, exc.Message & exc.StackTrace)
            End If
        Finally

        End Try

    End Sub
#End Region

End Class
