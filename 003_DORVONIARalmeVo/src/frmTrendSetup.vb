Partial Public Class frmTrendSetup
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The constructor builds the controls first, so the handler wiring below comes after
    ''' InitializeComponent; before that call cmdOK is Nothing and AddHandler would fail.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' cmdOK's Click is wired here at run time rather than by a Handles clause.
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub

#End Region

    ''' <summary>
    ''' Set True for the length of InitializeSetup, and while lstLoops loads a loop's display high,
    ''' so that filling and selecting in lstLoops does not run the SelectedIndexChanged logic and
    ''' ValidateRange does not adjust the limits.
    ''' </summary>
    Dim mbInitSetup As Boolean                      '                       984     Description : True if InitializDisplay has finished
    ''' <summary>
    ''' Unit passed to InitializeSetup; ValidateRange only works for units 0 to 3.
    ''' </summary>
    Dim miUnit As Integer                           '                       985     Description : Current unit corresponding to selected loop
    Dim miLoop As Integer                           '                       986     Description : Current logger column
    ''' <summary>
    ''' Loop number of the chosen loop, 0 to 31, or -1 when the None entry or nothing is selected;
    ''' ValidateRange and the number dialogs use it.
    ''' </summary>
    Dim miSelLp As Integer                          '                       987     Description : Loop selected in look list
    Dim miPrevSel As Integer                        '                       987     Description : Loop selected previously

    ''' <summary>
    ''' Must be set through Logger before InitializeSetup is called, because InitializeSetup and
    ''' lstLoops_SelectedIndexChanged dereference it without a check.
    ''' </summary>
    Private moLogger As clsDataLogger                   '                   33      dl_clsDataLogger.vb     30      Description : Link to global logger object
    Private frmTrendScrn As Form

    Private Sub frmTrendSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' StartPosition is Manual, so the dialog's position comes from PositionDialog rather than
        ' from Windows.
        PositionDialog(Me)

        ' Label captions and button texts are replaced with strings looked up by key in RM, so the
        ' designer texts are only defaults.
        Label2.Text = RM.Rs("DISPH")
        Label3.Text = RM.Rs("DISPL")
        Label4.Text = RM.Rs("LPS")
        Label5.Text = RM.Rs("SMPL")
        Label7.Text = RM.Rs("DISPC")
        cmdOK.Text = RM.Rs("OK")
        cmdCancel.Text = RM.Rs("CAN")
    End Sub
    '**************************************************************************************************************************************************
    'Interogation interfaces
    Public Property TrendRef() As System.Windows.Forms.Form
        '**********************************************************************************************************************************************
        Get
            Return Me.frmTrendScrn
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            Me.frmTrendScrn = Value
        End Set
    End Property
    Public Property Logger() As clsDataLogger
        '**********************************************************************************************************************************************
        Get
            Return Me.moLogger
        End Get
        Set(ByVal Value As clsDataLogger)
            Me.moLogger = Value
        End Set
    End Property
    '**************************************************************************************************************************************************
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '**********************************************************************************************************************************************
        '
        '   Function    : cmdCancel_Click()
        '
        '   Description : Closes form on click of cancel button
        '
        '************[Program Code]****************************************************************************************

        Me.Close()
    End Sub
    ''' <summary>
    ''' Stores the choices for this trend position in the logger's trend settings and saves them
    ''' with the chosen loop; a loop that was trended here before and is no longer chosen is saved
    ''' without a position. Closes the form like Cancel.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With moLogger.TrendSettings
            .SelectedLoopNumber(miUnit, miLoop) = miSelLp
            .DisplayColor(miUnit, miLoop) = lblColor.BackColor
            If miSelLp >= 0 And miSelLp < 32 Then
                .DisplayHigh(miUnit, miLoop) = CSng(txtMax.Text)
                .DisplayLow(miUnit, miLoop) = CSng(txtMin.Text)
                .SampleRate(miUnit, miLoop) = CInt(lblSmpRate.Text)
                .TrendParam(miUnit, miLoop) = IIf(optSP.Checked, 1, 0)
                ChangeTrendSettings(miUnit, miSelLp, miLoop)
            End If
        End With
        If miPrevSel <> miSelLp And miPrevSel >= 0 And miPrevSel < 32 Then ChangeTrendSettings(miUnit, miPrevSel, -1)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the dialog for one unit and trend position: fills lstLoops with the unit's active
    ''' loops, selects the loop already being trended, and copies that loop's stored settings into
    ''' the controls. Call it each time before showing the form.
    ''' </summary>
    Public Sub InitializeSetup(ByVal Unit As Integer, ByVal LoopPos As Integer)
        '**************************************************************************************************
        '
        '   Function    : InitializeSetup
        '
        '   Description     :   Initializes trending screen for the current unit and loop
        '
        '*************************************************[Code Start]*********************************
        mbInitSetup = True
        miUnit = Unit
        miLoop = LoopPos
        ' miPrevSel = Trending selection at the time this routine is called (prior to changes made in this routine)
        miPrevSel = moLogger.TrendSettings.SelectedLoopNumber(miUnit, LoopPos)

        ' The list and colour buttons are rebuilt on every call, so nothing left over from an
        ' earlier unit remains.
        lstLoops.Items.Clear()
        cmdCol0.BackColor = Color.Red
        cmdCol1.BackColor = Color.MediumBlue
        cmdCol2.BackColor = Color.DarkOrange
        cmdCol3.BackColor = Color.Magenta
        cmdCol4.BackColor = Color.DarkGreen
        cmdCol5.BackColor = Color.DarkViolet
        cmdCol6.BackColor = Color.DarkGoldenrod
        cmdCol7.BackColor = Color.LimeGreen

        ' Index 0 is always the None entry, which is why lstLoops_SelectedIndexChanged treats any
        ' index below 1 as no loop.
        lstLoops.Items.Add(RM.Rs("NONE"))
        lstLoops.SelectedIndex = -1
        miSelLp = -1

        Dim loo As B310CTRL.clsB310Loop

        Dim i As Integer
        ' Scans all 32 loop slots but lists only active ones, so a list index does not equal a
        ' loop number; lstLoops_SelectedIndexChanged has to find the loop again by name.
        For i = 0 To 31
            loo = moLogger(miUnit, i)
            If Not loo Is Nothing Then
                If loo.Active Then
                    lstLoops.Items.Add(loo.LpName)
                    ' The loop whose number matches the stored trend selection becomes the
                    ' selected row, and miSelLp takes its LpNumber.
                    If loo.LpNumber = moLogger.TrendSettings.SelectedLoopNumber(miUnit, LoopPos) Then
                        lstLoops.SelectedIndex = lstLoops.Items.Count - 1
                        miSelLp = loo.LpNumber
                    End If
                End If
            End If
        Next i

        ' Stored settings are shown only when a matching loop was found; otherwise the defaults in
        ' the Else branch are used.
        If miSelLp >= 0 And miSelLp < 32 Then
            lblSmpRate.Text = moLogger.GetLogInterval(Unit, miSelLp)
            ' Maximum log time in hours is the interval times 2.4, for example 30 s gives 72, the
            ' same pair as the defaults below.
            lblMaxTime.Text = moLogger.GetLogInterval(Unit, miSelLp) * 2.4
            lblColor.BackColor = moLogger.TrendSettings.DisplayColor(Unit, LoopPos)
            ' The TrendSettings default indexer supplies the display high value, formatted to the
            ' loop's decimal places.
            txtMax.Text = FormatDecimal(Unit, miSelLp, moLogger.TrendSettings(Unit, LoopPos))
            txtMin.Text = FormatDecimal(Unit, miSelLp, moLogger.TrendSettings.DisplayLow(Unit, LoopPos))
            ' PV is forced whenever MaintModeTimer is 0, so SP can be preselected only while that
            ' timer is running.
            If moLogger.TrendSettings.TrendParam(Unit, LoopPos) = 0 Or MaintModeTimer = 0 Then
                optPV.Checked = True
            Else
                optSP.Checked = True
            End If
        Else
            lblSmpRate.Text = "30"
            lblMaxTime.Text = "72"
            lblColor.BackColor = moLogger.TrendSettings.DisplayColor(Unit, LoopPos)
            txtMax.Text = "100"
            txtMin.Text = "0"
            optPV.Checked = True
        End If
        ' The PV/SP choice is visible only while MaintModeTimer is above 0.
        optPV.Visible = IIf(MaintModeTimer > 0, True, False)
        optSP.Visible = IIf(MaintModeTimer > 0, True, False)

        mbInitSetup = False

    End Sub

    Private Sub cmdCol0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol0.Click
        ' lblColor serves as the colour preview, and its BackColor holds the chosen trace colour;
        ' each of the eight buttons copies its own colour into it.
        lblColor.BackColor = cmdCol0.BackColor
    End Sub
    Private Sub cmdCol1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol1.Click
        lblColor.BackColor = cmdCol1.BackColor
    End Sub
    Private Sub cmdCol2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol2.Click
        lblColor.BackColor = cmdCol2.BackColor
    End Sub
    Private Sub cmdCol3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol3.Click
        lblColor.BackColor = cmdCol3.BackColor
    End Sub
    Private Sub cmdCol4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol4.Click
        lblColor.BackColor = cmdCol4.BackColor
    End Sub
    Private Sub cmdCol5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol5.Click
        lblColor.BackColor = cmdCol5.BackColor
    End Sub
    Private Sub cmdCol6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol6.Click
        lblColor.BackColor = cmdCol6.BackColor
    End Sub
    Private Sub cmdCol7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol7.Click
        lblColor.BackColor = cmdCol7.BackColor
    End Sub
    ''' <summary>
    ''' Steps the interval down through 60, 30, 15 and 5; relies on lblSmpRate holding integer text,
    ''' as InitializeSetup leaves it.
    ''' </summary>
    Private Sub cmdSmpDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSmpDn.Click
        '**************************************************************************************************
        '
        '   Function    : cmdSmpDn_Click
        '
        '   Description :
        '       If the sample rate is at its minimum value, take no action.
        '       Otherwise if the sample rate is one step above the minimum, set it to the minimum.
        '       Otherwise halve the sample rate.
        '
        '*************************************************[Code Start]*********************************
        Dim Interval As Integer

        Interval = CType(lblSmpRate.Text, Integer)
        If Interval = 5 Then
            ' Min log interval to 5, max 60
            ' Take no action
            Exit Sub
        ElseIf Interval = 15 Then
            Interval = 5
        Else
            ' Integer division halves it: 60 gives 30 and 30 gives 15, while 15 is handled above
            ' because halving would give 7.
            Interval = Interval \ 2
        End If
        lblSmpRate.Text = Interval
        ' Keeps the maximum log time in step, for example 15 s gives 36 hours.
        lblMaxTime.Text = Interval * 2.4

    End Sub
    ''' <summary>
    ''' Steps the interval up through 5, 15, 30 and 60, the reverse of cmdSmpDn_Click.
    ''' </summary>
    Private Sub cmdSmpUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSmpUp.Click
        '**************************************************************************************************
        '
        '   Function    : cmdSmpUp_Click
        '
        '   Description :
        '       If the sample rate is at its maximum value, take no action.
        '       Otherwise if the sample rate is the minimum value, set it to 15.
        '       Otherwise double the sample rate.
        '
        '*************************************************[Code Start]*********************************
        Dim Interval As Integer

        Interval = CType(lblSmpRate.Text, Integer)
        If Interval = 60 Then
            '60s: Take no action
            Exit Sub
            ' Min log interval to 5, max 60
        ElseIf Interval = 5 Then
            ' 5 jumps to 15 rather than doubling to 10, so the up and down steps use the same four
            ' values.
            Interval = 15
        Else
            Interval = Interval * 2
        End If
        lblSmpRate.Text = Interval
        ' 60 s gives 144 hours and 5 s gives 12 hours.
        lblMaxTime.Text = Interval * 2.4
    End Sub

    Private Sub txtMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.Click
        ' Opens a modal number-entry dialog tied to txtMax; the dialog writes the entered value
        ' back into txtMax, and the checks after ShowDialog run on that result.
        Dim loDlg As New frmInNumber

        loDlg.Visible = False                           '   frmInNumber.frm     30      Description : Set dialog box as hidden
        loDlg.SetMasterCtl(txtMax)                      '   frmInNumber.frm     352     Description : Link to txtMax
        loDlg.SetUnitLoop(miUnit, miSelLp)              '   frmInNumber.frm     356     Description : Uses miUnit, miSelLp
        loDlg.IsPump(False)                             '   frmInNumber.frm     114     Description : Set bIsPump = False
        loDlg.SetExistingValue("Display High", txtMax.Text)
                                                        '   frmInNumber.frm     363     Description : Sets msExistVal = Display High
        loDlg.SetChangeItem(61)                         '   frmTrendSetup.frm           Description : Set msChangeItem = Display High
        ' ShowDialog blocks until the dialog closes, so the checks below always see the edited
        ' text.
        loDlg.ShowDialog()
        loDlg.Dispose()

        ' Non-numeric input falls back to 100, and values above 10000 are capped.
        If Not (IsNumeric(txtMax.Text)) Then
            txtMax.Text = "100"
        End If
        If CType(txtMax.Text, Single) > 10000.0 Then
            txtMax.Text = "10000"
        End If

        ' A high below the low is raised to the low. That change fires txtMax_TextChanged, and
        ' ValidateRange then widens the gap; for example, with 1 decimal place, a low of 20 and an
        ' entered high of 10, the high becomes 20 and then 20.5.
        If CType(txtMax.Text, Single) < CType(txtMin.Text, Single) Then
            txtMax.Text = txtMin.Text
        End If
    End Sub
    Private Sub txtMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.Click
        '*******************************************************************************************************
        '
        '   Description :   On click of the txtMin text control, activates the frmInNumber dialog box and
        '                   performs minor error handling.
        '
        '********************************[Start of Code]********************************************************
        Dim loDlg As New frmInNumber                    '   frmInNumber.frm     30      Description : New dialog of frmInNumber type

        loDlg.Visible = False                           '   frmInNumber.frm     30      Description : Set dialog box as hidden
        loDlg.SetMasterCtl(txtMin)                      '   frmInNumber.frm     352     Description : Link to txtMin
        loDlg.SetUnitLoop(miUnit, miSelLp)              '   frmInNumber.frm     356     Description : Uses miUnit, miSelLp
        loDlg.IsPump(False)                             '   frmInNumber.frm     114     Description : Set bIsPump = False
        loDlg.SetExistingValue("Display Low", txtMin.Text)
                                                        '   frmInNumber.frm     363     Description : Sets msExistVal = Display Low
        loDlg.SetChangeItem(60)                         '   frmTrendSetup.frm           Description : Set msChangeItem = Display Low
        ' Same flow as txtMax_Click for the low limit; non-numeric input falls back to 0.
        loDlg.ShowDialog()
        loDlg.Dispose()

        If Not (IsNumeric(txtMin.Text)) Then
            txtMin.Text = "0"
        End If

        ' A low above the high is cut to the high, and txtMin_TextChanged then moves it one least
        ' count below the high.
        If CType(txtMin.Text, Single) > CType(txtMax.Text, Single) Then
            txtMin.Text = txtMax.Text
        End If
    End Sub

    Private Sub frmTrendSetup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    ''' <summary>
    ''' Called when the operator picks another loop: sets miSelLp to the loop's slot and loads the
    ''' display limits from the loop's setpoint limits.
    ''' </summary>
    Private Sub lstLoops_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLoops.SelectedIndexChanged

        Dim cLoop As B310CTRL.clsB310Loop
        Dim ii As Integer

        If mbInitSetup = True Then Exit Sub
        ' Covers the None row (index 0) and no selection (-1).
        If lstLoops.SelectedIndex < 1 Then
            miSelLp = -1
            Exit Sub
        End If

        For ii = 0 To 31
            cLoop = moLogger(miUnit, ii)
            If Not cLoop Is Nothing Then
                ' Matching is by loop name against the selected text, because list positions do
                ' not follow slot numbers.
                If cLoop.LpName <> lstLoops.SelectedItem Then GoTo bpNextLoop
                miSelLp = ii
                ' The high is written without ValidateRange, so the old txtMin cannot adjust it;
                ' the range is checked when the new low is written.
                mbInitSetup = True
                txtMax.Text = FormatDecimal(miUnit, miSelLp, cLoop.SPHighLimit)
                mbInitSetup = False
                txtMin.Text = FormatDecimal(miUnit, miSelLp, cLoop.SPLowLimit)
                Exit For
            Else
                ' A Nothing slot sets -1 and the scan goes on, so a later match still wins. With
                ' no match, miSelLp stays -1 if any Nothing slot was passed, and otherwise keeps
                ' its old value.
                miSelLp = -1
            End If
bpNextLoop:
        Next ii
    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
        ValidateRange("Max")
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter
    End Sub

    Private Sub txtMax_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMax.MouseMove
        ' Clearing the selection on mouse move stops a drag across the box from highlighting text.
        txtMax.SelectionLength = 0
    End Sub

    Private Sub txtMin_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMin.MouseMove
        txtMin.SelectionLength = 0
    End Sub

    Private Sub txtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged
        ValidateRange("Min")
    End Sub
    ''' <summary>
    ''' Keeps the high at least one least count above the low by moving whichever limit ChgItem
    ''' names. It quietly does nothing while mbInitSetup is True, when no loop is selected, the unit
    ''' is out of range, or either box is not numeric.
    ''' </summary>
    Private Sub ValidateRange(ByVal ChgItem As String)
        ' Sub checks the 2 text boxes for valid, reasonable limits
        If mbInitSetup Then Exit Sub
        If miSelLp < 0 Or miSelLp > 31 Then Exit Sub
        If miUnit < 0 Or miUnit > 3 Then Exit Sub
        If Not IsNumeric(txtMax.Text) Or Not IsNumeric(txtMin.Text) Then Exit Sub

        Dim mLeastCount As Single

        ' The least count follows the loop's decimal places: 0 gives 5, 1 gives 0.5, 2 gives 0.05
        ' and 3 gives 0.005. Any other value leaves it at 0, so only a high below the low is
        ' corrected.
        Select Case goLoops(miUnit, miSelLp).DecimalPlaces
            Case 0
                mLeastCount = 5
            Case 1
                mLeastCount = 0.5
            Case 2
                mLeastCount = 0.05
            Case 3
                mLeastCount = 0.005
        End Select

        ' For example, with 2 decimal places, a high of 10.02 and a low of 10.00 differ by 0.02,
        ' which is under 0.05, so a changed high becomes 10.05. Writing the box fires TextChanged
        ' again, so ValidateRange re-runs on the new values.
        If CType(txtMax.Text, Single) - CType(txtMin.Text, Single) < mLeastCount Then
            If ChgItem = "Max" Then txtMax.Text = FormatDecimal(miUnit, miSelLp, CType(txtMin.Text, Single) + mLeastCount)
            If ChgItem = "Min" Then txtMin.Text = FormatDecimal(miUnit, miSelLp, CType(txtMax.Text, Single) - mLeastCount)
        End If

    End Sub

End Class
