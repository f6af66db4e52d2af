Imports System
Imports Microsoft.VisualBasic
Imports B310CTRL
Imports DORVONIA.lclRelays
Imports System.IO
Imports System.Xml.Serialization
Imports DORVONIA.SeqB310CTRL

Imports VB = Microsoft.VisualBasic

Partial Module Module1


    ''' <summary>
    ''' Copies the protocol, serial port, TCP port and connection type for unit icont from MainIni
    ''' and UnitIni onto that controller's SCADAPortObj. When no hardware is present or the
    ''' controller slot is Nothing, it does nothing.
    ''' </summary>
    Public Sub SetBioCmd(ByVal icont As Integer)
        Try
            Dim sConnectionType As String
            Dim sSCADAMode As String

            If (bHasHdw = True) Then
                If (Not objController(icont) Is Nothing) Then

                    ' Maps the stored mode to a protocol and link: 1 gives AFS over serial, 2
                    ' gives Modbus over serial and 3 gives Modbus over a socket.
                    Select Case MainIni.SCADAMode
                        Case 1
                            ' An AFS address is copied to the controller only when it is below 99;
                            ' otherwise the controller keeps its current address.
                            If (UnitIni(icont).AFSAddress < 99) Then
                                objController(icont).AFSAddress = UnitIni(icont).AFSAddress
                            End If

                            sSCADAMode = "AFS"
                            sConnectionType = "Serial"
                        Case 2, 3
                            ' Only Modbus addresses 0 to 31 are copied; for example, 40 leaves
                            ' the controller's address unchanged. A socket request carries the
                            ' same unit address.
                            If (UnitIni(icont).ModbusAddress < 32) Then
                                objController(icont).ModbusAddress = UnitIni(icont).ModbusAddress
                            End If

                            sSCADAMode = "Modbus"
                            sConnectionType = "Serial"
                            If MainIni.SCADAMode = 3 Then sConnectionType = "Socket"
                        ' Any other stored mode, such as 0 or 7, runs as Modbus serial for this
                        ' call.
                        Case Else
                            'defaults to modbus
                            sSCADAMode = "Modbus"
                            sConnectionType = "Serial"
                            ' Writes 2 back to both memory and the main cfg file, so the next call
                            ' takes the Case 2 branch.
                            MainIni.SCADAMode = 2
                            SaveIniValue("SCADAMode", CStr(MainIni.SCADAMode))
                    End Select

                    'setup the cntl for operation

                    If (objController(icont).SCADAPortObj.SCADAMode <> sSCADAMode) Then
                        ' Each port property is assigned only when it differs from the current
                        ' value, so settings that are already correct are never reassigned.
                        objController(icont).SCADAPortObj.SCADAMode = sSCADAMode
                    End If

                    If (objController(icont).SCADAPortObj.SCADACommPort <> MainIni.SCADACommPort) Then
                        objController(icont).SCADAPortObj.SCADACommPort = MainIni.SCADACommPort
                    End If

                    If (objController(icont).SCADAPortObj.SCADATCPPort <> MainIni.SCADATCPPort) Then
                        objController(icont).SCADAPortObj.SCADATCPPort = MainIni.SCADATCPPort
                    End If

                    If (objController(icont).SCADAPortObj.SCADAConnection <> sConnectionType) Then
                        objController(icont).SCADAPortObj.SCADAConnection = sConnectionType
                    End If

                    ' SoftRTS is cleared on every call, whatever the mode.
                    objController(icont).SCADAPortObj.SoftRTS = False

                End If
            End If
        Catch ex As Exception
            ' The message box shows the message and stack trace; the file log entry is written
            ' only when the logger has been created.
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-SetBioCmd")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the value of the first entry containing Sitem in the main cfg file with sNewValue,
    ''' and writes the whole file back. The key, its '=' and a following line break must all be
    ''' present, or a message box is shown and the file is left untouched.
    ''' </summary>
    Public Sub SaveIniValue(ByVal Sitem As String, ByVal sNewValue As String)
        Try
            Dim iPos As Integer
            Dim iPos2 As Integer
            Dim currentText As String
            Dim firstText As String
            Dim targetText As String
            Dim lastText As String
            Dim newText As String
            Dim tmpTxt As String = ""
            Dim idx As Integer = 0
            Dim EndStr As String = ""
            Dim nTot As Integer = 0
            Dim SecInfo As Object = ""
            Dim LoopInfo As String = ""
            Dim FileInfo As String = ""
            Dim Filename As String
            Dim cntlData As String = ""
            Dim newData As String
            Dim NewCfgData As String = ""
            Dim nullString As String = ""
            Dim LineInfo As String = ""
            Dim SaveText As String = ""
            Dim SearchText2 As String = ""
            Dim lookStr As String = "="


            'Read the cfg file
            Filename = "D:\Active\DORVONIA.CFG"

            ' When D:\Active\DORVONIA.CFG is missing, Dir returns an empty string and the locked
            ' default file is edited instead.
            If (UCase(Dir(Filename)) <> "DORVONIA.CFG") Then
                Filename = "C:\DORVONIA\Locked\DORVONIA.DEF"
            End If

            cntlData = LoadIniFile(Filename)

            'Locate the ID within the INI file
            SecInfo = Sitem
            ' A plain substring search that takes the first hit anywhere in the text, so the key
            ' can also match inside a section header, an earlier key or a value.
            iPos = InStr(cntlData, CType(SecInfo, String))

            If iPos = 0 Then
                MsgBox(SecInfo & " not found.", MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                Exit Sub
            End If

            ' The value starts at the first '=' after the key match, even when that '=' is on a
            ' later line.
            iPos = InStr(iPos, cntlData, "=")
            If iPos = 0 Then
                MsgBox("= not found")
                Exit Sub

            End If


            EndStr = vbNewLine
            ' The value ends at the first line break after the '=', so only that line's value is
            ' replaced.
            iPos2 = InStr(iPos, cntlData, EndStr)

            If iPos2 = 0 Then
                ' A value on the last line with no trailing line break cannot be found, and this
                ' path is taken.
                MsgBox("Invalid Filename!", MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                Exit Sub

            End If


            ' Splits the text into three parts: everything before '=', the old "=value" up to the
            ' line break, and everything from the line break to the end.
            firstText = Mid(cntlData, 1, iPos - 1)
            targetText = Mid(cntlData, iPos, iPos2 - iPos)
            ' The length works out to Len - iPos2 + 1, which runs exactly to the end of the text.
            lastText = Mid(cntlData, iPos2, Len(cntlData) - (Len(firstText) + Len(targetText)))
            newText = lookStr & sNewValue

            ' Example: "SCADAMode=1" + CrLf with new value "3" gives targetText "=1", and the
            ' rebuilt line reads "SCADAMode=3" + CrLf.
            currentText = firstText & newText & lastText

            ' The whole file is rewritten, not just the changed line.
            WriteTextFile(Filename, currentText, True)

        Catch e As Exception
            MsgBox((e.Message & (ControlChars.CrLf + (ControlChars.CrLf + e.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-SaveINIValue")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (e.Message & e.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same splice as SaveIniValue, but on the per-unit file D:\Active\CONTROL&lt;Unit&gt;.CFG,
    ''' which is created from the locked CONTROL.DEF template the first time it is needed.
    ''' </summary>
    Public Sub SaveControlIniValue(ByVal Unit As Integer, ByVal Sitem As String, ByVal sNewValue As String)
        Try
            Dim iPos As Integer
            Dim iPos2 As Integer
            Dim currentText As String
            Dim firstText As String
            Dim targetText As String
            Dim lastText As String
            Dim newText As String
            Dim tmpTxt As String = ""
            Dim idx As Integer = 0
            Dim EndStr As String = ""
            Dim nTot As Integer = 0
            Dim SecInfo As Object = ""
            Dim LoopInfo As String = ""
            Dim FileInfo As String = ""
            Dim Filename As String
            Dim cntlData As String = ""
            Dim newData As String
            Dim NewCfgData As String = ""
            Dim nullString As String = ""
            Dim LineInfo As String = ""
            Dim SaveText As String = ""
            Dim SearchText2 As String = ""
            Dim lookStr As String = "="


            'Read the cfg file
            Filename = "CONTROL" & CStr(Unit) & ".CFG"

            ' Example: Unit 3 gives CONTROL3.CFG. Dir returns an empty string when the file is
            ' missing, which triggers the copy and flush before the file is read.
            If (UCase(Dir("D:\Active\" & Filename)) <> Filename) Then
                FileCopy("C:\DORVONIA\Locked\CONTROL.DEF", "D:\Active\" & Filename)
                FlushFileToDisk("D:\Active\" & Filename)
            End If

            cntlData = LoadIniFile("D:\Active\" & Filename)

            'Locate the ID within the INI file
            SecInfo = Sitem
            ' Like SaveIniValue, this takes the first substring match of the key anywhere in the
            ' file.
            iPos = InStr(cntlData, CType(SecInfo, String))

            If iPos = 0 Then
                MsgBox(SecInfo & " not found.", MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                Exit Sub
            End If

            iPos = InStr(iPos, cntlData, "=")
            If iPos = 0 Then
                MsgBox("= not found")
                Exit Sub

            End If


            EndStr = vbNewLine
            iPos2 = InStr(iPos, cntlData, EndStr)

            If iPos2 = 0 Then
                MsgBox("Invalid Filename!", MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                Exit Sub

            End If


            ' Splits and rebuilds the text exactly as SaveIniValue does, replacing only the text
            ' from '=' up to the line break.
            firstText = Mid(cntlData, 1, iPos - 1)
            targetText = Mid(cntlData, iPos, iPos2 - iPos)
            lastText = Mid(cntlData, iPos2, Len(cntlData) - (Len(firstText) + Len(targetText)))
            newText = lookStr & sNewValue

            currentText = firstText & newText & lastText

            WriteTextFile("D:\Active\" & Filename, currentText, True)

        Catch e As Exception
            MsgBox((e.Message & (ControlChars.CrLf + (ControlChars.CrLf + e.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-SaveINIValue")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (e.Message & e.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes a fresh main configuration file with default language and link settings to sFile.
    ''' </summary>
    Public Sub CreateNewINIFile(ByVal sFile As String)
        Try
            Dim idx As Integer = 0
            Dim nTot As Integer = 0

            Dim sBlank As String = ""
            Dim cntlData As String = ""
            Dim newData As String = ""
            Dim FileInfo As String = ""

            ' Every line ends in a line break, which lets SaveIniValue find the end of each value,
            ' including the last key.
            cntlData = "[NBSMAIN]" & vbNewLine
            cntlData &= "Language=English" & vbNewLine
            cntlData &= "SCADAMode=1" & vbNewLine
            cntlData &= "SCADACommPort=2" & vbNewLine
            cntlData &= "SCADATCPPort=2000" & vbNewLine


            ' The [END] line closes the [NBSMAIN] section.
            newData = cntlData & "[END]" & vbNewLine

            'copy or delete the old
            If (Dir(sFile) <> "") Then
                FileInfo = sFile & ".BAK"
                FileCopy(sFile, FileInfo)
                Kill(sFile)
            End If

            SaveIniFile(sFile, newData)

        Catch e As Exception
            MsgBox((e.Message & (ControlChars.CrLf + (ControlChars.CrLf + e.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-CreateNewINIFile")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (e.Message & e.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Sets a loop's output action on the live loop object when hardware is present, then stores it
    ''' with a flush.
    ''' </summary>
    Public Sub ChangeLoopOutputAction(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As String)

        Dim sMember As String = "OutputAction"

        Try
            If (bHasHdw = True) Then
                ' With hardware present, a non-numeric iValue makes CInt throw, so nothing is
                ' saved; without hardware, the text is saved exactly as given.
                goLoops(iUnit, iLoop).OutputAction = CInt(iValue)
            End If
            SaveDBValue(iUnit, iLoop, sMember, iValue, True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLoopOutAction")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stores a loop's output type under OutputTypeA or OutputTypeB; the live loop object is not
    ''' changed here.
    ''' </summary>
    Public Sub ChangeLoopOutputType(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iValue As String, ByVal Flush As Boolean)

        Try
            Dim dbstr As String
            Dim sMember2 As String = "OutputType"

            ' An idx of 0 selects output A; any other value, such as 1 or 5, selects B.
            If (idx = 0) Then
                dbstr = sMember2 & "A"
            Else
                dbstr = sMember2 & "B"
            End If

            SaveDBValue(iUnit, iLoop, dbstr, iValue, Flush)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLoopOutType")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stores only the device number, under the key OutputADevice or OutputBDevice, always with a
    ''' flush.
    ''' </summary>
    Public Sub ChangeLoopOutputDevice(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iValue As String)

        Try
            Dim dbstr As String
            Dim sMember As String = "Output"
            Dim sMember2 As String = "Device"

            If (idx = 0) Then
                dbstr = sMember & "A" & sMember2
            Else
                dbstr = sMember & "B" & sMember2
            End If

            SaveDBValue(iUnit, iLoop, dbstr, iValue, True)


        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLpOutDevice")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stores only the module number, under the key OutputModuleA or OutputModuleB, always with a
    ''' flush.
    ''' </summary>
    Public Sub ChangeLoopOutputModule(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iValue As String)

        Try
            Dim dbstr As String
            Dim sMember As String = "OutputModule"

            If (idx = 0) Then
                dbstr = sMember & "A"
            Else
                dbstr = sMember & "B"
            End If

            SaveDBValue(iUnit, iLoop, dbstr, iValue, True)


        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLpOutModule")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Assigns or releases output A or B of a loop on the hardware, then stores the module, device
    ''' and type together.
    ''' </summary>
    Public Sub ChangeLoopOutputAssignment(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iMod As Integer, ByVal idev As Integer, ByVal iType As Integer, ByVal Flush As Boolean)

        Try
            Dim dbstr As String = ""
            Dim sMember1 As String = "OutputModule"
            Dim sMember2 As String = "Output"
            Dim sMember3 As String = "Device"
            Dim sMember4 As String = "OutputType"


            ' Suffix A is used for idx 0 and B for any other idx.
            If (idx = 0) Then
                dbstr = dbstr & "A"
            Else
                dbstr = dbstr & "B"
            End If

            ' For idx 0 this builds the keys OutputModuleA, OutputADevice and OutputTypeA,
            ' matching the keys used by the single-field methods above.
            sMember1 = sMember1 & dbstr
            sMember2 = sMember2 & dbstr & sMember3
            sMember4 = sMember4 & dbstr

            ' For module 255, the device is forced to 255 and the type to 0 before saving,
            ' whatever the caller passed.
            If (iMod = 255) Then 'No output assigned do a Release, just save 255
                idev = 255
                iType = 0

                'delete it
                If (idx = 0) Then
                    If (bHasHdw = True) Then
                        goLoops(iUnit, iLoop).ReleaseOutputDevA()
                    End If
                Else
                    If (bHasHdw = True) Then
                        goLoops(iUnit, iLoop).ReleaseOutputDevB()
                    End If
                End If

            Else
                ' The hardware is updated before the stored values; if the hardware call throws,
                ' none of the three values is saved.
                If (idx = 0) Then
                    If (bHasHdw = True) Then
                        goLoops(iUnit, iLoop).AssignOutputDevA(iMod, idev, iType)
                    End If
                Else
                    If (bHasHdw = True) Then
                        goLoops(iUnit, iLoop).AssignOutputDevB(iMod, idev, iType)
                    End If
                End If
            End If

            ' Only the last of the three writes passes the caller's Flush; the first two always
            ' pass False.
            SaveDBValue(iUnit, iLoop, sMember1, CStr(iMod), False)
            SaveDBValue(iUnit, iLoop, sMember2, CStr(idev), False)
            SaveDBValue(iUnit, iLoop, sMember4, CStr(iType), Flush)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLpAssignment")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stores a loop's input type; the live loop object is not changed here.
    ''' </summary>
    Public Sub ChangeLoopInputType(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As String, ByVal Flush As Boolean)

        Try
            Dim sMember As String = "InputType"

            SaveDBValue(iUnit, iLoop, sMember, iValue, Flush)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLpInputType")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Assigns or releases the single input of a loop on the hardware, then stores the module,
    ''' device and type under InputModule, InputDevice and InputType.
    ''' </summary>
    Public Sub ChangeLoopInputAssignment(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iMod As Integer, ByVal idev As Integer, ByVal iType As Integer, ByVal Flush As Boolean)

        Try

            Dim dbstr As String = ""
            Dim sMember1 As String = "InputModule"
            Dim sMember3 As String = "InputDevice"
            Dim sMember4 As String = "InputType"


            ' Module 255 stores device 255 and type 0, and releases the input when hardware is
            ' present.
            If (iMod = 255) Then 'No Input Assigned, release it
                idev = 255
                iType = 0

                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).ReleaseInputDevice()
                End If
            Else
                'Assign the values and update the DB
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).AssignInputDev(iMod, idev, iType)
                End If


            End If

            ' As with outputs, only the final write uses the caller's Flush.
            SaveDBValue(iUnit, iLoop, sMember1, CStr(iMod), False)
            SaveDBValue(iUnit, iLoop, sMember3, CStr(idev), False)
            SaveDBValue(iUnit, iLoop, sMember4, CStr(iType), Flush)

        Catch e As Exception
            MsgBox((e.Message & (ControlChars.CrLf + (ControlChars.CrLf + e.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgLpInputAssignment")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (e.Message & e.StackTrace))
            End If

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Turns the absolute alarm on or off for one loop and stores the flag.
    ''' </summary>
    Public Sub ChangeAlarmABSEnable(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)

        Dim bValue As Boolean

        Dim sMember As String = "ABSEnable"

        Try

            ' The Integer is compared with 0.0, so only 0 disables; any other value, such as -1 or
            ' 2, enables.
            If (iValue = 0.0#) Then
                bValue = False
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).ABSEnable = False
                End If
            Else
                bValue = True
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).ABSEnable = True
                End If
            End If

            ' The raw integer is stored, not a normalized flag: an input of 2 is saved as "2".
            SaveDBValue(iUnit, iLoop, sMember, CStr(iValue), True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmABSEnable")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Turns the audible output of the absolute alarm on or off, using the same zero/nonzero rule
    ''' as ChangeAlarmABSEnable.
    ''' </summary>
    Public Sub ChangeAlarmABSAudible(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)

        Dim bValue As Boolean

        Dim sMember As String = "ABSAudible"

        Try

            If (iValue = 0.0#) Then
                bValue = False
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).ABSAudible = False
                End If
            Else
                bValue = True
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).ABSAudible = True
                End If
            End If

            SaveDBValue(iUnit, iLoop, sMember, CStr(iValue), True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmABSAudible")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sets the absolute alarm high limit after clamping it against the loop's scale and the
    ''' current low limit, then writes it to hardware and storage.
    ''' </summary>
    Public Sub ChangeAlarmABSHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)

        Dim fLow As Double
        Dim fHigh As Double
        Dim fOnModeScale As Double
        Dim sMode As String
        Dim LoopType As Integer

        Dim sMember As String = "ABSHigh"


        Try
            'get current limits
            If (bHasHdw = True AndAlso goLoops(iUnit, iLoop).Active = True) Then
                ' The loop type and low limit are read only when hardware is present and the loop
                ' is active; otherwise both stay 0, so a negative entry is raised to 0.
                LoopType = CInt(goLoops(iUnit, iLoop).LoopType)
                fLow = CDbl(goLoops(iUnit, iLoop).ABSLowLimit)
            End If

            sMode = UnitIni(iUnit).ControlMode


            ' For loop type 6, the value is first capped at OnModeScale; for example, 150 with a
            ' scale of 100 becomes 100.
            If (LoopType = 6) Then
                fOnModeScale = CDbl(Globals.goLoops(iUnit, iLoop).OnModeScale)

                If fValue > fOnModeScale Then
                    fValue = fOnModeScale
                End If
            End If

            ' The low-limit check runs after the scale cap and wins a conflict: 150, capped to
            ' 100, is raised to 120 when the low limit is 120.
            If (fValue < fLow) Then
                fValue = fLow
            End If


            ' The clamped value, not the value the caller passed, is what reaches both the
            ' hardware and the saved setting.
            If (bHasHdw = True) Then
                goLoops(iUnit, iLoop).ABSHighLimit = CDbl(fValue)
            End If

            SaveDBValue(iUnit, iLoop, sMember, CStr(fValue), True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmABSHighLimit")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Sets the absolute alarm low limit, lowering it to the current high limit when needed, then
    ''' writes it to hardware and storage.
    ''' </summary>
    Public Sub ChangeAlarmABSLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)

        Dim fLow As Double
        Dim fHigh As Double
        Dim sMode As String
        Dim LoopType As Integer

        Dim sMember As String = "ABSLow"


        Try
            'get current limits
            If (bHasHdw = True AndAlso goLoops(iUnit, iLoop).Active = True) Then
                ' The high limit is read only when hardware is present and the loop is active;
                ' otherwise fHigh stays 0, so any positive entry is stored as 0.
                LoopType = CInt(goLoops(iUnit, iLoop).LoopType)
                fHigh = CDbl(goLoops(iUnit, iLoop).ABSHighLimit)
            End If

            sMode = UnitIni(iUnit).ControlMode


            ' Example: with a high limit of 80, an entry of 95 is saved as 80, while 60 is saved
            ' unchanged.
            If (fValue > fHigh) Then
                fValue = fHigh
            End If


            If (bHasHdw = True) Then
                goLoops(iUnit, iLoop).ABSLowLimit = CDbl(fValue)
            End If

            SaveDBValue(iUnit, iLoop, sMember, CStr(fValue), True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmLowLimit")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Turns the deviation alarm on or off for one loop and stores the raw integer, following the
    ''' same pattern as ChangeAlarmABSEnable.
    ''' </summary>
    Public Sub ChangeAlarmDEVEnable(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)

        Dim bValue As Boolean

        Dim sMember As String = "DEVEnable"

        Try

            ' Only 0 disables; any nonzero value enables the deviation alarm on the hardware.
            If (iValue = 0.0#) Then
                bValue = False
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).DEVEnable = False
                End If
            Else
                bValue = True
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).DEVEnable = True
                End If
            End If

            SaveDBValue(iUnit, iLoop, sMember, CStr(iValue), True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVEnable")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Turns the audible output of the deviation alarm on or off, storing the raw integer with a
    ''' flush.
    ''' </summary>
    Public Sub ChangeAlarmDEVAudible(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)

        Dim bValue As Boolean

        Dim sMember As String = "DEVAudible"

        Try

            ' Only 0 silences the alarm; any other value, such as 1 or -1, makes it audible on the
            ' hardware.
            If (iValue = 0.0#) Then
                bValue = False
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).DEVAudible = False
                End If
            Else
                bValue = True
                If (bHasHdw = True) Then
                    goLoops(iUnit, iLoop).DEVAudible = True
                End If
            End If

            SaveDBValue(iUnit, iLoop, sMember, CStr(iValue), True)

        Catch ex As Exception
            MsgBox((ex.Message & (ControlChars.CrLf + (ControlChars.CrLf + ex.StackTrace))), MsgBoxStyle.Critical, "ERROR:Module1-ChgAlrmDEVAudible")
            If (Not Globals.EvLogger Is Nothing) Then
                Globals.EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
            End If

        Finally

        End Try
    End Sub

End Module
