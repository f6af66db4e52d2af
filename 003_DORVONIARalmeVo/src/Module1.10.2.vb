Imports System.IO.Ports
Imports B310CTRL.clsNBSUnit
Imports B310CTRL.clsNBSLogger
Imports B310CTRL.clsNBSEventLogger
Imports B310CTRL.clsSaveLoggerConfig
Imports B310CTRL.clsRemoteMcServer
Imports B310CTRL.clsRcClient
Imports B310CTRL.clsNbsWebService
Imports B310CTRL.clsNbsEventMonitor
Imports B310CTRL.clsNbsCpuBoard
Imports B310CTRL.clsLoggerTypes
Imports B310CTRL.basB310Utils
Imports B310CTRL.basGlobals
Partial Module Module1

    Public Sub ChangeTrendSettings(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iPosition As Integer)
        'Purpose:	Change trend settings
        'Inputs:	iLoop - loop number
        '           iPosition - trend position (far left is bottom of screen, far right is top of screen        
        'Outputs:   none
        'Notes:
        '09/20/03   added new trend settings requirements

        Dim sPropertyValue(), sPropertyName() As String

        Try
            ReDim sPropertyName(5)
            ReDim sPropertyValue(5)
            sPropertyName(0) = "TrendPosition"
            sPropertyName(1) = "TrendColor"
            sPropertyName(2) = "TrendHigh"
            sPropertyName(3) = "TrendLow"
            sPropertyName(4) = "TrendSampleRate"

            ' Both -1 and 255 store "255" as the position. Only TrendPosition is written, so the
            ' other settings and the loop's limits stay as they were.
            If iPosition = -1 Or iPosition = 255 Then
                SaveDBValue(iUnit, iLoop, sPropertyName(0), "255", True)
                Exit Sub
            End If

            ' The loop's in-memory limits are set before any save, so they change even if a later
            ' save fails.
            goLoops(iUnit, iLoop).TrendHighLimit = gobjLogger.TrendSettings(iUnit, iPosition)
            goLoops(iUnit, iLoop).TrendLowLimit = gobjLogger.TrendSettings.DisplayLow(iUnit, iPosition)

            sPropertyValue(0) = CStr(iPosition)
            ' The color is stored as its KnownColor number. A color that is not a known color
            ' gives 0.
            sPropertyValue(1) = CStr(CInt(gobjLogger.TrendSettings.DisplayColor(iUnit, iPosition).ToKnownColor))
            sPropertyValue(2) = CStr(gobjLogger.TrendSettings(iUnit, iPosition))
            sPropertyValue(3) = CStr(gobjLogger.TrendSettings.DisplayLow(iUnit, iPosition))
            sPropertyValue(4) = CStr(gobjLogger.TrendSettings.SampleRate(iUnit, iPosition))

            ' Only the final save passes True, as the early-exit save does, so keep the sample
            ' rate last.
            SaveDBValue(iUnit, iLoop, sPropertyName(0), sPropertyValue(0), False)
            SaveDBValue(iUnit, iLoop, sPropertyName(1), sPropertyValue(1), False)
            SaveDBValue(iUnit, iLoop, sPropertyName(2), sPropertyValue(2), False)
            SaveDBValue(iUnit, iLoop, sPropertyName(3), sPropertyValue(3), False)
            SaveDBValue(iUnit, iLoop, sPropertyName(4), sPropertyValue(4), True)
        Catch ex As Exception
            ' Values saved before the failure are kept; nothing is rolled back.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-ChangeTrendSettings")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(B310CTRL.clsNBSEventLogger.LogType.ERROR, LogTargets.LogFile, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Function isProcessRunning() As Boolean
        'Purpose:	Check if this process is already running. If so only first process is allowed to run.
        'Inputs:	Nothing
        'Outputs:	False - if it is first instance of process to be run
        '           True - if application is already running
        Dim blnAllowProcess As Boolean = False
        Dim sModuleFile As String
        Dim myModuleName As String
        Dim myProcesses() As Process

        'get the process
        sModuleFile = Process.GetCurrentProcess().MainModule.ModuleName
        'retrieves the module name without the file extension and places it in myModuleName
        myModuleName = System.IO.Path.GetFileNameWithoutExtension(sModuleFile)
        'use that Process name to retrieve the myProcesses
        myProcesses = Process.GetProcessesByName(myModuleName)
        ' The list includes this process, so more than one means another copy with the same file
        ' name is running.
        If myProcesses.Length > 1 Then
            blnAllowProcess = True
        End If
        Return blnAllowProcess
    End Function
End Module
