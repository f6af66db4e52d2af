' Shows a live process diagram for one unit: sixteen gauge controls and six valve controls are
' bound to loops or hardware outputs by matching each control's Tag as the leading text of a loop
' or output name, then refreshed from shared loop and controller data. Each activation rebinds to
' the current unit through ChangeUnitUpdate, which runs SetupGauges, and then starts two timers.
' Timer1 drives UpdateForm for values, heater, level and pump indicators; Timer2 cycles the
' agitator animation. The form's Paint handler draws piping lines whose layout depends on which
' controls UpdateForm left visible and on the unit type. Hiding or closing the form stops both
' timers.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Public Class frmSynoptic
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Index of the unit being shown; it is the first index into goLoops for gauge binding and the
    ''' TEMP loop search, and is only changed by ChangeUnitUpdate.
    ''' </summary>
    Private Unit As Integer = 0
    ''' <summary>
    ''' Copied onto every bound gauge on each update; nothing in this class assigns it after
    ''' initialisation.
    ''' </summary>
    Private Style As Integer = 0
    ''' <summary>
    ''' Animation frame counter for Timer2_Tick; it cycles 1, 2, 3, 0 and picks one of four agitator
    ''' images.
    ''' </summary>
    Private Toggle As Integer = 0

    ''' <summary>
    ''' Filled once in the constructor, in order SynDisplay1 to SynDisplay16; SetupGauges and
    ''' UpdateForm both walk it, so a control missing from it is never bound or refreshed.
    ''' </summary>
    Dim colGauges As Collection
    Dim colValves As Collection

    ''' <summary>
    ''' Re-entry guards for the two timer handlers, so a tick that arrives while the previous one is
    ''' still running is dropped instead of nesting.
    ''' </summary>
    Dim Timer1Flag As Boolean = False
    Dim Timer2Flag As Boolean = False

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The collections must be filled after InitializeComponent, because the designer creates
        ' the controls being added.
        colGauges = New Collection
        colValves = New Collection

        colGauges.Add(Me.SynDisplay1)
        colGauges.Add(Me.SynDisplay2)
        colGauges.Add(Me.SynDisplay3)
        colGauges.Add(Me.SynDisplay4)
        colGauges.Add(Me.SynDisplay5)
        colGauges.Add(Me.SynDisplay6)
        colGauges.Add(Me.SynDisplay7)
        colGauges.Add(Me.SynDisplay8)
        colGauges.Add(Me.SynDisplay9)
        colGauges.Add(Me.SynDisplay10)
        colGauges.Add(Me.SynDisplay11)
        colGauges.Add(Me.SynDisplay12)
        colGauges.Add(Me.SynDisplay13)
        colGauges.Add(Me.SynDisplay14)
        colGauges.Add(Me.SynDisplay15)
        colGauges.Add(Me.SynDisplay16)

        colValves.Add(Me.SynValve1)
        colValves.Add(Me.SynValve2)
        colValves.Add(Me.SynValve3)
        colValves.Add(Me.SynValve4)
        colValves.Add(Me.SynValve5)
        colValves.Add(Me.SynValve6)

    End Sub
