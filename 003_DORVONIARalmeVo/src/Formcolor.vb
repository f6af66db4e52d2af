Imports DORVONIA.modConstants
Imports DORVONIA.Module1
Imports B310CTRL

Partial Public Class Formcolor
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' FillTable reaches the row controls only through GetButton and the Get...Label helpers, by
    ''' row index 0 to 9. Which button or label belongs to which row therefore depends on those
    ''' helpers, not on the number in the control's name.
    ''' </summary>
    Friend WithEvents lblPV8 As System.Windows.Forms.Label
    Friend WithEvents lblCas1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblSP10 As System.Windows.Forms.Label
    Public Event OpenHardware As OpenHardwareEventHandler
    Friend WithEvents lblPV7 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblPV6 As System.Windows.Forms.Label
    Friend WithEvents lblPV9 As System.Windows.Forms.Label
    Friend WithEvents lblPV5 As System.Windows.Forms.Label
    Friend WithEvents lblPV4 As System.Windows.Forms.Label
    Friend WithEvents lblSP9 As System.Windows.Forms.Label
    Friend WithEvents lblPV3 As System.Windows.Forms.Label
    Friend WithEvents lblPV2 As System.Windows.Forms.Label
    Friend WithEvents lblPV1 As System.Windows.Forms.Label
    Friend WithEvents lblUN1 As System.Windows.Forms.Label
    Friend WithEvents lblCas2 As System.Windows.Forms.Label
    Friend WithEvents btn10 As System.Windows.Forms.Button
    Friend WithEvents lblCas10 As System.Windows.Forms.Label
    Friend WithEvents lblCas3 As System.Windows.Forms.Label
    Friend WithEvents btn9 As System.Windows.Forms.Button
    Friend WithEvents btn8 As System.Windows.Forms.Button
    Friend WithEvents lblCas9 As System.Windows.Forms.Label
    Friend WithEvents btn7 As System.Windows.Forms.Button
    Friend WithEvents lblCas8 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents lblCas7 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents lblPV10 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents lblCas6 As System.Windows.Forms.Label
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents lblSP1 As System.Windows.Forms.Label
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents lblSP2 As System.Windows.Forms.Label
    Friend WithEvents lblSP7 As System.Windows.Forms.Label
    Friend WithEvents lblSP3 As System.Windows.Forms.Label
    Friend WithEvents lblSP4 As System.Windows.Forms.Label
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents lblCas5 As System.Windows.Forms.Label
    Friend WithEvents lblSP8 As System.Windows.Forms.Label
    Friend WithEvents lblSP5 As System.Windows.Forms.Label
    Friend WithEvents btn6 As System.Windows.Forms.Button
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btn5 As System.Windows.Forms.Button
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents lblCas4 As System.Windows.Forms.Label
    Friend WithEvents lblSP6 As System.Windows.Forms.Label
    Friend WithEvents btn3 As System.Windows.Forms.Button
#End Region


    ''' <summary>
    ''' Counter that starts at zero; it is not read or changed in the code here.
    ''' </summary>
    Dim iClk As Integer = 0

    ''' <summary>
    ''' Cleared in the constructor after InitializeComponent, so the form always starts with this
    ''' flag False.
    ''' </summary>
    Dim TimerFlag As Boolean

    ''' <summary>
    ''' Button colour pairs are taken from the shared module constants when the form is created:
    ''' normal, selected and a fixed red-on-white pair for alarms.
    ''' </summary>
    Dim clrCmdBack = clrInnerButtonBack
    Dim clrCmdFore = clrInnerButtonFore
    Dim clrCmdSelBack = clrInnerButtonSelBack
    Dim clrcmdSelFore = clrInnerButtonSelFore
    Dim clrAlmCmdBack = Color.Red
    Dim clrAlmCmdFore = Color.White

    ''' <summary>
    ''' Working list per unit: the first index is the unit (0 to 3) and the second is a packed slot
    ''' (0 to 31). FillLoops fills the slots from the front with the supported, active loops, and
    ''' FillTable reads ten consecutive slots from it.
    ''' </summary>
    Dim Loops(3, 31) As stlp

    ''' <summary>
    ''' First list slot shown in the top row. FillTable clamps it to 0..22 before use, so a bad
    ''' value scrolls to an end instead of indexing past slot 31.
    ''' </summary>
    Dim iRec As Integer

    Dim iPnl As Integer = 0

    ''' <summary>
    ''' Number of slots FillLoops filled for the last unit it processed. Slots from this index up to
    ''' 31 are inactive, so FillTable shows them as blank rows.
    ''' </summary>
    Dim iNumDispLps As Integer

    ''' <summary>
    ''' Paints the ten visible rows from Loops for one unit, starting at slot iRec. Call FillLoops
    ''' for the unit first, because a row is drawn or blanked by the Active flags FillLoops sets.
    ''' Each control's Tag is set to the loop number for a filled row and to 255 for a blank row.
    ''' </summary>
    Sub FillTable(ByVal iunit As Integer)
        Dim n As Integer
        Dim i As Integer
        Dim evbuf As Integer
        Dim ERxStRec As Integer
        ERxStRec = 0
        Dim RecNo As Integer
        Dim ERecNo As Integer
        Dim TempVal As Double
        Dim Tlabel As Label
        Dim ovbutton As Button
        Dim ERes As Integer
        Dim STemp As String = ""
        Dim ESTemp As String = ""

        RecNo = 0
        ERecNo = 0

        ERecNo = iRec

        ' The clamp keeps the highest slot read, n + ERecNo, at most 9 + 22 = 31, the last index
        ' of Loops. For example, iRec = 30 becomes 22, and the page shows slots 22 to 31.
        If ERecNo < 0 Then ERecNo = 0
        If ERecNo > 22 Then ERecNo = 22
        For n = 0 To 9 Step +1

            ' A row is blanked when its slot is inactive or when the whole unit's controller is
            ' inactive. If the controller is inactive, all ten rows go blank whatever the slots
            ' hold.
            If Not (Loops(iunit, n + ERecNo).Active) Or Not (objController(iunit).Active) Then

                ' Blanked controls get Tag 255 instead of a loop number, so a row with no loop can
                ' be told apart from a loop row by its Tag.
                ovbutton = GetButton(n)
                If Not (ovbutton Is Nothing) Then
                    ovbutton.Text = ""
                    ovbutton.Tag = 255
                End If

                ERes = 26
                Tlabel = GetPVLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ""
                    Tlabel.Tag = 255
                End If

                ERes = 27
                Tlabel = GetSPLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ""
                    Tlabel.Tag = 255
                End If

                ERes = 28

                ERes = 29
                Tlabel = GetOULabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ""
                    Tlabel.Tag = 255
                End If

                ERes = 30
                Tlabel = GetCMLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ""
                    Tlabel.Tag = 255
                End If

                ERes = 31
                Tlabel = GetUNLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ""
                    Tlabel.Tag = 255
                End If

                ERes = 32
                Tlabel = GetCasLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ""
                    Tlabel.Tag = 255
                End If

            Else

                ' A supervisory shutdown takes priority: the mode column shows "ShutDn" and the
                ' control mode is not looked at.
                If Loops(iunit, n + ERecNo).ShutDn Then
                    STemp = "ShutDn"
                Else
                    ' Turns the numeric control mode into the text for the mode column. Several
                    ' codes share a text; for example, 1 and 11 both show "Auto", and 9, 10 and 14
                    ' show "3 Gas". Any code outside 0 to 18 shows "Off".
                    Select Case Loops(iunit, n + ERecNo).ControlMode
                        Case 0
                            STemp = "Off   "
                        Case 1
                            STemp = "Auto  "
                        Case 2
                            STemp = "Manual"
                        Case 3
                            STemp = "Foam"
                        Case 4
                            STemp = "Lv2 Wet"
                        Case 5
                            STemp = "Lv3 Dry"
                        Case 6
                            STemp = "O2 Enrh"
                        Case 7
                            STemp = "4 Gas "
                        Case 8
                            ' The SPRG text comes from the resource lookup rather than a literal,
                            ' as it does for codes 17 and 18.
                            STemp = RM.Rs("SPRG")
                        Case 9
                            STemp = "3 Gas "
                            ' For a loop of type 5, some gas and SPRG modes show "Off" when the
                            ' loop's output device matches the listed value. For example, mode 9
                            ' with OutADev 0 shows "Off", while mode 9 with OutADev 1 still shows
                            ' "3 Gas".
                            If Loops(iunit, n + ERecNo).LoopType = 5 And Loops(iunit, n + ERecNo).OutADev = 0 Then STemp = "Off   "
                        Case 10
                            STemp = "3 Gas "
                            If Loops(iunit, n + ERecNo).LoopType = 5 And Loops(iunit, n + ERecNo).OutADev = 1 Then STemp = "Off   "
                        Case 11
                            STemp = "Auto  "
                        Case 12
                            STemp = "Lv2 Dry"
                        Case 13
                            STemp = "Lv3 Wet"
                        Case 14
                            STemp = "3 Gas "
                            If Loops(iunit, n + ERecNo).LoopType = 5 And Loops(iunit, n + ERecNo).OutADev = 1 Then STemp = "Off   "
                        Case 15
                            STemp = "Mix   "
                        Case 16
                            STemp = "2 Gas "
                            ' Mode 16 on a type 5 loop shows "Off" for either output device 0 or
                            ' 3. For any other device it shows "2 Gas".
                            If Loops(iunit, n + ERecNo).LoopType = 5 And (Loops(iunit, n + ERecNo).OutADev = 0 Or _
                                Loops(iunit, n + ERecNo).OutADev = 3) Then STemp = "Off   "
                        Case 17
                            STemp = RM.Rs("SPRG")
                            If Loops(iunit, n + ERecNo).LoopType = 5 And Loops(iunit, n + ERecNo).OutADev = 0 Then STemp = "Off   "
                        Case 18
                            STemp = RM.Rs("SPRG")
                            If Loops(iunit, n + ERecNo).LoopType = 5 And Loops(iunit, n + ERecNo).OutADev = 1 Then STemp = "Off   "
                        Case Else
                            STemp = "Off   "
                    End Select
                End If

                ERes = 23

                ERes = 24

                ' A CascadeFrom of -1 means this loop takes no cascade input. The column then
                ' reads "None", unless some loop of the unit cascades from this loop's number, in
                ' which case it reads "Source".
                If Loops(iunit, n + ERecNo).CascadeFrom = -1 Then
                    ESTemp = "None"
                    For i = 0 To 31 Step +1
                        ' The scan covers all 32 raw loops in goLoops, not just the filtered list,
                        ' so a filtered-out or inactive loop that cascades from this one still
                        ' makes it show "Source".
                        If Not (goLoops(iunit, i) Is Nothing) AndAlso goLoops(iunit, i).CascadeFrom = Loops(iunit, n + ERecNo).LpNumber Then ESTemp = "Source"
                    Next
                Else
                    ' For a cascaded loop, the source loop's name is looked up in goLoops under
                    ' UnitNumber, with CascadeFrom as the raw loop index, not under the iunit
                    ' argument.
                    ESTemp = goLoops(UnitNumber, Loops(iunit, n + ERecNo).CascadeFrom).LpName
                End If

                ERes = 25
                ovbutton = GetButton(n)
                If Not (ovbutton Is Nothing) Then
                    ' The button shows the loop name, and its Tag holds the loop number as a
                    ' string, the same Tag given to every label in the row.
                    ovbutton.Text = Loops(iunit, n + ERecNo).LpName
                    ovbutton.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ERes = 26
                Tlabel = GetPVLabel(n)
                If Not (Tlabel Is Nothing) Then
                    ' PV and setpoint are formatted by FormatDecimal, which is given the unit and
                    ' loop number as well as the value. The decimals can therefore differ from
                    ' loop to loop.
                    Tlabel.Text = FormatDecimal(UnitNumber, Loops(iunit, n + ERecNo).LpNumber, Loops(iunit, n + ERecNo).CurrVal)
                    Tlabel.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ERes = 27
                Tlabel = GetSPLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = FormatDecimal(UnitNumber, Loops(iunit, n + ERecNo).LpNumber, Loops(iunit, n + ERecNo).Setpoint)
                    Tlabel.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ERes = 28

                ERes = 29
                Tlabel = GetOULabel(n)
                If Not (Tlabel Is Nothing) Then
                    ' Output percent always has one decimal and at least one integer digit. For
                    ' example, 45.67 shows as "45.7" and 0.04 as "0.0".
                    Tlabel.Text = Format(Loops(iunit, n + ERecNo).Outpercent, "##0.0")
                    Tlabel.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ERes = 30
                Tlabel = GetCMLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = STemp
                    Tlabel.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ERes = 31
                Tlabel = GetUNLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = Loops(iunit, n + ERecNo).Units
                    Tlabel.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ERes = 32
                Tlabel = GetCasLabel(n)
                If Not (Tlabel Is Nothing) Then
                    Tlabel.Text = ESTemp
                    Tlabel.Tag = CStr(Loops(iunit, n + ERecNo).LpNumber)
                End If

                ' Called once for every filled row on each refresh, and never for blank rows.
                SetAlarmButton(iunit)

            End If
        Next
    End Sub

    '************************************************************************************************
    ' routine to populate the Loops
    '************************************************************************************************
    Sub FillLoops(ByVal iunit As Object)
        ' FillLoops rebuilds the packed list for one unit from goLoops. It keeps only active loops
        ' that are not analog inputs, not SPDoNotUse and not untyped. It also drops PIDBatch loops
        ' on output device 1 in Fermentation mode, and integrators whose output device is not 4.
        ' Survivors are copied in order to slots 0, 1, 2 and so on.
        Dim iStart As Integer
        Dim iLstRec As Integer

        Dim n As Integer

        iLstRec = 0

        ' Every slot is cleared first, so slots left over from an earlier, longer list read as
        ' inactive and are blanked by FillTable.
        For n = 0 To 31 Step +1
            Loops(iunit, n).Active = False
            Loops(iunit, n).LoopType = -1
        Next

        For n = 0 To 31 Step +1
            If goLoops(iunit, n) Is Nothing Then
            Else
                '  filter out the loops we don't or won't support.  Analog Input (type 2) and Alarm Set Points (type 10)
                '  are the ones removed at this time.
                If goLoops(iunit, n).LoopType = clsB310Loop.LpType.AnalogIn Or _
                   goLoops(iunit, n).LoopType = clsB310Loop.LpType.SPDoNotUse Or _
                   goLoops(iunit, n).LoopType = -1 Then
                Else
                    '  filter out the user selected loops
                    If UnitIni(iunit).ControlMode = "Fermentation" And goLoops(iunit, n).LoopType = clsB310Loop.LpType.PIDBatch And goLoops(iunit, n).OutputADevice = 1 Then
                        ' do nothing
                    ElseIf goLoops(iunit, n).LoopType = clsB310Loop.LpType.Intergrator And Not (goLoops(iunit, n).OutputADevice = 4) Then
                        ' do nothing
                    Else
                        ' Example: if only raw loops 0, 3 and 5 pass the filters, they land in
                        ' slots 0, 1 and 2, and iNumDispLps becomes 3.
                        If goLoops(iunit, n).Active Then
                            Loops(iunit, iLstRec).LoopType = goLoops(iunit, n).LoopType
                            Loops(iunit, iLstRec).Active = goLoops(iunit, n).Active
                            Loops(iunit, iLstRec).LpNumber = goLoops(iunit, n).LpNumber
                            Loops(iunit, iLstRec).LpName = goLoops(iunit, n).LpName
                            ' The loop named "OvlAir" is shown as "OvlMix". Only the displayed
                            ' copy is renamed; goLoops keeps the original name.
                            If Loops(iunit, iLstRec).LpName = "OvlAir" Then Loops(iunit, iLstRec).LpName = "OvlMix"
                            Loops(iunit, iLstRec).ControlMode = goLoops(iunit, n).ControlMode
                            Loops(iunit, iLstRec).InputDevice = goLoops(iunit, n).InputDevice
                            Loops(iunit, iLstRec).InputModule = goLoops(iunit, n).InputModule
                            Loops(iunit, iLstRec).InputType = goLoops(iunit, n).InputType
                            Loops(iunit, iLstRec).Units = goLoops(iunit, n).Units
                            ' The copy is a snapshot: PV, setpoint, output and shutdown state
                            ' shown by FillTable are only as current as the last FillLoops call.
                            Loops(iunit, iLstRec).CurrVal = goLoops(iunit, n).CurrValue
                            Loops(iunit, iLstRec).Setpoint = goLoops(iunit, n).SetPoint
                            Loops(iunit, iLstRec).Outpercent = goLoops(iunit, n).OutPercent
                            Loops(iunit, iLstRec).CascadeFrom = goLoops(iunit, n).CascadeFrom
                            Loops(iunit, iLstRec).OutADev = goLoops(iunit, n).OutputADevice
                            Loops(iunit, iLstRec).ShutDn = goLoops(iunit, n).SupvShutDown
                            iLstRec = iLstRec + 1
                        End If
                    End If
                End If
            End If
        Next

        ' The count is stored for the whole form rather than per unit. It reflects the unit passed
        ' to the most recent call.
        iNumDispLps = iLstRec

    End Sub


    ''' <summary>
    ''' Builds the form's controls, then starts with TimerFlag cleared.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        TimerFlag = False

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's component container is released only on an explicit dispose, not during
        ' finalization. The base form is then always disposed.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer



End Class
