Option Strict Off
Option Explicit On
Module modForms

#Region "Structure"

    ''' <summary>
    ''' Holds one mode's defaults for a single loop type: alarm limits, setpoint and display ranges,
    ''' PID tuning, normalisation and dead band. ChangeToFerm and ChangeToCell read SetHigh, SetLow,
    ''' ABSHigh, ABSLow, PGain, IGain, NormConst and DeadBand from it; the other fields are carried
    ''' but not applied there.
    ''' </summary>
    Public Structure DefSetting
        Dim LoopType As Integer
        Dim ABSHigh As Double
        Dim ABSLow As Double
        Dim DEVHigh As Double
        Dim DEVLow As Double
        Dim SetHigh As Double
        Dim SetLow As Double
        Dim DispHigh As Double
        Dim DispLow As Double
        Dim PGain As Double
        Dim IGain As Double
        Dim DGain As Double
        Dim NormConst As Double
        Dim DeadBand As Double
    End Structure

#End Region

    ''' <summary>
    ''' Both tables are indexed by a loop's LoopType, and a bound of 10 gives entries 0 to 10,
    ''' covering LT_TEMP (0) through LT_FOAM (9). A LoopType outside that range makes a mode switch
    ''' throw and stop at that loop.
    ''' </summary>
    Public CellSettings(10) As DefSetting
    Public FermSettings(10) As DefSetting

#Region "Public Constants"
    ''' <summary>
    ''' Screen identifiers. The groups sit in separate ranges (0 to 12, 15, 20 to 26, 30, 50 to 53),
    ''' so no two codes share a value.
    ''' </summary>
    Public Const ISUMMARY As Integer = 0
    Public Const ICALIBRATION As Integer = 1
    Public Const ICASCADE As Integer = 2
    Public Const ITREND As Integer = 3
    Public Const IPUMP As Integer = 4
    Public Const IALMSUM As Integer = 5
    Public Const IALMSET As Integer = 6
    Public Const IALMCUR As Integer = 7
    Public Const IALMHIS As Integer = 8
    Public Const ISETUP1 As Integer = 9
    Public Const ISETUP2 As Integer = 10
    Public Const IGAUGE As Integer = 11
    Public Const ISTERIL As Integer = 12

    Public Const IHDW As Integer = 20
    Public Const ILPTYPE As Integer = 21
    Public Const ILIMITS As Integer = 22
    Public Const IGAINS As Integer = 23
    Public Const IINPUTS As Integer = 24
    Public Const IOUTPUTS As Integer = 25
    Public Const IGASMIX As Integer = 26

    Public Const ICIP As Integer = 15
    Public Const ICOMMON As Integer = 30

    Public Const ILRGCHARS As Integer = 50
    Public Const ISMLCHARS As Integer = 51
    Public Const INUMBERS As Integer = 52
    Public Const IALMMSG As Integer = 53

#End Region

#Region "Public Variables"
    ''' <summary>
    ''' Declared with no type, so it is Object and can hold any value; members used on it are
    ''' resolved at run time.
    ''' </summary>
    Public CurrentForm

    Public Event notify_geo1(ByVal x As Integer)
#End Region

#Region " Structures and functions for setting the time "

    Private Declare Function SetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME) As Integer

#End Region

#Region " Private-Profile Strings goo "

    ''' <summary>
    ''' The A aliases bind the ANSI entry points, so strings are converted to the system code page
    ''' on the way in and out.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure

    Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)

    Declare Function GetSystemTimeAdjustment Lib "kernel32" (ByRef lpTimeAdjustment As Integer, _
    ByRef lpTimeIncrement As Integer, ByRef lpTimeAdjustmentDisabled As Boolean) As Integer

    Declare Function SetSystemTimeAdjustment Lib "kernel32" (ByVal dwTimeAdjustment As Integer, _
    ByVal bTimeAdjustmentDisabled As Boolean) As Integer

#End Region

