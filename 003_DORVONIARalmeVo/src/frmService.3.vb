#Region "Imports" 
Imports DORVONIA.RalmeVo.Module1
Imports System.Timers
Imports DordaFen.clsQUAVOVEXEvent
Imports SequenceController
Imports SequenceController.clsSequencer
Imports DORVONIA.RalmeVo.clsNeptuneConfig
#End Region

Partial Public Class frmService
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unit selects the row of UnitIni, goLoops and objController that every fill method and button
    ''' click reads through mUnit. Set it before the form is shown, because the Load handler builds
    ''' the whole screen from mUnit.
    ''' </summary>
    Public Property Unit() As Integer
        Get
            Return mUnit
        End Get
        Set(ByVal Value As Integer)
            mUnit = Value
        End Set
    End Property

#Region "Form Initialization"

    ''' <summary>
    ''' The screen is positioned first and then built. ConfigureServiceScreen enables Timer1 only as
    ''' its last step, so the timer never runs while the button tags are still unfilled.
    ''' </summary>
    Private Sub frmService_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PositionScreen(Me)
        ConfigureServiceScreen()
    End Sub

#End Region

#Region "Initialization"
    ''' <summary>
    ''' Builds the screen for the current unit. Buzzer and feed pump tags are always filled, then
    ''' each group is shown or hidden from the unit's NumTMFCs, UnitType and OvlyMix settings.
    ''' Vessel pumps come last, and Timer1 is enabled at the very end.
    ''' </summary>
    Private Sub ConfigureServiceScreen()
        Dim numTMFCs As Integer

        FillBuzzerOutputs()

        FillFSPumps()

        ' Configure the Gas Mix Screen
        numTMFCs = UnitIni(mUnit).NumTMFCs

        ' Example: with 0 TMFCs only the gas mix group shows. With 1, both the gas mix and TMFC
        ' groups show. With 2 or more, the gas mix group is hidden and only the TMFC group shows.
        If numTMFCs > 1 Then
            grpGasMix.Visible = False
            grpTMFC.Visible = True
            FillTMFCs()
        Else
            grpGasMix.Visible = True

            If numTMFCs = 0 Then
                grpTMFC.Visible = False
            Else
                grpTMFC.Visible = True
                FillTMFCs()
            End If
        End If

        ' Configure the Output Screen
        If UnitIni(mUnit).UnitType = 1 Then
            ' Unit types 1 and 2 both show the output group and fill the steriland rows. Type 2
            ' also shows the up/down buttons and fills the BF510 gas mix. Any other type hides the
            ' output group, and its rows are never filled.
            grpOutput.Visible = True
            FillSterOutputs()
        ElseIf UnitIni(mUnit).UnitType = 2 Then
            grpOutput.Visible = True
            cmdSterUp.Visible = True
            cmdSterDn.Visible = True
            FillSterOutputs()

            FillBF510GasMix()
        Else
            grpOutput.Visible = False
        End If

        ' Configure the Overlay Gas Mix Screen
        If UnitIni(mUnit).OvlyMix > 0 Then
            ' The overlay mix group is shown only when OvlyMix is positive, so a zero or negative
            ' value hides it.
            grpOvlMix.Visible = True
        Else
            grpOvlMix.Visible = False
        End If

        FillVSPumps()

        ' Started last so that every tag and label is in place before the timer's first tick.
        Timer1.Enabled = True

    End Sub

#Region "Fill Info Functions"

