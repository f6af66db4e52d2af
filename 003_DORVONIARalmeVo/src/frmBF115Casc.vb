Option Explicit On 
Option Strict On

Imports B310CTRL.clsB310Setup.IDDevice
Imports B310CTRL.clsB310Setup.ADDevice
Imports B310CTRL.clsB310Loop.LpType

Public Class frmBF115Casc
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Unit whose loops are shown and changed. It is set from UnitNumber on each activation and
    ''' used as the first index into goLoops and UnitIni by every method here.
    ''' </summary>
    Private WrkgUnit As Integer
    ''' <summary>
    ''' Index of the unit's primary DO loop, found by RefreshDOCascade; 255 means none was found.
    ''' Every handler that writes to the controller first checks that DOLp lies in 0 to 31, so with
    ''' 255 the option handlers only refresh and the box handlers exit at once.
    ''' </summary>
    Private DOLp As Integer
    ''' <summary>
    ''' True while a frmInNumber dialog opened from this screen is shown; Activated then leaves the
    ''' boxes as they are so the edited value can be read.
    ''' </summary>
    Private InDialog As Boolean

    ''' <summary>
    ''' Runs the dialog modally with InDialog raised. The Finally clears the flag even if ShowDialog
    ''' throws, so a failed dialog cannot leave Activated skipping its reset on every later
    ''' activation.
    ''' </summary>
    Private Sub ShowInNumber(ByVal frmIn As frmInNumber)
        InDialog = True
        Try
            frmIn.ShowDialog()
        Finally
            InDialog = False
        End Try
    End Sub

    Const CarbonDioxide As Integer = 0, Nitrogen As Integer = 1, Oxygen As Integer = 2, Air As Integer = 3

    ''' <summary>
    ''' Each CheckedChanged handler passes its button to SelectOption. CheckedChanged fires both for
    ''' the button being checked and for the one being cleared in its group, so both get restyled.
    ''' </summary>
    Private Sub optDONone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDONone.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    ''' <summary>
    ''' Colours a checked button MediumBlue and an unchecked one Black. Both branches assign the
    ''' same 16-point bold Arial font, so only the colour tells the two states apart.
    ''' </summary>
    Private Sub SelectOption(ByVal sender As RadioButton)
        If sender.Checked Then
            sender.ForeColor = Color.MediumBlue
            sender.Font = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point, 0)
        Else
            sender.ForeColor = Color.Black
            sender.Font = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point, 0)
        End If
    End Sub

    ''' <summary>
    ''' Only sets the shared background colour and the screen position. The loop data is loaded on
    ''' each Activated, not here.
    ''' </summary>
    Private Sub frmBF115Casc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = CType(clrFormBack, Color)
        PositionScreen(Me)

    End Sub

    Private Sub optAgit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgit.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    Private Sub optAgitGasFlo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgitGasFlo.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    Private Sub optAgitO2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgitO2.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    Private Sub optAgitO2Gas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgitO2Gas.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    ''' <summary>
    ''' Restyles optGasO2, the control this handler is wired to.
    ''' </summary>
    Private Sub optDOGasFlo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGasO2.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    Private Sub optO2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optO2.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub

    ''' <summary>
    ''' Entry point for showing a unit. If that unit's controller reports OITLocked, the form closes
    ''' and the main form goes to screen 0, and WrkgUnit is left unchanged. Otherwise the unit is
    ''' adopted and the display rebuilt.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        If objController(NewUnit).OITLocked Then
            Me.Close()
            MainForm.ChangeScreen(0)
        Else
            WrkgUnit = NewUnit
            RefreshDOCascade()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the option buttons and limit boxes from goLoops for WrkgUnit and never writes to
    ''' the controller. Setting Checked here raises CheckedChanged, which only restyles, but not
    ''' Click, so the Click handlers that change cascades are not re-entered.
    ''' </summary>
    Private Sub RefreshDOCascade()
        ' AgitCasc, GasCasc and O2Casc record which kinds of secondary already cascade from the DO
        ' loop. TMFCMOK and GasMixOK record what the unit's setup permits.
        Dim AgitCasc As Boolean = False, GasCasc As Boolean = False
        Dim O2Casc As Boolean = False, TMFCMOK As Boolean = False
        Dim GasMixOK As Boolean = False
        Dim X As Integer

        'Turn everything off to start
        txtAgitLoLim.Text = "" : txtAgitLoLim.BackColor = Color.Gainsboro : txtAgitLoLim.Enabled = False
        txtAgitHiLim.Text = "" : txtAgitHiLim.BackColor = Color.Gainsboro : txtAgitHiLim.Enabled = False
        txtGasLoLim.Text = "" : txtGasLoLim.BackColor = Color.Gainsboro : txtGasLoLim.Enabled = False
        txtGasHiLim.Text = "" : txtGasHiLim.BackColor = Color.Gainsboro : txtGasHiLim.Enabled = False
        txtO2LoLim.Text = "" : txtO2LoLim.BackColor = Color.Gainsboro : txtO2LoLim.Enabled = False
        txtO2HiLim.Text = "" : txtO2HiLim.BackColor = Color.Gainsboro : txtO2HiLim.Enabled = False

        'Display the do loops
        DOLp = 255
        For X = 0 To 15
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_DO Then
                If goLoops(WrkgUnit, X).Primary Then
                    DOLp = X
                    txtDOPGain.Text = CStr(goLoops(WrkgUnit, X).PGain)
                    txtDOIGain.Text = CStr(goLoops(WrkgUnit, X).IGain)
                    txtDOPGain.BackColor = Color.White : txtDOPGain.Enabled = True
                    txtDOIGain.BackColor = Color.White : txtDOIGain.Enabled = True
                    Exit For
                End If
            End If
        Next

        'If we don't have a primary DO loop, we're done...disable the option buttons, display the values
        If DOLp = 255 Then
            ' With no primary DO loop every cascade option is disabled and optDONone is checked.
            ' Since this raises no Click, nothing is sent to the controller.
            optDONone.Checked = True
            optAgit.Enabled = False
            optGasO2.Enabled = False
            optO2.Enabled = False
            optGasFlo.Enabled = False
            optAgitO2.Enabled = False
            optAgitGasFlo.Enabled = False
            optAgitO2Gas.Enabled = False
            'OK...we have a DO loop, find out which options are available
        Else

            'Is there a TMFC?  we can then use agitator/gasflo as secondary option
            If UnitIni(WrkgUnit).TMFCMod = 1 Then TMFCMOK = True
            ' Gas-mix options need GasMixMod 1 with any GasMixMode except 5. Example: TMFCMod 1
            ' with GasMixMod 0 enables only optAgit, optGasFlo and optAgitGasFlo below. TMFCMod 0
            ' with gas mix allowed enables optAgit, optO2 and optAgitO2.
            If UnitIni(WrkgUnit).GasMixMod = 1 And UnitIni(WrkgUnit).GasMixMode <> 5 Then GasMixOK = True


            'Enable all possible options based on available loops
            If DOLp <> 255 Then
                ' Agitator cascade needs nothing beyond the primary DO loop, so optAgit is enabled
                ' whenever one exists. In this branch options are only switched on; switching them
                ' off is left to Activated.
                optAgit.Enabled = True

                If GasMixOK Then
                    optO2.Enabled = True
                    optAgitO2.Enabled = True
                    If TMFCMOK Then
                        optAgitO2Gas.Enabled = True
                        optGasO2.Enabled = True
                        optGasFlo.Enabled = True
                        optAgitGasFlo.Enabled = True
                    End If
                Else
                    If TMFCMOK Then
                        optGasFlo.Enabled = True
                        optAgitGasFlo.Enabled = True
                    End If
                End If
            End If

            'Find out which loops are cascading FROM the DO Primary
            For X = 0 To 31
                'get the agitator values - check if it cascades 
                If goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                    ' A loop is classed as agitator by type alone, as O2 if it is a gas loop with
                    ' OutputADevice 2, and as gas flow if it is a TMFC loop named exactly GasFlo.
                    ' These are the same tests the Click handlers use to pick loops. If two loops
                    ' of one kind cascade from DOLp, the limits of the later index end up in the
                    ' boxes.
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                        AgitCasc = True
                        txtAgitLoLim.Text = CStr(goLoops(WrkgUnit, X).CascadeLoLim)
                        txtAgitHiLim.Text = CStr(goLoops(WrkgUnit, X).CascadeHiLim)
                        txtAgitLoLim.BackColor = Color.White : txtAgitLoLim.Enabled = True
                        txtAgitHiLim.BackColor = Color.White : txtAgitHiLim.Enabled = True
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                        O2Casc = True
                        txtO2LoLim.Text = CStr(goLoops(WrkgUnit, X).CascadeLoLim)
                        txtO2HiLim.Text = CStr(goLoops(WrkgUnit, X).CascadeHiLim)
                        txtO2LoLim.BackColor = Color.White : txtO2LoLim.Enabled = True
                        txtO2HiLim.BackColor = Color.White : txtO2HiLim.Enabled = True
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                        GasCasc = True
                        txtGasLoLim.Text = CStr(goLoops(WrkgUnit, X).CascadeLoLim)
                        txtGasHiLim.Text = CStr(goLoops(WrkgUnit, X).CascadeHiLim)
                        txtGasLoLim.BackColor = Color.White : txtGasLoLim.Enabled = True
                        txtGasHiLim.BackColor = Color.White : txtGasHiLim.Enabled = True
                    End If
                End If
            Next X

            'Turn on options as required
            If AgitCasc And GasCasc And O2Casc And optAgitO2Gas.Enabled Then
                ' The checks run from three secondaries down to one, and each needs its option
                ' enabled. Example: agitator and O2 both cascading on a unit without gas mix skips
                ' the disabled optAgitO2 and lands on optAgit. A gas-flow cascade on a unit
                ' without a TMFC falls through to optDONone, even though a loop still cascades.
                optAgitO2Gas.Checked = True
            ElseIf AgitCasc And GasCasc And optAgitGasFlo.Enabled Then
                optAgitGasFlo.Checked = True
            ElseIf AgitCasc And O2Casc And optAgitO2.Enabled Then
                optAgitO2.Checked = True
            ElseIf GasCasc And O2Casc And optGasO2.Enabled Then
                optGasO2.Checked = True
            ElseIf AgitCasc And optAgit.Enabled Then
                optAgit.Checked = True
            ElseIf O2Casc And optO2.Enabled Then
                optO2.Checked = True
            ElseIf GasCasc And optGasFlo.Enabled Then
                optGasFlo.Checked = True
            Else
                optDONone.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activated fires whenever this form regains focus, including when a frmInNumber dialog opened
    ''' from it closes. That reactivation is skipped, so the edited value is still in its box when read.
    ''' </summary>
    Private Sub frmBF115Casc_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If InDialog Then Exit Sub

        'Clear all the settings
        optAgit.Enabled = False
        ' Every option starts disabled with optDONone checked, so a unit without a primary DO loop
        ' shows nothing left over from before. RefreshDOCascade then re-enables and re-checks
        ' options from the loop data.
        optGasO2.Enabled = False
        optO2.Enabled = False
        optGasFlo.Enabled = False
        optAgitO2.Enabled = False
        optAgitGasFlo.Enabled = False
        optAgitO2Gas.Enabled = False
        optAgit.Checked = False
        optGasO2.Checked = False
        optO2.Checked = False
        optAgitO2.Checked = False
        optAgitGasFlo.Checked = False
        optAgitO2Gas.Checked = False
        optDONone.Enabled = True
        optDONone.Checked = True

        ' The DO gain boxes are blanked only here. RefreshDOCascade fills them when a primary DO
        ' loop exists and leaves them alone otherwise.
        txtDOPGain.Text = "" : txtDOPGain.BackColor = Color.Gainsboro : txtDOPGain.Enabled = False
        txtDOIGain.Text = "" : txtDOIGain.BackColor = Color.Gainsboro : txtDOIGain.Enabled = False

        ' UnitNumber is read again on each activation, so returning to this form after a unit
        ' change elsewhere shows the new unit's loops.
        WrkgUnit = UnitNumber
        ChangeUnitUpdate(WrkgUnit)
    End Sub

    ''' <summary>
    ''' With the default AutoCheck, a radio button is checked before Click is raised, so the test
    ''' passes on a user click. This includes a click on an already-checked button, which re-applies
    ''' the settings. Each agitator loop is set to follow DOLp with offset -100, gain 0.5 and linear
    ''' 0, then enabled.
    ''' </summary>
    Private Sub optAgit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgit.Click
        Dim X As Integer

        If Me.optAgit.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                        ' When attaching, the source loop is set before the cascade is enabled.
                        ' When detaching, the enable is cleared while CascadeFrom still names
                        ' DOLp, and only then is CascadeFrom reset to -1. Every option handler
                        ' keeps this order.
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 0.5)
                        Call ChangeCascLinear(WrkgUnit, X, 0)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        ' Any loop not matched above that still follows DOLp is released here,
                        ' such as a gas or TMFC loop left from an earlier choice. This way only
                        ' the chosen secondaries stay on the DO loop.
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            ' Rebuilds the screen from goLoops so the limit boxes and the checked option reflect
            ' the new cascade settings.
            RefreshDOCascade()
        End If

    End Sub

    ''' <summary>
    ''' Attaches both the agitator and the O2 gas loop. The agitator gets offset -100, gain 1.3/1.69
    ''' (about 0.769) and linear 0. The O2 gas loop gets offset 30, gain 7.0/4.9 (about 1.429) and
    ''' linear 1. A GasFlo TMFC loop on DOLp is released by the last branch.
    ''' </summary>
    Private Sub optAgitO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgitO2.Click

        Dim X As Integer

        If Me.optAgitO2.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 1.3 / 1.69)
                        Call ChangeCascLinear(WrkgUnit, X, 0)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, 30)
                        Call ChangeCascGain(WrkgUnit, X, 7.0 / 4.9)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub

    ''' <summary>
    ''' Attaches the agitator with offset -100, gain 2.5/3.5 (about 0.714) and linear 0. It attaches
    ''' the GasFlo TMFC loop with offset 40, gain 10.0/6.0 (about 1.667) and linear 1. An O2 gas
    ''' loop that followed DOLp is released.
    ''' </summary>
    Private Sub optAgitGasFlo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgitGasFlo.Click
        Dim X As Integer

        If Me.optAgitGasFlo.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 2.5 / 3.5)
                        Call ChangeCascLinear(WrkgUnit, X, 0)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, 40)
                        Call ChangeCascGain(WrkgUnit, X, 10.0 / 6.0)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub

    ''' <summary>
    ''' Attaches all three secondaries. The agitator gets offset -100 and gain 1.0. GasFlo gets
    ''' offset 0 and gain 10.0/3.0 (about 3.333). The O2 gas loop gets offset 30 and gain 7.0/4.9. A
    ''' loop has one LoopType, so the order of the type tests does not change which branch it takes.
    ''' </summary>
    Private Sub optAgitO2Gas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAgitO2Gas.Click
        Dim X As Integer

        If Me.optAgitO2Gas.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 1.0)
                        Call ChangeCascLinear(WrkgUnit, X, 0)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, 0)
                        Call ChangeCascGain(WrkgUnit, X, 10.0 / 3.0)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, 30)
                        Call ChangeCascGain(WrkgUnit, X, 7.0 / 4.9)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub

    ''' <summary>
    ''' Attaches only the O2 gas loop, with offset -100, gain 0.5 and linear 1. Agitator and GasFlo
    ''' loops on DOLp fall to the last branch and are released.
    ''' </summary>
    Private Sub optO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optO2.Click
        Dim X As Integer

        If Me.optO2.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 0.5)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub

    ''' <summary>
    ''' Attaches GasFlo with offset -100, gain 10.0/6.0 and linear 1. It attaches the O2 gas loop
    ''' with offset -40, gain 5.0/7.0 (about 0.714) and linear 1. The agitator is released if it
    ''' followed DOLp.
    ''' </summary>
    Private Sub optGasO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGasO2.Click
        Dim X As Integer

        If Me.optGasO2.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 10.0 / 6.0)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -40)
                        Call ChangeCascGain(WrkgUnit, X, 5.0 / 7.0)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub

    ''' <summary>
    ''' Detaches every loop following DOLp without attaching any. With DOLp at 255 the loop is
    ''' skipped and only the refresh runs.
    ''' </summary>
    Private Sub optDONone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDONone.Click
        Dim X As Integer

        If Me.optDONone.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub


    ''' <summary>
    ''' Disabled controls raise no Click, so this runs only when RefreshDOCascade enabled the box.
    ''' The target is the first agitator loop by index, which may not be the one whose limits are
    ''' shown. With no agitator loop or no primary DO loop the click does nothing.
    ''' </summary>
    Private Sub txtAgitLoLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAgitLoLim.Click
        Dim X As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single
        Dim SelLp As Integer

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        'Find the Cascade loop
        For X = 0 To 31
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                SelLp = X
                Exit For
            End If
        Next
        If SelLp = -1 Then Exit Sub

        ' The dialog is bounded by the target loop's setpoint range. After the modal dialog
        ' returns, the box is read back. A numeric value, including an unchanged earlier one, is
        ' sent as the cascade minimum, while empty or non-numeric text sends nothing. Any
        ' exception is shown with its stack trace and, if a logger exists, written to file.
        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtAgitLoLim)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblAgitLo.Text
            frmTemp.SetExistingValue(Quest, txtAgitLoLim.Text)
            frmTemp.SetLimits(goLoops(WrkgUnit, SelLp).SPLowLimit, goLoops(WrkgUnit, SelLp).SPHighLimit)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtAgitLoLim.Text) Then Call ChangeCascMinSet(WrkgUnit, SelLp, CSng(txtAgitLoLim.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextAgitLoClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the low limit, but the value goes to the first agitator loop as its cascade
    ''' maximum.
    ''' </summary>
    Private Sub txtAgitHiLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAgitHiLim.Click
        Dim X As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single
        Dim SelLp As Integer

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        'Find the Cascade loop
        For X = 0 To 31
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_AGIT Then
                SelLp = X
                Exit For
            End If
        Next
        If SelLp = -1 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtAgitHiLim)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblAgitHi.Text
            frmTemp.SetExistingValue(Quest, txtAgitHiLim.Text)
            frmTemp.SetLimits(goLoops(WrkgUnit, SelLp).SPLowLimit, goLoops(WrkgUnit, SelLp).SPHighLimit)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtAgitHiLim.Text) Then Call ChangeCascMaxSet(WrkgUnit, SelLp, CSng(txtAgitHiLim.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextAgitHiClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The target is the first gas loop whose OutputADevice is 2. A numeric result becomes its
    ''' cascade maximum, within that loop's setpoint range.
    ''' </summary>
    Private Sub txtO2HiLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtO2HiLim.Click
        Dim X As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single
        Dim SelLp As Integer

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        'Find the Cascade loop
        For X = 0 To 31
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                SelLp = X
                Exit For
            End If
        Next
        If SelLp = -1 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtO2HiLim)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblO2Hi.Text
            frmTemp.SetExistingValue(Quest, txtO2HiLim.Text)
            frmTemp.SetLimits(goLoops(WrkgUnit, SelLp).SPLowLimit, goLoops(WrkgUnit, SelLp).SPHighLimit)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtO2HiLim.Text) Then Call ChangeCascMaxSet(WrkgUnit, SelLp, CSng(txtO2HiLim.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextO2HiClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same target search as the O2 high limit. A numeric result becomes the cascade minimum of
    ''' that gas loop.
    ''' </summary>
    Private Sub txtO2LoLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtO2LoLim.Click
        Dim X As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single
        Dim SelLp As Integer

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        'Find the Cascade loop
        For X = 0 To 31
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_GAS And goLoops(WrkgUnit, X).OutputADevice = 2 Then
                SelLp = X
                Exit For
            End If
        Next
        If SelLp = -1 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtO2LoLim)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblO2Lo.Text
            frmTemp.SetExistingValue(Quest, txtO2LoLim.Text)
            frmTemp.SetLimits(goLoops(WrkgUnit, SelLp).SPLowLimit, goLoops(WrkgUnit, SelLp).SPHighLimit)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtO2LoLim.Text) Then Call ChangeCascMinSet(WrkgUnit, SelLp, CSng(txtO2LoLim.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextO2HiClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The target is the first TMFC loop named GasFlo. A numeric result becomes its cascade
    ''' minimum, within its setpoint range.
    ''' </summary>
    Private Sub txtGasLoLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGasLoLim.Click
        Dim X As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single
        Dim SelLp As Integer

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        'Find the Cascade loop
        For X = 0 To 31
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                SelLp = X
                Exit For
            End If
        Next
        If SelLp = -1 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtGasLoLim)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblGasLo.Text
            frmTemp.SetExistingValue(Quest, txtGasLoLim.Text)
            frmTemp.SetLimits(goLoops(WrkgUnit, SelLp).SPLowLimit, goLoops(WrkgUnit, SelLp).SPHighLimit)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtGasLoLim.Text) Then Call ChangeCascMinSet(WrkgUnit, SelLp, CSng(txtGasLoLim.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextGasLoClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Same target search as the gas low limit. A numeric result becomes the GasFlo loop's cascade
    ''' maximum.
    ''' </summary>
    Private Sub txtGasHiLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGasHiLim.Click
        Dim X As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single
        Dim SelLp As Integer

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        'Find the Cascade loop
        For X = 0 To 31
            If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                SelLp = X
                Exit For
            End If
        Next
        If SelLp = -1 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtGasHiLim)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblGasHi.Text
            frmTemp.SetExistingValue(Quest, txtGasHiLim.Text)
            frmTemp.SetLimits(goLoops(WrkgUnit, SelLp).SPLowLimit, goLoops(WrkgUnit, SelLp).SPHighLimit)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtGasHiLim.Text) Then Call ChangeCascMaxSet(WrkgUnit, SelLp, CSng(txtGasHiLim.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextGasHiClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub

    Private Sub txtDOIGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDOIGain.Click
        Dim SelLp As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtDOIGain)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblIGain.Text
            frmTemp.SetExistingValue(Quest, txtDOIGain.Text)
            frmTemp.SetLimits(0.001, 1000)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtDOIGain.Text) Then Call ChangeIGain(WrkgUnit, DOLp, CSng(txtDOIGain.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextDOIGainClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Edits the primary DO loop's P gain within the same fixed 0.001 to 1000 range. A numeric
    ''' result goes to ChangePGain for DOLp.
    ''' </summary>
    Private Sub txtDOPGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDOPGain.Click
        Dim SelLp As Integer
        Dim frmTemp As New frmInNumber
        Dim Quest As String = "", LowSet As Single, HighSet As Single

        SelLp = -1
        If DOLp < 0 Or DOLp > 31 Then Exit Sub

        Try
            frmTemp.Visible = False
            frmTemp.SetMasterCtl(txtDOPGain)
            frmTemp.SetUnitLoop(WrkgUnit, DOLp)
            Quest = lblPGain.Text
            frmTemp.SetExistingValue(Quest, txtDOPGain.Text)
            frmTemp.SetLimits(0.001, 1000)
            ShowInNumber(frmTemp)
            frmTemp.Dispose()
            If IsNumeric(txtDOPGain.Text) Then Call ChangePGain(WrkgUnit, DOLp, CSng(txtDOPGain.Text))

        Catch excp As Exception
            MsgBox(excp.Message & vbCrLf & vbCrLf & excp.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextDOPGainClick")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excp.Message & excp.StackTrace)
            End If
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Attaches only the GasFlo TMFC loop, with offset -100, gain 0.5 and linear 1. Agitator and O2
    ''' gas loops that followed DOLp are released by the last branch.
    ''' </summary>
    Private Sub optGasFlo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGasFlo.Click
        Dim X As Integer

        If Me.optGasFlo.Checked Then
            If DOLp >= 0 And DOLp <= 31 Then
                For X = 0 To 31
                    If goLoops(WrkgUnit, X).LoopType = clsB310Loop.LpType.LT_TMFC And goLoops(WrkgUnit, X).LpName = "GasFlo" Then
                        Call ChangeCascFrom(WrkgUnit, X, DOLp)
                        Call ChangeCascOffset(WrkgUnit, X, -100)
                        Call ChangeCascGain(WrkgUnit, X, 0.5)
                        Call ChangeCascLinear(WrkgUnit, X, 1)
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 1)
                    ElseIf goLoops(WrkgUnit, X).CascadeFrom = DOLp Then
                        Call ChangeCascEnable(WrkgUnit, X, DOLp, 0)
                        Call ChangeCascFrom(WrkgUnit, X, -1)
                    End If
                Next
            End If
            RefreshDOCascade()
        End If
    End Sub

    Private Sub optGasFlo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGasFlo.CheckedChanged
        SelectOption(CType(sender, RadioButton))

    End Sub
End Class
