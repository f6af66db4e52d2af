' Lays out and fills a gauge form's gains panel and gas-mix selector for the loop at
' (m_UnitNumber, m_LoopNumber), using the goLoops loop objects and the UnitIni unit settings.
' ShowGains positions the controls and decides which are visible from the loop type, input/output
' type and control mode. It may call FillMixLps or SetSVGasMixMode to set the gas checkboxes.
' FillGains writes the loop's current gain, deadband, linearity and gas-mix timing values into the
' controls that ShowGains placed. The gains panel takes the mix panel's position, so loop type
' decides which of the two panels is visible.
#Const cTESTMODE = False

Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Management

Imports B310CTRL
Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unit and loop indices shared by every method here; they select the entry in goLoops and
    ''' UnitIni, so both must be set before ShowGains or FillGains runs.
    ''' </summary>
    Private m_UnitNumber As Integer
    Private m_LoopNumber As Integer

    ''' <summary>
    ''' Held as Object and cast to Color when the factory button is styled; a value that is not a
    ''' Color makes CType throw inside ShowGains' Try block.
    ''' </summary>
    Private clrCmdBack, clrCmdFore As System.Object
    Public sHdwUdlFont As Font

    ''' <summary>
    ''' Gains-panel controls that ShowGains sizes and positions at run time; FillGains fills the
    ''' text boxes and linearity combo.
    ''' </summary>
    Friend WithEvents opnlGains As System.Windows.Forms.Panel
    Friend WithEvents lblGains As System.Windows.Forms.Label
    Friend WithEvents cmdFactory As System.Windows.Forms.Button
    Friend WithEvents txtDeadband As System.Windows.Forms.TextBox
    Friend WithEvents lblDeadBand As System.Windows.Forms.Label
    Friend WithEvents txtNormal As System.Windows.Forms.TextBox
    Friend WithEvents lblNormal As System.Windows.Forms.Label
    Friend WithEvents txtIntegral As System.Windows.Forms.TextBox
    Friend WithEvents lblIntegral As System.Windows.Forms.Label
    Friend WithEvents txtProportional As System.Windows.Forms.TextBox
    Friend WithEvents lblProportional As System.Windows.Forms.Label
    ''' <summary>
    ''' Mix-selection panel whose Left, Top and Width are copied onto opnlGains, so the two panels
    ''' occupy the same place.
    ''' </summary>
    Friend WithEvents pnlMixSelect As System.Windows.Forms.Panel
    Friend WithEvents chkCO2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkO2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkN2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAir As System.Windows.Forms.CheckBox
    Friend WithEvents lblMixSel As System.Windows.Forms.Label
    Friend WithEvents lblCycle As System.Windows.Forms.Label
    Friend WithEvents txtCyTime As System.Windows.Forms.TextBox
    Friend WithEvents lblCyTime As System.Windows.Forms.Label
    Friend WithEvents txtOffTime As System.Windows.Forms.TextBox
    Friend WithEvents lblOffTime As System.Windows.Forms.Label
    Friend WithEvents lblCascLin As System.Windows.Forms.Label
    Friend WithEvents cmbCascLin As System.Windows.Forms.ComboBox

