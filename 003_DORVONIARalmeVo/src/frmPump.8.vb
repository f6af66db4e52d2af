Imports System.io
Imports B310CTRL
Imports DordaFen
Imports SequenceController

Partial Public Class frmPump
    Inherits Form

    ''' <summary>
    ''' Setups the controls.
    ''' </summary>
    Private Sub SetupControls()
        ' All three panels and the page buttons are set inside one Try, so an exception on any
        ' line skips every assignment after it. Those controls keep their designer values, and the
        ' error is reported once in the Catch below.
        Try
            '1-set defaults-put amounts in small labels
            Panel100.BackColor = Color.LightBlue
            ' Panel1 gets the same light grey as Panel2 and Panel3 further down, while Panel100
            ' behind them is light blue.
            Panel1.BackColor = Color.LightGray

            ' No text is assigned here, so the loop label keeps its designer text after this
            ' method; only its font and centring are set.
            lblLoop1.Font = s16PumpFont
            lblLoop1.TextAlign = ContentAlignment.MiddleCenter

            lblSetPoint1.Font = PumpFont
            ' The colon is appended in code, so the resource entry itself should hold only the
            ' word. The PV caption and the matching labels on panels 2 and 3 follow the same
            ' pattern.
            lblSetPoint1.Text = RM.Rs("SP") & ":"  '"SP:"
            lblSetPoint1.TextAlign = ContentAlignment.MiddleRight

            lblSetpt1.Font = PumpFont
            lblSetpt1.Visible = True
            ' The setpoint starts as the text "0.0", so a number shows before any real value is
            ' written. Its white background sets it apart from the grey actual-value box below.
            lblSetpt1.Text = "0.0"
            lblSetpt1.TextAlign = ContentAlignment.MiddleCenter
            lblSetpt1.BackColor = Color.White
            lblSetpt1.ForeColor = Color.Black

            lblUnit1.Font = s16PumpFont
            ' The unit is a fixed "%" rather than a resource string, so it reads the same in every
            ' language, unlike the captions around it.
            lblUnit1.Text = "%"
            lblUnit1.TextAlign = ContentAlignment.MiddleCenter
            lblUnit1.ForeColor = Color.Black

            lblCurrVal1.Font = PumpFont
            lblCurrVal1.TextAlign = ContentAlignment.MiddleRight
            ' Right alignment pushes the "PV:" caption against the value box beside it, the same
            ' way the "SP:" caption sits against the setpoint.
            lblCurrVal1.Text = RM.Rs("PV") & ":"  '"PV:"

            lblCval1.Font = PumpFont
            lblCval1.Text = "0.0"
            lblCval1.TextAlign = ContentAlignment.MiddleCenter
            ' Gainsboro backs the actual value while the setpoint uses white, so the two numbers
            ' on each panel look different at a glance.
            lblCval1.BackColor = Color.Gainsboro
            lblCval1.ForeColor = Color.Black

            lblUnitCV1.Font = s16PumpFont
            lblUnitCV1.Text = "%"
            lblUnitCV1.TextAlign = ContentAlignment.MiddleCenter
            lblUnitCV1.ForeColor = Color.Black

            ' The mode group caption comes from the "MODE" resource; the buttons inside it all
            ' take clrCmdFore and clrCmdBack, so changing those two fields recolours every command
            ' button on the form.
            GroupBox10.Text = RM.Rs("MODE") '"MOD"
            GroupBox10.Font = PumpFont

            cmdOff1.TextAlign = ContentAlignment.MiddleCenter
            cmdOff1.Text = RM.Rs("OFF") '"OFF"
            cmdOff1.Font = PumpFont
            cmdOff1.ForeColor = clrCmdFore
            cmdOff1.BackColor = clrCmdBack
            ' Each mode button holds a number in Tag: Off 0, Prime 8, On 2 and the hidden button
            ' 16. The four values are all different, so code that reads Tag can tell the buttons
            ' apart without checking which control raised the event.
            cmdOff1.Tag = 0

            cmdPrime1.TextAlign = ContentAlignment.MiddleCenter
            cmdPrime1.Text = RM.Rs("PRM") '"PRM"
            cmdPrime1.Font = PumpFont
            cmdPrime1.ForeColor = clrCmdFore
            cmdPrime1.BackColor = clrCmdBack
            ' Prime uses 8 rather than 1, so the mode numbers 0, 2, 8 and 16 are each either zero
            ' or a single power of two.
            cmdPrime1.Tag = 8

            cmdManual1.TextAlign = ContentAlignment.MiddleCenter
            cmdManual1.Text = RM.Rs("ON") '"ON"
            cmdManual1.Font = PumpFont
            cmdManual1.ForeColor = clrCmdFore
            cmdManual1.BackColor = clrCmdBack
            cmdManual1.Tag = 2

            cmdRmv1.TextAlign = ContentAlignment.MiddleCenter
            cmdRmv1.Text = RM.Rs("STGS") '"STGS"
            cmdRmv1.Font = PumpFont
            ' The button is both hidden and disabled, so it can be neither seen nor pressed until
            ' code sets Visible and Enabled back to True.
            cmdRmv1.Visible = False
            cmdRmv1.ForeColor = clrCmdFore
            cmdRmv1.BackColor = clrCmdBack
            cmdRmv1.Tag = 16
            cmdRmv1.Enabled = False

            ' GroupBox13 starts hidden, so its contents are not on screen when the panel first
            ' appears.
            GroupBox13.Visible = False

            lblAsignment1.TextAlign = ContentAlignment.MiddleCenter
            lblAsignment1.Text = RM.Rs("ASGN") '"ASG"
            ' The assignment heading uses s16Font, while the buttons under it use PumpFont.
            lblAsignment1.Font = s16Font

            cmdNone1.TextAlign = ContentAlignment.MiddleCenter
            cmdNone1.Text = RM.Rs("NONE") '"NONE"
            cmdNone1.Font = PumpFont
            cmdNone1.ForeColor = clrCmdFore
            cmdNone1.BackColor = clrCmdBack
            ' The chemical assignment buttons hold the numbers 0 to 7 in Tag, each used once: None
            ' 0, Acid 1, Base 2, Foam 3, Lv2Wet 4, Lv2Dry 5, Lv3Wet 6, Lv3Dry 7. Only these Tag
            ' values tell the buttons apart, so the order of the blocks here does not matter.
            cmdNone1.Tag = 0

            cmdFoam1.TextAlign = ContentAlignment.MiddleCenter
            cmdFoam1.Text = RM.Rs("FOAM") '"foam"
            cmdFoam1.Font = PumpFont
            cmdFoam1.ForeColor = clrCmdFore
            cmdFoam1.BackColor = clrCmdBack
            cmdFoam1.Tag = 3

            cmdAcid1.TextAlign = ContentAlignment.MiddleCenter
            cmdAcid1.Text = RM.Rs("ACID") '"acid"
            cmdAcid1.Font = PumpFont
            cmdAcid1.ForeColor = clrCmdFore
            cmdAcid1.BackColor = clrCmdBack
            cmdAcid1.Tag = 1

            cmdLv2Wet1.TextAlign = ContentAlignment.MiddleCenter
            cmdLv2Wet1.Text = RM.Rs("LV2W") '"lv2 wtr"
            cmdLv2Wet1.Font = PumpFont
            cmdLv2Wet1.ForeColor = clrCmdFore
            cmdLv2Wet1.BackColor = clrCmdBack
            cmdLv2Wet1.Tag = 4

            cmdBase1.TextAlign = ContentAlignment.MiddleCenter
            cmdBase1.Text = RM.Rs("BASE") '"base"
            cmdBase1.Font = PumpFont
            cmdBase1.ForeColor = clrCmdFore
            cmdBase1.BackColor = clrCmdBack
            ' Base uses Tag 2, the same number as the On mode button. The two buttons sit in
            ' different group boxes, so the value is unique only among the assignment buttons.
            cmdBase1.Tag = 2

            cmdLv2Dry1.TextAlign = ContentAlignment.MiddleCenter
            cmdLv2Dry1.Text = RM.Rs("LV2D") '"lv2 dry"
            cmdLv2Dry1.Font = PumpFont
            cmdLv2Dry1.ForeColor = clrCmdFore
            cmdLv2Dry1.BackColor = clrCmdBack
            cmdLv2Dry1.Tag = 5

            cmdLv3Wet1.TextAlign = ContentAlignment.MiddleCenter
            cmdLv3Wet1.Text = RM.Rs("LV3W") '"lv3 wtr"
            cmdLv3Wet1.Font = PumpFont
            cmdLv3Wet1.ForeColor = clrCmdFore
            cmdLv3Wet1.BackColor = clrCmdBack
            cmdLv3Wet1.Tag = 6

            cmdLv3Dry1.TextAlign = ContentAlignment.MiddleCenter
            cmdLv3Dry1.Text = RM.Rs("LV3D") '"lv3 dry"
            cmdLv3Dry1.Font = PumpFont
            cmdLv3Dry1.ForeColor = clrCmdFore
            cmdLv3Dry1.BackColor = clrCmdBack
            cmdLv3Dry1.Tag = 7

            cmdPopAsgn1.TextAlign = ContentAlignment.MiddleCenter
            cmdPopAsgn1.Text = RM.Rs("ASGN") '"ASG"
            cmdPopAsgn1.Font = PumpFont
            cmdPopAsgn1.ForeColor = clrCmdFore
            cmdPopAsgn1.BackColor = clrCmdBack
            ' The pop-up assignment button gets Tag 0 and the same "ASGN" caption as the heading
            ' above it.
            cmdPopAsgn1.Tag = 0

            ' Panel 1's assignment label starts with the same localized text as its None button,
            ' which carries Tag 0. Panels 2 and 3 start this label empty.
            lblAsgn1.Text = RM.Rs("NONE")
            lblAsgn1.Font = PumpFont
            lblAsgn1.TextAlign = ContentAlignment.MiddleCenter
            lblAsgn1.BackColor = Color.White
            lblAsgn1.ForeColor = Color.Black

            ' The flow group holds the calibrate button, the calibrated value, the running total
            ' and its reset button, all in PumpFont.
            GroupBox12.Text = RM.Rs("FLRT") '"FLR"
            GroupBox12.Font = PumpFont

            cmdCalibrate1.TextAlign = ContentAlignment.MiddleCenter
            cmdCalibrate1.Text = RM.Rs("CALB") '"CAL"
            cmdCalibrate1.Font = PumpFont
            cmdCalibrate1.BackColor = clrCmdBack
            cmdCalibrate1.ForeColor = clrCmdFore

            ' Captions in this group are aligned middle-left and their value labels top-centre, so
            ' a caption and its number do not share a baseline.
            lblCalibrated1.TextAlign = ContentAlignment.MiddleLeft
            lblCalibrated1.Text = RM.Rs("CALBD") '"CLABD:"
            lblCalibrated1.Font = PumpFont

            lblCalVal1.TextAlign = ContentAlignment.TopCenter
            lblCalVal1.Text = "0.0"
            lblCalVal1.Font = PumpFont

            lblTotal1.TextAlign = ContentAlignment.MiddleLeft
            lblTotal1.Text = RM.Rs("TOT") '"TOT"
            lblTotal1.Font = PumpFont

            lblTotVal1.TextAlign = ContentAlignment.TopCenter
            lblTotVal1.Text = "0.0"
            lblTotVal1.Font = PumpFont
            ' lblTotVal1 is the only total label in this method that is given a Tag.
            lblTotVal1.Tag = 0

            cmdTotalRst1.TextAlign = ContentAlignment.MiddleCenter
            cmdTotalRst1.Text = RM.Rs("RST") '"RST"
            cmdTotalRst1.Font = PumpFont
            cmdTotalRst1.BackColor = clrCmdBack
            cmdTotalRst1.ForeColor = clrCmdFore
            ' The reset button's Tag is the panel number: 1 here, 2 and 3 on the other panels.
            ' Start, cancel, set and the amount box follow the same numbering, so Tag tells which
            ' pump such a control belongs to.
            cmdTotalRst1.Tag = 1

            GroupBox14.Text = RM.Rs("CAL") '"CAL"
            GroupBox14.Font = PumpFont
            ' The calibration group starts hidden, so its run-time buttons, progress bar and
            ' amount entry stay off screen until code makes the group visible.
            GroupBox14.Visible = False

            lblRTime1.TextAlign = ContentAlignment.MiddleCenter
            lblRTime1.Text = RM.Rs("RNTM") '"RUN TIME"
            lblRTime1.Font = PumpFont

            cmd15Min1.TextAlign = ContentAlignment.MiddleCenter
            cmd15Min1.Text = "15"
            cmd15Min1.Font = PumpFont
            cmd15Min1.BackColor = clrCmdBack
            cmd15Min1.ForeColor = clrCmdFore
            ' Each run-time button stores its minutes in Tag, equal to its caption: 15, 30 or 60.
            ' The largest, 60, is also the progress bar Maximum set below.
            cmd15Min1.Tag = 15

            cmd30Min1.TextAlign = ContentAlignment.MiddleCenter
            cmd30Min1.Text = "30"
            cmd30Min1.Font = PumpFont
            cmd30Min1.BackColor = clrCmdBack
            cmd30Min1.ForeColor = clrCmdFore
            cmd30Min1.Tag = 30

            cmd60Min1.TextAlign = ContentAlignment.MiddleCenter
            cmd60Min1.Text = "60"
            cmd60Min1.Font = PumpFont
            cmd60Min1.BackColor = clrCmdBack
            cmd60Min1.ForeColor = clrCmdFore
            cmd60Min1.Tag = 60

            cmdStart1.TextAlign = ContentAlignment.MiddleCenter
            ' Start takes its caption from the "START" resource and the panel number 1 as its Tag;
            ' cmdStart2 and cmdStart3 get 2 and 3.
            cmdStart1.Text = RM.Rs("START") '"STR"
            cmdStart1.Font = PumpFont
            cmdStart1.BackColor = clrCmdBack
            cmdStart1.ForeColor = clrCmdFore
            cmdStart1.Tag = 1

            cmdCalCancel1.TextAlign = ContentAlignment.MiddleCenter
            cmdCalCancel1.Text = RM.Rs("CAN") '"CAN"
            cmdCalCancel1.Font = PumpFont
            cmdCalCancel1.BackColor = clrCmdBack
            cmdCalCancel1.ForeColor = clrCmdFore
            cmdCalCancel1.Tag = 1 'not sure

            ' The bar is drawn red on light blue, the same light blue as Panel100.
            pbrProgress1.ForeColor = Color.Red
            pbrProgress1.BackColor = Color.LightBlue
            ' Value is set to 0 before Minimum and Maximum. Zero lies inside both the default
            ' range and the new 0 to 60 range, so no step goes out of range. Had Value been 80
            ' when Maximum became 60, the bar would have clamped it to 60.
            pbrProgress1.Value = 0
            pbrProgress1.Minimum = 0
            ' On this 0 to 60 scale, a Value of 15 fills a quarter of the bar, 30 fills half and
            ' 60 fills it completely.
            pbrProgress1.Maximum = 60

            lblAmount1.TextAlign = ContentAlignment.MiddleCenter
            lblAmount1.Text = RM.Rs("AMT") '"AMT"
            lblAmount1.Font = PumpFont

            txtAmount1.TextAlign = HorizontalAlignment.Center
            ' The amount entry is a plain TextBox seeded with the text "0.0", so code reading it
            ' gets a string and must parse it before using it as a number.
            txtAmount1.Text = "0.0"
            txtAmount1.Font = PumpFont
            txtAmount1.BorderStyle = BorderStyle.Fixed3D
            txtAmount1.Tag = 1          'for change amt entry start timer

            cmdSet1.TextAlign = ContentAlignment.MiddleCenter
            cmdSet1.Text = RM.Rs("SET") '"SET"
            cmdSet1.Font = PumpFont
            cmdSet1.BackColor = clrCmdBack
            cmdSet1.ForeColor = clrCmdFore
            ' cmdSet1's Tag 1 matches txtAmount1's Tag 1, pairing the set button with the amount
            ' box of the same panel.
            cmdSet1.Tag = 1

            lblPWM1.TextAlign = ContentAlignment.MiddleCenter
            ' The period caption comes from the "PER" resource; the text box below it starts at
            ' "0.0", like the amount box.
            lblPWM1.Text = RM.Rs("PER") '"PER"
            lblPWM1.Font = PumpFont

            txtPWM1.TextAlign = HorizontalAlignment.Center
            txtPWM1.Text = "0.0"
            txtPWM1.Font = PumpFont
            txtPWM1.BorderStyle = BorderStyle.Fixed3D
            txtPWM1.Tag = 1 'last touch

            '**********************************************************************
            Panel2.BackColor = Color.LightGray

            ' Panel 2 repeats panel 1's setup control by control under its own names. A change to
            ' one panel's text, fonts or Tags has to be made in all three blocks to keep them
            ' matching.
            lblLoop2.Font = s16PumpFont
            lblLoop2.TextAlign = ContentAlignment.MiddleCenter

            lblSetpoint2.Font = PumpFont
            ' As on panel 1, the colon is appended in code after the localized "SP" text.
            lblSetpoint2.Text = RM.Rs("SP") & ":" '"SP:"
            lblSetpoint2.TextAlign = ContentAlignment.MiddleRight

            lblSetpt2.Font = PumpFont
            lblSetpt2.Text = "0.0"
            lblSetpt2.TextAlign = ContentAlignment.MiddleCenter
            lblSetpt2.BackColor = Color.White
            lblSetpt2.ForeColor = Color.Black

            lblUnit2.Font = s16PumpFont
            lblUnit2.Text = "%"
            lblUnit2.TextAlign = ContentAlignment.MiddleCenter
            lblUnit2.ForeColor = Color.Black

            lblCurrVal2.Font = PumpFont
            lblCurrVal2.TextAlign = ContentAlignment.MiddleRight
            lblCurrVal2.Text = RM.Rs("PV") & ":" '"PV:"

            lblCVal2.Font = PumpFont
            lblCVal2.Text = "0.0"
            lblCVal2.TextAlign = ContentAlignment.MiddleCenter
            lblCVal2.BackColor = Color.Gainsboro
            lblCVal2.ForeColor = Color.Black

            lblUnitCV2.Font = s16PumpFont
            lblUnitCV2.Text = "%"
            lblUnitCV2.TextAlign = ContentAlignment.MiddleCenter
            lblUnitCV2.ForeColor = Color.Black

            GroupBox20.Text = RM.Rs("MODE") '"MOD"
            GroupBox20.Font = PumpFont

            ' Panel 2's mode buttons reuse the numbers 0, 8, 2 and 16, so the Tag gives the mode
            ' but not the panel.
            cmdOff2.TextAlign = ContentAlignment.MiddleCenter
            cmdOff2.Text = RM.Rs("OFF") '"OFF"
            cmdOff2.Font = PumpFont
            cmdOff2.ForeColor = clrCmdFore
            cmdOff2.BackColor = clrCmdBack
            cmdOff2.Tag = 0

            cmdPrime2.TextAlign = ContentAlignment.MiddleCenter
            cmdPrime2.Text = RM.Rs("PRM") '"PRM"
            cmdPrime2.Font = PumpFont
            cmdPrime2.ForeColor = clrCmdFore
            cmdPrime2.BackColor = clrCmdBack
            cmdPrime2.Tag = 8

            cmdManual2.TextAlign = ContentAlignment.MiddleCenter
            cmdManual2.Text = RM.Rs("ON") '"ON"
            cmdManual2.ForeColor = clrCmdFore
            cmdManual2.BackColor = clrCmdBack
            cmdManual2.Tag = 2

            cmdRmv2.TextAlign = ContentAlignment.MiddleCenter
            cmdRmv2.Text = RM.Rs("STGS") '"STGS"
            cmdRmv2.Font = PumpFont
            cmdRmv2.Visible = False
            cmdRmv2.ForeColor = clrCmdFore
            cmdRmv2.BackColor = clrCmdBack
            cmdRmv2.Tag = 16
            cmdRmv2.Enabled = False

            ' GroupBox23 starts hidden, as GroupBox13 does on panel 1.
            GroupBox23.Visible = False

            lblAsignment2.TextAlign = ContentAlignment.MiddleCenter
            lblAsignment2.Text = RM.Rs("ASGN") '"ASG"
            lblAsignment2.Font = s16Font


            ' Panel 2's assignment buttons reuse the numbers 0 to 7 from panel 1, so Tag alone
            ' gives the chemical but not the pump.
            cmdNone2.TextAlign = ContentAlignment.MiddleCenter
            cmdNone2.Text = RM.Rs("NONE") '"NONE"
            cmdNone2.Font = PumpFont
            cmdNone2.ForeColor = clrCmdFore
            cmdNone2.BackColor = clrCmdBack
            cmdNone2.Tag = 0

            cmdFoam2.TextAlign = ContentAlignment.MiddleCenter
            cmdFoam2.Text = RM.Rs("FOAM") '"foam"
            cmdFoam2.Font = PumpFont
            cmdFoam2.ForeColor = clrCmdFore
            cmdFoam2.BackColor = clrCmdBack
            cmdFoam2.Tag = 3

            cmdAcid2.TextAlign = ContentAlignment.MiddleCenter
            cmdAcid2.Text = RM.Rs("ACID") '"acid"
            cmdAcid2.Font = PumpFont
            cmdAcid2.ForeColor = clrCmdFore
            cmdAcid2.BackColor = clrCmdBack
            cmdAcid2.Tag = 1

            cmdLv2Wet2.TextAlign = ContentAlignment.MiddleCenter
            cmdLv2Wet2.Text = RM.Rs("LV2W") '"lv2 wtr"
            cmdLv2Wet2.Font = PumpFont
            cmdLv2Wet2.ForeColor = clrCmdFore
            cmdLv2Wet2.BackColor = clrCmdBack
            cmdLv2Wet2.Tag = 4

            cmdBase2.TextAlign = ContentAlignment.MiddleCenter
            cmdBase2.Text = RM.Rs("BASE") '"base"
            cmdBase2.Font = PumpFont
            cmdBase2.ForeColor = clrCmdFore
            cmdBase2.BackColor = clrCmdBack
            cmdBase2.Tag = 2

            cmdLv2Dry2.TextAlign = ContentAlignment.MiddleCenter
            cmdLv2Dry2.Text = RM.Rs("LV2D") '"lv2 dry"
            cmdLv2Dry2.Font = PumpFont
            cmdLv2Dry2.ForeColor = clrCmdFore
            cmdLv2Dry2.BackColor = clrCmdBack
            cmdLv2Dry2.Tag = 5

            cmdLv3Wet2.TextAlign = ContentAlignment.MiddleCenter
            cmdLv3Wet2.Text = RM.Rs("LV3W") '"lv3 wtr"
            cmdLv3Wet2.Font = PumpFont
            cmdLv3Wet2.ForeColor = clrCmdFore
            cmdLv3Wet2.BackColor = clrCmdBack
            cmdLv3Wet2.Tag = 6

            cmdLv3Dry2.TextAlign = ContentAlignment.MiddleCenter
            cmdLv3Dry2.Text = RM.Rs("LV3D") '"lv3 dry"
            cmdLv3Dry2.Font = PumpFont
            cmdLv3Dry2.ForeColor = clrCmdFore
            cmdLv3Dry2.BackColor = clrCmdBack
            cmdLv3Dry2.Tag = 7

            cmdPopAsgn2.TextAlign = ContentAlignment.MiddleCenter
            cmdPopAsgn2.Text = RM.Rs("ASGN") '"ASG"
            cmdPopAsgn2.Font = PumpFont
            cmdPopAsgn2.ForeColor = clrCmdFore
            cmdPopAsgn2.BackColor = clrCmdBack
            cmdPopAsgn2.Tag = 0

            ' Panel 2's assignment label starts empty rather than showing the None text used on
            ' panel 1.
            lblAsgn2.Text = ""
            lblAsgn2.Font = PumpFont
            lblAsgn2.TextAlign = ContentAlignment.MiddleCenter
            lblAsgn2.BackColor = Color.White
            lblAsgn2.ForeColor = Color.Black

            ' The flow group caption and the labels under it use the same resource keys as panel
            ' 1.
            GroupBox22.Text = RM.Rs("FLRT") '"FLR"
            GroupBox22.Font = PumpFont

            cmdCalibrate2.TextAlign = ContentAlignment.MiddleCenter
            cmdCalibrate2.Text = RM.Rs("CALB") '"CAL"
            cmdCalibrate2.Font = PumpFont
            cmdCalibrate2.BackColor = clrCmdBack
            cmdCalibrate2.ForeColor = clrCmdFore

            lblCalibrated2.TextAlign = ContentAlignment.MiddleLeft
            lblCalibrated2.Text = RM.Rs("CALBD") '"CLABD:"
            lblCalibrated2.Font = PumpFont

            lblCalVal2.TextAlign = ContentAlignment.TopCenter
            lblCalVal2.Text = "0.0"
            lblCalVal2.Font = PumpFont

            lblTotal2.TextAlign = ContentAlignment.MiddleLeft
            lblTotal2.Text = RM.Rs("TOT") '"TOT"
            lblTotal2.Font = PumpFont

            lblTotVal2.TextAlign = ContentAlignment.TopCenter
            lblTotVal2.Text = "0.0"
            lblTotVal2.Font = PumpFont

            cmdTotalRst2.TextAlign = ContentAlignment.MiddleCenter
            cmdTotalRst2.Text = RM.Rs("RST") '"RST"
            cmdTotalRst2.Font = PumpFont
            cmdTotalRst2.BackColor = clrCmdBack
            cmdTotalRst2.ForeColor = clrCmdFore
            ' Tag 2 marks this reset as panel 2's.
            cmdTotalRst2.Tag = 2

            GroupBox24.Text = RM.Rs("CAL") '"CAL"
            GroupBox24.Font = PumpFont
            ' Panel 2's calibration group starts hidden, as on panel 1.
            GroupBox24.Visible = False

            lblRTime2.TextAlign = ContentAlignment.MiddleCenter
            lblRTime2.Text = RM.Rs("RNTM") '"RUN TIME"
            lblRTime2.Font = PumpFont

            cmd15Min2.TextAlign = ContentAlignment.MiddleCenter
            cmd15Min2.Text = "15"
            cmd15Min2.Font = PumpFont
            cmd15Min2.BackColor = clrCmdBack
            cmd15Min2.ForeColor = clrCmdFore
            ' Minutes are stored in Tag here as on panel 1, and 60 again matches the progress bar
            ' Maximum.
            cmd15Min2.Tag = 15

            cmd30Min2.TextAlign = ContentAlignment.MiddleCenter
            cmd30Min2.Text = "30"
            cmd30Min2.Font = PumpFont
            cmd30Min2.BackColor = clrCmdBack
            cmd30Min2.ForeColor = clrCmdFore
            cmd30Min2.Tag = 30

            cmd60Min2.TextAlign = ContentAlignment.MiddleCenter
            cmd60Min2.Text = "60"
            cmd60Min2.Font = PumpFont
            cmd60Min2.BackColor = clrCmdBack
            cmd60Min2.ForeColor = clrCmdFore
            cmd60Min2.Tag = 60

            cmdStart2.TextAlign = ContentAlignment.MiddleCenter
            cmdStart2.Text = RM.Rs("START") '"STR"
            cmdStart2.Font = PumpFont
            cmdStart2.BackColor = clrCmdBack
            cmdStart2.ForeColor = clrCmdFore
            ' Start is explicitly enabled on this panel; on panels 1 and 3 Enabled keeps its
            ' designer value.
            cmdStart2.Tag = 2
            cmdStart2.Enabled = True

            cmdCalCancel2.TextAlign = ContentAlignment.MiddleCenter
            cmdCalCancel2.Text = RM.Rs("CAN") '"CAN"
            cmdCalCancel2.Font = PumpFont
            cmdCalCancel2.BackColor = clrCmdBack
            cmdCalCancel2.ForeColor = clrCmdFore
            cmdCalCancel2.Tag = 2 'not sure

            ' Value is again set before the range, and 0 stays valid in both the default and the 0
            ' to 60 range.
            pbrProgress2.ForeColor = Color.Red
            pbrProgress2.BackColor = Color.LightBlue
            pbrProgress2.Value = 0
            pbrProgress2.Minimum = 0
            pbrProgress2.Maximum = 60

            lblAmount2.TextAlign = ContentAlignment.MiddleCenter
            lblAmount2.Text = RM.Rs("AMT") '"AMT"
            lblAmount2.Font = PumpFont

            txtAmount2.TextAlign = HorizontalAlignment.Center
            txtAmount2.Text = "0.0"
            txtAmount2.Font = PumpFont
            ' The amount box carries its panel number 2 in Tag, matching cmdSet2 below.
            txtAmount2.Tag = 2

            cmdSet2.TextAlign = ContentAlignment.MiddleCenter
            cmdSet2.Text = RM.Rs("SET") '"SET"
            cmdSet2.Font = PumpFont
            cmdSet2.BackColor = clrCmdBack
            cmdSet2.ForeColor = clrCmdFore
            cmdSet2.Tag = 2

            lblPWM2.TextAlign = ContentAlignment.MiddleCenter
            lblPWM2.Text = RM.Rs("PER") '"PER"
            lblPWM2.Font = PumpFont

            txtPWM2.TextAlign = HorizontalAlignment.Center
            txtPWM2.Text = "0.0"
            txtPWM2.Font = PumpFont
            ' txtPWM2 gets Tag 1, the same as the period boxes on panels 1 and 3, so unlike the
            ' amount box its Tag does not carry the panel number.
            txtPWM2.Tag = 1 'last touch
            '**********************************************************************
            Panel3.BackColor = Color.LightGray

            ' Panel 3 mirrors the blocks above with the suffix 3, and its per-panel Tags use 3.
            lblLoop3.Font = s16PumpFont
            lblLoop3.TextAlign = ContentAlignment.MiddleCenter

            lblSetpoint3.Font = PumpFont
            lblSetpoint3.Text = RM.Rs("SP") & ":" '"SP:"
            lblSetpoint3.TextAlign = ContentAlignment.MiddleRight

            lblSetpt3.Font = PumpFont
            lblSetpt3.Text = "0.0"
            lblSetpt3.TextAlign = ContentAlignment.MiddleCenter
            lblSetpt3.BackColor = Color.White
            lblSetpt3.ForeColor = Color.Black

            lblUnit3.Font = s16PumpFont
            lblUnit3.Text = "%"
            lblUnit3.TextAlign = ContentAlignment.MiddleCenter
            lblUnit3.ForeColor = Color.Black

            lblCurrVal3.Font = PumpFont
            lblCurrVal3.TextAlign = ContentAlignment.MiddleRight
            lblCurrVal3.Text = RM.Rs("PV") & ":" '"PV:"

            lblCVal3.Font = PumpFont
            lblCVal3.Text = "0.0"
            lblCVal3.TextAlign = ContentAlignment.MiddleCenter
            lblCVal3.BackColor = Color.Gainsboro
            lblCVal3.ForeColor = Color.Black

            lblUnitCV3.Font = s16PumpFont
            lblUnitCV3.Text = "%"
            lblUnitCV3.TextAlign = ContentAlignment.MiddleCenter
            lblUnitCV3.ForeColor = Color.Black

            ' The mode group caption uses the same "MODE" key as the other panels.
            GroupBox30.Text = RM.Rs("MODE") '"MOD"
            GroupBox30.Font = PumpFont

            cmdOff3.TextAlign = ContentAlignment.MiddleCenter
            cmdOff3.Text = RM.Rs("OFF") '"OFF"
            cmdOff3.Font = PumpFont
            cmdOff3.ForeColor = clrCmdFore
            cmdOff3.BackColor = clrCmdBack
            cmdOff3.Tag = 0

            cmdPrime3.TextAlign = ContentAlignment.MiddleCenter
            cmdPrime3.Text = RM.Rs("PRM") '"PRM"
            cmdPrime3.Font = PumpFont
            cmdPrime3.ForeColor = clrCmdFore
            cmdPrime3.BackColor = clrCmdBack
            cmdPrime3.Tag = 8

            cmdManual3.TextAlign = ContentAlignment.MiddleCenter
            cmdManual3.Text = RM.Rs("ON") '"ON"
            cmdManual3.Font = PumpFont
            cmdManual3.ForeColor = clrCmdFore
            cmdManual3.BackColor = clrCmdBack
            cmdManual3.Tag = 2

            cmdRmv3.TextAlign = ContentAlignment.MiddleCenter
            ' The settings button on this panel is likewise hidden and disabled, with Tag 16.
            cmdRmv3.Text = RM.Rs("STGS") '"STS"
            cmdRmv3.Font = PumpFont
            cmdRmv3.Visible = False
            cmdRmv3.ForeColor = clrCmdFore
            cmdRmv3.BackColor = clrCmdBack
            cmdRmv3.Tag = 16
            cmdRmv3.Enabled = False

            ' GroupBox33 starts hidden, like GroupBox13 and GroupBox23.
            GroupBox33.Visible = False

            lblAsignment3.TextAlign = ContentAlignment.MiddleCenter
            lblAsignment3.Text = RM.Rs("ASGN") '"ASG"
            lblAsignment3.Font = s16Font

            cmdNone3.TextAlign = ContentAlignment.MiddleCenter
            cmdNone3.Text = RM.Rs("NONE") '"NONE"
            cmdNone3.Font = PumpFont
            cmdNone3.ForeColor = clrCmdFore
            cmdNone3.BackColor = clrCmdBack
            cmdNone3.Tag = 0

            cmdFoam3.TextAlign = ContentAlignment.MiddleCenter
            cmdFoam3.Text = RM.Rs("FOAM") '"foam"
            cmdFoam3.Font = PumpFont
            cmdFoam3.ForeColor = clrCmdFore
            cmdFoam3.BackColor = clrCmdBack
            cmdFoam3.Tag = 3

            cmdAcid3.TextAlign = ContentAlignment.MiddleCenter
            cmdAcid3.Text = RM.Rs("ACID") '"acid"
            cmdAcid3.Font = PumpFont
            cmdAcid3.ForeColor = clrCmdFore
            cmdAcid3.BackColor = clrCmdBack
            cmdAcid3.Tag = 1

            cmdLv2Wet3.TextAlign = ContentAlignment.MiddleCenter
            cmdLv2Wet3.Text = RM.Rs("LV2W") '"lv2 wtr"
            cmdLv2Wet3.Font = PumpFont
            cmdLv2Wet3.ForeColor = clrCmdFore
            cmdLv2Wet3.BackColor = clrCmdBack
            cmdLv2Wet3.Tag = 4

            cmdBase3.TextAlign = ContentAlignment.MiddleCenter
            cmdBase3.Text = RM.Rs("BASE") '"base"
            cmdBase3.Font = PumpFont
            cmdBase3.ForeColor = clrCmdFore
            cmdBase3.BackColor = clrCmdBack
            cmdBase3.Tag = 2

            cmdLv2Dry3.TextAlign = ContentAlignment.MiddleCenter
            cmdLv2Dry3.Text = RM.Rs("LV2D") '"lv2 dry"
            cmdLv2Dry3.Font = PumpFont
            cmdLv2Dry3.ForeColor = clrCmdFore
            cmdLv2Dry3.BackColor = clrCmdBack
            cmdLv2Dry3.Tag = 5

            cmdLv3Wet3.TextAlign = ContentAlignment.MiddleCenter
            cmdLv3Wet3.Text = RM.Rs("LV3W") '"lv3 wtr"
            cmdLv3Wet3.Font = PumpFont
            cmdLv3Wet3.ForeColor = clrCmdFore
            cmdLv3Wet3.BackColor = clrCmdBack
            cmdLv3Wet3.Tag = 6

            cmdLv3Dry3.TextAlign = ContentAlignment.MiddleCenter
            cmdLv3Dry3.Text = RM.Rs("LV3D") '"lv3 dry"
            cmdLv3Dry3.Font = PumpFont
            cmdLv3Dry3.ForeColor = clrCmdFore
            cmdLv3Dry3.BackColor = clrCmdBack
            cmdLv3Dry3.Tag = 7

            cmdPopAsgn3.TextAlign = ContentAlignment.MiddleCenter
            cmdPopAsgn3.Text = RM.Rs("ASGN") '"ASG"
            cmdPopAsgn3.Font = PumpFont
            cmdPopAsgn3.ForeColor = clrCmdFore
            cmdPopAsgn3.BackColor = clrCmdBack
            cmdPopAsgn3.Tag = 0

            ' Panel 3's assignment label also starts empty.
            lblAsgn3.Text = ""
            lblAsgn3.Font = PumpFont
            lblAsgn3.TextAlign = ContentAlignment.MiddleCenter
            lblAsgn3.BackColor = Color.White
            lblAsgn3.ForeColor = Color.Black

            ' The flow group caption comes from the "FLRT" resource, as on panels 1 and 2.
            GroupBox32.Text = RM.Rs("FLRT") '"FLR"
            GroupBox32.Font = PumpFont

            cmdCalibrate3.TextAlign = ContentAlignment.MiddleCenter
            cmdCalibrate3.Text = RM.Rs("CALB") '"CAL"
            cmdCalibrate3.Font = PumpFont
            cmdCalibrate3.BackColor = clrCmdBack
            cmdCalibrate3.ForeColor = clrCmdFore

            lblCalibrated3.TextAlign = ContentAlignment.MiddleLeft
            lblCalibrated3.Text = RM.Rs("CALBD") '"CLABD:"
            lblCalibrated3.Font = PumpFont

            lblCalVal3.TextAlign = ContentAlignment.TopCenter
            lblCalVal3.Text = "0.0"
            lblCalVal3.Font = PumpFont

            lblTotal3.TextAlign = ContentAlignment.MiddleLeft
            lblTotal3.Text = RM.Rs("TOT") '"TOT"
            lblTotal3.Font = PumpFont

            lblTotVal3.TextAlign = ContentAlignment.TopCenter
            lblTotVal3.Text = "0.0"
            lblTotVal3.Font = PumpFont

            cmdTotalRst3.TextAlign = ContentAlignment.MiddleCenter
            cmdTotalRst3.Text = RM.Rs("RST") '"RST"
            cmdTotalRst3.Font = PumpFont
            cmdTotalRst3.BackColor = clrCmdBack
            cmdTotalRst3.ForeColor = clrCmdFore
            ' Tag 3 marks this reset as panel 3's.
            cmdTotalRst3.Tag = 3

            ' The calibration group is hidden at start on every panel.
            GroupBox34.Text = RM.Rs("CAL") '"CAL"
            GroupBox34.Font = PumpFont
            GroupBox34.Visible = False

            lblRTime3.TextAlign = ContentAlignment.MiddleCenter
            lblRTime3.Text = RM.Rs("RNTM") '"RUN TIME"
            lblRTime3.Font = PumpFont

            cmd15Min3.TextAlign = ContentAlignment.MiddleCenter
            cmd15Min3.Text = "15"
            cmd15Min3.Font = PumpFont
            cmd15Min3.BackColor = clrCmdBack
            cmd15Min3.ForeColor = clrCmdFore
            cmd15Min3.Tag = 15

            cmd30Min3.TextAlign = ContentAlignment.MiddleCenter
            cmd30Min3.Text = "30"
            cmd30Min3.Font = PumpFont
            cmd30Min3.BackColor = clrCmdBack
            cmd30Min3.ForeColor = clrCmdFore
            cmd30Min3.Tag = 30

            cmd60Min3.TextAlign = ContentAlignment.MiddleCenter
            cmd60Min3.Text = "60"
            cmd60Min3.Font = PumpFont
            cmd60Min3.BackColor = clrCmdBack
            cmd60Min3.ForeColor = clrCmdFore
            cmd60Min3.Tag = 60

            cmdStart3.TextAlign = ContentAlignment.MiddleCenter
            cmdStart3.Text = RM.Rs("START") '"STR"
            cmdStart3.Font = PumpFont
            cmdStart3.BackColor = clrCmdBack
            cmdStart3.ForeColor = clrCmdFore
            ' Start gets the panel number 3 in Tag.
            cmdStart3.Tag = 3

            cmdCalCancel3.TextAlign = ContentAlignment.MiddleCenter
            cmdCalCancel3.Text = RM.Rs("CAN") '"CAN"
            cmdCalCancel3.Font = PumpFont
            cmdCalCancel3.BackColor = clrCmdBack
            cmdCalCancel3.ForeColor = clrCmdFore
            cmdCalCancel3.Tag = 3 'not sure

            ' The bar uses the same colours, the same 0 to 60 range and the same order of steps as
            ' on the other two panels.
            pbrProgress3.ForeColor = Color.Red
            pbrProgress3.BackColor = Color.LightBlue
            pbrProgress3.Value = 0
            pbrProgress3.Minimum = 0
            pbrProgress3.Maximum = 60

            lblAmount3.TextAlign = ContentAlignment.MiddleCenter
            lblAmount3.Text = RM.Rs("AMT") '"AMT"
            lblAmount3.Font = PumpFont

            ' The amount box keeps its centred text and 3D border, matching panel 1.
            txtAmount3.TextAlign = HorizontalAlignment.Center
            txtAmount3.Text = "0.0"
            txtAmount3.Font = PumpFont
            txtAmount3.BorderStyle = BorderStyle.Fixed3D
            txtAmount3.Tag = 3          'for change amt entry start timer

            cmdSet3.TextAlign = ContentAlignment.MiddleCenter
            cmdSet3.Text = RM.Rs("SET") '"SET"
            cmdSet3.Font = PumpFont
            cmdSet3.BackColor = clrCmdBack
            cmdSet3.ForeColor = clrCmdFore
            cmdSet3.Tag = 3

            lblPWM3.TextAlign = ContentAlignment.MiddleCenter
            lblPWM3.Text = RM.Rs("PER") '"PER"
            lblPWM3.Font = PumpFont

            ' The period box starts at "0.0" with Tag 1, as on the other panels.
            txtPWM3.TextAlign = HorizontalAlignment.Center
            txtPWM3.Text = "0.0"
            txtPWM3.Font = PumpFont
            txtPWM3.Tag = 1 'last touch
            '*********************************************************************
            cmdPrev.TextAlign = ContentAlignment.MiddleCenter
            ' The page buttons use fixed arrow captions rather than resource strings, so they read
            ' the same in every language.
            cmdPrev.Text = "<<<"
            cmdPrev.Font = PumpFont
            cmdPrev.ForeColor = clrCmdFore
            cmdPrev.BackColor = clrCmdBack
            ' cmdPrev holds 0 and cmdNext holds 1, so code that reads Tag can tell back from
            ' forward.
            cmdPrev.Tag = 0

            cmdNext.TextAlign = ContentAlignment.MiddleCenter
            cmdNext.Text = ">>>"
            cmdNext.Font = PumpFont
            cmdNext.ForeColor = clrCmdFore
            cmdNext.BackColor = clrCmdBack
            cmdNext.Tag = 1

            '***********************************************************************

        Catch ex As Exception
            ' The message box shows the exception text, a blank line, then the stack trace, with
            ' the critical icon and a caption naming this setup step. MsgBox is modal, so the log
            ' entry below is written only after the operator closes the box.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-SetControls")
            ' The log write is skipped when EvLogger is Nothing, so an error still reaches the
            ' screen even when no logger exists.
            If EvLogger IsNot Nothing Then
                ' The message and stack trace are joined without a separator and written to the
                ' system diagnostic file target under the Errors type.
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

End Class
