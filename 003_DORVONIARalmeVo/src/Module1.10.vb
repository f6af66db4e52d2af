Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports B310CTRL
Partial Module Module1

	
    '*********************************************
    'Name: GetFSvalue
    'Arguments:Unit Number, Loop Number, Section
    'returns the FS tags as a string.
    '*******************************************
    'Feature 7270: AAC Enhancement for DO Control and Purge for 20L VSU modes
    Function GetFSValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String) As String
        ' Fermentation mode is chosen only when ControlMode is exactly "Fermentation"; any other
        ' mode text passes False to GetDefGain.
        Dim bFerm As Boolean
        Dim iLoopType As Integer
        Dim vRet As String
        
         Dim sTextFile As String, Tfile As String, LpSection As String, Defset As String
        ' Set first so that the function returns an empty string when the try block throws or when
        ' neither branch assigns a value.
        GetFSValue = ""
        sTextFile = ""
        Tfile = ""
      
        Defset = ".txt"

        'If the values are "PGain" or "IGain" then we need to check the loop type
        'for any special cases, since we actually set Kp or Ki depending
        'on loop type. For other values, we skip the following logic
        'and go directly to the default file to read the defaults.
        Try
            If UnitIni(iUnit).ControlMode = "Fermentation" Then
                bFerm = True
            Else
                bFerm = False
            End If
            ' PGain and IGain come from GetDefGain, which uses unit type, mode, loop type and
            ' vessel size, and the function returns before any file is read. Every other section
            ' name goes on to the control definition file for the unit type.
            If sSection = "PGain" Or sSection = "IGain" Then
                iLoopType = goLoops(iUnit, iLoop).LoopType
                Select Case iLoopType
                    ' These four loop types pass their own LoopType value to GetDefGain. Foam and
                    ' Other pass the fixed codes 3 and 4 instead. A PGain or IGain request for any
                    ' other loop type drops through to the file lookup.
                    Case Is = LT_TEMP, LT_DO, LT_PH, B310CTRL.clsB310Loop.LpType.LT_PRESSURE
                        vRet = GetDefGain(UnitIni(iUnit).UnitType, bFerm, iLoopType, UnitIni(iUnit).VesselSize, sSection)
                        GetFSValue = vRet
                        Exit Function
                    Case Is = LT_FOAM
                        vRet = GetDefGain(UnitIni(iUnit).UnitType, bFerm, 3, UnitIni(iUnit).VesselSize, sSection)
                        GetFSValue = vRet
                        Exit Function
                    Case Is = LT_ANALOG
                        vRet = GetDefGain(UnitIni(iUnit).UnitType, bFerm, 4, UnitIni(iUnit).VesselSize, sSection)
                        GetFSValue = vRet
                        Exit Function
                End Select
            End If
            ' Each supported unit type has its own control definition file under
            ' C:\DORVONIA\Locked. For any other unit type Tfile stays empty.
            Select Case UnitIni(iUnit).UnitType
                Case Is = CUnitTypes.UTYBF310
                    Tfile = "C:\DORVONIA\Locked\BF310CONTROL.DEF"
                    'For E126
                Case Is = CUnitTypes.UTYBF415
                    Tfile = "C:\DORVONIA\Locked\BF415CONTROL.DEF" '## E126
                Case Is = CUnitTypes.UTY51A
                    Tfile = "C:\DORVONIA\Locked\BF51ACONTROL.DEF" '## E126
            End Select

            ' The lookup runs in three steps. The whole definition file is read as text, the block
            ' for this loop number is cut out of it, and then the named value is read from that
            ' block.
            sTextFile = ReadTextFile(Tfile)

            LpSection = GetLoopSection(sTextFile, iLoop)

            GetFSValue = GetString(LpSection, sSection)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetDBValue")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Function

  
    'Create Alarm File
    'if does not exist, else fails to copy.
    Sub CreateAlarmFile(ByVal iUnit As Integer)
        ' The template under C:\DORVONIA\Locked is copied to D:\Active only when the active file is
        ' missing, so alarms already written are kept across restarts. For example, unit 2 gives
        ' D:\Active\NBSALM02.txt. This must run before SetNewFileAlarm or GetFileCurAlarms for the
        ' unit, because both read the path from gsAlmFile00 to gsAlmFile03.
        Dim ext As String
        Dim sFilePath As String
        Dim stFilePath As String
        Dim newtp As String

        ext = ".txt"
        newtp = ".tmp"

        Try

            'Setup file path
            sFilePath = "D:" & "\" & "Active" & "\" & "NBSALM0" & CStr(iUnit) & ext
            stFilePath = "C:" & "\" & "DORVONIA" & "\" & "Locked" & "\" & "NBSALM0" & CStr(iUnit) & ext
            'check if file does not exist.
            'This file can be deleted by GU or NBSDiag
            If DoesFileExist(sFilePath) = False Then
                'copy the initial file to the proper location
                '(D:\Active) for the given unit
                myFileCopy(stFilePath, sFilePath)
            End If
            ' Only units 0 to 3 get a stored path. For any other unit number the file is still
            ' copied, but no global records where it is.
            Select Case iUnit
                Case 0
                    gsAlmFile00 = sFilePath
                Case 1
                    gsAlmFile01 = sFilePath
                Case 2
                    gsAlmFile02 = sFilePath
                Case 3
                    gsAlmFile03 = sFilePath
            End Select
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetUnitData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    'Create History Alarm File
    Sub CreateHistoryAlarmFile(ByVal iUnit As Integer)
        ' Same scheme as CreateAlarmFile, for the history file NBSHIS0n.txt. It fills
        ' gsAlmHisFile00 to gsAlmHisFile03, which GetFileHisAlarms, RemoveHisRecord and
        ' PurgeExpiredAlarms rely on.
        Dim ext As String
        Dim sFilePath As String
        Dim stFilePath As String
        Dim newtp As String

        ext = ".txt"
        newtp = ".tmp"

        Try

            'Setup file path
            sFilePath = "D:" & "\" & "Active" & "\" & "NBSHIS0" & CStr(iUnit) & ext
            stFilePath = "C:" & "\" & "DORVONIA" & "\" & "Locked" & "\" & "NBSHIS0" & CStr(iUnit) & ext
            'check if file does not exist.
            'This file can be deleted by GU or NBSDiag
            If DoesFileExist(sFilePath) = False Then
                'copy the initial file to the proper location
                '(D:\Active) for the given unit
                myFileCopy(stFilePath, sFilePath)
            End If
            Select Case iUnit
                Case 0
                    gsAlmHisFile00 = sFilePath
                Case 1
                    gsAlmHisFile01 = sFilePath
                Case 2
                    gsAlmHisFile02 = sFilePath
                Case 3
                    gsAlmHisFile03 = sFilePath
            End Select
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetUnitData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Appends one alarm line to the unit's current alarm file. The alarm gets the next free index,
    ''' the loop's number and name, the current time, status 1 and the given description. The
    ''' acknowledge time is left empty.
    ''' </summary>
    Sub SetNewFileAlarm(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sDesc As String)
        Dim sTextFile As String, retstring As String, dDT As Date
        Dim ext As String, tFile As String, sField As String, idx As Integer
        Dim bReturn As Boolean, sw As System.IO.StreamWriter, newalarm As AlarmStruct
        Dim sSEP As String
        sSEP = "|"
        Try




            Select Case iUnit
                Case 0
                    tFile = gsAlmFile00
                Case 1
                    tFile = gsAlmFile01
                Case 2
                    tFile = gsAlmFile02
                Case 3
                    tFile = gsAlmFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & ControlChars.CrLf & ControlChars.CrLf, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
            End Select

            ' Feature 7674
            idx = 0
            ' The index is one more than the highest index already in the file, so it must be
            ' computed before the new line is appended. An empty file gives index 1.
            idx = GetNewCurAlarmIndex(tFile)
            newalarm = New AlarmStruct
            With newalarm
                .idx = idx
                .Lpnum = iLoop
                .LpName = goLoops(iUnit, iLoop).LpName
                dDT = VB.Now
                ' The invariant culture keeps English month abbreviations whatever the Windows
                ' locale, so every line has the same time format.
                .TimeOfAlarm = dDT.ToString("dd MMM yyyy   HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                .Status = 1
                .Description = sDesc
            End With
            'Format the ALM string
            sTextFile = CStr(newalarm.idx) & sSEP 'Index - 7674
            sTextFile &= CStr(newalarm.Lpnum) & sSEP    'Loop number
            sTextFile &= newalarm.LpName & sSEP 'Loop name
            sTextFile &= newalarm.TimeOfAlarm & sSEP 'Date and time of Alarm
            sTextFile &= CStr(newalarm.Status) & sSEP   'Loop Status
            sTextFile &= newalarm.Description & sSEP 'New String regarding 6871.
            ' The second separator closes an empty seventh field, so the line ends in "||". The
            ' parser then sees TimeOfAck as an empty string rather than missing.
            sTextFile &= sSEP 'Buffer for timeofACK
            ' The True argument opens the file for appending, so earlier alarms stay in place.
            sw = New System.IO.StreamWriter(tFile, True)
            sw.WriteLine(sTextFile)
            sw.Close()

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetUnitData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Walks the string one character at a time from a single running position, iPos. Each of the
    ''' seven outer passes collects characters until the next "|" and stores them in the matching
    ''' field. For example, "7|1|pH|T|1|High||" gives idx 7, Lpnum 1, LpName pH, TimeOfAlarm T,
    ''' Status 1, Description High and an empty TimeOfAck.
    ''' </summary>
    Function AlarmStringToStruct(ByVal sAlm As String) As AlarmStruct
        Dim sItem As String, i As Integer, c As Integer, lenX As Integer, iPos As Integer
        Dim cAlm As AlarmStruct, cTemp As String, sSep As String
        sItem = ""
        sSep = "|"
        cTemp = "||"

        iPos = 0
        cAlm = New AlarmStruct
        Try
            lenX = Len(sAlm)
            If Len(sAlm) > 0 Then
                ' A field that is not followed by "|" is never stored. Text left after the last
                ' separator is dropped, and fields past the end of a short line keep their
                ' defaults.
                For c = 0 To 6
                    For i = 0 To lenX - 1
                        iPos += 1
                        cTemp = Mid(sAlm, iPos, 1)
                        If cTemp = sSep Then
                            Select Case c
                                Case Is = 0
                                    ' With Option Strict Off the text is converted on assignment
                                    ' to the numeric fields idx, Lpnum and Status. Text that is
                                    ' not numeric throws, and the catch below reports it.
                                    cAlm.idx = sItem 'Changed to idx for #7674
                                Case Is = 1
                                    cAlm.Lpnum = sItem
                                Case Is = 2
                                    cAlm.LpName = sItem
                                Case Is = 3
                                    cAlm.TimeOfAlarm = sItem
                                Case Is = 4
                                    cAlm.Status = sItem
                                Case Is = 5
                                    cAlm.Description = sItem
                                Case Is = 6
                                    cAlm.TimeOfAck = sItem
                            End Select
                            sItem = ""
                            Exit For
                        Else
                            sItem &= cTemp
                        End If
                    Next i
                Next c
            End If
            ' An empty input returns a new AlarmStruct with default field values.
            AlarmStringToStruct = cAlm
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-AlarmStringToStruct")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Fills sary with the current alarms of one unit, either for one loop or for all loops when
    ''' iLoop is 200, and returns how many were found. Before reading, the file is checked, and it
    ''' is shortened when it holds too many alarms. On an invalid unit, an unreadable file or an
    ''' error, it returns 0.
    ''' </summary>
    Function GetFileCurAlarms(ByVal iUnit As Integer, ByVal iLoop As Integer, ByRef sary() As AlarmStruct) As Integer
        Dim numrecs As Integer
        'iloop =200 returns all cur alarms
        GetFileCurAlarms = 0
        Dim c As Integer, tFile As String, sField As String = ""
        GetFileCurAlarms = 0
        numrecs = 0
        ' sary is reset here, so the caller's array contents are always replaced. The count is
        ' built from index 0.
        ReDim sary(0)
        Try
            Select Case iUnit
                Case 0
                    tFile = gsAlmFile00
                Case 1
                    tFile = gsAlmFile01
                Case 2
                    tFile = gsAlmFile02
                Case 3
                    tFile = gsAlmFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & ControlChars.CrLf & ControlChars.CrLf, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
                    Return 0
            End Select
            'Feature 7493 - Okay to use Try block as we are opening Alarm files in read only mode - should be fine rather than failing with error message.
            Try
                ' This first read only tests that the file can be opened and read. On failure the
                ' file is deleted so it is not reported again on every call, and the next
                ' CreateAlarmFile call copies a fresh template into place.
                Dim sr As New System.IO.StreamReader(tFile)
                Dim sReadAll As String = sr.ReadToEnd()
                sr.Close()
            Catch ex As Exception
                Try
                    ' if file is missing, then delete the file. Otherwise you always get exception looping
                    If System.IO.File.Exists(tFile) Then
                        System.IO.File.Delete(tFile)
                    End If
                Catch ex3 As Exception
                    ' ignore, to avoid error looping
                End Try
                Return 0
            End Try


            Dim newTfile As System.IO.StreamReader
            newTfile = New System.IO.StreamReader(tFile)
            c = 0
            ' Counts lines up to the first empty line or the end of the file. In VB, the Nothing
            ' that ReadLine returns at the end compares equal to "", so both stop the loop.
            Do
                sField = newTfile.ReadLine()
                If sField <> "" Then
                    c += 1
                End If
            Loop Until sField = ""
            newTfile.Close()
            ' When there are more than 50 alarm lines, the first 20 are skipped and the rest are
            ' written back over the file. For example, 51 lines leave 31. Because SetNewFileAlarm
            ' appends, the lines removed are the earliest ones written.
            If c > 50 Then
                newTfile.Close()
                newTfile = New System.IO.StreamReader(tFile)
                For c = 0 To 19
                    newTfile.ReadLine()
                Next c
                Dim sAlms As String, sw As System.IO.StreamWriter
                sAlms = newTfile.ReadToEnd()
                newTfile.Close()
                sw = New System.IO.StreamWriter(tFile)
                sw.Write(sAlms)
                sw.Flush()
                sw.Close()
            End If
            Dim newalarm As AlarmStruct, MyRecord As String, firstChar As String
            newTfile = New System.IO.StreamReader(tFile)
            MyRecord = newTfile.ReadLine()
            ' Lines starting with "[" are treated as headers and skipped. Reading also stops at
            ' the first empty line, so records after a blank line are never returned.
            While MyRecord <> ""
                firstChar = Mid(MyRecord, 1, 1)
                If firstChar = "[" Then GoTo skipline
                newalarm = New AlarmStruct
                newalarm = AlarmStringToStruct(MyRecord)
                If iLoop = 200 Or iLoop = newalarm.Lpnum Then
                    ' Each match fills the last slot and then the array grows by one, so there is
                    ' always one empty slot at the end. For example, three matches fill sary(0) to
                    ' sary(2), leave sary(3) empty, and UBound returns 3.
                    sary(UBound(sary)) = newalarm
                    ReDim Preserve sary(UBound(sary) + 1)
                End If
skipline:
                MyRecord = newTfile.ReadLine()
            End While
            newTfile.Close()
            GetFileCurAlarms = UBound(sary)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetFileCurAlarms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Function

    ' the sFile is the path to current alarm or history alarm file
    Function GetNewCurAlarmIndex(ByVal sfile As String) As Integer
        Dim tFile As System.IO.StreamReader, sCurAlmIndex As Integer
        Dim MyRecord As String, firstChar As String
        Dim newAlarm As AlarmStruct

        GetNewCurAlarmIndex = 0
        sCurAlmIndex = 0
        Try

            tFile = New System.IO.StreamReader(sfile)
            MyRecord = tFile.ReadLine()
            While MyRecord <> ""
                firstChar = Mid(MyRecord, 1, 1)
                If firstChar = "[" Then GoTo skipline
                newAlarm = New AlarmStruct
                newAlarm = AlarmStringToStruct(MyRecord)
                ' idx is compared as a number, so "10" ranks above "9". The line order does not
                ' matter.
                If newAlarm.idx > sCurAlmIndex Then
                    sCurAlmIndex = newAlarm.idx
                End If
skipline:
                MyRecord = tFile.ReadLine()
            End While
            tFile.Close()
            GetNewCurAlarmIndex = sCurAlmIndex + 1
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetNewCurAlarmIndex")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Function

    ' Feature 5733
    Sub PurgeExpiredAlarms()
        ' For each unit 0 to 3, loads up to 50 history alarms across all loops. It removes each
        ' one whose time is more than 30 days old, or whose time cannot be read as a date.
        Dim sNow As Date, c As Integer, c1 As Integer, numrecs As Integer
        Dim ActiveAlarms() As AlarmStruct

        Try

            ReDim ActiveAlarms(0)

            For c1 = 0 To 3
                ' GetFileHisAlarms does not reset sary and counts from its current upper bound, so
                ' the array must start at UBound 0 for every unit.
                ReDim ActiveAlarms(0)
                numrecs = GetFileHisAlarms(c1, 200, ActiveAlarms)
                If numrecs > 0 Then
                    For c = 0 To numrecs - 1
                        ' The alarm times are written in the invariant culture (SetNewFileAlarm).
                        If Date.TryParse(ActiveAlarms(c).TimeOfAlarm, System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None, sNow) OrElse Date.TryParse(ActiveAlarms(c).TimeOfAlarm, sNow) Then
                            ' DateDiff counts whole day boundaries crossed. An alarm 31 days old
                            ' is removed, and one exactly 30 days old is kept.
                            If DateDiff(DateInterval.Day, sNow, VB.Now) > 30 Then
                                ' Each removal rewrites the history file. The loop keeps using the
                                ' list loaded before any removal, and records are matched by idx,
                                ' not by position.
                                RemoveHisRecord(c1, ActiveAlarms(c).idx)
                            End If
                        Else
                            RemoveHisRecord(c1, ActiveAlarms(c).idx)
                        End If
                    Next c
                End If
            Next c1
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-PurgeExpiredAlarms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try


    End Sub

    ' The unit number 0 -3 loop number 0 - 7; 200 is used for all loops for a unit.
    Function GetFileHisAlarms(ByVal iUnit As Integer, ByVal iLoop As Integer, ByRef sary() As AlarmStruct) As Integer

        Dim numrecs As Integer
        ' Feature 10312
        Try
            Const MaxNumberOfHistoryAlrms As Integer = 50
            numrecs = 0
            Dim c As Integer, tFile As String
            Dim MyRecord As String, firstChar As String, sAlm As String

            Select Case iUnit
                Case 0
                    tFile = gsAlmHisFile00
                Case 1
                    tFile = gsAlmHisFile01
                Case 2
                    tFile = gsAlmHisFile02
                Case 3
                    tFile = gsAlmHisFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & ControlChars.CrLf & ControlChars.CrLf, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
                    Return 0
            End Select

            'Feature 7493 - Okay to use Try block as we are opening Alarm files in read only mode - should be fine rather than failing with error message.
            Try
                Dim sr As New System.IO.StreamReader(tFile)
                Dim sReadAll As String = sr.ReadToEnd()
                sr.Close()
            Catch ex As Exception
                Try
                    ' if file is missing, then delete the file. Otherwise you always get exception looping
                    If System.IO.File.Exists(tFile) Then
                        System.IO.File.Delete(tFile)
                    End If
                Catch ex3 As Exception
                    ' ignore, to avoid error looping
                End Try
                Return 0
            End Try
            Dim newTfile As System.IO.StreamReader

            newTfile = New System.IO.StreamReader(tFile)
            c = 0
            Do
                sAlm = newTfile.ReadLine()
                If sAlm <> "" Then
                    c += 1
                End If
            Loop Until sAlm = ""
            newTfile.Close()
            ' For example, 101 lines lose their first 40 and 61 remain. The trimmed text is
            ' written back before any records are parsed.
            If c > 100 Then
                newTfile.Close()
                newTfile = New System.IO.StreamReader(tFile)
                For c = 0 To 39
                    newTfile.ReadLine()
                Next c
                Dim sAlms As String, sw As System.IO.StreamWriter
                sAlms = newTfile.ReadToEnd()
                newTfile.Close()
                sw = New System.IO.StreamWriter(tFile)
                sw.Write(sAlms)
                sw.Flush()
                sw.Close()
            End If
            Dim newalarm As AlarmStruct

            newTfile = New System.IO.StreamReader(tFile)
            ' Populate at most MaxNumberOfHistoryAlrms records of the history alarm file

            MyRecord = newTfile.ReadLine()

            ' The loop stops once 50 matching records are stored, because UBound reaches 50 and
            ' then stays one past the last filled slot. That gives 50 as the returned count even
            ' when the file has more matching lines.
            While MyRecord <> "" And UBound(sary) < MaxNumberOfHistoryAlrms

                firstChar = Mid(MyRecord, 1, 1)
                If firstChar = "[" Then GoTo skipline
                newalarm = New AlarmStruct
                newalarm = AlarmStringToStruct(MyRecord)
                If iLoop = 200 Or iLoop = newalarm.Lpnum Then
                    sary(UBound(sary)) = newalarm
                    ReDim Preserve sary(UBound(sary) + 1)
                End If
skipline:
                MyRecord = newTfile.ReadLine()
            End While
            newTfile.Close()
            GetFileHisAlarms = UBound(sary)
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetFileHisAlarms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Function
    ' Feature 10312
    Function GetNewHisAlarmIndex(ByVal sfile As String) As Integer
        Try
            GetNewHisAlarmIndex = 0
            Dim tFile As System.IO.StreamReader, sHisAlmIndex As Integer = 0, tALmIndex As Integer = 0
            Dim MyRecord As String, firstChar As String
            Dim newAlarm As AlarmStruct
            tFile = New System.IO.StreamReader(sfile)
            MyRecord = tFile.ReadLine()
            While MyRecord <> ""
                firstChar = Mid(MyRecord, 1, 1)
                If firstChar = "[" Then GoTo skipline
                newAlarm = New AlarmStruct
                newAlarm = AlarmStringToStruct(MyRecord)
                If newAlarm.idx > tALmIndex Then 'Changed to idx for 7674
                    tALmIndex = newAlarm.idx 'Changed to idx for 7674
                End If

skipline:
                MyRecord = tFile.ReadLine()
            End While
            tFile.Close()
            sHisAlmIndex = tALmIndex + 1
            GetNewHisAlarmIndex = sHisAlmIndex
        Catch ex As Exception

            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetNewHisAlarmIndex")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the unit's history file from every record whose idx differs from the one given.
    ''' Every record carrying that idx is dropped, so duplicates all go, and records that do not
    ''' match are kept in their order.
    ''' </summary>
    Sub RemoveHisRecord(ByVal iUnit As Integer, ByVal idx As Integer)
        Dim sTiSt As String
        Dim tFile As System.IO.StreamReader, sLines As String, RecArray() As AlarmStruct
        Dim MyRecord As String, firstChar As String, NumRecords As Integer = 0
        Dim sFilePath As String, tmpp As String, tmpstr As String, cnt As Integer
        Dim sFilepath2 As String
        Dim newAlarm As AlarmStruct, sTextFile As String
        Try

            Select Case iUnit
                Case 0
                    sFilePath = gsAlmHisFile00
                Case 1
                    sFilePath = gsAlmHisFile01
                Case 2
                    sFilePath = gsAlmHisFile02
                Case 3
                    sFilePath = gsAlmHisFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & ControlChars.CrLf & ControlChars.CrLf, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
            End Select

            ' The last three characters, "txt", are replaced to name the copy. For example,
            ' NBSHIS01.txt becomes NBSHIS01.tmp beside the original.
            tmpp = Mid(sFilePath, 1, Len(sFilePath) - 3)
            tmpp = tmpp & "tmp"
            ' This is a copy that will be shortened.
            FileCopy(sFilePath, tmpp)

            tFile = New System.IO.StreamReader(sFilePath)
            ' Starting at ReDim(1) leaves slot 0 unused, and records are stored from index 1
            ' upward. The array always ends with one empty slot.
            ReDim RecArray(1)
            MyRecord = tFile.ReadLine()
            While MyRecord <> ""
                firstChar = Mid(MyRecord, 1, 1)
                If firstChar = "[" Then GoTo skipline
                newAlarm = New AlarmStruct
                newAlarm = AlarmStringToStruct(MyRecord)
                If idx <> newAlarm.idx Then
                    RecArray(UBound(RecArray)) = newAlarm
                    ReDim Preserve RecArray(UBound(RecArray) + 1)
                Else ' this record skipped
                End If

