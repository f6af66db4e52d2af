' Keeps the cascade table AllCasc in step with the MinOut, MaxSet and MaxOut text boxes of a
' five-row grid. Each TextChanged handler first marks its row in bCascDirty. It then finds the
' AllCasc entry whose LoopNumber equals that row's loop number (iLp1, ilp2 to ilp5), stores the
' box text converted to Double, and calls FillRow for the row. Each Click handler passes the box,
' its row and a field code to CallNumber. bCascDirty is indexed from 0 (row 2 uses index 1), while
' FillRow and CallNumber take the row from 1. Every handler catches its own errors, shows them in
' a message box and logs them when a logger exists.
Imports B310CTRL

Partial Public Class frmCasc1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
#Region " Fields "
    ''' <summary>
    ''' MINOUT, MAXSET and MAXOUT are the codes passed to CallNumber to say which field a clicked
    ''' box holds. MINOUT's value, 31, is also the upper bound of every search loop below, so each
    ''' search visits AllCasc indexes 0 through 31, which is 32 entries.
    ''' </summary>
    Private Const MINOUT As Int32 = 31
    ''' <summary>
    ''' The code given to CallNumber by the MaxSet boxes.
    ''' </summary>
    Private Const MAXSET As Int32 = 32
    ''' <summary>
    ''' The code given to CallNumber by the MaxOut boxes.
    ''' </summary>
    Private Const MAXOUT As Int32 = 33


#End Region

    ''' <summary>
    ''' Row 2 MinOut edit: sets dirty flag index 1, searches for ilp2, writes MinOut and refreshes
    ''' display row 2.
    ''' </summary>
    Private Sub txtMinOut2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut2.TextChanged
        Try
            Dim inx As Int32
            ' The flag is set before the text is converted, so the row stays marked dirty even
            ' when the conversion below throws.
            bCascDirty(1) = True
            ' Linear search for the entry matching this row's loop number. If no entry matches,
            ' nothing is stored, but FillRow still runs.
            For inx = 0 To MINOUT
                If ilp2 = AllCasc(inx).LoopNumber Then
                    ' CDbl parses by the current culture. For example, "12.5" stores 12.5, while
                    ' text such as "abc" throws InvalidCastException and jumps to the Catch,
                    ' leaving MinOut unchanged.
                    AllCasc(inx).MinOut = CDbl(txtMinOut2.Text)
                    ' Stops at the first match. If iLp values repeat in AllCasc, say index 3 and
                    ' index 9 both hold loop 7, only index 3 is updated.
                    Exit For
                End If
            Next
            ' Redraws the grid row from the data just stored. It runs inside the Try, so a FillRow
            ' failure is reported the same way as a bad number.
            FillRow(2)
        Catch ex As Exception
            ' The user sees the exception message and stack trace. The title tag names this
            ' handler so the report can be traced to it.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut2Chg")
            ' Logging happens only when Globals.EvLogger has been set. The message box above
            ' appears either way.
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sends the row 2 MinOut box to CallNumber with row number 2 and the MINOUT field code. Any
    ''' exception it raises is shown and logged below.
    ''' </summary>
    Private Sub txtMinOut2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut2.Click
        Try
            CallNumber(txtMinOut2, 2, MINOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut2Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 3 MinOut edit: dirty index 2, loop ilp3, refresh row 3. The pattern is the same as row
    ''' 2.
    ''' </summary>
    Private Sub txtMinOut3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut3.TextChanged
        Try
            Dim inx As Int32
            ' Zero-based: row 3 maps to bCascDirty(2).
            bCascDirty(2) = True
            For inx = 0 To MINOUT
                If ilp3 = AllCasc(inx).LoopNumber Then
                    ' Non-numeric text throws here. The dirty flag is already set, and AllCasc
                    ' keeps its old value.
                    AllCasc(inx).MinOut = CDbl(txtMinOut3.Text)
                    Exit For
                End If
            Next
            ' FillRow takes the 1-based row number, 3 here.
            FillRow(3)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut3Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 3 MinOut: passes the box, row 3 and code MINOUT (31) to CallNumber.
    ''' </summary>
    Private Sub txtMinOut3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut3.Click
        Try
            CallNumber(txtMinOut3, 3, MINOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut3Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 4 MinOut edit: dirty index 3, loop ilp4, refresh row 4.
    ''' </summary>
    Private Sub txtMinOut4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut4.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(3) = True
            ' Example: if ilp4 is 12 and AllCasc(5).LoopNumber is 12, the loop stops at inx 5, and
            ' entries 6 through 31 are not examined.
            For inx = 0 To MINOUT
                If ilp4 = AllCasc(inx).LoopNumber Then
                    AllCasc(inx).MinOut = CDbl(txtMinOut4.Text)
                    Exit For
                End If
            Next
            ' Row 4 is redrawn even when no entry matched ilp4.
            FillRow(4)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut4Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 4 MinOut: box, row 4 and code MINOUT go to CallNumber.
    ''' </summary>
    Private Sub txtMinOut4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut4.Click
        Try
            CallNumber(txtMinOut4, 4, MINOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut4Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 5 MinOut edit: dirty index 4, loop ilp5, refresh row 5.
    ''' </summary>
    Private Sub txtMinOut5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut5.TextChanged
        Try
            Dim inx As Int32
            ' Index 4 is the last of the five row flags.
            bCascDirty(4) = True
            For inx = 0 To MINOUT
                If ilp5 = AllCasc(inx).LoopNumber Then
                    ' The converted Double replaces MinOut on the first entry whose LoopNumber
                    ' equals ilp5.
                    AllCasc(inx).MinOut = CDbl(txtMinOut5.Text)
                    Exit For
                End If
            Next
            FillRow(5)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut5Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 5 MinOut: CallNumber receives the box, row 5 and MINOUT.
    ''' </summary>
    Private Sub txtMinOut5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinOut5.Click
        Try
            CallNumber(txtMinOut5, 5, MINOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMinOut5Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                 clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Row 1 MaxSet edit: dirty index 0, loop iLp1, refresh row 1. Only the target field differs
    ''' from the MinOut handlers.
    ''' </summary>
    Private Sub txtMaxSet1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet1.TextChanged
        Try
            Dim inx As Int32
            ' Row 1 maps to bCascDirty(0).
            bCascDirty(0) = True
            ' The MaxSet search also uses MINOUT as its bound, so it covers the same 32 entries as
            ' the MinOut handlers.
            For inx = 0 To MINOUT
                If iLp1 = AllCasc(inx).LoopNumber Then
                    ' Stores into MaxSet. Bad text throws before the assignment, so the old value
                    ' stays.
                    AllCasc(inx).MaxSet = CDbl(txtMaxSet1.Text)
                    Exit For
                End If
            Next
            ' Refreshes display row 1 after the store.
            FillRow(1)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet1Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 1 MaxSet: passes code MAXSET (32) so CallNumber can tell this box from MinOut
    ''' and MaxOut boxes in the same row.
    ''' </summary>
    Private Sub txtMaxSet1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet1.Click
        Try
            CallNumber(txtMaxSet1, 1, MAXSET)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet1Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 2 MaxSet edit: dirty index 1, loop ilp2, refresh row 2.
    ''' </summary>
    Private Sub txtMaxSet2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet2.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(1) = True
            For inx = 0 To MINOUT
                If ilp2 = AllCasc(inx).LoopNumber Then
                    ' First matching entry for ilp2 gets the new MaxSet. Later duplicates are left
                    ' alone by Exit For.
                    AllCasc(inx).MaxSet = CDbl(txtMaxSet2.Text)
                    Exit For
                End If
            Next
            ' Runs whether or not a match was found.
            FillRow(2)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet2Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 2 MaxSet: row 2, code MAXSET.
    ''' </summary>
    Private Sub txtMaxSet2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet2.Click
        Try
            CallNumber(txtMaxSet2, 2, MAXSET)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet2Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 3 MaxSet edit: dirty index 2, loop ilp3, refresh row 3.
    ''' </summary>
    Private Sub txtMaxSet3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet3.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(2) = True
            For inx = 0 To MINOUT
                If ilp3 = AllCasc(inx).LoopNumber Then
                    ' CDbl follows the current culture, so the decimal separator accepted depends
                    ' on the machine's settings.
                    AllCasc(inx).MaxSet = CDbl(txtMaxSet3.Text)
                    Exit For
                End If
            Next
            ' Display row 3 is redrawn from AllCasc.
            FillRow(3)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet3Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 3 MaxSet: row 3, code MAXSET.
    ''' </summary>
    Private Sub txtMaxSet3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet3.Click
        Try
            CallNumber(txtMaxSet3, 3, MAXSET)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet3Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Row 4 MaxSet edit: dirty index 3, loop ilp4, refresh row 4.
    ''' </summary>
    Private Sub txtMaxSet4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet4.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(3) = True
            For inx = 0 To MINOUT
                If ilp4 = AllCasc(inx).LoopNumber Then
                    ' An exception here skips FillRow, so row 4 is not redrawn after a bad entry.
                    AllCasc(inx).MaxSet = CDbl(txtMaxSet4.Text)
                    Exit For
                End If
            Next
            FillRow(4)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet4Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 4 MaxSet: row 4, code MAXSET.
    ''' </summary>
    Private Sub txtMaxSet4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet4.Click
        Try
            CallNumber(txtMaxSet4, 4, MAXSET)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet4Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 5 MaxSet edit: dirty index 4, loop ilp5, refresh row 5.
    ''' </summary>
    Private Sub txtMaxSet5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet5.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(4) = True
            For inx = 0 To MINOUT
                If ilp5 = AllCasc(inx).LoopNumber Then
                    ' Writes MaxSet on the first entry whose LoopNumber equals ilp5.
                    AllCasc(inx).MaxSet = CDbl(txtMaxSet5.Text)
                    Exit For
                End If
            Next
            FillRow(5)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet5Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 5 MaxSet: row 5, code MAXSET.
    ''' </summary>
    Private Sub txtMaxSet5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSet5.Click
        Try
            CallNumber(txtMaxSet5, 5, MAXSET)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxSet5Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 1 MaxOut edit: dirty index 0, loop iLp1, refresh row 1.
    ''' </summary>
    Private Sub txtMaxOut1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut1.TextChanged
        Try
            Dim inx As Int32
            ' The dirty flag is shared by all three fields of the row, so any of the row's boxes
            ' sets the same flag.
            bCascDirty(0) = True
            For inx = 0 To MINOUT
                If iLp1 = AllCasc(inx).LoopNumber Then
                    ' Stores into MaxOut. For example, "80" becomes 80.0 on the matched entry.
                    AllCasc(inx).MaxOut = CDbl(txtMaxOut1.Text)
                    Exit For
                End If
            Next
            ' Display row 1 is redrawn after the store.
            FillRow(1)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut1Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 1 MaxOut: passes code MAXOUT (33) with row 1.
    ''' </summary>
    Private Sub txtMaxOut1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut1.Click
        Try
            CallNumber(txtMaxOut1, 1, MAXOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut1Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 2 MaxOut edit: dirty index 1, loop ilp2, refresh row 2.
    ''' </summary>
    Private Sub txtMaxOut2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut2.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(1) = True
            For inx = 0 To MINOUT
                If ilp2 = AllCasc(inx).LoopNumber Then
                    ' Only the first match for ilp2 receives the value.
                    AllCasc(inx).MaxOut = CDbl(txtMaxOut2.Text)
                    Exit For
                End If
            Next
            FillRow(2)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut2Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 2 MaxOut: row 2, code MAXOUT.
    ''' </summary>
    Private Sub txtMaxOut2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut2.Click
        Try
            CallNumber(txtMaxOut2, 2, MAXOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut2Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Row 3 MaxOut edit: dirty index 2, loop ilp3, refresh row 3.
    ''' </summary>
    Private Sub txtMaxOut3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut3.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(2) = True
            For inx = 0 To MINOUT
                If ilp3 = AllCasc(inx).LoopNumber Then
                    ' A conversion failure leaves MaxOut unchanged, and the Catch reports it.
                    AllCasc(inx).MaxOut = CDbl(txtMaxOut3.Text)
                    Exit For
                End If
            Next
            FillRow(3)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut3Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 3 MaxOut: row 3, code MAXOUT.
    ''' </summary>
    Private Sub txtMaxOut3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut3.Click
        Try
            CallNumber(txtMaxOut3, 3, MAXOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut3Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Row 4 MaxOut edit: dirty index 3, loop ilp4, refresh row 4.
    ''' </summary>
    Private Sub txtMaxOut4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut4.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(3) = True
            For inx = 0 To MINOUT
                If ilp4 = AllCasc(inx).LoopNumber Then
                    ' Writes MaxOut on the first entry matching ilp4.
                    AllCasc(inx).MaxOut = CDbl(txtMaxOut4.Text)
                    Exit For
                End If
            Next
            FillRow(4)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut4Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 4 MaxOut: row 4, code MAXOUT.
    ''' </summary>
    Private Sub txtMaxOut4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut4.Click
        Try
            CallNumber(txtMaxOut4, 4, MAXOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut4Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Row 5 MaxOut edit: dirty index 4, loop ilp5, refresh row 5.
    ''' </summary>
    Private Sub txtMaxOut5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut5.TextChanged
        Try
            Dim inx As Int32
            bCascDirty(4) = True
            For inx = 0 To MINOUT
                If ilp5 = AllCasc(inx).LoopNumber Then
                    ' First match for ilp5 gets the new MaxOut.
                    AllCasc(inx).MaxOut = CDbl(txtMaxOut5.Text)
                    Exit For
                End If
            Next
            ' Row 5 is redrawn only when the conversion above succeeded.
            FillRow(5)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut5Chg")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Click on row 5 MaxOut: row 5, code MAXOUT.
    ''' </summary>
    Private Sub txtMaxOut5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxOut5.Click
        Try
            CallNumber(txtMaxOut5, 5, MAXOUT)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-TextMaxOut5Clk")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' The Try body is empty, so leaving Panel1 runs no statements and the Catch below cannot be
    ''' reached.
    ''' </summary>
    Private Sub Panel1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Leave
        Try
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-PanelLeave1")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same as Panel1_Leave: no statements run when focus leaves Panel3.
    ''' </summary>
    Private Sub Panel3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.Leave
        Try
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, _
            "ERROR:Cascade-PanelLeave3")
            If Not Globals.EvLogger Is Nothing Then Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.ALL, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
End Class
