Option Strict Off
Option Explicit On

Imports B310CTRL


Partial Module Module1

    ''' <summary>
    ''' TestAlarm passes this value, 32, as the loop index when it posts a hardware-module
    ''' alarm. The loop scan itself only covers indexes 0 to 31, so module alarms are filed
    ''' under an index that no loop uses.
    ''' </summary>

    '---------------------------------------------------------------------------------------
    ' Procedure : TestAlarm
    ' DateTime  : 2/21/2003 09:24
    ' Purpose   : Test all alarm variables trough boolean statements
    '             When a condition is hit, we wait by increasing
    '             if and when the delay is reached, the right
    '             actions are taken.
    '---------------------------------------------------------------------------------------
    '
    Public Sub TestAlarm(ByVal iunit As Integer)
        ' Each call scans one unit. Per-loop counters are kept in gAlmActive between calls, so
        ' TestAlarm must be called repeatedly for them to advance. Each alarm type (comm,
        ' absolute high, absolute low, deviation high, deviation low) has its own state
        ' counter. An out-of-limit scan raises the counter by one, up to 2. At 2 the alarm is
        ' posted to the file and the counter jumps to 16. One in-limit scan resets the counter
        ' to 0 and clears the flag. The audible output is decided once for the whole unit,
        ' after all loops.
        Dim sAlmMsg As String
        Dim ABhSpoint As Double
        Dim ABlSpoint As Double
        Dim DvHilimit As Double
        Dim DvLolimit As Double
        Dim ABHiAud As Boolean
        Dim AHiAud As Boolean
        Dim iLpIdx As Integer
        Dim sName As String
        Dim lSpt As Double
        Dim lCurrVal As Double
        Dim lDevAd As Double
        Dim bAbs As Boolean
        Dim bDev As Boolean
        Dim bActPt As Boolean
        Dim ModLoop As Integer

        Dim Plckdirmask As Integer
        Dim isOK As Boolean

        Dim lrc As Boolean

        ' 255 is only a starting value; iLpIdx is set to 0 before the loop scan begins.
        iLpIdx = 255
        lSpt = 0
        lCurrVal = 0
        lDevAd = 0
        ' bActPt stays True (audible off) unless at least one loop in this scan asks for
        ' sound. A single loop turning it False is enough to switch the unit's audible alarm
        ' on below.
        bActPt = True

        '---------------------------------------------------------------------------------------

        Try
            ' Without hardware nothing else runs: no module check, no loop alarms, no change
            ' to the audible output and no ProcessShutDn calls.
            If bHasHdw = False Then
                Exit Sub
            End If

            ' Each unit has eight hardware modules. A module reporting active has its alarm
            ' and acknowledgement flags cleared. A module that was active last scan and is
            ' inactive now posts one file alarm on that transition. Because gHdwModuleActive
            ' is then False, later scans of a still-inactive module post nothing more until it
            ' becomes active again.
            For ModLoop = 0 To 7
                If (objController(iunit).HdwModules(ModLoop).Active = True) Then
                    gHdwModuleActive(iunit, ModLoop) = True
                    gHdwModuleAlarm(iunit, ModLoop) = False
                    gHdwModuleAlmAck(iunit, ModLoop) = False
                Else
                    If (gHdwModuleActive(iunit, ModLoop) = True) Then
                        gHdwModuleActive(iunit, ModLoop) = False
                        gHdwModuleAlarm(iunit, ModLoop) = True
                        ' The message is the module's own name followed by " not Active.", so
                        ' modules with identical names give identical alarm texts.
                        SetNewFileAlarm(iunit, (TOKEN_ADJUST_PRIVILEGES), objController(iunit).HdwModules(ModLoop).ModuleName & " not Active.")
                    End If
                End If
            Next
            ' An inactive controller skips the loop alarms, the audible output and
            ' ProcessShutDn, although the module checks above have already run.
            If objController(iunit).Active = True Then
                iLpIdx = 0
                While iLpIdx < 32      ' must be less than Max # of loops
                    ' These two flags are cleared for every index, active or not. After the
                    ' scan they therefore reflect only conditions seen in this scan, while the
                    ' state counters carry history between scans.
                    gAlmActive(iunit, iLpIdx).UnAckAlarm = False
                    gAlmActive(iunit, iLpIdx).AudAlarm = False


                    ' Inactive loops keep whatever state counters and alarm flags they already
                    ' had; only their UnAckAlarm and AudAlarm were cleared above.
                    If goLoops(iunit, iLpIdx).Active = True Then

                        ' Get alarm settings for this loop
                        sName = goLoops(iunit, iLpIdx).LpName

                        ABhSpoint = goLoops(iunit, iLpIdx).ABSHighLimit
                        ABlSpoint = goLoops(iunit, iLpIdx).ABSLowLimit

                        bAbs = goLoops(iunit, iLpIdx).ABSEnable
                        ABHiAud = goLoops(iunit, iLpIdx).ABSAudible

                        DvHilimit = goLoops(iunit, iLpIdx).DEVHighLimit
                        DvLolimit = goLoops(iunit, iLpIdx).DEVLowLimit

                        bDev = goLoops(iunit, iLpIdx).DEVEnable
                        AHiAud = goLoops(iunit, iLpIdx).DEVAudible


                        ' Get setpoint and value for this loop
                        lSpt = goLoops(iunit, iLpIdx).SetPoint
                        lCurrVal = goLoops(iunit, iLpIdx).CurrValue

                        ' Only loops of type lpGSE get a serial comm check. For every other
                        ' loop type the comm state and CommFail are reset on each scan. A True
                        ' SerialDriverStatus is treated as the fault condition.
                        If goLoops(iunit, iLpIdx).LoopType = clsB310Loop.LpType.LT_SERIAL Then
                            If goLoops(iunit, iLpIdx).SerialDriverStatus Then
                                ' Test for serial signal loss. 
                                ' State 1: Possible signal loss due to corrupted packet.
                                ' State 2: Loss of signal from serial device.

                                If gAlmActive(iunit, iLpIdx).CommState < 2 Then
                                    ' Counting stops at 2, so this step never raises the state
                                    ' to 16; only the posting branch sets that value.
                                    gAlmActive(iunit, iLpIdx).CommState += 1
                                End If

                                If gAlmActive(iunit, iLpIdx).CommState >= 2 Then
                                    ' And binds tighter than Or, so this reads (state < 16) Or
                                    ' (state > 16 And RePostCount > 300). Trace: on the first
                                    ' faulty scan the state goes 0 to 1 and nothing is posted.
                                    ' On the second it goes 1 to 2, the alarm is posted and
                                    ' the state is set to 16. On the third the state stays 16,
                                    ' neither test holds, and the Else branch keeps the alarm
                                    ' unacknowledged and audible without posting it again.
                                    If gAlmActive(iunit, iLpIdx).CommState < 16 Or gAlmActive(iunit, iLpIdx).CommState > 16 And gAlmActive(iunit, iLpIdx).RePostCount > 300 Then
                                        ' Update state
                                        gAlmActive(iunit, iLpIdx).CommState = 16
                                        gAlmActive(iunit, iLpIdx).RePostCount = 0

                                        ' Set alarm
                                        sAlmMsg = RM.Rs("ACM")
                                        ' The comm alarm always sounds; no per-loop audible
                                        ' setting is consulted for it.
                                        SetNewFileAlarm(iunit, iLpIdx, sAlmMsg)

                                        ' CommFail stays True until a scan sees the serial
                                        ' status as OK or the loop is no longer of type lpGSE.
                                        gAlmActive(iunit, iLpIdx).CommFail = True
                                        gAlmActive(iunit, iLpIdx).UnAckAlarm = True

                                        bActPt = False
                                        gAlmActive(iunit, iLpIdx).AudAlarm = True

                                    Else
                                        If gAlmActive(iunit, iLpIdx).CommState > 16 Then
                                            ' RePostCount is a single counter per loop, shared
                                            ' by all of that loop's alarm types. Posting any one
                                            ' of them resets it to 0.
                                            gAlmActive(iunit, iLpIdx).RePostCount += 1
                                        Else
                                            gAlmActive(iunit, iLpIdx).UnAckAlarm = True

                                            bActPt = False
                                            gAlmActive(iunit, iLpIdx).AudAlarm = True
                                        End If
                                    End If
                                End If
                            Else
                                ' Serial status OK.
                                gAlmActive(iunit, iLpIdx).CommState = 0
                                gAlmActive(iunit, iLpIdx).CommFail = False
                            End If
                        Else
                            ' Reset signal loss state for non-SS inputs.
                            gAlmActive(iunit, iLpIdx).CommState = 0
                            gAlmActive(iunit, iLpIdx).CommFail = False
                        End If

                        ' Absolute Alarms
                        ' Test for absolute high alarm
                        If bAbs = True Then
                            ' The comparison is strict, so a value exactly equal to
                            ' ABSHighLimit does not count. Example with a limit of 40.0: a
                            ' value of 40.0 resets the counter, while 40.1 on two consecutive
                            ' scans posts the alarm.
                            If lCurrVal > ABhSpoint Then
                                If gAlmActive(iunit, iLpIdx).ABHiState < 2 Then
                                    gAlmActive(iunit, iLpIdx).ABHiState += 1
                                End If
                                If gAlmActive(iunit, iLpIdx).ABHiState >= 2 Then
                                    ' Same posting rule as the comm check, but with the
                                    ' ABHiState counter and the absolute-high message.
                                    If gAlmActive(iunit, iLpIdx).ABHiState < 16 Or gAlmActive(iunit, iLpIdx).ABHiState > 16 And gAlmActive(iunit, iLpIdx).RePostCount > 300 Then
                                        ' Update state
                                        gAlmActive(iunit, iLpIdx).ABHiState = 16
                                        gAlmActive(iunit, iLpIdx).RePostCount = 0

                                        ' Set alarm
                                        sAlmMsg = RM.Rs("AAH")
                                        SetNewFileAlarm(iunit, iLpIdx, sAlmMsg)

                                        gAlmActive(iunit, iLpIdx).ABSHigh = True
                                        gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                        ' ABSAudible only decides whether this alarm sounds;
                                        ' the alarm is flagged unacknowledged either way.
                                        If ABHiAud = True Then
                                            bActPt = False
                                            gAlmActive(iunit, iLpIdx).AudAlarm = True
                                        End If
                                    Else
                                        ' A standing alarm at state 16 lands in the inner Else
                                        ' branch on every scan. That branch keeps re-asserting
                                        ' UnAckAlarm, which was cleared at the top of the
                                        ' scan.
                                        If gAlmActive(iunit, iLpIdx).ABHiState > 16 Then
                                            gAlmActive(iunit, iLpIdx).RePostCount += 1
                                        Else
                                            gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                            If ABHiAud = True Then
                                                bActPt = False
                                                gAlmActive(iunit, iLpIdx).AudAlarm = True
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' A single in-limit scan clears both the state and the alarm
                                ' flag; there is no count-down on recovery.
                                gAlmActive(iunit, iLpIdx).ABHiState = 0      ' Clear state
                                gAlmActive(iunit, iLpIdx).ABSHigh = False    ' Clear alarm
                            End If
                        Else
                            ' Turning off ABSEnable clears any standing absolute high alarm on
                            ' the next scan.
                            gAlmActive(iunit, iLpIdx).ABHiState = 0      ' Clear state
                            gAlmActive(iunit, iLpIdx).ABSHigh = False    ' Clear alarm
                        End If

                        ' Test for absolute low alarm
                        If bAbs = True Then
                            ' Mirrors the high test, using a strict less-than against
                            ' ABSLowLimit and its own ABLoState counter.
                            If lCurrVal < ABlSpoint Then
                                If gAlmActive(iunit, iLpIdx).ABLoState < 2 Then
                                    gAlmActive(iunit, iLpIdx).ABLoState += 1
                                End If
                                If gAlmActive(iunit, iLpIdx).ABLoState >= 2 Then
                                    If gAlmActive(iunit, iLpIdx).ABLoState < 16 Or gAlmActive(iunit, iLpIdx).ABLoState > 16 And gAlmActive(iunit, iLpIdx).RePostCount > 300 Then
                                        ' Update state
                                        gAlmActive(iunit, iLpIdx).ABLoState = 16
                                        gAlmActive(iunit, iLpIdx).RePostCount = 0

                                        ' Set alarm
                                        sAlmMsg = RM.Rs("AAL")
                                        SetNewFileAlarm(iunit, iLpIdx, sAlmMsg)

                                        gAlmActive(iunit, iLpIdx).ABSLow = True
                                        gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                        ' The absolute low alarm's sound follows the same
                                        ' ABSAudible setting as the absolute high alarm.
                                        If (ABHiAud = True) Then
                                            bActPt = False
                                            gAlmActive(iunit, iLpIdx).AudAlarm = True
                                        End If
                                    Else
                                        If gAlmActive(iunit, iLpIdx).ABLoState > 16 Then
                                            gAlmActive(iunit, iLpIdx).RePostCount += 1
                                        Else
                                            gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                            If (ABHiAud = True) Then
                                                bActPt = False
                                                gAlmActive(iunit, iLpIdx).AudAlarm = True
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                gAlmActive(iunit, iLpIdx).ABLoState = 0    ' Clear state
                                gAlmActive(iunit, iLpIdx).ABSLow = False   ' Clear alarm
                            End If
                        Else
                            gAlmActive(iunit, iLpIdx).ABLoState = 0    ' Clear state
                            gAlmActive(iunit, iLpIdx).ABSLow = False   ' Clear alarm
                        End If

                        ' Deviation Alarms
                        ' Do we want Deviation percent of Absolute alarms?
                        If lCurrVal >= lSpt Then
                            ' At or above setpoint the loop cannot be low, so the
                            ' low-deviation state is cleared before the high test. Exactly at
                            ' setpoint the deviation is 0, and this branch is the one taken.
                            gAlmActive(iunit, iLpIdx).DvLoState = 0
                            gAlmActive(iunit, iLpIdx).DEVLow = False
                            ' lDevAd is a positive distance above setpoint, so DEVHighLimit
                            ' acts as a margin rather than a process value. Example: setpoint
                            ' 37.0, value 37.8, limit 0.5 gives a deviation of 0.8, which
                            ' exceeds 0.5, so the counter advances. A value of 37.4 gives 0.4
                            ' and clears the counter.
                            lDevAd = lCurrVal - lSpt
                            If bDev = True Then
                                ' Test for deviation high alarm
                                If lDevAd > DvHilimit Then
                                    If gAlmActive(iunit, iLpIdx).DvHiState < 2 Then
                                        gAlmActive(iunit, iLpIdx).DvHiState += 1
                                    End If
                                    If gAlmActive(iunit, iLpIdx).DvHiState >= 2 Then
                                        ' Same posting rule as the absolute alarms, applied to
                                        ' DvHiState.
                                        If gAlmActive(iunit, iLpIdx).DvHiState < 16 Or gAlmActive(iunit, iLpIdx).DvHiState > 16 And gAlmActive(iunit, iLpIdx).RePostCount > 300 Then
                                            ' Update state
                                            gAlmActive(iunit, iLpIdx).DvHiState = 16
                                            gAlmActive(iunit, iLpIdx).RePostCount = 0

                                            ' Set alarm
                                            sAlmMsg = RM.Rs("ADH")
                                            SetNewFileAlarm(iunit, iLpIdx, sAlmMsg)

                                            gAlmActive(iunit, iLpIdx).DEVHigh = True
                                            gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                            ' DEVAudible governs the sound of the deviation
                                            ' alarms in both directions.
                                            If AHiAud = True Then
                                                bActPt = False
                                                gAlmActive(iunit, iLpIdx).AudAlarm = True
                                            End If
                                        Else
                                            If gAlmActive(iunit, iLpIdx).DvHiState > 16 Then
                                                gAlmActive(iunit, iLpIdx).RePostCount += 1
                                            Else
                                                gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                                If AHiAud = True Then
                                                    bActPt = False
                                                    gAlmActive(iunit, iLpIdx).AudAlarm = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    gAlmActive(iunit, iLpIdx).DvHiState = 0    ' Clear state
                                    gAlmActive(iunit, iLpIdx).DEVHigh = False  ' Clear alarm
                                End If
                            Else
                                ' With deviation alarms disabled, this direction's state and
                                ' flag are cleared on every scan.
                                gAlmActive(iunit, iLpIdx).DvHiState = 0    ' Clear state
                                gAlmActive(iunit, iLpIdx).DEVHigh = False  ' Clear alarm
                            End If
                        End If
                        ' This test excludes the branch above, so each scan evaluates exactly
                        ' one deviation direction and clears the other.
                        If lSpt > lCurrVal Then
                            gAlmActive(iunit, iLpIdx).DvHiState = 0
                            gAlmActive(iunit, iLpIdx).DEVHigh = False
                            ' This is the distance below setpoint, again positive, so
                            ' DEVLowLimit is also compared as a positive margin. Example:
                            ' setpoint 7.00, value 6.80, limit 0.10 gives 0.20, which exceeds
                            ' the limit.
                            lDevAd = lSpt - lCurrVal
                            ' Test for deviation low alarm
                            If bDev = True Then
                                If lDevAd > DvLolimit Then
                                    If gAlmActive(iunit, iLpIdx).DvLoState < 2 Then
                                        gAlmActive(iunit, iLpIdx).DvLoState += 1
                                    End If
                                    If gAlmActive(iunit, iLpIdx).DvLoState >= 2 Then
                                        ' Same posting rule, applied to DvLoState.
                                        If gAlmActive(iunit, iLpIdx).DvLoState < 16 Or gAlmActive(iunit, iLpIdx).DvLoState > 16 And gAlmActive(iunit, iLpIdx).RePostCount > 300 Then
                                            ' Update state
                                            gAlmActive(iunit, iLpIdx).DvLoState = 16
                                            gAlmActive(iunit, iLpIdx).RePostCount = 0

                                            ' Set alarm
                                            sAlmMsg = RM.Rs("ADL")
                                            SetNewFileAlarm(iunit, iLpIdx, sAlmMsg)

                                            gAlmActive(iunit, iLpIdx).DEVLow = True
                                            gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                            If AHiAud = True Then
                                                bActPt = False
                                                gAlmActive(iunit, iLpIdx).AudAlarm = True
                                            End If
                                        Else
                                            If gAlmActive(iunit, iLpIdx).DvLoState > 16 Then
                                                gAlmActive(iunit, iLpIdx).RePostCount += 1
                                            Else
                                                gAlmActive(iunit, iLpIdx).UnAckAlarm = True
                                                If AHiAud = True Then
                                                    bActPt = False
                                                    gAlmActive(iunit, iLpIdx).AudAlarm = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    gAlmActive(iunit, iLpIdx).DvLoState = 0    ' Clear state
                                    gAlmActive(iunit, iLpIdx).DEVLow = False   ' Clear alarm
                                End If
                            Else
                                gAlmActive(iunit, iLpIdx).DvLoState = 0    ' Clear state
                                gAlmActive(iunit, iLpIdx).DEVLow = False   ' Clear alarm
                            End If
                        End If
                        ' The shared repost counter is reset only once the loop has no
                        ' standing alarm of any type.
                        If gAlmActive(iunit, iLpIdx).ABSHigh = False And gAlmActive(iunit, iLpIdx).ABSLow = False And gAlmActive(iunit, iLpIdx).DEVHigh = False And gAlmActive(iunit, iLpIdx).DEVLow = False And gAlmActive(iunit, iLpIdx).CommFail = False Then
                            gAlmActive(iunit, iLpIdx).RePostCount = 0
                        End If

                    End If  ' Active = True
                    iLpIdx += 1
                End While

                ' Handle Alarms

                If AlmOverride = -1 Then   ' Force alarms to OFF
                    ' An AlmOverride of -1 forces audible off and 1 forces it on, whatever the
                    ' scan found. Any other value lets bActPt decide. The controller's
                    ' AudibleAlarm property and, on New510 units, the digital output are
                    ' always set together.
                    objController(iunit).AudibleAlarm = 0

                    If (objController(iunit).New510) Then
                        ' The output level is inverted relative to AudibleAlarm: 1 is written
                        ' with audible off and 0 with audible on, in every branch. The
                        ' direction is set before each write, and the return values are not
                        ' checked.
                        lrc = SusiIOSetDirection(1, 0, Plckdirmask)
                        lrc = SusiIOWriteEx(1, 1)
                    End If

                ElseIf AlmOverride = 1 Then   ' Force alarms to ON
                    objController(iunit).AudibleAlarm = 1

                    If (objController(iunit).New510) Then
                        lrc = SusiIOSetDirection(1, 0, Plckdirmask)
                        lrc = SusiIOWriteEx(1, 0)
                    End If

                Else
                    ' bActPt is still True only when no loop asked for sound during this scan.
                    If bActPt = True Then
                        'Audible alarm off...
                        objController(iunit).AudibleAlarm = 0

                        If (objController(iunit).New510) Then
                            isOK = SusiIOSetDirection(1, 0, Plckdirmask)
                            isOK = SusiIOWriteEx(1, 1)
                        End If

                    Else ' Audible Alarm
                        'Audible alarm on...
                        objController(iunit).AudibleAlarm = 1

                        If (objController(iunit).New510) Then
                            isOK = SusiIOSetDirection(1, 0, Plckdirmask)
                            isOK = SusiIOWriteEx(1, 0)
                        End If
                    End If
                End If
                ' ProcessShutDn runs for all 32 indexes, including inactive loops, and only
                ' after the audible output has been set.
                iLpIdx = 0
                While iLpIdx < 32
                    ProcessShutDn(iunit, iLpIdx)
                    iLpIdx += 1
                End While

            End If
        Catch ex As Exception
            ' An exception ends this unit's scan early, so the audible output and the shutdown
            ' processing may not be reached. The error is shown in a modal box and, when a
            ' logger exists, also written to the event log.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-TestAlarm")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when Dir finds a match for sPath. Because Dir takes a pattern, a path
    ''' containing wildcards returns True if any file matches. The call also restarts any Dir
    ''' enumeration in progress elsewhere. An exception shows the error and returns False.
    ''' </summary>
    Public Function DoesFileExist(ByVal sPath As String) As Boolean
        DoesFileExist = False
        Try

            If Dir(sPath) = "" Then
                Exit Function
            Else
                DoesFileExist = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-DoesFileExist")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when Kill completes. A missing or locked file raises, which shows the
    ''' error and returns False. Kill also accepts wildcards and then deletes every matching
    ''' file.
    ''' </summary>
    Public Function DeleteFile(ByVal sPath As String) As Boolean
        DeleteFile = False
        Try

            Kill(sPath)
            DeleteFile = True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-DeleteFile")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Copies the file, then flushes the destination. Returns True only if both steps finish
    ''' without throwing, so a failure in the flush returns False even though the copy already
    ''' exists.
    ''' </summary>
    Public Function myFileCopy(ByVal sPath As String, ByVal sDest As String) As Boolean
        myFileCopy = False
        Try

            FileCopy(sPath, sDest)
            FlushFileToDisk(sDest)
            myFileCopy = True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-myFileCopy")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Cuts one loop's section out of a unit's text. Loop numbers below 10 get a leading zero,
    ''' so loop 3 searches for "[03]" and loop 12 for "[12]". The section ends just before the
    ''' next "[" after the tag, so a section with no later "[" counts as not found. On failure a
    ''' message box appears and "" is returned.
    ''' </summary>
    Public Function GetLoopSection(ByVal sUnitSection As String, ByVal iLoop As Integer) As String
        Dim iStart As Integer
        Dim sLoopString As String
        Dim iLoopLine As Integer
        Dim sLoopSection As String = ""

        'sUnitSection - The Unit Section string we want to search.
        'sLoopString - The Loop Start that we are looking for. The one we are currently on...

        Try

            ' What loop are we on?
            If iLoop > 9 Then
                'We know that the string will look like "[10]" or "[21]"...
                sLoopString = "[" & CStr(iLoop) & "]"
            Else
                'We need to add a 0 in front...
                sLoopString = "[0" & CStr(iLoop) & "]"
            End If

            ' Where does the Loop Section start?
            iStart = InStr(sUnitSection, sLoopString)

            ' Make sure it is not 0...
            If iStart = 0 Then
                'We should have found something... Send an error Message
                MsgBox("Invalid Filename!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                Exit Function
            End If

            ' Now what would be the start of another Loop Section...
            sLoopString = "["

            ' Where does the next Loop Section start?
            iLoopLine = InStr(iStart + 1, sUnitSection, sLoopString)

            ' Make sure it is not 0...
            If iLoopLine = 0 Then
                'We should have found something... Send an error Message
                MsgBox("Invalid Filename!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                Exit Function
            End If

            ' we will now have our Loop Section string.
            sLoopSection = Mid(sUnitSection, iStart, (iLoopLine - iStart))

            ' strip the Loop bit.
            sLoopSection = Mid(sLoopSection, 7)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-GetLoopSection")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try
        ' Example: a tag at position 10 with the next "[" at 40 gives 30 characters starting
        ' at the tag. Dropping the first six (the four-character tag and the two characters
        ' after it) leaves 24. Because Return sits outside the Try, an exception returns
        ' whatever had been assigned so far, normally "".
        Return sLoopSection
    End Function

    ''' <summary>
    ''' Pushes the unit's settings from UnitIni to its controller object. The GSE scale
    ''' interface starts with 2 when gSBCType equals the single board string tested, and with 4
    ''' otherwise. Unlike the other routines here, errors are only logged, never shown.
    ''' </summary>
    Public Sub SendUnitIniToDLL(ByVal iUnit As Integer)
        Try

            objController(iUnit).MainVersion = VERSION
            objController(iUnit).UnitName = UnitIni(iUnit).UnitName

            If gSBCType = "PCM-9562" Then
                objController(iUnit).StartGSEScaleIF(2)
            Else
                objController(iUnit).StartGSEScaleIF(4)
            End If

            ' Send rate control info
            objController(iUnit).MixTotalFlow = UnitIni(iUnit).MixFlow
            objController(iUnit).GasMixMode = UnitIni(iUnit).GasMixMode
            objController(iUnit).GasMixCycleTime = UnitIni(iUnit).GasMixCycleTime
            objController(iUnit).GasMixOffTime = UnitIni(iUnit).GasMixOffTime

            objController(iUnit).ControllerMode = UnitIni(iUnit).ControlMode

            ' An OITLocked of 0 maps to False; every other number maps to True.
            If UnitIni(iUnit).OITLocked = 0 Then
                objController(iUnit).OITLocked = False
            Else
                objController(iUnit).OITLocked = True
            End If

            ' SetBioCmd runs last, after every property above has been assigned. An exception
            ' in any earlier step skips it along with all later assignments.
            SetBioCmd(iUnit)

        Catch ex As Exception
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads one loop's settings from the unit's file into goLoops(iUnit, iLoop). Each value falls
    ''' back to a default when it is missing or not numeric. An exception stops the load with a
    ''' message box. Values already assigned stay in place, and later ones keep whatever the loop
    ''' held before.
    ''' </summary>
    Public Sub SendFileDBtoDLL(ByVal iUnit As Integer, ByVal iLoop As Integer)
        'Sub: SendFileDBtoDLL
        'Function: Read the control file values into DLL.
        'Inputs: iUnit-Integer indicating which unit is being loaded.
        '        iLoop-Integer indicating which loop is being loaded. EX: iLoop 0, TC.

        Dim iInType As Integer      'Input type
        Dim iLow, iHigh As Integer
        Dim ib, ic, ie, iDeviceNum As Integer    'Temp variables for Int32. ie temp for Enum
        Dim iFound, iEndfound As Integer
        Dim sect(), sFilename, sSearch, sEndSearch As String
        Try

            ' Loop slots 0 to 31 are loaded, as the callers send all 32.
            If iLoop > 31 Then Exit Sub

            ib = 0              'Device. ex. Thermocouple A
            ic = 0              'Module. ex. 4-20 mA Input.
            iDeviceNum = 0      'Output circuit. ex. Relay
            ie = 0              'Temp variables for Enum (Cast through "IE".
            iInType = 0         'Input type. ex. 4-16 MAMPS.

            ' There is one file per unit, for example unit 1 reads D:\Active\CONTROL1.CFG.
            sFilename = "D:\Active\CONTROL" & CStr(iUnit) & ".CFG"
            'Read control file
            Dim s1 As String = ReadTextFile(sFilename)

            'Set up the sections to search
            Dim sLoopSection As String = GetLoopSection(s1, iLoop)

            'Put the Loopname into the DLL
            Dim sVal As String = GetString(sLoopSection, "Loopname")
            goLoops(iUnit, iLoop).LpName = sVal

            '*********************************** INPUT SECTION **********************************************
            '                                                                                           *
            '    INPUT SECTION - Assign inputs to the global LoopIni information                        *
            '                                                                                           *
            '********************************************************************************************
            'Set the input device according to user settings
            'Read from the Active Database.
            sVal = GetString(sLoopSection, "InputDevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device number. 0 Is 1st input.

            sVal = GetString(sLoopSection, "InputModule")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "InputType")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the InputType. ie. Thermocouple.

            ' A type of 0, which is also the default for a missing entry, or 255 skips the
            ' assignment. In that case this method leaves the loop's input device untouched.
            If ie = 255 Or ie = 0 Then
            Else
                Dim fTemp As Boolean = goLoops(iUnit, iLoop).AssignInputDev(ic, ib, ie)
            End If

            '*********************************** OUTPUT SECTION **********************************************
            '                                                                                           *
            '    OUTPUT SECTION - Assign outputs to the global LoopIni information                      *
            '                                                                                           *
            '********************************************************************************************
            sVal = GetString(sLoopSection, "OutputADevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device. ie relay 1

            sVal = GetString(sLoopSection, "OutputModuleA")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "OutputTypeA")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the OutputType. ie. Relay open

            ' Same rule as the input: type 0 or 255 skips assigning output A.
            If ie = 255 Or ie = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignOutputDevA(ic, ib, ie)
            End If

            sVal = GetString(sLoopSection, "OutputBDevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device. ie relay 1

            sVal = GetString(sLoopSection, "OutputModuleB")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "OutputTypeB")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the OutputType. ie. Relay open

            ' Type 0 or 255 skips assigning output B.
            If ie = 255 Or ie = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignOutputDevB(ic, ib, ie)
            End If

            sVal = GetString(sLoopSection, "AuxOutAction")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).AuxOutAction = CType(CInt(sVal), clsB310Loop.Action)

            sVal = GetString(sLoopSection, "AuxOutputDevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device. ie relay 1

            sVal = GetString(sLoopSection, "AuxOutputModule")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "AuxOutType")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the OutputType. ie. Relay open

            ' Type 0 or 255 skips assigning the auxiliary output. The aux action above is still
            ' applied either way.
            If ie = 255 Or ie = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignAuxOutDev(ic, ib, ie)
            End If

            '*********************************** CASCADE SECTION ********************************************

            sVal = GetString(sLoopSection, "Units")
            goLoops(iUnit, iLoop).Units = sVal

            'Get the Cascade from info.
            sVal = GetString(sLoopSection, "CascadeFrom")
            ' A missing or non-numeric CascadeFrom becomes -1, not 0 like most other entries.
            If Not IsNumeric(sVal) Then sVal = "-1"
            goLoops(iUnit, iLoop).CascadeFrom = CInt(sVal)

            'Get the Cascade Gain values.
            sVal = GetString(sLoopSection, "CascadeGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeGain = CDbl(sVal)

            'Get the Cascade Linearity value.

            sVal = GetString(sLoopSection, "CascadeLinear")
            If Not IsNumeric(sVal) Then sVal = "1"
            ' Only an exact 1 keeps the loop linear. Any other number is not stored; the unit-wide
            ' DOAgitCascLin value is used instead.
            If CSng(sVal) = 1.0 Then
                goLoops(iUnit, iLoop).CascLinear = True
                goLoops(iUnit, iLoop).CascadeLinearity = 1.0
            Else
                goLoops(iUnit, iLoop).CascLinear = False
                goLoops(iUnit, iLoop).CascadeLinearity = UnitIni(iUnit).DOAgitCascLin
            End If

            'Get the Cascade high limit.
            sVal = GetString(sLoopSection, "CascadeHighLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeHiLim = CDbl(sVal)

            'Get the Cascade low limit.
            sVal = GetString(sLoopSection, "CascadeLowLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeLoLim = CDbl(sVal)

            'Get the Cascade offset value.
            sVal = GetString(sLoopSection, "CascadeOffset")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeOffset = CDbl(sVal)

            'Get the Cascade enable/disable flag.
            sVal = GetString(sLoopSection, "CascadeEnable")
            If Not IsNumeric(sVal) Then sVal = "0"
            ' Flags tested with "> 0" accept any positive number. Those tested with "= 1" below
            ' accept only 1: mAmp0To20, ABSEnable, ABSAudible, DEVEnable and DEVAudible. A file
            ' value of 2 therefore enables this flag but not those.
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).CascadeEnable = True
            Else
                goLoops(iUnit, iLoop).CascadeEnable = False
            End If

            '*********************************** CONTROL SECTION **********************************************

            sVal = GetString(sLoopSection, "Deadband")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DeadBand = CDbl(sVal)

            sVal = GetString(sLoopSection, "DGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "Dispnum")
            If Not IsNumeric(sVal) Then sVal = "0"
            ' CInt rounds a fractional entry to a whole number, for example "1.7" gives 2. The
            ' same applies to every CInt read here.
            goLoops(iUnit, iLoop).DisplayNumber = CInt(sVal)

            sVal = GetString(sLoopSection, "DisplayLowLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DisplayLowLimit = CInt(sVal)

            'Get the display high limit.
            sVal = GetString(sLoopSection, "DisplayHighLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DisplayHighLimit = CInt(sVal)

            sVal = GetString(sLoopSection, "EnableCalibration")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).EnableCalibration = True
            Else
                goLoops(iUnit, iLoop).EnableCalibration = False
            End If

            sVal = GetString(sLoopSection, "IGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).IGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "PWMPeriod")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PWMPeriod = CInt(sVal)

            ' LoopType must be loaded before the sensitivity step below, which branches on it.
            sVal = GetString(sLoopSection, "LoopType")
            If Not IsNumeric(sVal) Then
                goLoops(iUnit, iLoop).LoopType = LT_NONE
                ' A serial loop is saved with its driver file's name as its type (ChangeLoopType).
                If sVal <> "" And System.IO.File.Exists("C:\DORVONIA\SERIALCFG\" & sVal) Then
                    goLoops(iUnit, iLoop).LoopType = clsB310Loop.LpType.LT_SERIAL
                    goLoops(iUnit, iLoop).SerialConfigFile = "C:\DORVONIA\SERIALCFG\" & sVal
                End If
            Else
                ' CType does not check that the number is a defined LpType member, so an
                ' out-of-range value is stored as it is.
                goLoops(iUnit, iLoop).LoopType = CType(CInt(sVal), clsB310Loop.LpType)  'casting integer as enum value
                goLoops(iUnit, iLoop).SerialConfigFile = ""
            End If


            sVal = GetString(sLoopSection, "PWMPeriod")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PWMPeriod = CInt(sVal)

            sVal = GetString(sLoopSection, "ControlMode")
            If Not IsNumeric(sVal) Then sVal = "0"
            ' ControlMode and OutputAction must both be set before the setpoint limit block, which
            ' reads them.
            goLoops(iUnit, iLoop).ControlMode = CType(CInt(sVal), clsB310Loop.ContMode)

            sVal = GetString(sLoopSection, "NormConst")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).NormConst = CDbl(sVal)

            sVal = GetString(sLoopSection, "OnModeScale")
            If Not IsNumeric(sVal) Then sVal = "100.0"
            goLoops(iUnit, iLoop).OnModeScale = CDbl(sVal)

            sVal = GetString(sLoopSection, "OutputAction")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).OutputAction = CType(CInt(sVal), clsB310Loop.Action)

            sVal = GetString(sLoopSection, "OutputMult")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).OutputMult = CDbl(sVal)

            sVal = GetString(sLoopSection, "PGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "Primary1")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).Primary = True
            Else
                goLoops(iUnit, iLoop).Primary = False
            End If

            sVal = GetString(sLoopSection, "PumpAsgn")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PumpAssign = CInt(sVal)

            sVal = GetString(sLoopSection, "FilterBand")
            ' With Option Strict Off the integer default is turned back into the string "0" before
            ' CSng reads it.
            If Not IsNumeric(sVal) Then sVal = CInt(0)
            goLoops(iUnit, iLoop).FilterBand = CSng(sVal)  'casting to singles

            sVal = GetString(sLoopSection, "FilterGain")
            If Not IsNumeric(sVal) Then sVal = CDbl(1)
            goLoops(iUnit, iLoop).FilterGain = CSng(sVal)  'casting to singles

            sVal = GetString(sLoopSection, "AgitBoostStart")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).AgitBoostStart = CDbl(sVal)

            sVal = GetString(sLoopSection, "AgitBoostInc")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).AgitBoostInc = CDbl(sVal)

            sVal = GetString(sLoopSection, "InputOffset")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).InputOffset = CInt(sVal)


            '*********************************** CALIBRATION SECTION **********************************************

            sVal = GetString(sLoopSection, "CalSpanGain")
            If Not IsNumeric(sVal) Then sVal = "1"
            goLoops(iUnit, iLoop).CalSpanGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "ZeroStandard")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).ZeroStandard = CDbl(sVal)

            sVal = GetString(sLoopSection, "Sensitivity")
            If Not IsNumeric(sVal) Then
                sVal = "0"
            End If

            'The sensitivity is kept by the loop for loop type 15, otherwise by the hardware module.
            If goLoops(iUnit, iLoop).LoopType = CType(15, clsB310Loop.LpType) Then
                goLoops(iUnit, iLoop).Sensitivity = CSng(sVal)
            Else
                Dim oHdwModule As clsB310HdwModule = objController(iUnit).HdwModules(2)
                If Not oHdwModule Is Nothing Then oHdwModule.ProbeSensitivity(iLoop) = CSng(sVal)
            End If

            sVal = GetString(sLoopSection, "mAmp0To20")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).mAmp0To20 = True
            Else
                goLoops(iUnit, iLoop).mAmp0To20 = False
            End If

            sVal = GetString(sLoopSection, "CalFlowRate")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PumpCalFlowRate = CDbl(sVal)

            sVal = GetString(sLoopSection, "TotalFlowRate")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PumpTotalFlowRate = CDbl(sVal)

            '*********************************** START ENABLE SECTION *************************************

            sVal = GetString(sLoopSection, "OnModeScale")
            If Not IsNumeric(sVal) Then sVal = "100"
            goLoops(iUnit, iLoop).OnModeScale = CDbl(sVal)

            sVal = GetString(sLoopSection, "ABSEnable")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).ABSEnable = True
            Else
                goLoops(iUnit, iLoop).ABSEnable = False
            End If

            sVal = GetString(sLoopSection, "ABSAudible")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).ABSAudible = True
            Else
                goLoops(iUnit, iLoop).ABSAudible = False
            End If

            sVal = GetString(sLoopSection, "DEVLow")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DEVLowLimit = CDbl(sVal)

            sVal = GetString(sLoopSection, "DEVHigh")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DEVHighLimit = CDbl(sVal)

            sVal = GetString(sLoopSection, "DEVEnable")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).DEVEnable = True
            Else
                goLoops(iUnit, iLoop).DEVEnable = False
            End If

            sVal = GetString(sLoopSection, "DEVAudible")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).DEVAudible = True
            Else
                goLoops(iUnit, iLoop).DEVAudible = False
            End If

            sVal = GetString(sLoopSection, "DecimalPlaces")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DecimalPlaces = CInt(sVal)
            ' DecimalPlaces is stored in two places, on the loop and in gLoopFormat, and both must
            ' stay in step.
            gLoopFormat(iUnit, iLoop) = CInt(sVal)

            sVal = GetString(sLoopSection, "Active")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).Active = True
            Else
                goLoops(iUnit, iLoop).Active = False
            End If

            ' In control mode 2 the file's setpoint limits are not read. Limits are fixed at -100
            ' to 100 when OutputAction is above 1, otherwise 0 to 100. In other modes a missing
            ' high limit defaults to 1200.
            If goLoops(iUnit, iLoop).ControlMode <> 2 Then
                sVal = GetString(sLoopSection, "SetpointHighLimit")
                If Not IsNumeric(sVal) Then sVal = "1200"
                Call ChangeSetHighLimit(iUnit, iLoop, CDbl(sVal))

                sVal = GetString(sLoopSection, "SetpointLowLimit")
                If Not IsNumeric(sVal) Then sVal = "0"
                Call ChangeSetLowLimit(iUnit, iLoop, CDbl(sVal))
            Else
                If goLoops(iUnit, iLoop).OutputAction > 1 Then
                    goLoops(iUnit, iLoop).SPHighLimit = 100
                    goLoops(iUnit, iLoop).SPLowLimit = -100
                Else
                    goLoops(iUnit, iLoop).SPHighLimit = 100
                    goLoops(iUnit, iLoop).SPLowLimit = 0
                End If

            End If

            ' The setpoint is loaded only after its limits have been set.
            sVal = GetString(sLoopSection, "Setpoint")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).SetPoint = CDbl(sVal)

            sVal = GetString(sLoopSection, "ABSHigh")
            If Not IsNumeric(sVal) Then sVal = "0"
            Call ChangeAlarmABSHighLimit(iUnit, iLoop, CDbl(sVal))

            sVal = GetString(sLoopSection, "ABSLow")
            If Not IsNumeric(sVal) Then sVal = "0"
            Call ChangeAlarmABSLowLimit(iUnit, iLoop, CDbl(sVal))

            ' The trend position 0 to 7 the loop was saved at (ChangeTrendSettings, SaveConfigFile);
            ' 255 means no position, and a position still holding this loop is freed.
            sVal = GetString(sLoopSection, "TrendPosition")
            If Not IsNumeric(sVal) Then sVal = "255"
            With gobjLogger.TrendSettings
                For ie = 0 To 7
                    If .SelectedLoopNumber(iUnit, ie) = iLoop Then .SelectedLoopNumber(iUnit, ie) = -1
                Next ie
                ie = CInt(sVal)
                If ie >= 0 And ie <= 7 Then
                    .SelectedLoopNumber(iUnit, ie) = iLoop
                    sVal = GetString(sLoopSection, "TrendColor")
                    If IsNumeric(sVal) Then .DisplayColor(iUnit, ie) = Color.FromKnownColor(CInt(sVal))
                    sVal = GetString(sLoopSection, "TrendHigh")
                    If Not IsNumeric(sVal) Then sVal = "100"
                    .DisplayHigh(iUnit, ie) = CSng(sVal)
                    sVal = GetString(sLoopSection, "TrendLow")
                    If Not IsNumeric(sVal) Then sVal = "0"
                    .DisplayLow(iUnit, ie) = CSng(sVal)
                    sVal = GetString(sLoopSection, "TrendSampleRate")
                    If Not IsNumeric(sVal) Then sVal = "30"
                    .SampleRate(iUnit, ie) = CInt(sVal)
                    goLoops(iUnit, iLoop).TrendHighLimit = .DisplayHigh(iUnit, ie)
                    goLoops(iUnit, iLoop).TrendLowLimit = .DisplayLow(iUnit, ie)
                End If
            End With

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-SendDBtoDLL")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites one "key=value" line inside one loop section of the unit's CFG file. The whole
    ''' file is read and split into the text before the loop section, the loop section and the
    ''' text after it. The value is replaced, the parts are rejoined, and the file is written
    ''' back with Flush passed on to WriteTextFile. If the loop tag, the following "[", the key
    ''' or its "=" is missing, the routine returns without writing and without a message.
    ''' </summary>
    Public Sub SaveDBValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String, ByVal sValue As String, Optional ByVal Flush As Boolean = False)

        Dim iSectionLineStart As Long
        Dim iSectionLineEnd As Long
        Dim iSectionStart As Long
        Dim iSectionEnd As Long
        Dim iLoopLineEnd As Long

        Dim sFileLocn As String
        Dim sLoopString As String
        Dim sLoopLineEnd As String

        Dim sFile(10) As String

        sLoopLineEnd = vbNewLine

        Try
            ' We can't update the .ini file here as we do not know which .ini, we
            ' will do this in the SlowUpdate sub of CMain (where we already know
            ' the Unit for the Setpoint we are changing)

            If Not (EvLogger Is Nothing) Then
                ' The value is logged before anything is checked, so the log shows the attempt
                ' even when nothing is written.
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "SaveDBValue - " & sSection & " " & sValue & ".")
            End If

            ' Get access to the Unit .CFG file
            sFileLocn = "D:\Active\CONTROL" & CStr(iUnit) & ".CFG"


            ' Extract the Working File
            sFile(0) = ReadTextFile(sFileLocn)

            ' We now have the Working File in a string.

            If iLoop > 9 Then
                'We know that the string will look like "[10]" or "[21]"...
                sLoopString = "[" & CStr(iLoop) & "]"
            Else
                'We need to add a 0 in front...
                sLoopString = "[0" & CStr(iLoop) & "]"
            End If

            ' The loop section's end marker is the next "[" after the tag, which is the next
            ' section header.
            sLoopLineEnd = "["

            ' Where does this Loop section start?
            iSectionLineStart = InStr(1, sFile(0), sLoopString, vbTextCompare)

            ' The tag search ignores case and takes the first occurrence anywhere in the file.
            If iSectionLineStart > 0 Then
                ' Now, where does this Loop Section end?
                iLoopLineEnd = InStr(iSectionLineStart + 1, sFile(0), sLoopLineEnd, vbTextCompare)

                ' Make sure it is not 0 or less than the Start...
                If iLoopLineEnd <= iSectionLineStart Then
                    Exit Sub
                End If

                ' Set the Loop Section.
                sFile(10) = Mid(sFile(0), iSectionLineStart, iLoopLineEnd - iSectionLineStart)

                ' Now get everything before this Loop Section...
                sFile(1) = Mid(sFile(0), 1, iSectionLineStart - 1)

                ' Now get everything after the Loop Section...
                sFile(6) = Mid(sFile(0), iLoopLineEnd)

                'Get the Loop Value...
                sLoopLineEnd = vbNewLine

                ' Now where does the Section Start and End...
                iSectionStart = InStr(1, sFile(10), vbNewLine & sSection & "=", vbTextCompare)

                'Make sure ti is greater than 0...
                If iSectionStart > 0 Then
                    ' Where does it end?
                    iSectionEnd = InStr(iSectionStart, sFile(10), "=", vbTextCompare)

                    ' Make sure we are not before the Start of this Section or not = to it...
                    If iSectionEnd <= iSectionStart Then
                        ' The key search ignores case and matches the key only where it
                        ' starts a line and is directly followed by "=".
                        Exit Sub
                    End If

                    ' Where does the Line end?
                    iSectionLineEnd = InStr(iSectionEnd + 1, sFile(10), sLoopLineEnd, vbTextCompare)

                    'Make sure we are not before the Start of this Loop...
                    If iSectionLineEnd <= iSectionEnd Then
                        Exit Sub
                    End If

                    ' sFile(2) runs through the "=", and sFile(4) starts at the line break, so
                    ' only the characters between them are replaced and the break is kept.
                    ' Example: a line "SP=37.0" followed by a break, with sSection "SP" and
                    ' sValue "38.5", becomes "SP=38.5" followed by the same break. If no break
                    ' follows within the section, nothing is written.
                    sFile(2) = Mid(sFile(10), 1, iSectionEnd)
                    ' sFile(3) = value to update
                    sFile(4) = Mid(sFile(10), iSectionLineEnd)

                    sFile(8) = sFile(2) & sValue & sFile(4)
                    ' sFile(9) is the full new file text. Only the one value differs from what
                    ' was read, and sValue is inserted as given.
                    sFile(9) = sFile(1) & sFile(8) & sFile(6)

                    ' Write the mfile back to disk.
                    WriteTextFile(sFileLocn, sFile(9), Flush)

                    ' The exit entry is logged only after a write; the early exits above log
                    ' nothing.
                    If Not (EvLogger Is Nothing) Then
                        EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Exit SaveDBValue")
                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the unit's CFG file on every call, cuts out the loop section with GetLoopSection
    ''' and passes it to GetString for sSection. If the section is missing, GetLoopSection has
    ''' already shown a message, and GetString receives "". Unlike SaveDBValue, the key is
    ''' looked up with the section's first six characters already dropped. An exception shows
    ''' the error and returns "".
    ''' </summary>
    Public Function GetDBValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String) As String

        ' Access the Section information thu the frame work of using the Loop Section 
        ' Mainly to speed up the access of non-loop specific info.

        ' Extract the information from the Unit Config.

        Dim sFileLocn As String
        Dim sFileValue As String
        Dim sLoopSection As String

        GetDBValue = ""
        sFileLocn = ""
        sFileValue = ""

        Try

            ' Uses the same path rule as SaveDBValue, so reads and writes for a unit always
            ' address the same file.
            sFileLocn = "D:\Active\CONTROL" & CStr(iUnit) & ".CFG"

            ' Extract the Working File
            sFileValue = ReadTextFile(sFileLocn)

            sLoopSection = GetLoopSection(sFileValue, iLoop)

            ' Now the Sections...

            ' Get the Loop Section status
            GetDBValue = GetString(sLoopSection, sSection)

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:Module1-GetDBValue")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try
    End Function


End Module
