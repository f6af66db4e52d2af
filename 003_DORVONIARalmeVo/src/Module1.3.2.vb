' Builds and saves a per-unit configuration text file, pulls single key=value entries back out of
' such text, and routes setup-form changes for one loop of one unit into the loop objects and the
' database. SaveConfigFile reads the unit and loop settings from UnitIni, MainIni, goLoops and
' gAlmShut. It composes an INI-style text with a unit header, 16 loop sections and a closing
' [END], then hands it to WriteTextFile. The Change methods share one pattern: when bHasHdw is
' True they first update goLoops(unit, loop), then pass the key and value as text to SaveDBValue.
' Each method catches its own exceptions and reports them by message box and/or EvLogger, which is
' checked for Nothing before use.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.Math
Imports System.Security.Cryptography
Imports B310CTRL
Imports B310CTRL.clsDosINI
Imports System.Management


Partial Module Module1
#Region "Declares"
#End Region

#Region "Config File Functions"
    ''' <summary>
    ''' The whole text is built in memory and written with one call at the end, so an exception
    ''' while composing it writes nothing to sFile.
    ''' </summary>
    Public Sub SaveConfigFile(ByVal sFile As String, ByVal iUnit As Integer, ByVal PrgBar As Windows.Forms.ProgressBar)
        Try
            ' Dir returns an empty string when no file matches, so this block only warns about an
            ' existing file; the exit happens at the second check below.
            If Dir(sFile) = "" Then
            Else
                MsgBox("File Already Exists!!!" & vbCrLf, MsgBoxStyle.Critical, "ERROR:Saving Configuration File")
            End If
        Catch ex As Exception
            ' This first block only logs, with no message box, and then execution carries on into
            ' the second block.
            If EvLogger Is Nothing = False Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        End Try
        Try
            Dim loop1 As Integer = 0
            Dim sInfo As String = ""
            ' Holds the text of each loop section; only indexes 0 to 15 are filled and joined.
            Dim sLoop(20) As String
            Dim UnitNumber As Integer = iUnit
            ' Ends the method before anything is built, so an existing file is never overwritten
            ' here; the user sees this warning in addition to the one above.
            If Dir(sFile) <> "" Then
                Dim result As Integer = MsgBox("Filename Already Exists!!!", MsgBoxStyle.Critical, "ERROR-Saving File")
                Exit Sub
            End If
            'read selected unit
            '[QUAVOVEX]
            '[Unit]
            'UnitName=Unit1
            'UnitType=2
            'ControlMode=2
            'Language=1
            'SampleTime=1
            sInfo = "[QUAVOVEX]" & vbCrLf
            ' Unit-level values come from UnitIni(iUnit), while Language and SampleTime come from
            ' MainIni and are the same whichever unit is saved.
            sInfo &= "[Unit]" & vbCrLf
            sInfo &= "UnitName=" & UnitIni(iUnit).UnitName & vbCrLf
            sInfo &= "UnitType=" & UnitIni(iUnit).UnitType & vbCrLf
            sInfo &= "ControlMode=" & UnitIni(iUnit).ControlMode & vbCrLf
            sInfo &= "Language=" & MainIni.Language & vbCrLf
            sInfo &= "SampleTime=" & MainIni.SampleTime & vbCrLf
            ' The bar starts at zero and advances one step per loop section.
            PrgBar.Value = 0
            ' Exactly 16 sections are written whatever the Active state of each loop; inactive
            ' loops are still saved, with Active=0.
            For loop1 = 0 To 15
                ' Numeric values are joined with &, which formats them with the thread's current
                ' culture.
                PrgBar.PerformStep()
                Dim sLp(31) As String
                'create loop#
                If loop1 > 8 Then
                    sLoop(loop1) = "[Loop" & loop1 + 1 & "]" & vbCrLf
                Else
                    sLoop(loop1) = "[Loop0" & loop1 + 1 & "]" & vbCrLf
                End If
                '; Loop Configuration parameters
                'LoopName
                sLoop(loop1) &= "LoopName=" & goLoops(UnitNumber, loop1).LpName & vbCrLf
                'setpoint
                sLoop(loop1) &= "Setpoint=" & goLoops(UnitNumber, loop1).SetPoint & vbCrLf
                'units
                sLoop(loop1) &= "Units=" & goLoops(UnitNumber, loop1).Units & vbCrLf
                'DispNum
                sLoop(loop1) &= "DispNum=" & goLoops(UnitNumber, loop1).DisplayNumber & vbCrLf

                'Active
                If goLoops(UnitNumber, loop1).Active = True Then
                    ' Boolean properties go to the file as 1 or 0, never True or False; the same
                    ' pattern is used for every flag in this loop.
                    sLoop(loop1) &= "Active=1" & vbCrLf
                Else
                    sLoop(loop1) &= "Active=0" & vbCrLf
                End If
                '+AuxOutAction
                sLoop(loop1) &= "AuxOutAction=" & goLoops(UnitNumber, loop1).AuxOutAction & vbCrLf
                '+AuxOutputDevice
                sLoop(loop1) &= "AuxOutputDevice=" & goLoops(UnitNumber, loop1).AuxOutputDevice & vbCrLf
                '+AuxOutputModule
                sLoop(loop1) &= "AuxOutputModule=" & goLoops(UnitNumber, loop1).AuxOutputModule & vbCrLf
                '+AuxOutType
                sLoop(loop1) &= "AuxOutType=" & goLoops(UnitNumber, loop1).AuxOutType & vbCrLf
                '*/CalFlowRate
                sLoop(loop1) &= "CalFlowRate=" & goLoops(UnitNumber, loop1).PumpCalFlowRate & vbCrLf
                '*/Calibration Span Gain CalSpanGain
                sLoop(loop1) &= "CalSpanGain=" & goLoops(UnitNumber, loop1).CalSpanGain & vbCrLf
                '+CascadeFrom
                sLoop(loop1) &= "CascadeFrom=" & goLoops(UnitNumber, loop1).CascadeFrom & vbCrLf
                '+CascadeEnable
                If goLoops(UnitNumber, loop1).CascadeEnable = True Then
                    ' CascadeEnable and CascadeLinear are written as separate flags next to the
                    ' numeric cascade gain, limits and offset.
                    sLoop(loop1) &= "CascadeEnable=1" & vbCrLf
                Else
                    sLoop(loop1) &= "CascadeEnable=0" & vbCrLf
                End If
                'CascadeGain
                sLoop(loop1) &= "CascadeGain=" & goLoops(UnitNumber, loop1).CascadeGain & vbCrLf
                '+CascadeLinear
                If goLoops(UnitNumber, loop1).CascLinear = True Then
                    sLoop(loop1) &= "CascadeLinear=1" & vbCrLf
                Else
                    sLoop(loop1) &= "CascadeLinear=0" & vbCrLf
                End If
                'CascadeHiLim
                sLoop(loop1) &= "CascadeHiLim=" & goLoops(UnitNumber, loop1).CascadeHiLim & vbCrLf
                'CascadeLoLim
                sLoop(loop1) &= "CascadeLoLim=" & goLoops(UnitNumber, loop1).CascadeLoLim & vbCrLf
                'CascadeOffset
                sLoop(loop1) &= "CascadeOffset=" & goLoops(UnitNumber, loop1).CascadeOffset & vbCrLf
                'ControlMode
                sLoop(loop1) &= "ControlMode=" & goLoops(UnitNumber, loop1).ControlMode & vbCrLf
                '/DeadBand
                sLoop(loop1) &= "DeadBand=" & goLoops(UnitNumber, loop1).DeadBand & vbCrLf
                'DecimalPlaces
                sLoop(loop1) &= "DecimalPlaces=" & goLoops(UnitNumber, loop1).DecimalPlaces & vbCrLf
                'DispHighLimit
                sLoop(loop1) &= "DispHighLimit=" & goLoops(UnitNumber, loop1).DisplayHighLimit & vbCrLf
                'DispLowLimit
                sLoop(loop1) &= "DispLowLimit=" & goLoops(UnitNumber, loop1).DisplayLowLimit & vbCrLf
                '/DGain
                sLoop(loop1) &= "DGain=" & goLoops(UnitNumber, loop1).DGain & vbCrLf
                'EnableCalibration
                If goLoops(UnitNumber, loop1).EnableCalibration = True Then
                    ' EnableCalibration is the same flag that ChangeLpEnableCalibration saves to
                    ' the database as 1 or 0.
                    sLoop(loop1) &= "EnableCalibration=1" & vbCrLf
                Else
                    sLoop(loop1) &= "EnableCalibration=0" & vbCrLf
                End If
                '/IGain
                sLoop(loop1) &= "IGain=" & goLoops(UnitNumber, loop1).IGain & vbCrLf
                '/InputDevice
                sLoop(loop1) &= "InputDevice=" & goLoops(UnitNumber, loop1).InputDevice & vbCrLf
                '/InputModule
                sLoop(loop1) &= "InputModule=" & goLoops(UnitNumber, loop1).InputModule & vbCrLf
                'InputOffset
                sLoop(loop1) &= "InputOffset=" & goLoops(UnitNumber, loop1).InputOffset & vbCrLf
                '/InputType
                sLoop(loop1) &= "InputType=" & goLoops(UnitNumber, loop1).InputType & vbCrLf
                '+LoopType
                sLoop(loop1) &= "LoopType=" & goLoops(UnitNumber, loop1).LoopType & vbCrLf
                'mAmp0To20
                If goLoops(UnitNumber, loop1).mAmp0To20 = True Then
                    sLoop(loop1) &= "mAmp0To20=1" & vbCrLf
                Else
                    ' OutputPercent and RawInput, further down, are always written as 0 rather
                    ' than the loop's live values, so the file carries settings only.
                    sLoop(loop1) &= "mAmp0To20=0" & vbCrLf
                End If
                'NormConst
                sLoop(loop1) &= "NormConst=" & goLoops(UnitNumber, loop1).NormConst & vbCrLf
                '+OutputAction     loop1.OutputAction
                sLoop(loop1) &= "OutputAction=" & goLoops(UnitNumber, loop1).OutputAction & vbCrLf
                '+OutputADevice    loop1.OutputADevice
                sLoop(loop1) &= "OutputADevice=" & goLoops(UnitNumber, loop1).OutputADevice & vbCrLf
                '+OutputBDevice    loop1.OutputBDevice
                sLoop(loop1) &= "OutputBDevice=" & goLoops(UnitNumber, loop1).OutputBDevice & vbCrLf
                '+OutputModuleA    loop1.OutputModuleA
                sLoop(loop1) &= "OutputModuleA=" & goLoops(UnitNumber, loop1).OutputModuleA & vbCrLf
                '+OutputModuleB    loop1.OutputModuleB
                sLoop(loop1) &= "OutputModuleB=" & goLoops(UnitNumber, loop1).OutputModuleB & vbCrLf
                '+OutputMult       loop1.OutputMult
                sLoop(loop1) &= "OutputMult=" & goLoops(UnitNumber, loop1).OutputMult & vbCrLf
                '+OutputTypeA      loop1.OutputTypeA
                sLoop(loop1) &= "OutputTypeA=" & goLoops(UnitNumber, loop1).OutputTypeA & vbCrLf
                '+OutputTypeB      loop1.OutputTypeB
                sLoop(loop1) &= "OutputTypeB=" & goLoops(UnitNumber, loop1).OutputTypeB & vbCrLf
                '+OutputPercent
                sLoop(loop1) &= "OutputPercent=" & 0 & vbCrLf
                'PGain
                sLoop(loop1) &= "PGain=" & goLoops(UnitNumber, loop1).PGain & vbCrLf
                'Primary1
                If goLoops(UnitNumber, loop1).Primary = True Then
                    ' File keys do not always match property names: Primary is saved as Primary1,
                    ' PumpAssign as PumpAsgn, PumpCalFlowRate as CalFlowRate, SPHighLimit as
                    ' SetptHighLimit. Anything reading the file, such as GetString, must use the
                    ' file keys.
                    sLoop(loop1) &= "Primary1=1" & vbCrLf
                Else
                    sLoop(loop1) &= "Primary1=0" & vbCrLf
                End If
                '+PumpAsgn
                sLoop(loop1) &= "PumpAsgn=" & goLoops(UnitNumber, loop1).PumpAssign & vbCrLf
                '+PWMPeriod
                sLoop(loop1) &= "PWMPeriod=" & goLoops(UnitNumber, loop1).PWMPeriod & vbCrLf
                'RawInput
                sLoop(loop1) &= "RawInput=" & 0 & vbCrLf
                'Sensitivity
                sLoop(loop1) &= "Sensitivity=" & goLoops(UnitNumber, loop1).Sensitivity & vbCrLf
                'SetptHighLimit
                sLoop(loop1) &= "SetptHighLimit=" & goLoops(UnitNumber, loop1).SPHighLimit & vbCrLf
                'SetptLowLimit
                sLoop(loop1) &= "SetptLowLimit=" & goLoops(UnitNumber, loop1).SPLowLimit & vbCrLf
                '*\TotalFlowRate
                sLoop(loop1) &= "TotalFlowRate=" & goLoops(UnitNumber, loop1).PumpTotalFlowRate & vbCrLf
                'ZeroStandard
                sLoop(loop1) &= "ZeroStandard=" & goLoops(UnitNumber, loop1).ZeroStandard & vbCrLf
                'ABSLow
                sLoop(loop1) &= "ABSLow=" & goLoops(UnitNumber, loop1).ABSLowLimit & vbCrLf
                'ABSHigh
                sLoop(loop1) &= "ABSHigh=" & goLoops(UnitNumber, loop1).ABSHighLimit & vbCrLf
                'ABSEnable
                If goLoops(UnitNumber, loop1).ABSEnable = True Then
                    ' The ABS and DEV alarm pairs each get an enable flag and an audible flag,
                    ' written independently of each other.
                    sLoop(loop1) &= "ABSEnable=1" & vbCrLf
                Else
                    sLoop(loop1) &= "ABSEnable=0" & vbCrLf
                End If
                'ABSAudible
                If goLoops(UnitNumber, loop1).ABSAudible = True Then
                    sLoop(loop1) &= "ABSAudible=1" & vbCrLf
                Else
                    sLoop(loop1) &= "ABSAudible=0" & vbCrLf
                End If
                'DEVLow
                sLoop(loop1) &= "DEVLow=" & goLoops(UnitNumber, loop1).DEVLowLimit & vbCrLf
                'DEVHigh
                sLoop(loop1) &= "DEVHigh=" & goLoops(UnitNumber, loop1).DEVHighLimit & vbCrLf
                'DEVEnable
                If goLoops(UnitNumber, loop1).DEVEnable = True Then
                    sLoop(loop1) &= "DEVEnable=1" & vbCrLf
                Else
                    sLoop(loop1) &= "DEVEnable=0" & vbCrLf
                End If
                'DEVAudible
                If goLoops(UnitNumber, loop1).DEVAudible = True Then
                    sLoop(loop1) &= "DEVAudible=1" & vbCrLf
                Else
                    sLoop(loop1) &= "DEVAudible=0" & vbCrLf
                End If
                'shutdown
                sLoop(loop1) &= "ShutDown=" & gAlmShut(UnitNumber, loop1) & vbCrLf
            Next

            ' Sections are appended in loop order only after all 16 are complete.
            For loop1 = 0 To 15
                ' Loop sections follow the unit header directly, since the header ends with
                ' SampleTime.
                sInfo &= sLoop(loop1)
            Next
            ' Marks the end of the text; GetString does not look for this marker.
            sInfo &= "[END]" & vbCrLf
            'write string to file
            PrgBar.Value = 100
            ' Passing True makes WriteTextFile call FlushFileToDisk after the writer is closed.
            WriteTextFile(sFile, sInfo, True)
            ' WriteTextFile catches its own errors, so this reset still runs when the write fails.
            PrgBar.Value = 0

        Catch ex As Exception
            ' Exceptions while composing, for example an index outside the bounds of UnitIni,
            ' goLoops or gAlmShut, end up here, before anything is written.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-SaveConfigFile")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Returns the text between "sLabel=" and the next carriage return. Example: for "A=1" CR LF
    ''' "B=2" CR LF and label "B", the first pass reads label "A", jumps to index 6, then reads "B"
    ''' and returns "2". A label that is not found yields "No match", and a stream with no "="
    ''' yields an empty string.
    ''' </summary>
    Public Function GetString(ByVal sStream As String, ByVal sLabel As String) As String
        Dim sLine As String = ""
        Dim asValue As String = ""
        Dim strSearch As String = ""
        Dim strMatch As String = "="
        ' Mid and InStr are 1-based, so scanning starts at the first character.
        Dim index As Integer = 1
        Dim valfound As Integer = 0
        Dim jumpindex As Integer = 0

        Try
            strSearch = sStream
            ' Each pass of the outer loop handles one line: skip leading control characters, read
            ' the label up to "=", then compare.
            While index < Len(strSearch)
                'index points to start of line
                While index < Len(strSearch)
                    ' Carriage returns, line feeds, tabs and Chr(20) at the start of a line are
                    ' skipped, so blank lines and tab indentation do not become part of a label.
                    If (Mid(strSearch, index, 1) = vbCr Or Mid(strSearch, index, 1) = vbLf Or Mid(strSearch, index, 1) = vbTab Or Mid(strSearch, index, 1) = Chr(20)) Then
                        index += 1
                    Else
                        Exit While
                    End If
                End While
                ' Reaching the end while skipping means no further line exists.
                If index >= Len(strSearch) Then Exit While

                'first non control character is start of string. search for "="

                valfound = InStr(index, strSearch, strMatch)

                ' No further "=" means no further key lines remain, so sLine keeps its last value.
                If valfound = 0 Then Exit While

                'get label. note: should remove spaces
                sLine = Mid(strSearch, index, CInt(valfound) - index)

                ' The comparison is exact, so spaces and letter case in the label must match. When
                ' a label occurs more than once, the first matching occurrence wins because the
                ' scan stops there.
                If sLine = sLabel Then
                    ' we have a match so get the value up to the end of the line
                    index = valfound + 1
                    ' The value runs up to the next carriage return, so a matched line is expected
                    ' to end with CR.
                    valfound = InStr(index, strSearch, vbCr)
                    sLine = Mid(strSearch, index, CInt(valfound) - index)
                    'exit out of loop
                    Exit While
                Else
                    sLine = "No match"
                End If
                ' On a mismatch the scan resumes from the "=" just found rather than from the
                ' start of the line.
                index = valfound
                ' The next line starts two characters past the CR, which assumes CR LF pairs: a CR
                ' at 4 puts index at 6.
                jumpindex = InStr(index + 1, strSearch, vbCr)
                If jumpindex = 0 Then
                    'no more line ends
                    Exit While
                Else
                    'cr found
                    index = jumpindex + 2
                End If
            End While
        Catch ex As Exception
            ' After an error the function still returns whatever sLine held at that moment.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-GetString")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
        Return sLine
    End Function
    'Reads a text file
    Public Function ReadTextFile(ByVal sPath As String) As String
        Try
            ' These two fixed paths are never opened; an empty string is returned. WriteTextFile
            ' skips the same two paths.
            If sPath = "D:\Active\CONTROL3.CFG" Or sPath = "D:\Active\CalibrationBackup3.dat" Then
                ReadTextFile = ""
            Else
                Dim oReader As StreamReader
                ' The whole file is read into one string, which is the form GetString scans.
                oReader = New StreamReader(sPath)
                ReadTextFile = oReader.ReadToEnd
                oReader.Close()
            End If
        Catch ex As Exception
            ' When the read fails nothing is assigned, so the function returns Nothing rather than
            ' an empty string.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ReadTextFile")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Function

    'Writes a text file
    Public Sub WriteTextFile(ByVal sPath As String, ByVal sValue As String, ByVal Flush As Boolean)
        Try
            ' The same two fixed paths are silently skipped, so neither helper ever touches them.
            If sPath = "D:\Active\CONTROL3.CFG" Or sPath = "D:\Active\CalibrationBackup3.dat" Then
                Exit Sub
            End If

            Dim sWriter As StreamWriter
            ' This constructor creates the file or replaces its whole content; nothing is
            ' appended.
            sWriter = New StreamWriter(sPath)
            sWriter.Write(sValue)
            ' The writer is closed before FlushFileToDisk is called, so its buffered text has
            ' already been handed to the file when the flush is requested.
            sWriter.Close()
            If Flush = True Then FlushFileToDisk(sPath)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-WriteTextFile")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
