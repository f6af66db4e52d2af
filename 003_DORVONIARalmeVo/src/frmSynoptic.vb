Option Strict Off
Option Explicit On
''' <summary>
''' Vessel overview form. SetupGauges binds each gauge and valve to a controller loop or output by
''' matching its Tag against names, and UpdateForm reads those bindings to refresh values, colours
''' and visibility. Activated binds first and then starts two timers: Timer1 calls UpdateForm every
''' 1000 ms and Timer2 steps the agitator animation every 500 ms. The Paint handlers draw the pipes
''' and the indicators, and they depend on the visibility and Tag values that UpdateForm leaves
''' behind.
''' </summary>
Partial Public Class frmSynoptic

    Public Sub New()
        ' The designer fields must exist before they go into the collections, so
        ' InitializeComponent has to run first; otherwise each Add would store Nothing.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        colGauges = New Collection
        colValves = New Collection

        ' Each gauge's designer Tag, such as "Air" or "Temp", is the name prefix that SetupGauges
        ' looks for in the loop names.
        colGauges.Add(SynDisplay1)      'Air
        colGauges.Add(SynDisplay2)      'O2
        colGauges.Add(SynDisplay3)      'N2
        colGauges.Add(SynDisplay4)      'CO2
        colGauges.Add(SynDisplay5)      'Gas Flow
        colGauges.Add(SynDisplay6)      'Temp Main Vessel
        colGauges.Add(SynDisplay7)      'Agitator
        colGauges.Add(SynDisplay8)      'Ph-1 Sensor
        colGauges.Add(SynDisplay9)      'pH-2 Sensor
        colGauges.Add(SynDisplay10)     'REDOX
        colGauges.Add(SynDisplay11)     'DO-1 Sensor
        colGauges.Add(SynDisplay12)     'DO-2 Sensor
        colGauges.Add(SynDisplay13)     'Pump 1
        colGauges.Add(SynDisplay14)     'Pump 2
        colGauges.Add(SynDisplay15)     'Pump 3
        colGauges.Add(SynDisplay16)     'Exhaust Temp

        ' Each valve's Tag is matched against sequencer output names in the same way; a valve with
        ' no Tag can never match.
        colValves.Add(SynValve1) 'Water In
        colValves.Add(SynValve2) 'Water Out
        colValves.Add(SynValve3) 'CO2
        colValves.Add(SynValve4) 'O2
        colValves.Add(SynValve5) 'Air
        colValves.Add(SynValve6) 'Vent

    End Sub

    Private Sub frmSynoptic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PositionScreen(Me)
        picSynoptic.Visible = True

    End Sub

    ''' <summary>
    ''' Binds every gauge to a loop of the current Unit and every valve to a hardware module and
    ''' device. It also shows or hides the parts of the diagram that belong to one unit type. It
    ''' must run again whenever Unit changes, because the bindings are stored on the controls
    ''' themselves.
    ''' </summary>
    Private Sub SetupGauges()
        'setup all gauges for correct unit and loop pointer
        Dim goGauge As SynDisplay
        Dim loopname As String
        Dim i As Integer
        Dim testID As String
        Dim B310Seq As SequenceController.clsOutputCtrl
        Dim goValve As SynValve

        Try

            For Each goGauge In colGauges
                Try
                    ' Resetting to -1 first means that a gauge with no matching loop fails the
                    ' range check in UpdateForm and is hidden. Stale bindings from a previous unit
                    ' are cleared the same way.
                    goGauge.Unit = -1
                    goGauge.LpNum = -1

                    'assign the loop name and gauge name to local variable
                    loopname = UCase(goGauge.Tag)

                    'search for first loop with same name
                    For i = 0 To 31
                        testID = UCase(goLoops(Unit, i).LpName)

                        ' InStr returning 1 means the loop name starts with the tag. For example,
                        ' tag "Temp" becomes "TEMP" and matches a loop named "Temp Vessel" ("TEMP
                        ' VESSEL"). The first of loops 0 to 31 that matches wins.
                        If (InStr(testID, loopname) = 1) Then
                            'if found, assign unit and loop number 
                            goGauge.Unit = Unit
                            goGauge.LpNum = i
                            Exit For
                        End If

                    Next
                Catch expErr As Exception

                End Try

            Next

            For Each goValve In colValves

                Try

                    ' Valves are reset the same way. UpdateForm hides any valve whose module or
                    ' device number stays out of range.
                    goValve.ModNum = -1
                    goValve.DevNum = -1

                    'assign the loop name and gauge name to local variable
                    loopname = UCase(goValve.Tag)

                    ' Valves are bound only when sequencer 0 exists and unit 0 is of type 1. In
                    ' every other case all valves keep -1 and stay hidden.
                    If Not gobjSeq(0) Is Nothing Then
                        If UnitIni(0).UnitType = 1 Then

                            ' Outputs 1 to 8 are searched. An output whose name starts with the
                            ' valve's Tag supplies the module and device numbers that UpdateForm
                            ' later polls for its on/off state.
                            For i = 1 To 8

                                B310Seq = gobjSeq(0).Output(i)
                                If Not B310Seq Is Nothing Then

                                    'if found, assign unit and loop number 
                                    testID = UCase(B310Seq.Name)
                                    If (InStr(testID, loopname) = 1) Then
                                        'assign the module and device numbers 
                                        goValve.ModNum = B310Seq.OutMod
                                        goValve.DevNum = B310Seq.OutDev
                                        Exit For
                                    End If


                                End If

                            Next

                        End If
                    End If

                Catch expErr As Exception

                End Try

            Next


            ' Unit type 1 hides level switch 3, the three-way valve, the circulation pump and its
            ' label. Any other type shows them.
            If UnitIni(0).UnitType = 1 Then
                lblLv3.Visible = False
                lblB310Htr.Visible = False
                pic3Way.Visible = False
                picCircPump.Visible = False
                lblCPump.Visible = False
            Else
                pic3Way.Visible = True
                lblB310Htr.Visible = True
                lblLv3.Visible = True
                picCircPump.Visible = True
                lblCPump.Visible = True
            End If

        Catch expErr As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Unit must be assigned before SetupGauges runs, because the loop search reads it. Refresh
    ''' then repaints, and the Paint handler draws pipes according to the gauge visibility that
    ''' results.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        Unit = NewUnit

        SetupGauges()
        Me.Refresh()
    End Sub