skipline:
                MyRecord = tFile.ReadLine()
            End While
            tFile.Close()
            ' The unused slot 0 and the trailing empty slot are both left out of the count. For
            ' example, three kept records sit in slots 1 to 3, UBound is 4, and NumRecords is 3.
            NumRecords = UBound(RecArray) - 1
            cnt = 0
            For x As Integer = 1 To NumRecords
                sTiSt = ""
                sTiSt = AlarmStructToString(RecArray(x))
                ' add to string "per SDD"
                tmpstr = tmpstr & sTiSt & ControlChars.CrLf
            Next x

            ' The file is rewritten through WriteTextFile using only the kept records. Lines
            ' starting with "[" and anything after the first empty line are not carried over.
            WriteTextFile(sFilePath, tmpstr, True)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-RemoveHisRecord")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Builds the same seven-field line that SetNewFileAlarm writes, but includes TimeOfAck. Its
    ''' output can therefore be read back by AlarmStringToStruct with the fields unchanged. If an
    ''' error is caught, the function returns Nothing.
    ''' </summary>
    Function AlarmStructToString(ByVal oStruct As AlarmStruct) As String
        Dim sTiSt As String, sSep As String, sTextFile As String
        Try
            sTiSt = ""
            sSep = "|"
            sTextFile = ""
            sTextFile = CStr(oStruct.idx) & sSep ' Index for 7674
            sTextFile &= CStr(oStruct.Lpnum) & sSep    'Loop number
            sTextFile &= oStruct.LpName & sSep 'Loop name
            sTextFile &= oStruct.TimeOfAlarm & sSep 'Date and time of Alarm
            sTextFile &= CStr(oStruct.Status) & sSep   'ALM Status
            sTextFile &= oStruct.Description & sSep 'Description of Alarm
            sTextFile &= oStruct.TimeOfAck & sSep 'Time and date of the acknowledge
            sTiSt = sTextFile
            AlarmStructToString = sTiSt
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-AlarmStructToString")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Function

End Module