#End Region
#Region "Case Statements for Setup Form Functions"
    ''' <summary>
    ''' Thin wrapper around ChangeSetPoint, which catches its own errors, so this handler only sees
    ''' exceptions that escape it.
    ''' </summary>
    Public Sub ChangePumpSetPoint(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Try
            ChangeSetPoint(iUnit, iLoop, fValue)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPumpSetPoint")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Forwards to ChangeLoopName with True as its last argument; this method adds only its own
    ''' error handling.
    ''' </summary>
    Public Sub ChangePumpLoopName(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sValue As String)
        Try
            ChangeLoopName(iUnit, iLoop, sValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPumpSetPoint")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The key "PumpAsgn" is the same name SaveConfigFile uses for this value in the file.
    ''' </summary>
    Public Sub ChangePumpAsgn(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim GetKey As String = "PumpAsgn"
        Try
            ' Unit, loop, Key field name, value, UpdateDB
            If bHasHdw = True Then goLoops(iUnit, iLoop).PumpAssign = iValue
            SaveDBValue(iUnit, iLoop, GetKey, CStr(iValue), True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPumpAsgn")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Public Sub ChangeSetPoint(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        ' CSng rounds to single precision before the value widens back to Double. For example, 0.1
        ' becomes 0.100000001490116, so the database receives that text even when bHasHdw is
        ' False.
        Dim fVal As Double = CSng(fValue)
        Dim GetKey As String = "Setpoint"
        Try
            If bHasHdw = True Then
                goLoops(iUnit, iLoop).SetPoint = CType(fValue, Single)
                ' Reads the value back from the loop object, so the saved text is exactly what the
                ' loop now holds.
                fVal = goLoops(iUnit, iLoop).SetPoint
            End If
            SaveDBValue(iUnit, iLoop, GetKey, CStr(fVal), True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgSetPoint")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Thin wrapper around ChangeControlMode, which handles its own errors.
    ''' </summary>
    Public Sub ChangePumpControlMode(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Try
            ChangeControlMode(iUnit, iLoop, iValue)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPumpControlMode")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Public Sub ChangeControlMode(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim ana As Double
        Dim Cct As Integer
        Dim gain As Double
        Dim GetKey As String
        Try
            GetKey = "ControlMode"
            ' The integer is cast to clsB310Loop.ContMode with no range check, and the raw
            ' integer, not the enum name, is saved to the database.
            If bHasHdw = True Then goLoops(iUnit, iLoop).ControlMode = CType(iValue, clsB310Loop.ContMode)
            SaveDBValue(iUnit, iLoop, GetKey, CStr(iValue), True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgControlMode")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Public Sub ChangeLpEnableCalibration(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim GetKey As String
        Try
            GetKey = "EnableCalibration"
            If bHasHdw = True Then
                ' With hardware present, any positive value becomes 1 and anything else 0: iValue
                ' = 5 saves "1" and -2 saves "0". Without hardware the raw value is saved
                ' unchanged, so 5 stays "5".
                If iValue > 0 Then
                    goLoops(iUnit, iLoop).EnableCalibration = True
                    iValue = 1
                Else
                    goLoops(iUnit, iLoop).EnableCalibration = False
                    iValue = 0
                End If
            End If

            SaveDBValue(iUnit, iLoop, GetKey, CStr(iValue), True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgLpEnableCalib")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Public Sub ChangePGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim GetKey As String = "PGain"
        Try
            ' The loop receives a Single, but the database receives the full Double as text. For
            ' example, 0.1 is saved as "0.1" while the loop holds the Single nearest to it, unlike
            ' ChangeSetPoint, which saves the rounded value.
            If bHasHdw = True Then goLoops(iUnit, iLoop).PGain = CType(fValue, Single)
            SaveDBValue(iUnit, iLoop, GetKey, CStr(fValue), True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPGain")
            If (EvLogger Is Nothing = False) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.QUAVOVEXError, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub
#End Region

End Module
