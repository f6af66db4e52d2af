' Edits the cascade settings of five rows, where each row has a loop combo box, an active button
' and MinSet/MinOut text boxes. Each row's current loop number lives in its own field (iLp1, ilp2
' to ilp5), and row n's dirty flag is bCascDirty(n - 1). Choosing a loop in a row's combo offers
' the row's previous loop back to all five lists through AddItem and takes the new choice out
' through RemoveItem. It then calls ChangeCascFrom for the previous loop, stores the new number
' and redraws the row with FillRow. Text edits parse a number into the AllCasc entry whose
' LoopNumber equals the row's loop, while text box clicks hand off to CallNumber. Loop number 32
' is special-cased: AddItem never adds it, and a row holding it skips ChangeCascFrom and ignores
' its active button.
Option Strict On
Option Explicit On 

Imports B310CTRL
Partial Public Class frmCasc1
Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Offers obj to all five loop combo boxes and adds the same instance to each list that has no
    ''' item with an equal LoopNumber, so this path never creates two entries with one number in a
    ''' list.
    ''' </summary>
    Private Sub AddItem(ByVal obj As SimpleLpItems, ByVal idx As Integer)

        Try
            Dim lp As New SimpleLpItems
            Dim found As Boolean = False

            ' Returning before any list is touched means that when a row leaves loop 32, the
            ' number 32 is never offered back to the lists.
            If obj.LoopNumber = 32 Then Exit Sub

            ' found must be cleared before each list so that a hit in one combo box cannot
            ' suppress the add in another.
            found = False
            ' For Each casts every item to SimpleLpItems, so a list item of another type throws
            ' into the Catch and leaves the later combo boxes unchecked. Example: if cboLp1 holds
            ' loops 3 and 7 and obj is loop 7, cboLp1 is left as is, but cboLp2 to cboLp5 are
            ' still checked on their own.
            For Each lp In cboLp1.Items
                If lp.LoopNumber = obj.LoopNumber Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                ' Refresh repaints the combo box so the added entry shows at once.
                cboLp1.Items.Add(obj)
                cboLp1.Refresh()
            End If

            found = False
            For Each lp In cboLp2.Items
                If lp.LoopNumber = obj.LoopNumber Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cboLp2.Items.Add(obj)
                cboLp2.Refresh()
            End If

            found = False
            For Each lp In cboLp3.Items
                If lp.LoopNumber = obj.LoopNumber Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cboLp3.Items.Add(obj)
                cboLp3.Refresh()
            End If


            found = False
            For Each lp In cboLp4.Items
                If lp.LoopNumber = obj.LoopNumber Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cboLp4.Items.Add(obj)
                cboLp4.Refresh()
            End If

            found = False
            For Each lp In cboLp5.Items
                If lp.LoopNumber = obj.LoopNumber Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cboLp5.Items.Add(obj)
                cboLp5.Refresh()
            End If

        Catch ex As Exception
            ' The error is shown with its stack trace and is written to the log file only when
            ' EvLogger has been set. Lists updated before the failure keep their new entries.
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-AddItem")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Row 1's loop selection. Rows 2 to 5 repeat these steps with their own field, dirty index and
    ''' row number.
    ''' </summary>
    Private Sub cboLp1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLp1.SelectedIndexChanged
        Dim j As Integer
        Dim lp As SimpleLpItems
        Dim LpToAdd As SimpleLpItems

        Try

            j = 0
            ' When SelectedIndex is -1 this indexing throws, and the Catch reports it. The
            ' selected item must also be a SimpleLpItems, or CType fails the same way.
            lp = CType(cboLp1.Items.Item(cboLp1.SelectedIndex), SimpleLpItems)
            ' Only a real change of loop number marks the row dirty and reshuffles the lists.
            ' Reselecting the same loop goes straight to the ChangeCascFrom and FillRow calls
            ' below.
            If lp.LoopNumber <> iLp1 Then
                bCascDirty(0) = True

                ' AllCasc is scanned from index 0 through MINOUT inclusive, and every entry
                ' matching the old loop is offered back without stopping at the first. AddItem's
                ' duplicate check still keeps one entry per number. Only the number and name are
                ' copied into the new SimpleLpItems.
                For j = 0 To MINOUT
                    If AllCasc(j).LoopNumber = iLp1 Then
                        LpToAdd = New SimpleLpItems
                        LpToAdd.LoopNumber = AllCasc(j).LoopNumber
                        LpToAdd.LoopName = AllCasc(j).LoopName
                        AddItem(LpToAdd, 0)
                    End If
                Next

                ' Remove this from comboboxes
                RemoveItem(lp, 1)
            End If

            ' This reads the old iLp1, so it must run before the next line overwrites it. Example:
            ' old 7, new 12 gives 7 offered back to the lists, 12 passed to RemoveItem,
            ' ChangeCascFrom(WrkgUnit, 7, -1), iLp1 = 12 and FillRow(1). When the old value is 32,
            ' no call is made.
            If iLp1 <> 32 Then
                Call ChangeCascFrom(WrkgUnit, iLp1, -1)
            End If
            iLp1 = lp.LoopNumber

            ' FillRow runs after the field is updated, so row 1 is drawn from the newly chosen
            ' loop.
            Call FillRow(1)

        Catch ex As Exception
            ' Each handler's message box title names that handler, which tells which row and
            ' control raised the error.
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cboLp1Select")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 5's loop selection uses field ilp5, dirty index 4, and row 5 for RemoveItem and FillRow.
    ''' The old loop is still offered back with idx 0.
    ''' </summary>
    Private Sub cboLp5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLp5.SelectedIndexChanged
        Dim j As Integer
        Dim lp As SimpleLpItems
        Dim LpToAdd As SimpleLpItems

        Try

            j = 0
            lp = CType(cboLp5.Items.Item(cboLp5.SelectedIndex), SimpleLpItems)
            ' An unchanged loop number leaves bCascDirty(4) and the lists alone.
            If lp.LoopNumber <> ilp5 Then
                bCascDirty(4) = True
                For j = 0 To MINOUT
                    If AllCasc(j).LoopNumber = ilp5 Then
                        LpToAdd = New SimpleLpItems
                        LpToAdd.LoopNumber = AllCasc(j).LoopNumber
                        LpToAdd.LoopName = AllCasc(j).LoopName
                        AddItem(LpToAdd, 0)
                    End If
                Next

                ' Remove this from comboboxes
                RemoveItem(lp, 5)
            End If
            ' This must use the old ilp5 before the next line overwrites it. A row leaving 32
            ' makes no ChangeCascFrom call.
            If ilp5 <> 32 Then
                Call ChangeCascFrom(WrkgUnit, ilp5, -1)
            End If
            ilp5 = lp.LoopNumber

            Call FillRow(5)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cboLp5Select")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 3's loop selection uses field ilp3, dirty index 2 and row number 3.
    ''' </summary>
    Private Sub cboLp3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLp3.SelectedIndexChanged
        Dim j As Integer
        Dim lp As SimpleLpItems
        Dim LpToAdd As SimpleLpItems

        Try

            j = 0
            lp = CType(cboLp3.Items.Item(cboLp3.SelectedIndex), SimpleLpItems)
            If lp.LoopNumber <> ilp3 Then
                bCascDirty(2) = True
                For j = 0 To MINOUT
                    If AllCasc(j).LoopNumber = ilp3 Then
                        LpToAdd = New SimpleLpItems
                        LpToAdd.LoopNumber = AllCasc(j).LoopNumber
                        LpToAdd.LoopName = AllCasc(j).LoopName
                        AddItem(LpToAdd, 0)
                    End If
                Next

                ' Remove this from comboboxes
                RemoveItem(lp, 3)
            End If
            ' ChangeCascFrom gets the loop row 3 is leaving, so the call stays ahead of the
            ' assignment below.
            If ilp3 <> 32 Then
                Call ChangeCascFrom(WrkgUnit, ilp3, -1)
            End If
            ilp3 = lp.LoopNumber

            Call FillRow(3)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cboLp3Select")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 4's loop selection uses field ilp4, dirty index 3 and row number 4.
    ''' </summary>
    Private Sub cboLp4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLp4.SelectedIndexChanged
        Dim j As Integer
        Dim lp As SimpleLpItems
        Dim LpToAdd As SimpleLpItems

        Try

            j = 0
            lp = CType(cboLp4.Items.Item(cboLp4.SelectedIndex), SimpleLpItems)
            If lp.LoopNumber <> ilp4 Then
                bCascDirty(3) = True
                For j = 0 To MINOUT
                    If AllCasc(j).LoopNumber = ilp4 Then
                        LpToAdd = New SimpleLpItems
                        LpToAdd.LoopNumber = AllCasc(j).LoopNumber
                        LpToAdd.LoopName = AllCasc(j).LoopName
                        AddItem(LpToAdd, 0)
                    End If
                Next

                ' Remove this from comboboxes
                RemoveItem(lp, 4)
            End If
            ' ChangeCascFrom gets the loop row 4 is leaving, so the call stays ahead of the
            ' assignment below.
            If ilp4 <> 32 Then
                Call ChangeCascFrom(WrkgUnit, ilp4, -1)
            End If
            ilp4 = lp.LoopNumber

            Call FillRow(4)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cboLp4Select")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 2's loop selection uses field ilp2, dirty index 1 and row number 2.
    ''' </summary>
    Private Sub cboLp2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLp2.SelectedIndexChanged
        Dim j As Integer
        Dim lp As SimpleLpItems
        Dim LpToAdd As SimpleLpItems

        Try

            j = 0
            lp = CType(cboLp2.Items.Item(cboLp2.SelectedIndex), SimpleLpItems)
            If lp.LoopNumber <> ilp2 Then
                bCascDirty(1) = True
                For j = 0 To MINOUT
                    If AllCasc(j).LoopNumber = ilp2 Then
                        LpToAdd = New SimpleLpItems
                        LpToAdd.LoopNumber = AllCasc(j).LoopNumber
                        LpToAdd.LoopName = AllCasc(j).LoopName
                        AddItem(LpToAdd, 0)
                    End If
                Next

                ' Remove this from comboboxes
                RemoveItem(lp, 2)
            End If
            ' ChangeCascFrom gets the loop row 2 is leaving, so the call stays ahead of the
            ' assignment below.
            If ilp2 <> 32 Then
                Call ChangeCascFrom(WrkgUnit, ilp2, -1)
            End If
            ilp2 = lp.LoopNumber

            Call FillRow(2)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cboLp2Select")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Passes the button and row 1's loop number to SetButton. A row whose loop is 32 ignores the
    ''' click and keeps its dirty flag unchanged.
    ''' </summary>
    Private Sub cmdActive1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActive1.Click
        Try
            If iLp1 = 32 Then Exit Sub

            Call SetButton(cmdActive1, iLp1)
            ' The flag is set only after SetButton returns, so if SetButton throws, the row is not
            ' marked dirty.
            bCascDirty(0) = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdActive1")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Row 2's active button, with the same rules as row 1, uses ilp2 and bCascDirty(1).
    ''' </summary>
    Private Sub cmdActive2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActive2.Click
        Try
            If ilp2 = 32 Then Exit Sub

            Call SetButton(cmdActive2, ilp2)
            bCascDirty(1) = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdActive2")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 3's active button uses ilp3 and bCascDirty(2).
    ''' </summary>
    Private Sub cmdActive3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActive3.Click
        Try
            If ilp3 = 32 Then Exit Sub

            Call SetButton(cmdActive3, ilp3)
            bCascDirty(2) = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdActive3")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 4's active button uses ilp4 and bCascDirty(3).
    ''' </summary>
    Private Sub cmdActive4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActive4.Click
        Try
            If ilp4 = 32 Then Exit Sub

            Call SetButton(cmdActive4, ilp4)
            bCascDirty(3) = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdActive4")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Row 5's active button uses ilp5 and bCascDirty(4).
    ''' </summary>
    Private Sub cmdActive5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActive5.Click
        Try
            If ilp5 = 32 Then Exit Sub

            Call SetButton(cmdActive5, ilp5)
            bCascDirty(4) = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdActive5")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes row 1's MinSet text into the AllCasc entry for loop iLp1.
    ''' </summary>
    Private Sub txtMinSet1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinSet1.TextChanged
        'Determine which loop is 1 then update that data
        Try
            Dim i As Integer

            ' The flag is set before parsing, so text that fails to convert still leaves the row
            ' marked dirty.
            bCascDirty(0) = True
            ' Only the first entry with a matching LoopNumber is updated. If none matches, nothing
            ' is written, but FillRow still runs.
            For i = 0 To MINOUT
                If iLp1 = AllCasc(i).LoopNumber Then
                    ' CDbl parses with the current culture, so "12.5" stores 12.5. Empty or
                    ' non-numeric text throws, which skips FillRow and shows the error box.
                    ' Because TextChanged fires on each change, clearing the box to retype raises
                    ' that box.
                    AllCasc(i).MinSet = CDbl(txtMinSet1.Text)
                    Exit For
                End If
            Next
            Call FillRow(1)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinSet1Chg")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtMinSet1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinSet1.Click
        Try
            ' Passes the text box, row number 1 and MINSET to CallNumber.
            Call CallNumber(txtMinSet1, 1, MINSET)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdMinSet2Click")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes row 2's MinSet to the AllCasc entry for ilp2, with row 1's parse and dirty rules.
    ''' </summary>
    Private Sub txtMinSet2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinSet2.TextChanged
        'Determine which loop is 2 then update that data
        Try
            Dim i As Integer

            bCascDirty(1) = True
            For i = 0 To MINOUT
                If ilp2 = AllCasc(i).LoopNumber Then
                    ' Conversion failure leaves MinSet unchanged, but bCascDirty(1) is already
                    ' set.
                    AllCasc(i).MinSet = CDbl(txtMinSet2.Text)
                    Exit For
                End If
            Next
            Call FillRow(2)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinSet2Chg")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes row 3's MinSet to the AllCasc entry for ilp3, then redraws row 3.
    ''' </summary>
    Private Sub txtMinSet3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinSet3.TextChanged
        'Determine which loop is 3 then update that data
        Try
            Dim i As Integer

            bCascDirty(2) = True
            For i = 0 To MINOUT
                If ilp3 = AllCasc(i).LoopNumber Then
                    ' The parse rules are the same as row 1's, and only the first matching entry
                    ' is written.
                    AllCasc(i).MinSet = CDbl(txtMinSet3.Text)
                    Exit For
                End If
            Next
            Call FillRow(3)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinSet3Chg")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Writes row 4's MinSet to the AllCasc entry for ilp4, then redraws row 4.
    ''' </summary>
    Private Sub txtMinSet4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinSet4.TextChanged
        'Determine which loop is 4 then update that data
        Try
            Dim i As Integer

            bCascDirty(3) = True
            For i = 0 To MINOUT
                If ilp4 = AllCasc(i).LoopNumber Then
                    ' The parse rules are the same as row 1's, and only the first matching entry
                    ' is written.
                    AllCasc(i).MinSet = CDbl(txtMinSet4.Text)
                    Exit For
                End If
            Next
            Call FillRow(4)


        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinSet4Chg")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Writes row 5's MinSet to the AllCasc entry for ilp5, then redraws row 5.
    ''' </summary>
    Private Sub txtMinSet5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinSet5.TextChanged
        'Determine which loop is 5 then update that data
        Try
            Dim i As Integer

            bCascDirty(4) = True
            For i = 0 To MINOUT
                If ilp5 = AllCasc(i).LoopNumber Then
                    ' The parse rules are the same as row 1's, and only the first matching entry
                    ' is written.
                    AllCasc(i).MinSet = CDbl(txtMinSet5.Text)
                    Exit For
                End If
            Next
            Call FillRow(5)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinSet5Chg")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtMinSet2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinSet2.Click
        Try
            ' Passes the text box, row number 2 and MINSET to CallNumber.
            Call CallNumber(txtMinSet2, 2, MINSET)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdMinSet2Click")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtMinSet3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinSet3.Click
        Try
            ' Passes the text box, row number 3 and MINSET to CallNumber.
            Call CallNumber(txtMinSet3, 3, MINSET)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdMinSet3Click")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtMinSet4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinSet4.Click
        Try
            ' Passes the text box, row number 4 and MINSET to CallNumber.
            Call CallNumber(txtMinSet4, 4, MINSET)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdMinSet4Click")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtMinSet5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinSet5.Click
        Try
            ' Passes the text box, row number 5 and MINSET to CallNumber.
            Call CallNumber(txtMinSet5, 5, MINSET)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-cmdMinSet5Click")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Takes the same steps as txtMinSet1_TextChanged but writes MinOut for the AllCasc entry
    ''' matching iLp1.
    ''' </summary>
    Private Sub txtMinOut1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinOut1.TextChanged
        'Determine which loop is 1 then update that data
        Try
            Dim i As Integer

            ' The dirty flag is set before the conversion, so a failed parse still marks row 1
            ' dirty.
            bCascDirty(0) = True
            For i = 0 To MINOUT
                If iLp1 = AllCasc(i).LoopNumber Then
                    ' Empty or non-numeric text makes CDbl throw, leaving MinOut unchanged and
                    ' skipping FillRow(1).
                    AllCasc(i).MinOut = CDbl(txtMinOut1.Text)
                    Exit For
                End If
            Next
            Call FillRow(1)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinOut1Chg")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub txtMinOut1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut1.Click
        Try
            ' Passes the text box, row number 1 and MINOUT to CallNumber. Here MINOUT is the
            ' argument, not the AllCasc scan bound used above.
            Call CallNumber(txtMinOut1, 1, MINOUT)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Cascade-TextMinOut1Clk")
            If Not EvLogger Is Nothing Then Call EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

End Class