#Region "Fill Broth Pumps"

    ''' <summary>
    ''' Scans the unit's 32 loop slots in index order and gives the first three loops of LoopType 2
    ''' to pump rows 1 to 3. Each row's label and both buttons get the tag OutputModuleA * 256 +
    ''' OutputADevice. ProcessButtonClick splits that tag back with \ 256 and Mod 256. Example:
    ''' module 3, device 5 gives 773, which decodes to x = 3, y = 5, a hardware module output. If
    ''' fewer than three pump loops exist, the remaining rows keep their designer values.
    ''' </summary>
    Private Sub FillFSPumps()
        Dim x As Integer
        Dim p As Integer

        p = 0

        For x = 0 To 31
            If goLoops(mUnit, x).LoopType = 2 Then

                ' p counts the pump loops found so far. It picks the row, so rows fill in the
                ' loops' slot order with no gaps.
                p = p + 1
                Select Case p
                    Case 1
                        lblFSP1.Text = goLoops(mUnit, x).LpName
                        lblFSP1.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        btnP1Off.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        btnP1On.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        lblFSP1Out.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                    Case 2
                        lblFSP2.Text = goLoops(mUnit, x).LpName
                        lblFSP2.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        btnP2Off.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        btnP2On.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        lblFSP2Out.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                    Case 3
                        lblFSP3.Text = goLoops(mUnit, x).LpName
                        lblFSP3.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        btnP3Off.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        btnP3On.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                        lblFSP3Out.Tag = goLoops(mUnit, x).OutputModuleA * 256 + _
                            goLoops(mUnit, x).OutputADevice
                End Select

                ' Once the third pump is placed, the scan stops and any further pump loops are
                ' never shown.
                If p = 3 Then
                    Exit For
                End If
            End If
        Next x

    End Sub

#End Region

#Region "Fill Buzzer Info"

    ''' <summary>
    ''' 20480 is 80 * 256 + 0, so ProcessButtonClick decodes it to x = 80, y = 0. An x in the 80 to
    ''' 99 range makes the click drive the AlmOverride value instead of a hardware module.
    ''' </summary>
    Private Sub FillBuzzerOutputs()
        'Adjust the output number
        btnBuzzOff.Tag = 20480
        btnBuzzOn.Tag = 20480
    End Sub

#End Region

    ''' <summary>
    ''' Walks sequencer output positions b + mSterOffset for b = 1 to 32 and packs usable outputs
    ''' into display rows 1 to 8. Each label holds OutMod * 256 + OutDev. Each button holds 25600 +
    ''' b + mSterOffset, which is 100 * 256 + the output index. Example: b = 3 with an offset of 0
    ''' gives 25603. That decodes to x = 100, y = 3, so a click sets seq.Output(3).MaintMode. The
    ''' tag therefore decodes to the same index only while b + mSterOffset stays below 256.
    ''' </summary>
    Private Sub FillSterOutputs()
        '********************************************************
        ' FillSterOutputs
        ' 
        ' Purpose:
        '       This function will fill in the steriland outputs
        ' section on the unit.
        '
        '********************************************************
        Dim x As Integer
        Dim t As Integer
        Dim b As Integer

        ' These early exits leave every row as it was, so the hide pass at the end of this method
        ' never runs.
        If Not (UnitIni(mUnit).UnitType = 1) And Not (UnitIni(mUnit).UnitType = 2) Then Exit Sub
        If objController(mUnit) Is Nothing Then
            Exit Sub
        End If

        Dim seq As clsSequencer = objController(mUnit).SeqCtrlr
        If seq Is Nothing Then
            Exit Sub
        End If

        ' t is the next free display row and b is the next output position to try. They move apart
        ' whenever an output is skipped.
        t = 1 'Use to keep track of actual unit
        b = 1

        ' The loop ends when eight rows are filled or all 32 positions are scanned, whichever
        ' comes first.
        Do While t < 9 And b < 33 ' Maximum of 8 sterliand controls on display
            ' and 32 buttons on the board

            Dim o As clsOutputCtrl = seq.Output((b + mSterOffset))

            ' A missing output advances only b, so the next usable output takes the same display
            ' row and rows stay contiguous.
            If o Is Nothing Then
                b += 1
                Continue Do
            End If

            ' Outputs whose OutMod is 3 are never listed, and they do not use up a display row.
            If o.OutMod = 3 Then
                b += 1
                Continue Do
            End If

            Select Case t
                Case 1
                    lblSO1.Text = o.Name
                    lblSO1.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS1Off.Tag = b + mSterOffset + 25600
                    btnS1On.Tag = b + mSterOffset + 25600
                    lblSO1Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO1, True)

                    ' The colours mirror the values ProcessButtonClick writes. 0 is normal control
                    ' and shows both buttons flat blue. 1 is forced off and shows a raised red Off
                    ' button. 2 is forced on and shows a raised green On button. Any other
                    ' MaintMode leaves the buttons' current look unchanged.
                    Select Case o.MaintMode
                        Case 0
                            btnS1Off.BackColor = Color.MediumBlue
                            btnS1Off.FlatStyle = FlatStyle.Flat
                            btnS1On.BackColor = Color.MediumBlue
                            btnS1On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS1Off.BackColor = Color.Red
                            btnS1Off.FlatStyle = FlatStyle.Standard
                            btnS1On.BackColor = Color.MediumBlue
                            btnS1On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS1Off.BackColor = Color.MediumBlue
                            btnS1Off.FlatStyle = FlatStyle.Flat
                            btnS1On.BackColor = Color.LimeGreen
                            btnS1On.FlatStyle = FlatStyle.Standard
                    End Select

                Case 2
                    lblSO2.Text = o.Name
                    lblSO2.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS2Off.Tag = b + mSterOffset + 25600
                    btnS2On.Tag = b + mSterOffset + 25600
                    lblSO2Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO2, True)

                    Select Case o.MaintMode
                        Case 0
                            btnS2Off.BackColor = Color.MediumBlue
                            btnS2Off.FlatStyle = FlatStyle.Flat
                            btnS2On.BackColor = Color.MediumBlue
                            btnS2On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS2Off.BackColor = Color.Red
                            btnS2Off.FlatStyle = FlatStyle.Standard
                            btnS2On.BackColor = Color.MediumBlue
                            btnS2On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS2Off.BackColor = Color.MediumBlue
                            btnS2Off.FlatStyle = FlatStyle.Flat
                            btnS2On.BackColor = Color.LimeGreen
                            btnS2On.FlatStyle = FlatStyle.Standard
                    End Select

                Case 3
                    lblSO3.Text = o.Name
                    lblSO3.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS3Off.Tag = b + mSterOffset + 25600
                    btnS3On.Tag = b + mSterOffset + 25600
                    lblSO3Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO3, True)

                    Select Case o.MaintMode
                        Case 0
                            btnS3Off.BackColor = Color.MediumBlue
                            btnS3Off.FlatStyle = FlatStyle.Flat
                            btnS3On.BackColor = Color.MediumBlue
                            btnS3On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS3Off.BackColor = Color.Red
                            btnS3Off.FlatStyle = FlatStyle.Standard
                            btnS3On.BackColor = Color.MediumBlue
                            btnS3On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS3Off.BackColor = Color.MediumBlue
                            btnS3Off.FlatStyle = FlatStyle.Flat
                            btnS3On.BackColor = Color.LimeGreen
                            btnS3On.FlatStyle = FlatStyle.Standard
                    End Select

                Case 4
                    lblSO4.Text = o.Name
                    lblSO4.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS4Off.Tag = b + mSterOffset + 25600
                    btnS4On.Tag = b + mSterOffset + 25600
                    lblSO4Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO4, True)

                    Select Case o.MaintMode
                        Case 0
                            btnS4Off.BackColor = Color.MediumBlue
                            btnS4Off.FlatStyle = FlatStyle.Flat
                            btnS4On.BackColor = Color.MediumBlue
                            btnS4On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS4Off.BackColor = Color.Red
                            btnS4Off.FlatStyle = FlatStyle.Standard
                            btnS4On.BackColor = Color.MediumBlue
                            btnS4On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS4Off.BackColor = Color.MediumBlue
                            btnS4Off.FlatStyle = FlatStyle.Flat
                            btnS4On.BackColor = Color.LimeGreen
                            btnS4On.FlatStyle = FlatStyle.Standard
                    End Select

                Case 5
                    lblSO5.Text = o.Name
                    lblSO5.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS5Off.Tag = b + mSterOffset + 25600
                    btnS5On.Tag = b + mSterOffset + 25600
                    lblSO5Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO5, True)

                    Select Case o.MaintMode
                        Case 0
                            btnS5Off.BackColor = Color.MediumBlue
                            btnS5Off.FlatStyle = FlatStyle.Flat
                            btnS5On.BackColor = Color.MediumBlue
                            btnS5On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS5Off.BackColor = Color.Red
                            btnS5Off.FlatStyle = FlatStyle.Standard
                            btnS5On.BackColor = Color.MediumBlue
                            btnS5On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS5Off.BackColor = Color.MediumBlue
                            btnS5Off.FlatStyle = FlatStyle.Flat
                            btnS5On.BackColor = Color.LimeGreen
                            btnS5On.FlatStyle = FlatStyle.Standard
                    End Select

                Case 6
                    lblSO6.Text = o.Name
                    lblSO6.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS6Off.Tag = b + mSterOffset + 25600
                    btnS6On.Tag = b + mSterOffset + 25600
                    lblSO6Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)

                    Select Case o.MaintMode
                        Case 0
                            btnS6Off.BackColor = Color.MediumBlue
                            btnS6Off.FlatStyle = FlatStyle.Flat
                            btnS6On.BackColor = Color.MediumBlue
                            btnS6On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS6Off.BackColor = Color.Red
                            btnS6Off.FlatStyle = FlatStyle.Standard
                            btnS6On.BackColor = Color.MediumBlue
                            btnS6On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS6Off.BackColor = Color.MediumBlue
                            btnS6Off.FlatStyle = FlatStyle.Flat
                            btnS6On.BackColor = Color.LimeGreen
                            btnS6On.FlatStyle = FlatStyle.Standard
                    End Select

                    ShowRow(lblSO6, True)
                Case 7
                    lblSO7.Text = o.Name
                    lblSO7.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS7Off.Tag = b + mSterOffset + 25600
                    btnS7On.Tag = b + mSterOffset + 25600
                    lblSO7Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO7, True)

                    Select Case o.MaintMode
                        Case 0
                            btnS7Off.BackColor = Color.MediumBlue
                            btnS7Off.FlatStyle = FlatStyle.Flat
                            btnS7On.BackColor = Color.MediumBlue
                            btnS7On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS7Off.BackColor = Color.Red
                            btnS7Off.FlatStyle = FlatStyle.Standard
                            btnS7On.BackColor = Color.MediumBlue
                            btnS7On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS7Off.BackColor = Color.MediumBlue
                            btnS7Off.FlatStyle = FlatStyle.Flat
                            btnS7On.BackColor = Color.LimeGreen
                            btnS7On.FlatStyle = FlatStyle.Standard
                    End Select

                Case 8
                    lblSO8.Text = o.Name
                    lblSO8.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    btnS8Off.Tag = b + mSterOffset + 25600
                    btnS8On.Tag = b + mSterOffset + 25600
                    lblSO8Out.Tag = CInt(o.OutMod) * 256 + CInt(o.OutDev)
                    ShowRow(lblSO8, True)

                    Select Case o.MaintMode
                        Case 0
                            btnS8Off.BackColor = Color.MediumBlue
                            btnS8Off.FlatStyle = FlatStyle.Flat
                            btnS8On.BackColor = Color.MediumBlue
                            btnS8On.FlatStyle = FlatStyle.Flat
                        Case 1
                            btnS8Off.BackColor = Color.Red
                            btnS8Off.FlatStyle = FlatStyle.Standard
                            btnS8On.BackColor = Color.MediumBlue
                            btnS8On.FlatStyle = FlatStyle.Flat
                        Case 2
                            btnS8Off.BackColor = Color.MediumBlue
                            btnS8Off.FlatStyle = FlatStyle.Flat
                            btnS8On.BackColor = Color.LimeGreen
                            btnS8On.FlatStyle = FlatStyle.Standard
                    End Select

            End Select

            ' Both counters advance only after a row has been filled, so t - 1 is always the
            ' number of rows in use.
            b += 1
            t += 1

        Loop

        ' Hides the rows left unused, with b reused as the row number. Example: five outputs found
        ' leaves t = 6, so rows 6, 7 and 8 are hidden. When all eight rows are filled, t reaches 9
        ' and nothing is hidden.
        If t < 9 Then  ' If a complete set of sterilands was not found
            For b = t To 8
                Select Case b
                    Case 1
                        ShowRow(lblSO1, False)
                    Case 2
                        ShowRow(lblSO2, False)
                    Case 3
                        ShowRow(lblSO3, False)
                    Case 4
                        ShowRow(lblSO4, False)
                    Case 5
                        ShowRow(lblSO5, False)
                    Case 6
                        ShowRow(lblSO6, False)
                    Case 7
                        ShowRow(lblSO7, False)
                    Case 8
                        ShowRow(lblSO8, False)
                End Select
            Next b
        End If

    End Sub

