Option Strict Off
Option Explicit On
Imports DORVONIA.B310CTRL
Partial Public Class frmGauge
	Inherits System.Windows.Forms.Form
	'Form showing the gauges, PI terms etc. for a given control loop

    ''' <summary>
    ''' Puts the loop into Accumulate mode through ChangeCtlMode, returning early if it is already
    ''' in that mode so the change is not repeated.
    ''' </summary>
    Private Sub cmdSparge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSparge.Click
        Try
            If goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_SPARGE Then
                Return
            End If
            ChangeCtlMode(CM_SPARGE)
        Catch ex As Exception
            ' The message box blocks until it is dismissed, and then the same text is logged to
            ' file; EvLogger is checked for Nothing so a missing logger cannot raise a second
            ' exception inside the handler.
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-cmdSparge")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message + ex.StackTrace)
            End If

        Finally
        End Try
    End Sub
    Private Sub lblLpName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblLpName.Click

    End Sub

    Private Sub lblLpName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblLpName.TextChanged

    End Sub

    Private Sub lblUnits_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUnits.Click

    End Sub

    Private Sub lblUnits_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblUnits.TextChanged

    End Sub

#Region "*******************************FillLpValues*********************************"
    ''' <summary>
    ''' Copies the loop's live values into the form's fields along one of three paths: hardware and
    ''' an active unit read everything from goLoops; hardware with an inactive unit zeroes only the
    ''' live numbers; no hardware also clears name, units, action and type. Because And does not
    ''' short-circuit, objController(m_UnitNumber) is evaluated even when bHasHdw is False.
    ''' </summary>
    Private Sub FillLpValues()
        'retrieve values from global loop data:
        If bHasHdw And objController(m_UnitNumber).Active Then
            fPV = goLoops(m_UnitNumber, m_LoopNumber).CurrValue
            fOut = goLoops(m_UnitNumber, m_LoopNumber).OutPercent
            fSet = goLoops(m_UnitNumber, m_LoopNumber).SetPoint
            iCtlMode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode
            sName = goLoops(m_UnitNumber, m_LoopNumber).LpName
            sUnits = goLoops(m_UnitNumber, m_LoopNumber).Units
            iOutAction = goLoops(m_UnitNumber, m_LoopNumber).OutputAction
            iLpType = goLoops(m_UnitNumber, m_LoopNumber).LoopType

            fDspHighLim = goLoops(m_UnitNumber, m_LoopNumber).SPHighLimit
            fDspLowLim = goLoops(m_UnitNumber, m_LoopNumber).SPLowLimit
        Else
            ' Both offline paths zero the process value, output, setpoint and mode, so nothing
            ' stale is shown as live.
            fPV = 0
            fOut = 0
            fSet = 0
            iCtlMode = 0
            ' With hardware but an inactive unit, the name, units, action and type keep what the
            ' previous call stored; they are reset only when there is no hardware.
            If Not bHasHdw Then
                sName = ""
                sUnits = ""
                iOutAction = 0
                iLpType = -1
            End If
        End If

        Try
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-FillLpType")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message + ex.StackTrace)
            End If

        Finally
        End Try
    End Sub
