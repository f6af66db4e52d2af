' Shows the alarm history of one unit, or of one of its loops, as a grid of twelve label rows.
' Each row holds an index, a loop name, an error time, an acknowledge time and a description. The
' constructor only colours and captions the four panels. At Load, FillData copies history records
' from GetFileHisAlarms into aryAlarms, FillInTable writes a twelve-row slice of them into the
' labels, and SetupPanel4 adds the loop name to the title. The Up and Down buttons move iBegin and
' repaint, Purge deletes the unit's records and blanks the grid, and ChangeUnitUpdate reloads
' everything for another unit.
Partial Public Class frmAlarmHistory

    ''' <summary>
    ''' Number of visible rows, matching the twelve labels each Get* function maps. FillInTable also
    ''' uses it as the character limit for loop names.
    ''' </summary>
    Private Const DISPROWS As Integer = 12
    ''' <summary>
    ''' Position in aryAlarms of the record shown in the top row. FillInTable applies it only when
    ''' there are at least 13 records. The Up and Down buttons move it, and ChangeUnitUpdate resets
    ''' it to 0.
    ''' </summary>
    Dim iBegin As Integer = 0
    ''' <summary>
    ''' These untyped colour fields take their values from the shared palette when the instance is
    ''' created, and the SetupPanel methods use them.
    ''' </summary>
    Dim clrTtleBack = clrTitleBack
    Dim clrTtleFore = clrTitleFore
    Dim clrLabelBack = clrTextDefaultBack
    Dim clrLabelFore = clrTextDefaultFore
    Dim clrCmdBack = clrInnerButtonBack
    Dim clrCmdFore = clrInnerButtonFore
    ''' <summary>
    ''' The default 255 equals Byte.MaxValue, which FillData treats as "no single loop": it reads
    ''' the whole unit's history and leaves sLoop empty.
    ''' </summary>
    Private iLoop As Integer = 255
    ''' <summary>
    ''' Unit whose history is read and purged; also the first index into goLoops and objController.
    ''' </summary>
    Private iUnit As Integer = 255
    ''' <summary>
    ''' Loop name shown after the title text; FillData sets it, and it stays empty in whole-unit
    ''' mode.
    ''' </summary>
    Private sLoop As String = ""
    Private sPrvScreenLabel As String
    ''' <summary>
    ''' Display copy of the records from the last FillData; it always has at least one element, and
    ''' an element with Index -1 marks an empty history.
    ''' </summary>
    Private aryAlarms(0) As STRAlarms

    ''' <summary>
    ''' Only styles the controls here; no data is read until the Load event runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        InitDisplay()
    End Sub

    Public Property LoopNumber()
        Get
            Return Nothing
        End Get
        Set(ByVal iVALUE)
            ' Must be set before the form loads, because FillData reads iLoop at Load; only the
            ' setter touches the field.
            iLoop = iVALUE
        End Set
    End Property
    Public Property UnitNumber()
        Get
            Return Nothing
        End Get
        Set(ByVal iVALUE)
            ' Must also be set before Load, since both FillData and Purge read iUnit.
            iUnit = iVALUE
        End Set
    End Property

    ''' <summary>
    ''' Screen label that the Back button hands to MainForm.ChangeScreenDisp when this form closes.
    ''' </summary>
    Public Property PreviousScreenLabel() As String
        Get
            Return sPrvScreenLabel
        End Get
        Set(ByVal value As String)
            sPrvScreenLabel = value
        End Set
    End Property


    ''' <summary>
    ''' Form-local copy of the fields one history record needs for display; Index -1 is the
    ''' empty-history marker set by FillData.
    ''' </summary>
    Private Structure STRAlarms
        Public Index As Long
        Public LoopName As String
        Public TimeOfError As String
        Public AckTime As String
        Public Desc As String
    End Structure

    ''' <summary>
    ''' Order matters: FillData fills aryAlarms and sLoop, which FillInTable and SetupPanel4 then
    ''' read.
    ''' </summary>
    Private Sub frmAlarmCurrent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.INFO, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, "frmAlarmHistory Load")
            End If

            FillData()
            FillInTable()
            SetupPanel4()

        Catch ex As Exception
            ' Every method here follows this pattern: it shows the message and stack trace, then
            ' logs them when EvLogger exists, and the rest of the method is skipped.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-Load")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' SetupPanel4 runs here while sLoop is still empty; Load runs it again after FillData so the
    ''' loop name appears.
    ''' </summary>
    Private Sub InitDisplay()
        PositionScreen(Me)

        Me.BackColor = clrFormBack

        SetupPanel1()
        SetupPanel2()
        SetupPanel3()
        SetupPanel4()
    End Sub

    Private Sub SetupPanel1()
        Try
            Dim iLoopVar As Integer = 0
            Panel1.BackColor = clrFormBack

            ' Rows 0 to 11 cover every label the getters return; the Nothing checks cover indices
            ' the getters don't map.
            For iLoopVar = 0 To 11
                Dim lbl As Label
                lbl = GetIndex(iLoopVar)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    lbl.Font = sFont
                    lbl.BackColor = clrLabelBack
                    lbl.ForeColor = clrLabelFore
                End If
                lbl = GetDesc(iLoopVar)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    lbl.Font = sFont
                    lbl.BackColor = clrLabelBack
                    lbl.ForeColor = clrLabelFore
                End If
                lbl = GetLpName(iLoopVar)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    lbl.Font = sFont
                    lbl.BackColor = clrLabelBack
                    lbl.ForeColor = clrLabelFore
                End If
                lbl = GetTime(iLoopVar)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    lbl.Font = sFont
                    lbl.BackColor = clrLabelBack
                    lbl.ForeColor = clrLabelFore
                End If
                lbl = GetAckTime(iLoopVar)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    lbl.Font = sFont
                    lbl.BackColor = clrLabelBack
                    lbl.ForeColor = clrLabelFore
                End If
            Next iLoopVar
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-SetupPanel1")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub SetupPanel2()
        Try
            Panel2.BackColor = clrTtleBack

            ' Header captions come from RM.Rs by key, so they follow whatever text the resource
            ' lookup returns.
            lblIndex.Text = RM.Rs("IDX")
            lblIndex.TextAlign = ContentAlignment.MiddleCenter

            lblIndex.Font = stbFont
            lblIndex.BackColor = clrTtleBack
            lblIndex.ForeColor = clrTtleFore

            lblLpName.Text = RM.Rs("LPNM")
            lblLpName.TextAlign = ContentAlignment.MiddleCenter

            lblLpName.Font = stbFont
            lblLpName.BackColor = clrTtleBack
            lblLpName.ForeColor = clrTtleFore

            lblTime.Text = RM.Rs("ERRT")
            lblTime.TextAlign = ContentAlignment.MiddleCenter

            lblTime.Font = stbFont
            lblTime.BackColor = clrTtleBack
            lblTime.ForeColor = clrTtleFore

            lblAkTm.Text = RM.Rs("ACKT")
            lblAkTm.TextAlign = ContentAlignment.MiddleCenter

            lblAkTm.Font = stbFont
            lblAkTm.BackColor = clrTtleBack
            lblAkTm.ForeColor = clrTtleFore

            lblDesc.Text = RM.Rs("DESC")
            lblDesc.TextAlign = ContentAlignment.MiddleCenter

            lblDesc.Font = stbFont
            lblDesc.BackColor = clrTtleBack
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-SetupPanel2")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub SetupPanel3()
        Try
            Panel3.BackColor = clrFormBack

            cmdPurge.TextAlign = ContentAlignment.MiddleCenter
            cmdPurge.Text = RM.Rs("PRG")
            cmdPurge.Font = sFont
            cmdPurge.BackColor = clrCmdBack
            cmdPurge.ForeColor = clrCmdFore

            cmdBack.TextAlign = ContentAlignment.MiddleCenter
            ' The Back caption is fixed text rather than a RM.Rs lookup.
            cmdBack.Text = "<<<"
            cmdBack.Font = sFont
            cmdBack.BackColor = clrCmdBack
            cmdBack.ForeColor = clrCmdFore
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-SetupPanel3")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub SetupPanel4()
        Try
            Panel4.BackColor = Color.White

            lblTitle.TextAlign = ContentAlignment.MiddleCenter
            lblTitle.BackColor = Color.White
            lblTitle.ForeColor = Color.Red
            lblTitle.Font = sFont
            ' In whole-unit mode sLoop is empty, so the title is the caption followed by two
            ' spaces.
            lblTitle.Text = RM.Rs("AHIS") & "  " & sLoop
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-SetupPanel4")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub FillData()
        Try
            Dim dTbl As New DataTable
            Dim i As Integer = 0
            Dim aryAlms(0) As Globals.AlarmStruct
            Dim iItemCount As Integer = 0
            Dim iAlarmNumber As Integer = 0

            ' Compares against Byte.MaxValue (255), the default of iLoop; in that case the fixed
            ' value 200 is passed where a loop number would go.
            If iLoop = Byte.MaxValue Then
                sLoop = ""
                iItemCount = GetFileHisAlarms(iUnit, 200, aryAlms)
            Else
                ' goLoops is indexed by unit then loop; the loop name becomes part of the title.
                sLoop = Globals.goLoops(iUnit, iLoop).LpName
                iItemCount = GetFileHisAlarms(iUnit, iLoop, aryAlms)
            End If

            ' With no entries, the array is reset to a single element. Index -1 on that element
            ' tells FillInTable to leave the index cell blank.
            If iItemCount = 0 Then
                ' The empty case leaves one element so FillInTable still has a row 0 to read; its
                ' other fields stay Nothing and show as blank.
                ReDim aryAlarms(0)
                aryAlarms(0).Index = -1
                Exit Sub
            End If

            ' Sized to the count GetFileHisAlarms returned; for example, 5 records give
            ' aryAlarms(0) to aryAlarms(4).
            ReDim aryAlarms(iItemCount - 1)

            ' If copying fails partway, the remaining elements keep default values (Index 0,
            ' Nothing strings) and are still displayed.
            Try
                For i = 0 To iItemCount - 1
                    aryAlarms(i).Index = aryAlms(i).idx
                    aryAlarms(i).LoopName = aryAlms(i).LpName
                    aryAlarms(i).TimeOfError = aryAlms(i).TimeOfAlarm
                    aryAlarms(i).AckTime = aryAlms(i).TimeOfAck
                    aryAlarms(i).Desc = aryAlms(i).Description
                Next i
            Catch ex As Exception
                MsgBox(ex.Message)
                If (EvLogger Is Nothing) = False Then
                    EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
                End If
            End Try

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-FillDataOuter")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Public Sub FillInTable()
        Dim lbl As Label
        Dim iStart As Integer = 0
        Dim iCounter As Integer = 0
        Dim iRow As Integer = 0

        Try
            ' Blanks all twelve rows first, so rows past the last record stay empty when there are
            ' fewer than twelve records.
            ClearTable()

            ' UBound >= 12 means 13 or more records; with 12 or fewer, the grid always starts at
            ' record 0 whatever iBegin holds.
            If UBound(aryAlarms) >= DISPROWS Then
                iStart = iBegin
            Else
                iStart = 0
            End If

            ' The loop runs over every record, but the getters return Nothing for rows above 11.
            ' All array reads sit inside those checks, so only records iStart to iStart+11 are
            ' read. For example, 20 records with iBegin 3 show records 3 to 14.
            For iRow = 0 To UBound(aryAlarms)
                lbl = GetIndex(iRow)
                If lbl Is Nothing = False Then
                    ' Index -1 is the marker FillData writes when the history is empty.
                    If aryAlarms(iStart + iRow).Index = -1 Then
                        lbl.Text = ""
                    Else
                        lbl.Text = aryAlarms(iStart + iRow).Index
                    End If
                End If
                lbl = GetLpName(iRow)
                If lbl Is Nothing = False Then
                    ' Cuts the loop name to its first 12 characters, reusing DISPROWS as the
                    ' length.
                    lbl.Text = Strings.Left(aryAlarms(iStart + iRow).LoopName, DISPROWS)
                End If
                lbl = GetTime(iRow)
                If lbl Is Nothing = False Then
                    lbl.Text = aryAlarms(iStart + iRow).TimeOfError
                End If
                lbl = GetAckTime(iRow)
                If lbl Is Nothing = False Then
                    lbl.Text = aryAlarms(iStart + iRow).AckTime
                End If
                lbl = GetDesc(iRow)
                If lbl Is Nothing = False Then
                    lbl.Text = aryAlarms(iStart + iRow).Desc
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-FillInTable")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole-unit history (the same 200 argument as FillData's whole-unit branch),
    ''' whatever iLoop holds. Each record is then removed by its idx through RemoveHisRecord, so a
    ''' single-loop view also purges the unit's other loops.
    ''' </summary>
    Private Sub Purge()
        Dim i As Integer = 0
        Dim IDs(1) As Integer
        Dim stralm() As Globals.AlarmStruct
        Dim iIndex As Integer = 0
        Dim iItemCount As Integer

        Try
            Dim dTbl As New DataTable

            ReDim stralm(0)

            iItemCount = GetFileHisAlarms(iUnit, 200, stralm)
            If iItemCount > 0 Then
                For i = 0 To iItemCount - 1
                    iIndex = stralm(i).idx
                    RemoveHisRecord(iUnit, iIndex)
                    ' The unit list can be longer than aryAlarms, for example when only one loop
                    ' was loaded, so only existing elements are cleared.
                    If i <= UBound(aryAlarms) Then
                        aryAlarms(i) = Nothing
                    End If
                Next i
            End If
            ' Leaves a single default element whose Index is 0, not the -1 marker. The grid is
            ' blanked by ClearTable rather than refilled, and iBegin keeps its value.
            ReDim aryAlarms(0)

            ClearTable()
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-cmdPurge")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Resets only the text of the five label columns; the fonts and colours set by SetupPanel1
    ''' stay.
    ''' </summary>
    Private Sub ClearTable()
        Dim iNameCount As Integer = 0
        Dim lbl As Label
        Try
            For iNameCount = 0 To 11
                lbl = GetIndex(iNameCount)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                End If
                lbl = GetLpName(iNameCount)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                End If
                lbl = GetTime(iNameCount)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                End If
                lbl = GetAckTime(iNameCount)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                End If
                lbl = GetDesc(iNameCount)
                If lbl Is Nothing = False Then
                    lbl.Text = ""
                End If
            Next iNameCount
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-ClearTable")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Maps a row number 0 to 11 to its loop-name label and returns Nothing outside that range; the
    ''' other four getters follow the same mapping.
    ''' </summary>
    Private Function GetLpName(ByVal Index As Integer) As Label
        Select Case Index
            Case 0 : Return lblLpN1
            Case 1 : Return lblLpN2
            Case 2 : Return lblLpN3
            Case 3 : Return lblLpN4
            Case 4 : Return lblLpN5
            Case 5 : Return lblLpN6
            Case 6 : Return lblLpN7
            Case 7 : Return lblLpN8
            Case 8 : Return lblLpN9
            Case 9 : Return lblLpN10
            Case 10 : Return lblLpN11
            Case 11 : Return lblLpN12
            Case Else : Return Nothing
        End Select
    End Function

    Private Function GetTime(ByVal Index As Integer) As Label
        Select Case Index
            Case 0 : Return lblTm1
            Case 1 : Return lblTm2
            Case 2 : Return lblTm3
            Case 3 : Return lblTm4
            Case 4 : Return lblTm5
            Case 5 : Return lblTm6
            Case 6 : Return lblTm7
            Case 7 : Return lblTm8
            Case 8 : Return lblTm9
            Case 9 : Return lblTm10
            Case 10 : Return lblTm11
            Case 11 : Return lblTm12
            Case Else : Return Nothing
        End Select
    End Function

    Private Function GetAckTime(ByVal Index As Integer) As Label
        Select Case Index
            Case 0 : Return lblAkTm1
            Case 1 : Return lblAkTm2
            Case 2 : Return lblAkTm3
            Case 3 : Return lblAkTm4
            Case 4 : Return lblAkTm5
            Case 5 : Return lblAkTm6
            Case 6 : Return lblAkTm7
            Case 7 : Return lblAkTm8
            Case 8 : Return lblAkTm9
            Case 9 : Return lblAkTm10
            Case 10 : Return lblAkTm11
            Case 11 : Return lblAkTm12
            Case Else : Return Nothing
        End Select
    End Function

    Private Function GetIndex(ByVal Index As Integer) As Label
        Select Case Index
            Case 0 : Return lblInd1
            Case 1 : Return lblInd2
            Case 2 : Return lblInd3
            Case 3 : Return lblInd4
            Case 4 : Return lblInd5
            Case 5 : Return lblInd6
            Case 6 : Return lblInd7
            Case 7 : Return lblInd8
            Case 8 : Return lblInd9
            Case 9 : Return lblInd10
            Case 10 : Return lblInd11
            Case 11 : Return lblInd12
            Case Else : Return Nothing
        End Select
    End Function

    Private Function GetDesc(ByVal Index As Integer) As Label
        Select Case Index
            Case 0 : Return lblDes1
            Case 1 : Return lblDes2
            Case 2 : Return lblDes3
            Case 3 : Return lblDes4
            Case 4 : Return lblDes5
            Case 5 : Return lblDes6
            Case 6 : Return lblDes7
            Case 7 : Return lblDes8
            Case 8 : Return lblDes9
            Case 9 : Return lblDes10
            Case 10 : Return lblDes11
            Case 11 : Return lblDes12
            Case Else : Return Nothing
        End Select
    End Function
    Private Sub cmdPurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPurge.Click
        Purge()
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Try
            ' Switches the main form back to the saved screen before this form is closed.
            MainForm.ChangeScreenDisp(sPrvScreenLabel)
            Close()
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-cmdBack")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        Try
            ' Does nothing once the last record is in the bottom row. With 20 records (UBound 19),
            ' iBegin climbs to 8 (8 + 12 = 20 > 19), showing records 8 to 19.
            If iBegin + DISPROWS > UBound(aryAlarms) Then
            Else
                iBegin += 1
                FillInTable()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-cmdDown")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        Try
            ' Keeps iBegin from going below 0, so the top row never passes the first record.
            If iBegin > 0 Then
                iBegin -= 1
                FillInTable()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmHistory-cmdUP")
            If (EvLogger Is Nothing) = False Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)

        ' If the new unit's controller is locked, this form closes and the main form shows screen
        ' 0 instead of the new unit's history.
        If objController(NewUnit).OITLocked = True Then
            Me.Close()
            MainForm.ChangeScreen(0)
            Exit Sub
        End If

        iUnit = NewUnit
        ' Starts the new unit's list at its first record, since the old offset may exceed the new
        ' list's length.
        iBegin = 0
        ' A single-loop list moves to loop 0 (Byte.MinValue). The whole-unit list, iLoop
        ' Byte.MaxValue, is kept.
        If iLoop <> Byte.MaxValue Then iLoop = Byte.MinValue
        ' Same order as Load: reload the records, repaint the rows, then retitle with the new
        ' sLoop.
        FillData()
        FillInTable()
        SetupPanel4()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

End Class
