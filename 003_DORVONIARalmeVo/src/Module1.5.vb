Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Management
Imports DordaFen
Imports B310CTRL
Imports System
Imports System.IO
Imports System.Data.OleDb

Partial Module Module1



    ''' <summary>
    ''' Applies a new span to one loop, then saves the calibration constants the loop derives from
    ''' it to the database and the calibration store. For TMFC inputs it also saves them to the
    ''' controller configuration. All errors end in the Catch block, including the loop-0 rejection;
    ''' it shows a message box and logs when a logger exists.
    ''' </summary>
    Public Sub ChangeSpanCalib(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Single)
        Dim loopName As String
        Dim faDeviceCals(3) As Double
        Dim saDeviceCals(3) As String

        Try
            ' Each name serves as both the database field name and the calibration key, and pairs
            ' by index with faDeviceCals.
            saDeviceCals(0) = "CalSpanGain"
            saDeviceCals(1) = "InputOffset"
            saDeviceCals(2) = "ZeroStandard"

            ' Loop 0 is refused by throwing, so nothing is written for it and control jumps
            ' straight to the Catch below.
            If iLoop = 0 Then Throw New Exception("Attemp to calibrate Agit Loop")
            If bHasHdw Then


                loopName = goLoops(iUnit, iLoop).LpName

                ' SetSpan must run before the reads below, so that the gain, offset and zero
                ' standard read back are the values the loop holds after the new span.
                goLoops(iUnit, iLoop).SetSpan(fValue)

                faDeviceCals(0) = CDbl(goLoops(iUnit, iLoop).CalSpanGain)
                faDeviceCals(1) = CDbl(goLoops(iUnit, iLoop).InputOffset)
                faDeviceCals(2) = CDbl(goLoops(iUnit, iLoop).ZeroStandard)

            End If
            ' With no hardware there are no values to save.
            If Not bHasHdw Then Exit Sub


            ' Only the last of the three database writes passes True, which matches the single
            ' writes in the other Change methods.
            SaveDBValue(iUnit, iLoop, saDeviceCals(0), faDeviceCals(0))
            SaveDBValue(iUnit, iLoop, saDeviceCals(1), faDeviceCals(1))
            SaveDBValue(iUnit, iLoop, saDeviceCals(2), faDeviceCals(2), True)
            ' The calibration store is keyed by loop name, not loop number, which is why loopName
            ' is read from the live loop first.
            SaveCalibrationValue(iUnit, loopName, saDeviceCals(0), faDeviceCals(0))
            SaveCalibrationValue(iUnit, loopName, saDeviceCals(1), faDeviceCals(1))
            SaveCalibrationValue(iUnit, loopName, saDeviceCals(2), faDeviceCals(2))

            Dim iModNum As Integer
            Dim iDevNum As Integer
            Dim iTMFCNum As String

            iModNum = goLoops(iUnit, iLoop).InputModule
            iDevNum = goLoops(iUnit, iLoop).InputDevice

            ' Only MFC-module inputs on devices 3 through 7 go on to the controller configuration.
            ' Every other input stops after the per-loop saves.
            If iModNum = clsB310Loop.clsAgitCntrl.ModuleId.MFC_Mod And iDevNum > 2 And iDevNum < 8 Then

                ' Devices 3 to 7 become indexes 0 to 4 into the UnitIni TMFC arrays. Example:
                ' device 5 gives index 2 and keys such as "TMFC2Offset". Device 3 gives index 0
                ' and the label "Ovl", so its keys read "TMFCOvlOffset" and so on.
                iDevNum = iDevNum - 3 'Making devnum dependable
                If iDevNum = 0 Then
                    iTMFCNum = "Ovl"
                Else
                    iTMFCNum = iDevNum
                End If

                ' Each value is written to three places that must agree: the controller ini file,
                ' the in-memory UnitIni cache and the "CONTROLLER" section of the calibration
                ' store.
                SaveControlIniValue(iUnit, "TMFC" & iTMFCNum & "Offset", faDeviceCals(1))
                UnitIni(iUnit).TMFCOffset(iDevNum) = faDeviceCals(1)
                SaveControlIniValue(iUnit, "TMFC" & iTMFCNum & "ZeroStd", faDeviceCals(2))
                UnitIni(iUnit).TMFCZeroStd(iDevNum) = faDeviceCals(2)
                SaveControlIniValue(iUnit, "TMFC" & iTMFCNum & "CalGain", faDeviceCals(0))
                UnitIni(iUnit).TMFCCalGain(iDevNum) = faDeviceCals(0)
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & iTMFCNum & "Offset", faDeviceCals(1))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & iTMFCNum & "ZeroStd", faDeviceCals(2))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & iTMFCNum & "CalGain", faDeviceCals(0))

            End If


        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgSpanCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets a pump's calibrated flow rate on the live loop when hardware is present, then saves it
    ''' to the database and, with hardware, to the calibration store under the loop's name.
    ''' PumpCalcTotalFlowRate reads CalFlowRate back from the database on every call, so the new
    ''' rate applies from the next totalizer step.
    ''' </summary>
    Public Sub ChangePumpCalibration(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDevCal As String
        Dim loopName As String

        Try
            sDevCal = "CalFlowRate"


            If bHasHdw Then
                goLoops(iUnit, iLoop).PumpCalFlowRate = fValue
                loopName = goLoops(iUnit, iLoop).LpName

            End If


            SaveDBValue(iUnit, iLoop, sDevCal, fValue, True)
            If bHasHdw Then SaveCalibrationValue(iUnit, loopName, sDevCal, fValue)


        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgPumpCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Returns the stored CalFlowRate as the string GetDBValue gives. If an exception occurs, the
    ''' message is shown and the function returns Nothing.
    ''' </summary>
    Public Function GetPumpCalibration(ByVal iUnit As Integer, ByVal iLoop As Integer) As String

        Dim faDeviceCals() As String
        Dim sDevCal As String
        Dim sResults As String


        Try

            ReDim faDeviceCals(20)
            sDevCal = "CalFlowRate"
            sResults = ""
            sResults = GetDBValue(iUnit, iLoop, sDevCal)
            GetPumpCalibration = sResults

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetPumpCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' The loop number arrives as a string and is converted with CInt. A non-numeric value throws,
    ''' is reported, and the function returns Nothing.
    ''' </summary>
    Public Function GetLoopName(ByVal iUnit As Integer, ByVal iLoop As String) As String
        Dim sCalVal As String
        Dim sDevCal As String

        Try
            sDevCal = "Loopname"
            sCalVal = ""
            sCalVal = GetDBValue(iUnit, CInt(iLoop), sDevCal)
            GetLoopName = sCalVal

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetLoopName")

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Advances one loop's running pump total by one step. At most once per hour, shared across all
    ''' units, it also writes every loop's total to the database. Between calls the total lives on
    ''' the loop object; the database copy only catches up at the hourly save.
    ''' </summary>
    Public Sub PumpCalcTotalFlowRate(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Dim sDevCal(3) As String
        Dim strTable As String
        Dim fCalFlowRate As Double
        Dim fLastTotalFlowRate As Double
        Dim fCurrTotalFlowRate As Double
        Dim fCurrFlowRate As Double
        Dim fOutPercent As Double


        Try
            sDevCal(0) = "CalFlowRate"
            sDevCal(1) = "TotalFlowRate"
            strTable = ""

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Debug, _
                clsQUAVOVEXEventLogger.LogTargets.File, _
                "Do Pump Totalizers")

            fLastTotalFlowRate = 0.0
            fCurrTotalFlowRate = 0.0
            fCurrFlowRate = 0.0
            fCalFlowRate = 0.0


            ' The step starts from the value held on the loop, not from the database, so steps
            ' taken between hourly saves are kept.
            fLastTotalFlowRate = goLoops(iUnit, iLoop).PumpTotalFlowRate

            ' Digital-input pumps have no flow reading, so their step is the calibrated
            ' full-output rate scaled by the current output percentage. Example: CalFlowRate 12
            ' and OutPercent 25 add 12 * 0.25 = 3.
            If goLoops(iUnit, iLoop).InputType = clsB310Loop.InType.DigitalIn Then
                fOutPercent = goLoops(iUnit, iLoop).OutPercent
                fCalFlowRate = CDbl(GetDBValue(iUnit, iLoop, sDevCal(0)))

                ' Zero or negative output leaves the total unchanged, so the total never decreases
                ' here.
                If fOutPercent > 0 Then fCurrTotalFlowRate = fLastTotalFlowRate + (fCalFlowRate * (fOutPercent / 100)) Else fCurrTotalFlowRate = fLastTotalFlowRate
            Else
                ' Other inputs add one sixtieth of the current reading per call, so a reading of
                ' 30 adds 0.5. A reading of zero or below adds nothing.
                fCurrFlowRate = goLoops(iUnit, iLoop).CurrValue
                If fCurrFlowRate > 0 Then fCurrTotalFlowRate = fLastTotalFlowRate + (fCurrFlowRate / 60) Else fCurrTotalFlowRate = fLastTotalFlowRate
            End If

            goLoops(iUnit, iLoop).PumpTotalFlowRate = fCurrTotalFlowRate

            ' dLastTotalUpdate is module state shared by all loops, so whichever call passes the
            ' threshold saves every unit at once. DateDiff counts whole minute boundaries, and the
            ' save needs more than 60 of them.
            If DateDiff(DateInterval.Minute, dLastTotalUpdate, Now) > 60 Then
                dLastTotalUpdate = Now
                Dim i As Integer
                Dim ii As Integer
                ' For units 0 to 3, loops 0 to 30 are saved only where a loop object exists. Loop
                ' 31, where it exists, is written separately, with the True flag, as the last write for
                ' each unit.
                For i = 0 To 3
                    For ii = 0 To 30
                        If Not goLoops(i, ii) Is Nothing Then
                            SaveDBValue(i, ii, sDevCal(1), CStr(goLoops(i, ii).PumpTotalFlowRate))
                        End If
                    Next
                    If Not goLoops(i, 31) Is Nothing Then
                        SaveDBValue(i, 31, sDevCal(1), CStr(goLoops(i, 31).PumpTotalFlowRate), True)
                    End If
                Next

                If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Info, _
                    clsQUAVOVEXEventLogger.LogTargets.File, _
                    "Save Pump Totalizers")
            End If

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Debug, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            "End Pump Totalizers")

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-PumpCalcTotalFlowRate")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Returns the in-memory running total, which includes steps the hourly write has not yet
    ''' saved. The database is not read here.
    ''' </summary>
    Public Function GetPumpTotalFlowRate(ByVal iUnit As Integer, ByVal iLoop As Integer) As Double
        Dim faDeviceCal() As String
        Dim sDevCal As String
        Dim dResults As Double


        Try

            ReDim faDeviceCal(20)
            sDevCal = "TotalFlowRate"
            dResults = 0.0
            dResults = goLoops(iUnit, iLoop).PumpTotalFlowRate
            GetPumpTotalFlowRate = dResults

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetPumpTotalFlowRate")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Picks the number of decimal places by magnitude so a reading stays readable across ranges:
    ''' four places below 1, two below 10, one below 100, and none above that. The sign is stripped
    ''' first and restored after, so the thresholds compare magnitudes.
    ''' </summary>
    Public Function AutoFormat(ByVal sTemp As String) As String
        Dim sFormatted As String
        Dim bNeg As Boolean

        Try
            sFormatted = ""
            bNeg = False
            ' Val reads the leading number and ignores the rest, so text with no leading number
            ' formats as zero, giving "0.0000".
            If Val(sTemp) < 0 Then
                bNeg = True
                sTemp = CStr(Abs(Val(sTemp)))
            End If
            ' Examples: "0.5" gives "0.5000", "3.14159" gives "3.14", "42.37" gives "42.4", and
            ' "-250" gives "-250".
            If Val(sTemp) < 1 Then
                sFormatted = Format(Val(sTemp), "####0.0000")
            ElseIf Val(sTemp) < 10 Then
                sFormatted = Format(Val(sTemp), "#####0.00")
            ElseIf Val(sTemp) < 100 Then
                sFormatted = Format(Val(sTemp), "######0.0")
            Else
                sFormatted = Format(Val(sTemp), "#######0")
            End If

            If bNeg Then sFormatted = "-" & sFormatted

            AutoFormat = sFormatted
        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-AutoFormat")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Formats a value with the number of decimals configured for the loop in gLoopFormat, which
    ''' ranges from 0 to 3. Example: format 2 and "-3.456" give "-3.46". A format outside 0 to 3
    ''' matches no Case, so the result is an empty string, or just "-" for a negative input.
    ''' </summary>
    Public Function FormatDecimal(ByVal iunt As Integer, ByVal ilp As Integer, ByVal sTemp As String) As String
        Dim sFormatted As String
        Dim bNeg As Boolean

        sFormatted = ""
        bNeg = False
        Try

            If Val(sTemp) < 0 Then
                bNeg = True
                sTemp = CStr(Abs(Val(sTemp)))
            End If

            Select Case gLoopFormat(iunt, ilp)
                Case 0
                    sFormatted = Format(Val(sTemp), "####0")
                Case 1
                    sFormatted = Format(Val(sTemp), "####0.0")
                Case 2
                    sFormatted = Format(Val(sTemp), "####0.00")
                Case 3
                    sFormatted = Format(Val(sTemp), "####0.000")
            End Select

            If bNeg Then sFormatted = "-" & sFormatted

            FormatDecimal = sFormatted

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-FromatDecimal")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Writes SValue to sFile through WriteTextFile. A missing file only raises a warning box; the
    ''' write below still runs. No return value is assigned, so callers get Nothing.
    ''' </summary>
    Public Function SaveIniFile(ByVal sFile As String, ByVal SValue As String) As String
        Dim sFileName As String


        sFileName = ""

        Try
            If Dir$(sFile) = "" Then
                MsgBox("Invalid Filename!", MsgBoxStyle.Critical, "ERROR - SaveConfigFile")
            End If


            sFileName = sFile


            WriteTextFile(sFileName, SValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-SaveIniFile")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' The cascade setters below share one pattern: the live loop object is updated only when
    ''' hardware is present, but the database is always written. Without hardware, therefore, only
    ''' the stored value changes.
    ''' </summary>
    Public Sub ChangeCascMinSet(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDevCal As String

        Try
            sDevCal = "CascadeLowLimit"


            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeLoLim = fValue
            End If

            SaveDBValue(iUnit, iLoop, sDevCal, fValue, True)


        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascMinSet")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    Public Sub ChangeCascMaxSet(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDevCal As String

        Try
            sDevCal = "CascadeHighLimit"

            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeHiLim = fValue
            End If

            SaveDBValue(iUnit, iLoop, sDevCal, fValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascMaxSet")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    Public Sub ChangeCascOffset(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDevCal As String

        Try
            sDevCal = "CascadeOffset"


            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeOffset = fValue
            End If

            SaveDBValue(iUnit, iLoop, sDevCal, fValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascOffset")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    Public Sub ChangeCascGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim sDevCal As String

        Try
            sDevCal = "CascadeGain"

            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeGain = fValue
            End If

            SaveDBValue(iUnit, iLoop, sDevCal, fValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascGain")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    Public Sub ChangeCascFrom(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim sDevCal As String
        Dim sVal As String

        Try
            sDevCal = "CascadeFrom"
            sVal = ""

            If bHasHdw Then
                goLoops(iUnit, iLoop).CascadeFrom = iValue
            End If
            sVal = CStr(iValue)

            SaveDBValue(iUnit, iLoop, sDevCal, iValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascGain")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Any nonzero iValue enables the cascade. The database keeps the raw integer, not the Boolean.
    ''' </summary>
    Public Sub ChangeCascEnable(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iFrom As Integer, ByVal iValue As Integer)
        Dim sDevCal As String
        Dim sVal As String

        Try
            sDevCal = "CascadeEnable"
            sVal = ""

            If iValue = 0 Then
                If bHasHdw Then
                    goLoops(iUnit, iLoop).CascadeEnable = False
                End If
            Else
                If bHasHdw Then
                    goLoops(iUnit, iLoop).CascadeEnable = True
                End If
            End If

            SaveDBValue(iUnit, iLoop, sDevCal, iValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascEnable")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub
    Public Sub ChangeCascLinear(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim sDevCal As String
        Dim bLin As Boolean

        Try
            bLin = False
            sDevCal = "CascadeLinear"

            ' Zero turns linear mode off and any other value turns it on. The database keeps
            ' iValue as passed.
            If iValue = 0 Then bLin = False Else bLin = True

            If bHasHdw Then
                goLoops(iUnit, iLoop).CascLinear = bLin
            End If

            SaveDBValue(iUnit, iLoop, sDevCal, iValue, True)

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCascLinear")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets the DO agitation cascade linearity for a whole unit. The value is cached in UnitIni,
    ''' saved to the controller ini and the "CONTROLLER" calibration section, then pushed to every
    ''' agitation-type loop among loops 0 to 31. Unlike the per-loop setters, this method does not
    ''' check bHasHdw before touching the loop objects.
    ''' </summary>
    Public Sub ChangeDOCascadeLinearity(ByVal Unit As Integer, ByVal Linearity As Single)
        Try
            UnitIni(Unit).DOAgitCascLin = Linearity


            ' CStr renders the Single in the current culture's number format.
            SaveControlIniValue(Unit, "DOAgitCascLinearity", CStr((Linearity)))
            SaveCalibrationValue(Unit, "CONTROLLER", "DOAgitCascLinearity", CStr((Linearity)))


            Dim ilp As Integer
            For ilp = 0 To 31
                If goLoops(Unit, ilp) IsNot Nothing AndAlso goLoops(Unit, ilp).LoopType = clsB310Loop.LpType.LT_AGIT Then
                    goLoops(Unit, ilp).CascadeLinearity = Linearity
                End If
            Next

        Catch e As Exception
            MsgBox(e.Message & vbCrLf & vbCrLf & e.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChangeDOCascadeLinearity")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
            clsQUAVOVEXEventLogger.LogTargets.File, _
            e.Message & e.StackTrace)
        End Try
    End Sub

End Module
