' Applies per-loop configuration changes for a unit to the loop objects in goLoops and saves them
' through SaveDBValue, keyed by unit, loop index and a column name string. Most setters change the
' loop object only when bHasHdw is set but write the database either way. ChangeLoopType writes
' only with hardware, ChangePumpTotalTo0 writes the loop object unconditionally, and
' ChangeGasMixPeriod updates objController with no database write. Flag settings take an Integer,
' map zero to False and anything else to True on the loop, and store the raw Integer. Every method
' catches its own exceptions and reports them without rethrowing, and a few file helpers built on
' Dir and Kill close the module.
Option Strict Off
Option Explicit On

Imports B310CTRL
Imports System
Imports System.Timers
Imports System.Data.OleDb
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Drawing.Printing
Partial Module Module1

    ''' <summary>
    ''' Assigns or releases output channel A or B of a loop. idx 0 selects A and any other value,
    ''' such as 1 or 2, selects B. The suffix builds three column names: for idx 0 they are
    ''' "OutputModuleA", "OutputADevice" and "OutputTypeA", and for idx 1 they are "OutputModuleB",
    ''' "OutputBDevice" and "OutputTypeB". The device key places the suffix before "Device", unlike
    ''' the other two keys.
    ''' </summary>
    Public Sub ChangeLoopOutputAssignment(ByVal iUnit As Integer, ByVal iLoop As Integer, _
        ByVal idx As Integer, ByVal iMod As Integer, ByVal idev As Integer, _
        ByVal iType As Integer, ByVal Flush As Boolean)
        Dim sIdx As String
        Dim sVal As String = ""
        Dim sOutMod, sOutput, sDevice, sOutType As String

        Try

            sOutMod = "OutputModule"
            sOutput = "Output"
            sDevice = "Device"
            sOutType = "OutputType"
            If idx = 0 Then
                sIdx = sVal & "A"
            Else
                sIdx = sVal & "B"
            End If
            sOutMod = sOutMod & sIdx
            sOutput = sOutput & sIdx & sDevice
            sOutType = sOutType & sIdx

            ' An iMod of 255 marks a release, and the device and type are forced to 255 and 0
            ' before saving. A release with idx 0 therefore stores OutputModuleA=255,
            ' OutputADevice=255 and OutputTypeA=0, whatever idev and iType the caller passed.
            If iMod = 255 Then 'Set to 0 if iMod=255
                idev = 255
                iType = 0
                If idx = 0 Then
                    ' Without bHasHdw the loop object is left alone and only the three database
                    ' columns change.
                    If bHasHdw Then
                        goLoops(iUnit, iLoop).ReleaseOutputDevA()
                    End If
                Else
                    If bHasHdw Then
                        goLoops(iUnit, iLoop).ReleaseOutputDevB()
                    End If
                End If
            Else
                If idx = 0 Then
                    If bHasHdw Then
                        goLoops(iUnit, iLoop).AssignOutputDevA(iMod, idev, iType)
                    End If
                Else
                    If bHasHdw Then
                        goLoops(iUnit, iLoop).AssignOutputDevB(iMod, idev, iType)
                    End If
                End If
            End If
            ' These writes happen with or without hardware. Only the last write carries the
            ' caller's Flush value, and the first two always pass False, so Flush is applied once
            ' the whole group has been written.
            SaveDBValue(iUnit, iLoop, sOutMod, iMod, False)
            SaveDBValue(iUnit, iLoop, sOutput, idev, False)
            SaveDBValue(iUnit, iLoop, sOutType, iType, Flush)
            Exit Sub
        Catch excep As Exception
            ' Reports the error in a critical message box with message and stack trace, then
            ' appends it to the log file when EvLogger exists. The exception is not rethrown, so
            ' the caller returns normally. Every method in this module handles errors this way.
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpAssignment")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Stores the input type string in the "InputType" column without touching the loop object.
    ''' ChangeLoopInputAssignment writes the same column as an Integer, so whichever of the two runs
    ''' last decides the stored value.
    ''' </summary>
    Public Sub ChangeLoopInputType(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As String, ByVal Flush As Boolean)
        Dim bTemp, sIdx As String

        Try

            bTemp = "InputType"
            SaveDBValue(iUnit, iLoop, bTemp, iValue, Flush)
            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpInputType")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same pattern as ChangeLoopOutputAssignment for the loop's single input, using
    ''' the fixed columns "InputModule", "InputDevice" and "InputType".
    ''' </summary>
    Public Sub ChangeLoopInputAssignment(ByVal iUnit As Integer, ByVal iLoop As Integer, _
    ByVal iMod As Integer, ByVal idev As Integer, ByVal iType As Integer, ByVal Flush As Boolean)
        Dim sIdx, sInMod, sInput, sInType As String

        Try

            sInMod = "InputModule"
            sInput = "InputDevice"
            sInType = "InputType"
            ' An iMod of 255 releases the input, and the device and type saved become 255 and 0
            ' regardless of the arguments.
            If iMod = 255 Then 'Set to 0 if iMod=255
                idev = 255 'Set to 0 if iMod=255
                iType = 0 'Set to 0 if iMod=255
                If bHasHdw Then
                    goLoops(iUnit, iLoop).ReleaseInputDevice()
                End If
            Else
                If bHasHdw Then
                    goLoops(iUnit, iLoop).AssignInputDev(iMod, idev, iType)
                End If
            End If

            ' As with the outputs, only the third write honours Flush and the first two pass
            ' False.
            SaveDBValue(iUnit, iLoop, sInMod, iMod, False)
            SaveDBValue(iUnit, iLoop, sInput, idev, False)
            SaveDBValue(iUnit, iLoop, sInType, iType, Flush)
            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpInputAssignment")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Enables or disables the ABS alarm of a loop. With Option Strict Off, iValue = False compares
    ''' the Integer with 0: 0 sets ABSEnable to False, and any other value such as 1 or -1 sets it
    ''' True. The raw Integer is saved, not bValue, so passing 5 stores 5 while the loop sees True.
    ''' </summary>
    Public Sub ChangeAlarmABSEnable(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim bValue As Boolean
        Dim strDb As String

        Try

            strDb = "ABSEnable"
            If iValue = False Then
                bValue = False
                If bHasHdw Then
                    goLoops(iUnit, iLoop).ABSEnable = False
                End If
            Else
                bValue = True
                If bHasHdw Then
                    goLoops(iUnit, iLoop).ABSEnable = True
                End If
            End If
            ' The save is always flushed, unlike the assignment setters that take a Flush
            ' argument.
            SaveDBValue(iUnit, iLoop, strDb, iValue, True)
            Exit Try
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmABSEnable")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same mapping as ChangeAlarmABSEnable for ABSAudible: 0 gives False, any other value
    ''' gives True, and the raw Integer is saved with Flush True.
    ''' </summary>
    Public Sub ChangeAlarmABSAudible(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim bValue As Boolean
        Dim strDb As String

        Try

            strDb = "ABSAudible"
            If iValue = False Then
                bValue = False
                If bHasHdw Then
                    goLoops(iUnit, iLoop).ABSAudible = False
                End If
            Else
                bValue = True
                If bHasHdw Then
                    goLoops(iUnit, iLoop).ABSAudible = True
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDb, iValue, True)
            Exit Try
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmABSAudible")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Sets the ABS high limit after clamping it. The value is raised to at least the loop's
    ''' current ABS low limit and, for CO2 loops, capped at the loop's OnModeScale.
    ''' </summary>
    Public Sub ChangeAlarmABSHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDb, sType As String
        Dim iType As Integer
        Dim fAlrmLo, fOnLimit, fAlrmHi As Double

        Try

            strDb = "ABSHigh"
            ' And does not short-circuit, so Active is read from goLoops even when bHasHdw is
            ' False. When the condition fails, iType and fAlrmLo keep their default of 0, so the
            ' lower clamp below compares against 0.
            If bHasHdw And goLoops(iUnit, iLoop).Active Then
                iType = goLoops(iUnit, iLoop).LoopType
                fAlrmLo = goLoops(iUnit, iLoop).ABSLowLimit
            End If

            sType = UnitIni(iUnit).ControlMode
            ' The upper cap is applied before the lower bound, so the low limit wins on a
            ' conflict. With OnModeScale 50, an ABS low limit of 60 and fValue 80, the value is
            ' first cut to 50, then raised to 60, and 60 is stored.
            If iType = clsB310Loop.LpType.CO2 Then
                fOnLimit = goLoops(iUnit, iLoop).OnModeScale
                If fValue > fOnLimit Then fValue = fOnLimit
            End If

            ' For example, a low limit of 10 and a request of 5 puts 10 on the loop and in the
            ' database.
            If fValue < fAlrmLo Then fValue = fAlrmLo

            If bHasHdw Then
                goLoops(iUnit, iLoop).ABSHighLimit = (fValue)
            End If
            ' The clamped value is saved, not the caller's original.
            SaveDBValue(iUnit, iLoop, strDb, fValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmABSHighLimit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Sets the ABS low limit, capped at the loop's current ABS high limit.
    ''' </summary>
    Public Sub ChangeAlarmABSLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDb, sType As String
        Dim iType As Integer
        Dim fAlrmHi, fAlrmLo As Double

        Try

            strDb = "ABSLow"
            ' This read has the same non-short-circuit behaviour as in ChangeAlarmABSHighLimit. If
            ' the loop is inactive or bHasHdw is False, fAlrmHi stays 0 and any positive request
            ' is reduced to 0: asking for 5 stores 0, while -3 stores -3.
            If bHasHdw And goLoops(iUnit, iLoop).Active Then
                iType = goLoops(iUnit, iLoop).LoopType
                fAlrmHi = goLoops(iUnit, iLoop).ABSHighLimit
            End If
            sType = UnitIni(iUnit).ControlMode
            ' Only an upper cap applies here, and there is no lower bound.
            If fValue > fAlrmHi Then fValue = fAlrmHi
            If bHasHdw Then
                goLoops(iUnit, iLoop).ABSLowLimit = (fValue)
            End If

            SaveDBValue(iUnit, iLoop, strDb, fValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmLowLimit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same Integer-to-Boolean mapping for DEVEnable: 0 disables, any other value enables,
    ''' and the raw Integer is saved with Flush True.
    ''' </summary>
    Public Sub ChangeAlarmDEVEnable(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim bValue As Boolean
        Dim strDb As String

        Try

            strDb = "DEVEnable"
            If iValue = False Then
                bValue = False
                If bHasHdw Then
                    goLoops(iUnit, iLoop).DEVEnable = False
                End If
            Else
                bValue = True
                If bHasHdw Then
                    goLoops(iUnit, iLoop).DEVEnable = True
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDb, iValue, True)
            Exit Try
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVEnable")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' DEVAudible follows the same rule: 0 gives False on the loop, any other value gives True, and
    ''' the database gets the Integer as passed.
    ''' </summary>
    Public Sub ChangeAlarmDEVAudible(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim bValue As Boolean
        Dim strDb As String
        Dim temp As Boolean
        Dim bBernstein, bdx As Boolean
        Dim bABS, bTime As Boolean
        Dim bDWAlarm As Boolean

        Try

            strDb = "DEVAudible"
            If iValue = False Then
                bValue = False
                If bHasHdw Then
                    goLoops(iUnit, iLoop).DEVAudible = False
                End If
            Else
                bValue = True
                If bHasHdw Then
                    goLoops(iUnit, iLoop).DEVAudible = True
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDb, iValue, True)
            Exit Try
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVAudible")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the ABS limits, the DEV high limit goes to the loop and the database as given, with
    ''' no clamping against DEVLowLimit.
    ''' </summary>
    Public Sub ChangeAlarmDEVHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDb As String

        Try

            strDb = "DEVHigh"
            If bHasHdw Then
                goLoops(iUnit, iLoop).DEVHighLimit = (fValue)
            End If
            SaveDBValue(iUnit, iLoop, strDb, fValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVHighLimit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' The DEV low limit is likewise stored unclamped, so the pair can be saved with low above
    ''' high.
    ''' </summary>
    Public Sub ChangeAlarmDEVLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDb As String

        Try

            strDb = "DEVLow"
            If bHasHdw Then
                goLoops(iUnit, iLoop).DEVLowLimit = (fValue)
            End If
            SaveDBValue(iUnit, iLoop, strDb, fValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVLowLimit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets the loop type. A non-numeric string sets LoopType to -1, SJ and PINCH are kept off the
    ''' loop object, and other numeric strings are converted implicitly under Option Strict Off.
    ''' </summary>
    Public Sub ChangeLoopType(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As String, ByVal Flush As Boolean)
        Dim iType As Integer
        Dim Temp, strDb, sIdx As String

        Try

            strDb = "LoopType"
            If bHasHdw Then
                If Not IsNumeric(iValue) Then
                    goLoops(iUnit, iLoop).LoopType = -1
                Else
                    ' For SJ or PINCH the empty Then branch leaves the loop's current type in
                    ' place, yet the new value is still saved below.
                    If CDbl(iValue) = clsB310Loop.LpType.SJ Or CDbl(iValue) = clsB310Loop.LpType.PINCH Then
                    Else
                        goLoops(iUnit, iLoop).LoopType = iValue
                    End If
                End If
                ' The save sits inside the bHasHdw block, so nothing is stored without hardware,
                ' unlike most setters here. The original string is saved even when the loop
                ' received -1, so passing "abc" stores "abc".
                SaveDBValue(iUnit, iLoop, strDb, iValue, Flush)
            End If

            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLoopType")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets every gLoopFormat entry with first index 0 to 2 and second index 0 to 15 to 1, which is
    ''' 48 entries. A smaller array would throw and end in the Catch.
    ''' </summary>
    Public Sub SetDefaultValues()
        Dim i As Integer
        Dim x As Integer
        Try

            For x = 0 To 2
                For i = 0 To 15
                    gLoopFormat(x, i) = 1
                Next
            Next

            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-SetDefaultValues")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Sets the Primary flag with the same 0/non-zero mapping. The loop update is inside the
    ''' bHasHdw check but the save to "Primary1" is outside it.
    ''' </summary>
    Public Sub ChangePrimary(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim strDb As String
        Dim Temp As Boolean
        Dim bBernstein, bdx As Boolean
        Dim bABS, bTime As Boolean
        Dim bDWAlarm As Boolean

        Try

            strDb = "Primary1"
            If bHasHdw Then
                If iValue = False Then
                    goLoops(iUnit, iLoop).Primary = False
                Else
                    goLoops(iUnit, iLoop).Primary = True
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDb, iValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgPrimary")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Writes the multiplier unchanged to the loop's OutputMult and to the "OutputMult" column,
    ''' with Flush True.
    ''' </summary>
    Public Sub ChangeCO2Multiplier(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDb As String

        Try

            strDb = "OutputMult"
            If bHasHdw Then
                goLoops(iUnit, iLoop).OutputMult = (fValue)
            End If
            SaveDBValue(iUnit, iLoop, strDb, fValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgCO2Multiplier")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Works per unit on objController rather than per loop, and makes no SaveDBValue call. CInt
    ''' rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. Values outside the Integer range
    ''' throw an OverflowException into the Catch.
    ''' </summary>
    Public Sub ChangeGasMixPeriod(ByVal iUnit As Integer, ByVal fValue As Double)
        Dim strDb As String

        Try

            strDb = "GasMixPeriod"
            If bHasHdw Then
                objController(iUnit).GasMixPeriod = CInt(fValue)
            End If
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgGasMixPeriod")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Activates or deactivates a loop with the 0/non-zero mapping and passes the caller's Flush
    ''' through. Active decides what GetNumLoops counts and gates the limit reads in the ABS
    ''' setters.
    ''' </summary>
    Public Sub ChangeLoopActive(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer, ByVal Flush As Boolean)
        Dim strDb As String

        strDb = "Active"

        Try

            If bHasHdw Then
                If iValue = False Then
                    goLoops(iUnit, iLoop).Active = False
                Else
                    goLoops(iUnit, iLoop).Active = True
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDb, iValue, Flush)
            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpActive")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets the loop name and saves it under "Loopname", passing Flush through.
    ''' </summary>
    Public Sub ChangeLoopName(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sValue As String, ByVal Flush As Boolean)
        Dim strDb As String

        Try

            strDb = "Loopname"
            If bHasHdw Then
                goLoops(iUnit, iLoop).LpName = sValue
            End If
            SaveDBValue(iUnit, iLoop, strDb, sValue, Flush)
            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLpName")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets the loop's unit string and saves it under "Units" with Flush True.
    ''' </summary>
    Public Sub ChangeLoopUnits(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sValue As String)
        Dim strDb As String
        Dim iLength As Integer
        Dim bTime As Boolean
        Dim bValid As Boolean

        Try

            strDb = "Units"
            If bHasHdw Then
                goLoops(iUnit, iLoop).Units = sValue
            End If
            SaveDBValue(iUnit, iLoop, strDb, sValue, True)
            Exit Try

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgLoopUnits")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Counts the active loops of a unit by checking all 16 slots, 0 to 15. For example, active
    ''' loops 0, 3 and 7 give 3. Without hardware every slot counts as inactive and the result is 0.
    ''' If an exception stops the loop, the return value was never assigned, so the function also
    ''' returns 0.
    ''' </summary>
    Public Function GetNumLoops(ByVal iUnit As Integer) As Integer
        Dim bActive As Boolean
        Dim strDb As String
        Dim i As Integer
        Dim iCount As Integer

        Try
            strDb = "Active"
            i = 0
            iCount = 0
            For i = 0 To 15
                If bHasHdw Then
                    bActive = goLoops(iUnit, i).Active
                Else
                    bActive = False
                End If
                If bActive = True Then
                    iCount = iCount + 1
                End If
            Next
            GetNumLoops = iCount
            Exit Function

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-GetNumLoops")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Saves the given value under "TotalFlowRate", then sets PumpTotalFlowRate on the loop, and
    ''' the loop write is not guarded by bHasHdw. Because the save comes first, a failure on the
    ''' loop object leaves the database already updated.
    ''' </summary>
    Public Sub ChangePumpTotalTo0(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDb As String

        strDb = "TotalFlowRate"

        Try


            SaveDBValue(iUnit, iLoop, strDb, fValue, True)
            goLoops(iUnit, iLoop).PumpTotalFlowRate = fValue

            Exit Sub
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChgPumpTotalTo0")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Initialises working values and returns at once when bHasHdw is False.
    ''' </summary>
    Public Sub TestAlarm(ByVal iunit As Integer)
        Dim bValue, bABSE, bDEVE, bDWE, bBernsteinE, bTimeE As Boolean
        Dim iType As Integer
        Dim TimeTillExcp, TimeTillAlrm, ET As Double
        Dim iOnMode As String
        Dim bABS, bBernstein As Boolean
        Dim sUnits As String
        Dim Start As Double
        Dim bDWAlarm, bTime As Boolean
        Dim AlrmLo, AlrmHi, OnLimit, AutoLimit, ManLimit, TimedLimit, Percent As Double
        Dim iLp As Integer
        Dim Time As Double
        Dim TimeLpEr As Integer
        Dim Temp2 As String
        Dim Temp As Boolean
        Dim bTest As Boolean
        Dim Temp3 As String
        Dim mmSlope As Double
        Dim dSG As Double
        Dim iOffset, iMax As Integer
        Dim iFactor As Integer

        Try

            iLp = 255
            ET = 0
            TimeTillAlrm = 0
            TimeTillExcp = 0
            bTime = True
            If Not bHasHdw Then
                Exit Sub

            End If

        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-TestAlarm")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Reports whether Dir finds any match for sPath, since Dir returns an empty string when
    ''' nothing matches. Dir accepts wildcards, so a pattern such as "*.log" gives True when any
    ''' file matches. With its default attributes, Dir does not match directories or hidden files.
    ''' An error such as an invalid path is reported and returns False.
    ''' </summary>
    Public Function DoesFileExist(ByVal sPath As String) As Boolean
        Dim Temp As String

        DoesFileExist = False
        Try
            Temp = Dir(sPath)
            If Temp = "" Then
                'path does not exist
                Exit Function
            Else

                DoesFileExist = True

            End If
            Exit Function
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-DoesFileExist")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If

        Finally
        End Try

    End Function
    ''' <summary>
    ''' Deletes the file or files matching sPath through Kill, which also accepts wildcards. Returns
    ''' True only when Kill completes. A missing file or an access error raises an exception, which
    ''' is reported and becomes False.
    ''' </summary>
    Public Function DeleteFile(ByVal sPath As String) As Boolean
        DeleteFile = False
        Try
            Kill(sPath)
            DeleteFile = True
            Exit Function
        Catch excep As Exception
            MsgBox(excep.Message & vbCrLf & vbCrLf & excep.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-DeleteFile")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                clsQUAVOVEXEventLogger.LogTargets.LogFile, (excep.Message & excep.StackTrace))
            End If
        Finally
        End Try
    End Function
End Module
