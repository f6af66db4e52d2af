Imports DORVONIA.QUAVOVEXGlobals
Imports B310CTRL
Imports System.IO

Partial Module Module1


    '============================================================================
    '==============ALARM PROCEDURES===============================================
    '*** Called when user changes Alarm settings from the UI ********************

    '* DEVHighLimit    **************************************************************************
    Public Sub ChangeAlarmDEVHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        ' The new deviation-high limit goes to the live loop object only when hardware is present.
        ' It is then saved through SaveDBValue under the "DEVHigh" field with flush set, so the
        ' stored setting is updated even when no controller is attached.
        Dim strField As String = "DEVHigh"
      
        Try

            ' goLoops is indexed by unit, then loop. When bHasHdw is False the array is never
            ' read, so this routine does not depend on loop objects existing.
            If bHasHdw Then
                goLoops(iUnit, iLoop).DEVHighLimit = fValue
            End If
            ' CStr formats the Double using the current regional settings. For example, 2.5 is
            ' stored as "2.5" or "2,5" depending on the machine's culture.
            SaveDBValue(iUnit, iLoop, strField, CStr(fValue), True)

        Catch ex As Exception
            ' Errors are shown in a modal box with the stack trace and, when the logger exists,
            ' are also written to the file log. The exception is not rethrown, so the caller
            ' cannot tell that the change failed.
            MsgBox(ex.Message + vbNewLine + vbNewLine + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVHighLimit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub


    '* DEVLowLimit    **************************************************************************
    Public Sub ChangeAlarmDEVLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        ' Same sequence as ChangeAlarmDEVHighLimit, but for the deviation-low limit, stored under
        ' "DEVLow".
        Dim strField As String = "DEVLow"

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).DEVLowLimit = fValue

            End If
            SaveDBValue(iUnit, iLoop, strField, CStr(fValue), True)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVLowLimit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub

    '************************************************************************************
    '*** Get the active Alarms and post them to the gAlmActive Array
    '************************************************************************************

    Public Sub ClearActiveAlarms(ByVal iunit As Integer)
        ' Resets every loop slot (0 to 31) in this unit's row of gAlmActive: the four alarm flags
        ' are set False, the four state values are set to 0 and Lpnum is set to 255.
        Dim lpnum As Integer
        Try

            ' iunit must be a valid first index of gAlmActive. An out-of-range unit fails on the
            ' first slot, so nothing is cleared and the error is reported below.
            For lpnum = 0 To 31
                gAlmActive(iunit, lpnum).ABSHigh = False
                gAlmActive(iunit, lpnum).ABSLow = False
                gAlmActive(iunit, lpnum).DEVHigh = False
                gAlmActive(iunit, lpnum).DEVLow = False
                gAlmActive(iunit, lpnum).Lpnum = 255
                gAlmActive(iunit, lpnum).ABHiState = 0
                gAlmActive(iunit, lpnum).ABLoState = 0
                gAlmActive(iunit, lpnum).DvHiState = 0
                gAlmActive(iunit, lpnum).DvLoState = 0
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ClearActiveAlrms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
            
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds gAlmActive for each active controller among units 0 to 3. Each unit's row is
    ''' cleared, its current alarm list is read through GetFileCurAlarms, and every alarm whose
    ''' description contains one of four fixed phrases sets the matching flag on the loop it names.
    ''' Units whose controller is not Active are skipped, so their rows keep whatever flags they
    ''' already held.
    ''' </summary>
    Public Sub GetActiveAlarms()
        '************************************************************************************
        '*** Copy current alarms from PIC
        '************************************************************************************

        Try
            Dim i As Integer
            Dim iLp As Integer
            Dim iAlarms As Integer
            Dim dt As New DataTable
            Dim j As Integer
            Dim sDescription As String
            Dim sCheck As String
            ' A one-element array is handed to GetFileCurAlarms, which returns a count. The code
            ' below reads indices from 0 up to that count minus one in this same array, so after
            ' the call it must hold at least that many entries.
            Dim gAlrm(0) As AlarmStruct

            j = 0
            iLp = 0
            i = 0
            iAlarms = 0

            j = 0
            For j = 0 To 3
                If objController(j).Active Then
                    'ClearActiveAlarms is also performed from GetAlarms while reading each controller
                    'this additional clearactive is made again for checking the sequence
                    ClearActiveAlarms(j)
                    ' Only a count of 1 or more leads to any flags being set. A count of zero or
                    ' less leaves the unit's row exactly as ClearActiveAlarms reset it.
                    iAlarms = GetFileCurAlarms(j, 200, gAlrm)
                    ' Counts above one are handled by this loop. A count of exactly one goes to
                    ' the ElseIf branch, which runs the same four checks on element 0, so it gives
                    ' the same result as a single pass of this loop.
                    If iAlarms > 1 Then
                        For i = 0 To iAlarms - 1
                            ' The alarm's Lpnum selects the loop column in gAlmActive and must
                            ' fall inside that array's loop range. Otherwise the index throws, the
                            ' whole scan jumps to the Catch block, and any later units are not
                            ' processed.
                            iLp = gAlrm(i).Lpnum
                            sDescription = ""
                            sDescription = gAlrm(i).Description
                            sCheck = "Deviation Low Error"
                            ' With CompareMethod.Text, InStr matches case-insensitively anywhere
                            ' in the description and returns a 1-based position, and any non-zero
                            ' position counts as True. For example, "loop 3 DEVIATION LOW ERROR"
                            ' sets DEVLow. The four checks are independent, so one description can
                            ' set several flags, and this routine never clears a flag.
                            If InStr(sDescription, sCheck, CompareMethod.Text) Then
                                gAlmActive(j, iLp).DEVLow = True
                            End If
                            sCheck = "Deviation High Error"
                            If InStr(sDescription, sCheck, CompareMethod.Text) Then
                                gAlmActive(j, iLp).DEVHigh = True
                            End If
                            sCheck = "Absolute Low Error"
                            If InStr(sDescription, sCheck, CompareMethod.Text) Then
                                gAlmActive(j, iLp).ABSLow = True
                            End If
                            sCheck = "Absolute High Error"
                            If InStr(sDescription, sCheck, CompareMethod.Text) Then
                                gAlmActive(j, iLp).ABSHigh = True
                            End If
                        Next i
                    ElseIf iAlarms > 0 Then
                        ' Single-alarm case: the same four phrase checks, applied to element 0.
                        iLp = gAlrm(0).Lpnum
                        sDescription = ""
                        sDescription = gAlrm(0).Description
                        sCheck = "Deviation Low Error"
                        If InStr(sDescription, sCheck, CompareMethod.Text) Then
                            gAlmActive(j, iLp).DEVLow = True
                        End If
                        sCheck = "Deviation High Error"
                        If InStr(sDescription, sCheck, CompareMethod.Text) Then
                            gAlmActive(j, iLp).DEVHigh = True
                        End If
                        sCheck = "Absolute Low Error"
                        If InStr(sDescription, sCheck, CompareMethod.Text) Then
                            gAlmActive(j, iLp).ABSLow = True
                        End If
                        sCheck = "Absolute High Error"
                        If InStr(sDescription, sCheck, CompareMethod.Text) Then
                            gAlmActive(j, iLp).ABSHigh = True
                        End If
                    End If
                End If
            Next j

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetActiveAlrms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    '*** Called when user changes parameters from the UI *************************
    Public Sub ChangeLoopType(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As String, ByVal Flush As Boolean)
        ' iValue is either numeric, giving a loop type code, or non-numeric, giving the name of a
        ' serial configuration file in C:\DORVONIA\SERIALCFG\.
        Dim strField As String = "LoopType"
        Try
            If bHasHdw Then
                If Not IsNumeric(iValue) Then 'Its a Serial Loop & The LoopType Equals the Name of a
                    ' A non-numeric value is used as a serial configuration only when the loop's
                    ' input type or output A type is SER. In any other case the loop is switched
                    ' to Off_Line and its configuration file is cleared.
                    If goLoops(iUnit, iLoop).InputType = [clsB310Loop].InType.SER Or goLoops(iUnit, iLoop).OutputTypeA = [clsB310Loop].OutType.SER Then   ' the SerialConfigFile And Only ChangeLoopConfig
                        If File.Exists("C:\DORVONIA\SERIALCFG\" & iValue) Then
                            goLoops(iUnit, iLoop).LoopType = [clsB310Loop].LpType.LT_SERIAL
                            goLoops(iUnit, iLoop).SerialConfigFile = "C:\DORVONIA\SERIALCFG\" & iValue
                        End If
                    Else
                        goLoops(iUnit, iLoop).LoopType = LT_NONE
                        goLoops(iUnit, iLoop).SerialConfigFile = ""
                    End If
                Else 'Leave this sections alone. Else Control when it's a Preset...
                    ' The numeric values 8 and 9 leave the loop object's type and configuration
                    ' file unchanged. Any other number goes through CInt: "3" sets LoopType 3 and
                    ' clears SerialConfigFile, while "3.6" rounds to 4 and "2.5" rounds to 2 (ties
                    ' go to the even number).
                    If Not (CDbl(iValue) = 8 Or CDbl(iValue) = 9) Then
                        goLoops(iUnit, iLoop).LoopType = CInt(iValue)
                        goLoops(iUnit, iLoop).SerialConfigFile = "" '*******OK(5-30-01)
                    End If
                End If
                ' Here the save runs only when hardware is present, and it passes the caller's
                ' Flush flag rather than always flushing.
                SaveDBValue(iUnit, iLoop, strField, iValue, Flush)
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLoopType")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Only gLoopFormat is written. The bounds are fixed at units 0 to 3 and loops 0 to 31, the
    ''' same ranges the other scans in this module use, so gLoopFormat must be at least that large.
    ''' </summary>
    Public Sub SetDefaultValues()
        Dim iUnit, iLoop As Integer

        Try
            'Set all the default values: first set the display formats to 1
            For iUnit = 0 To 3
                For iLoop = 0 To 31
                    gLoopFormat(iUnit, iLoop) = 1
                Next
            Next

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-SetDefaultValues")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Any non-zero iValue sets Primary to True, so 2 and -1 both mark the loop as primary. The raw
    ''' integer is saved under "Primary1" rather than the Boolean, so 2 is stored as "2".
    ''' </summary>
    Public Sub ChangePrimary(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim strField As String = "Primary1"
        Try
            If bHasHdw Then
                If iValue = 0 Then
                    goLoops(iUnit, iLoop).Primary = False
                Else
                    goLoops(iUnit, iLoop).Primary = True
                End If

            End If
            SaveDBValue(iUnit, iLoop, strField, CStr(iValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgPrimary")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' fValue is passed through unchanged, with no range check, to the loop's OutputMult and to the
    ''' "OutputMult" field.
    ''' </summary>
    Public Sub ChangeCO2Multiplier(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strField As String = "OutputMult"
        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).OutputMult = fValue
            End If
            SaveDBValue(iUnit, iLoop, strField, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCO2Multiplier")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Acts on a whole controller rather than on one loop. CInt rounds to the nearest integer with
    ''' ties to even, so 30.5 becomes 30 and 31.5 becomes 32. A value outside Integer range raises
    ''' OverflowException, which is caught and reported below.
    ''' </summary>
    Public Sub ChangeGasMixPeriod(ByVal iUnit As Integer, ByVal fValue As Double)

        Dim strField As String = "GasMixPeriod"
        Try
            If bHasHdw Then
                objController(iUnit).GasMixPeriod = CInt(fValue)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgGasMixPeriod")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Any non-zero iValue marks the loop active; for example, 5 gives Active = True. The caller's
    ''' Flush flag is passed straight to SaveDBValue, so the caller decides whether this save is
    ''' flushed.
    ''' </summary>
    Public Sub ChangeLoopActive(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer, ByVal Flush As Boolean)
        Dim strField As String = "Active"
        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).Active = (iValue <> 0)
            End If
            SaveDBValue(iUnit, iLoop, strField, CStr(iValue), Flush)
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpActive")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub

    Public Sub ChangeLoopName(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sValue As String, ByVal Flush As Boolean)

        ' The name is set on the loop object only when hardware is present, but it is saved in
        ' every case, using the caller's Flush flag.
        Dim strField As String = "Loopname"

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).LpName = sValue
            End If
            SaveDBValue(iUnit, iLoop, strField, CStr(sValue), Flush) 'This is were we change the size of the name.
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + vbNewLine + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpName")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message + ex.StackTrace)
            End If
        Finally

        End Try


    End Sub

    Public Sub ChangeLoopUnits(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sValue As String)

        ' Units text is handled like the loop name, except that the save always passes True for
        ' flush.
        Dim strField As String = "Units"

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).Units = sValue
            End If
            SaveDBValue(iUnit, iLoop, strField, CStr(sValue), True)
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLoopUnits")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Counts how many of the unit's 32 loop objects report Active; for example, loops 0, 4 and 7
    ''' active gives 3. Without hardware every loop counts as inactive, so the result is 0. Any
    ''' error, such as an invalid unit index, is reported and also returns 0, so a result of 0 does
    ''' not by itself mean the unit has no active loops.
    ''' </summary>
    Public Function GetNumLoops(ByVal iUnit As Integer) As Int32

        Try
            Dim strField As String = "Active"
            Dim iActive As Integer = 0
            Dim bValue As Boolean
            Dim iTotalLoops As Integer = 0

            'count the number of active loops
            For iActive = 0 To 31
                If bHasHdw Then
                    bValue = goLoops(iUnit, iActive).Active
                Else
                    bValue = False
                End If
                If bValue Then
                    iTotalLoops += 1
                End If
            Next
            Return iTotalLoops

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetNumLoops")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
            Return 0
        Finally

        End Try

    End Function

    ''' <summary>
    ''' The name says "To0", but the code stores whatever fValue it is given. The value is saved
    ''' under "TotalFlowRate" first and only then written to the loop's PumpTotalFlowRate, so if the
    ''' save throws, the loop object is left unchanged.
    ''' </summary>
    Public Sub ChangePumpTotalTo0(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strField As String
        strField = "TotalFlowRate"

        Try
            SaveDBValue(iUnit, iLoop, strField, CStr(fValue), True)
            goLoops(iUnit, iLoop).PumpTotalFlowRate = fValue
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgPumpTotalTo0")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

    End Sub

End Module
