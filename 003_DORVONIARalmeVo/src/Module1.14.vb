Option Strict Off
Option Explicit On
Imports System.Management
Imports System.Collections.Generic


Partial Module Module1


    ''' <summary>
    ''' Rebuilds the unit's active config in the default file's line order. Each line is kept from
    ''' the active file when its key matches, and taken from the default file when it does not.
    ''' Returns nothing; the only signs of a repair are the rewritten file and a one-time message
    ''' box.
    ''' </summary>
    Public Sub ValidateConfigFile(ByVal iUnit As Integer)
        'This function is to check and double check config file validity
        'and force the inclusion of new variables and parameter sets 
        ' back to the original
        Dim strActive As String
        Dim strDefault As String

        Dim strAItem As String 'current item we are reading from Active file
        Dim strDItem As String
        Dim sngIndex As Integer

        Dim sthActive As IO.StreamReader = Nothing
        Dim sthDefault As IO.StreamReader = Nothing
        Dim lstActive As New List(Of String)
        Dim iASect As Integer = 0
        Dim iFound As Integer
        Dim sthOut As IO.StreamWriter

        Dim strTemp As String

        Dim bGood As Boolean = True

        ' The unit number goes straight into the file name, so unit 2 reads and rewrites
        ' "D:\Active\CONTROL2.CFG".
        strActive = "D:\Active\CONTROL" & iUnit & ".CFG"
        strDefault = gsDefFile

        Try
        'Open the active and default files for reading
        sthActive = New IO.StreamReader(strActive)
        sthDefault = New IO.StreamReader(strDefault)

        strTemp = ""
        ' The active file is read up to its end or first blank line into lstActive. Default lines
        ' drive the loop, and each one is looked up in the matching active section, after the
        ' last line kept.
        strDItem = sthDefault.ReadLine()

        strAItem = sthActive.ReadLine()
        While strAItem <> ""
            lstActive.Add(strAItem)
            strAItem = sthActive.ReadLine()
        End While
        ' ReadLine returns Nothing at end of file, and VB treats Nothing as equal to "". The walk
        ' therefore stops at the end of the default file or at its first blank line. Active
        ' lines that no default line matched are not written back.
        While strDItem <> ""
            ' When the active file is empty (or starts with a blank line), every default line
            ' is copied as-is and flagged as a replacement.
            If lstActive.Count = 0 Then
                strTemp &= strDItem & vbCrLf
                bGood = False
            Else
                'see if the strAItem matches the strDItem
                sngIndex = InStr(strDItem, "=")

                ' A default line with no "=" is treated as a section header only if "]" appears
                ' after its first character. A line with neither is dropped from the output
                ' entirely.
                If sngIndex = 0 Then
                    'See if the string contains an end of section
                    sngIndex = InStr(strDItem, "]")
                    If sngIndex > 1 Then
                        ' Compares up to and including the "]", so "[PID]" matches an active
                        ' "[PID]" line regardless of anything after the bracket.
                        iFound = FindActiveLine(lstActive, Left(strDItem, sngIndex), 0, False)
                        If iFound >= 0 Then
                            'Just save the found value
                            strTemp &= lstActive(iFound) & vbCrLf
                            iASect = iFound + 1
                        Else
                            strTemp &= strDItem & vbCrLf
                            iASect = lstActive.Count
                            bGood = False
                        End If
                    End If
                Else
                    ' The prefix includes the "=", so "Gain=" will not match "GainHi=5". Example:
                    ' default "A=1","B=2" against active "B=5". No "A=" line follows in the section,
                    ' so "A=1" is written. Next, "B=" is found and "B=5" is kept. The search goes on
                    ' after the line kept, so a key that a section holds twice (Dispnum) keeps both.
                    iFound = FindActiveLine(lstActive, Left(strDItem, sngIndex), iASect, True)
                    If iFound >= 0 Then
                        'Save the existing item
                        strTemp &= lstActive(iFound) & vbCrLf
                        iASect = iFound + 1
                    Else
                        strTemp &= strDItem & vbCrLf
                        bGood = False
                    End If
                End If
            End If
            strDItem = sthDefault.ReadLine()
        End While

        Finally
        ' Both readers must be closed before the active file is deleted and reopened for writing.
        If sthActive IsNot Nothing Then sthActive.Close()
        If sthDefault IsNot Nothing Then sthDefault.Close()
        End Try

        'Delete the active file
        DeleteFile(strActive)

        'Write out the current config file
        sthOut = New IO.StreamWriter(strActive)
        ' The whole rebuilt text is written even when nothing was replaced.
        sthOut.Write(strTemp)
        sthOut.Flush()
        sthOut.Close()

        ' Shown only when a default was substituted and no earlier call in this run has already
        ' shown it.
        If Not bGood And Not MsgFlag Then
            MsgBox("Portions of the config file were not valid and may have been replaced by defaults.", 64, "Configuration Validation")
            MsgFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the first line from iStart that begins with strPrefix, or -1. When
    ''' bInSection is set, the search stops at the next section header.
    ''' </summary>
    Private Function FindActiveLine(ByVal lstLines As List(Of String), ByVal strPrefix As String, _
        ByVal iStart As Integer, ByVal bInSection As Boolean) As Integer
        Dim ii As Integer
        For ii = iStart To lstLines.Count - 1
            If Left(lstLines(ii), Len(strPrefix)) = strPrefix Then Return ii
            If bInSection AndAlso InStr(lstLines(ii), "=") = 0 AndAlso InStr(lstLines(ii), "]") > 1 Then Exit For
        Next ii
        Return -1
    End Function

    ''' <summary>
    ''' Scans every unit (0 to 3) and loop slot (0 to 31) in goLoops. Only air/CO2, agitation,
    ''' load-level and pH loops that sit in maintenance mode are switched to ON. Loops of other
    ''' types, or in other modes, are left untouched.
    ''' </summary>
    Public Sub SetNormalMode()
        ' Sets loops back to on (normal) mode if they are in override/maint mode
        Dim ii As Integer
        Dim jj As Integer
        Dim l_LpType As B310CTRL.clsB310Loop.LpType
        For ii = 0 To 3
            For jj = 0 To 31
                l_LpType = goLoops(ii, jj).LoopType
                If l_LpType = B310CTRL.clsB310Loop.LpType.LT_GAS _
                    Or l_LpType = B310CTRL.clsB310Loop.LpType.LT_AGIT _
                    Or l_LpType = B310CTRL.clsB310Loop.LpType.LT_LEVEL _
                    Or l_LpType = B310CTRL.clsB310Loop.LpType.LT_PH Then
                    If goLoops(ii, jj).ControlMode = B310CTRL.clsB310Loop.ContMode.CM_MANUAL Then
                        ChangeControlMode(ii, jj, B310CTRL.clsB310Loop.ContMode.CM_ON)
                    End If
                End If
            Next jj
        Next ii
    End Sub

    ''' <summary>
    ''' Shows the keypad form modally and logs the typed user in through gSecurityObj. It then sets
    ''' CurrentPrivilegeLevel and the main-button state from the result.
    ''' </summary>
    Public Sub DoLogonDialog()
        Dim frmLogon As frmkbd
        Dim l_objUserInfo As clsUserInfo
        Dim sUserName As String
        Dim sPassword As String
        Try

            frmLogon = New frmkbd
            ' Keeping the form hidden before ShowDialog means it first appears through the modal
            ' call.
            frmLogon.Visible = False 'Do not show it

            ' Logon must be set before ShowDialog so the form opens in logon mode.
            frmLogon.Logon = True 'This will allow use of numeric keypad
            frmLogon.ShowDialog()

            If frmLogon.Cancel Then
                MsgBox("Logon canceled - No User Logged On", MsgBoxStyle.OkOnly, "Security System")
                ' Cancel and failed logon both set the privilege level to 100. Only the
                ' failed-logon path also disables the main buttons; cancel leaves them as they
                ' were.
                CurrentPrivilegeLevel = 100
                frmLogon.Dispose()
                Exit Sub
            End If

            sUserName = frmLogon.txtResult.Text
            sPassword = frmLogon.Password

            'Log on
            l_objUserInfo = gSecurityObj.Logon(sUserName, sPassword)

            If l_objUserInfo Is Nothing Then
                MsgBox("Incorrect Username or Password - Logon Failed", MsgBoxStyle.OkOnly, "Security System")
                CurrentPrivilegeLevel = 100
                MainForm.SetMainButtonEnable(False)
            Else
                ' On success the privilege level comes from the returned user object and the main
                ' buttons are enabled.
                CurrentPrivilegeLevel = l_objUserInfo.PrivilegeLevel
                MainForm.SetMainButtonEnable(True)
            End If

            ' Reached only on the success and failure paths, not after cancel.
            frmLogon.Dispose()

        Catch ex As System.Exception
            MsgBox("Logon Failed - No User Logged On" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Security System")
            CurrentPrivilegeLevel = 100
            MainForm.SetMainButtonEnable(False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the type of the lowest-numbered unit (0 to 3) whose UnitIni type is zero or greater.
    ''' Returns -1 when all four are negative.
    ''' </summary>
    Public Function GetCurrentUnitType() As Integer
        'Returns the Unit type for running unit assuming only one unit is running
        'Look at each unit for the type configured in the ini file
        If UnitIni(0).UnitType >= 0 Then
            Return UnitIni(0).UnitType
        ElseIf UnitIni(1).UnitType >= 0 Then
            Return UnitIni(1).UnitType
        ElseIf UnitIni(2).UnitType >= 0 Then
            Return UnitIni(2).UnitType
        ElseIf UnitIni(3).UnitType >= 0 Then
            Return UnitIni(3).UnitType
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Looks up one item in one section of the unit's calibration backup file. Every miss returns
    ''' "": no file, no section, an empty section, or no item. Callers cannot tell a missing item
    ''' from a blank one.
    ''' </summary>
    Public Function GetCalibrationItem(ByVal Unit As Integer, _
        ByVal Section As String, _
        ByVal Item As String) As String

        Dim iSect As Integer
        Dim strTempFile As String
        Dim tmpSect As String
        Dim strIniFile As String
        Dim tmpString As String
        Dim tmpLen As Integer
        Dim tmpStr As String
        Dim tmpL As Integer

        strIniFile = "D:\Active\CalibrationBackup" & Unit & ".dat"
        'Return empty string if file not found
        If Not IO.File.Exists(strIniFile) Then
            Return ""
        End If

        ' The whole file is read into one string, and the section is located with a plain
        ' substring search for "[Section]".
        strTempFile = ReadTextFile(strIniFile)
        tmpSect = "[" & Section & "]"

        iSect = InStr(strTempFile, tmpSect)
        If iSect = 0 Then
            Return "" 'No section found - return empty string
        End If

        ' The section body starts two characters after the header, skipping the line break that
        ' follows it. It is cut at the next "[", so the item search stays inside this section.
        tmpLen = Len(strTempFile) - (iSect + Len(tmpSect) + 2) 'End of string
        If tmpLen > 0 Then
            tmpString = Mid(strTempFile, iSect + Len(tmpSect) + 2, tmpLen)
        Else
            Return ""  'No data - empty string
        End If

        tmpL = InStr(tmpString, "[")
        ' A "[" as the very first body character means the section has no items.
        If tmpL = 1 Then
            Return ""
        ElseIf tmpL > 1 Then   'Found new section within string
            tmpString = Left(tmpString, tmpL - 1)
        End If

        tmpStr = GetString(tmpString, Item)

        ' GetString signals a missing key with the literal text "No match", which is mapped to ""
        ' here.
        If tmpStr <> "No match" Then
            Return tmpStr
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Inserts or replaces "Item=NewValue" in the given section of the unit's calibration backup
    ''' file, creating the file and the section if needed. The file is rebuilt as strBeg &amp;
    ''' strMid &amp; strEnd and fully rewritten on every call.
    ''' </summary>
    Public Sub SaveCalibrationValue( _
        ByVal Unit As Integer, _
        ByVal Section As String, _
        ByVal Item As String, _
        ByVal NewValue As String)

        Try
            Dim strInput As String
            Dim intCount As Integer
            Dim intIndex As Integer
            Dim New2 As String
            Dim strTempFile As String
            Dim tmpSect As String
            Dim strIniFile As String
            Dim tmpString As String
            Dim tmpStr As Object
            Dim strBeg As String
            Dim strMid As String
            Dim strOut As String
            Dim strEnd As String
            Dim strTemp As String

            strInput = ""
            intCount = 0
            New2 = ""
            intIndex = 0
            tmpStr = ""
            strTemp = ""
            strBeg = ""
            strEnd = ""
            strOut = ""

            strIniFile = "D:\Active\CalibrationBackup" & Unit & ".dat"
            ' An empty file is created first so that ReadTextFile always has something to read.
            If Not IO.File.Exists(strIniFile) Then
                Dim objWrite As IO.StreamWriter = IO.File.CreateText(strIniFile)
                objWrite.Close()
            End If

            strTempFile = ReadTextFile(strIniFile)
            tmpSect = "[" & Section & "]"

            intCount = InStr(strTempFile, tmpSect)


            If intCount = 0 Then ' If the section is not present, add it
                ' A missing section is appended with a line break on each side. intCount is then
                ' set one past the end, so the "[" search below returns 0 and the item is appended
                ' right after the new header.
                strTempFile = strTempFile & vbCrLf & tmpSect & vbCrLf
                intCount = Len(strTempFile) + 1
            Else
                ' Otherwise intCount points at the first character after the header and its
                ' two-character line break.
                intCount = intCount + Len(tmpSect) + 2
            End If

            'First check to see if we are at a section

            intIndex = InStr(intCount, strTempFile, "[")

            ' A "[" right at the body start means the section is empty. The new item is inserted
            ' before the next section's header.
            If intIndex = intCount Then
                strBeg = Left(strTempFile, intIndex - 1)
                strEnd = Right(strTempFile, Len(strTempFile) - intIndex + 1)
            ElseIf intIndex = 0 Then
                ' No section follows, see if the tag is present
                'by searching for the = sign
                tmpStr = Item & "="

                ' With no later section, the item is searched for from the section body to the end
                ' of the file.
                intIndex = InStr(intCount, strTempFile, tmpStr)

                If intIndex = 0 Then 'Not present in the file

                    ' Not found: the item is appended at the end of the file.
                    strBeg = strTempFile
                    strEnd = ""
                Else
                    ' Found: everything before the old line is kept, and the old line plus its
                    ' line break is dropped. Example: "[C]\r\nA=1\r\nB=2\r\n" (15 chars) with Item
                    ' A gives intCount=6 and a match at 6. The line break is found at 9, so strEnd
                    ' is the last 15-9-1=5 chars ("B=2\r\n"). The result is
                    ' "[C]\r\nA=9\r\nB=2\r\n" for NewValue 9.
                    strBeg = Left(strTempFile, intIndex - 1)

                    intIndex = InStr(intIndex, strTempFile, vbCrLf)
                    If intIndex = 0 Then
                        strEnd = ""
                    ElseIf intIndex < Len(strTempFile) - 1 Then
                        strEnd = Right(strTempFile, Len(strTempFile) - intIndex - 1)
                    End If
                End If
            Else
                ' Another section follows, the tag must be found before it
                tmpStr = Item & "="

                intCount = InStr(intCount, strTempFile, tmpStr)

                ' A match at or beyond the next "[" belongs to a later section. It is ignored, and
                ' the item is inserted just before that next section.
                If intCount = 0 Or intCount >= intIndex Then 'Not present in this section
                    strBeg = Left(strTempFile, intIndex - 1)
                    strEnd = Right(strTempFile, Len(strTempFile) - intIndex + 1)
                Else
                    strBeg = Left(strTempFile, intCount - 1)

                    intIndex = InStr(intCount, strTempFile, vbCrLf)
                    If intIndex = 0 Then
                        strEnd = ""
                    ElseIf intIndex < Len(strTempFile) - 1 Then
                        strEnd = Right(strTempFile, Len(strTempFile) - intIndex - 1)
                    End If
                End If
            End If

            ' The new line always ends with a line break, so text joined after it starts on its
            ' own line.
            strMid = Item & "=" & NewValue & vbCrLf

            strTemp = strBeg & strMid & strEnd

            WriteTextFile(strIniFile, strTemp, True)

        Catch ex As Exception
            ' Errors are reported in a message box and are never rethrown. Callers continue as if
            ' the save had succeeded.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-SaveINIValue")
            ' The event log entry is written only when a logger exists.
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Copies the TMFC calibration keys and DOAgitCascLinearity from the unit's control config into
    ''' the CONTROLLER section of its backup file. Each key costs a full read and rewrite of the
    ''' backup file.
    ''' </summary>
    Private Sub CopyTMFCCalToBackup(ByVal Unit As Integer)
        Dim i As Integer
        Dim StrSys As String
        Dim strNewVal As String
        Dim tmpStr As String
        Dim tmpStart As String

        StrSys = "CONTROL" & Unit & ".CFG"
        tmpStart = LoadIniFile("D:\Active\" & StrSys)

        ' Index 0 uses the text "Ovl" and indices 1 to 4 use their digit. This gives keys such as
        ' "TMFCOvlOffset" and "TMFC3CalGain", three keys for each of the five indices.
        For i = 0 To 4
            If i = 0 Then
                tmpStr = "Ovl"
            Else
                tmpStr = CStr(i)
            End If
            ' tmpStart was loaded once before the loop. Saves made during the loop do not change
            ' the values read from it.
            strNewVal = GetString(tmpStart, "TMFC" & tmpStr & "Offset")
            SaveCalibrationValue(Unit, "CONTROLLER", "TMFC" & tmpStr & "Offset", strNewVal)

            strNewVal = GetString(tmpStart, "TMFC" & tmpStr & "ZeroStd")
            SaveCalibrationValue(Unit, "CONTROLLER", "TMFC" & tmpStr & "ZeroStd", strNewVal)

            strNewVal = GetString(tmpStart, "TMFC" & tmpStr & "CalGain")
            SaveCalibrationValue(Unit, "CONTROLLER", "TMFC" & tmpStr & "CalGain", strNewVal)

        Next i

        strNewVal = GetString(tmpStart, "DOAgitCascLinearity")
        ' A non-numeric linearity is replaced by "0.5" in the control config as well. Config and
        ' backup then hold the same value.
        If Not IsNumeric(strNewVal) Then
            strNewVal = "0.5"
            SaveControlIniValue(Unit, "DOAgitCascLinearity", strNewVal)
        End If

        SaveCalibrationValue(Unit, "CONTROLLER", "DOAgitCascLinearity", strNewVal)
    End Sub

    ''' <summary>
    ''' Runs only for units whose UnitIni type is 2. It copies nine CONTROLLER settings from the
    ''' control config into the backup unchanged, including "No match" if GetString returns it.
    ''' </summary>
    Private Sub CopyBF510ToBackup(ByVal Unit As Integer)

        Dim StrSys As String
        Dim strNewVal As String
        Dim tmpStart As String

        If UnitIni(Unit).UnitType <> 2 Then Exit Sub

        StrSys = "CONTROL" & Unit & ".CFG"
        tmpStart = LoadIniFile("D:\Active\" & StrSys)

        strNewVal = GetString(tmpStart, "PressureControl")
        SaveCalibrationValue(Unit, "CONTROLLER", "PressureControl", strNewVal)

        strNewVal = GetString(tmpStart, "MagneticDrive")
        SaveCalibrationValue(Unit, "CONTROLLER", "MagneticDrive", strNewVal)

        strNewVal = GetString(tmpStart, "CoolingMode")
        SaveCalibrationValue(Unit, "CONTROLLER", "CoolingMode", strNewVal)

        strNewVal = GetString(tmpStart, "FermOverlay")
        SaveCalibrationValue(Unit, "CONTROLLER", "FermOverlay", strNewVal)

        strNewVal = GetString(tmpStart, "ExhaustCondenser")
        SaveCalibrationValue(Unit, "CONTROLLER", "ExhaustCondenser", strNewVal)

        strNewVal = GetString(tmpStart, "OverlayMix")
        SaveCalibrationValue(Unit, "CONTROLLER", "OverlayMix", strNewVal)

        strNewVal = GetString(tmpStart, "OverlayTMFC")
        SaveCalibrationValue(Unit, "CONTROLLER", "OverlayTMFC", strNewVal)

        strNewVal = GetString(tmpStart, "VesselSize")
        SaveCalibrationValue(Unit, "CONTROLLER", "VesselSize", strNewVal)

        strNewVal = GetString(tmpStart, "ControlMode")
        SaveCalibrationValue(Unit, "CONTROLLER", "ControlMode", strNewVal)

    End Sub

    ''' <summary>
    ''' Backs up six calibration values from every loop slot (0 to 31) whose name is exactly "Agit".
    ''' The loop name is used as the backup section name.
    ''' </summary>
    Private Sub CopyAgitCalToBackup(ByVal Unit As Integer)

        Dim i As Integer
        Dim strTemp As String
        Dim strName As String

        For i = 0 To 31
            strName = GetDBValue(Unit, i, "Loopname")

            If StrComp(strName, "Agit") = 0 Then
                strTemp = GetDBValue(Unit, i, "CalFlowRate")
                SaveCalibrationValue(Unit, strName, "CalFlowRate", strTemp)

                strTemp = GetDBValue(Unit, i, "CalSpanGain")
                SaveCalibrationValue(Unit, strName, "CalSpanGain", strTemp)

                strTemp = GetDBValue(Unit, i, "InputOffset")
                SaveCalibrationValue(Unit, strName, "InputOffset", strTemp)

                strTemp = GetDBValue(Unit, i, "OnModeScale")
                SaveCalibrationValue(Unit, strName, "OnModeScale", strTemp)

                strTemp = GetDBValue(Unit, i, "Sensitivity")
                SaveCalibrationValue(Unit, strName, "Sensitivity", strTemp)

                strTemp = GetDBValue(Unit, i, "ZeroStandard")
                SaveCalibrationValue(Unit, strName, "ZeroStandard", strTemp)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Backs up the same six values for every loop slot whose name is not "NONE" in any letter
    ''' case. Each loop gets a section named after it, so two slots with the same name share one
    ''' section and the later slot's values win.
    ''' </summary>
    Private Sub CopyLoopCalToBackup(ByVal Unit As Integer)

        Dim i As Integer
        Dim strTemp As String
        Dim strName As String

        For i = 0 To 31
            strName = GetDBValue(Unit, i, "Loopname")

            If UCase(strName) <> "NONE" Then
                strTemp = GetDBValue(Unit, i, "CalFlowRate")
                SaveCalibrationValue(Unit, strName, "CalFlowRate", strTemp)

                strTemp = GetDBValue(Unit, i, "CalSpanGain")
                SaveCalibrationValue(Unit, strName, "CalSpanGain", strTemp)

                strTemp = GetDBValue(Unit, i, "InputOffset")
                SaveCalibrationValue(Unit, strName, "InputOffset", strTemp)

                strTemp = GetDBValue(Unit, i, "OnModeScale")
                SaveCalibrationValue(Unit, strName, "OnModeScale", strTemp)

                strTemp = GetDBValue(Unit, i, "Sensitivity")
                SaveCalibrationValue(Unit, strName, "Sensitivity", strTemp)

                strTemp = GetDBValue(Unit, i, "ZeroStandard")
                SaveCalibrationValue(Unit, strName, "ZeroStandard", strTemp)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Restores the TMFC keys and DOAgitCascLinearity from the backup into the control config. A
    ''' key is written only when its backup text differs from the config text.
    ''' </summary>
    Private Sub RetrieveTMFCCalBackup(ByVal Unit As Integer)
        Dim i As Integer
        Dim StrSys As String
        Dim strNewVal As String
        Dim strOldVal As String
        Dim tmpStr As String
        Dim tmpStart As String

        StrSys = "CONTROL" & Unit & ".CFG"
        tmpStart = LoadIniFile("D:\Active\" & StrSys)

        For i = 0 To 4
            If i = 0 Then
                tmpStr = "Ovl"
            Else
                tmpStr = CStr(i)
            End If

            strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "TMFC" & tmpStr & "Offset")
            strOldVal = GetString(tmpStart, "TMFC" & tmpStr & "Offset")
            ' The comparison is on text, so "1.0" against "1" still rewrites the config. A key
            ' missing from the backup reads as "", and the config value is then left as it is.
            If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
                SaveControlIniValue(Unit, "TMFC" & tmpStr & "Offset", strNewVal)
            End If

            strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "TMFC" & tmpStr & "ZeroStd")
            strOldVal = GetString(tmpStart, "TMFC" & tmpStr & "ZeroStd")
            If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
                SaveControlIniValue(Unit, "TMFC" & tmpStr & "ZeroStd", strNewVal)
            End If

            strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "TMFC" & tmpStr & "CalGain")
            strOldVal = GetString(tmpStart, "TMFC" & tmpStr & "CalGain")
            If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
                SaveControlIniValue(Unit, "TMFC" & tmpStr & "CalGain", strNewVal)
            End If

        Next i

        'DOAgitCascLinearity
        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "DOAgitCascLinearity")
        strOldVal = GetString(tmpStart, "DOAgitCascLinearity")
        If strNewVal <> strOldVal Then
            ' A differing non-numeric backup value is first corrected to "0.5" in the backup. The
            ' same value then goes to the config.
            If Not IsNumeric(strNewVal) Then
                strNewVal = "0.5"
                SaveCalibrationValue(Unit, "CONTROLLER", "DOAgitCascLinearity", strNewVal)
            End If
            SaveControlIniValue(Unit, "DOAgitCascLinearity", strNewVal)
        End If

    End Sub

    ''' <summary>
    ''' Restores the nine CONTROLLER settings for unit type 2 only, writing each one only when it
    ''' differs from the config. The config is loaded before the type check, so other unit types
    ''' still read it.
    ''' </summary>
    Private Sub RetrieveBF510Backup(ByVal Unit As Integer)

        Dim StrSys As String
        Dim strNewVal As String
        Dim strOldVal As String
        Dim tmpStart As String

        StrSys = "CONTROL" & Unit & ".CFG"
        tmpStart = LoadIniFile("D:\Active\" & StrSys)

        If UnitIni(Unit).UnitType <> 2 Then Exit Sub

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "PressureControl")
        strOldVal = GetString(tmpStart, "PressureControl")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "PressureControl", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "MagneticDrive")
        strOldVal = GetString(tmpStart, "MagneticDrive")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "MagneticDrive", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "CoolingMode")
        strOldVal = GetString(tmpStart, "CoolingMode")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "CoolingMode", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "FermOverlay")
        strOldVal = GetString(tmpStart, "FermOverlay")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "FermOverlay", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "ExhaustCondenser")
        strOldVal = GetString(tmpStart, "ExhaustCondenser")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "ExhaustCondenser", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "OverlayMix")
        strOldVal = GetString(tmpStart, "OverlayMix")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "OverlayMix", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "OverlayTMFC")
        strOldVal = GetString(tmpStart, "OverlayTMFC")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "OverlayTMFC", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "VesselSize")
        strOldVal = GetString(tmpStart, "VesselSize")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "VesselSize", strNewVal)
        End If

        strNewVal = GetCalibrationItem(Unit, "CONTROLLER", "ControlMode")
        strOldVal = GetString(tmpStart, "ControlMode")
        If strNewVal <> "" AndAlso strNewVal <> strOldVal Then
            SaveControlIniValue(Unit, "ControlMode", strNewVal)
        End If


    End Sub

    ''' <summary>
    ''' Restores loop calibration from the backup into the unit's loop database for slots 0 to 15. A
    ''' missing or non-numeric backup value falls back to a fixed default: CalFlowRate ".016667",
    ''' CalSpanGain "1", InputOffset "0", ZeroStandard "0", OnModeScale "20".
    ''' </summary>
    Private Sub RetrieveLoopCalBackup(ByVal Unit As Integer)

        Dim i, iType As Integer
        Dim strNewVal As String
        Dim strTemp As String
        Dim strName As String

        For i = 0 To 15

            strName = GetDBValue(Unit, i, "Loopname")
            strTemp = GetDBValue(Unit, i, "LoopType")
            'Ignore Level Loop
            If IsNumeric(strTemp) Then
                iType = CInt(strTemp)

                ' Slots named "NONE" (any case) and level-type loops are skipped.
                If UCase(strName) <> "NONE" AndAlso iType <> B310CTRL.clsB310Loop.LpType.LT_LEVEL Then
                    strNewVal = GetCalibrationItem(Unit, strName, "CalFlowRate")
                    If Not IsNumeric(strNewVal) Then strNewVal = ".016667"

                    ' The database is written only when the restored text differs from the stored
                    ' text. The comparison is on strings, so formatting differences also trigger a
                    ' write.
                    If strNewVal <> GetDBValue(Unit, i, "CalFlowRate") Then
                        SaveDBValue(Unit, i, "CalFlowRate", strNewVal, False)
                    End If

                    strNewVal = GetCalibrationItem(Unit, strName, "CalSpanGain")
                    If Not IsNumeric(strNewVal) Then strNewVal = "1"

                    If strNewVal <> GetDBValue(Unit, i, "CalSpanGain") Then
                        SaveDBValue(Unit, i, "CalSpanGain", strNewVal, False)
                    End If

                    strNewVal = GetCalibrationItem(Unit, strName, "InputOffset")
                    If Not IsNumeric(strNewVal) Then strNewVal = "0"

                    If strNewVal <> GetDBValue(Unit, i, "InputOffset") Then
                        SaveDBValue(Unit, i, "InputOffset", strNewVal, False)
                    End If

                    strNewVal = GetCalibrationItem(Unit, strName, "ZeroStandard")
                    If Not IsNumeric(strNewVal) Then strNewVal = "0"

                    If strNewVal <> GetDBValue(Unit, i, "ZeroStandard") Then
                        SaveDBValue(Unit, i, "ZeroStandard", strNewVal, False)
                    End If

                    strNewVal = GetCalibrationItem(Unit, strName, "OnModeScale")
                    If Not IsNumeric(strNewVal) Then strNewVal = "20"

                    If strNewVal <> GetDBValue(Unit, i, "OnModeScale") Then
                        SaveDBValue(Unit, i, "OnModeScale", strNewVal, False)
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Decides once per call whether the circulating-prime outputs of unit 0 should be on or off,
    ''' using a shared countdown. It does nothing when CurrentScreen is 10, or when unit 0 has no
    ''' sequence object or is not unit type 2.
    ''' </summary>
    Public Sub UpdatePrime()

        Dim iPhase As Integer
        Dim iMode As Integer
        Dim ii As Integer
        'Check run phase and warmup loop and unit mode

        If CurrentScreen = 10 Then Exit Sub

        If Not gobjSeq(0) Is Nothing And UnitIni(0).UnitType = 2 Then

            iPhase = gobjSeq(0).CurrentPhase

            ' Outside phase 1 the count is forced to 1. The decrement below takes it to 0 on this
            ' same call, turning the prime off at once.
            If iPhase <> 1 Then
                gPrimeCount = 1 'This will trigger circulating prime to be off
                gPrevTempLpMd = 0
            Else

                'Get current mode of temperature loop
                For ii = 0 To 31
                    If goLoops(0, ii).LoopType = B310CTRL.clsB310Loop.LpType.LT_TEMP Then
                        iMode = goLoops(0, ii).ControlMode
                        ' A temperature loop not in HOLD switches the prime off immediately. It
                        ' also clears gPrevTempLpMd, so the next entry to HOLD starts a fresh
                        ' countdown.
                        If iMode <> B310CTRL.clsB310Loop.ContMode.CM_AUTO Then
                            gPrimeCount = 1 'This will trigger circulating prime to be off
                            gPrevTempLpMd = 0
                            Exit For

                        End If

                        ' While HOLD persists, the count is not reset and keeps running down.
                        If gPrevTempLpMd = 1 Then Exit For  'do nothing if circ prime already on

                        ' Example: on the first call in HOLD the count becomes 35 and is
                        ' decremented to 34, so the prime turns on. It reaches 0 on the 35th
                        ' consecutive HOLD call and turns off. It stays off until the loop leaves
                        ' HOLD and comes back.
                        gPrimeCount = 35 'Set high so that the prime will stay on
                        gPrevTempLpMd = 1
                        Exit For

                    End If
                Next ii

            End If

            'Decrement circulating prime count when circulating prime is on
            If gPrimeCount > 0 Then gPrimeCount = gPrimeCount - 1

            ' One of the two routines runs on every call, so the outputs are rewritten on each
            ' call even when nothing changed.
            If gPrimeCount = 0 Then
                'Set circulating prime off
                CircPrimeOff()
            Else
                'Set circulating prime on
                CircPrimeOn()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets MaintMode on four named outputs of unit 0's sequence: 2 for P-5A, TY-5K and TY-5B, and
    ''' 1 for TCV-5L,M. A missing output raises a message box each time this runs and does not stop
    ''' the other outputs being set.
    ''' </summary>
    Public Sub CircPrimeOn()
        Dim objOutput As SequenceController.clsOutputCtrl

        objOutput = gobjSeq(0).GetOutDevByName("P-5A")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 2
        Else : MsgBox("Cant find output " & "P-5A")
        End If

        objOutput = gobjSeq(0).GetOutDevByName("TCV-5L,M")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 1
        Else : MsgBox("Cant find output " & "TCV-5L,M")
        End If

        objOutput = gobjSeq(0).GetOutDevByName("TY-5K")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 2
        Else : MsgBox("Cant find output " & "TY-5K")
        End If

        objOutput = gobjSeq(0).GetOutDevByName("TY-5B")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 2
        Else : MsgBox("Cant find output " & "TY-5B")
        End If
    End Sub
    ''' <summary>
    ''' Returns TCV-5L,M, TY-5K and TY-5B to MaintMode 0. P-5A gets 1 when the temperature loop is
    ''' ON and 0 otherwise.
    ''' </summary>
    Public Sub CircPrimeOff()
        Dim objOutput As SequenceController.clsOutputCtrl
        Dim iMode As B310CTRL.clsB310Loop.ContMode
        Dim ii As Integer


        ' Uses the first temperature loop in slots 0 to 31. If there is none, iMode keeps its
        ' default value of zero.
        For ii = 0 To 31
            If goLoops(0, ii).LoopType = B310CTRL.clsB310Loop.LpType.LT_TEMP Then
                iMode = goLoops(0, ii).ControlMode
                Exit For
            End If
        Next ii

        objOutput = gobjSeq(0).GetOutDevByName("P-5A")
        If Not objOutput Is Nothing Then
            If iMode <> B310CTRL.clsB310Loop.ContMode.CM_ON Then
                objOutput.MaintMode = 0
            Else : objOutput.MaintMode = 1
            End If
        Else : MsgBox("Cant find output " & "P-5A")
        End If

        objOutput = gobjSeq(0).GetOutDevByName("TCV-5L,M")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 0
        Else : MsgBox("Cant find output " & "TCV-5L,M")
        End If

        objOutput = gobjSeq(0).GetOutDevByName("TY-5K")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 0
        Else : MsgBox("Cant find output " & "TY-5K")
        End If

        objOutput = gobjSeq(0).GetOutDevByName("TY-5B")
        If Not objOutput Is Nothing Then
            objOutput.MaintMode = 0
        Else : MsgBox("Cant find output " & "TY-5B")
        End If
    End Sub

    ''' <summary>
    ''' Reads the "SBC Type" string from a read-only current-user registry key. It returns "" when
    ''' the key or value is absent, and also after any error, which is shown in a message box first.
    ''' </summary>
    Public Function GetSBCType() As String
        Try

            Dim l_SBCType As String = ""
            Dim oUserKey As Microsoft.Win32.RegistryKey
            oUserKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\DorvoRia\\CGBLU\\SBC", False)
            If Not oUserKey Is Nothing Then
                l_SBCType = CStr(oUserKey.GetValue("SBC Type", ""))
                oUserKey.Close()
            End If
            Return l_SBCType
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
        Return ""
    End Function

End Module
