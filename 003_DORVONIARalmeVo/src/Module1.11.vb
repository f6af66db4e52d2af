Imports System.IO
Imports System.Reflection
Imports System.Console
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports B310CTRL

Partial Module Module1

    ''' <summary>
    ''' Holds the alarm and shutdown routines for each unit's control loops. Acknowledging an alarm
    ''' moves its record from the unit's current-alarm file into its history file and resets that
    ''' alarm's active state. Each loop's shutdown string in gAlmShut lists the loops its alarms
    ''' affect. BuildShutDnMask turns that string into gShutMask, and ProcessShutDn reads the mask
    ''' to switch loops into HCThird mode and later restore them. AlmShutDown forces the listed
    ''' loops into HCThird at once, ChangeTrendSettings copies logger trend settings into a loop and
    ''' saves them, and isProcessRunning detects a second running copy.
    ''' </summary>

    ''' <summary>
    ''' Appends one line to the history file of unit 0 to 3. The writer is opened in append mode, so
    ''' earlier history is kept, and it is closed after each line.
    ''' </summary>
    Public Sub AddHISData(ByVal iunit As Integer, ByVal sTemp As String)
        Dim sHisFile As String
        Try
            Select Case iunit
                Case 0
                    sHisFile = gsAlmHisFile00
                    
                Case 1
                    sHisFile = gsAlmHisFile01
                Case 2
                    sHisFile = gsAlmHisFile02
                Case 3
                    sHisFile = gsAlmHisFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbCrLf & vbCrLf, KEY_NOTIFY, "ERROR:Module1-SaveDBValue")
            End Select
            Dim objWriter As New System.IO.StreamWriter(sHisFile, True)
            objWriter.WriteLine(sTemp)
            objWriter.Close()
        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, KEY_NOTIFY, "ERROR:Module1-AddHISData")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent( _
                clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.FILE, _
                e.Message & e.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Takes the alarm whose idx matches, gives it the next history index and an acknowledge time,
    ''' and appends it to the history file. All other current alarms are rewritten to the current
    ''' file, which removes the acknowledged one.
    ''' </summary>
    Public Sub MoveCurrentToHistory(ByVal iunit As Integer, ByVal idx As Integer)
        Dim numcuralms As Integer = 0
        Dim i As Integer = 0
        Dim timenow As Date
        Dim sCur As String
        Dim curline As String
        Dim sdescript As String
        Dim slp As Integer
        Dim strAllAlarms As String
        Try
            'move all the before curidx
            Dim dumcurrecs(0) As Globals.AlarmStruct
            Dim dumhisRecs(0) As Globals.AlarmStruct
            numcuralms = 0
            i = 0
            'Check the units first
            Select Case iunit
                Case 0
                    sCur = gsAlmFile00
                Case 1
                    sCur = gsAlmFile01
                Case 2
                    sCur = gsAlmFile02
                Case 3
                    sCur = gsAlmFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbCrLf & vbCrLf, KEY_NOTIFY, "ERROR:Module1-SaveDBValue")
            End Select
            ' Reads at most 200 current records for the unit into dumcurrecs. The count returned
            ' bounds the loop below.
            numcuralms = GetFileCurAlarms(iunit, 200, dumcurrecs)

            For i = 0 To numcuralms - 1
                If (dumcurrecs(i).idx = idx) Then
                    Dim numhisals As Integer = 0
                    numhisals = GetFileHisAlarms(iunit, 200, dumhisRecs)
                    ' If the history already holds 5 records, the acknowledged alarm becomes
                    ' record 6. History is recounted for each match, so several matches get
                    ' consecutive numbers.
                    dumcurrecs(i).idx = numhisals + 1  'to make it last in history

                    timenow = Now
                    ' The invariant culture keeps month names the same on any system locale.
                    dumcurrecs(i).TimeOfAck = timenow.ToString("dd MMM yyyy   HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                    Dim currecstr As String = AlarmStructToString(dumcurrecs(i))
                    AddHISData(iunit, currecstr)
                    'Implement the following for cyclic entries
                    sdescript = dumcurrecs(i).Description
                    slp = dumcurrecs(i).Lpnum

                    ' Loop numbers 0 to 31 carry per-loop alarm states. Any higher number is
                    ' treated as a hardware module alarm.
                    If (slp < 32) Then
                        If (sdescript = RM.Rs("AAH")) Then  'ABS High
                            ' A state of 16 or more becomes &H30 and a lower state becomes 0. For
                            ' example, &H20 becomes &H30 and &H08 becomes 0. The same rule is
                            ' applied to the high, low, deviation and comm states.
                            If (gAlmActive(iunit, slp).ABHiState >= Module1.KEY_NOTIFY) Then
                                gAlmActive(iunit, slp).ABHiState = &H30
                            Else
                                gAlmActive(iunit, slp).ABHiState = &H0
                            End If
                        ElseIf (sdescript = RM.Rs("AAL")) Then  'ABS Low
                            If (gAlmActive(iunit, slp).ABLoState >= Module1.KEY_NOTIFY) Then
                                gAlmActive(iunit, slp).ABLoState = &H30
                            Else
                                gAlmActive(iunit, slp).ABLoState = &H0
                            End If
                        ElseIf (sdescript = RM.Rs("ADH")) Then  'Dev High
                            If (gAlmActive(iunit, slp).DvHiState >= Module1.KEY_NOTIFY) Then
                                gAlmActive(iunit, slp).DvHiState = &H30
                            Else
                                gAlmActive(iunit, slp).DvHiState = &H0
                            End If
                        ElseIf (sdescript = RM.Rs("ADL")) Then  'DevLow
                            If (gAlmActive(iunit, slp).DvLoState >= Module1.KEY_NOTIFY) Then
                                gAlmActive(iunit, slp).DvLoState = &H30
                            Else
                                gAlmActive(iunit, slp).DvLoState = &H0
                            End If
                        ElseIf (sdescript = RM.Rs("ACM")) Then  'Comm Lost
                            If (gAlmActive(iunit, slp).CommState >= Module1.KEY_NOTIFY) Then
                                gAlmActive(iunit, slp).CommState = &H30
                            Else
                                gAlmActive(iunit, slp).CommState = &H0
                            End If

                        End If
                    Else
                        Dim loopmod As Integer
                        ' A hardware acknowledge marks every raised module alarm among the unit's
                        ' 8 modules, not only the one that was acknowledged.
                        For loopmod = 0 To 7 Step 1
                            If gHdwModuleAlarm(iunit, loopmod) = True Then
                                gHdwModuleAlmAck(iunit, loopmod) = True
                            End If
                        Next


                    End If
                Else
                    ' Non-matching records are rebuilt as CrLf-terminated lines. These lines
                    ' become the whole new content of the current file.
                    curline = AlarmStructToString(dumcurrecs(i))
                    strAllAlarms = strAllAlarms & curline & vbCrLf
                End If


            Next
            WriteTextFile(sCur, strAllAlarms, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, _
            KEY_NOTIFY, "ERROR:Module1-MoveCurToHis")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent( _
                clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.FILE, _
                e.Message & e.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stores sValue under the loop's "ShutDown" setting through SaveDBValue.
    ''' </summary>
    Public Sub ChangeAlmShutDown(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sValue As String)
        Try
            Dim lval As String
            lval = "ShutDown"
            If (bHasHdw) Then

            End If
            SaveDBValue(iUnit, iLoop, lval, sValue, True)
        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, _
            KEY_NOTIFY, "ERROR:Module1-ChgLoopUnits")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent( _
                clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.FILE, _
                e.Message & e.StackTrace)
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the loop's 32-entry row in gShutMask from its gAlmShut string. The row is cleared
    ''' first, so indexes dropped from the string do not stay set.
    ''' </summary>
    Public Sub BuildShutDnMask(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Try
            Dim sDelim As String = "|"
            Dim i As Integer
            Dim curidx As Integer
            Dim curinstr As String
            Dim ssvalue As String
            curinstr = gAlmShut(iUnit, iLoop)
            For i = 0 To 31
                gShutMask(iUnit, iLoop, i) = False
            Next
            '   Shutdown loop on all alarms
            If (curinstr = "255") Then
                Exit Sub
            End If
            ' Reads the whole string. Digits build up until a "|" arrives, and then a numeric
            ' token sets that index. For example, "3|7|" sets indexes 3 and 7. A last
            ' token without a trailing "|" is never applied.
            For i = 0 To Len(curinstr) - 1 Step 1
                Dim sval As String = Mid(curinstr, i + 1, 1)
                If (sval = "") Then   ' we are done
                    Exit Sub
                ElseIf (sval = sDelim) Then
                    If (IsNumeric(ssvalue)) Then
                        curidx = CInt(ssvalue)
                        gShutMask(iUnit, iLoop, curidx) = True
                    End If
                    ssvalue = ""
                Else
                    ssvalue = ssvalue & sval
                End If
            Next i
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, _
                 KEY_NOTIFY, "ERROR:Module1-BuildShutDownMask")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent( _
                clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.FILE, _
                ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Note the index order: gShutMask(iUnit, i, iLoop). iLoop is shut down when any loop i whose
    ''' mask lists it has an absolute or deviation alarm active. Comm alarms are not counted.
    ''' </summary>
    Public Sub ProcessShutDn(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Dim i As Integer
        Dim bcur As Boolean
        Dim bShut As Boolean = False
        ' Inactive loops are neither shut down nor restored.
        If goLoops(iUnit, iLoop).Active = False Then Exit Sub
        For i = 0 To 31
            bcur = gAlmActive(iUnit, i).ABSHigh Or _
                gAlmActive(iUnit, i).ABSLow Or _
                 gAlmActive(iUnit, i).DEVHigh Or _
                 gAlmActive(iUnit, i).DEVLow
            bShut = bShut Or (gShutMask(iUnit, i, iLoop) And bcur)
        Next i

        ' gIsShutDown makes this act only on a change. The mode is saved once on entry to HCThird,
        ' and it is restored once when no listed alarm remains.
        If (bShut = True) And (gIsShutDown(iUnit, iLoop) = False) Then
            gIsShutDown(iUnit, iLoop) = True
            gAlmResumeMode(iUnit, iLoop) = goLoops(iUnit, iLoop).ControlMode()
            ChangeControlMode(iUnit, iLoop, CInt(B310CTRL.clsB310Loop.ContMode.CM_OFF))
        ElseIf (bShut = False) And (gIsShutDown(iUnit, iLoop) = True) Then
            gIsShutDown(iUnit, iLoop) = False
            ChangeControlMode(iUnit, iLoop, gAlmResumeMode(iUnit, iLoop))
        End If

    End Sub
    ''' <summary>
    ''' Forces every active loop listed in the gAlmShut string into HCThird mode at once, using the
    ''' same "|"-terminated token parsing as BuildShutDnMask. gIsShutDown is not changed here.
    ''' </summary>
    Public Sub AlmShutDown(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Try
            Dim sDelim As String = "|"
            Dim i As Integer
            Dim curinstr As String
            Dim ssvalue As String
            curinstr = gAlmShut(iUnit, iLoop)
            '   shutdown all 
            If (curinstr = "255") Then
                Exit Sub

            End If
            For i = 0 To Len(curinstr) - 1 Step 1
                Dim sval As String = Mid(curinstr, i + 1, 1)
                If (sval = "") Then   ' we are done
                    Exit Sub
                ElseIf (sval = sDelim) Then
                    ' A token that is not a number makes CInt throw. The handler below then
                    ' reports it, and loops earlier in the string stay switched.
                    If (goLoops(iUnit, CInt(ssvalue)).Active = True) Then

                        ' Skipping loops already in HCThird keeps their saved resume mode from
                        ' being overwritten with HCThird.
                        If (goLoops(iUnit, CInt(ssvalue)).ControlMode() <> CInt(B310CTRL.clsB310Loop.ContMode.CM_OFF)) Then
                            gAlmResumeMode(iUnit, CInt(ssvalue)) = goLoops(iUnit, CInt(ssvalue)).ControlMode()
                            ChangeControlMode(iUnit, CInt(ssvalue), CInt(B310CTRL.clsB310Loop.ContMode.CM_OFF))
                        End If
                    End If
                    ssvalue = ""
                Else
                    ssvalue = ssvalue & sval
                End If
            Next i
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, _
            KEY_NOTIFY, "ERROR:Module1-AlmShutDown")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent( _
                clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.FILE, _
                ex.Message & ex.StackTrace)
            End If
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Copies the trend limits for logger position iPosition into the loop and saves position,
    ''' color, high, low and sample rate for it.
    ''' </summary>
    Public Sub ChangeTrendSettings(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iPosition As Integer)
        Try
            Dim sname(5) As String
            Dim svalue(5) As String

            sname(0) = "TrendPosition"
            sname(1) = "TrendColor"
            sname(2) = "TrendHigh"
            sname(3) = "TrendLow"
            sname(4) = "TrendSampleRate"
            ' -1 and 255 both mean the loop has no trend position. Only "255" is saved, and the
            ' other stored trend values are left unchanged.
            If (iPosition = -1) Or (iPosition = 255) Then
                SaveDBValue(iUnit, iLoop, sname(0), "255", True)
                Exit Sub
            End If
            ' Indexing TrendSettings directly uses its default Item property. The loop's high
            ' limit therefore equals the TrendHigh value saved below.
            goLoops(iUnit, iLoop).TrendHighLimit = gobjLogger.TrendSettings(iUnit, iPosition)
            goLoops(iUnit, iLoop).TrendLowLimit = gobjLogger.TrendSettings.DisplayLow(iUnit, iPosition)
            svalue(0) = CStr(iPosition)
            ' The color is stored as its KnownColor value rather than as the Color itself.
            svalue(1) = CStr(gobjLogger.TrendSettings.DisplayColor(iUnit, iPosition).ToKnownColor)
            svalue(2) = CStr(gobjLogger.TrendSettings.DisplayHigh(iUnit, iPosition))
            svalue(3) = CStr(gobjLogger.TrendSettings.DisplayLow(iUnit, iPosition))
            svalue(4) = CStr(gobjLogger.TrendSettings.SampleRate(iUnit, iPosition))
            ' Only the last of the five writes passes True, matching the single-write calls
            ' elsewhere in this module.
            SaveDBValue(iUnit, iLoop, sname(0), svalue(0))
            SaveDBValue(iUnit, iLoop, sname(1), svalue(1))
            SaveDBValue(iUnit, iLoop, sname(2), svalue(2))
            SaveDBValue(iUnit, iLoop, sname(3), svalue(3))
            SaveDBValue(iUnit, iLoop, sname(4), svalue(4), True)
        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, _
            KEY_NOTIFY, "ERROR:Module1-ChangeTrendSettings")
            If Not (EvLogger Is Nothing) Then
                EvLogger.LogEvent( _
                clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.FILE, _
                e.Message & e.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when another process shares this program's name.
    ''' </summary>
    Public Function isProcessRunning() As Boolean
        Dim bIsRunning As Boolean = False
        Dim Process() As System.Diagnostics.Process
        Dim AppName As String
        Dim ModName As String

        ModName = System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName
        ' For example, a module named "App.exe" is searched for as "App". Any process with that
        ' name counts, whatever its path.
        AppName = System.IO.Path.GetFileNameWithoutExtension(ModName)

        Process = System.Diagnostics.Process.GetProcessesByName(AppName)

        ' The list includes the current process, so a count above 1 means another copy is running.
        If Process.Length > 1 Then
            bIsRunning = True
        End If

        Return bIsRunning

    End Function
       
End Module