#Region " Gains "
    ''' <summary>
    ''' Positions the gains controls and chooses which ones are shown; any exception is reported in
    ''' a critical message box and, when a logger exists, written to the console log.
    ''' </summary>
    Private Sub ShowGains()
        Try
            Dim dTop As Integer
            Dim dShift As Integer = 2
            dTop = 0

            Dim lpType As Integer
            Dim dProLoop As Integer

            ' lpType is read from goLoops even without hardware, unlike dProLoop below, which
            ' falls back to 255.
            lpType = CInt(goLoops(m_UnitNumber, m_LoopNumber).LoopType)


            opnlGains.Left = pnlMixSelect.Left
            opnlGains.Top = pnlMixSelect.Top
            opnlGains.Width = pnlMixSelect.Width
            opnlGains.Height = 150
            opnlGains.BorderStyle = BorderStyle.FixedSingle


            ' Header takes the left half of the panel less a margin; the factory button starts at
            ' its right edge.
            lblGains.Width = CInt(opnlGains.Width / 2 - 10)
            lblGains.Height = 35
            lblGains.Left = 10
            lblGains.Top = dShift

            lblGains.TextAlign = ContentAlignment.MiddleCenter
            lblGains.Font = sHdwUdlFont
            lblGains.ForeColor = Color.Black
            lblGains.Text = RM.Rs("GNS")

            cmdFactory.Top = lblGains.Top
            cmdFactory.Height = 40
            cmdFactory.Width = 128

            cmdFactory.Left = lblGains.Left + lblGains.Width
            cmdFactory.TextAlign = ContentAlignment.MiddleCenter
            cmdFactory.Font = s16Font
            cmdFactory.ForeColor = CType(clrCmdFore, Color)
            cmdFactory.BackColor = CType(clrCmdBack, Color)


            If lpType = 12 Or _
                lpType = 10 Or _
                (goLoops(m_UnitNumber, m_LoopNumber).InputType = B310CTRL.clsB310Loop.InType.Set_Point _
                And goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA <> B310CTRL.clsB310Loop.OutType.Secondary_Loop) _
                Then
                lblProportional.Visible = False
                txtProportional.Visible = False
                lblIntegral.Visible = False
                txtIntegral.Visible = False
                lblNormal.Visible = False
                txtNormal.Visible = False
                cmdFactory.Text = RM.Rs("USET")
            ElseIf (lpType = 11 And goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA <> B310CTRL.clsB310Loop.OutType.Secondary_Loop) _
                Or lpType = 7 Then
                ' Loop type 11 not driving a secondary loop, or loop type 7, shows all three gain
                ' fields with the USET text.
                lblProportional.Visible = True
                txtProportional.Visible = True
                lblIntegral.Visible = True
                txtIntegral.Visible = True
                lblNormal.Visible = True
                txtNormal.Visible = True
                cmdFactory.Text = RM.Rs("USET")
            ElseIf (lpType = 11 And goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA = B310CTRL.clsB310Loop.OutType.Secondary_Loop) Then

                'NO gains - if a secondary pressure loop providing SV to a control mode loop
                cmdFactory.Visible = False
                ' Hides the entire gains panel, including its factory button.
                lblNormal.Visible = False
                txtNormal.Visible = False
                lblProportional.Visible = False
                txtProportional.Visible = False
                lblIntegral.Visible = False
                txtIntegral.Visible = False
                opnlGains.Visible = False

            Else
                cmdFactory.Text = RM.Rs("FSET")
                lblNormal.Visible = False
                txtNormal.Visible = False
                lblProportional.Visible = True
                txtProportional.Visible = True
                lblIntegral.Visible = True
                txtIntegral.Visible = True
            End If

            ' Deadband is shown only for loop types 3 and 15; it shares its position with the
            ' cascade-linearity controls.
            If lpType = 3 Or lpType = 15 Then
                lblDeadBand.Visible = True
                txtDeadband.Visible = True
            Else
                lblDeadBand.Visible = False
                txtDeadband.Visible = False
            End If


            lblProportional.Width = CInt(opnlGains.Width / 2 - 20)
            lblProportional.Height = 20
            lblProportional.Left = lblGains.Left
            ' The left column stacks down from the header with a 2-pixel gap: 2+35+2 puts this
            ' label at 39, its box at 61, the integral label at 93 and its box at 115, ending at
            ' 145 inside the 150-high panel.
            lblProportional.Top = lblGains.Top + lblGains.Height + dShift

            lblProportional.TextAlign = ContentAlignment.MiddleCenter
            lblProportional.Font = s16Font
            lblProportional.Text = RM.Rs("PRO")
            lblProportional.ForeColor = Color.Blue

            txtProportional.Left = lblGains.Left
            txtProportional.Top = lblProportional.Top + lblProportional.Height + dShift
            txtProportional.Height = 30
            txtProportional.Width = lblProportional.Width
            txtProportional.Font = s16Font
            txtProportional.TextAlign = HorizontalAlignment.Center
            txtProportional.Tag = "PGain"

            lblIntegral.Width = lblProportional.Width
            lblIntegral.Height = 20
            lblIntegral.Left = lblGains.Left
            lblIntegral.Top = txtProportional.Top + txtProportional.Height + dShift

            lblIntegral.TextAlign = ContentAlignment.MiddleCenter
            lblIntegral.Font = s16Font
            lblIntegral.ForeColor = Color.Blue

            lblIntegral.Text = RM.Rs("INT")

            txtIntegral.Left = lblGains.Left
            txtIntegral.Top = lblIntegral.Top + lblIntegral.Height + dShift
            txtIntegral.Height = 30
            txtIntegral.Width = lblProportional.Width
            txtIntegral.Font = s16Font
            txtIntegral.TextAlign = HorizontalAlignment.Center
            txtIntegral.Tag = "IGain"

            lblNormal.Width = CInt(opnlGains.Width / 2 - 20)
            lblNormal.Height = 20
            lblNormal.Left = cmdFactory.Left
            lblNormal.Top = lblProportional.Top
            lblNormal.TextAlign = ContentAlignment.MiddleCenter
            lblNormal.Font = s16Font
            lblNormal.ForeColor = Color.Blue
            lblNormal.Text = RM.Rs("NRM")

            txtNormal.Left = lblNormal.Left
            txtNormal.Top = lblNormal.Top + lblNormal.Height + dShift
            txtNormal.Height = 30
            txtNormal.Width = lblNormal.Width
            txtNormal.Font = s16Font
            txtNormal.TextAlign = HorizontalAlignment.Center
            txtNormal.Tag = "Norm"

            lblDeadBand.Width = lblNormal.Width
            lblDeadBand.Height = 20
            lblDeadBand.Left = lblNormal.Left
            lblDeadBand.Top = txtNormal.Top + txtNormal.Height + dShift
            lblDeadBand.TextAlign = ContentAlignment.MiddleCenter
            lblDeadBand.Font = s16Font
            lblDeadBand.ForeColor = Color.Blue
            lblDeadBand.Text = RM.Rs("DB")

            ' Same Left/Top as lblDeadBand, and cmbCascLin matches txtDeadband, so only their
            ' visibility settings decide which pair appears; FillGains sets the linearity pair.
            lblCascLin.Width = lblNormal.Width
            lblCascLin.Height = 20
            lblCascLin.Left = lblNormal.Left
            lblCascLin.Top = txtNormal.Top + txtNormal.Height + dShift
            lblCascLin.TextAlign = ContentAlignment.MiddleCenter
            lblCascLin.Font = s16Font
            lblCascLin.ForeColor = Color.Blue
            lblCascLin.Text = "Casc. Lin."

            txtDeadband.Left = lblNormal.Left
            txtDeadband.Top = lblDeadBand.Top + lblDeadBand.Height + dShift
            txtDeadband.Height = 30
            txtDeadband.Width = lblNormal.Width
            txtDeadband.Font = s16Font
            txtDeadband.TextAlign = HorizontalAlignment.Center
            txtDeadband.Tag = "Dead"

            cmbCascLin.Left = lblNormal.Left
            cmbCascLin.Top = lblDeadBand.Top + lblDeadBand.Height + dShift
            cmbCascLin.Height = 30
            cmbCascLin.Width = lblNormal.Width
            cmbCascLin.Font = s16Font
            cmbCascLin.Tag = "LInearity"

            ' 255 matches none of the cases below, so without hardware the mix panel is hidden and
            ' the gains panel shown.
            dProLoop = 255
            If bHasHdw Then dProLoop = CInt(goLoops(m_UnitNumber, m_LoopNumber).LoopType)

            If dProLoop = 6 Then
                ' Type-6 loops show the gas checkboxes only for a mix loop in control mode 15;
                ' otherwise the method returns with opnlGains left as the branch above set it.
                If IsMixLoop() And goLoops(m_UnitNumber, m_LoopNumber).ControlMode = 15 Then

                    pnlMixSelect.Visible = True

                    chkAir.Text = RM.Rs("AIR")
                    chkO2.Text = RM.Rs("O2")
                    chkN2.Text = RM.Rs("N2")
                    chkCO2.Text = RM.Rs("CO2")

                    lblMixSel.Text = RM.Rs("MXM")

                    'change for 4.15.65
                    chkCO2.Enabled = False
                    ' All four start disabled; FillMixLps enables only the gases it finds assigned
                    ' to loops.
                    chkN2.Enabled = False
                    chkO2.Enabled = False
                    chkAir.Enabled = False

                    ' Also hides opnlGains, because it runs only when IsMixLoop is true.
                    FillMixLps()

                Else
                    pnlMixSelect.Visible = False
                    Exit Sub
                End If
            ElseIf dProLoop = 9 Then
                ' Loop type 9 hides both panels.
                pnlMixSelect.Visible = False
                opnlGains.Visible = False
            ElseIf dProLoop = 5 Then
                ' Type-5 loops in Fermentation mode hide the mix panel; in other modes the
                ' checkboxes are relabeled as cycle-mode choices and the cycle and off-time fields
                ' are shown.
                If UnitIni(m_UnitNumber).ControlMode = "Fermentation" Then
                    pnlMixSelect.Visible = False
                Else
                    pnlMixSelect.Visible = True
                    lblMixSel.Text = RM.Rs("MXM")
                    lblMixSel.Visible = True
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

                    ' Checks the one box that matches the unit's saved mix mode.
                    SetSVGasMixMode()
                End If
                ' Type-5 loops never show gains, whichever mode applies.
                opnlGains.Visible = False
            ElseIf dProLoop = 11 And goLoops(m_UnitNumber, m_LoopNumber).OutputTypeA = B310CTRL.clsB310Loop.OutType.Secondary_Loop Then

                'NO gains - if a secondary pressure loop providing SV to a control mode loop
                opnlGains.Visible = False
                pnlMixSelect.Visible = False
            Else
                pnlMixSelect.Visible = False
                opnlGains.Visible = True
            End If


            Exit Sub

        Catch ex As Exception
            ' Shows the message and stack trace to the user before any logging, so the dialog
            ' appears even when EvLogger is Nothing.
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Gauge-ShowGains")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Debug, clsQUAVOVEXEventLogger.LogTargets.Console, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Copies the loop's gains, deadband and cascade linearity into the controls, then fills the
    ''' gas boxes and timing fields from the unit settings.
    ''' </summary>
    Private Sub FillGains()

        Dim fCValue As Single
        Dim dProGain, dIntGain, dNormGain, dDeadBand As Double

        ' Without hardware the fields show 0.00 and the linearity defaults to 1.0, which selects
        ' the middle combo entry.
        dProGain = 0.0
        dIntGain = 0.0
        dNormGain = 0.0
        dDeadBand = 0.0
        fCValue = 1.0
        Dim luType As Integer = -1

        If bHasHdw Then
            dProGain = goLoops(m_UnitNumber, m_LoopNumber).PGain
            dIntGain = goLoops(m_UnitNumber, m_LoopNumber).IGain
            dNormGain = goLoops(m_UnitNumber, m_LoopNumber).NormConst
            dDeadBand = goLoops(m_UnitNumber, m_LoopNumber).DeadBand
            luType = goLoops(m_UnitNumber, m_LoopNumber).LoopType
            fCValue = goLoops(m_UnitNumber, m_LoopNumber).CascadeLinearity
        End If

        ' With "###0.00", a gain of 12.5 shows as "12.50" and zero as "0.00".
        txtProportional.Text = Format(dProGain, "###0.00")
        txtIntegral.Text = Format(dIntGain, "###0.00")
        txtNormal.Text = Format(dNormGain, "###0.00")

        ' This LoopType check reads goLoops whether or not hardware is present.
        If goLoops(m_UnitNumber, m_LoopNumber).LoopType = B310CTRL.clsB310Loop.LpType.Pressure_Cascade Then

            ' The linearity combo appears only for a non-linear cascade loop while MaintModeTimer
            ' is positive; otherwise its visibility is left unchanged. On this branch the deadband
            ' text is not filled.
            If Not goLoops(m_UnitNumber, m_LoopNumber).CascLinear And MaintModeTimer > 0 Then
                lblCascLin.Visible = True
                cmbCascLin.Visible = True
                ' The value is compared exactly with 1.0. For example, 0.8 selects index 0, 1.0
                ' selects index 1 and 1.2 selects index 2.
                Select Case fCValue
                    Case 1.0
                        cmbCascLin.SelectedIndex = 1
                    Case Is < 1.0
                        cmbCascLin.SelectedIndex = 0
                    Case Else
                        cmbCascLin.SelectedIndex = 2
                End Select
            End If
        Else
            lblCascLin.Visible = False
            cmbCascLin.Visible = False

            txtDeadband.Text = Format(dDeadBand, "###0.00")
        End If

        FillMixLps()
        ' The cycle field shows the on-time, computed as cycle time minus off time; a 60 cycle
        ' with 15 off displays "45".
        txtCyTime.Text = CStr(UnitIni(m_UnitNumber).GasMixCycleTime - UnitIni(m_UnitNumber).GasMixOffTime)
        txtOffTime.Text = CStr(UnitIni(m_UnitNumber).GasMixOffTime)

    End Sub


    ''' <summary>
    ''' Sets each gas checkbox from the mix loops assigned to that gas, leaving the boxes for
    ''' unassigned gases as they were.
    ''' </summary>
    Private Sub FillMixLps()

        Dim bGas, iIdx, iMode As Integer

        ' Returns at once for a loop that is not a mix loop, leaving opnlGains visible.
        If Not IsMixLoop() Then Exit Sub

        opnlGains.Visible = False

        ' Scans loop indices 0 to 31 of this unit; a negative gas code means the loop has no gas.
        For iIdx = 0 To 31
            bGas = GetMixLoopGas(m_UnitNumber, iIdx)
            If bGas >= 0 Then
                iMode = CInt(goLoops(m_UnitNumber, iIdx).ControlMode)
                ' Gas codes 0 to 3 map to CO2, N2, O2 and Air. A box is checked when that loop is
                ' in control mode 15; if several loops share a gas, the last index scanned wins.
                Select Case bGas

                    Case 0
                        chkCO2.Enabled = True
                        If iMode = 15 Then
                            chkCO2.Checked = True
                        Else
                            chkCO2.Checked = False
                        End If

                    Case 1
                        chkN2.Enabled = True
                        If iMode = 15 Then
                            chkN2.Checked = True
                        Else
                            chkN2.Checked = False
                        End If

                    Case 2
                        chkO2.Enabled = True
                        If iMode = 15 Then
                            chkO2.Checked = True
                        Else
                            chkO2.Checked = False
                        End If

                    Case 3
                        chkAir.Enabled = True
                        If iMode = 15 Then
                            chkAir.Checked = True
                        Else
                            chkAir.Checked = False
                        End If

                End Select

            End If    '***make sure a gas is chosen
        Next iIdx
    End Sub


    ''' <summary>
    ''' When cTESTMODE is True the body is compiled out and the checkboxes are left as they were.
    ''' </summary>
    Private Sub SetSVGasMixMode()
#If Not cTESTMODE Then
        Dim bMixMode As Integer

        bMixMode = UnitIni(m_UnitNumber).GasMixMode

        ' Clears all four boxes first, so a mode value other than 1, 3, 4 or 5 (for example 2)
        ' leaves every box unchecked.
        chkAir.Checked = False
        chkO2.Checked = False
        chkN2.Checked = False
        chkCO2.Checked = False

        ' Mode numbers follow the relabeled captions: 1 is chkAir (CCMD1), 3 is chkO2 (CCMD3), 4
        ' is chkN2 (CCMD4) and 5 is chkCO2 (CCMD5).
        Select Case bMixMode
            Case 1
                chkAir.Checked = True
            Case 3
                chkO2.Checked = True
            Case 4
                chkN2.Checked = True
            Case 5
                chkCO2.Checked = True
        End Select

#End If

    End Sub


#End Region

End Class