#Region "Update constantly shown information"

    ''' <summary>
    ''' Runs on every Timer1 tick and once on activation. It pushes loop values into the bound
    ''' gauges, polls valve outputs, colours the heaters and level switches, and repaints the form
    ''' only when a gauge appeared or disappeared.
    ''' </summary>
    Public Sub UpdateForm()
        'update gauges, readings, lables and indicators

        Dim goGauge As SynDisplay
        Dim LoopNum As Integer
        Dim unitNum As Integer
        Dim testID As String
        Dim refreshFlag As Boolean = False
        Dim goValve As SynValve
        Dim i As Integer
        Dim swSeq As SequenceController.clsSequencer
        Dim hwMod As B310CTRL.clsB310HdwModule

        Dim theVal As Single
        Dim heaterLoop As Integer = -1
        Dim phaseStr As String

        Try
            For Each goGauge In colGauges

                Try
                    'get current unit and gauge unit and number 
                    LoopNum = goGauge.LpNum
                    unitNum = goGauge.Unit

                    ' Valid bindings are units 0 to 3 and loops 0 to 31. An unbound gauge carries
                    ' -1 from SetupGauges and takes the Else branch.
                    If (unitNum >= 0 And unitNum < 4) And (LoopNum >= 0 And LoopNum < 32) Then
                        'unit and loop number exist
                        'so, update gauge and display information
                        goGauge.LpName = goLoops(unitNum, LoopNum).LpName
                        goGauge.SP = FormatDecimal(unitNum, LoopNum, CStr(goLoops(unitNum, LoopNum).SetPoint))
                        goGauge.PV = FormatDecimal(unitNum, LoopNum, CStr(goLoops(unitNum, LoopNum).CurrValue))

                        ' A nonzero supervisory shutdown overrides the loop's own control mode and
                        ' shows mode 0.
                        If goLoops(unitNum, LoopNum).SupvShutDown <> 0 Then
                            goGauge.Mode = 0
                        Else
                            goGauge.Mode = goLoops(unitNum, LoopNum).ControlMode
                        End If
                        goGauge.Style = Style
                        ' The repaint is requested only when visibility actually changes.
                        ' Repainting on every tick is avoided, yet the pipe stubs drawn in Paint
                        ' still follow the gauges.
                        If Not goGauge.Visible Then
                            goGauge.Visible = True
                            refreshFlag = True
                        End If
                        ' Pump gauges also set the Tag of their pump picture, and the Refresh call
                        ' makes the pump's Paint handler recolour it. An output above 0.1 counts
                        ' as running, so 0.05 shows the pump off in red.
                        If goGauge.Tag = "Pump1" Then
                            If goLoops(unitNum, LoopNum).OutPercent > 0.1 Then
                                picP1.Tag = "On"
                            Else
                                picP1.Tag = "Off"
                            End If
                            picP1.Refresh()
                        ElseIf goGauge.Tag = "Pump2" Then
                            If goLoops(unitNum, LoopNum).OutPercent > 0.1 Then
                                picP2.Tag = "On"
                            Else
                                picP2.Tag = "Off"
                            End If
                            picP2.Refresh()
                        ElseIf goGauge.Tag = "Pump3" Then
                            If goLoops(unitNum, LoopNum).OutPercent > 0.1 Then
                                picP3.Tag = "On"
                            Else
                                picP3.Tag = "Off"
                            End If
                            picP3.Refresh()
                        End If
                    Else
                        'if loop and unit numbers are invalid, then indicate that
                        goGauge.LpName = ""
                        goGauge.SP = ""
                        goGauge.PV = ""
                        ' A gauge that has become unbound is hidden once, and that change also
                        ' triggers the repaint at the end.
                        If goGauge.Visible Then
                            goGauge.Visible = False
                            refreshFlag = True
                        End If

                    End If

                Catch expErr As Exception
                    'if error in loop, then continue to update screen
                    'with other gauges

                End Try

            Next

            ' For valves, ModNum selects hardware module 0 to 6 and DevNum selects channel 0 to
            ' 31. Any output percentage above zero shows the valve as open.
            For Each goValve In colValves
                'update valve on/off state
                Try
                    LoopNum = goValve.DevNum
                    unitNum = goValve.ModNum

                    If (unitNum >= 0 And unitNum < 7) And (LoopNum >= 0 And LoopNum < 32) Then
                        goValve.Visible = True
                        goValve.ValveName = goValve.Tag
                        ' With no controller 0 or no module at that index, the valve is shown
                        ' closed rather than hidden.
                        If Not objController(0) Is Nothing Then
                            hwMod = objController(0).HdwModules(unitNum)
                            If Not hwMod Is Nothing Then
                                theVal = hwMod.GetSPWMOutPct(LoopNum)
                                If theVal > 0 Then
                                    goValve.ValveOn = True
                                Else
                                    goValve.ValveOn = False
                                End If
                            Else
                                goValve.ValveOn = False
                            End If
                        Else
                            goValve.ValveOn = False
                        End If

                    Else
                        goValve.Visible = False
                    End If

                Catch expErr As Exception
                    'if error in loop, then continue to update screen
                    'with other gauges

                End Try

            Next

            'find the heater sensor so that we can use it to color the heaters
            heaterLoop = -1
            'search for "temp" sensor
            For i = 0 To 31
                testID = UCase(goLoops(Unit, i).LpName)

                If (InStr(testID, "TEMP") = 1) Then
                    'if found, assign unit and loop number 
                    unitNum = Unit
                    heaterLoop = i
                    Exit For

                End If

            Next

            ' Unit type 1 has two heater bars beside the vessel; other types have a single heater,
            ' a three-way valve and a circulation pump.
            If UnitIni(UnitNumber).UnitType = 1 Then
                'for A14 NAMS and QUAVOVEX 860 system

                lblHtrL.Visible = True
                lblHtrR.Visible = True
                lblB310Htr.Visible = False
                picCircPump.Visible = False
                pic3Way.Visible = False

                'set heater as OF if in Sterilization Sequences
                swSeq = objController(Unit).SeqCtrlr


                ' If the sequencer is missing, phaseStr stays Nothing. It then equals neither
                ' "Growth" nor "SterOn", so the heaters fall through to red.
                If swSeq Is Nothing Then
                    'ignore error
                Else
                    ' Phase 1 is growth and phases 3 to 5 are the sterilisation-on phases. Phases
                    ' 2 and 6 or higher, and 0, count as sterilisation off.
                    If swSeq.CurrentPhase = 1 Then
                        phaseStr = "Growth"
                    ElseIf swSeq.CurrentPhase > 2 And swSeq.CurrentPhase < 6 Then
                        phaseStr = "SterOn"
                    Else
                        phaseStr = "SterOff"
                    End If

                End If

                ' In growth the heater bars follow the TEMP loop's output. Sterilisation-on forces
                ' them green whatever that loop reports, and every other phase shows them red.
                If phaseStr = "Growth" Then

                    If heaterLoop >= 0 Then
                        If goLoops(unitNum, heaterLoop).OutPercent > 0.1 Then
                            lblHtrL.BackColor = Color.LimeGreen
                            lblHtrR.BackColor = Color.LimeGreen
                        Else
                            lblHtrL.BackColor = Color.Red
                            lblHtrR.BackColor = Color.Red
                        End If

                    Else
                        lblHtrL.BackColor = Color.Red
                        lblHtrR.BackColor = Color.Red
                    End If
                ElseIf phaseStr = "SterOn" Then
                    lblHtrL.BackColor = Color.LimeGreen
                    lblHtrR.BackColor = Color.LimeGreen
                Else
                    lblHtrL.BackColor = Color.Red
                    lblHtrR.BackColor = Color.Red
                End If

            Else
                'turn off the heaters
                lblHtrL.Visible = False
                lblHtrR.Visible = False

                lblB310Htr.Visible = True
                pic3Way.Visible = True

                ' The sign of the TEMP loop's output picks the three-way valve image. For example,
                ' 0.5 shows heating in green, -0.5 shows cooling with the heater red, and values
                ' from -0.1 to 0.1 show the heating image with the heater red.
                If heaterLoop >= 0 Then
                    If goLoops(unitNum, heaterLoop).OutPercent > 0.1 Then
                        lblB310Htr.BackColor = Color.LimeGreen
                        pic3Way.Image = picVHeat.Image
                    ElseIf goLoops(unitNum, heaterLoop).OutPercent < -0.1 Then
                        lblB310Htr.BackColor = Color.Red
                        pic3Way.Image = picVCool.Image
                    Else
                        lblB310Htr.BackColor = Color.Red
                        pic3Way.Image = picVHeat.Image
                    End If

                    'For now assume circ pump is fully on if temp control is on
                    picCircPump.BackColor = Color.LimeGreen
                    If Not objController(unitNum) Is Nothing Then
                        If Not objController(unitNum).HdwModules(4) Is Nothing Then
                            If objController(unitNum).HdwModules(4).GetSPWMOutPct(0) > 0.1 Then
                                picCircPump.BackColor = Color.LimeGreen
                            Else
                                picCircPump.BackColor = Color.Red
                            End If
                        End If
                    End If

                Else
                    lblB310Htr.BackColor = Color.Red
                    pic3Way.Image = picVHeat.Image
                End If

            End If

            ' Unit type 0 hides both traps and shows level switch 3 from digital input 2 of module
            ' 2. The Sparge label appears only while the GasFlo gauge is hidden.
            If UnitIni(0).UnitType = 0 Then
                picSpargeTrap.Visible = False
                picExhTrap.Visible = False
                lblLv3.Visible = True

                If objController(Unit).HdwModules(2).DigitalIn(2) > 0 Then
                    lblLv3.BackColor = Color.LimeGreen
                    lblLv3.ForeColor = Color.Black
                Else
                    lblLv3.BackColor = Color.Red
                    lblLv3.ForeColor = Color.White
                End If
                lblSparge.Visible = Not SynDisplay5.Visible
            Else
                lblSparge.Visible = False
            End If


            ' Level switches 1 and 2 read digital inputs 0 and 1 of module 2 of the current unit:
            ' green on black when set, white on red when clear. If the controller or module is
            ' missing, the exception is caught below and the remaining steps are skipped for this
            ' tick, but the repaint still runs.
            If objController(Unit).HdwModules(2).DigitalIn(0) > 0 Then
                lblLv1.BackColor = Color.LimeGreen
                lblLv1.ForeColor = Color.Black
            Else
                lblLv1.BackColor = Color.Red
                lblLv1.ForeColor = Color.White
            End If

            If objController(Unit).HdwModules(2).DigitalIn(1) > 0 Then
                lblLv2.BackColor = Color.LimeGreen
                lblLv2.ForeColor = Color.Black
            Else
                lblLv2.BackColor = Color.Red
                lblLv2.ForeColor = Color.White
            End If

        Catch expErr As Exception

        Finally
            If refreshFlag Then Me.Refresh()
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Re-entry guards. A tick that arrives while the previous handler for the same timer is still
    ''' running returns at once instead of nesting.
    ''' </summary>
    Dim Timer1Flag As Boolean = False
    Dim Timer2Flag As Boolean = False

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If Timer1Flag Then Exit Sub
        Timer1Flag = True

        UpdateForm()

        Timer1Flag = False

    End Sub

    ''' <summary>
    ''' Stopping both timers keeps ticks from reaching a form that is closing.
    ''' </summary>
    Private Sub frmSynoptic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Timer1.Enabled = False
        Timer2.Enabled = False

    End Sub

    Private Sub SynDisplay1_CtrlClick(ByVal sender)

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    ''' <summary>
    ''' Late-bound under Option Strict Off. The handler passes the clicked gauge's LpNum, which is
    ''' -1 when SetupGauges found no loop for it.
    ''' </summary>
    Private Sub SynDisplay10_CtrlClick(ByVal sender) Handles SynDisplay10.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay11_CtrlClick(ByVal sender) Handles SynDisplay11.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay12_CtrlClick(ByVal sender) Handles SynDisplay12.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay13_CtrlClick(ByVal sender) Handles SynDisplay13.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay14_CtrlClick(ByVal sender) Handles SynDisplay14.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay15_CtrlClick(ByVal sender) Handles SynDisplay15.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay16_CtrlClick(ByVal sender) Handles SynDisplay16.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay2_CtrlClick(ByVal sender) Handles SynDisplay2.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay3_CtrlClick(ByVal sender) Handles SynDisplay3.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay4_CtrlClick(ByVal sender) Handles SynDisplay4.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay5_CtrlClick(ByVal sender) Handles SynDisplay5.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay6_CtrlClick(ByVal sender) Handles SynDisplay6.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay7_CtrlClick(ByVal sender) Handles SynDisplay7.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay8_CtrlClick(ByVal sender) Handles SynDisplay8.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    Private Sub SynDisplay9_CtrlClick(ByVal sender) Handles SynDisplay9.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    ''' <summary>
    ''' Draws the pipework under the controls. Several segments depend on gauge or valve visibility
    ''' and on unit type, so it must repaint after UpdateForm changes a gauge's visibility.
    ''' </summary>
    Private Sub frmSynoptic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint


        'Create objects to draw with
        Dim mybrush2 As System.Drawing.Brush
        Dim myGraphics As System.Drawing.Graphics = e.Graphics
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
        Dim myoPen As System.Drawing.Pen
        Dim my3Pen As System.Drawing.Pen
        Dim topY As Single = 0
        Dim botY As Single = 137

        ' The blue gas header runs from the collector at x 130 across to x 308 and down to the
        ' vessel top at y 182.
        myoPen = New Pen(System.Drawing.Color.Blue, 3)
        myGraphics.DrawLine(myoPen, 130, 124, 308, 124)
        myGraphics.DrawLine(myoPen, 308, 123, 308, 182)

        ' Each visible gas gauge (Air, O2, N2, CO2) gets a stub at its row, and the vertical
        ' collector spans from the highest to the lowest visible stub. For example, with only Air
        ' and N2 shown, topY is 47 and botY is 202. With only Air shown, botY stays 137, which
        ' still reaches the header at 124.
        If SynDisplay1.Visible Then
            myGraphics.DrawLine(myoPen, 84, 48, 130, 48)
            topY = 47
        End If
        If SynDisplay2.Visible Then
            myGraphics.DrawLine(myoPen, 84, 124, 130, 124)
            If topY = 0 Then topY = 123
            botY = 126
        End If
        If SynDisplay3.Visible Then
            myGraphics.DrawLine(myoPen, 84, 200, 130, 200)
            If topY = 0 Then topY = 123
            botY = 202
        End If
        If SynDisplay4.Visible Then
            myGraphics.DrawLine(myoPen, 84, 276, 130, 276)
            If topY = 0 Then topY = 123
            botY = 278
        End If
        If topY <> 0 Then myGraphics.DrawLine(myoPen, 130, topY, 130, botY)

        myGraphics.DrawLine(myPen, 386, 62, 386, 84)
        myGraphics.DrawLine(myPen, 672, 248, 684, 248)
        myGraphics.DrawLine(myPen, 672, 320, 684, 320)
        myGraphics.DrawLine(myPen, 672, 392, 684, 392)

        myGraphics.DrawLine(myPen, 240, 66, 280, 66)
        myGraphics.DrawLine(myPen, 280, 66, 333, 119)
        myGraphics.DrawLine(myPen, 333, 119, 333, 182)

        ' Unit type 0 draws a shorter upper line starting at x 288 instead of x 240.
        If UnitIni(Unit).UnitType = 0 Then
            myGraphics.DrawLine(myPen, 288, 19, 297, 19)
        Else
            myGraphics.DrawLine(myPen, 240, 19, 297, 19)
        End If
        myGraphics.DrawLine(myPen, 297, 19, 348, 70)
        myGraphics.DrawLine(myPen, 348, 70, 348, 182)

        myGraphics.DrawLine(myPen, 439, 44, 586, 44)
        myGraphics.DrawLine(myPen, 439, 44, 439, 182)

        myGraphics.DrawLine(myPen, 455, 109, 586, 109)
        myGraphics.DrawLine(myPen, 455, 109, 455, 182)

        ' The exhaust heater block is green when the Exhst loop output is at least 0.1 and red
        ' otherwise or when that gauge is unbound. The MouseDown hit box covers this same
        ' rectangle.
        If SynDisplay16.Visible Then
            'update the indicator for exhaust burner
            If (SynDisplay16.Unit >= 0 And SynDisplay16.Unit < 4) And (SynDisplay16.LpNum >= 0 And SynDisplay16.LpNum < 32) Then

                If goLoops(SynDisplay16.Unit, SynDisplay16.LpNum).OutPercent >= 0.1 Then
                    mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.LimeGreen)
                Else
                    mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                End If

            Else
                mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
            End If

            myGraphics.DrawRectangle(myPen, 463, 160, 16, 20)
            myGraphics.FillRectangle(mybrush2, 464, 161, 15, 19)
            myGraphics.DrawLine(myPen, 482, 170, 546, 170)
            myGraphics.DrawLine(myPen, 546, 170, 546, 180)
            ' Every brush and pen created here is disposed before the handler returns; the
            ' Graphics object belongs to the event and is not disposed.
            mybrush2.Dispose()
        End If

        myoPen.Dispose()
        myoPen = New Pen(Drawing.Color.Purple, 3)
        myGraphics.DrawLine(myoPen, 470, 152, 720, 152)
        myGraphics.DrawLine(myoPen, 471, 151, 471, 182)

        my3Pen = New Pen(Drawing.Color.Red, 3)
        ' The red Air and Vent lines appear only while their valves are visible, which happens
        ' only when SetupGauges bound them to an output.
        If SynValve5.Visible Then
            myGraphics.DrawLine(my3Pen, 231, 204, 291, 167)
            myGraphics.DrawLine(my3Pen, 150, 204, 231, 204)

        End If

        If SynValve6.Visible Then
            myGraphics.DrawLine(my3Pen, 620, 192, 720, 192)
            myGraphics.DrawLine(my3Pen, 580, 167, 620, 192)
        End If
        my3Pen.Dispose()
        my3Pen = New Pen(System.Drawing.Color.Black, 3)

        myGraphics.DrawLine(my3Pen, 100, 305, 278, 305)
        myGraphics.DrawLine(my3Pen, 100, 403, 278, 403)

        ' The vertical water line at x 165 appears only for unit type 0.
        If UnitIni(UnitNumber).UnitType = 0 Then
            myGraphics.DrawLine(my3Pen, 165, 320, 165, 404)
        End If
        my3Pen.Dispose()

        myoPen.Dispose()
        myPen.Dispose()


    End Sub

    ''' <summary>
    ''' This is the handler wired to SynDisplay1's click, and it opens the loop screen for that
    ''' gauge's LpNum.
    ''' </summary>
    Private Sub SynDisplay1_CtrlClick1(ByVal sender) Handles SynDisplay1.CtrlClick

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub

    ''' <summary>
    ''' The agitator picture opens the loop bound to the Agit gauge, SynDisplay7.
    ''' </summary>
    Private Sub picMotor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMotor.Click

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay7.LpNum)

    End Sub

    Private Sub picMotorOn_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay7.LpNum)

    End Sub

    ''' <summary>
    ''' Pump pictures open the loop of their matching pump gauge, SynDisplay13 to SynDisplay15.
    ''' </summary>
    Private Sub picP1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picP1.Click

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay13.LpNum)

    End Sub

    Private Sub picP1On_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay13.LpNum)
    End Sub

    Private Sub picP2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picP2.Click

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay14.LpNum)

    End Sub

    Private Sub picP2On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay14.LpNum)

    End Sub

    Private Sub picP3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picP3.Click

        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay15.LpNum)

    End Sub

    Private Sub picP3On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'load the loop screen with the selected loop 
        MainForm.CallGaugeScreen(Me.SynDisplay15.LpNum)


    End Sub

    ''' <summary>
    ''' All valve clicks open the sterilisation screen, not a loop screen.
    ''' </summary>
    Private Sub SynValve1_CtrlClick(ByVal sender) Handles SynValve1.CtrlClick

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub SynValve4_CtrlClick(ByVal sender) Handles SynValve4.CtrlClick

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub SynValve2_CtrlClick(ByVal sender) Handles SynValve2.CtrlClick

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub SynValve3_CtrlClick(ByVal sender) Handles SynValve3.CtrlClick

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub SynValve5_CtrlClick(ByVal sender) Handles SynValve5.CtrlClick

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub SynValve6_CtrlClick(ByVal sender) Handles SynValve6.CtrlClick

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub SynDisplay7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynDisplay7.Load

    End Sub

    Private Sub picMotor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMotor.Paint

    End Sub

    Private Sub SynValve4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynValve4.Load

    End Sub

    Private Sub picP1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picP1.Paint


        'Create objects to draw with
        Dim mybrush2 As System.Drawing.Brush
        Dim myGraphics As System.Drawing.Graphics = e.Graphics
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)


        ' The Tag is written by UpdateForm. "Off" fills the circle red and any other value fills
        ' it green, drawn over the picture's background image.
        If picP1.Tag = "Off" Then mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.Red) Else mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.LimeGreen)

        myGraphics.FillEllipse(mybrush2, 11, 7, 30, 30)
        myGraphics.DrawEllipse(myPen, 11, 7, 30, 30)
        mybrush2.Dispose()

        myPen.Dispose()

    End Sub

    Private Sub picP2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picP2.Paint
        Dim mybrush2 As System.Drawing.Brush
        Dim myGraphics As System.Drawing.Graphics = e.Graphics
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)

        If picP2.Tag = "Off" Then mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.Red) Else mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.LimeGreen)

        myGraphics.FillEllipse(mybrush2, 11, 7, 30, 30)
        myGraphics.DrawEllipse(myPen, 11, 7, 30, 30)
        mybrush2.Dispose()

        myPen.Dispose()
    End Sub

    Private Sub picP3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picP3.Paint
        Dim mybrush2 As System.Drawing.Brush
        Dim myGraphics As System.Drawing.Graphics = e.Graphics
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)


        If picP3.Tag = "Off" Then mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.Red) Else mybrush2 = New System.Drawing.SolidBrush(System.Drawing.Color.LimeGreen)

        myGraphics.FillEllipse(mybrush2, 11, 7, 30, 30)
        myGraphics.DrawEllipse(myPen, 11, 7, 30, 30)
        mybrush2.Dispose()

        myPen.Dispose()
    End Sub

    Private Sub picMotor_BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMotor.BackgroundImageChanged

    End Sub

    Private Sub lblHtrL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHtrL.Click

        MainForm.CallSterilizeScreen()

    End Sub

    Private Sub lblHtrR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHtrR.Click

        MainForm.CallSterilizeScreen()

    End Sub

    ''' <summary>
    ''' Only unit type 1 reacts to this hit box. It surrounds the exhaust heater rectangle that
    ''' Paint draws at 463,160, so clicking that drawn block opens the sterilisation screen.
    ''' </summary>
    Private Sub frmSynoptic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        If UnitIni(UnitNumber).UnitType = 1 Then
            If e.X > 460 And e.X < 484 And e.Y > 158 And e.Y < 182 Then
                MainForm.CallSterilizeScreen()
            End If
        End If

    End Sub

    Private Sub SynDisplay6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynDisplay6.Load

    End Sub

    ''' <summary>
    ''' The heater label opens the loop screen for the first loop of the current unit whose name
    ''' starts with TEMP, the same search UpdateForm uses to colour it. Nothing opens when no such
    ''' loop exists.
    ''' </summary>
    Private Sub lblB310Htr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblB310Htr.Click
        Dim i As Integer
        Dim loopname As String

        Dim unitNum As Integer
        Dim theLoop As Integer = -1

        'search for "temp" sensor
        For i = 0 To 31
            loopname = UCase(goLoops(Unit, i).LpName)

            If (InStr(loopname, "TEMP") = 1) Then
                'if found, assign unit and loop number 
                unitNum = Unit
                theLoop = i
                Exit For

            End If

        Next

        If (theLoop >= 0 And theLoop < 32) Then
            MainForm.CallGaugeScreen(theLoop)
        End If

    End Sub

    ''' <summary>
    ''' The three-way valve uses the same TEMP loop lookup as the heater label.
    ''' </summary>
    Private Sub pic3Way_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic3Way.Click
        Dim i As Integer
        Dim loopname As String
        Dim unitNum As Integer
        Dim theLoop As Integer = -1

        'search for "temp" sensor
        For i = 0 To 31
            loopname = UCase(goLoops(Unit, i).LpName)

            If (InStr(loopname, "TEMP") = 1) Then
                'if found, assign unit and loop number 
                unitNum = Unit
                theLoop = i
                Exit For

            End If

        Next

        If (theLoop >= 0 And theLoop < 32) Then
            MainForm.CallGaugeScreen(theLoop)
        End If

    End Sub

    Private Sub picTMFCAir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTMFCAir.Click

        ' The Tag is a string compared as a number under Option Strict Off. The designer value
        ' "-1" fails the test, so the click does nothing until the tag holds a loop index from 0
        ' to 31.
        If (picTMFCAir.Tag >= 0) And (picTMFCAir.Tag < 32) Then
            MainForm.CallGaugeScreen(CInt(picTMFCAir.Tag))
        End If

    End Sub

    Private Sub picTMFCCO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTMFCCO2.Click

        If (picTMFCCO2.Tag >= 0) And (picTMFCCO2.Tag < 32) Then
            MainForm.CallGaugeScreen(CInt(picTMFCCO2.Tag))
        End If
    End Sub

    Private Sub picTMFCGasFlo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTMFCGasFlo.Click

        If (picTMFCGasFlo.Tag >= 0) And (picTMFCGasFlo.Tag < 32) Then
            MainForm.CallGaugeScreen(CInt(picTMFCGasFlo.Tag))
        End If
    End Sub

    Private Sub picTMFCN2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTMFCN2.Click

        If (picTMFCN2.Tag >= 0) And (picTMFCN2.Tag < 32) Then
            MainForm.CallGaugeScreen(CInt(picTMFCN2.Tag))
        End If
    End Sub

    Private Sub picTMFCO2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTMFCO2.Click

        If (picTMFCO2.Tag >= 0) And (picTMFCO2.Tag < 32) Then
            MainForm.CallGaugeScreen(CInt(picTMFCO2.Tag))
        End If
    End Sub

    ''' <summary>
    ''' The index of the unit whose loops are displayed. ChangeUnitUpdate sets it, and the loop
    ''' searches, level switches and sterilisation-phase lookup read it.
    ''' </summary>
    Dim Unit As Integer = 0

    ''' <summary>
    ''' Passed to every bound gauge on each update; nothing in this class changes it from 0.
    ''' </summary>
    Dim Style As Integer = 0
    ''' <summary>
    ''' The animation frame counter, cycling 0 to 3.
    ''' </summary>
    Dim Toggle As Integer = 0
    ''' <summary>
    ''' Advances Toggle every 500 ms, so frames 1, 2, 3, 4 (picAn1, picAN2, picAN3, picAN4) repeat
    ''' every 2 seconds while the agitator runs. At an output of 0.1 or less the first frame is held
    ''' still.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim localControl
        Dim i As Integer
        Dim j As Integer
        If Timer2Flag Then Exit Sub
        Timer2Flag = True

        Try

            Toggle = Toggle + 1


            If Toggle >= 4 Then Toggle = 0

            For Each localControl In Me.Controls

                ' The agitator gauge is found by its "Agit" Tag and its Unit and LpNum are read
                ' late-bound. When it is unbound, goLoops(-1, -1) throws, the Catch ends the tick,
                ' and the image stays as it was.
                If localControl.Tag = "Agit" Then
                    j = localControl.Unit
                    i = localControl.LpNum
                    If goLoops(j, i).OutPercent > 0.1 Then
                        picMotor.Tag = "On"
                        If Toggle = 1 Then
                            picSynoptic.Image = picAN2.Image
                        ElseIf Toggle = 2 Then
                            picSynoptic.Image = picAN3.Image
                        ElseIf Toggle = 3 Then
                            picSynoptic.Image = picAN4.Image
                        Else
                            picSynoptic.Image = picAn1.Image
                        End If
                    Else
                        picMotor.Tag = "Off"
                        picSynoptic.Image = picAn1.Image
                    End If
                End If
            Next
        Catch expErr As Exception

        End Try

        Timer2Flag = False

    End Sub

    ''' <summary>
    ''' Stopping the timers while hidden avoids polling the controller for a screen no one can see;
    ''' Activated restarts them.
    ''' </summary>
    Private Sub frmSynoptic_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then
            Timer1.Stop()
            Timer2.Stop()

            Timer1.Enabled = False
            Timer2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The order matters. Bindings are rebuilt for the globally selected unit before UpdateForm
    ''' reads them, and the immediate update fills the screen before Timer1's first tick one second
    ''' later.
    ''' </summary>
    Private Sub frmSynoptic_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ChangeUnitUpdate(UnitNumber)
        UpdateForm()

        Timer1.Enabled = True
        Timer2.Enabled = True

        Timer1.Start()
        Timer2.Start()


    End Sub
    ''' <summary>
    ''' Gauges and valves are kept in the order added in New; the code only iterates them and never
    ''' reads them by index.
    ''' </summary>
    Private colGauges As Collection
    Private colValves As Collection
End Class
