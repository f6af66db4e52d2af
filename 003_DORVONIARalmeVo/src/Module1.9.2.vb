' Reads per-loop settings from the active unit configuration files or from locked default files,
' and keeps per-unit alarm and alarm-history text files on D:\Active. CreateAlarmFile and
' CreateHistoryAlarmFile must run first for a unit: they copy a template when the active file is
' missing and store its path in the gsAlmFile/gsAlmHisFile globals that the alarm readers and
' writers select by unit number 0 to 3. Each alarm is one line of seven '|'-terminated fields that
' SetNewFileAlarm and AlarmStructToString build and AlarmStringToStruct parses. Readers skip lines
' starting with '[' and stop at the first empty line or at end of file. New indices are one above
' the highest stored index, and PurgeExpiredAlarms rewrites history files through RemoveHisRecord.
' Every routine catches its own exceptions, shows them in a message box and logs them when
' EvLogger exists.
Imports B310CTRL.clsQUAVOVEX310Data
Imports B310CTRL.clsQUAVOVEXIniItems
Imports B310CTRL.clsQUAVOVEXEventLogger

Partial Module Module1

#Region "INI OPERATIONS"

    ''' <summary>
    ''' Returns the value of key sSection inside loop iLoop's section of the unit's active
    ''' configuration file; for example, unit 1 reads D:\Active\CONTROL1.CFG. Returns "" for units
    ''' above 2 or when any step throws.
    ''' </summary>
    Public Function GetDBValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String) As String

        Dim sIniFile As String
        Dim sIni As String
        Dim sLoopSection As String
        Dim sValue As String

        GetDBValue = ""
        sValue = ""
        sIni = ""

        Try
            ' Units above 2 return "" without touching disk; negative numbers are not rejected
            ' here.
            If iUnit > 2 Then
                Exit Function
            End If

            sIniFile = "D:\Active\CONTROL" & iUnit & ".CFG"

            sIni = ReadTextFile(sIniFile)

            ' GetLoopSection receives the whole file text, and GetString then searches only the
            ' text of that loop's section.
            sLoopSection = GetLoopSection(sIni, iLoop)

            sValue = GetString(sLoopSection, sSection)

            GetDBValue = sValue

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetDBValue")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Returns a factory default for one loop setting. PGain and IGain for the gain-driven loop
    ''' types come from GetDefGain, keyed by unit type, fermentation mode, loop type and vessel
    ''' size. Everything else is looked up as in GetDBValue, but in the locked .DEF file for the
    ''' unit type. Returns "" when a step throws.
    ''' </summary>
    Public Function GetFSValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String) As String

        Dim bFerm As Boolean
        Dim iLoopType As Integer
        Dim sFSFile As String
        Dim sFS As String
        Dim sLoopSection As String
        Dim sValue As String

        GetFSValue = ""
        sValue = ""
        sFS = ""
        sFSFile = ""

        Try

            ' Fermentation mode is an exact, case-sensitive match on the ControlMode text; any
            ' other mode, including an empty one, passes False to GetDefGain.
            If UnitIni(iUnit).ControlMode = "Fermentation" Then
                bFerm = True
            Else
                bFerm = False
            End If

            If sSection = "PGain" Or sSection = "IGain" Then
                iLoopType = goLoops(iUnit, iLoop).LoopType
                ' TEMP borrows the NET_BALANCE gain table and DO_FLOW borrows the DUAL_DEAD_BAND
                ' one; other loop types fall through to the .DEF file even for gain keys.
                Select Case iLoopType
                    Case eLOOPTYPES.PH, eLOOPTYPES.NET_BALANCE, eLOOPTYPES.DUAL_DEAD_BAND, eLOOPTYPES.DO_CASCADE
                        GetFSValue = GetDefGain(UnitIni(iUnit).UnitType, bFerm, iLoopType, UnitIni(iUnit).VesselSize, sSection)
                        Exit Function
                    Case eLOOPTYPES.TEMP
                        GetFSValue = GetDefGain(UnitIni(iUnit).UnitType, bFerm, eLOOPTYPES.NET_BALANCE, UnitIni(iUnit).VesselSize, sSection)
                        Exit Function
                    Case eLOOPTYPES.DO_FLOW
                        GetFSValue = GetDefGain(UnitIni(iUnit).UnitType, bFerm, eLOOPTYPES.DUAL_DEAD_BAND, UnitIni(iUnit).VesselSize, sSection)
                        Exit Function
                End Select
            End If

            ' Only BF115, BF415 and BF510 select a file; other unit types leave sFSFile as "" and
            ' pass that to ReadTextFile.
            Select Case UnitIni(iUnit).UnitType
                Case eLF_TYPE.BF115
                    sFSFile = "C:\DORVONIA\Locked\BF115CONTROL.DEF"
                Case eLF_TYPE.BF415
                    sFSFile = "C:\DORVONIA\Locked\BF415CONTROL.DEF"
                Case eLF_TYPE.BF510
                    sFSFile = "C:\DORVONIA\Locked\BF510CONTROL.DEF"
            End Select

            sFS = ReadTextFile(sFSFile)

            sLoopSection = GetLoopSection(sFS, iLoop)

            sValue = GetString(sLoopSection, sSection)

            GetFSValue = sValue

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetDBValue")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Function

#End Region

#Region "ALARM FILE OPERATIONS"

    ''' <summary>
    ''' Makes sure unit iUnit has an active alarm file; for example, unit 2 uses
    ''' D:\Active\NBSALM02.txt, seeded from the same-named template in C:\DORVONIA\Locked if absent.
    ''' It then records the path for SetNewFileAlarm and GetFileCurAlarms.
    ''' </summary>
    Public Sub CreateAlarmFile(ByVal iUnit As Integer)

        Dim sExt As String = ".txt"
        Dim sTmpExt As String = ".tmp"
        Dim sFile As String
        Dim sFileOrig As String
        Dim sFileTmp As String
        Dim sFileTmpOrig As String

        Try

            ' The unit number follows a literal 0, so only single-digit units give two-digit
            ' names; unit 10 would give NBSALM010.txt.
            sFile = "D:\Active\NBSALM0" & iUnit & sExt

            sFileOrig = "C:\DORVONIA\Locked\NBSALM0" & iUnit & sExt

            If DoesFileExist(sFile) = True Then
                'checks if file exists 
            Else
                ' Copying happens only when the active file is missing, so existing alarm lines
                ' are never replaced by the template.
                myFileCopy(sFileOrig, sFile)
            End If

            ' Only units 0 to 3 get a stored path; for other units the file may still be created,
            ' but the routines reading these globals reject the unit.
            Select Case iUnit
                Case 0
                    gsAlmFile00 = sFile
                Case 1
                    gsAlmFile01 = sFile
                Case 2
                    gsAlmFile02 = sFile
                Case 3
                    gsAlmFile03 = sFile
            End Select
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetUnitData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Works like CreateAlarmFile for the history file NBSHIS0&lt;unit&gt;.txt. The history
    ''' readers, RemoveHisRecord and AddHISData pick its path up from gsAlmHisFile00 to
    ''' gsAlmHisFile03.
    ''' </summary>
    Public Sub CreateHistoryAlarmFile(ByVal iUnit As Integer)

        Dim sExt As String = ".txt"
        Dim sTmpExt As String = ".tmp"
        Dim sFile As String
        Dim sFileOrig As String
        Dim sFileTmp As String
        Dim sFileTmpOrig As String

        Try

            sFile = "D:\Active\NBSHIS0" & iUnit & sExt

            sFileOrig = "C:\DORVONIA\Locked\NBSHIS0" & iUnit & sExt


            If DoesFileExist(sFile) = True Then
                'checks if file exists 
            Else
                myFileCopy(sFileOrig, sFile)
            End If

            Select Case iUnit
                Case 0
                    gsAlmHisFile00 = sFile
                Case 1
                    gsAlmHisFile01 = sFile
                Case 2
                    gsAlmHisFile02 = sFile
                Case 3
                    gsAlmHisFile03 = sFile
            End Select
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetUnitData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Appends one RAISED alarm for loop iLoop to the unit's current alarm file, numbered one above
    ''' the highest index already there.
    ''' </summary>
    Public Sub SetNewFileAlarm(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sDesc As String)

        Dim sFile As String
        Dim sDel As String = "|"
        Dim sTemp As String
        Dim dTime As Date
        Dim iAlamIndx As Integer
        Dim oStruct As AlarmStruct

        Try

            ' Relies on CreateAlarmFile having stored the path for this unit.
            Select Case iUnit
                Case 0
                    sFile = gsAlmFile00
                Case 1
                    sFile = gsAlmFile01
                Case 2
                    sFile = gsAlmFile02
                Case 3
                    sFile = gsAlmFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbNewLine & vbNewLine, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
            End Select

            iAlamIndx = 0

            iAlamIndx = GetNewCurAlarmIndex(sFile)


            oStruct = New AlarmStruct
            With oStruct
                .idx = iAlamIndx
                .Lpnum = iLoop
                .LpName = goLoops(iUnit, iLoop).LpName
                dTime = Now
                ' The invariant culture keeps month abbreviations in English in the "dd MMM yyyy
                ' HH:mm:ss" layout (three spaces before the time), which PurgeExpiredAlarms parses
                ' back with the same culture.
                .TimeOfAlarm = dTime.ToString("dd MMM yyyy   HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                .Status = eALMSTATUS.RAISED
                .Description = sDesc
            End With

            ' Fields go in the order AlarmStringToStruct reads them, each followed by '|'.
            sTemp = oStruct.idx & sDel
            sTemp = sTemp & oStruct.Lpnum & sDel
            sTemp = sTemp & oStruct.LpName & sDel
            sTemp = sTemp & oStruct.TimeOfAlarm & sDel
            sTemp = sTemp & oStruct.Status & sDel
            sTemp = sTemp & oStruct.Description & sDel
            ' The extra '|' closes an empty seventh field, the acknowledge time, so a new line
            ' ends in "||" just as AlarmStructToString writes it for an unacknowledged alarm.
            sTemp = sTemp + sDel

            Dim file As System.IO.StreamWriter
            ' The second argument opens the file for appending; Close flushes the written line to
            ' disk.
            file = New System.IO.StreamWriter(sFile, True)
            'with true for appending

            file.WriteLine(sTemp)
            file.Close()

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetUnitData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Splits one alarm line into an AlarmStruct: each '|' ends one field, and the field's position
    ''' selects the member through the eALM values. For "7|2|pH|t|1|Low||" it sets idx 7, Lpnum 2,
    ''' LpName "pH", TimeOfAlarm "t", Status 1, Description "Low" and TimeOfAck "".
    ''' </summary>
    Public Function AlarmStringToStruct(ByVal sAlm As String) As AlarmStruct

        Dim iCntr1 As Integer
        Dim iCntr2 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim sTmp1 As String = ""
        Dim Del As String = "|"
        Dim Del2 As String = "||"
        Dim sTmp2 As String
        Dim oStatus As eALMSTATUS
        Dim oAlarm As AlarmStruct
        Dim iSLen As Integer

        ' j is the 1-based character position and is not reset between fields, so each field's
        ' scan resumes right after the previous '|'.
        j = 0
        oAlarm = New AlarmStruct

        Try
            iSLen = Len(sAlm)
            ' An empty line returns without setting the result, so the caller receives the default
            ' AlarmStruct value.
            If Len(sAlm) <= 0 Then
                Exit Function
            End If

            For iCntr1 = 0 To 6
                ' The inner loop stops at the next '|'. Once j passes the end of the string, Mid
                ' returns "", so members after the last '|' keep their default values.
                For iCntr2 = 0 To iSLen - 1
                    j = j + 1
                    sTmp2 = Mid(sAlm, j, 1)
                    If sTmp2 = Del Then
                        Select Case iCntr1
                            ' Each field's text is assigned through VB's implicit conversion to
                            ' the member's type; a text that cannot convert throws and is handled
                            ' by the Catch.
                            Case eALM.eNDX
                                'Alarm index
                                oAlarm.idx = sTmp1
                            Case eALM.eLOOP
                                'Loop number where the alarm is raised
                                oAlarm.Lpnum = sTmp1
                            Case eALM.eLOOPNAME
                                'Loop name
                                oAlarm.LpName = sTmp1
                            Case eALM.eALARMTIME
                                'Time the alarm was raised
                                oAlarm.TimeOfAlarm = sTmp1
                            Case eALM.eSTATUS
                                'Alarm status
                                oAlarm.Status = sTmp1
                            Case eALM.eDESCRIPTION
                                'Alarm description
                                oAlarm.Description = sTmp1
                            Case eALM.eACKEDTIME
                                'time when the alarm was acknowledged
                                oAlarm.TimeOfAck = sTmp1

                        End Select
                        ' Clearing the buffer keeps one field's characters out of the next.
                        sTmp1 = ""
                        Exit For
                    Else
                        sTmp1 = sTmp1 & sTmp2
                    End If

                Next

            Next iCntr1

            ' Reached only after all seven fields are scanned; an exception leaves the result at
            ' its default value.
            AlarmStringToStruct = oAlarm

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-AlarmStringToStruct")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Collects alarms from the unit's current alarm file into sary, either all of them (iLoop =
    ''' 200) or only those of loop iLoop, and returns how many were collected.
    ''' </summary>
    Public Function GetFileCurAlarms(ByVal iUnit As Integer, ByVal iLoop As Integer, ByRef sary() As AlarmStruct) As Integer

        Dim iAlarmCntr As Integer = 0
        Dim bFound As Boolean
        Dim sline As String
        Dim sTemp As String
        Dim sFile As String
        Dim oStruct As AlarmStruct

        ' The array always keeps one empty slot at the end: each match fills the last slot and
        ' then grows the array, so UBound equals the match count. For example, three matches fill
        ' slots 0 to 2, UBound is 3, and the function returns 3.
        ReDim sary(0)

        Try

            Select Case iUnit
                Case 0
                    sFile = gsAlmFile00
                Case 1
                    sFile = gsAlmFile01
                Case 2
                    sFile = gsAlmFile02
                Case 3
                    sFile = gsAlmFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbNewLine & vbNewLine, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
                    GetFileCurAlarms = 0
                    Return GetFileCurAlarms
            End Select

            Dim file As System.IO.StreamReader
            file = New System.IO.StreamReader(sFile)

            sline = file.ReadLine()

            ' ReadLine returns Nothing at end of file, which VB treats as equal to "", so reading
            ' stops at end of file or at the first blank line, whichever comes first.
            Do Until sline = ""

                sTemp = Mid(sline, 1, 1)

                ' Lines starting with '[' are not parsed as alarm records and are skipped.
                If sTemp = "[" Then
                    sline = file.ReadLine()
                    Continue Do
                End If

                oStruct = New AlarmStruct
                oStruct = AlarmStringToStruct(sline)

                ' 200 acts as the all-loops marker; any other value keeps only records whose Lpnum
                ' matches.
                If iLoop = 200 Or iLoop = oStruct.Lpnum Then
                    sary(UBound(sary)) = oStruct
                    ReDim Preserve sary(UBound(sary) + 1)
                End If

                sline = file.ReadLine()

            Loop

            file.Close()
            ' After a read error the Catch runs and the function returns 0, with sary holding
            ' whatever was collected before the error.
            GetFileCurAlarms = UBound(sary)

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetFileCurAlarms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Returns one above the highest idx in the given alarm file, starting from 0, so a file with
    ''' no records gives 1; for example, indices 3, 7 and 5 give 8. Any exception returns 0.
    ''' </summary>
    Public Function GetNewCurAlarmIndex(ByVal sfile As String) As Integer

        Dim file As System.IO.StreamReader
        Dim sTemp As String
        Dim iOutIndx As Integer
        Dim iIndex As Integer
        Dim sline As String

        iOutIndx = 0
        iIndex = 0

        Try

            file = New System.IO.StreamReader(sfile)


            sline = file.ReadLine()

            Do Until sline = ""

                ' Header lines and the blank-line stop work the same way as in GetFileCurAlarms.
                sTemp = Mid(sline, 1, 1)

                If sTemp = "[" Then
                    sline = file.ReadLine()
                    Continue Do
                End If

                Dim oAlarm As AlarmStruct
                oAlarm = New AlarmStruct

                oAlarm = AlarmStringToStruct(sline)

                If oAlarm.idx > iIndex Then
                    iIndex = oAlarm.idx
                End If

                sline = file.ReadLine()

            Loop

            file.Close()
            iOutIndx = iIndex + 1
            GetNewCurAlarmIndex = iOutIndx

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetNewCurAlarmIndex")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Deletes history alarms raised more than 30 days ago from units 0, 1 and 2; unit 3's history
    ''' file is not checked here.
    ''' </summary>
    Public Sub PurgeExpiredAlarms()

        Try

            Dim sAry() As AlarmStruct
            Dim iAlmSize As Integer
            Dim iCntr1 As Integer
            Dim iCntr2 As Integer
            Dim dTemp1 As Date

            ReDim sAry(0)

            For iCntr2 = 0 To 2
                ' GetFileHisAlarms appends into the array it is given, so the array is reset to a
                ' single empty slot before each unit.
                ReDim sAry(0)
                iAlmSize = GetFileHisAlarms(iCntr2, 200, sAry)
                If iAlmSize > 0 Then
                    For iCntr1 = 0 To iAlmSize - 1
                        ' A time that cannot be parsed ends the purge for all remaining units.
                        dTemp1 = Date.Parse(sAry(iCntr1).TimeOfAlarm, System.Globalization.DateTimeFormatInfo.InvariantInfo)
                        ' Only a day difference above 30 removes a record: a difference of 31 is
                        ' removed, while one of exactly 30 is kept.
                        If (DateDiff(DateInterval.Day, dTemp1, Now) > 30) Then
                            ' Removal is by idx rather than by position, so the array read before
                            ' the loop stays valid while RemoveHisRecord rewrites the file for
                            ' each expired record.
                            RemoveHisRecord(iCntr2, sAry(iCntr1).idx)
                        End If
                    Next
                End If
            Next

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-PurgeExpiredAlarms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' History counterpart of GetFileCurAlarms, with the same 200 marker and the same returned
    ''' count. It does not reset sary, so the caller must pass an allocated array, and the first
    ''' match goes into its last slot; PurgeExpiredAlarms passes a one-slot array.
    ''' </summary>
    Public Function GetFileHisAlarms(ByVal iUnit As Integer, ByVal iLoop As Integer, ByRef sary() As AlarmStruct) As Integer

        Dim iAlarmCntr As Integer
        Dim bFound As Boolean
        Dim sline As String
        Dim sTemp As String
        Dim sFile As String
        Dim oStruct As AlarmStruct

        Try

            iAlarmCntr = 0
            Select Case iUnit
                Case 0
                    sFile = gsAlmHisFile00
                Case 1
                    sFile = gsAlmHisFile01
                Case 2
                    sFile = gsAlmHisFile02
                Case 3
                    sFile = gsAlmHisFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbNewLine & vbNewLine, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
                    GetFileHisAlarms = 0
                    Return GetFileHisAlarms
            End Select

            Dim file As System.IO.StreamReader

            file = New System.IO.StreamReader(sFile)


            sline = file.ReadLine()

            Do Until sline = ""

                sTemp = Mid(sline, 1, 1)

                If sTemp = "[" Then
                    sline = file.ReadLine()
                    Continue Do
                End If

                oStruct = New AlarmStruct
                oStruct = AlarmStringToStruct(sline)

                If iLoop = 200 Or iLoop = oStruct.Lpnum Then
                    sary(UBound(sary)) = oStruct
                    ReDim Preserve sary(UBound(sary) + 1)
                End If

                sline = file.ReadLine()

            Loop

            file.Close()
            GetFileHisAlarms = UBound(sary)
        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetFileHisAlarms")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Works like GetNewCurAlarmIndex for a history file path: one above the highest idx, 1 for a
    ''' file without records, and 0 after an exception.
    ''' </summary>
    Public Function GetNewHisAlarmIndex(ByVal sfile As String) As Integer

        Dim file As System.IO.StreamReader
        Dim sTemp As String
        Dim iOutIndx As Integer
        Dim iIndex As Integer
        Dim sline As String

        Try


            iIndex = 0
            iOutIndx = 0
            file = New System.IO.StreamReader(sfile)
            sline = file.ReadLine()
            Do Until sline = ""

                sTemp = Mid(sline, 1, 1)

                If sTemp = "[" Then
                    sline = file.ReadLine()
                    Continue Do
                End If


                Dim oAlarm As AlarmStruct
                oAlarm = New AlarmStruct

                oAlarm = AlarmStringToStruct(sline)

                If oAlarm.idx > iIndex Then
                    iIndex = oAlarm.idx
                End If

                sline = file.ReadLine()

            Loop

            file.Close()

            iOutIndx = iIndex + 1
            GetNewHisAlarmIndex = iOutIndx

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetNewHisAlarmIndex")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Drops every history record whose idx equals idx from the unit's history file and hands the
    ''' remaining records to WriteTextFile for that same file.
    ''' </summary>
    Public Sub RemoveHisRecord(ByVal iUnit As Integer, ByVal idx As Integer)

        Dim file As System.IO.StreamReader
        Dim iMax As Integer = 0
        Dim sTemp As String
        Dim sTemp2 As String
        Dim sFile As String
        Dim sTmpFile As String
        Dim sTmpStr As String
        Dim sTmpOut As String
        Dim iCntr As Integer
        Dim oAlmAry() As AlarmStruct
        Dim sline As String
        Dim oAlarm As AlarmStruct

        Try

            Select Case iUnit
                Case 0
                    sFile = gsAlmHisFile00
                Case 1
                    sFile = gsAlmHisFile01
                Case 2
                    sFile = gsAlmHisFile02
                Case 3
                    sFile = gsAlmHisFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbNewLine & vbNewLine, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
            End Select

            ' The copy's name swaps the last three characters for "tmp", so NBSHIS01.txt becomes
            ' NBSHIS01.tmp, leaving a copy of the file as it was before the rewrite.
            sTmpFile = Mid(sFile, 1, Len(sFile) - 3)
            sTmpFile = sTmpFile & "tmp"

            FileCopy(sFile, sTmpFile)

            file = New System.IO.StreamReader(sFile)

            ' Kept records start at slot 1 while slot 0 stays empty, and the last slot is always
            ' the empty one waiting for the next record.
            ReDim oAlmAry(1)

            sline = file.ReadLine()

            Do Until sline = ""

                sTemp = Mid(sline, 1, 1)

                If sTemp = "[" Then
                    sline = file.ReadLine()
                    Continue Do
                End If

                oAlarm = New AlarmStruct
                oAlarm = AlarmStringToStruct(sline)

                ' Every record with this idx is dropped, not just the first one.
                If idx = oAlarm.idx Then
                    'Remove Row
                Else
                    oAlmAry(UBound(oAlmAry)) = oAlarm
                    ReDim Preserve oAlmAry(UBound(oAlmAry) + 1)
                End If

                sline = file.ReadLine()

            Loop

            file.Close()
            '***** REMOVE LAST ROW FROM THE ARRAY AS UBOUND IS (index + 1)
            iMax = UBound(oAlmAry) - 1
            ' BELOW LOOP STARTS FROM 1, TO SKIP HEADER (1 ZERO)
            For iCntr = 1 To iMax
                ' With two kept records in slots 1 and 2, UBound is 3 and iMax is 2, so exactly
                ' those two records are written.
                sTemp2 = ""
                sTemp2 = AlarmStructToString(oAlmAry(iCntr))
                sTmpOut = sTmpOut & sTemp2 & vbNewLine
            Next
            ' The output holds only records, one per line, each rebuilt by AlarmStructToString;
            ' lines starting with '[' that were read earlier are not part of it.
            WriteTextFile(sFile, sTmpOut, True)

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-RemoveHisRecord")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Reverses AlarmStringToStruct by writing the seven members in field order, each followed by
    ''' '|', so an unacknowledged alarm ends in "||". A record that is parsed and written again
    ''' keeps the same layout.
    ''' </summary>
    Public Function AlarmStructToString(ByVal oStruct As AlarmStruct) As String

        Dim sTemp As String = ""
        Dim Del As String = "|"
        Dim sAlm As String = ""

        Try

            sAlm = oStruct.idx & Del
            sAlm = sAlm & oStruct.Lpnum & Del
            sAlm = sAlm & oStruct.LpName & Del
            sAlm = sAlm & oStruct.TimeOfAlarm & Del
            sAlm = sAlm & oStruct.Status & Del
            sAlm = sAlm & oStruct.Description & Del
            sAlm = sAlm & oStruct.TimeOfAck & Del

            sTemp = sAlm
            AlarmStructToString = sTemp

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-AlarmStructToString")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Appends sTemp unchanged as one line of the unit's history file, using the path stored by
    ''' CreateHistoryAlarmFile.
    ''' </summary>
    Public Sub AddHISData(ByVal iunit As Integer, ByVal sTemp As String)

        Dim sFile As String

        Try

            Select Case iunit
                Case 0
                    sFile = gsAlmHisFile00
                Case 1
                    sFile = gsAlmHisFile01
                Case 2
                    sFile = gsAlmHisFile02
                Case 3
                    sFile = gsAlmHisFile03
                Case Else
                    MsgBox("Invalid Unit Number !!!" & vbNewLine & vbNewLine, MsgBoxStyle.Critical, "ERROR:Module1-SaveDBValue")
            End Select

            Dim file As System.IO.StreamWriter
            ' Readers here parse lines in the '|' field layout and stop at the first blank line,
            ' so an empty sTemp would hide every later record from them.
            file = New System.IO.StreamWriter(sFile, True)
            'with true for appending
            file.WriteLine(sTemp)
            file.Close()

        Catch ex As Exception

            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-AddHISData")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEB_ERROR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If

        End Try

    End Sub

#End Region


End Module
