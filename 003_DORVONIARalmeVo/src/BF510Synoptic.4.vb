Imports System.Timers

Partial Public Class BF510Synoptic
    Inherits System.Windows.Forms.Form

    Public Sub ChangeUnitUpdate(ByVal NewUnit As Int32)
        ' update the unit number used by this form
        Unit = NewUnit
        ' SetupGauges must run before UpdateForm because UpdateForm reads the Unit and LpNum it
        ' assigns.
        SetupGauges()
        UpdateForm()
     ' Forces a repaint so the Paint handler redraws the pipes and overlay labels for the new
     ' configuration.
     Me.Refresh()
    End Sub


    ' Paint event handler draws the pipes on the form
   Private Sub BF510Synoptic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim objBrush As Brush
        ' Declare graphics object
        Dim objGraphics As Drawing.Graphics
        ' Declare pen object; Drawing pens with different colors
        Dim objPen, objPen2, objPen3 As Drawing.Pen
        Dim X As Single
        Dim Y As Single
        Dim lTOS As Integer
        Dim lUnit As Integer

        ' Establish graphics object
        objGraphics = e.Graphics

        ' Establish black pen with 1 pixel width for drawing borders and gauges
        objPen = New Drawing.Pen(Drawing.Color.Black, _
                1)
        ' Establish blue pen with 2 pixel width for drawing pipes
        objPen2 = New Drawing.Pen(Drawing.Color.Blue, _
                2)
        ' Draw blue pipes using previously defined pen
        objGraphics.DrawLine(objPen2, 104, 108, 260, 108)
        ' X holds the top end and Y the bottom end of the manifold. The ends sit a pixel off the
        ' pipe rows (23 for row 24, 65 for 66, 151 for 150) so the 2-pixel lines meet without a
        ' gap.
        X = 107
        Y = 106
        ' Check the visibility and draw pipes for Air, O2, N2, and CO2 if visible.
        If synAir.Visible Then
            objGraphics.DrawLine(objPen2, 70, 24, 104, 24)
            X = 23
        End If
        If synO2.Visible Then
            objGraphics.DrawLine(objPen2, 70, 66, 104, 66)
            ' Air is tested first, so O2 only moves the top end when Air has not already set it
            ' higher.
            If X > 65 Then X = 65
        End If
        If synN2.Visible Then
            objGraphics.DrawLine(objPen2, 70, 108, 104, 108)
            Y = 107
        End If
        If synCO2.Visible Then
            objGraphics.DrawLine(objPen2, 70, 150, 104, 150)
            If X = 0 Then X = 149
            Y = 151
        End If
        ' Vertical gas manifold from the topmost visible feed pipe down to the lowest one. X and Y
        ' are both y coordinates here. With only O2 and N2 shown, X = 65 and Y = 107, so the line
        ' runs from 65 to 107. With no feed visible it is a one-pixel stub from 107 to 106.
        objGraphics.DrawLine(objPen2, 104, X, 104, Y)
        'Draw pipe to legend box
        objGraphics.DrawLine(objPen2, 120, 108, 120, 65)
        objGraphics.DrawLine(objPen2, 120, 66, 148, 66)
        objGraphics.DrawLine(objPen2, 172, 66, 241, 66)
        objGraphics.DrawLine(objPen2, 240, 66, 240, 108)

        ' Draw pipes on gauges on the left
        ' Draw bearing pipe and pipe to pump
        objGraphics.DrawLine(objPen2, 268, 121, 268, 298)
        ' Draw pipe from bearing to level tank
        objGraphics.DrawLine(objPen2, 268, 303, 268, 358)
        ' Level tank to overlay flo cond
        If UnitIni(0).FermOverlay = 1 Then objGraphics.DrawLine(objPen2, 268, 250, 300, 250)
        ' Draw pipe from level tank to pump
        objGraphics.DrawLine(objPen2, 268, 358, 300, 358)

        ' This overlay-mix test is repeated further down and in SetupGauges and UpdateForm.
        ' Changing one copy without the others leaves labels, pipes and valves out of step.
        ' ControlMode must equal "Cell Culture" exactly.
        If UnitIni(0).OvlyMix = 1 And UnitIni(0).ControlMode = "Cell Culture" Then
            objGraphics.DrawLine(objPen2, 70, 216, 150, 216)
            ' Draw pipe from Mixture flow cond to overlay flow cond
            objGraphics.DrawLine(objPen2, 175, 216, 264, 216)
            ' On for at each cond to add pressure's
            objGraphics.DrawLine(objPen2, 272, 216, 276, 216)
            objGraphics.DrawLine(objPen2, 292, 216, 300, 216)
            lblOvlLine.Visible = False
            lblOvlMix.Visible = True
            lblAir.Visible = True
            lblAirPV.Visible = True
            lblO2.Visible = True
            lblO2PV.Visible = True
            lblN2.Visible = True
            lblN2PV.Visible = True
            lblCO2.Visible = True
            lblCO2PV.Visible = True
        Else
            lblOvlLine.Visible = True
            lblOvlMix.Visible = False
            lblAir.Visible = False
            lblAirPV.Visible = False
            lblO2.Visible = False
            lblO2PV.Visible = False
            lblN2.Visible = False
            lblN2PV.Visible = False
            lblCO2.Visible = False
            lblCO2PV.Visible = False
        End If

        ' Draw pipe from pump3 to gauge3
        objGraphics.DrawLine(objPen2, 263, 412, 268, 412)
        ' Draw pipe from level tank to pump3
        objGraphics.DrawLine(objPen2, 268, 358, 268, 381)
        objGraphics.DrawLine(objPen2, 268, 386, 268, 413)

        ' Draw gauge to protect probe holder
        objGraphics.DrawLine(objPen, 436, 13, 488, 13)
        objGraphics.DrawLine(objPen, 436, 13, 436, 286)

        ' Draw pipe to ferment
        objGraphics.DrawLine(objPen, 480, 345, 520, 345)
        objGraphics.DrawLine(objPen, 520, 345, 563, 388)
        objGraphics.DrawLine(objPen, 563, 388, 586, 388)
        objGraphics.DrawLine(objPen, 480, 325, 540, 325)
        objGraphics.DrawLine(objPen, 540, 325, 540, 321)
        objGraphics.DrawLine(objPen, 480, 335, 586, 335)

        ' Draw pipe to measure pressure
        objGraphics.DrawLine(objPen, 480, 260, 500, 240)
        objGraphics.DrawLine(objPen, 500, 240, 510, 240)
        ' Draw pipe to condensate drain
        objGraphics.DrawLine(objPen, 390, 50, 390, 57)

        ' Draw heater on pipe to ferm
        lUnit = synExHtr.LpNum
        lTOS = synExHtr.Unit
        ' Unit and LpNum are -1 when the heater gauge is unmapped. The range check keeps goLoops
        ' from being indexed out of range, and the heater shows red instead.
        If lTOS >= 0 And lTOS < 4 And lUnit >= 0 And lUnit < 32 Then
            ' An output at or above 0.1 counts as on here, while the pump and agitator tests need
            ' more than 0.1.
            If goLoops(lTOS, lUnit).OutPercent >= 0.1 Then
                objBrush = New SolidBrush(System.Drawing.Color.LimeGreen)
            Else
                objBrush = New SolidBrush(System.Drawing.Color.Red)
            End If
        Else
            objBrush = New SolidBrush(System.Drawing.Color.Red)
        End If
        objGraphics.DrawRectangle(objPen, 454, 132, 16, 20)
        objGraphics.FillRectangle(objBrush, 455, 133, 15, 19)
        objGraphics.DrawLine(objPen, 474, 142, 558, 142)
        ' The brush and pens are created on every paint, so each one is disposed before the
        ' handler ends.
        objBrush.Dispose()
        objPen2.Dispose()


        ' objPen2 is reused for the purple lines after its blue pen was disposed. The disposal at
        ' the end releases this second pen.
        objPen2 = New Drawing.Pen(System.Drawing.Color.Purple, 2)
        ' Draw cool water line for bearing
        objGraphics.DrawLine(objPen2, 470, 53, 786, 53)
        objGraphics.DrawLine(objPen2, 462, 67, 462, 170)

        ' Establish red pen with 2 pixel width for drawing pipes to fermentor
        objPen3 = New Drawing.Pen(System.Drawing.Color.Red, 2)
        ' Draw pipe from impeller to pump1
        objGraphics.DrawLine(objPen3, 10, 187, 142, 187)
        ' Draw pipe from impeller to heat exchanger
        objGraphics.DrawLine(objPen3, 142, 188, 142, 149)
        ' The impeller and jacket pipes are drawn only without a magnetic drive. The same flag
        ' hides lblTY24 in SetupGauges.
        If UnitIni(0).MagneticDrive = 0 Then
            objGraphics.DrawLine(objPen3, 142, 187, 200, 187)
            objGraphics.DrawLine(objPen3, 200, 188, 200, 163)
            ' Draw pipe from hydrophobe filter to impeller
            objGraphics.DrawLine(objPen3, 200, 164, 266, 164)
            objGraphics.DrawLine(objPen3, 270, 164, 375, 164)
        End If
        If UnitIni(0).OvlyMix = 1 And UnitIni(0).ControlMode = "Cell Culture" Then
            ' If mixture controlling then draw line back to impeller
            objGraphics.DrawLine(objPen3, 142, 187, 200, 187)
            objGraphics.DrawLine(objPen3, 200, 187, 248, 187)
            objGraphics.DrawLine(objPen3, 248, 186, 248, 215)
        End If
        ' Draw pipe from heat exchanger to pump2
        objGraphics.DrawLine(objPen3, 142, 150, 150, 150)
        objGraphics.DrawLine(objPen3, 175, 150, 240, 150)
        objGraphics.DrawLine(objPen3, 240, 151, 240, 109)
        ' Draw pipe from pump1 to impeller
        objGraphics.DrawLine(objPen3, 10, 274, 159, 274)
        ' Draw pipe from exit jacket to condensator
        objGraphics.DrawLine(objPen3, 200, 249, 200, 300)
        ' Draw pipe line from water tank to exchanger and pump3
        objGraphics.DrawLine(objPen3, 90, 249, 90, 273)
        objGraphics.DrawLine(objPen3, 90, 250, 200, 250)
        ' Draw pipes from the sensor & pumps to the level tank
        objGraphics.DrawLine(objPen3, 159, 273, 159, 298)
        objGraphics.DrawLine(objPen3, 159, 302, 159, 344)
        objGraphics.DrawLine(objPen3, 159, 348, 159, 367)

        ' Dispose of old pen and create a new one with a DarkRed color
        objPen3.Dispose()
        objPen3 = New Drawing.Pen(Drawing.Color.DarkRed, 2)

        ' Draw lines from Triple port Jacket to vertical line to Exhaust exhaust and condenser
        If UnitIni(0).MagneticDrive = 0 Then
            objGraphics.DrawLine(objPen3, 404, 164, 460, 164)
            objGraphics.DrawLine(objPen3, 464, 164, 640, 164)
        End If
        objGraphics.DrawLine(objPen3, 640, 164, 780, 164)
        objGraphics.DrawLine(objPen3, 468, 61, 483, 76)
        objGraphics.DrawLine(objPen3, 483, 76, 496, 76)
        objGraphics.DrawLine(objPen3, 521, 76, 640, 76)
        objGraphics.DrawLine(objPen3, 640, 75, 640, 165)

        ' The condenser pipes follow the same ExhaustCondenser flag that shows picExCond and
        ' lblTY4.
        If UnitIni(0).ExhaustCondenser = 1 Then
            objGraphics.DrawLine(objPen3, 470, 92, 492, 114)
            objGraphics.DrawLine(objPen3, 492, 114, 640, 114)
        End If

        ' Draw pipes to Probe holder 1
        objGraphics.DrawLine(objPen3, 10, 430, 194, 430)
        objGraphics.DrawLine(objPen3, 96, 412, 240, 412)
        objGraphics.DrawLine(objPen3, 96, 411, 96, 431)
        If UnitIni(0).OvlyMix = 1 And UnitIni(0).ControlMode = "Cell Culture" Then
            objGraphics.DrawLine(objPen3, 276, 228, 272, 232)
            objGraphics.DrawLine(objPen3, 263, 238, 265, 238)
            objGraphics.DrawLine(objPen3, 200, 238, 238, 238)
        End If
        ' Draw pipes into pumps 1,2,3
        objGraphics.DrawLine(objPen3, 274, 115, 289, 130)
        objGraphics.DrawLine(objPen3, 289, 130, 350, 130)
        objGraphics.DrawLine(objPen3, 141, 397, 141, 404)
        objGraphics.DrawLine(objPen3, 141, 408, 141, 413)

        ' Draw inner pipe to filter probe
        objPen3.Dispose()
        objPen3 = New Drawing.Pen(Drawing.Color.Black, 2)
        objGraphics.DrawLine(objPen3, 10, 300, 300, 300)
        objGraphics.DrawLine(objPen3, 10, 383, 300, 383)
        objGraphics.DrawLine(objPen3, 90, 322, 140, 322)
        objGraphics.DrawLine(objPen3, 140, 323, 140, 299)
        objGraphics.DrawLine(objPen3, 90, 321, 90, 342)
        objGraphics.DrawLine(objPen3, 90, 350, 90, 383)
        ' Draw sample pipe
        objGraphics.DrawLine(objPen3, 219, 430, 290, 430)
        objGraphics.DrawLine(objPen3, 290, 431, 290, 382)
        objPen3.Dispose()
        objPen3 = New Drawing.Pen(Drawing.Color.DarkGreen, 2)
        ' Draw air feed
        objGraphics.DrawLine(objPen3, 10, 346, 215, 346)
        objGraphics.DrawLine(objPen3, 215, 345, 215, 367)
        objGraphics.DrawLine(objPen3, 197, 398, 197, 407)
        objGraphics.DrawLine(objPen3, 10, 406, 197, 406)


        ' Dispose of objects
        objPen3.Dispose()
        objPen2.Dispose()
        objPen.Dispose()

    End Sub

    Private Sub BF510Synoptic_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Iterate through the controls and load the gauges and valves into separate collections
        Dim objCtrl As Control
        Dim sTmp As String

        ' Create the collections
        mSynGauges = New Collection
        mValves = New Collection

        ' Iterate through the controls
        For Each objCtrl In Controls
            ' The name prefix decides the collection. SetupGauges and UpdateForm iterate
            ' mSynGauges as BF510SynCtrl and mValves as BF510Valve. Any control named syn... or
            ' val... must be of that type, or those loops throw an InvalidCastException. Only
            ' direct children of the form are scanned.
            sTmp = Microsoft.VisualBasic.Left(objCtrl.Name, 3)
            If sTmp = "syn" Then
                ' Add to the gauge collection
                mSynGauges.Add(objCtrl)
            ElseIf sTmp = "val" Then
                ' Add to the valves collection
                mValves.Add(objCtrl)
            End If
        Next objCtrl

    End Sub

    Private Sub synP3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles synP3.Load


    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Animates the agitator while it is running
        Dim iLp As Integer

        ' Skips the tick while a previous one is still running. The flag must be cleared before
        ' every exit, or the animation stops for good.
        If Timer2Flag Then Exit Sub
        Timer2Flag = True

        ' If agitator unit is equal to this unit then get agitator speed and use it to control animation
        iLp = synAgit.LpNum
        If iLp >= 0 And iLp < 32 Then
            ' Agitator loop has a valid number
            If goLoops(Unit, iLp).OutPercent > 0.1 Then
                ' Frames cycle 0, 1, 2, 3, 0. Each step hides only the previous frame, so the
                ' cycle assumes only the current frame is visible. When output drops to 0.1 or
                ' below, the current frame stays shown.
                AnStep = AnStep + 1
                If AnStep >= 4 Then
                    AnStep = 0
                End If
                Select Case AnStep
                    Case 0
                        picAN4.Visible = False
                        picAN1.Visible = True
                    Case 1
                        picAN1.Visible = False
                        picAN2.Visible = True
                    Case 2
                        picAN2.Visible = False
                        picAN3.Visible = True
                    Case 3
                        picAN3.Visible = False
                        picAN4.Visible = True

                End Select
            End If
        End If

        Timer2Flag = False
    End Sub

 

    ' Setups and configures the gauges on the screen.
   Private Sub SetupGauges()
        ' Resets the bounds of the various synoptic gauge objects and then
        ' loads the objects into the collections used to reference them later.
        Dim objCtrl As BF510SynCtrl
        Dim sName As String
        Dim lLp As Integer
        Dim ctrlTag As String
        Dim oOutput As SequenceController.clsOutputCtrl
        Dim sOutputName As String
        Dim LpNames(31) As String
        Dim lPump As Integer

   
        ' Make an array of loop names.
        For lLp = 0 To 31
            ' Loop names are upper-cased once here so the per-gauge search below compares without
            ' regard to case.
            LpNames(lLp) = UCase$(goLoops(Unit, lLp).LpName)
        Next lLp

        ' Iterate through the gauges in this collection
        For Each objCtrl In mSynGauges
            ' Preset unit and loop to -1 so that we later know if the gauge was
            ' actually configured or not. We check this in UpdateForm
            objCtrl.Unit = -1
            objCtrl.LpNum = -1
            ' Get the loop name that we will search for
            ctrlTag = UCase$(objCtrl.Tag)
            ' Iterate through the Loops for this unit
            For lLp = 0 To 31
                ' Check to see if the loop name is contained in the gauge's tag
                If InStr(LpNames(lLp), ctrlTag) = 1 Then
                    ' Yes, found the loop. Set the gauge unit and loop number
                    objCtrl.Unit = Unit
                    objCtrl.LpNum = lLp
                    ' Get out of the loop
                    Exit For
                End If
            Next lLp
        Next objCtrl

        ' Pump & Valves
        For Each objValve As BF510Valve In mValves
            ' Preset unit and loop to -1
            objValve.ModNum = -1
            objValve.DevNum = -1
            ctrlTag = UCase$(objValve.Tag)
            ' Without sequencer 0, or with UnitType 0, no valve is mapped. The valves keep -1 and
            ' UpdateForm hides them.
            If Not gobjSeq(0) Is Nothing And UnitIni(0).UnitType > 0 Then
                ' Sequencer outputs are numbered from 1.
                For lPump = 1 To gobjSeq(0).GetNumOutputs
                    oOutput = gobjSeq(0).Output(lPump)
                    If Not oOutput Is Nothing Then
                        sOutputName = UCase(oOutput.Name)
                        ' Check to see if the valve name is contained in the sequence output name
                        If InStr(sOutputName, ctrlTag) = 1 Then
                            ' Yes, found the valve. Set the module and device number
                            objValve.ModNum = oOutput.OutMod
                            objValve.DevNum = oOutput.OutDev
                            ' Get out of the loop
                            Exit For
                        End If
                    End If
                Next lPump
            End If
        Next objValve

        ' Only show the gas overlay filter if Overlay Mix is enabled
        If UnitIni(0).OvlyMix = 1 And UnitIni(0).ControlMode = "Cell Culture" Then
            picGasOvlFilt.Visible = True
            Label9.Visible = True
            Label10.Visible = True
            Label25.Visible = True
            Label30.Visible = True
        Else
            picGasOvlFilt.Visible = False
            Label9.Visible = False
            Label10.Visible = False
            Label25.Visible = False
            Label30.Visible = False
        End If

        ' Only show overlay probe and flow condition if fermentor overlay is enabled
        If UnitIni(0).FermOverlay = 1 Then
            lblFY23B.Visible = True
            pic23B.Visible = False
        Else
            lblFY23B.Visible = False
            pic23B.Visible = True
        End If

        ' Only show pump #3 if it is a sterile pump
        If UnitIni(0).MagneticDrive = 1 Then
            lblTY24.Visible = False
        Else
            lblTY24.Visible = True
        End If

        ' Only show Exhaust condensor if enabled
        If UnitIni(0).ExhaustCondenser = 1 Then
            picExCond.Visible = True
            lblTY4.Visible = True
        Else
            picExCond.Visible = False
            lblTY4.Visible = False
        End If

        ' Setup the circ pump
        mCircPumpMod = -1
        mCircPumpDev = -1

        ' The circulation pump is the first sequencer output whose upper-cased name starts with
        ' this text.
        sName = "P-5A"

        If Not gobjSeq(0) Is Nothing And UnitIni(0).UnitType > 0 Then
            For lPump = 1 To gobjSeq(0).GetNumOutputs
                oOutput = gobjSeq(0).Output(lPump)
                If Not oOutput Is Nothing Then
                    sOutputName = UCase(oOutput.Name)
                    ' Check to see if the valve name is contained in the sequence output name
                    If InStr(sOutputName, sName) = 1 Then
                        ' Yes, found the valve. Set the module and device number
                        mCircPumpMod = oOutput.OutMod
                        mCircPumpDev = oOutput.OutDev
                        ' Get out of the loop
                        Exit For
                    End If
                End If
            Next lPump
        End If

    End Sub


    Public Sub UpdateForm()
        Dim objCtrl As BF510SynCtrl
        Dim sTmp As String
        Dim lDev As Integer
        Dim lMod As Integer
        Dim oSeq As SequenceController.clsSequencer
        Dim oMod As B310CTRL.clsB310HdwModule
        Dim fVal As Single
        Dim lLp As Integer
        Dim lUnit As Integer
        Dim oVlv As BF510Valve
        Dim oBF510Ctrl As BF510SynCtrl
        Dim eMode As B310CTRL.clsB310Loop.ContMode

        ' Iterate through the gauges in this collection
        For Each oBF510Ctrl In mSynGauges
            objCtrl = oBF510Ctrl
            With objCtrl
                ' Refresh values for the gauges
                lLp = .LpNum
                lUnit = .Unit
                ' Only gauges mapped to unit 0 are filled in. SetupGauges assigns the form's Unit,
                ' so when Unit is not 0 every gauge is cleared and hidden. Unmapped gauges carry
                ' Unit -1 and are hidden too.
                If lUnit = 0 And lLp >= 0 And lLp < 32 Then
                    .LpName = goLoops(lUnit, lLp).LpName
                    .SP = FormatDecimal(lUnit, lLp, goLoops(lUnit, lLp).SetPoint)
                    .PV = FormatDecimal(lUnit, lLp, goLoops(lUnit, lLp).CurrValue)
                    ' If Supv shutdown is not active then mode is not stopped and
                    ' mode contains actual control mode.
                    If Not goLoops(lUnit, lLp).SupvShutDown = 0 Then
                        .Mode = 0
                    Else
                        .Mode = goLoops(lUnit, lLp).ControlMode
                    End If
                    If Not .Visible Then .Visible = True
                    ' Refresh pump or 3-way valve
                    If .Tag = "Pump1" Then
                        If goLoops(lUnit, lLp).OutPercent > 0.1 Then
                            picP1.BackColor = Color.LimeGreen
                        Else
                            picP1.BackColor = Color.Red
                        End If
                    ElseIf .Tag = "Pump2" Then
                        If goLoops(lUnit, lLp).OutPercent > 0.1 Then
                            picP2.BackColor = Color.LimeGreen
                        Else
                            picP2.BackColor = Color.Red
                        End If
                    ElseIf .Tag = "Pump3" Then
                        If goLoops(lUnit, lLp).OutPercent > 0.1 Then
                            picP3.BackColor = Color.LimeGreen
                        Else
                            picP3.BackColor = Color.Red
                        End If
                    End If
                Else
                    .LpName = ""
                    .SP = ""
                    .PV = ""
                    If .Visible Then .Visible = False
                End If
            End With
        Next oBF510Ctrl


        ' Refresh BF510Valves for the jacket inlet
        For Each oVlv In mValves
            With oVlv
                lDev = .DevNum
                lMod = .ModNum
                ' Module 0 to 6 and device 0 to 31 are the accepted ranges. Anything else,
                ' including the -1 left by SetupGauges, hides the valve.
                If lMod >= 0 And lMod < 7 And lDev >= 0 And lDev < 32 Then
                    .Visible = True
                    ' Hide the TY35 valves unless overlay mix is enabled and control mode is cell culture
                    If UnitIni(0).OvlyMix = 0 Or Not UnitIni(0).ControlMode = "Cell Culture" Then
                        If .Name = "valTY35A" Or .Name = "valTY35B" Or .Name = "valTY35C" Then
                            .Visible = False
                        End If
                    End If

                    ' Get the value and animate valves if they are visible
                    If .Visible Then
                        ' Only update the animations if the controller object exists
                        If Not objController(0) Is Nothing Then
                            oMod = objController(0).HdwModules(lMod)
                            If Not oMod Is Nothing Then
                                ' Get output value of device and conver to percent
                                fVal = oMod.GetSPWMOutPct(lDev)
                                ' Any output above 0 lights the valve green. Exactly 0 or less
                                ' leaves it red.
                                If fVal > 0 Then
                                    ' Valve is "green" and is on
                                    .ValveOn = True
                                Else
                                    ' Valve is red and is off
                                    .ValveOn = False
                                End If
                            Else
                                'If we could not get a Hardware module for this unit the En.ValveOn = False
                                .ValveOn = False
                            End If
                        Else
                            'If we could not get the controller object, then set En.ValveOn = False
                            .ValveOn = False
                        End If
                    End If
                Else
                    .Visible = False
                End If
            End With
        Next oVlv

        ' Refresh Circ pump if configured
        If mCircPumpMod >= 0 And mCircPumpMod < 7 And mCircPumpDev >= 0 And mCircPumpDev < 32 Then
            picCircPump.Visible = True
            If Not objController(0) Is Nothing Then
                oMod = objController(0).HdwModules(mCircPumpMod)
                If Not oMod Is Nothing Then
                    ' Get output value of device and conver to percent
                    fVal = oMod.GetSPWMOutPct(mCircPumpDev)
                    If fVal > 0 Then
                        picCircPump.BackColor = Color.LimeGreen
                    Else
                        picCircPump.BackColor = Color.Red
                    End If
                Else
                    picCircPump.BackColor = Color.Red
                End If
            Else
                picCircPump.BackColor = Color.Red
            End If
        Else
            picCircPump.Visible = False
        End If

        ' Add the Gas feed line
        ' Overlay mix control variable displayed only on Cell Culture
        If UnitIni(0).OvlyMix = 1 And UnitIni(0).ControlMode = "Cell Culture" Then
            ' The search stops at 28 so that lLp + 3 stays within the 32 loops. OvlAir at 28 reads
            ' loops 29, 30 and 31. The O2, N2 and CO2 readings come from the three loops after
            ' OvlAir, so those loops must keep that order.
            For lLp = 0 To 28
                If goLoops(0, lLp).LpName = "OvlAir" Then
                    eMode = goLoops(0, lLp).ControlMode
                    If eMode = B310CTRL.clsB310Loop.ContMode.CM_MIX Or eMode = B310CTRL.clsB310Loop.ContMode.CM_4GAS Then
                        ' Mode is on "green"
                        lblOvlMix.BackColor = Color.LimeGreen
                    ElseIf eMode = B310CTRL.clsB310Loop.ContMode.CM_AUTO Then
                        lblOvlMix.BackColor = Color.MediumBlue
                    Else
                        ' Mixture mode is in off
                        lblOvlMix.BackColor = Color.Red
                    End If
                    ' Should be the first loop
                    lblAirPV.Text = Format(goLoops(0, lLp).CurrValue, "##0.0")
                    lblO2PV.Text = Format(goLoops(0, lLp + 1).CurrValue, "##0.0")
                    lblN2PV.Text = Format(goLoops(0, lLp + 2).CurrValue, "##0.0")
                    lblCO2PV.Text = Format(goLoops(0, lLp + 3).CurrValue, "##0.0")
                    Exit For
                End If
            Next lLp
        End If

        ' Update the levels
        oMod = Nothing
        If Not objController(Unit) Is Nothing Then oMod = objController(Unit).HdwModules(2)
        If Not oMod Is Nothing AndAlso oMod.DigitalIn(0) > 0 Then
            lblLv1.BackColor = Color.LimeGreen
            lblLv1.ForeColor = Color.Black
        Else
            lblLv1.BackColor = Color.Red
            lblLv1.ForeColor = Color.White
        End If

        If Not oMod Is Nothing AndAlso oMod.DigitalIn(1) > 0 Then
            lblLv2.BackColor = Color.LimeGreen
            lblLv2.ForeColor = Color.Black
        Else
            lblLv2.BackColor = Color.Red
            lblLv2.ForeColor = Color.White
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Refresh the readings from the fermentor
        If Timer1Flag Then Exit Sub
        Timer1Flag = True

        Try
            ' Check if priming and update status
            Call UpdatePrime()
            ' Update the form 
            UpdateForm()
        Finally
            Timer1Flag = False
        End Try

    End Sub

    Private Sub BF510Synoptic_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Setup gauges for this form in the event of unit change.
        ChangeUnitUpdate(UnitNumber)
        ' Start the refresh and animation timers
        Timer1.Enabled = True
        Timer2.Enabled = True
    End Sub


    Private Sub BF510Synoptic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Just disable timer when closing
        Timer1.Enabled = False
        Timer2.Enabled = False
        CircPrimeOff()
    End Sub


    Private Sub picCircPump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picCircPump.Click
        'Display the sterilize screen
        MainForm.CallSterilizeScreen()
    End Sub


    Private Sub synAir_CtrlClick(ByVal sender As Object) Handles synAir.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synAgit_CtrlClick(ByVal sender As Object) Handles synAgit.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synCO2_CtrlClick(ByVal sender As Object) Handles synCO2.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synDO_CtrlClick(ByVal sender As Object) Handles synDO.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synDO2_CtrlClick(ByVal sender As Object) Handles synDO2.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synExHtr_CtrlClick(ByVal sender As Object) Handles synExHtr.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synGasFlo_CtrlClick(ByVal sender As Object) Handles synGasFlo.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synN2_CtrlClick(ByVal sender As Object) Handles synN2.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synO2_CtrlClick(ByVal sender As Object) Handles synO2.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub


    Private Sub synOvlFlo_CtrlClick(ByVal sender As Object) Handles synOvlFlo.CtrlClick
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)

    End Sub


    Private Sub synOvlMix_CtrlClick(ByVal sender As Object)
        'Display the appropriate screen
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

End Class
