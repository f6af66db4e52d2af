' These helpers read and write per-loop settings for a controller. The shared state is the goLoops
' array of loop objects, indexed by unit and loop, plus the globals EvLogger, dLastTotalUpdate,
' MainIni, UnitIni, gLoopFormat and bHasHdw. Cascade setters update the live loop object only when
' bHasHdw is set, but always save the value through SaveDBValue. PumpCalcTotalFlowRate keeps a
' running total on each loop object and pushes every total to the DB at most about once an hour;
' GetPumpTotalFlowRate reads that in-memory total back. Every routine catches its own exceptions,
' shows a message box and logs to EvLogger when it exists, so a failing function returns its
' type's default value.
Option Strict Off
Option Explicit On 
Imports CrossThreadCalls
Imports System
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Ports
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsLoopRec
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports B310CTRL.clsB310Machine
Imports B310CTRL.clsFileDT

Partial Module Module1

    '
    'Purpose: Extracts the loop name from the DB file
    '
    Function GetLoopName(ByVal iUnit As Integer, ByVal iLoop As String) As String
        ' The DB key under which each loop's display name is stored.
        Const sKeyName As String = "Loopname"

        Try
            Dim sTemp As String = ""
            ' iLoop arrives as a String and is converted with CInt, so a non-numeric loop argument
            ' throws here and the function returns Nothing after the error box.
            sTemp = GetDBValue(iUnit, CInt(iLoop), sKeyName)
            GetLoopName = sTemp
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                    MsgBoxStyle.Critical, "ERROR:Module1-GetLoopName")
            ' EvLogger may not be created yet, so logging is skipped rather than raising a second
            ' exception inside the handler.
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If

        Finally

        End Try
    End Function
    '
    'Purpose:   Totalize the usage of Pumps and Heaters.
    '
    Sub PumpCalcTotalFlowRate(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Dim iindex As Integer
        Dim i As Integer
        ' Index 0 holds the calibration key and index 1 holds the total key, which is used both
        ' for the in-memory total and for the DB save further down.
        Dim sValue(3) As String
        Dim sTemp As String
        Dim fSlope, fTotal, fcurrent, fpercent As Double

        sValue(0) = "CalFlowRate"
        sValue(1) = "TotalFlowRate"

        Try
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.REPORT_ACTION, _
                    clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, "Do Pump Totalizers")
            End If

            sTemp = ""
            fcurrent = 0.0
            fTotal = 0.0
            fpercent = 0.0
            fSlope = 0.0

            'grab some figures
            fcurrent = goLoops(iUnit, iLoop).PumpTotalFlowRate

            ' Pump loops accumulate from output percent and a DB calibration slope; every other
            ' input type accumulates from its current measured value.
            If (goLoops(iUnit, iLoop).InputType = InType.Pump) Then
                'now get the amount it was on for
                fpercent = goLoops(iUnit, iLoop).OutPercent

                'get ml/min cal number
                fSlope = CDbl(GetDBValue(iUnit, iLoop, _
                    sValue(0)))

                If (fpercent > 0) Then
                    ' formula: ml/min * min *(percent/100)
                    fTotal = fcurrent + (fSlope * (fpercent / 100))
                Else
                    fTotal = fcurrent
                End If
            Else
                'first get current ma value
                fpercent = goLoops(iUnit, iLoop).CurrValue
                ' A zero or negative reading adds nothing. A reading of 30 adds 30/60 = 0.5 to the
                ' total.
                If (fpercent > 0) Then
                    fTotal = fcurrent + (fpercent / 60)
                Else
                    fTotal = fcurrent
                End If

            End If

            'now store this for that pump, for each loop (which is that valve).
            goLoops(iUnit, iLoop).PumpTotalFlowRate = fTotal

            'assign it within
            'Done.

            ' due to slow lan speed, only save the flowrate every hour
            If DateDiff(DateInterval.Minute, dLastTotalUpdate, Now) > 60 Then
                dLastTotalUpdate = Now
                ' Units 0 to 2 are walked, and loops 0 to SPI_SCREENSAVETIMEOUT - 1 within each;
                ' empty slots are skipped by the Nothing check.
                For iindex = 0 To 2
                    For i = 0 To SPI_SCREENSAVETIMEOUT - 1
                        If goLoops(iindex, i) Is Nothing = False Then _
                            SaveDBValue(iindex, i, sValue(1), CStr(goLoops(iindex, i).PumpTotalFlowRate), False)
                    Next i
                    ' The final save for each unit reads goLoops index 31 and is the only save
                    ' that passes True as the last SaveDBValue argument.
                    If goLoops(iindex, 31) Is Nothing = False Then _
                        SaveDBValue(iindex, SPI_SCREENSAVETIMEOUT, sValue(1), CStr(goLoops(iindex, 31).PumpTotalFlowRate), True)
                Next iindex
                If Not EvLogger Is Nothing Then
                    EvLogger.LogEvent(LogType.LOG_EVENT, _
                        clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, "Save Pump Totalizers")
                End If
            End If

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.REPORT_ACTION, _
                    clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, "End Pump Totalizers")
            End If

        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                   MsgBoxStyle.Critical, "ERROR:Module1-PumpCalcTotalFlowRate")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Returns the total usage of Pumps and Heaters.
    '
    Function GetPumpTotalFlowRate(ByVal iUnit As Integer, ByVal iLoop As Integer) As Double
        Dim sValue(20) As String

        Const sKeyName As String = "TotalFlowRate"

        Try
            Dim dTotal As Double = 0.0

            'assign it within
            dTotal = goLoops(iUnit, iLoop).PumpTotalFlowRate
            'Done.
            GetPumpTotalFlowRate = dTotal
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                   MsgBoxStyle.Critical, "ERROR:Module1-GetPumpTotalFlowRate")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Function
    '
    ' Autoformat strings for Display
    '
    Function AutoFormat(ByVal sTemp As String) As String
        Try
            Dim sValue As String = ""
            Dim bIsNeg As Boolean
            bIsNeg = False
            ' Val reads only the leading numeric part of the text, so non-numeric input is treated
            ' as 0. The sign is stripped here so the magnitude tiers below work on the absolute
            ' value, and it is re-attached afterwards.
            If Val(sTemp) < 0 Then
                bIsNeg = True
                sTemp = CStr(Math.Abs(Val(sTemp)))
            End If

            ' The number of decimals shrinks as the magnitude grows. For example, "-3.14159"
            ' becomes 3.14159, falls in the under-10 tier as "3.14", and is returned as "-3.14";
            ' "0.5" gives "0.5000".
            If Val(sTemp) < 1.0 Then
                sValue = Format$(Val(sTemp), "####0.0000")
            ElseIf Val(sTemp) < 10.0 Then
                sValue = Format$(Val(sTemp), "#####0.00")
            ElseIf Val(sTemp) < 100.0 Then
                sValue = Format$(Val(sTemp), "######0.0")
            Else
                sValue = Format$(Val(sTemp), "#######0")
            End If
            If bIsNeg Then
                sValue = "-" & sValue
            End If
            AutoFormat = sValue
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                   MsgBoxStyle.Critical, "ERROR:Module1-AutoFormat")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try

    End Function
    '
    'Purpose:   Formats decimals to view on screen.
    '
    Function FormatDecimal(ByVal iunt As Integer, ByVal ilp As Integer, ByVal sTemp As String) As String
        Dim bIsNeg As Boolean
        Dim sValue As String = ""

        bIsNeg = False

        Try

            ' The sign is removed before formatting and re-added afterwards, as in AutoFormat, so
            ' the format pattern only sees non-negative values.
            If Val(sTemp) < 0 Then
                bIsNeg = True
                sTemp = CStr(Math.Abs(Val(sTemp)))
            End If


            ' The per-loop format code selects 0 to 3 decimals. A code outside d0 to d3 matches no
            ' Case, and sValue stays empty. For example, d2 with "-7.456" gives "7.46", then
            ' "-7.46".
            Select Case (gLoopFormat(iunt, ilp))
                Case DType.d0
                    sValue = Format$(Val(sTemp), "####0")
                Case DType.d1
                    sValue = Format$(Val(sTemp), "####0.0")
                Case DType.d2
                    sValue = Format$(Val(sTemp), "####0.00")
                Case DType.d3
                    sValue = Format$(Val(sTemp), "####0.000")
            End Select


            If bIsNeg Then
                sValue = "-" & sValue
            End If
            FormatDecimal = sValue

        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-FromatDecimal")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Function
    '
    'Purpose:   Writes the new Config file to disk.
    '
    Function SaveIniFile(ByVal sFile As String, ByVal SValue As String) As String
        Dim sData As String = ""

        Try

            ' Dir$ returns an empty string when the file does not exist. The error box is only a
            ' warning, because execution continues into the write.
            If Dir$(sFile) = "" Then
                MsgBox("Invalid Filename!", 16, "ERROR - SaveConfigFile")
            End If
            sData = sFile
            WriteTextFile(sData, SValue, True)
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-SaveIniFile")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Function
    '
    'Purpose:   Updates the ini and db values along with the objects with new Casc Minimum Set value.
    '
    Sub ChangeCascMinSet(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDBParam As String

        Try

            sDBParam = "CascadeLowLimit"
            ' The live loop object is only touched when hardware is present, but the DB save below
            ' runs in both cases, so the setting persists either way.
            If bHasHdw Then
                ' CSng narrows the value to Single for the object, while the DB receives CStr of
                ' the full Double, so the stored text can carry more digits than the object holds.
                goLoops(iUnit, iLoop).CascadeLoLim = CSng(fValue)
            End If

            SaveDBValue(iUnit, iLoop, sDBParam, CStr(fValue), True)
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascMinSet")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Updates the ini and db values along with the objects with new Casc Maximum Set value.
    '
    Sub ChangeCascMaxSet(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDBParam As String

        Try

            sDBParam = "CascadeHighLimit"
            ' As in ChangeCascMinSet, the object is updated only with hardware present, and the DB
            ' always gets the Double text.
            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeHiLim = CSng(fValue)
            End If

            SaveDBValue(iUnit, iLoop, sDBParam, CStr(fValue), True)
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascMaxSet")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Updates the ini and db values along with the objects with new Casc Offset value.
    '
    Sub ChangeCascOffset(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDBParam As String

        Try

            sDBParam = "CascadeOffset"

            ' The same hardware gate applies; the offset is narrowed to Single for the object
            ' only.
            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeOffset = CSng(fValue)
            End If

            SaveDBValue(iUnit, iLoop, sDBParam, CStr(fValue), True)
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascOffset")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Updates the ini and db values along with the objects with new Casc Gain value.
    '
    Sub ChangeCascGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDBParam As String

        Try

            sDBParam = "CascadeGain"
            ' The same hardware gate applies; the gain is narrowed to Single for the object only.
            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeGain = CSng(fValue)
            End If

            SaveDBValue(iUnit, iLoop, sDBParam, CStr(fValue), True)

        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascGain")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Saves the ini and db values along with the objects with new Casc From value.
    '
    Sub ChangeCascFrom(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim sDBParam As String
        Dim sTemp As String = ""

        Try

            sDBParam = "CascadeFrom"

            ' The source loop index is stored on the object as given, with no range check.
            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeFrom = iValue
            End If


            sTemp = CStr(iValue)
            SaveDBValue(iUnit, iLoop, sDBParam, CStr(iValue), True)

        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascGain")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Switches On or Off Cascade control by saving the ini and db values and objects.
    '
    Sub ChangeCascEnable(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iFrom As Integer, ByVal iValue As Integer)
        Dim sDBParam As String
        Dim sTemp As String = ""

        Try


            sDBParam = "CascadeEnable"


            ' Zero disables cascade and any other value enables it, but the DB stores the raw
            ' number. For example, an input of 2 enables cascade and is saved as "2".
            If iValue = 0 Then
                If bHasHdw Then
                    goLoops(iUnit, iLoop).CascadeEnable = False
                End If
            Else
                If bHasHdw Then
                    goLoops(iUnit, iLoop).CascadeEnable = True
                End If
            End If


            SaveDBValue(iUnit, iLoop, sDBParam, CStr(iValue), True)

        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascEnable")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Switches On or Off Linear updating.  Saves the value in the ini and db files along with the objects.
    ' In Linear updating, the value are linearly added/ subtracted rather than the actual value.
    '
    Sub ChangeCascLinear(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim bLinear As Boolean = False
        Dim sDBParam As String

        Try
            bLinear = False
            sDBParam = "CascadeLinear"

            ' The same mapping as ChangeCascEnable applies: 0 becomes False and any non-zero value
            ' becomes True, while the raw integer is what gets saved.
            If iValue = 0 Then
                bLinear = False
            Else
                bLinear = True
            End If

            If bHasHdw Then
                goLoops(iUnit, iLoop).CascLinear = bLinear
            End If

            SaveDBValue(iUnit, iLoop, sDBParam, CStr(iValue), True)

        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-ChgCascLinear")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
    '
    'Purpose:   Updates the DO Agitation cascade loops with new linearity value.
    '
    Public Sub ChangeDOCascadeLinearity(ByVal Unit As Integer, ByVal Linearity As Single)
        Dim i As Integer

        Try


            ' The new value is kept in three places: the in-memory unit settings, the control INI,
            ' and the "CONTROLLER" section of the calibration store. It is then pushed to the
            ' matching loops.
            UnitIni(Unit).DOAgitCascLin = Linearity
            SaveControlIniValue(Unit, "DOAgitCascLinearity", CStr(Linearity))

            SaveCalibrationValue(Unit, "CONTROLLER", "DOAgitCascLinearity", CStr(Linearity))

            ' This range includes SPI_SCREENSAVETIMEOUT itself, one slot beyond the range walked
            ' in PumpCalcTotalFlowRate. AndAlso skips empty slots before LoopType is read. Unlike
            ' the cascade setters, this update is not gated on bHasHdw.
            For i = 0 To SPI_SCREENSAVETIMEOUT
                If goLoops(Unit, i) IsNot Nothing AndAlso goLoops(Unit, i).LoopType = lpDOCasc Then
                    goLoops(Unit, i).CascadeLinearity = Linearity
                End If
            Next i

        Catch excep As Exception

            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                   MsgBoxStyle.Critical, "ERROR:Module1-ChangeDOCascadeLinearity")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                       excep.Message + excep.StackTrace)
            End If

        Finally

        End Try

    End Sub
    '
    'Purpose:   Fills the DORVONIA values from the config (INI) file.
    Sub FillMainIni()
        Dim sSearch As String
        Dim sData As String
        Dim sFilter As String
        Dim sValue As String
        Dim sDataIn As String
        Dim nIndex As Integer
        Dim nBound As Integer
        Dim sText As String
        Dim sFind As Object
        Dim sRetString As String
        Dim sBegin As String
        Dim offset As Integer
        Dim findIndex As Integer
        Dim sEnd As String

        sSearch = ""

        nIndex = 0
        sData = ""
        sFind = ""
        sText = ""
        sDataIn = ""
        sFilter = ""
        sValue = ""
        sSearch = ""
        sRetString = ""
        sBegin = ""
        sEnd = ""
        Dim sIniInfo As String = ""

        Try

            'grab info from SECS INI file

            sFilter = "D:\Active\DORVONIA.CFG"
            ' Dir$ returns the bare file name when the file exists, and UCase makes the comparison
            ' case-insensitive.
            sData = Dir$(sFilter)
            If UCase(sData) <> "DORVONIA.CFG" Then
                ' doesn't exist
                MsgBox("Main INI file Not Found. Defaulting to Original Settings...", 16, "ERROR-Loading INI File")
                'copy the defaults
                FileCopy("C:\DORVONIA\Locked\DORVONIA.DEF", sFilter)
                ' After copying the default file into place, it is flushed before LoadIniFile
                ' reads it back. If the default file is missing, FileCopy throws, and MainIni is
                ' left unchanged.
                FlushFileToDisk(sFilter)
            End If
            ' The whole file is loaded as one string, and the section is then found by text search
            ' rather than by an INI parser.
            sIniInfo = LoadIniFile(sFilter)

            sFind = "[NBSMAIN]"
            ' InStr is 1-based and returns 0 when the header is absent, which ends the routine
            ' without setting any MainIni field.
            nIndex = InStr(sIniInfo, sFind)
            If nIndex = 0 Then
                MsgBox("Invalid Filename!", 16, "ERROR - Main Section Not Found")
                Exit Sub
            Else
                ' The +2 skips two characters after the section header. With the header at
                ' position 1 of a 100-character file, the text is read from position 12 for 89
                ' characters.
                nBound = Len(sIniInfo) - (nIndex + Len(sFind) + 2) + 1
                ' This guard catches a header at or near the end of the file. In that case nBound
                ' is zero or negative, and an empty string is used instead of calling Mid$ with a
                ' length below one.
                If (nBound > 0) Then
                    sRetString = Mid$(sIniInfo, nIndex + Len(sFind) + 2, nBound)
                Else
                    sRetString = ""
                End If
                ' The text handed to GetString runs from just after the section header to the end
                ' of the file.
                MainIni.Language = GetString(sRetString, "Language")
                ' SCADA mode is fixed at 1 whatever the file contains.
                MainIni.SCADAMode = 1
                ' On this board type, the COM port is forced to 4 and the file's SCADACommPort
                ' entry is never read.
                If (gSBCType = "PCM-9562") Then
                    MainIni.SCADACommPort = 4
                Else
                    ' A non-numeric port entry makes CInt throw. The Catch then skips the
                    ' remaining assignments, including the language fallback.
                    MainIni.SCADACommPort = CInt(GetString(sRetString, "SCADACommPort"))
                End If
                MainIni.SCADATCPPort = CInt(GetString(sRetString, "SCADATCPPort"))
                ' GetString's "No match" result is replaced with English, so Language always ends
                ' up with a usable name when this line is reached.
                If MainIni.Language = "No match" Then MainIni.Language = "English"
            End If
        Catch excep As Exception
            MsgBox(excep.Message & ControlChars.CrLf & ControlChars.CrLf & excep.StackTrace, _
                  MsgBoxStyle.Critical, "ERROR:Module1-FillMainIni")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.LOG_ERROR, clsQUAVOVEXEventLogger.LogTargets.LOG_MAIN, _
                    excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub

End Module
