' Shows and edits a four-gas overlay mix for one unit. Four consecutive goLoops entries, starting
' at LoopNum, hold the air, O2, N2 and CO2 setpoints as percentages. The caller sets UnitNum and
' LoopNum before the form loads; Load then sets captions, fills the boxes from the loop objects
' and colors the mode buttons. The Off, Manual, 4-gas and wash buttons and the wash list each put
' all four loops in one control mode through ChangeControlMode, and SetCtrlButtons repaints to
' match. Gas boxes open a frmInNumber dialog, cap the entry so the non-air gases total at most
' 100, and send that gas and the air remainder through ChangeSetPoint, while Timer1 re-runs
' FillTextBoxes while the form is active.
Option Strict Off
Option Explicit On
Partial Public Class frmOvrly
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Only the designer setup runs here; no loop data is read until Load, after UnitNum and
    ''' LoopNum have been set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
#End Region

    ''' <summary>
    ''' Index of the air loop in goLoops for this unit; the code uses the next three indexes, +1, +2
    ''' and +3, for O2, N2 and CO2.
    ''' </summary>
    Private m_Loop As Integer
    ''' <summary>
    ''' Unit index, used as the first goLoops subscript and as the UnitIni index.
    ''' </summary>
    Private m_Unit As Integer
    ''' <summary>
    ''' Percentages cached by the last FillTextBoxes call or edit; the edit handlers check a new
    ''' entry against these cached values rather than rereading the loops.
    ''' </summary>
    Private m_Air As Single
    Private m_O2 As Single
    Private m_N2 As Single
    Private m_CO2 As Single

    ''' <summary>
    ''' Closes the overlay and has the main form change to screen 0.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        Me.Close()
        Globals.MainForm.ChangeScreen(0)
    End Sub

    ''' <summary>
    ''' Must be set before the form is shown, because Load reads goLoops at this index and the three
    ''' after it.
    ''' </summary>
    Public Property LoopNum() As Integer
        Get
            LoopNum = m_Loop
        End Get
        Set(ByVal Value As Integer)
            m_Loop = Value
        End Set
    End Property

    ''' <summary>
    ''' Like LoopNum, this must be set before Load runs.
    ''' </summary>
    Public Property UnitNum() As Integer
        Get
            UnitNum = m_Unit
        End Get
        Set(ByVal Value As Integer)
            m_Unit = Value
        End Set
    End Property

    Private Sub frmOvrly_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        PositionScreen(Me)
        ' The PWM period label and box appear only while MaintModeTimer is above zero, so outside
        ' that case the period can't be edited from this form.
        If MaintModeTimer > 0 Then
            Label2.Visible = True
            txtPWMPer.Visible = True
        Else
            Label2.Visible = False
            txtPWMPer.Visible = False
        End If

        Label1.Text = RM.Rs("OVGM")
        GroupBox1.Text = RM.Rs("MXPCT")
        GroupBox2.Text = RM.Rs("CM")
        GroupBox3.Text = RM.Rs("STGS")
        Label2.Text = RM.Rs("PWM")
        Label3.Text = RM.Rs("MXCO2")
        Label4.Text = RM.Rs("AIR")
        Label5.Text = RM.Rs("O2")
        Label6.Text = RM.Rs("N2")
        Label7.Text = RM.Rs("CO2")
        cmdOff.Text = RM.Rs("OFF")
        cmdManual.Text = RM.Rs("MAN")
        cmd4Gas.Text = RM.Rs("4GAS")
        cmdWash.Text = RM.Rs("WASH")

        ' The order of these four items matters: SetCtrlButtons selects index 0 to 3 for
        ' CM_WET_ON, CM_LVL2_DRY, CM_LVL3_WET and CM_WET_OFF, and cmbWshAssgn_SelectedIndexChanged
        ' maps the indexes back the same way, so reordering the items breaks both.
        With cmbWshAssgn
            .Items.Clear()
            .Items.Add(RM.Rs("FOAM"))
            .Items.Add(RM.Rs("LV2W"))
            .Items.Add(RM.Rs("LV3W"))
            .Items.Add(RM.Rs("SPOF"))
        End With

        ' FillTextBoxes also trims the stored setpoints, so the cached percentage fields hold
        ' valid values before any edit handler reads them.
        FillTextBoxes()
        SetCtrlButtons()

    End Sub
    ''' <summary>
    ''' Reads the four setpoints in a fixed priority, CO2 first, then O2, then N2, trimming each so
    ''' the running total stays at or below 100, and gives air whatever remains. Trimmed values are
    ''' written straight back to the loop objects, not through ChangeSetPoint. Example: CO2 30, O2
    ''' 80 and N2 10 give O2 70 (30 + 80 &gt; 100), N2 0 (10 + 70 + 30 &gt; 100) and air 0; CO2 5,
    ''' O2 20 and N2 50 are kept as they are and air becomes 25.
    ''' </summary>
    Private Sub FillTextBoxes()
        'CO2 First
        m_CO2 = goLoops(m_Unit, m_Loop + 3).SetPoint
        If m_CO2 > 100 Then
            m_CO2 = 100
            goLoops(m_Unit, m_Loop + 3).SetPoint = 100.0#
        End If
        txtCO2.Text = Format(m_CO2, "##0.0")
        'O2 Second
        m_O2 = goLoops(m_Unit, m_Loop + 1).SetPoint
        If m_O2 + m_CO2 > 100 Then
            m_O2 = 100 - m_CO2
            goLoops(m_Unit, m_Loop + 1).SetPoint = m_O2
        End If
        txtO2.Text = Format(m_O2, "##0.0")
        'N2 Third
        m_N2 = goLoops(m_Unit, m_Loop + 2).SetPoint
        If m_N2 + m_O2 + m_CO2 > 100 Then
            m_N2 = 100 - m_O2 - m_CO2
            goLoops(m_Unit, m_Loop + 2).SetPoint = m_N2
        End If
        txtN2.Text = Format(m_N2, "##0.0")
        'air gets the rest
        m_Air = 100 - m_O2 - m_CO2 - m_N2
        ' Air is written back on each call, Timer1 ticks included, so after every refresh its loop
        ' holds the remainder of the three values just read.
        goLoops(m_Unit, m_Loop).SetPoint = m_Air
        txtAir.Text = Format(m_Air, "##0.0")

        'Max CO2 from loop is stored in the ouput mult variable
        txtMaxCO2.Text = Format(goLoops(m_Unit, m_Loop + 3).OutputMult, "##0.0")
        'Period is stored in millisec.  We show seconds
        txtPWMPer.Text = Format(goLoops(m_Unit, m_Loop).PWMPeriod \ 1000, "####0")
    End Sub

    ''' <summary>
    ''' Hides the 4-gas button in Fermentation control mode, then colors the buttons from the air
    ''' loop's mode: Off shows red when active, any other active mode shows LimeGreen, and the
    ''' remaining buttons are blue. Only CM_AUTO turns the O2, N2 and CO2 boxes white, which matches
    ''' the edit handlers that return unless the air loop is in CM_AUTO. Air stays gray because it
    ''' is always derived. A mode that is not listed in the Select leaves the colors as they were.
    ''' </summary>
    Private Sub SetCtrlButtons()
        Dim lval As String

        'Show the 4-gas button depending on control mode
        lval = UnitIni(m_Unit).ControlMode
        ' In Fermentation control mode 4-gas is not offered. If the air loop is still in 4-gas,
        ' all four loops are set off, as Off does, so the buttons below do not show a hidden
        ' mode.
        If lval = "Fermentation" Then
            cmd4Gas.Visible = False
            If goLoops(m_Unit, m_Loop).ControlMode = B310CTRL.clsB310Loop.ContMode.CM_4GAS Then
                ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_OFF)
                ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_OFF)
                ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_OFF)
                ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_OFF)
            End If
        Else
            cmd4Gas.Visible = True
        End If

        ' Only the air loop's mode is checked; every mode button and the wash list set all four
        ' loops together, so the air loop stands for the group.
        Select Case goLoops(m_Unit, m_Loop).ControlMode
            Case B310CTRL.clsB310Loop.ContMode.CM_OFF
                cmdOff.BackColor = Color.Red
                cmdManual.BackColor = Color.Blue
                cmdWash.BackColor = Color.Blue
                cmd4Gas.BackColor = Color.Blue
                cmbWshAssgn.Visible = False
                'Gray the text boxes since we are off
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.LightGray
                txtN2.BackColor = Color.LightGray
                txtCO2.BackColor = Color.LightGray
            Case B310CTRL.clsB310Loop.ContMode.CM_4GAS
                cmdOff.BackColor = Color.Blue
                cmdManual.BackColor = Color.Blue
                cmdWash.BackColor = Color.Blue
                cmd4Gas.BackColor = Color.LimeGreen
                cmbWshAssgn.Visible = False
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.LightGray
                txtN2.BackColor = Color.LightGray
                txtCO2.BackColor = Color.LightGray
            Case B310CTRL.clsB310Loop.ContMode.CM_AUTO
                cmdOff.BackColor = Color.Blue
                cmdManual.BackColor = Color.LimeGreen
                cmdWash.BackColor = Color.Blue
                cmd4Gas.BackColor = Color.Blue
                cmbWshAssgn.Visible = False
                'Setpoints can be changed when in automatic
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.White
                txtN2.BackColor = Color.White
                txtCO2.BackColor = Color.White

            Case B310CTRL.clsB310Loop.ContMode.CM_WET_ON
                cmdOff.BackColor = Color.Blue
                cmdManual.BackColor = Color.Blue
                cmdWash.BackColor = Color.LimeGreen
                cmd4Gas.BackColor = Color.Blue
                cmbWshAssgn.Visible = True
                ' Setting SelectedIndex here raises cmbWshAssgn_SelectedIndexChanged when the
                ' index changes, which applies the matching wash mode to all four loops again.
                cmbWshAssgn.SelectedIndex = 0
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.LightGray
                txtN2.BackColor = Color.LightGray
                txtCO2.BackColor = Color.LightGray
            Case B310CTRL.clsB310Loop.ContMode.CM_LVL2_DRY
                cmdOff.BackColor = Color.Blue
                cmdManual.BackColor = Color.Blue
                cmdWash.BackColor = Color.LimeGreen
                cmd4Gas.BackColor = Color.Blue
                cmbWshAssgn.Visible = True
                cmbWshAssgn.SelectedIndex = 1
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.LightGray
                txtN2.BackColor = Color.LightGray
                txtCO2.BackColor = Color.LightGray
            Case B310CTRL.clsB310Loop.ContMode.CM_LVL3_WET
                cmdOff.BackColor = Color.Blue
                cmdManual.BackColor = Color.Blue
                cmdWash.BackColor = Color.LimeGreen
                cmd4Gas.BackColor = Color.Blue
                cmbWshAssgn.Visible = True
                cmbWshAssgn.SelectedIndex = 2
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.LightGray
                txtN2.BackColor = Color.LightGray
                txtCO2.BackColor = Color.LightGray
            Case B310CTRL.clsB310Loop.ContMode.CM_WET_OFF
                cmdOff.BackColor = Color.Blue
                cmdManual.BackColor = Color.Blue
                cmdWash.BackColor = Color.LimeGreen
                cmd4Gas.BackColor = Color.Blue
                cmbWshAssgn.Visible = True
                cmbWshAssgn.SelectedIndex = 3
                txtAir.BackColor = Color.LightGray
                txtO2.BackColor = Color.LightGray
                txtN2.BackColor = Color.LightGray
                txtCO2.BackColor = Color.LightGray
        End Select

    End Sub

    ''' <summary>
    ''' Puts all four loops in CM_4GAS; SetCtrlButtons then grays the gas boxes, and the edit
    ''' handlers refuse input in this mode.
    ''' </summary>
    Private Sub cmd4Gas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd4Gas.Click
        ' turn on all gas control
        ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_4GAS)
        ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_4GAS)
        ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_4GAS)
        ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_4GAS)
        ' Repaints after the mode change so the button colors follow the air loop's new mode.
        SetCtrlButtons()
    End Sub

    ''' <summary>
    ''' The Manual button sets CM_AUTO on all four loops, the mode in which the gas setpoints can
    ''' be edited.
    ''' </summary>
    Private Sub cmdManual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdManual.Click
        ' turn on all gas ctrl in manual mode
        ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_AUTO)
        ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_AUTO)
        ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_AUTO)
        ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_AUTO)
        SetCtrlButtons()
        ' set the ai setpoint to the rest of the percentage and make
        'gas flow.
        m_Air = 100 - m_O2 - m_N2 - m_CO2
        ' Air is recomputed from the cached O2, N2 and CO2 values and sent through ChangeSetPoint;
        ' FillTextBoxes then rereads the loops and trims again if the total exceeds 100.
        ChangeSetPoint(m_Unit, m_Loop, m_Air)
        FillTextBoxes()

    End Sub
    ''' <summary>
    ''' Switches all four loops off and rereads the setpoints; SetCtrlButtons grays the boxes so no
    ''' gas can be edited until Manual is pressed.
    ''' </summary>
    Private Sub cmdOff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOff.Click
        ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_OFF)
        ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_OFF)
        ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_OFF)
        ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_OFF)
        SetCtrlButtons()
        FillTextBoxes()

    End Sub
    ''' <summary>
    ''' Edits the CO2 percentage only while the air loop is in CM_AUTO; in any other mode the click
    ''' does nothing.
    ''' </summary>
    Private Sub txtCO2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCO2.Click
        Dim frm As frmInNumber
        Dim lval As Single
        Dim lstr As String

        frm = New frmInNumber()

        If goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_AUTO Then Exit Sub

        ' The dialog gets the box, the CO2 loop (+3) and a 0 to 100 range; after ShowDialog the
        ' handler reads the result back from txtCO2.Text.
        frm.Visible = False
        frm.SetMasterCtl(txtCO2)
        frm.SetUnitLoop(m_Unit, m_Loop + 3)
        frm.IsPump(False)
        frm.SetLimits(0.0#, 100.0#)
        lstr = RM.Rs("OVRLY") & " " & RM.Rs("CO2")
        frm.SetExistingValue(lstr, txtCO2.Text)
        frm.ShowDialog()
        frm.Dispose()

        ' CSng is applied with no numeric check, so the box must hold a number at this point.
        lval = CSng(txtCO2.Text)

        'since the controller does an autoscaling
        'thing to the combined % of everything to keep it 
        'no higher than 100, we only check if the user
        'entered value is higher than 100 - (others)
        If (lval + m_N2 + m_O2) > 100 Then
            ' Caps CO2 to the room left by the cached N2 and O2. Example: O2 20 and N2 50 with an
            ' entry of 40 total 110, so CO2 becomes 30, the box shows 30.0 and air ends up at 0.
            m_CO2 = 100 - m_N2 - m_O2
            txtCO2.Text = Format(m_CO2, "##0.0")
        Else
            m_CO2 = lval
        End If

        ' Air takes the remainder and is sent right after the gas, so the two loops receive
        ' matching values.
        m_Air = 100 - m_O2 - m_N2 - m_CO2

        ChangeSetPoint(m_Unit, m_Loop + 3, m_CO2)
        ChangeSetPoint(m_Unit, m_Loop, m_Air)

    End Sub
    ''' <summary>
    ''' Follows the same flow as the CO2 box for the N2 loop (+2): it needs CM_AUTO, caps the entry
    ''' to 100 minus the cached O2 and CO2, and sends air the remainder.
    ''' </summary>
    Private Sub txtN2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtN2.Click
        Dim frm As frmInNumber
        Dim lval As Single
        Dim lstr As String

        frm = New frmInNumber()

        If goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_AUTO Then Exit Sub

        frm.Visible = False
        frm.SetMasterCtl(txtN2)
        frm.SetUnitLoop(m_Unit, m_Loop + 2)
        frm.IsPump(False)
        frm.SetLimits(0.0#, 100.0#)
        lstr = RM.Rs("OVRLY") & " " & RM.Rs("N2")
        frm.SetExistingValue(lstr, txtN2.Text)
        frm.ShowDialog()
        frm.Dispose()

        lval = CSng(txtN2.Text())

        'since the controller does an autoscaling
        'thing to the combined % of everything to keep it 
        'no higher than 100, we only check if the user
        'entered value is higher than 100 - (others)
        If (lval + m_O2 + m_CO2) > 100 Then
            ' Example: O2 21 and CO2 5 allow at most 74 N2, so an entry of 80 becomes 74.0 and air
            ' becomes 0.
            m_N2 = 100 - m_O2 - m_CO2
            txtN2.Text = Format(m_N2, "##0.0")
        Else
            m_N2 = lval
        End If

        m_Air = 100 - m_O2 - m_N2 - m_CO2

        ChangeSetPoint(m_Unit, m_Loop + 2, m_N2)
        ChangeSetPoint(m_Unit, m_Loop, m_Air)

    End Sub
    ''' <summary>
    ''' Follows the same flow for the O2 loop (+1), capped to 100 minus the cached N2 and CO2.
    ''' </summary>
    Private Sub txtO2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtO2.Click
        Dim frm As frmInNumber
        Dim lval As Single
        Dim lstr As String

        frm = New frmInNumber()

        If goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_AUTO Then Exit Sub

        frm.Visible = False
        frm.SetMasterCtl(txtO2)
        frm.SetUnitLoop(m_Unit, m_Loop + 1)
        frm.IsPump(False)
        frm.SetLimits(0.0#, 100)
        lstr = RM.Rs("OVRLY") & " " & RM.Rs("O2")
        frm.SetExistingValue(lstr, txtO2.Text)
        frm.ShowDialog()
        frm.Dispose()

        lval = CSng(txtO2.Text)
        'since the controller does an autoscaling
        'thing to the combined % of everything to keep it 
        'no higher than 100, we only check if the user
        'entered value is higher than 100 - (others)
        If (lval + m_N2 + m_CO2) > 100 Then
            ' Example: N2 60 and CO2 10 leave 30 for O2, so an entry of 25 is kept and air becomes
            ' 5.
            m_O2 = 100 - m_N2 - m_CO2
            txtO2.Text = Format(m_O2, "##0.0")
        Else
            m_O2 = lval
        End If

        m_Air = 100 - m_O2 - m_N2 - m_CO2

        ChangeSetPoint(m_Unit, m_Loop + 1, m_O2)
        ChangeSetPoint(m_Unit, m_Loop, m_Air)


    End Sub

    ''' <summary>
    ''' Edits the maximum CO2 value, which the CO2 loop keeps in its OutputMult, in any control
    ''' mode. The dialog is given the air loop index, but the value is written only if the box holds
    ''' a number afterwards, through ChangeCO2Multiplier on the CO2 loop (+3).
    ''' </summary>
    Private Sub txtMaxCO2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaxCO2.Click
        Dim frm As frmInNumber
        Dim lval As Single
        Dim lstr As String

        frm = New frmInNumber()

        frm.Visible = False
        frm.SetMasterCtl(txtMaxCO2)
        frm.SetUnitLoop(m_Unit, m_Loop)
        frm.IsPump(False)
        frm.SetLimits(0.0#, 100.0#)
        lstr = RM.Rs("OVRLY") & " " & RM.Rs("MXCO2")
        frm.SetExistingValue(lstr, txtMaxCO2.Text)
        frm.ShowDialog()
        frm.Dispose()

        If IsNumeric(txtMaxCO2.Text) Then
            ChangeCO2Multiplier(m_Unit, m_Loop + 3, CSng(txtMaxCO2.Text))
        End If

    End Sub
    ''' <summary>
    ''' Edits the PWM period in seconds, limited to 0 to 30. The loops store milliseconds, so the
    ''' entry is multiplied by 1000 and sent to all four loops. FillTextBoxes shows the air loop's
    ''' period with integer division by 1000, so an entry of 2.5 is stored as 2500 and later reads
    ''' as 2.
    ''' </summary>
    Private Sub txtPWMPer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPWMPer.Click
        Dim frm As frmInNumber
        Dim lval As Single
        Dim lstr As String

        frm = New frmInNumber()

        frm.Visible = False
        frm.SetMasterCtl(txtPWMPer)
        frm.SetUnitLoop(m_Unit, m_Loop)
        frm.IsPump(False)
        frm.SetLimits(0.0#, 30)
        lstr = RM.Rs("OVRLY") & " " & RM.Rs("PWM")
        frm.SetExistingValue(lstr, txtPWMPer.Text)
        frm.ShowDialog()
        frm.Dispose()

        If IsNumeric(txtPWMPer.Text) Then
            ChangePWMPeriod(m_Unit, m_Loop, CSng(txtPWMPer.Text) * 1000)
            ChangePWMPeriod(m_Unit, m_Loop + 1, CSng(txtPWMPer.Text) * 1000)
            ChangePWMPeriod(m_Unit, m_Loop + 2, CSng(txtPWMPer.Text) * 1000)
            ChangePWMPeriod(m_Unit, m_Loop + 3, CSng(txtPWMPer.Text) * 1000)
        End If

    End Sub

    Private Sub txtAir_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAir.TextChanged

    End Sub

    ''' <summary>
    ''' Each tick rereads and trims the four setpoints, so changes made elsewhere show here and the
    ''' cached fields stay current for the next edit.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        FillTextBoxes()
    End Sub

    ''' <summary>
    ''' Timer1 is switched on here and switched off again by Closing and by any VisibleChanged, so
    ''' refreshing runs only while the form is active.
    ''' </summary>
    Private Sub frmOvrly_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Timer1.Enabled = True
    End Sub

    Private Sub frmOvrly_Closing(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Timer1.Enabled = False
    End Sub

    Private Sub txtPWMPer_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPWMPer.TextChanged
    End Sub

    ''' <summary>
    ''' Enters wash by putting all four loops in CM_WET_ON, but only if the air loop is not already
    ''' in one of the four wash modes. Pressing it again during a wash just repaints, which keeps
    ''' the sub-mode chosen in the list.
    ''' </summary>
    Private Sub cmdWash_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWash.Click


        If goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_WET_ON And goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_LVL2_DRY And goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_LVL3_WET And goLoops(m_Unit, m_Loop).ControlMode <> B310CTRL.clsB310Loop.ContMode.CM_WET_OFF Then
            ' turn on all gas ctrl in purge mode
            ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
            ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
            ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
            ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
        End If
        SetCtrlButtons()

    End Sub

    ''' <summary>
    ''' Maps the list index to a wash mode for all four loops: 3 gives CM_WET_OFF, 2 gives
    ''' CM_LVL3_WET and 1 gives CM_LVL2_DRY. Index 0, or any other index including -1 for no
    ''' selection, gives CM_WET_ON. The handler also runs whenever SetCtrlButtons sets the index,
    ''' and it does not repaint the buttons itself.
    ''' </summary>
    Private Sub cmbWshAssgn_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWshAssgn.SelectedIndexChanged
        Dim lgasindex As Integer


        lgasindex = cmbWshAssgn.SelectedIndex

        If lgasindex = 3 Then
            ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_WET_OFF)
            ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_WET_OFF)
            ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_WET_OFF)
            ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_WET_OFF)
        ElseIf lgasindex = 2 Then
            ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_LVL3_WET)
            ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_LVL3_WET)
            ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_LVL3_WET)
            ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_LVL3_WET)
        ElseIf lgasindex = 1 Then
            ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_LVL2_DRY)
            ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_LVL2_DRY)
            ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_LVL2_DRY)
            ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_LVL2_DRY)
        Else
            ChangeControlMode(m_Unit, m_Loop, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
            ChangeControlMode(m_Unit, m_Loop + 1, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
            ChangeControlMode(m_Unit, m_Loop + 2, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
            ChangeControlMode(m_Unit, m_Loop + 3, B310CTRL.clsB310Loop.ContMode.CM_WET_ON)
        End If


    End Sub

    ''' <summary>
    ''' Air is never entered directly; it is derived in FillTextBoxes and in the gas handlers, so
    ''' clicking its box does nothing.
    ''' </summary>
    Private Sub txtAir_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAir.Click

    End Sub

    ''' <summary>
    ''' Clears any text selection as the pointer moves over the box; the other value boxes below do
    ''' the same.
    ''' </summary>
    Private Sub txtAir_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtAir.MouseMove
        txtAir.SelectionLength = 0

    End Sub

    Private Sub txtCO2_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtCO2.MouseMove
        txtCO2.SelectionLength = 0

    End Sub

    Private Sub txtMaxCO2_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtMaxCO2.MouseMove
        txtMaxCO2.SelectionLength = 0

    End Sub

    Private Sub txtN2_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtN2.MouseMove
        txtN2.SelectionLength = 0
    End Sub

    Private Sub txtO2_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtO2.MouseMove
        txtO2.SelectionLength = 0
    End Sub

    Private Sub txtPWMPer_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtPWMPer.MouseMove
        txtPWMPer.SelectionLength = 0
    End Sub

    Private Sub txtO2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtO2.TextChanged

    End Sub

    ''' <summary>
    ''' Stops the timer on any visibility change; only Activated starts it again.
    ''' </summary>
    Private Sub frmOvrly_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Timer1.Enabled = False

    End Sub
End Class
