' Manages the lifecycle of the cascade settings screen, so that edits to its five cascades are
' saved before the form closes, hides or switches unit. A five-element dirty-flag array, indexed 0
' to 4, records which cascades have changed. Closing, hiding and unit changes all check those
' flags and make a single call to SaveAllCascades when any flag is set. SaveAllCascades saves each
' dirty cascade behind a progress window and then clears every flag. Activation refills the
' controls and runs the unit-change path, which either leaves the screen when the unit is locked
' or saves, reloads and resets.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports system.drawing.printing
Imports B310CTRL
Partial Public Class frmCasc1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one loop's full settings for a combo box entry, including set-point and output limits,
    ''' cascade offset and gain, and the loop's input and output device types.
    ''' </summary>
    Structure LpItems
        Public LoopName As String
        Public LoopNumber As Integer
        Public LoopType As Integer
        Public LoopActive As Boolean
        Public CboIdx As Integer
        Public MinSet As Double
        Public MaxSet As Double
        Public MaxOut As Double
        Public MinOut As Double
        Public CascOffset As Double
        Public CascGain As Double
        Public casclinear As Integer
        Public ControlLoop As Integer
        Public Primary As Integer
        Public OutDevA As Integer
        Public InpDev As Integer
        Public InpType As clsB310Loop.InType
        Public OutAType As clsB310Loop.OutType
        ''' <summary>
        ''' A ComboBox with no DisplayMember shows each item's ToString, so this override makes the
        ''' entry display the loop name instead of the structure's type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return LoopName
        End Function

    End Structure

    '*********************************************************************
    ' Structure SimpleLpItems 
    ' (holds an item for the combo boxes where only the loop name is required to be listed)
    Structure SimpleLpItems
        Public LoopName As String
        Public LoopNumber As Integer
        Public CboIdx As Integer
        ''' <summary>
        ''' Gives the lighter entry the same name-only display as LpItems, while keeping the loop
        ''' number and combo index for lookups.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return LoopName
        End Function
    End Structure

    '*********************************************************************

    Private Sub Panel4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel4.Leave
        Try

        Catch ex As Exception
            ' Shows the message and stack trace to the user and writes them to the log file only
            ' when an event logger exists; the caption tag identifies which panel's handler
            ' failed.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-PanelLeave4")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub


    Private Sub Panel2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.Leave
        Try

        Catch ex As Exception
            ' Same reporting as the other panel handlers, with a caption tag naming this panel.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-PanelLeave2")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub


    Private Sub Panel5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel5.Leave
        Try

        Catch ex As Exception
            ' Same reporting again, tagged for this panel so log entries can be told apart.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-PanelLeave5")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub


    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint


    End Sub

    ''' <summary>
    ''' One SaveAllCascades call covers all five cascades because it checks each flag itself; Exit
    ''' For keeps it from running once per dirty flag.
    ''' </summary>
    Private Sub frmCasc1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        For lp1 As Integer = 0 To 4
            If bCascDirty(lp1) = True Then
                ' save cascade
                SaveAllCascades()
                Exit For
            End If
        Next lp1


    End Sub

    '*********************************************************************
    Private Sub SaveAllCascades()
        ' The progress bar runs from 0 to 5, one step for each cascade slot, and advances whether
        ' or not that slot was saved.
        Dim sPrg As New frmProgress
        sPrg.Text = "Saving Cascade Settings"
        sPrg.lblStatus.Text = ""

        sPrg.pbProgress.Minimum = 0
        sPrg.pbProgress.Maximum = 5
        sPrg.pbProgress.Value = 0
        sPrg.Show()
        sPrg.Refresh()
        Try


        ' Flag index k is saved as cascade k+1. For example, if only bCascDirty(2) is set, only
        ' SaveCasc(3) runs, while the bar still moves through 1 to 4.
        If bCascDirty(0) = True Then
            ' save cascade
            SaveCasc(1)
        End If
        sPrg.pbProgress.Value = 1
        sPrg.Refresh()

        If bCascDirty(1) = True Then
            ' save cascade
            SaveCasc(2)
        End If
        sPrg.pbProgress.Value = 2
        sPrg.Refresh()

        If bCascDirty(2) = True Then
            ' save cascade
            SaveCasc(3)
        End If
        sPrg.pbProgress.Value = 3
        sPrg.Refresh()

        If bCascDirty(3) = True Then
            ' save cascade
            SaveCasc(4)
        End If
        sPrg.pbProgress.Value = 4
        sPrg.Refresh()

        If bCascDirty(4) = True Then
            ' save cascade
            SaveCasc(5)
        End If

        Finally
            ' The Finally block closes the progress window even when a save throws. The exception
            ' then passes to the caller, so the flag reset below is skipped and the flags stay
            ' set.
            sPrg.Close()
        End Try
        Me.Refresh()

        ' All flags are cleared after saving, including those that were already clean.
        For lp1 As Integer = 0 To 4 ' clean up the flags
            bCascDirty(lp1) = False
        Next lp1

    End Sub

    Private Sub Pnlcasc_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pnlcasc.Paint

    End Sub

    '*********************************************************************
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        ' if the form is active and a new unit is talked to, update the display
        ' if the form is not active, no need to update the display

        If objController(NewUnit).OITLocked Then
            ' Closing the form raises its Closing handler, which saves any dirty cascades before
            ' the main form switches to screen 0.
            Me.Close()
            MainForm.ChangeScreen(0)
        Else
            ' if the current values have changed for any loops, save them first
            For lp1 As Integer = 0 To 4
                If bCascDirty(lp1) = True Then
                    SaveAllCascades()
                    Exit For
                End If
            Next lp1
            WrkgUnit = NewUnit

            ' FillLpFrom must add at least one item, because setting SelectedIndex to 0 on an
            ' empty combo box throws ArgumentOutOfRangeException.
            FillAllcasc1()
            FillLpFrom()
            Me.cboLpFrom.SelectedIndex = 0
            ' The values just loaded match the unit, so the flags are reset and nothing is saved
            ' needlessly on the next close or hide.
            For lp1 As Integer = 0 To 4 ' clean up the flags
                bCascDirty(lp1) = False
            Next lp1
        End If

    End Sub


    ''' <summary>
    ''' Each MouseMove clears the selection length, which drops any highlighted text in the box. The
    ''' same handler is repeated for all 20 minimum and maximum output and set-point boxes.
    ''' </summary>
    Private Sub txtMaxOut1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxOut1.MouseMove
        txtMaxOut1.SelectionLength = 0
    End Sub

    Private Sub txtMaxOut2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxOut2.MouseMove
        txtMaxOut2.SelectionLength = 0
    End Sub

    Private Sub txtMaxOut3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxOut3.MouseMove
        txtMaxOut3.SelectionLength = 0
    End Sub

    Private Sub txtMaxOut4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxOut4.MouseMove
        txtMaxOut4.SelectionLength = 0
    End Sub

    Private Sub txtMaxOut5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxOut5.MouseMove
        txtMaxOut5.SelectionLength = 0
    End Sub

    Private Sub txtMaxSet1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxSet1.MouseMove
        txtMaxSet1.SelectionLength = 0
    End Sub

    Private Sub txtMaxSet2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxSet2.MouseMove
        txtMaxSet2.SelectionLength = 0
    End Sub

    Private Sub txtMaxSet3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxSet3.MouseMove
        txtMaxSet3.SelectionLength = 0
    End Sub

    Private Sub txtMaxSet4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxSet4.MouseMove
        txtMaxSet4.SelectionLength = 0
    End Sub

    Private Sub txtMaxSet5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxSet5.MouseMove
        txtMaxSet5.SelectionLength = 0
    End Sub

    Private Sub txtMinOut1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinOut1.MouseMove
        txtMinOut1.SelectionLength = 0
    End Sub

    Private Sub txtMinOut2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinOut2.MouseMove
        txtMinOut2.SelectionLength = 0
    End Sub

    Private Sub txtMinOut3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinOut3.MouseMove
        txtMinOut3.SelectionLength = 0
    End Sub

    Private Sub txtMinOut4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinOut4.MouseMove
        txtMinOut4.SelectionLength = 0
    End Sub

    Private Sub txtMinOut5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinOut5.MouseMove
        txtMinOut5.SelectionLength = 0
    End Sub

    Private Sub txtMinSet1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinSet1.MouseMove
        txtMinSet1.SelectionLength = 0
    End Sub

    Private Sub txtMinSet2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinSet2.MouseMove
        txtMinSet2.SelectionLength = 0
    End Sub

    Private Sub txtMinSet3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinSet3.MouseMove
        txtMinSet3.SelectionLength = 0
    End Sub

    Private Sub txtMinSet4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinSet4.MouseMove
        txtMinSet4.SelectionLength = 0
    End Sub

    Private Sub txtMinSet5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMinSet5.MouseMove
        txtMinSet5.SelectionLength = 0
    End Sub

    '*********************************************************************
    Private Sub frmCasc1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Only the hide transition triggers a save, so showing the form never writes anything. The
        ' check is the same single-call loop used on Closing.
        If Not Me.Visible Then
            For lp1 As Integer = 0 To 4
                If bCascDirty(lp1) = True Then
                    ' save cascade
                    SaveAllCascades()
                    Exit For
                End If
            Next lp1
        End If
    End Sub

    ''' <summary>
    ''' This runs every time the form gains focus. FillControls comes first, then ChangeUnitUpdate
    ''' saves any pending edits and reloads from UnitNumber, or leaves the screen if that unit is
    ''' locked.
    ''' </summary>
    Private Sub frmCasc1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        FillControls()
        ChangeUnitUpdate(UnitNumber)

    End Sub

    '*********************************************************************


End Class