#End Region

    ''' <summary>
    ''' Only positions the form and shows the diagram picture; binding and timers start later, in
    ''' the Activated handler.
    ''' </summary>
    Private Sub frmSynoptic_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PositionScreen(Me)
        picSynoptic.Visible = True
    End Sub

    ''' <summary>
    ''' Binds each gauge to a loop and each valve to an output module and device, storing the
    ''' indices on the control for UpdateForm to read. Every control is first reset to -1, so a
    ''' control with no match fails UpdateForm's range checks and is hidden there. Exceptions are
    ''' swallowed per control, so one bad control leaves the others bound.
    ''' </summary>
    Private Sub SetupGauges()
        Dim objGauge As SynDisplay

        For Each objGauge In colGauges
            Try
                Dim LoopName As String
                Dim ucLpName As String
                Dim i As Integer

                objGauge.Unit = -1
                objGauge.LpNum = -1
                ' Matching is case-insensitive: both sides are upper-cased, and InStr returning 1
                ' means the loop name begins with the Tag. With Tag "Pump1", "PUMP1 SPEED"
                ' matches, but "MAIN PUMP1" gives 6 and is skipped. Exit For keeps the lowest loop
                ' index when several names share the prefix.
                LoopName = UCase(objGauge.Tag)
                For i = 0 To 31
                    ucLpName = UCase(goLoops(Unit, i).LpName)
                    If InStr(ucLpName, LoopName) = 1 Then
                        objGauge.Unit = Unit
                        objGauge.LpNum = i
                        Exit For
                    End If
                Next
            Catch exc As Exception

            End Try
        Next

        Dim objValve As SynValve
        For Each objValve In colValves
            Try
                Dim objOutput As SequenceController.clsOutputCtrl
                Dim LoopName As String
                Dim ucLpName As String
                Dim i As Integer

                objValve.ModNum = -1
                objValve.DevNum = -1
                LoopName = UCase(objValve.Tag)
                ' Valves are bound only when sequencer 0 exists and unit entry 0 has type 1;
                ' otherwise they stay at -1 and are hidden. Both conditions are checked with And,
                ' so both sides are evaluated. Index 0 is used here whatever the value of Unit.
                If gobjSeq(0) IsNot Nothing And UnitIni(0).UnitType = 1 Then
                    ' Outputs 1 to 8 are scanned with the same prefix rule as the gauges; the
                    ' first match supplies OutMod and OutDev.
                    For i = 1 To 8
                        objOutput = gobjSeq(0).Output(i)
                        If objOutput IsNot Nothing Then
                            ucLpName = UCase(objOutput.Name)
                            If InStr(ucLpName, LoopName) = 1 Then
                                objValve.ModNum = objOutput.OutMod
                                objValve.DevNum = objOutput.OutDev
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch exc As Exception

            End Try
        Next

        ' Items for the other unit type are shown or hidden here, based on unit entry 0.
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

    End Sub

    ''' <summary>
    ''' Unit must be assigned before SetupGauges, since the binding scan reads it. The Refresh then
    ''' repaints the piping for the new set of visible gauges.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        Unit = NewUnit
        SetupGauges()
        Refresh()
    End Sub

    ''' <summary>
    ''' Runs on each Timer1 tick and once on activation. It pushes loop values into bound gauges,
    ''' hides unbound ones, sets valve states, colours the heater, pump and level indicators, and
    ''' repaints the whole form only when a gauge's visibility changed.
    ''' </summary>
    Public Sub UpdateForm()
        Dim objGauge As SynDisplay
        Dim i As Integer
        Dim mode As String
        Dim NeedsRefresh As Boolean = False
        Dim j As Integer
        Dim LpNum As Integer

        For Each objGauge In colGauges
            Try
                LpNum = objGauge.LpNum
                j = objGauge.Unit
                ' The range check is also the bound/unbound test: SetupGauges leaves -1 on
                ' unmatched gauges, which fails here and sends them to the hide branch.
                If j >= 0 And j < 4 And LpNum >= 0 And LpNum < 32 Then
                    objGauge.LpName = goLoops(j, LpNum).LpName
                    objGauge.SP = FormatDecimal(j, LpNum, goLoops(j, LpNum).SetPoint)
                    objGauge.PV = FormatDecimal(j, LpNum, goLoops(j, LpNum).CurrValue)
                    ' A supervisory shutdown forces the displayed mode to 0 whatever the loop's
                    ' ControlMode is.
                    If goLoops(j, LpNum).SupvShutDown Then
                        objGauge.Mode = 0
                    Else
                        objGauge.Mode = goLoops(j, LpNum).ControlMode
                    End If
                    objGauge.Style = Style
                    ' NeedsRefresh is set only on a change of visibility, because Paint draws feed
                    ' lines based on whether gauges such as SynDisplay1–4 and SynDisplay16 are
                    ' visible.
                    If (Not objGauge.Visible) Then
                        objGauge.Visible = True
                        NeedsRefresh = True
                    End If

                    ' The pump pictures take their on/off state from the output of the gauge
                    ' tagged "Pump1", "Pump2" or "Pump3": above 0.1 is "On", so 0.05 reads "Off".
                    ' The picture's Refresh then runs its Paint handler, which reads that Tag.
                    If objGauge.Tag = "Pump1" Then
                        If goLoops(j, LpNum).OutPercent > 0.1 Then
                            picP1.Tag = "On"
                        Else
                            picP1.Tag = "Off"
                        End If
                        picP1.Refresh()
                    ElseIf objGauge.Tag = "Pump2" Then
                        If goLoops(j, LpNum).OutPercent > 0.1 Then
                            picP2.Tag = "On"
                        Else
                            picP2.Tag = "Off"
                        End If
                        picP2.Refresh()
                    ElseIf objGauge.Tag = "Pump3" Then
                        If goLoops(j, LpNum).OutPercent > 0.1 Then
                            picP3.Tag = "On"
                        Else
                            picP3.Tag = "Off"
                        End If
                        picP3.Refresh()
                    End If
                Else
                    objGauge.LpName = ""
                    objGauge.SP = ""
                    objGauge.PV = ""
                    If objGauge.Visible Then
                        objGauge.Visible = False
                        NeedsRefresh = True
                    End If
                End If
            Catch exc As Exception

            End Try
        Next
        Dim objValve As SynValve
        For Each objValve In colValves
            Try
                Dim Dev As Integer
                Dim Mod_Renamed As Integer

                Dev = objValve.DevNum
                Mod_Renamed = objValve.ModNum
                Dim mySWModule As B310CTRL.clsB310HdwModule
                ' Module must be 0 to 6 and device 0 to 31; valves that failed to bind carry -1
                ' and are hidden. Any missing controller or module shows the valve as off instead
                ' of raising an error.
                If Mod_Renamed >= 0 And Mod_Renamed < 7 And Dev >= 0 And Dev < 32 Then
                    objValve.Visible = True
                    objValve.ValveName = objValve.Tag
                    If objController(0) IsNot Nothing Then
                        mySWModule = objController(0).HdwModules(Mod_Renamed)
                        If mySWModule IsNot Nothing Then
                            Dim value As Single
                            ' Any positive output percentage counts as on, unlike the 0.1
                            ' threshold used for the pumps.
                            value = mySWModule.GetSPWMOutPct(Dev)
                            If value > 0 Then
                                objValve.ValveOn = True
                            Else
                                objValve.ValveOn = False
                            End If
                        Else
                            objValve.ValveOn = False
                        End If
                    Else
                        objValve.ValveOn = False
                    End If
                Else
                    objValve.Visible = False
                End If
            Catch exc As Exception

            End Try
        Next
        ' Finds the unit's temperature loop: the first of loops 0 to 31 whose upper-cased name
        ' starts with "TEMP". If a loop at index 2 is named "TEMPERATURE", j becomes Unit and
        ' LpNum becomes 2; with no match LpNum stays -1 and the heater indicators fall to red.
        LpNum = -1
        i = 0
        Do While i < 32
            Dim ucLpName As String
            ucLpName = UCase(goLoops(Unit, i).LpName)
            If InStr(ucLpName, "TEMP") = 1 Then
                j = Unit
                LpNum = i
                Exit Do
            End If
            i = i + 1
        Loop

        ' The unit type is read through UnitNumber here, while the loop search above uses Unit.
        If UnitIni(UnitNumber).UnitType = 1 Then
            lblHtrL.Visible = True
            lblHtrR.Visible = True
            lblB310Htr.Visible = False
            picCircPump.Visible = False
            pic3Way.Visible = False
            Dim mySeq As SequenceController.clsSequencer
            If objController(Unit) IsNot Nothing Then
                mySeq = objController(Unit).SeqCtrlr
            End If
            ' Phase 1 maps to "Growth" and phases 3 to 5 to "SterOn"; everything else, including
            ' 2, maps to "SterOff". With no sequencer, mode is never assigned, matches neither
            ' string, and both labels take the red branch.
            If mySeq IsNot Nothing Then
                If mySeq.CurrentPhase = 1 Then
                    mode = "Growth"
                ElseIf (mySeq.CurrentPhase > 2) And (mySeq.CurrentPhase < 6) Then
                    mode = "SterOn"
                Else
                    mode = "SterOff"
                End If
            End If
            ' In growth mode the heater labels follow the temperature loop's output, with the same
            ' 0.1 threshold. In sterilisation-on mode they are green whatever the output is.
            If mode = "Growth" Then
                If LpNum >= 0 Then
                    If goLoops(j, LpNum).OutPercent > 0.1 Then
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
            ElseIf mode = "SterOn" Then
                lblHtrL.BackColor = Color.LimeGreen
                lblHtrR.BackColor = Color.LimeGreen
            Else ' SterOff
                lblHtrL.BackColor = Color.Red
                lblHtrR.BackColor = Color.Red
            End If
        Else
            lblHtrL.Visible = False
            lblHtrR.Visible = False
            lblB310Htr.Visible = True
            pic3Way.Visible = True
            ' The output sign picks the three-way valve image: above 0.1 heats (green label, heat
            ' image), below -0.1 cools (red label, cool image), and the band between shows red
            ' with the heat image. For example, -0.5 selects cooling.
            If LpNum >= 0 Then
                If goLoops(j, LpNum).OutPercent > 0.1 Then
                    lblB310Htr.BackColor = Color.LimeGreen
                    pic3Way.Image = picVHeat.Image
                ElseIf goLoops(j, LpNum).OutPercent < -0.1 Then
                    lblB310Htr.BackColor = Color.Red
                    pic3Way.Image = picVCool.Image
                Else
                    lblB310Htr.BackColor = Color.Red
                    pic3Way.Image = picVHeat.Image
                End If
                ' Starts as green and turns red only if module 4 exists and its channel 0 output
                ' is 0.1 or less; if the controller or module is missing, it stays green. With no
                ' TEMP loop this whole block is skipped, so the pump keeps its previous colour.
                picCircPump.BackColor = Color.LimeGreen
                If objController(j) IsNot Nothing Then
                    If objController(j).HdwModules(4) IsNot Nothing Then
                        If objController(j).HdwModules(4).GetSPWMOutPct(0) > 0.1 Then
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


        ' Level 3 and the sparge label apply only when unit entry 0 has type 0. The AndAlso chain
        ' stops at a missing controller or module and shows red, so an absent module reads as a
        ' low level and raises no error. The sparge label is shown only when SynDisplay5 is
        ' hidden.
        If UnitIni(0).UnitType = 0 Then
            picSpargeTrap.Visible = False
            picExhTrap.Visible = False
            lblLv3.Visible = True
            If objController(Unit) IsNot Nothing AndAlso objController(Unit).HdwModules(2) IsNot Nothing AndAlso objController(Unit).HdwModules(2).DigitalIn(2) > 0 Then
                lblLv3.BackColor = Color.LimeGreen
                lblLv3.ForeColor = Color.Black
            Else
                lblLv3.BackColor = Color.Red
                lblLv3.ForeColor = Color.White
            End If
            lblSparge.Visible = Not ((SynDisplay5.Visible))
        Else
            lblSparge.Visible = False
        End If
        ' Level switches 1 and 2 read digital inputs 0 and 1 of module 2 for every unit type, with
        ' the same red-on-missing rule as level 3.
        If objController(Unit) IsNot Nothing AndAlso objController(Unit).HdwModules(2) IsNot Nothing AndAlso objController(Unit).HdwModules(2).DigitalIn(0) > 0 Then
            lblLv1.BackColor = Color.LimeGreen
            lblLv1.ForeColor = Color.Black
        Else
            lblLv1.BackColor = Color.Red
            lblLv1.ForeColor = Color.White
        End If
        If objController(Unit) IsNot Nothing AndAlso objController(Unit).HdwModules(2) IsNot Nothing AndAlso objController(Unit).HdwModules(2).DigitalIn(1) > 0 Then
            lblLv2.BackColor = Color.LimeGreen
            lblLv2.ForeColor = Color.Black
        Else
            lblLv2.BackColor = Color.Red
            lblLv2.ForeColor = Color.White
        End If
        If NeedsRefresh Then
            Refresh()
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Skips a tick while the previous update is still running. The flag is cleared only after
        ' UpdateForm returns or throws.
        If Timer1Flag Then Exit Sub
        Timer1Flag = True

        Try
            UpdateForm()
        Finally
            Timer1Flag = False
        End Try
    End Sub
    ''' <summary>
    ''' Disabling both timers here stops further ticks from calling UpdateForm while the form is
    ''' closing.
    ''' </summary>
    Private Sub frmSynoptic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Timer1.Enabled = False
        Timer2.Enabled = False
    End Sub

    Private Sub SynDisplay1_CtrlClick(ByVal sender As Object)
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    ''' <summary>
    ''' Each gauge click opens the gauge screen for the loop index stored on the clicked control by
    ''' SetupGauges. Only the loop index is passed, not the unit.
    ''' </summary>
    Private Sub SynDisplay10_CtrlClick(ByVal sender As Object) Handles SynDisplay10.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay11_CtrlClick(ByVal sender As Object) Handles SynDisplay11.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay12_CtrlClick(ByVal sender As Object) Handles SynDisplay12.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay13_CtrlClick(ByVal sender As Object) Handles SynDisplay13.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay14_CtrlClick(ByVal sender As Object) Handles SynDisplay14.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay15_CtrlClick(ByVal sender As Object) Handles SynDisplay15.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay16_CtrlClick(ByVal sender As Object) Handles SynDisplay16.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay2_CtrlClick(ByVal sender As Object) Handles SynDisplay2.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay3_CtrlClick(ByVal sender As Object) Handles SynDisplay3.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay4_CtrlClick(ByVal sender As Object) Handles SynDisplay4.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay5_CtrlClick(ByVal sender As Object) Handles SynDisplay5.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay6_CtrlClick(ByVal sender As Object) Handles SynDisplay6.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay7_CtrlClick(ByVal sender As Object) Handles SynDisplay7.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay8_CtrlClick(ByVal sender As Object) Handles SynDisplay8.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub SynDisplay9_CtrlClick(ByVal sender As Object) Handles SynDisplay9.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    ''' <summary>
    ''' Draws the piping over the diagram. The blue feed line at x=130 runs from ycoord, the top of
    ''' the highest visible gauge among SynDisplay1–4, down to ybot, the bottom of the lowest. Only
    ''' SynDisplay1 visible gives 47 to 137; SynDisplay1 and SynDisplay3 give 47 to 202. With none
    ''' of the four visible, ycoord stays 0 and the line runs 0 to 137.
    ''' </summary>
    Private Sub frmSynoptic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim ycoord As Single = 0
        Dim ybot As Single = 137
        
        Dim g As Graphics = e.Graphics
        Dim gPen As System.Drawing.Pen = New Pen(System.Drawing.Color.Black, 1)
        Dim gBluePen As System.Drawing.Pen = New Pen(System.Drawing.Color.Blue, 3)
        g.DrawLine(gBluePen, 130, 124, 308, 124)
        g.DrawLine(gBluePen, 308, 123, 308, 182)

        If SynDisplay1.Visible Then
            g.DrawLine(gBluePen, 84, 48, 130, 48)
            ycoord = 47
        End If
        ' A later visible gauge overwrites ybot, so the lowest visible gauge sets the bottom.
        ' ycoord is set only if no gauge above has set it.
        If SynDisplay2.Visible Then
            g.DrawLine(gBluePen, 84, 124, 130, 124)
            If ycoord = 0 Then
                ycoord = 123
            End If
            ybot = 126
        End If
        If SynDisplay3.Visible Then
            g.DrawLine(gBluePen, 84, 200, 130, 200)
            If ycoord = 0 Then
                ycoord = 123
            End If
            ybot = 202
        End If
        If SynDisplay4.Visible Then
            g.DrawLine(gBluePen, 84, 276, 130, 276)
            If ycoord = 0 Then
                ycoord = 123
            End If
            ybot = 278
        End If

        g.DrawLine(gBluePen, 130, ycoord, 130, ybot)


        'water
        g.DrawLine(gPen, 386, 62, 386, 84)
        g.DrawLine(gPen, 672, 248, 684, 248)
        g.DrawLine(gPen, 672, 320, 684, 320)
        g.DrawLine(gPen, 672, 392, 684, 392)
        g.DrawLine(gPen, 240, 66, 280, 66)
        g.DrawLine(gPen, 280, 66, 333, 119)
        g.DrawLine(gPen, 333, 119, 333, 182)
        ' Type 0 units get a shorter top water line, starting at x=288 instead of 240; the type is
        ' read through Unit here.
        If (UnitIni(Unit).UnitType = 0) Then
            g.DrawLine(gPen, 288, 19, 297, 19)
        Else
            g.DrawLine(gPen, 240, 19, 297, 19)
        End If
        g.DrawLine(gPen, 297, 19, 348, 70)
        g.DrawLine(gPen, 348, 70, 348, 182)
        'exhaust
        g.DrawLine(gPen, 439, 44, 586, 44)
        g.DrawLine(gPen, 439, 44, 439, 182)
        g.DrawLine(gPen, 455, 109, 586, 109)
        g.DrawLine(gPen, 455, 109, 455, 182)
        ' The small box is filled green when SynDisplay16's loop output is at least 0.1, and red
        ' otherwise or when the gauge is unbound. Its area is also the click target that
        ' frmSynoptic_MouseDown tests.
        If SynDisplay16.Visible Then
            Dim LpNum As Integer
            Dim j As Integer
            Dim Fillbrush As System.Drawing.Brush
            LpNum = SynDisplay16.LpNum
            j = SynDisplay16.Unit
            If j >= 0 And j < 4 And LpNum >= 0 And LpNum < 32 Then
                If goLoops(j, LpNum).OutPercent >= 0.1 Then
                    Fillbrush = New SolidBrush(System.Drawing.Color.LimeGreen)
                Else
                    Fillbrush = New SolidBrush(System.Drawing.Color.Red)
                End If
            Else
                Fillbrush = New SolidBrush(System.Drawing.Color.Red)
            End If
            g.DrawRectangle(gPen, 463, 160, 16, 20)
            g.FillRectangle(Fillbrush, 464, 161, 15, 19)
            g.DrawLine(gPen, 482, 170, 546, 170)
            g.DrawLine(gPen, 546, 170, 546, 180)
            Fillbrush.Dispose()
        End If
        'media
        gBluePen.Dispose()
        gBluePen = New Pen(System.Drawing.Color.Purple, 3)
        g.DrawLine(gBluePen, 470, 152, 720, 152)
        g.DrawLine(gBluePen, 471, 151, 471, 182)
        'pump
        Dim gRedPen As System.Drawing.Pen = New Pen(System.Drawing.Color.Red, 3)
        ' Red pump lines are drawn only for valves 5 and 6 that UpdateForm left visible.
        If SynValve5.Visible Then
            g.DrawLine(gRedPen, 231, 204, 291, 167)
            g.DrawLine(gRedPen, 150, 204, 231, 204)
        End If
        If SynValve6.Visible Then
            g.DrawLine(gRedPen, 620, 192, 720, 192)
            g.DrawLine(gRedPen, 580, 167, 620, 192)
        End If

        gRedPen.Dispose()
        'Heater/chiller
        gRedPen = New Pen(System.Drawing.Color.Black, 3)
        g.DrawLine(gRedPen, 100, 305, 278, 305)
        g.DrawLine(gRedPen, 100, 403, 278, 403)
        ' The extra vertical heater/chiller line applies only to type 0 units, read through
        ' UnitNumber.
        If UnitIni(UnitNumber).UnitType = 0 Then
            g.DrawLine(gRedPen, 165, 320, 165, 404)
        End If
        gRedPen.Dispose()
        gBluePen.Dispose()
        gPen.Dispose()
    End Sub

    ''' <summary>
    ''' SynDisplay1's CtrlClick is routed to this handler, which opens that gauge's loop like the
    ''' other gauge handlers.
    ''' </summary>
    Private Sub SynDisplay1_CtrlClick1(ByVal sender As Object) Handles SynDisplay1.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    ''' <summary>
    ''' The motor picture opens the loop bound to SynDisplay7.
    ''' </summary>
    Private Sub picMotor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMotor.Click
        MainForm.CallGaugeScreen(SynDisplay7.LpNum)
    End Sub
    Private Sub picMotorOn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MainForm.CallGaugeScreen(SynDisplay7.LpNum)
    End Sub
    ''' <summary>
    ''' Pump pictures P1, P2 and P3 open the loops bound to SynDisplay13, SynDisplay14 and
    ''' SynDisplay15 in turn; an unbound gauge passes -1.
    ''' </summary>
    Private Sub picP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picP1.Click
        MainForm.CallGaugeScreen(SynDisplay13.LpNum)
    End Sub

    Private Sub picP1On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MainForm.CallGaugeScreen(SynDisplay13.LpNum)
    End Sub

    Private Sub picP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picP2.Click
        MainForm.CallGaugeScreen(SynDisplay14.LpNum)
    End Sub

    Private Sub picP2On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MainForm.CallGaugeScreen(SynDisplay14.LpNum)
    End Sub

    Private Sub picP3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picP3.Click
        MainForm.CallGaugeScreen(SynDisplay15.LpNum)
    End Sub

    Private Sub picP3On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MainForm.CallGaugeScreen(SynDisplay15.LpNum)
    End Sub

    ''' <summary>
    ''' Every valve opens the same sterilise screen; the clicked valve is not passed on.
    ''' </summary>
    Private Sub SynValve1_CtrlClick(ByVal sender As Object) Handles SynValve1.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub SynValve4_CtrlClick(ByVal sender As Object) Handles SynValve4.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub SynValve2_CtrlClick(ByVal sender As Object) Handles SynValve2.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub SynValve3_CtrlClick(ByVal sender As Object) Handles SynValve3.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub SynValve5_CtrlClick(ByVal sender As Object) Handles SynValve5.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub
    Private Sub SynValve6_CtrlClick(ByVal sender As Object) Handles SynValve6.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub SynDisplay7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynDisplay7.Load

    End Sub

    Private Sub picMotor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMotor.Paint

    End Sub

    Private Sub SynValve4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynValve4.Load

    End Sub

    ''' <summary>
    ''' Red only when Tag is exactly "Off"; any other value, including an unset Tag before the first
    ''' update, draws green. UpdateForm sets the Tag and then calls Refresh to trigger this handler.
    ''' </summary>
    Private Sub picP1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picP1.Paint
        Dim g As Graphics = e.Graphics
        Dim gPen As System.Drawing.Pen = New Pen(System.Drawing.Color.Black, 1)
        Dim FillBrush As System.Drawing.Brush

        If picP1.Tag = "Off" Then
            FillBrush = New SolidBrush(System.Drawing.Color.Red)
        Else
            FillBrush = New SolidBrush(System.Drawing.Color.LimeGreen)
        End If

        g.FillEllipse(FillBrush, 11, 7, 30, 30)
        g.DrawEllipse(gPen, 11, 7, 30, 30)
        FillBrush.Dispose()
        gPen.Dispose()
    End Sub

    Private Sub picP2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picP2.Paint
        Dim g As Graphics = e.Graphics
        Dim gPen As System.Drawing.Pen = New Pen(System.Drawing.Color.Black, 1)
        Dim FillBrush As System.Drawing.Brush

        If picP2.Tag = "Off" Then
            FillBrush = New SolidBrush(System.Drawing.Color.Red)
        Else
            FillBrush = New SolidBrush(System.Drawing.Color.LimeGreen)
        End If

        g.FillEllipse(FillBrush, 11, 7, 30, 30)
        g.DrawEllipse(gPen, 11, 7, 30, 30)
        FillBrush.Dispose()
        gPen.Dispose()
    End Sub

    Private Sub picP3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picP3.Paint
        Dim g As Graphics = e.Graphics
        Dim gPen As System.Drawing.Pen = New Pen(System.Drawing.Color.Black, 1)
        Dim FillBrush As System.Drawing.Brush

        If picP3.Tag = "Off" Then
            FillBrush = New SolidBrush(System.Drawing.Color.Red)
        Else
            FillBrush = New SolidBrush(System.Drawing.Color.LimeGreen)
        End If

        g.FillEllipse(FillBrush, 11, 7, 30, 30)
        g.DrawEllipse(gPen, 11, 7, 30, 30)
        FillBrush.Dispose()
        gPen.Dispose()
    End Sub

    Private Sub picMotor_BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMotor.BackgroundImageChanged


    End Sub

    ''' <summary>
    ''' Both heater labels lead to the sterilise screen rather than to a gauge.
    ''' </summary>
    Private Sub lblHtrL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHtrL.Click
        MainForm.CallSterilizeScreen()
    End Sub


    Private Sub lblHtrR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHtrR.Click
        MainForm.CallSterilizeScreen()
    End Sub

    ''' <summary>
    ''' Only on type 1 units, a click strictly inside x 461–483 and y 159–181 opens the sterilise
    ''' screen. That area covers the box Paint draws at 463,160 for SynDisplay16.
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
    ''' Repeats UpdateForm's search for the first loop whose name starts with "TEMP" and opens its
    ''' gauge. If no such loop exists, LpNum stays -1 and the click does nothing.
    ''' </summary>
    Private Sub lblB310Htr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblB310Htr.Click
        Dim i As Integer
        Dim LpNum As Integer
        Dim j As Integer

        LpNum = -1
        i = 0
        Do While i < 32
            Dim ucLpName As String
            ucLpName = UCase(goLoops(Unit, i).LpName)
            If InStr(ucLpName, "TEMP") = 1 Then
                j = Unit
                LpNum = i
                Exit Do
            End If
            i = i + 1
        Loop

        If LpNum >= 0 And LpNum < 32 Then
            MainForm.CallGaugeScreen(LpNum)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same TEMP loop search and behaviour as the heater label click.
    ''' </summary>
    Private Sub pic3Way_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic3Way.Click
        Dim i As Integer
        Dim LpNum As Integer
        Dim j As Integer

        LpNum = -1
        i = 0
        Do While i < 32
            Dim ucLpName As String
            ucLpName = UCase(goLoops(Unit, i).LpName)
            If InStr(ucLpName, "TEMP") = 1 Then
                j = Unit
                LpNum = i
                Exit Do
            End If
            i = i + 1
        Loop

        If LpNum >= 0 And LpNum < 32 Then
            MainForm.CallGaugeScreen(LpNum)
        End If
    End Sub

    ''' <summary>
    ''' The Tag is treated as a loop index and compared numerically through late binding. Only
    ''' values 0 to 31 open the gauge screen.
    ''' </summary>
    Private Sub picTMFCAir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTMFCAir.Click
        If (picTMFCAir.Tag >= 0 And picTMFCAir.Tag < 32) Then
            MainForm.CallGaugeScreen(picTMFCAir.Tag)
        End If
    End Sub

    Private Sub picTMFCCO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTMFCCO2.Click
        If (picTMFCCO2.Tag >= 0 And picTMFCCO2.Tag < 32) Then
            MainForm.CallGaugeScreen(picTMFCCO2.Tag)
        End If
    End Sub

    Private Sub picTMFCGasFlo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTMFCGasFlo.Click
        If (picTMFCGasFlo.Tag >= 0 And picTMFCGasFlo.Tag < 32) Then
            MainForm.CallGaugeScreen(picTMFCGasFlo.Tag)
        End If
    End Sub

    Private Sub picTMFCN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTMFCN2.Click
        If (picTMFCN2.Tag >= 0 And picTMFCN2.Tag < 32) Then
            MainForm.CallGaugeScreen(picTMFCN2.Tag)
        End If
    End Sub

    Private Sub picTMFCO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTMFCO2.Click
        If (picTMFCO2.Tag >= 0 And picTMFCO2.Tag < 32) Then
            MainForm.CallGaugeScreen(picTMFCO2.Tag)
        End If
    End Sub

    ''' <summary>
    ''' Animates the agitator. Toggle advances 1, 2, 3, 0, so a full cycle of the four images takes
    ''' four ticks. The shaft stays on the first image whenever the loop's output is 0.1 or less.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If Timer2Flag Then Exit Sub
        Timer2Flag = True

        Try
            Dim objLoop As Object

            Toggle = Toggle + 1
            If Toggle >= 4 Then
                Toggle = 0
            End If

            ' Every control on the form is scanned for Tag "Agit", and its Unit and LpNum are read
            ' by late binding, so the tagged control must expose those members. An unbound -1
            ' index or a missing member throws; the Catch ends the scan for this tick.
            For Each objLoop In Me.Controls
                If objLoop.Tag = "Agit" Then
                    Dim LpNum As Integer, j As Integer
                    j = objLoop.Unit
                    LpNum = objLoop.LpNum
                    If goLoops(j, LpNum).OutPercent > 0.1 Then
                        picMotor.Tag = "On"
                        If Toggle = 1 Then
                            Me.picSynoptic.Image = picAN2.Image
                        ElseIf Toggle = 2 Then
                            Me.picSynoptic.Image = picAN3.Image
                        ElseIf Toggle = 3 Then
                            Me.picSynoptic.Image = picAN4.Image
                        Else
                            Me.picSynoptic.Image = picAn1.Image
                        End If
                    Else
                        picMotor.Tag = "Off"
                        Me.picSynoptic.Image = picAn1.Image
                    End If
                End If
            Next

        Catch exc As Exception

        End Try

        ' Clearing the flag after the Try, not in a Finally, still runs on every path, because the
        ' Catch handles any exception.
        Timer2Flag = False
    End Sub
    ''' <summary>
    ''' Stops both timers whenever the form is hidden, so no updates run in the background; the
    ''' Activated handler starts them again.
    ''' </summary>
    Private Sub frmSynoptic_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then
            Timer1.Stop()
            Timer2.Stop()
            Timer1.Enabled = False
            Timer2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each activation rebinds all controls to the current UnitNumber and runs one update at once,
    ''' so values appear before the first tick. Only then are the timers started.
    ''' </summary>
    Private Sub frmSynoptic_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ChangeUnitUpdate(UnitNumber)
        UpdateForm()
        Timer1.Enabled = True
        Timer2.Enabled = True
        Timer1.Start()
        Timer2.Start()
    End Sub
End Class