#Region "Public Functions"

    Public Sub NotDoneYet()

        MsgBox("This Operation is not implemented at this time.", vbOKOnly, "Message")

    End Sub

    ''' <summary>
    ''' The splash form is held in the global newSp1 for the length of the modal ShowDialog call.
    ''' After it closes, the form is disposed and the reference cleared, so later code finds Nothing
    ''' there. A failure is shown with its stack trace and written to the database log, but only
    ''' once EvLogger exists, which stops an error during early startup from failing a second time.
    ''' </summary>
    Public Sub ShowSplash()

        Try
            newSp1 = New frmSplash
            newSp1.ShowDialog()
            newSp1.Dispose()
            newSp1 = Nothing

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, _
                                   MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                                   "ERROR:ModForms-ShowSplash")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.Database, ex.Message & ex.StackTrace)
        Finally
            ' nop
        End Try

    End Sub

    Public Sub LoadDefaultSettingsFile(ByVal iMode As Integer)
    End Sub

    ''' <summary>
    ''' Sets gsMainDir to the fixed root and guarantees a trailing backslash, so a subfolder or file
    ''' name can be appended directly.
    ''' </summary>
    Public Sub SetMainDirectory()

        Try
            Dim sDummy As String = ""

            sDummy = "C:\DORVONIA"

            ' Mid from position Len returns the last character. For "C:\DORVONIA" that is "O", so a
            ' backslash is added and gsMainDir becomes "C:\DORVONIA\"; a root already ending in a
            ' backslash is kept as it is.
            If Mid(sDummy, Len(sDummy)) <> "\" Then
                sDummy = sDummy + "\"
            End If

            gsMainDir = sDummy
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, _
                                   MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                                   "ERROR:ModForms-SetMainDir")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.Database, ex.Message & ex.StackTrace)
        Finally
            ' nop
        End Try
    End Sub

    ''' <summary>
    ''' Moves one unit to fermentation values by walking all 32 loops of an active controller.
    ''' Setpoint and alarm limits are only tightened, never widened: a high limit is lowered only
    ''' when above the table value, a low limit is raised only when below it, and the setpoint is
    ''' pulled inside the new range. Tuning values are always overwritten and cascading is cleared.
    ''' If anything throws part way, loops already handled keep their new values and OperatingMode
    ''' is left unchanged.
    ''' </summary>
    Public Sub ChangeToFerm(ByVal iUnit As Integer)

        Try
            Dim iLoop As Integer
            Dim iLpType As Integer
            Dim dValue As Double
            Dim dCurValue As Double

            iLoop = 0
            iLpType = 255

            ' When the controller is inactive, no loop is touched and the operating mode stays as
            ' it was.
            If objController(iUnit).Active Then ' first unit
                Do ' loops
                    If goLoops(iUnit, iLoop).Active Then ' check cfg
                        iLpType = goLoops(iUnit, iLoop).LoopType
                        ' now adjust limits, cascade, and tuning
                        dCurValue = goLoops(iUnit, iLoop).SPHighLimit
                        dValue = FermSettings(iLpType).SetHigh
                        If dCurValue > dValue Then
                            ChangeSetHighLimit(iUnit, iLoop, dValue)
                        End If
                        ' dValue still holds SetHigh here, so the setpoint is compared with the
                        ' new high limit. For example, SPHighLimit 50, SetHigh 40 and SetPoint 45
                        ' give a high limit of 40 and a setpoint of 40.
                        dCurValue = goLoops(iUnit, iLoop).SetPoint
                        If dCurValue > dValue Then
                            ' CSng narrows the Double table value to the Single that SetPoint
                            ' holds.
                            goLoops(iUnit, iLoop).SetPoint = CSng(dValue)
                        End If
                        ' The low side mirrors the high side. Continuing the example with SetLow
                        ' 10 and SPLowLimit 5, the low limit rises to 10 while the setpoint of 40
                        ' stays. If a table had SetLow above SetHigh, this later clamp would win
                        ' and leave the setpoint at SetLow.
                        dCurValue = goLoops(iUnit, iLoop).SPLowLimit
                        dValue = FermSettings(iLpType).SetLow
                        If dCurValue < dValue Then
                            ChangeSetLowLimit(iUnit, iLoop, dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).SetPoint
                        If dCurValue < dValue Then
                            goLoops(iUnit, iLoop).SetPoint = CSng(dValue)
                        End If
                        ' Absolute alarm limits follow the same rule: a high limit above ABSHigh
                        ' is lowered to it, a low limit below ABSLow is raised to it, and limits
                        ' already inside are left alone.
                        dCurValue = goLoops(iUnit, iLoop).ABSHighLimit
                        dValue = FermSettings(iLpType).ABSHigh
                        If dCurValue > dValue Then
                            ChangeAlarmABSHighLimit(iUnit, iLoop, dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).ABSLowLimit
                        dValue = FermSettings(iLpType).ABSLow
                        If dCurValue < dValue Then
                            ChangeAlarmABSLowLimit(iUnit, iLoop, dValue)
                        End If
                        ' Unlike the limits, P, I, normalisation and dead band are written
                        ' unconditionally for every active loop.
                        dValue = FermSettings(iLpType).PGain
                        ChangePGain(iUnit, iLoop, dValue)
                        dValue = FermSettings(iLpType).IGain
                        ChangeIGain(iUnit, iLoop, dValue)
                        dValue = FermSettings(iLpType).DGain
                        ' we don't alter the DGain in the current version.
                        dValue = FermSettings(iLpType).NormConst
                        ChangeNormConst(iUnit, iLoop, dValue)
                        dValue = FermSettings(iLpType).DeadBand
                        ChangeDeadBand(iUnit, iLoop, dValue)
                        ' Passing -1 removes any cascade source from the loop, so every active
                        ' loop runs uncascaded after the switch.
                        ChangeCascFrom(iUnit, iLoop, -1)

                    End If
                    ' now next loop
                    iLoop = iLoop + 1
                Loop Until iLoop = 32
                ' Set only after every loop has been adjusted; 1 is the value of IFERM.
                objController(iUnit).OperatingMode = 1
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, _
                                   MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                                   "ERROR:ModForms-ChgToFerm")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.Database, ex.Message & ex.StackTrace)
        Finally
            ' nop
        End Try

    End Sub
    ''' <summary>
    ''' Runs the same sequence as ChangeToFerm but reads CellSettings, and ends by setting
    ''' OperatingMode to 0, the value of ICELL. The same tighten-only limit rules, unconditional
    ''' tuning writes and partial updates on error apply.
    ''' </summary>
    Public Sub ChangeToCell(ByVal iUnit As Integer)

        Try
            Dim iLoop As Integer
            Dim iLpType As Integer
            Dim dValue As Double
            Dim dCurValue As Double

            iLoop = 0
            iLpType = 255

            If objController(iUnit).Active Then ' first unit
                Do ' loops
                    If goLoops(iUnit, iLoop).Active Then ' check cfg
                        iLpType = goLoops(iUnit, iLoop).LoopType
                        ' now adjust limits, cascade, and tuning
                        dCurValue = goLoops(iUnit, iLoop).SPHighLimit
                        dValue = CellSettings(iLpType).SetHigh
                        If dCurValue > dValue Then
                            ChangeSetHighLimit(iUnit, iLoop, dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).SetPoint
                        If dCurValue > dValue Then
                            goLoops(iUnit, iLoop).SetPoint = CSng(dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).SPLowLimit
                        dValue = CellSettings(iLpType).SetLow
                        If dCurValue < dValue Then
                            ChangeSetLowLimit(iUnit, iLoop, dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).SetPoint
                        If dCurValue < dValue Then
                            goLoops(iUnit, iLoop).SetPoint = CSng(dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).ABSHighLimit
                        dValue = CellSettings(iLpType).ABSHigh
                        If dCurValue > dValue Then
                            ChangeAlarmABSHighLimit(iUnit, iLoop, dValue)
                        End If
                        dCurValue = goLoops(iUnit, iLoop).ABSLowLimit
                        dValue = CellSettings(iLpType).ABSLow
                        If dCurValue < dValue Then
                            ChangeAlarmABSLowLimit(iUnit, iLoop, dValue)
                        End If
                        dValue = CellSettings(iLpType).PGain
                        ChangePGain(iUnit, iLoop, dValue)
                        dValue = CellSettings(iLpType).IGain
                        ChangeIGain(iUnit, iLoop, dValue)
                        ' The DGain value is read and then replaced on the next line, so
                        ' derivative gain is not changed here either.
                        dValue = CellSettings(iLpType).DGain
                        dValue = CellSettings(iLpType).NormConst
                        ChangeNormConst(iUnit, iLoop, dValue)
                        dValue = CellSettings(iLpType).DeadBand
                        ChangeDeadBand(iUnit, iLoop, dValue)
                        ChangeCascFrom(iUnit, iLoop, -1)
                    End If
                    ' now next loop
                    iLoop = iLoop + 1
                Loop Until iLoop = 32
                ' set switch mode
                objController(iUnit).OperatingMode = 0
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, _
                                   MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                                   "ERROR:ModForms-ChgToCell")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.Database, ex.Message & ex.StackTrace)
        Finally
            ' nop
        End Try

    End Sub

    ''' <summary>
    ''' End stops the process at once, so form closing handlers and pending cleanup do not run.
    ''' </summary>
    Public Sub EndProgram()

        End

    End Sub

    Private Sub Notes()
        ' User Options
        'UserLoops(), ColdStart(), CellSettings, FermSettings, ShutMask 
        '(for userdefined loops only),  UserDefaults() structure for ExptNo and History#, 
        ' default.nbs file for config information
        ' max # templates for file pathing based on hardware

        ' C:\DORVONIA\RECIPES  Recipe file

        ' C:\DORVONIA\DATA\<ExptNo>\A01\B002965.txt

    End Sub

#End Region

End Module
