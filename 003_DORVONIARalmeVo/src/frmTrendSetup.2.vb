' Drives a dialog that sets up one trend trace: which loop it shows, its display range, sample
' rate, colour, and whether PV or SP is plotted. A caller sets Logger, then calls InitializeSetup,
' which fills the loop list from the logger's 32 slots for the unit and restores the saved trend
' settings, or defaults when no loop is selected. The mbInitSetup flag keeps the list's selection
' handler idle while InitializeSetup fills the list. Min/max edits go through a numeric-entry
' dialog and then ValidateRange, which keeps a minimum span based on the loop's decimal places.
Option Explicit On 
Imports B310CTRL

Partial Public Class frmTrendSetup

#Region " Local Variables "
#End Region

#Region " Form Load and Activation "
    ''' <summary>
    ''' Positions the dialog and fills every caption from RM.Rs, looked up by short resource keys.
    ''' </summary>
    Private Sub frmTrendSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PositionDialog(Me)
        Label2.Text = RM.Rs("DISPH")
        Label3.Text = RM.Rs("DISPL")
        Label4.Text = RM.Rs("LPS")
        Label5.Text = RM.Rs("SMPL")
        Label7.Text = RM.Rs("DISPC")
        cmdOK.Text = RM.Rs("OK")
        cmdCancel.Text = RM.Rs("CAN")
    End Sub

    Public Property TrendRef() As Form
        Get
            Return frmTrendScrn
        End Get
        Set(ByVal Value As Form)
            frmTrendScrn = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before InitializeSetup, which reads moLogger straight away.
    ''' </summary>
    Public Property Logger() As clsDataLogger
        Get
            Return moLogger
        End Get
        Set(ByVal Value As clsDataLogger)
            moLogger = Value
        End Set
    End Property

    ''' <summary>
    ''' Hides rather than closes, so the instance and its control values stay available to the
    ''' caller.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
#End Region

#Region " Initial Setup "
    ''' <summary>
    ''' Unit and LoopPos index the saved trend settings (LoopPos is the trace position), while
    ''' miSelLp holds the loop number picked from the list.
    ''' </summary>
    Public Sub InitializeSetup(ByVal Unit As Integer, ByVal LoopPos As Integer)
        Dim loLoop As clsB310Loop
        Dim liIndex As Integer
        ' Set so lstLoops_SelectedIndexChanged returns early while the list is cleared, refilled
        ' and preselected. It is reset at the end.
        mbInitSetup = True
        miUnit = Unit
        miLoop = LoopPos
        miPrevSel = moLogger.TrendSettings.SelectedLoopNumber(miUnit, LoopPos)
        lstLoops.Items.Clear()
        cmdCol0.BackColor = Drawing.Color.Red
        cmdCol1.BackColor = Drawing.Color.MediumBlue
        cmdCol2.BackColor = Drawing.Color.DarkOrange
        cmdCol3.BackColor = Drawing.Color.Magenta
        cmdCol4.BackColor = Drawing.Color.DarkGreen
        cmdCol5.BackColor = Drawing.Color.DarkViolet
        cmdCol6.BackColor = Drawing.Color.DarkGoldenrod
        cmdCol7.BackColor = Drawing.Color.LimeGreen
        ' Entry 0 is always the "none" item, so real loops start at index 1. The selection handler
        ' treats an index below 1 as no loop.
        lstLoops.Items.Add(RM.Rs("NONE"))
        lstLoops.SelectedIndex = -1
        miSelLp = -1
        ' Only non-null, active slots are listed, so a list index does not map to a slot number.
        For liIndex = 0 To 31
            loLoop = moLogger(miUnit, liIndex)
            If (Not loLoop Is Nothing) Then
                If (loLoop.Active()) Then
                    lstLoops.Items.Add(loLoop.LpName)
                    ' Matched on LpNumber against the saved selection. miSelLp then takes LpNumber
                    ' and is later used as a 0–31 slot index.
                    If (loLoop.LpNumber = moLogger.TrendSettings.SelectedLoopNumber(miUnit, LoopPos)) Then
                        lstLoops.SelectedIndex = lstLoops.Items.Count - 1
                        miSelLp = loLoop.LpNumber
                    End If
                End If
            End If
        Next liIndex
        ' The maximum time is the interval times 2.4, so a 30 interval shows 72.
        If (miSelLp >= 0 And miSelLp < 32) Then
            lblSmpRate.Text = CStr(moLogger.GetLogInterval(Unit, miSelLp))
            lblMaxTime.Text = CStr(moLogger.GetLogInterval(Unit, miSelLp) * 2.4)
            Me.lblColor.BackColor = moLogger.TrendSettings.DisplayColor(Unit, LoopPos)
            ' Blanking txtMin first makes ValidateRange, fired by txtMax's TextChanged, exit on
            ' the non-numeric min, so the old min cannot push the new max.
            txtMin.Text = ""
            txtMax.Text = FormatDecimal(Unit, miSelLp, CStr(moLogger.TrendSettings.DisplayHigh(Unit, LoopPos)))
            txtMin.Text = FormatDecimal(Unit, miSelLp, CStr(moLogger.TrendSettings.DisplayLow(Unit, LoopPos)))
            ' SP is restored only when the saved TrendParam is nonzero and MaintModeTimer is
            ' nonzero. Otherwise PV is chosen.
            If (moLogger.TrendSettings.TrendParam(Unit, LoopPos) = 0 Or MaintModeTimer = 0) Then
                optPV.Checked = True
            Else
                optSP.Checked = True
            End If
        Else
            ' With no loop selected, the defaults are a 30 sample rate, 72 maximum time and a
            ' 0–100 range.
            lblSmpRate.Text = "30"
            lblMaxTime.Text = "72"
            Me.lblColor.BackColor = moLogger.TrendSettings.DisplayColor(Unit, LoopPos)
            txtMax.Text = "100"
            txtMin.Text = "0"
            optPV.Checked = True
        End If
        ' The PV/SP choice is shown only while MaintModeTimer is positive.
        If MaintModeTimer > 0 Then
            optPV.Visible = True
            optSP.Visible = True
        Else
            optPV.Visible = False
            optSP.Visible = False
        End If
        mbInitSetup = False
    End Sub

    ''' <summary>
    ''' Each colour button copies its preset colour, assigned in InitializeSetup, into lblColor,
    ''' which holds the chosen colour.
    ''' </summary>
    Private Sub cmdCol0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCol0.Click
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
    ''' Starting from 60 the steps go 60→30→15→5 and stop at 5. 15 is a special case because 15\2
    ''' would give 7. For example, 30 gives 15 with a maximum time of 36.
    ''' </summary>
    Private Sub cmdSmpDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSmpDn.Click
        Dim liValue As Integer
        liValue = CInt(lblSmpRate.Text)
        If (liValue = 5) Then Exit Sub
        If (liValue = 15) Then
            liValue = 5
        Else
            liValue = liValue \ 2
        End If
        lblSmpRate.Text = CStr(liValue)
        lblMaxTime.Text = CStr(liValue * 2.4)
    End Sub

    ''' <summary>
    ''' The mirror of stepping down: 5→15→30→60, stopping at 60.
    ''' </summary>
    Private Sub cmdSmpUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSmpUp.Click
        Dim liValue As Integer
        liValue = CInt(lblSmpRate.Text)
        If (liValue = 60) Then Exit Sub
        If (liValue = 5) Then
            liValue = 15
        Else
            liValue = liValue * 2
        End If
        lblSmpRate.Text = CStr(liValue)
        lblMaxTime.Text = CStr(liValue * 2.4)
    End Sub

    ''' <summary>
    ''' Opens the numeric-entry dialog modally, bound to txtMax. Afterwards the text is re-checked:
    ''' non-numeric becomes 100, the value is capped at 10000, and it is raised to txtMin if it is
    ''' lower.
    ''' </summary>
    Private Sub txtMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.Click
        Dim lofrmChangeNum As frmInNumber = New frmInNumber
        lofrmChangeNum.Visible = False
        lofrmChangeNum.SetMasterCtl(txtMax)
        lofrmChangeNum.SetUnitLoop(miUnit, miSelLp)
        lofrmChangeNum.IsPump(False)
        lofrmChangeNum.SetExistingValue("Display High", txtMax.Text)
        lofrmChangeNum.SetChangeItem(eChangeItem.DisplayHigh)
        lofrmChangeNum.ShowDialog()
        lofrmChangeNum.Dispose()
        If (Not IsNumeric(txtMax.Text)) Then
            txtMax.Text = "100"
        End If
        If (CSng(txtMax.Text) > 10000) Then
            txtMax.Text = "10000"
        End If
        If (CSng(txtMax.Text) < CSng(txtMin.Text)) Then
            txtMax.Text = txtMin.Text
        End If
    End Sub

    ''' <summary>
    ''' Same flow for the low value: non-numeric becomes 0, and a value above txtMax is lowered to
    ''' it.
    ''' </summary>
    Private Sub txtMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.Click
        Dim lofrmChangeNum As frmInNumber = New frmInNumber
        lofrmChangeNum.Visible = False
        lofrmChangeNum.SetMasterCtl(txtMin)
        lofrmChangeNum.SetUnitLoop(miUnit, miSelLp)
        lofrmChangeNum.IsPump(False)
        lofrmChangeNum.SetExistingValue("Display Low", txtMin.Text)
        lofrmChangeNum.SetChangeItem(eChangeItem.Displaylow)
        lofrmChangeNum.ShowDialog()
        lofrmChangeNum.Dispose()
        If (Not IsNumeric(txtMin.Text)) Then
            txtMin.Text = "0"
        End If
        If (CSng(txtMin.Text) > CSng(txtMax.Text)) Then
            txtMin.Text = txtMax.Text
        End If
    End Sub

    Private Sub frmTrendSetup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    End Sub

    Private Sub lstLoops_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLoops.SelectedIndexChanged
        Dim liLoop As Integer
        Dim loLoop As clsB310Loop

        ' Ignores selection changes that InitializeSetup makes while filling the list.
        If mbInitSetup Then Exit Sub
        If (lstLoops.SelectedIndex < 1) Then
            miSelLp = -1
            Exit Sub
        End If
        ' The slot is found by LpName, so with duplicate names the first slot wins. A null slot
        ' sets miSelLp to -1, but the scan goes on.
        For liLoop = 0 To 31
            loLoop = moLogger(miUnit, liLoop)
            If (Not loLoop Is Nothing) Then
                If (loLoop.LpName = CStr(lstLoops.SelectedItem)) Then
                    miSelLp = liLoop
                    ' Cleared first for the same reason as in InitializeSetup. The new range comes
                    ' from the loop's SP limits.
                    txtMin.Text = ""
                    txtMax.Text = FormatDecimal(miUnit, miSelLp, CStr(loLoop.SPHighLimit))
                    txtMin.Text = FormatDecimal(miUnit, miSelLp, CStr(loLoop.SPLowLimit))
                    Exit For
                End If
            Else
                miSelLp = -1
            End If
        Next liLoop
    End Sub