#End Region
#Region "*******************************ShowGains*********************************"
    ''' <summary>
    ''' Lays out the gains panel and chooses which controls show from the loop type, input type and
    ''' output type, all read directly from goLoops. It then chooses between the gas mix panel and
    ''' the gains panel. Every control is positioned from the one above it, so a changed height or
    ''' gap moves everything below. An exception anywhere stops the rest of the layout and is
    ''' reported.
    ''' </summary>
    Private Sub ShowGains()
        'if loop type allows the display of gains, then do so.
        'allow the display of sample time

        Try
            Dim IGHt As Integer
            Dim textspc, lblspc As Integer
            Dim lpt As Integer

            '--FIRST AND SECOND sets of values display operating parms
            IGHt = 0
            ' Both gaps are 2 pixels; textspc is the gains label's top offset and lblspc separates
            ' each label from its field.
            textspc = 2
            lblspc = 2
            'assign values for textboxes and command sparge displays

            lpt = goLoops(m_UnitNumber, m_LoopNumber).LoopType
            'position the base form gains panel in the correct postion to hold everything
            '---ALWAYS SHOWS for PID loops
            opnlGains.Left = Me.Width - 280
            ' The panel's left edge sits 280 pixels in from the form's width and the panel is 250
            ' wide, so on an 800-wide form it spans 520 to 770.
            opnlGains.Top = Panel1.Top
            opnlGains.Width = 250
            opnlGains.Height = 150
            opnlGains.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

            'put an open gains label
            lblGains.Width = opnlGains.Width / 2 - 10
            ' The width is computed as 250/2 - 10 = 115 and narrowed to Integer, so with Left at
            ' 10 the label spans 10 to 125.
            lblGains.Height = 35
            lblGains.Left = 10
            lblGains.Top = textspc
            lblGains.TextAlign = ContentAlignment.MiddleCenter
            lblGains.Font = sHdwUdlFont
            lblGains.ForeColor = Color.Black
            lblGains.Text = RM.Rs("GNS")
            'sets the factory button at the same height as the gains label
            cmdFactory.Top = lblGains.Top
            cmdFactory.Height = lblGains.Height
            cmdFactory.Width = opnlGains.Width / 2 - 10
            ' The button starts where the label ends, at 10 + 115 = 125, and with width 115 ends
            ' at 240, inside the 250-wide panel.
            cmdFactory.Left = lblGains.Left + lblGains.Width
            cmdFactory.TextAlign = ContentAlignment.MiddleCenter
            ' This button uses stbFont, while the labels and fields below use s16Font.
            cmdFactory.Font = stbFont
            cmdFactory.ForeColor = clrCmdFore
            cmdFactory.BackColor = clrCmdBack

            'position the gain factor textboxes and labels and buttons
            If (lpt = 12 Or lpt = 10) Or ((goLoops(m_UnitNumber, m_LoopNumber).InputType = clsB310Loop.InType.LpNI) And Not (goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA = clsB310Loop.OutType.OTLinCasc)) Then
                ' The branches are tested in order and the first match wins: types 12 and 10, or
                ' an LpNI input without a linear-cascade output, hide all three gain fields. A
                ' type 11 loop with an LpNI input and non-cascade output therefore lands here, not
                ' in the next branch.
                lblProportional.Visible = False
                txtProportional.Visible = False
                lblIntegral.Visible = False
                txtIntegral.Visible = False
                lblNormal.Visible = False
                txtNormal.Visible = False
                'position buttons
                cmdFactory.Text = RM.Rs("USET")
            ElseIf (lpt = 11 And (Not (goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA = clsB310Loop.OutType.OTLinCasc))) Or lpt = 7 Then
                'three gain factors and two buttons
                lblProportional.Visible = True
                ' Type 7 loops, and type 11 loops without a linear-cascade output, show
                ' proportional, integral and normalisation together.
                txtProportional.Visible = True
                lblIntegral.Visible = True
                txtIntegral.Visible = True
                lblNormal.Visible = True
                txtNormal.Visible = True
                cmdFactory.Text = RM.Rs("USET")
            ElseIf lpt = 11 And goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA = clsB310Loop.OutType.OTLinCasc Then
                ' Only this branch changes cmdFactory.Visible; every other branch leaves it as it
                ' was.
                cmdFactory.Visible = False
                lblNormal.Visible = False
                txtNormal.Visible = False
                lblProportional.Visible = False
                txtProportional.Visible = False
                lblIntegral.Visible = False
                txtIntegral.Visible = False
                opnlGains.Visible = False
            Else
                ' All remaining loop types show proportional and integral but hide normalisation,
                ' and the button takes the other caption.
                cmdFactory.Text = RM.Rs("FSET")

                lblNormal.Visible = False
                txtNormal.Visible = False
                lblProportional.Visible = True
                txtProportional.Visible = True
                lblIntegral.Visible = True
                txtIntegral.Visible = True

            End If

            'DEADBAND: cutoff below output is turned off between deadband percentage (deadband can be changed)
            ' if the deadband lovel is set too low, the unit will have trouble turning the heater off if set too high,
            ' the output will oscillate
            If lpt = 3 Or lpt = 15 Then ' OK to display deadband when temperature precise temp control
                ' Deadband visibility is decided separately from the gain branches above, so the
                ' deadband field can appear even when the gain fields are hidden.
                lblDeadBand.Visible = True
                txtDeadband.Visible = True
            Else
                lblDeadBand.Visible = False
                txtDeadband.Visible = False
            End If
            'first column:  gain factors
            lblProportional.Width = opnlGains.Width / 2 - 20
            ' The first column is 250/2 - 20 = 105 wide and lines up with the gains label at Left
            ' 10.
            lblProportional.Height = 20
            lblProportional.Left = lblGains.Left
            ' The tops chain downward: the label is at 2 + 35 + 2 = 39, txtProportional at 39 + 20
            ' + 2 = 61, lblIntegral at 61 + 30 + 2 = 93 and txtIntegral at 115. Its bottom at 145
            ' stays inside the 150-high panel.
            lblProportional.Top = lblGains.Top + lblGains.Height + lblspc
            ' With Option Strict Off the integer is assigned straight to the alignment property;
            ' the same holds for the other numeric TextAlign values below.
            lblProportional.TextAlign = 32
            lblProportional.Font = s16Font
            lblProportional.Text = RM.Rs("PRO")
            lblProportional.ForeColor = Color.Blue
            'next line
            txtProportional.Left = lblGains.Left
            txtProportional.Top = lblProportional.Top + lblProportional.Height + lblspc
            txtProportional.Height = 30
            txtProportional.Width = lblProportional.Width
            txtProportional.Font = s16Font
            txtProportional.TextAlign = 2
            txtProportional.Tag = "PGain"

            'next line
            lblIntegral.Width = lblProportional.Width
            lblIntegral.Height = 20
            lblIntegral.Left = lblGains.Left
            lblIntegral.Top = txtProportional.Top + txtProportional.Height + lblspc
            lblIntegral.TextAlign = 32
            lblIntegral.Font = s16Font
            lblIntegral.ForeColor = Color.Blue
            lblIntegral.Text = RM.Rs("INT")
            txtIntegral.Left = lblGains.Left
            txtIntegral.Top = lblIntegral.Top + lblIntegral.Height + lblspc
            txtIntegral.Height = 30
            txtIntegral.Width = lblProportional.Width
            txtIntegral.Font = s16Font
            txtIntegral.TextAlign = 2
            txtIntegral.Tag = "IGain"

            'COLUMN TWO - input scaling factors
            lblNormal.Width = opnlGains.Width / 2 - 20
            ' The second column takes cmdFactory's left edge (125) and lblProportional's top, so
            ' normalisation lines up with proportional: label at 39, field at 61.
            lblNormal.Height = 20
            lblNormal.Left = cmdFactory.Left
            lblNormal.Top = lblProportional.Top
            lblNormal.TextAlign = 32
            lblNormal.Font = s16Font
            lblNormal.ForeColor = Color.Blue
            lblNormal.Text = RM.Rs("NRM")
            txtNormal.Left = lblNormal.Left
            txtNormal.Top = lblNormal.Top + lblNormal.Height + lblspc
            txtNormal.Height = 30
            txtNormal.Width = lblNormal.Width
            txtNormal.Font = s16Font
            txtNormal.TextAlign = 2
            txtNormal.Tag = "Norm"

            'next line
            lblDeadBand.Width = lblNormal.Width
            ' The deadband label goes below the normalisation field at 61 + 30 + 2 = 93, and its
            ' field at 115, in line with the integral row.
            lblDeadBand.Height = 20
            lblDeadBand.Left = lblNormal.Left
            lblDeadBand.Top = txtNormal.Top + txtNormal.Height + lblspc
            lblDeadBand.TextAlign = 32
            lblDeadBand.Font = s16Font
            lblDeadBand.ForeColor = Color.Blue
            lblDeadBand.Text = RM.Rs("DB")

            ' The cascade label and list take exactly the same place as the deadband label and
            ' field. Which pair is seen depends on visibility: ShowGains sets it for deadband and
            ' FillGains sets it for the cascade pair.
            lblCascLin.Width = lblNormal.Width
            lblCascLin.Height = 20
            lblCascLin.Left = lblNormal.Left
            lblCascLin.Top = txtNormal.Top + txtNormal.Height + lblspc
            lblCascLin.TextAlign = 32
            lblCascLin.Font = s16Font
            lblCascLin.ForeColor = Color.Blue
            ' Unlike the other captions, this text is a fixed literal and is not fetched through
            ' RM.Rs.
            lblCascLin.Text = "Casc. Lin."

            txtDeadband.Left = lblNormal.Left
            txtDeadband.Top = lblDeadBand.Top + lblDeadBand.Height + lblspc
            txtDeadband.Height = 30
            txtDeadband.Width = lblNormal.Width
            txtDeadband.Font = s16Font
            txtDeadband.TextAlign = 2
            txtDeadband.Tag = "Dead"
            cmbCascLin.Left = lblNormal.Left
            cmbCascLin.Top = lblDeadBand.Top + lblDeadBand.Height + lblspc
            cmbCascLin.Height = 30
            cmbCascLin.Width = lblNormal.Width
            cmbCascLin.Font = s16Font
            cmbCascLin.Tag = "LInearity"

            'need to get the loop type 
            lpt = 255 ' make sure initialized
            ' Without hardware lpt stays at 255, which matches none of 6, 9, 5 or 11, so the final
            ' Else shows the gains panel.
            If bHasHdw Then 'array on Hdw is zero based.
                lpt = goLoops(m_UnitNumber, m_LoopNumber).LoopType

            End If

            'determine if showing the mix mode control buttons.
            If lpt = 6 Then
                ' The mix panel appears only when this is a mix loop in Strian mode. All four
                ' boxes are disabled first, so that FillMixLps then enables only the gases it
                ' finds a loop for.
                If IsMixLoop() And (goLoops(m_UnitNumber, m_LoopNumber).ControlMode = CM_MIX) Then
                    'display the button panel for mix loops.
                    pnlMixSelect.Visible = True
                    chkAir.Text = RM.Rs("AIR")
                    chkO2.Text = RM.Rs("O2")
                    chkN2.Text = RM.Rs("N2")
                    chkCO2.Text = RM.Rs("CO2")
                    lblMixSel.Text = RM.Rs("MXM")
                    chkCO2.Enabled = False
                    chkN2.Enabled = False
                    chkO2.Enabled = False
                    chkAir.Enabled = False
                    FillMixLps()
                Else
                    'turn off the mix button panel.
                    pnlMixSelect.Visible = False
                End If
            ElseIf lpt = 9 Then
                'stops the display of the PID DO LOOP stuff

                pnlMixSelect.Visible = False
                ' Type 9 loops hide both the mix panel and the gains panel.
                opnlGains.Visible = False
            ElseIf lpt = 5 Then
                'display the button panel for incubator loops...
                If UnitIni(m_UnitNumber).ControlMode <> "Fermentation" Then
                    ' The comparison with "Fermentation" is exact, so any other text, including a
                    ' different letter case, takes this branch and shows the panel.
                    pnlMixSelect.Visible = True
                    lblMixSel.Text = RM.Rs("MXM")
                    lblMixSel.Visible = True

                    ' Type 5 reuses the same four boxes with different captions; their checked
                    ' state comes from the unit's GasMixMode, not from the gas loops.
                    chkAir.Text = RM.Rs("CCMD1")
                    chkAir.Visible = True
                    chkO2.Text = RM.Rs("CCMD3")
                    chkO2.Visible = True
                    chkN2.Text = RM.Rs("CCMD4")
                    chkN2.Visible = True
                    chkCO2.Text = RM.Rs("CCMD5")
                    chkCO2.Visible = True
                    lblCycle.Visible = True
                    lblCyTime.Visible = True
                    lblOffTime.Visible = True

                    lblCycle.Text = RM.Rs("CCMC")
                    lblCyTime.Text = RM.Rs("CCTM")
                    lblOffTime.Text = RM.Rs("CCOF")
                    txtCyTime.Visible = True
                    txtOffTime.Visible = True

                    ' This call clears all four boxes and checks at most one, replacing any
                    ' earlier state.
                    SetSVGasMixMode()

                Else
                    'turn off the mix button panel.
                    pnlMixSelect.Visible = False
                End If
                ' Whichever sub-branch ran, type 5 loops never show the gains panel.
                opnlGains.Visible = False
            ElseIf lpt = 11 And goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA = clsB310Loop.OutType.OTLinCasc Then
                'CASCADED LINEARITY DISPLAY THING
                opnlGains.Visible = False
                pnlMixSelect.Visible = False
            Else
                ' Any other type, including the 255 no-hardware value, hides the mix panel and
                ' shows the gains panel.
                pnlMixSelect.Visible = False
                'non-mix loop
                opnlGains.Visible = True ' show the common gains setup stuff

            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-ShowGains")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message + ex.StackTrace)
            End If

        Finally
        End Try

    End Sub
#End Region
#Region "*******************************FillGains*********************************"
    'fills the gain factor textboxes.  These should be invisible for fixed setup loops.
    Private Sub FillGains()
        ' Without hardware the gains default to 0 and the cascade factor to 1, so the fields read
        ' "0.00" and the cascade list would select its middle item.
        Dim ilpt As Integer
        Dim iPg As Double
        Dim iIg As Double
        Dim iNr As Double
        Dim iDb As Double
        Dim fCascLin As Single

        iPg = 0
        iIg = 0
        iNr = 0
        iDb = 0
        fCascLin = 1
        ilpt = -1
        If bHasHdw Then
            iPg = goLoops(m_UnitNumber, m_LoopNumber).PGain
            iIg = goLoops(m_UnitNumber, m_LoopNumber).IGain
            iNr = goLoops(m_UnitNumber, m_LoopNumber).NormConst
            iDb = goLoops(m_UnitNumber, m_LoopNumber).DeadBand
            ilpt = goLoops(m_UnitNumber, m_LoopNumber).LoopType
            ' The cascade factor comes from the unit's settings, not from the loop itself.
            fCascLin = UnitIni(m_UnitNumber).DOAgitCascLin
        End If

        ' Values are shown with two decimals and at least one integer digit, so 3.5 becomes "3.50"
        ' and 0 becomes "0.00".
        txtProportional.Text = Format(iPg, "###0.00")
        txtIntegral.Text = Format(iIg, "###0.00")
        txtNormal.Text = Format(iNr, "###0.00")

        '********** Cascaded Agitation
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_AGIT Then
            ' Not binds tighter than And, so this reads (Not CascLinear) And (MaintModeTimer > 0).
            ' When it fails, the cascade controls keep whatever visibility they had.
            If Not goLoops(m_UnitNumber, m_LoopNumber).CascLinear And MaintModeTimer > 0 Then
                lblCascLin.Visible = True
                cmbCascLin.Visible = True
                ' The factor picks an item by exact comparison: 0.8 gives index 0, exactly 1.0
                ' gives 1 and 1.2 gives 2.
                If fCascLin = 1.0 Then
                    cmbCascLin.SelectedIndex = 1
                ElseIf fCascLin < 1.0 Then
                    cmbCascLin.SelectedIndex = 0
                Else
                    cmbCascLin.SelectedIndex = 2
                End If
            End If
        Else
            lblCascLin.Visible = False
            cmbCascLin.Visible = False
            ' Only non-LTDOAgit loops get their deadband text filled; for LTDOAgit loops
            ' txtDeadband keeps its previous text.
            txtDeadband.Text = Format(iDb, "###0.00")
        End If

        ' FillMixLps returns at once for loops that are not mix loops, so this call is harmless
        ' for them.
        FillMixLps()

        ' The field shows the on-time, cycle minus off-time: a 60 cycle with 15 off shows 45. CInt
        ' rounds halves to even, so 44.5 shows 44.
        txtCyTime.Text = CInt(UnitIni(m_UnitNumber).GasMixCycleTime - UnitIni(m_UnitNumber).GasMixOffTime)
        txtOffTime.Text = CInt(UnitIni(m_UnitNumber).GasMixOffTime)

    End Sub

#End Region
#Region "*******************************FillMixLps*********************************"
    'Used to fill the buttons for mix loops.  Assumes a mix loop of some sort.

    Private Sub FillMixLps()
        ' Nothing is touched for loops that are not mix loops, including the gains panel's
        ' visibility.
        If Not IsMixLoop() Then
            Exit Sub
        End If
        ' For mix loops the gains panel is always hidden, even when ShowGains showed it before
        ' this call.
        opnlGains.Visible = False
        Dim iloop, iGasnum, icurmode As Integer
        ' Scans loop indices 0 to 31 of this unit. GetMixLoopGas gives a gas number, or a negative
        ' value for a loop that feeds no gas. Each gas found enables its box and checks it only in
        ' Strian mode. If two loops report the same gas, the later index decides the box, and
        ' gases with no loop keep their earlier state.
        For iloop = 0 To 31
            iGasnum = GetMixLoopGas(m_UnitNumber, iloop)
            If iGasnum >= 0 Then
                icurmode = goLoops(m_UnitNumber, iloop).ControlMode
                Select Case iGasnum
                    Case 0 'CO2 loop.
                        chkCO2.Enabled = True
                        If icurmode = CM_MIX Then
                            chkCO2.Checked = True
                        Else
                            chkCO2.Checked = False
                        End If
                    Case 1 'N2 loop.
                        chkN2.Enabled = True
                        If icurmode = CM_MIX Then
                            chkN2.Checked = True
                        Else
                            chkN2.Checked = False
                        End If
                    Case 2 'O2 loop.
                        chkO2.Enabled = True
                        If icurmode = CM_MIX Then
                            chkO2.Checked = True
                        Else
                            chkO2.Checked = False
                        End If
                    Case 3 'air
                        chkAir.Enabled = True
                        If icurmode = CM_MIX Then
                            chkAir.Checked = True
                        Else
                            chkAir.Checked = False
                        End If

                End Select
            End If
        Next

    End Sub
#End Region
#Region "*******************************SetSVGasMixMode*********************************"
    ''' <summary>
    ''' Maps the unit's GasMixMode onto the four boxes; any value other than 1, 3, 4 or 5 leaves all
    ''' four unchecked.
    ''' </summary>
    Private Sub SetSVGasMixMode()
        Dim iGasMixMode As Integer
        'set the appropriate logic buttons
        iGasMixMode = UnitIni(m_UnitNumber).GasMixMode
        ' Clearing every box first guarantees that at most one stays checked after the Select
        ' Case.
        chkAir.Checked = False
        chkO2.Checked = False
        chkN2.Checked = False
        chkCO2.Checked = False
        Select Case iGasMixMode
            Case 1 ' air sparging.
                chkAir.Checked = True
            Case 3 ' O2
                chkO2.Checked = True
            Case 4 ' N2
                chkN2.Checked = True
            Case 5 ' CO2
                chkCO2.Checked = True
        End Select
    End Sub
#End Region
End Class
