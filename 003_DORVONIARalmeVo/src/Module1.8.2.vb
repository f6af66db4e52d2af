Option Strict Off
Option Explicit On

Imports B310CTRL.clsQUAVOVEXEventLogger
Imports B310CTRL
Imports Microsoft.VisualBasic.Strings
Imports System.Management
Partial Module Module1

    '************************************************************************************************************
    '   Function:   myFileCopy  - code updated from Ver. 4.52
    '   Overview:   Copies files for purposes of data logging
    '   Dependencies:   N/A
    '   Deviations: N/A
    '   Inputs: Both input arguments are strings containing the full path of the source and destination.
    '   Outputs:    True if copy succeeds, False if it fails.
    '   Revision History:
    '   20040625 - Added some code to put the file on disc, when the copy has completed.
    '************************************************************************************************************************
    Public Function myFileCopy(ByVal sPath As String, ByVal sDest As String) As Boolean
        ' False is returned if either the copy or the flush throws. False can therefore come back
        ' after the destination file has already been written.
        myFileCopy = False
        Try
            Microsoft.VisualBasic.FileCopy(sPath, sDest)
            Call FlushFileToDisk(sDest)
            myFileCopy = True
        Catch ex As Exception
            ' The message box blocks the calling thread until it is dismissed, and the log entry
            ' is written only after that.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-myFileCopy")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Function

    '*******************************************************************************************************************
    '   Function:    GetLoopSection
    '   Overview:   Gets Loop Section out of a config file
    '   Dependencies:   N/A
    '   Deviations: N/A
    '   Inputs: sUnitSection-String with the contents of the config file, iLoop-Integer indicating which loop section to get
    '   Outputs:    The loop section text, Nothing if the section is not found
    '*******************************************************************************************************************
    Public Function GetLoopSection(ByVal sUnitSection As String, ByVal iLoop As Integer) As String
        Dim inStrLoc, iFound, iEndfound As Integer
        Dim sSearch, sEndSearch As String
        Dim sRtn As String = ""

        Try

            ' Headers always use at least two digits: loop 3 is "[03]" and loop 12 is "[12]".
            If iLoop > 9 Then
                sSearch = "[" & CStr(iLoop) & "]"
            Else
                sSearch = "[0" & CStr(iLoop) & "]"
            End If

            iFound = InStr(sUnitSection, sSearch)
            ' On either not-found path the function exits before the final assignment, so the
            ' caller gets Nothing rather than an empty string.
            If iFound = 0 Then
                MsgBox("Invalid Filename!", vbCritical, "ERROR - Loop Section Not Found") 'Section not found in file, Stop processing.
                Exit Function
            End If

            'Find the end of the loop section "["
            sEndSearch = "["
            inStrLoc = iFound + 1
            ' The section ends at the next "[" after its header. A section with no later "[", such
            ' as the last one in the file, is treated as not found.
            iEndfound = InStr(inStrLoc, sUnitSection, sEndSearch)
            If iEndfound = 0 Then
                'end of section not found
                MsgBox("Invalid Filename!", vbCritical, "ERROR - Loop Section Not Found") 'Section not found in file, Stop processing.
                Exit Function
            End If

            'Strip out the loop section 
            inStrLoc = iFound
            sRtn = Mid(sUnitSection, inStrLoc, iEndfound - iFound)
            ' Skips the four-character header and the two characters after it, normally the line
            ' break. For "[03]\r\nLoopname=TC", character 7 is the "L" of Loopname.
            sRtn = Mid(sRtn, 7)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-GetLoopSection")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

        ' After an exception, sRtn holds whatever was assigned before the failure, which is at
        ' least an empty string.
        GetLoopSection = sRtn
    End Function

    Public Const VERSION As String = "BF115 Rev 05.01.0003"


    ''' <summary>
    ''' Copies unit-wide settings from UnitIni(iUnit) to objController(iUnit), then calls SetBioCmd.
    ''' Errors here are only logged, with no message box, unlike the other methods in this module.
    ''' </summary>
    Public Sub SendUnitIniToDLL(ByVal iUnit As Integer)

        Try
            Dim X As Integer

            With objController(iUnit)

                .MainVersion = VERSION

                .UnitName = UnitIni(iUnit).UnitName
                .MixTotalFlow = UnitIni(iUnit).MixFlow
                .GasMixMode = UnitIni(iUnit).GasMixMode
                .GasMixCycleTime = UnitIni(iUnit).GasMixCycleTime
                .GasMixOffTime = UnitIni(iUnit).GasMixOffTime
                .ControllerMode = UnitIni(iUnit).ControlMode
                ' Any nonzero OITLocked value counts as locked.
                If UnitIni(iUnit).OITLocked = 0 Then
                    .OITLocked = False
                Else
                    .OITLocked = True
                End If

                Call SetBioCmd(iUnit)

            End With

        Catch ex As Exception
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Replaces one value in a loop section of the unit's file and rewrites the whole file. A
    ''' missing section or key ends the sub without any message, after the audit entry has already
    ''' been logged.
    ''' </summary>
    Public Sub SaveDBValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String, ByVal sValue As String, ByVal Flush As Boolean)
        'Sub: SaveDBValue
        'Function: Save QUAVOVEX Database values.
        'Inputs: iUnit-Int, unit to save to. 
        '        iLoop-Int, Loop 1-17.
        '        sSection-String, name of the value to save in the loop section.
        '        sValue-Value to save. Converted to string earlier.

        Dim lSTp1, lStrEnd, iStr2, lSTp2, lEQpos, lSTp4, lStr3End, lSTp3, lSEnd, inEQPos As Long
        Dim iVariableNumber As Integer
        Dim iPwrUp As Integer           'File power cycle number
        Dim sIPVersion As String        'Name of true PSOC version of file
        Dim sOPVersion As String        'Name of spoof PSOC version of file
        Dim SIPSav As String
        Dim iBeginStr As Long           '/* String search begin location */
        Dim iEndStr As Long             '/* String search end location */
        Dim iTemp, idx As Long
        Dim iEnum As Integer
        Dim sFilename As String
        Dim sSearch, sEndSearch As String
        Dim sTempVal As Integer
        Dim s(0 To 10) As String
        Dim s1 As String
        Dim iblen As Long
        Dim sSearchEnd As String = vbCrLf

        Try
            ' Only units up to 2 are saved. Higher numbers return before the audit entry.
            If iUnit > 2 Then Exit Sub

            'Add audit trail.
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.FUNCTION_TRACE, clsQUAVOVEXEventLogger.LogTargets.DORVONIA, "SaveDBValue - " & sSection & " " & sValue & ".")
            End If

            sFilename = "D:\Active\CONTROL" & CStr(iUnit) & ".CFG"

            'Read control file
            s(0) = ReadTextFile(sFilename)

            'Determine loop section and devices to read.
            'Set up the sections to search

            If iLoop > 9 Then
                sSearch = "[" & CStr(iLoop) & "]"
            Else
                sSearch = "[0" & CStr(iLoop) & "]"
            End If

            sEndSearch = "["

            ' Text comparison, so the section header matches regardless of case.
            iBeginStr = InStr(1, s(0), sSearch, CompareMethod.Text)
            If iBeginStr <= 0 Then
                Exit Sub
            End If
            lStrEnd = InStr(CInt(iBeginStr + 1), s(0), sEndSearch, CompareMethod.Text)
            If lStrEnd <= iBeginStr Then
                Exit Sub
            End If

            ' Splits the file into three parts. s(1) is the text before the section, s(10) is the
            ' section up to the next "[", and s(6) runs from that "[" to the end. Only s(10) is
            ' edited before the three are joined again.
            s(10) = Mid(s(0), CInt(iBeginStr), CInt(lStrEnd - iBeginStr))
            s(1) = Mid(s(0), 1, CInt(iBeginStr - 1))
            s(6) = Mid(s(0), CInt(lStrEnd))

            sEndSearch = vbCrLf

            ' The key is matched only where it starts a line and is directly followed by "=";
            ' case is ignored.
            lSTp2 = InStr(1, s(10), vbCrLf & sSection & "=", CompareMethod.Text)
            If lSTp2 <= 0 Then
                Exit Sub
            End If

            lEQpos = InStr(CInt(lSTp2), s(10), "=", CompareMethod.Text)
            If lEQpos <= lSTp2 Then
                Exit Sub
            End If
            lSTp4 = InStr(CInt(lEQpos + 1), s(10), sEndSearch, CompareMethod.Text)
            If lSTp4 <= lEQpos Then
                Exit Sub
            End If

            ' Keeps everything through "=" and everything from the line break on, so only the old
            ' value is swapped. "Setpoint=37.0\r\n" with sValue "38.5" becomes
            ' "Setpoint=38.5\r\n".
            s(2) = Mid(s(10), 1, CInt(lEQpos))
            s(4) = Mid(s(10), CInt(lSTp4))
            s(8) = s(2) & sValue & s(4)

            'Strip out the old data, insert the new data, rewrite it.
            s(9) = s(1) & s(8) & s(6)
            'write file to disc.
            Call WriteTextFile(sFilename, s(9), Flush)

            ' This exit entry is written only when the file was rewritten.
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.FUNCTION_TRACE, clsQUAVOVEXEventLogger.LogTargets.DORVONIA, "Exit SaveDBValue")
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-SaveDBValue")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Sub


End Module