#End Region

    ''' <summary>
    ''' Each edit to either box re-checks the span, adjusting the box that was edited.
    ''' </summary>
    Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
        ValidateRange("Max")
    End Sub


    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    ''' <summary>
    ''' Zeroing the selection length on mouse move keeps the value from being highlighted by
    ''' dragging.
    ''' </summary>
    Private Sub txtMax_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMax.MouseMove
        txtMax.SelectionLength = 0
    End Sub

    Private Sub txtMin_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMin.MouseMove
        txtMin.SelectionLength = 0
    End Sub
    Private Sub txtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged
        ValidateRange("Min")
    End Sub
    ''' <summary>
    ''' ChgItem names the box just edited, and only that box is moved. For example, with one decimal
    ''' place, min 10 and max edited to 10.2, the span 0.2 is below 0.5, so max becomes 10.5.
    ''' Setting the box fires TextChanged again, which re-runs this check on the adjusted value.
    ''' </summary>
    Private Sub ValidateRange(ByVal ChgItem As String)
        Dim lMinDiff As Single
        ' Skips the check when no loop is selected, the unit is outside 0–3, or either box is
        ' non-numeric, such as while blanked during setup.
        If (miSelLp < 0 Or miSelLp > 31) Then Exit Sub
        If (miUnit < 0 Or miUnit > 3) Then Exit Sub
        If (Not IsNumeric(txtMax.Text)) Then Exit Sub
        If (Not IsNumeric(txtMin.Text)) Then Exit Sub
        ' The span comes from goLoops, not the logger. For decimal places outside 0–3, lMinDiff
        ' stays 0, so only a max below the min is corrected, to equal it.
        Select Case (goLoops(miUnit, miSelLp).DecimalPlaces)
            Case 0
                lMinDiff = 5
            Case 1
                lMinDiff = 0.5
            Case 2
                lMinDiff = 0.05
            Case 3
                lMinDiff = 0.005
        End Select
        If (CSng(txtMax.Text) - CSng(txtMin.Text) < lMinDiff) Then
            If (ChgItem = "Max") Then
                txtMax.Text = FormatDecimal(miUnit, miSelLp, CStr(CSng(txtMin.Text) + lMinDiff))
            ElseIf (ChgItem = "Min") Then
                txtMin.Text = FormatDecimal(miUnit, miSelLp, CStr(CSng(txtMax.Text) - lMinDiff))
            End If
        End If


    End Sub
End Class
