#Region "Imports"

Imports B310CTRL
Imports SequenceController
Imports B310CTRL.clsB310Loop.LpType
Imports DordaFen.clsChannel.Parities
Imports B310CTRL.clsB310Loop.OutPutZones
Imports System.Management
Imports SequenceController.clsSequencer


#End Region

Partial Public Class frmService
    Inherits System.Windows.Forms.Form

#Region " Module Data "
    ''' <summary>
    ''' Units other than the BF510 (whose valve buttons FillBF510GasMix tags with sequencer output
    ''' numbers) drive the gas valves as SPWM channels of this module, the module 3 that
    ''' ReleaseSpargeGasOverrides releases.
    ''' </summary>
    Private Const A614Output As Integer = 3
#End Region

#Region " Module Code "

    ''' <summary>
    ''' Drops the SPWM overrides on the three pump channels addressed by the Off buttons' Tags. For
    ''' example, a Tag of 770 gives module 3 (770 \ 256) and channel 2 (770 Mod 256). A missing
    ''' module skips only that pump, while a missing controller skips all three.
    ''' </summary>
    Private Sub ReleaseFSPumps()

        Dim objModule As B310CTRL.clsB310HdwModule
        Dim intModule As Integer
        Dim intChannel As Integer

        If objController(mUnit) Is Nothing Then Exit Sub

        intModule = btnP1Off.Tag \ 256
        intChannel = btnP1Off.Tag Mod 256
        objModule = objController(mUnit).HdwModules(intModule)
        If Not objModule Is Nothing Then objModule.ReleaseSPWM(intChannel)

        intModule = btnP2Off.Tag \ 256
        intChannel = btnP2Off.Tag Mod 256
        objModule = objController(mUnit).HdwModules(intModule)
        If Not objModule Is Nothing Then objModule.ReleaseSPWM(intChannel)

        intModule = btnP3Off.Tag \ 256
        intChannel = btnP3Off.Tag Mod 256
        objModule = objController(mUnit).HdwModules(intModule)
        If Not objModule Is Nothing Then objModule.ReleaseSPWM(intChannel)

    End Sub

    ''' <summary>
    ''' Clears the maintenance override on sequencer outputs 1 to 32, then sets the P-5A output from
    ''' the control mode of the first temperature loop on unit 0. It warns the technician first when
    ''' the sequencer is in maintenance mode.
    ''' </summary>
    Private Sub ReleaseSter()
        Dim objSeq As clsSequencer
        Dim I As Integer
        Dim B310LoopContMode As B310CTRL.clsB310Loop.ContMode
        Dim objValve As clsOutputCtrl

        If objController(mUnit) Is Nothing Then Exit Sub

        objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
        If objSeq Is Nothing Then Exit Sub

        ' Takes the control mode from the first of loops 0 to 31 on unit 0 whose type is
        ' LT_TEMP. If none matches, the variable keeps its default value.
        For I = 0 To 31
            If goLoops(0, I).LoopType = clsB310Loop.LpType.LT_TEMP Then
                B310LoopContMode = goLoops(0, I).ControlMode

                Exit For
            End If
        Next I

        'There is only one of these (currently)
        If objSeq.IsMaintMode And Not mMsgFlag Then
            ' The flag is set before the modal box opens, so any call made while the box is open,
            ' or later in the same activation, skips the warning.
            mMsgFlag = True
            MsgBox("All Service Mode Overrides will be canceled.", 0, "Leaving Service Screen")
        End If

        'Found the sterilizer loop
        'Reset maint mode for all valves other then sterilizer valve
        For I = 1 To 32
            ' Outputs are numbered from 1 here; every output present gets MaintMode 0 and absent
            ' ones are skipped.
            objValve = objSeq.Output(I)
            If Not objValve Is Nothing Then
                objValve.MaintMode = 0
            End If
        Next I

        ' P-5A is looked up by name on gobjSeq(0), not through objSeq. It is written after the
        ' reset loop, so this is the last value set on it: MaintMode 1 when the captured loop mode
        ' is CM_ON (the loop is on), otherwise 0.
        objValve = gobjSeq(0).GetOutDevByName("P-5A")
        If Not objValve Is Nothing Then
            If B310LoopContMode <> CM_ON Then
                'Changing control of sterilization loop from service screen
                objValve.MaintMode = 0
            Else
                objValve.MaintMode = 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the numeric entry dialog for a gas flow setpoint. The clicked label's Tag is the loop
    ''' index for unit mUnit, and that loop supplies the low and high limits and the units text
    ''' shown after the SP caption. The label's current text is offered as the existing value. The
    ''' call blocks until the dialog closes, and this method writes nothing back itself.
    ''' </summary>
    Private Sub ChangeTMFCSetpoint(ByVal source As System.Windows.Forms.Control)

        If objController(mUnit) Is Nothing Then Exit Sub

        Dim f8FSHighLimit As Single
        Dim f8FSLowLimit As Single
        Dim intF8FSIndex As Integer
        'Change the TMFC setpoint
        intF8FSIndex = source.Tag

        f8FSLowLimit = goLoops(mUnit, intF8FSIndex).SPLowLimit
        f8FSHighLimit = goLoops(mUnit, intF8FSIndex).SPHighLimit

        Dim frmInNum1 As New frmInNumber

        ' ShowDialog throws on a form that is already visible, so the dialog is kept hidden before
        ' it is shown modally.
        frmInNum1.Visible = False
        frmInNum1.SetMasterCtl(source)
        frmInNum1.SetUnitLoop(mUnit, intF8FSIndex)
        frmInNum1.IsPump(False)

        Dim lstrText As String
        lstrText = RM.Rs("SP") & " " & goLoops(mUnit, intF8FSIndex).Units

        frmInNum1.SetExistingValue(lstrText, source.Text)
        frmInNum1.SetChangeItem(0)
        frmInNum1.SetLimits(f8FSLowLimit, f8FSHighLimit)
        frmInNum1.ShowDialog()
        frmInNum1.Dispose()

    End Sub

    ''' <summary>
    ''' All four setpoint labels share one path; the label itself, through its Tag and Text, carries
    ''' everything the dialog needs.
    ''' </summary>
    Private Sub lblG1SP_Click( _
    ByVal sender As Object, _
    ByVal e As EventArgs) _
    Handles lblG1SP.Click

        ChangeTMFCSetpoint(sender)

    End Sub

    Private Sub lblG2SP_Click( _
    ByVal sender As Object, _
    ByVal e As EventArgs) _
    Handles lblG2SP.Click

        ChangeTMFCSetpoint(sender)

    End Sub

    Private Sub lblG3SP_Click( _
    ByVal sender As Object, _
    ByVal e As EventArgs) _
    Handles lblG3SP.Click

        ChangeTMFCSetpoint(sender)

    End Sub

    Private Sub lblG4SP_Click( _
    ByVal sender As Object, _
    ByVal e As EventArgs) _
    Handles lblG4SP.Click

        ChangeTMFCSetpoint(sender)

    End Sub
    ''' <summary>
    ''' Handles every sparge and overlay gas button. A flat blue button is idle. Clicking an idle
    ''' Off button turns it red, returns its group's four gas buttons to idle and overrides all four
    ''' channels with a third argument of 0. Clicking an idle gas button turns it green, idles its
    ''' group's Off button and overrides its own channel with 2000. Clicking a selected button
    ''' returns it to idle. Gas buttons in one group do not deselect each other. source is
    ''' late-bound, so FlatStyle and Tag are resolved at run time.
    ''' </summary>
    Private Sub ProcessGasMixClick(ByVal source As Object)
        Dim objmodule As clsB310HdwModule
        ' Every click, including a deselection, first switches module 0 to the sparge valve output
        ' configuration. Both release routines set it back to NoConfig.
        If objController(mUnit) Is Nothing Then Exit Sub
        objmodule = objController(mUnit).HdwModules(0)
        If Not objmodule Is Nothing Then
            objmodule.DigitalOutputCfg = clsB310HdwModule.DOUT_CFG.SpargValvCfg
        End If

        If source.FlatStyle = FlatStyle.Flat Then
            ' Sparge Off: the four SG gas buttons are reset to idle. On units that are not
            ' BF510 (UTY51A), SPWM channels 0 to 3 are all overridden with a third argument of 0.
            If source.Tag = &H7C Then
                source.FlatStyle = FlatStyle.Standard
                source.BackColor = Color.Red
                btnSGO2.FlatStyle = FlatStyle.Flat
                btnSGO2.BackColor = Color.MediumBlue
                btnSGN2.FlatStyle = FlatStyle.Flat
                btnSGN2.BackColor = Color.MediumBlue
                btnSGCO2.FlatStyle = FlatStyle.Flat
                btnSGCO2.BackColor = Color.MediumBlue
                btnSGAir.FlatStyle = FlatStyle.Flat
                btnSGAir.BackColor = Color.MediumBlue
                ' On BF510 (UTY51A) units the valves are reached through the sequencer by each gas
                ' button's Tag and forced with MaintModeCd.Open instead of an SPWM override.
                If UnitIni(mUnit).UnitType <> CUnitTypes.UTY51A Then 'NOT 1 channel unit
                    objmodule = objController(mUnit).HdwModules(A614Output)    'Fixed in TankBoard channel map
                    If objmodule Is Nothing Then Exit Sub
                    ' Channels 0 to 3 form the sparge group, the same four channels
                    ' ReleaseSpargeGasOverrides releases.
                    objmodule.OverrideSPWM(0, 2000, 0)
                    objmodule.OverrideSPWM(1, 2000, 0)
                    objmodule.OverrideSPWM(2, 2000, 0)
                    objmodule.OverrideSPWM(3, 2000, 0)
                Else
                    Dim objSeq As clsSequencer
                    'set override (albeit temporary)

                    objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
                    Dim objValve As clsOutputCtrl
                    If Not objSeq Is Nothing Then
                        objValve = objSeq.Output(btnSGAir.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                        objValve = objSeq.Output(btnSGO2.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                        objValve = objSeq.Output(btnSGN2.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                        objValve = objSeq.Output(btnSGCO2.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                    End If
                End If


            ElseIf source.Tag = &H80 Then
                ' Overlay Off mirrors the sparge case, using the OG buttons and SPWM channels 4 to
                ' 7.
                source.FlatStyle = FlatStyle.Standard
                source.BackColor = Color.Red
                btnOGO2.FlatStyle = FlatStyle.Flat
                btnOGO2.BackColor = Color.MediumBlue
                btnOGN2.FlatStyle = FlatStyle.Flat
                btnOGN2.BackColor = Color.MediumBlue
                btnOGCO2.FlatStyle = FlatStyle.Flat
                btnOGCO2.BackColor = Color.MediumBlue
                btnOGAir.FlatStyle = FlatStyle.Flat
                btnOGAir.BackColor = Color.MediumBlue

                If UnitIni(mUnit).UnitType <> CUnitTypes.UTY51A Then 'NOT 1 channel unit
                    objmodule = objController(mUnit).HdwModules(A614Output)    'Fixed in TankBoard channel map
                    If objmodule Is Nothing Then Exit Sub
                    objmodule.OverrideSPWM(4, 2000, 0)
                    objmodule.OverrideSPWM(5, 2000, 0)
                    objmodule.OverrideSPWM(6, 2000, 0)
                    objmodule.OverrideSPWM(7, 2000, 0)
                Else
                    Dim objSeq As clsSequencer
                    Dim objValve As clsOutputCtrl
                    'set override (albeit temporary)

                    objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
                    If Not objSeq Is Nothing Then
                        objValve = objSeq.Output(btnOGAir.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                        objValve = objSeq.Output(btnOGO2.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                        objValve = objSeq.Output(btnOGN2.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                        objValve = objSeq.Output(btnOGCO2.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                    End If
                End If
            Else
                ' A TabIndex below 200 marks a sparge button, and 200 or more an overlay one; only
                ' the Off button of the clicked button's own group returns to idle.
                If source.TabIndex < 200 Then
                    btnSGOff.FlatStyle = FlatStyle.Flat
                    btnSGOff.BackColor = Color.MediumBlue
                Else
                    btnOGOff.FlatStyle = FlatStyle.Flat
                    btnOGOff.BackColor = Color.MediumBlue
                End If
                source.FlatStyle = FlatStyle.Standard
                source.BackColor = Color.LimeGreen

                If UnitIni(mUnit).UnitType <> CUnitTypes.UTY51A Then 'NOT 1 channel unit
                    objmodule = objController(mUnit).HdwModules(A614Output)    'Fixed in TankBoard channel map
                    If objmodule Is Nothing Then Exit Sub
                    ' The gas button's Tag less 24 gives its SPWM channel. For example, a Tag of
                    ' 26 drives channel 2, with 2000 as both the second and third arguments.
                    objmodule.OverrideSPWM(CInt(source.Tag - 24), 2000, 2000)
                Else
                    Dim objSeq As clsSequencer
                    Dim objValve As clsOutputCtrl
                    'set override (albeit temporary)

                    objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
                    If Not objSeq Is Nothing Then
                        objValve = objSeq.Output(source.Tag)
                        If Not objValve Is Nothing Then
                            ' On BF510 (UTY51A) units a selected gas valve is forced with
                            ' MaintModeCd.Close, the opposite of the Open that the Off button
                            ' applies.
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Close
                        End If
                    End If
                End If


            End If

        Else
            ' Deselecting an Off button only restores its idle look; deselecting a gas button also
            ' reverses its own override.
            source.FlatStyle = FlatStyle.Flat
            source.BackColor = Color.MediumBlue
            If Not (source.tag = &H7C) And Not (source.tag = &H80) Then
                If UnitIni(mUnit).UnitType <> CUnitTypes.UTY51A Then 'NOT 1 channel unit
                    objmodule = objController(mUnit).HdwModules(A614Output)    'Fixed in TankBoard channel map
                    If objmodule Is Nothing Then Exit Sub
                    ' Uses the same channel arithmetic as selection, but with a third argument of
                    ' 0, the value the Off button uses too.
                    objmodule.OverrideSPWM(CInt(source.Tag - 24), 2000, 0)
                Else
                    Dim objSeq As clsSequencer
                    Dim objValve As clsOutputCtrl
                    'set override (albeit temporary)

                    objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
                    If Not objSeq Is Nothing Then
                        objValve = objSeq.Output(source.Tag)
                        If Not objValve Is Nothing Then
                            objValve.MaintMode = clsOutputCtrl.MaintModeCd.Open
                        End If
                    End If
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Undoes the sparge overrides. On units that are not BF510 (UTY51A) it releases SPWM channels 0
    ''' to 3 on module 3; otherwise it returns the four SG valves to MaintModeCd.Normal. Module 0 is
    ''' then set back to NoConfig. A missing module 3 exits before that reset, and button appearance
    ''' is left as it is.
    ''' </summary>
    Private Sub ReleaseSpargeGasOverrides()


        Dim objmodule As clsB310HdwModule
        If objController(mUnit) Is Nothing Then Exit Sub

        If UnitIni(mUnit).UnitType <> CUnitTypes.UTY51A Then 'NOT 1 channel unit
            objmodule = objController(mUnit).HdwModules(3)
            If objmodule Is Nothing Then Exit Sub
            objmodule.ReleaseSPWM(0)
            objmodule.ReleaseSPWM(1)
            objmodule.ReleaseSPWM(2)
            objmodule.ReleaseSPWM(3)
        Else
            Dim objSeq As clsSequencer

            objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
            Dim objValve As clsOutputCtrl
            If Not objSeq Is Nothing Then
                objValve = objSeq.Output(btnSGAir.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
                objValve = objSeq.Output(btnSGO2.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
                objValve = objSeq.Output(btnSGN2.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
                objValve = objSeq.Output(btnSGCO2.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
            End If
        End If
        ' Module 0 is shared by both gas groups, so releasing either group clears the sparge valve
        ' configuration that ProcessGasMixClick sets.
        objmodule = objController(mUnit).HdwModules(0)
        If objmodule Is Nothing Then Exit Sub
        objmodule.DigitalOutputCfg = clsB310HdwModule.DOUT_CFG.NoConfig
    End Sub

    ''' <summary>
    ''' Overlay counterpart of ReleaseSpargeGasOverrides, working on SPWM channels 4 to 7 or the
    ''' four OG valves, with the same module 0 reset and the same early exit.
    ''' </summary>
    Private Sub ReleaseOverlayGasOverrides()
        Dim objmodule As clsB310HdwModule
        If objController(mUnit) Is Nothing Then Exit Sub
        If UnitIni(mUnit).UnitType <> CUnitTypes.UTY51A Then 'NOT 1 channel unit
            objmodule = objController(mUnit).HdwModules(3)
            If objmodule Is Nothing Then Exit Sub
            objmodule.ReleaseSPWM(4)
            objmodule.ReleaseSPWM(5)
            objmodule.ReleaseSPWM(6)
            objmodule.ReleaseSPWM(7)
        Else
            Dim objSeq As clsSequencer

            objSeq = CType(objController(mUnit).SeqCtrlr, clsSequencer)
            Dim objValve As clsOutputCtrl
            If Not objSeq Is Nothing Then
                objValve = objSeq.Output(btnOGAir.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
                objValve = objSeq.Output(btnOGO2.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
                objValve = objSeq.Output(btnOGN2.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
                objValve = objSeq.Output(btnOGCO2.Tag)
                If Not objValve Is Nothing Then
                    objValve.MaintMode = clsOutputCtrl.MaintModeCd.Normal
                End If
            End If
        End If
        objmodule = objController(mUnit).HdwModules(0)
        If objmodule Is Nothing Then Exit Sub
        objmodule.DigitalOutputCfg = clsB310HdwModule.DOUT_CFG.NoConfig
    End Sub
    ''' <summary>
    ''' Each gas button passes itself on; the shared routine tells the buttons apart by Tag and
    ''' TabIndex alone.
    ''' </summary>
    Private Sub btnSGAir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGAir.Click
        ProcessGasMixClick(sender)
    End Sub


    Private Sub btnSGOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGOff.Click
        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnSGO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGO2.Click

        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnSGN2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGN2.Click
        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnSGCO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSGCO2.Click

        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnOGOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOGOff.Click
        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnOGO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOGO2.Click

        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnOGN2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOGN2.Click

        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnOGCO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOGCO2.Click
        ProcessGasMixClick(sender)
    End Sub

    Private Sub btnOGAir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOGAir.Click

        ProcessGasMixClick(sender)
    End Sub

    Private Sub lblTMFC1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnGS1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGS1.Click

        ProcessTMFCClick(sender)
    End Sub

    ''' <summary>
    ''' Toggles a loop between control modes 11 and 0. The Tag holds the loop index, plus 100 while
    ''' the loop is on. The off branch subtracts before its call and the on branch adds after its
    ''' call, so ChangeControlMode gets the base index. For example, Tag 3 selects mode 11 for loop
    ''' 3 and becomes 103; the next click restores 3 and selects mode 0. The scheme needs base Tags
    ''' from 1 to 100.
    ''' </summary>
    Private Sub ProcessTMFCClick(ByVal source As Object)
        If source.Tag > 100 Then       'off has been clicked
            source.Tag -= 100
            source.BackColor = Color.Red
            ChangeControlMode(mUnit, CType((source.Tag), Integer), 0)
        Else                              'ON has been pressed
            ChangeControlMode(mUnit, CType((source.Tag), Integer), 11)
            source.Tag = source.Tag + 100
            source.BackColor = Color.LimeGreen
        End If
    End Sub
    ''' <summary>
    ''' Uses the same Tag toggle scheme for the VSP buttons, except that the on mode is 2 rather
    ''' than 11.
    ''' </summary>
    Private Sub ProcessVSPumpClick(ByVal source As Object)
        If source.Tag > 100 Then       'off has been clicked
            source.Tag -= 100
            source.BackColor = Color.Red
            ChangeControlMode(mUnit, CType((source.Tag), Integer), 0)
        Else                              'ON has been pressed
            ChangeControlMode(mUnit, CType((source.Tag), Integer), 2)
            source.Tag = source.Tag + 100
            source.BackColor = Color.LimeGreen
        End If
    End Sub
    Private Sub btnGS2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGS2.Click

        ProcessTMFCClick(sender)
    End Sub

    Private Sub btnGS3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGS3.Click

        ProcessTMFCClick(sender)
    End Sub

    Private Sub btnGS4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGS4.Click

        ProcessTMFCClick(sender)
    End Sub

    Private Sub btnVSP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVSP1.Click
        ProcessVSPumpClick(sender)
    End Sub

    Private Sub btnVSP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVSP2.Click
        ProcessVSPumpClick(sender)
    End Sub

    Private Sub btnBuzzOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuzzOff.Click
        ProcessButtonClick(sender)
    End Sub

    Private Sub btnBuzzOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuzzOn.Click
        ProcessButtonClick(sender)
    End Sub

    ''' <summary>
    ''' Raises the offset by 8, capped at 24, and only while lblSO8 is visible. From 16 a click
    ''' gives 24, and from 24 it stays at 24. FillSterOutputs is then called.
    ''' </summary>
    Private Sub cmdSterUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSterUp.Click

        If Not lblSO8.Visible Then Exit Sub
        mSterOffset += 8       'increment offset value
        If mSterOffset > 24 Then
            mSterOffset = 24
        End If
        FillSterOutputs()
    End Sub

    ''' <summary>
    ''' Lowers the offset by 8 with a floor of 0. Unlike the Up button it has no visibility check,
    ''' and FillSterOutputs runs even when the offset was already 0.
    ''' </summary>
    Private Sub cmdSterDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSterDn.Click
        mSterOffset -= 8       'decrement offset value
        If mSterOffset < 0 Then
            mSterOffset = 0
        End If
        FillSterOutputs()
    End Sub

    ''' <summary>
    ''' Acts only on the change to hidden; becoming visible does nothing here.
    ''' </summary>
    Private Sub frmService_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
            ReleaseAllOverrides()
        End If

    End Sub

    Private Sub frmService_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Re-arms the one-time warning in ReleaseSter each time the form is activated.
        mMsgFlag = False    'Initialize to false
    End Sub

    Private Sub Label30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label30.Click

    End Sub

#End Region
End Class