#End Region

#Region "Process Button Click"

    ''' <summary>
    ''' Toggles one button of an On/Off pair and sends the matching command. The tag decodes into x
    ''' = Tag \ 256 and y = Tag Mod 256. An x below 80 is hardware module x, device y. An x from 80
    ''' to 99 is the global AlmOverride. An x of 100 or more is sequencer output y. The source is
    ''' typed Object, so Tag, FlatStyle, Text and BackColor are bound late at run time.
    ''' </summary>
    Private Sub ProcessButtonClick(ByVal source As Object)
        Dim o As B310CTRL.clsB310HdwModule
        Dim Dev As B310CTRL.clsB310Device
        Dim seq As clsSequencer

        ' Without a controller nothing happens at all, and even the button's look is unchanged.
        If objController(mUnit) Is Nothing Then
            Exit Sub
        End If

        ' Example: the tag 25603 gives x = 100 and y = 3, and the tag 20480 gives x = 80 and y =
        ' 0.
        Dim x As Integer = source.Tag \ 256
        Dim y As Integer = source.Tag Mod 256

        ' A flat button is not in force, so clicking it forces that state. A raised button is the
        ' active one, so clicking it hands the output back to normal control.
        Select Case source.FlatStyle
            Case FlatStyle.Flat
                ' The look changes before the command is sent. If a module, sequencer or output is
                ' missing, the early exits below leave this button raised and skip resetting its
                ' partner.
                source.FlatStyle = FlatStyle.Standard

                Dim page_index As Integer = source.tag

                Dim nxt_ctl As Object
                ' Only the exact text "On" selects the on path, and any other text is handled as
                ' Off.
                If source.Text = "On" Then
                    source.BackColor = Color.LimeGreen
                    ' For an On button, the previous control in tab order is taken as its partner.
                    ' For an Off button, the next one is used. Each pair's Off button must
                    ' therefore come directly before its On button in tab order.
                    nxt_ctl = GetNextControl(source, False)
                    'Command the on/off. the controller translates the on/off to on/on-off
                    If x < 80 Then
                        o = objController(mUnit).HdwModules(x)
                        If o Is Nothing Then
                            Exit Sub
                        End If
                        ' On and Off both pass 2000 as the second argument to OverrideSPWM. They
                        ' differ only in the third: 2000 for On and 0 for Off.
                        o.OverrideSPWM(y, 2000, 2000)
                    ElseIf x < 100 Then
                        ' AlmOverride is 1 for forced on, -1 for forced off and 0 for released.
                        AlmOverride = 1
                    Else
                        seq = objController(mUnit).SeqCtrlr
                        If seq Is Nothing Then Exit Sub

                        Dim out As clsOutputCtrl = seq.Output(y)
                        If out Is Nothing Then Exit Sub

                        ' MaintMode 2 is forced on. FillSterOutputs draws this as a raised green
                        ' On button.
                        out.MaintMode = 2
                    End If
                Else
                    source.BackColor = Color.Red
                    nxt_ctl = GetNextControl(source, True)
                    If x < 80 Then
                        o = objController(mUnit).HdwModules(x)
                        If o Is Nothing Then
                            Exit Sub
                        End If
                        o.OverrideSPWM(y, 2000, 0)

                    ElseIf x < 100 Then
                        AlmOverride = -1
                    Else
                        seq = objController(mUnit).SeqCtrlr
                        If seq Is Nothing Then Exit Sub

                        Dim out As clsOutputCtrl = seq.Output(y)
                        If out Is Nothing Then Exit Sub

                        ' MaintMode 1 is forced off. FillSterOutputs draws this as a raised red
                        ' Off button.
                        out.MaintMode = 1
                    End If
                End If

                ' The partner goes back to flat blue, so at most one button of a pair ever looks
                ' forced.
                nxt_ctl.FlatStyle = FlatStyle.Flat
                nxt_ctl.BackColor = Color.MediumBlue

            Case Else

                ' The release path restores only the clicked button. Its partner is already flat,
                ' because forcing this button reset it.
                source.FlatStyle = FlatStyle.Flat
                source.BackColor = Color.MediumBlue

                If x < 80 Then        ' If < 80 then board output
                    o = objController(mUnit).HdwModules(x)
                    If o Is Nothing Then
                        Exit Sub
                    End If
                    ' ReleaseSPWM hands device y back to normal control, undoing either
                    ' OverrideSPWM call.
                    o.ReleaseSPWM(y)
                ElseIf x < 100 Then        'If between 80 and 99, reset override
                    AlmOverride = 0
                Else
                    seq = objController(mUnit).SeqCtrlr
                    If seq Is Nothing Then Exit Sub

                    Dim out As clsOutputCtrl = seq.Output(y)
                    If out Is Nothing Then Exit Sub

                    ' MaintMode 0 returns the sequencer output to normal control and matches the
                    ' all-blue look in FillSterOutputs.
                    out.MaintMode = 0
                End If

        End Select

        ' Focus moves off the clicked button after every click that reaches this point. Clicks
        ' that took an early exit do not get here.
        lblFSP1Out.Select()

    End Sub

#End Region

#End Region

End Class
