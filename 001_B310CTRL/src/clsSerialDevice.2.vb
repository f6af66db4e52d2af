Option Strict Off
Option Explicit On

'****************************************************************
'*  CLASS MODULE: clsSerialDevice
'*  This class provides the ability optionally monitor serial
'*  communication or to send a command or to monitor and send
'*  based on configuration data.
'****************************************************************
Public Class clsSerialDevice

    ' Private member variables
    Private msConfigFile As String = ""
    Private msDriverID As String = ""
    Private moSerDevMgr As clsRS232PortMgr                  ' used to reserve com port
    Private msCommPort As String
    Private msCommSettings As String
    Private msProtocol As String = ""
    Private moRS232 As clsRS232
    Private msDeviceAddr As String = ""
    Private miParam As Integer
    Private msReqStChar As String = ""
    Private msReqStr As String = ""
    Private msReqEndChar As String = ""
    Private msTimeout As String = ""
    Private msRcvLength As String = ""
    Private msRcvStart As String = ""
    Private msStOffset As String = ""
    Private msRcvEnd As String = ""
    Private msEndOffset As String = ""
    Private msChkSum As String = "N"
    Private msCmdStr As String = ""
    Private msCmdStChar As String = ""
    Private msCmdEndChar As String = ""
    Private msUpdateInterval As String = ""
    Private msReqAddr As String = ""
    Private msReqDataType As String = ""
    Private msCmdAddr As String = ""
    Private msCmdDataType As String = ""
    Private msRequestString As String = ""
    Private msRcvStartCnt As String = ""
    Private msCmdFormat As String = ""


    Private miDevAddr As Integer
    Private miTimeout As Integer
    Private miUpdateInterval As Integer
    Private mfReadValue As Single = 0
    Private mfCmdValue As Single = 0
    ''' <summary>
    ''' Set by SendCmd and SetCalParams. The thread consumes it once per pass.
    ''' </summary>
    Private mbCmdFlag As Boolean = False
    Private miCalStep As Integer
    ''' <summary>
    ''' Set by the thread when it starts and cleared by CloseDevice. The loop runs while it is True.
    ''' </summary>
    Private mbSerCommFlag As Boolean
    Private mtSerCommThrd As System.Threading.Thread

    ' Data extracted from Serial Device Config file
    Private miBaud As Integer
    Private miWordLen As Integer
    Private meStopBits As clsRS232.DataStopBit
    Private meParity As clsRS232.DataParity
    ''' <summary>
    ''' 256-entry lookup tables for CalcCRC16, filled by InitializeCRCTables.
    ''' </summary>
    Private HiCRC(255) As Byte
    Private LoCRC(255) As Byte
    ''' <summary>
    ''' Delay in ms requested by the last DLY. 0 means the piece just built is the last one.
    ''' </summary>
    Private miDelayTime As Integer
    ''' <summary>
    ''' The part of the command or request string not yet consumed between DLY pieces.
    ''' </summary>
    Private msWorkingString As String
    ''' <summary>
    ''' Count of failed polls. Status reports 1 when it is 3 or more.
    ''' </summary>
    Private miRetries As Integer
    Private miPhaseMax As Integer
    Private miPhaseMin As Integer
    Private midpH As Integer
    Private mipH0 As Integer
    Private miCharSpace As Integer
    Private msResponse As String

    ' Class label properties
    Private mbPauseCommThread As Boolean        ' Don't allow com thread to execute
    Private mbCommWasOpen As Boolean = False    ' Flag to indicate port was left open when device went on line
    ' Declare functions from Kernel for copying data without type conversion
    Private Declare Sub CpySngToInt Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Short, ByRef Source As Single, ByVal Length As Long)
    ''' <summary>
    ''' Both declarations copy raw bytes with RtlMoveMemory, so a Single and two 16-bit words share
    ''' one bit pattern. Length is in bytes and is always 4 here, which covers Temp(0) and Temp(1).
    ''' </summary>
    Private Declare Sub CpyIntToSng Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Single, ByRef Source As UShort, ByVal Length As Long)

    ' Public properties
    Public ReadOnly Property PV() As Single
        Get
            ' Last value parsed from the instrument. It is 0 before the first good reply, after
            ' the thread zeroes it on repeated failures, and once the thread stops.
            Return mfReadValue
        End Get
    End Property


    Public ReadOnly Property SSType() As String
        Get
            ' Returns the probe type
            Return msProtocol
        End Get
    End Property

    ''' <summary>
    ''' 1 means three or more failures have been counted or no port reference was taken; otherwise
    ''' 0.
    ''' </summary>
    Public ReadOnly Property Status() As Integer
        Get
            If miRetries >= 3 Or moRS232 Is Nothing Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Whole seconds by integer division: 1500 ms reads 1, and the 200 ms default reads 0. Setting
    ''' 2 stores 2000.
    ''' </summary>
    Public Property TimeOut() As Integer
        Get
            ' Convert milliseconds to seconds
            TimeOut = miTimeout \ 1000
        End Get
        Set(ByVal Value As Integer)
            miTimeout = (Value * 1000)    ' Convert to integer to milliseconds
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds slept before each byte sent. 0 writes each frame in one call.
    ''' </summary>
    Public Property CharSpace() As Integer
        Get
            CharSpace = miCharSpace
        End Get
        Set(ByVal Value As Integer)
            miCharSpace = Value
        End Set
    End Property

    ''' <summary>
    ''' While True, the thread stays alive but skips all traffic and checks again every second.
    ''' </summary>
    Public Property PauseCommThread() As Boolean
        Get
            PauseCommThread = mbPauseCommThread
        End Get
        Set(ByVal Value As Boolean)
            mbPauseCommThread = Value
        End Set
    End Property

    ''' <summary>
    ''' Acts only when Protocol is "SSpH". Values are stored in hundredths, rounded to an Integer:
    ''' 7.25 gives 725. Raises the command flag so the thread sends on its next pass, and resets
    ''' miCalStep to 0.
    ''' </summary>
    Public Sub SetCalParams(ByVal fMax As Single, ByVal fMin As Single, ByVal dpH As Single, ByVal pH0 As Single)
        ' Sets the calibration parameters for the PHase probe
        If msProtocol = "SSpH" Then
            miPhaseMax = fMax * 100
            miPhaseMin = fMin * 100
            midpH = dpH * 100
            mipH0 = pH0 * 100
            mbCmdFlag = True
            miCalStep = 0
        End If
    End Sub

    ''' <summary>
    ''' The thread picks up the value on its next pass, and only the last value set before then is
    ''' sent. Modbus writes it to CmdAddress in the CmdDataType layout; ASCII formats it with
    ''' CmdFormat.
    ''' </summary>
    Public Sub SendCmd(ByVal Value As Single)
        mfCmdValue = Value
        mbCmdFlag = True
    End Sub

    ''' <summary>
    ''' Reads the configuration and starts polling before returning. Configuration errors show modal
    ''' message boxes during construction and leave the device with no port and Status 1.
    ''' </summary>
    Public Sub New(ByVal ConfigFile As String, ByVal Param As Integer, ByVal CommPort As Integer, ByVal DevMgr As clsRS232PortMgr)
        ' Class constructor
        ' Creates and initializes a RS232 object
        msConfigFile = ConfigFile
        ' The integer port number is stored as a string. Later code compares it with "0" and
        ' passes it to the port manager.
        msCommPort = CommPort
        miParam = Param
        moSerDevMgr = DevMgr
        miCharSpace = 20
        mbPauseCommThread = False
        miRetries = 0

        ' The tables come first, the configuration next and the thread last, because the thread
        ' uses both from its first pass.
        InitializeCRCTables()
        ReadConfigFile()
        InitializeDevice()

    End Sub

    ''' <summary>
    ''' Stops the thread, then returns the port reference. The port manager is not called when no
    ''' reference was taken.
    ''' </summary>
    Public Sub CloseDevice()
        ' External interface to close and clean up device
        ' Terminate comm thread
        mbSerCommFlag = False
        If Not (mtSerCommThrd Is Nothing) Then
            ' The thread sees the cleared flag only between passes. Join waits at most 5 seconds,
            ' which can be shorter than one update interval plus read time.
            mtSerCommThrd.Join(5000)
            mtSerCommThrd = Nothing
        End If

        ' Release com port mutex
        If Not (moRS232 Is Nothing) Then
            moSerDevMgr.ReleaseCommPortRef(msCommPort)
            ' Clearing moRS232 also ends the thread's loop condition if the thread is still
            ' running.
            moRS232 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads three sections: [Comm Parameters] (CommSettings, CharSpace), [Driver] (DriverID,
    ''' Protocol, DeviceAddress), and [ParamN] for this instance's Param. Every validation failure
    ''' shows a modal message box and sets msCommPort to "0". InitializeDevice then takes no port,
    ''' the thread exits at once, and Status reports 1.
    ''' </summary>
    Private Sub ReadConfigFile()

        Dim sLine As String     ' Working variable
        Dim iPos As Integer     ' Working variable
        Dim sParamVal As String
        Dim iCommaPos As Integer
        Dim sTemp As String

        msCommSettings = ""     ' Be sure that this is set to empty string to detect its abcense

        Try
            Dim objTextFile As New System.IO.StreamReader(msConfigFile)
            Dim sCommParamsStr As String = ""   ' Build a string of comm parameters
            Dim sDriverParamsStr As String = ""
            Dim sParamParamStr As String = ""
            Dim sPtype As String = ""

            ' Read the whole file and collect the lines of each section
            sLine = objTextFile.ReadLine()
            ' Only these header tests switch collection. Any other header does not end the current
            ' section, and its lines are collected into that section.
            Do Until sLine Is Nothing
                ' Reset parameterization status flag when a new section of the config file is found
                If InStr(sLine, "[Comm Parameters]") > 0 Then
                    sPtype = "Comm"
                ElseIf InStr(sLine, "[Driver]") > 0 Then
                    sPtype = "Driver"
                ElseIf InStr(sLine, "[Param" & miParam & "]") > 0 Then
                    sPtype = "Params"
                ElseIf InStr(sLine, "[Param") > 0 Then
                    sPtype = ""
                Else
                    If sPtype = "Comm" Then
                        ' Lines are joined with CR and split apart again below. ReadLine has
                        ' already removed the line ends, so CR is a safe separator.
                        sCommParamsStr = sCommParamsStr & sLine & vbCr
                    ElseIf sPtype = "Driver" Then
                        sDriverParamsStr = sDriverParamsStr & sLine & vbCr
                    ElseIf sPtype = "Params" Then
                        sParamParamStr = sParamParamStr & sLine & vbCr
                    End If
                End If

                ' Get the next line of config data from the file
                sLine = objTextFile.ReadLine()
            Loop

            objTextFile.Close()

            ' We have the setup record for communication parameters
            iPos = InStr(sCommParamsStr, vbCr)
            If iPos > 0 Then
                sLine = Left(sCommParamsStr, iPos - 1)
                sCommParamsStr = Right(sCommParamsStr, Len(sCommParamsStr) - iPos)
            Else
                sLine = Nothing
            End If

            Do Until sLine Is Nothing
                ' Extract the individual parameters from the line
                sParamVal = ExtractParamValue(sLine, "CommSettings=")
                If sParamVal <> "" Then
                    msCommSettings = sParamVal
                End If
                ' Picks up the character spacing time for serial writes (Used only if Commsettings are not set in Cfg file)
                sParamVal = ExtractParamValue(sLine, "CharSpace=")
                If sParamVal <> "" Then
                    If IsNumeric(sParamVal) Then
                        miCharSpace = CInt(sParamVal)
                        ' Nonzero values are clamped to 2 to 5000 ms: 1 becomes 2 and 9000 becomes
                        ' 5000. 0 is kept and means whole-frame writes. A non-numeric value gives
                        ' 20.
                        If miCharSpace <> 0 Then
                            If miCharSpace < 2 Then miCharSpace = 2
                            If miCharSpace > 5000 Then miCharSpace = 5000
                        End If
                    Else
                        miCharSpace = 20
                    End If
                End If

                iPos = InStr(sCommParamsStr, vbCr)
                ' If another parameters record exists, get it.
                If iPos > 0 Then
                    sLine = Left(sCommParamsStr, iPos - 1)
                    sCommParamsStr = Right(sCommParamsStr, Len(sCommParamsStr) - iPos)
                Else
                    sLine = Nothing
                End If
            Loop

            iPos = InStr(sDriverParamsStr, vbCr)
            If iPos > 0 Then
                sLine = Left(sDriverParamsStr, iPos - 1)
                sDriverParamsStr = Right(sDriverParamsStr, Len(sDriverParamsStr) - iPos)
            Else
                sLine = Nothing
            End If

            Do Until sLine Is Nothing
                ' Extract the individual parameters from the line
                sParamVal = ExtractParamValue(sLine, "DriverID=")
                If sParamVal <> "" Then
                    msDriverID = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "Protocol=")
                If sParamVal <> "" Then
                    msProtocol = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "DeviceAddress=")
                If sParamVal <> "" Then
                    msDeviceAddr = sParamVal
                End If

                iPos = InStr(sDriverParamsStr, vbCr)
                ' If another parameters record exists, get it.
                If iPos > 0 Then
                    sLine = Left(sDriverParamsStr, iPos - 1)
                    sDriverParamsStr = Right(sDriverParamsStr, Len(sDriverParamsStr) - iPos)
                Else
                    sLine = Nothing
                End If
            Loop

            iPos = InStr(sParamParamStr, vbCr)
            If iPos > 0 Then
                sLine = Left(sParamParamStr, iPos - 1)
                sParamParamStr = Right(sParamParamStr, Len(sParamParamStr) - iPos)
            Else
                sLine = Nothing
            End If

            Do Until sLine Is Nothing
                ' Extract the individual parameters from the line
                sParamVal = ExtractParamValue(sLine, "ReqStartChar=")
                If sParamVal <> "" Then
                    msReqStChar = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "ReqString=")
                If sParamVal <> "" Then
                    msReqStr = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "ReqEndChar=")
                If sParamVal <> "" Then
                    msReqEndChar = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "Timeout=")
                If sParamVal <> "" Then
                    msTimeout = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "RcvStart=")
                If sParamVal <> "" Then
                    msRcvStart = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "RcvStartCnt=")
                If sParamVal <> "" Then
                    msRcvStartCnt = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "RcvLength=")
                If sParamVal <> "" Then
                    msRcvLength = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "StartOffset=")
                If sParamVal <> "" Then
                    msStOffset = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "RcvEnd=")
                If sParamVal <> "" Then
                    msRcvEnd = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "EndOffset=")
                If sParamVal <> "" Then
                    msEndOffset = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CheckSum=")
                If sParamVal <> "" Then
                    msChkSum = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CmdStartChar=")
                If sParamVal <> "" Then
                    msCmdStChar = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CmdString=")
                If sParamVal <> "" Then
                    msCmdStr = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CmdFormat=")
                If sParamVal <> "" Then
                    msCmdFormat = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CmdEndChar=")
                If sParamVal <> "" Then
                    msCmdEndChar = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "UpdateInterval=")
                If sParamVal <> "" Then
                    msUpdateInterval = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "ReqAddress=")
                If sParamVal <> "" Then
                    msReqAddr = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "ReqDataType=")
                If sParamVal <> "" Then
                    msReqDataType = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CmdAddress=")
                If sParamVal <> "" Then
                    msCmdAddr = sParamVal
                End If
                sParamVal = ExtractParamValue(sLine, "CmdDataType=")
                If sParamVal <> "" Then
                    msCmdDataType = sParamVal
                End If

                iPos = InStr(sParamParamStr, vbCr)
                ' If another parameters record exists, get it.
                If iPos > 0 Then
                    sLine = Left(sParamParamStr, iPos - 1)
                    sParamParamStr = Right(sParamParamStr, Len(sParamParamStr) - iPos)     ' remove line from string
                Else
                    sLine = Nothing
                End If
            Loop

            ' msCommPort comes from the constructor argument. "0" is also the marker that every
            ' failure below sets.
            If msCommPort = "0" Then
                MsgBox("No comm port specified in serial config file.")
                Exit Sub
            ElseIf Not IsNumeric(msCommPort) Then
                MsgBox("The specified comm port is not numeric.")
                msCommPort = "0"
                Exit Sub
            End If
            If msCommSettings = "" Then
                MsgBox("No comm settings string specified in serial config file.")
                msCommPort = "0"
                Exit Sub
            Else
                ' Extract parameters from string
                ' Start off with the baud rate (first file in string)
                iCommaPos = InStr(msCommSettings, ",")
                If iCommaPos > 1 Then
                    sTemp = Left(msCommSettings, iCommaPos - 1)
                    If IsNumeric(sTemp) Then
                        miBaud = CInt(sTemp)
                    Else
                        MsgBox("Invalid baud rate in serial config file.")
                        msCommPort = "0"
                        Exit Sub
                    End If
                Else
                    MsgBox("Invalid baud rate in serial config file.")
                    msCommPort = "0"
                    Exit Sub
                End If

                ' Word length (second field in string)
                Dim iCommaPos2 As Integer
                iCommaPos2 = InStr(iCommaPos + 1, msCommSettings, ",")
                If iCommaPos2 > iCommaPos + 1 Then
                    sTemp = Mid(msCommSettings, iCommaPos + 1, iCommaPos2 - iCommaPos - 1)
                    If IsNumeric(sTemp) Then
                        miWordLen = CInt(sTemp)
                    Else
                        MsgBox("Invalid data bits in serial config file.")
                        msCommPort = "0"
                        Exit Sub
                    End If
                Else
                    MsgBox("Invalid data bits in serial config file.")
                    msCommPort = "0"
                    Exit Sub
                End If

                ' Stop bits (third field in the string)
                iCommaPos = InStr(iCommaPos2 + 1, msCommSettings, ",")
                If iCommaPos > iCommaPos2 + 1 Then
                    sTemp = Mid(msCommSettings, iCommaPos2 + 1, iCommaPos - iCommaPos2 - 1)
                    If IsNumeric(sTemp) Then
                        ' iCommaPos2 is reused to hold the stop-bit count. Any value above 1
                        ' selects two stop bits, and "1.5" rounds to 2, so it selects two as well.
                        iCommaPos2 = CInt(sTemp)
                        If iCommaPos2 > 1 Then
                            meStopBits = clsRS232.DataStopBit.STOPBIT_2
                        Else
                            meStopBits = clsRS232.DataStopBit.STOPBIT_1
                        End If
                    Else
                        MsgBox("Invalid stop bits in serial config file.")
                        msCommPort = "0"
                        Exit Sub
                    End If
                Else
                    MsgBox("Invalid stop bits in serial config file.")
                    msCommPort = "0"
                    Exit Sub
                End If

                ' Parity (fourth field in the string)
                If InStr(msCommSettings, "E") > 0 Then
                    meParity = clsRS232.DataParity.PARITY_EVEN
                ElseIf InStr(msCommSettings, "O") > 0 Then
                    meParity = clsRS232.DataParity.PARITY_ODD
                ElseIf InStr(msCommSettings, "M") > 0 Then
                    meParity = clsRS232.DataParity.PARITY_MARK
                Else
                    meParity = clsRS232.DataParity.PARITY_NONE
                End If
            End If
            ' Protocol names must match exactly, including case.
            If msProtocol <> "ASCII" And msProtocol <> "Modbus" Then
                MsgBox("No valid protocol specified in serial config file.")
                msCommPort = "0"
                Exit Sub
            End If


        Catch exI As Exception

            ' Also reached when the file cannot be opened or read.
            msCommPort = "0"
            MsgBox("Error reading serial device configuration file.")

        End Try

    End Sub

    ''' <summary>
    ''' Converts the parsed strings, takes the port and starts the thread. It must run after
    ''' ReadConfigFile, because the thread reads the parsed fields.
    ''' </summary>
    Private Sub InitializeDevice()
        Dim iCommPort As Integer

        iCommPort = CInt(msCommPort)        ' convert comm port from string to numeric

        ' Try to get reference for comm port.
        If (iCommPort > 23) And (iCommPort < 32) Then
            moRS232 = moSerDevMgr.GetCommPortRef(msCommPort)
            ' Will return nothing if already being use by another device
        End If

        ' Convert re-used numeric variables from strings to numbers
        If IsNumeric(msDeviceAddr) Then
            ' A non-numeric or missing address gives 0 here. The Modbus builders still read
            ' msDeviceAddr and throw on a non-numeric value.
            miDevAddr = CInt(msDeviceAddr)
        Else
            ' default the address if needed and if the device uses addressing (Actuall only if its modbus device)
            miDevAddr = 0
        End If
        If IsNumeric(msTimeout) Then
            ' The Timeout key is in milliseconds, with a default of 200. The TimeOut property
            ' reports it in whole seconds.
            miTimeout = CInt(msTimeout)
        Else
            ' default the timeout
            miTimeout = 200      ' milliseconds default
        End If
        If IsNumeric(msUpdateInterval) Then
            ' The UpdateInterval key is in seconds.
            miUpdateInterval = CInt(msUpdateInterval)
        Else
            ' Deafult to 5 seconds
            miUpdateInterval = 5
        End If
        ' One mutex is shared by all instances. The first instance to reach this line creates it,
        ' unowned.
        If ScadaPort.mEdgePortMutex Is Nothing Then ScadaPort.mEdgePortMutex = New System.Threading.Mutex(False)

        ' Start comm thread
        mtSerCommThrd = New System.Threading.Thread(AddressOf SerialCommThread)
        mtSerCommThrd.Start()

    End Sub

    ''' <summary>
    ''' Runs for the life of the device. Each pass sends any pending command, sends the request,
    ''' reads and parses the reply, then sleeps UpdateInterval seconds. It exits when mbSerCommFlag
    ''' is cleared or moRS232 is Nothing. The second case includes a failed configuration, where no
    ''' port reference was taken.
    ''' </summary>
    Private Sub SerialCommThread()
        ' Communicates with the serial device using the protocol derived from the
        ' configuration data to extract the serial value (PV)
        ' Perfrom required functions based on command issued from calling module

        Dim bResult As Boolean
        Dim baRcvData() As Byte
        Dim baSendData() As Byte = Nothing
        baRcvData = Nothing
        Dim i As Integer

        mbSerCommFlag = True
        mbCommWasOpen = True
        miRetries = 0
        ' Checked only between passes, so a stop request waits out the current interval sleep.
        Do While (mbSerCommFlag And Not (moRS232 Is Nothing))

            If Not mbPauseCommThread Then
                Try

                    ' Check to see if a command has been issued
                    If mbCmdFlag = True Then
                        ' Cleared before sending, so a SendCmd that arrives during this send
                        ' raises the flag again and goes out on the next pass. A second SendCmd
                        ' before this point only replaces the value.
                        mbCmdFlag = False
                        ' Yes, use the command string
                        msWorkingString = msCmdStr
                        ' An empty CmdString skips commands for both protocols, even though
                        ' BuildModbusCommand does not read it.
                        If msWorkingString <> "" Then
                            Do

                                If msProtocol = "ASCII" Then
                                    baSendData = BuildCommandString()
                                ElseIf msProtocol = "Modbus" Then
                                    baSendData = BuildModbusCommand()         ' Modbus request string
                                    ' Modbus frames are never split, so forcing 0 makes the loop
                                    ' run once.
                                    miDelayTime = 0
                                Else
                                    miDelayTime = 0
                                End If

                                'miDelayTime has been parsed by the call of BuildCommandString. 
                                'Important to check after this call!
                                If msProtocol = "ASCII" Or msProtocol = "Modbus" Then

                                    ' Wait for RS232 mutex from device manager
                                    If Not bResult Then bResult = moSerDevMgr.WaitForCommMutex(msCommPort)
                                    If bResult Then
                                        ' close port if open
                                        moRS232.Close()
                                        ' Now setup and open the port
                                        moRS232.BaudRate = miBaud
                                        moRS232.DataBit = miWordLen
                                        moRS232.Parity = meParity
                                        moRS232.StopBit = meStopBits
                                        ' The port was closed above, so the settings are applied
                                        ' again on every access. Nothing relies on what a previous
                                        ' holder of the comm mutex left configured.
                                        moRS232.Open()
                                        ' The throw goes to the Catch at the end of the loop,
                                        ' which counts a failed pass and waits one second.
                                        If Not moRS232.IsOpen Then
                                            Throw New System.ApplicationException("Unable to open Comm " & msCommPort)
                                        End If

                                        If Not ActivityLog.Logger Is Nothing Then
                                            ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Sending RS232 command - " & ByteArrayToHexStr(baSendData))
                                        End If

                                        ' Empty the receive buffer to get rid of any old data
                                        EmptyReceiveBuffer(moRS232)

                                        ' Send the command
                                        ScadaPort.mEdgePortMutex.WaitOne()
                                        ' 0 sends the whole frame in one write. Any other value
                                        ' sleeps that many ms before each byte, so a 13-byte frame
                                        ' at the default 20 ms takes at least 260 ms.
                                        If miCharSpace = 0 Then
                                            moRS232.TransmitData = baSendData
                                            moRS232.Write()
                                        Else
                                            For i = 0 To UBound(baSendData)
                                                System.Threading.Thread.Sleep(miCharSpace)                    ' We'll write a byte then sleep charspace msecs.
                                                moRS232.WriteSingleChar(baSendData(i), "ScaleThread")  ' Reporting string of "ScaleThread" since scale control still uses clsscale module calling this moudule
                                            Next
                                        End If
                                        ' Each WaitOne on this shared mutex is paired with a
                                        ' ReleaseMutex on the same thread, because Mutex ownership
                                        ' belongs to the thread.
                                        ScadaPort.mEdgePortMutex.ReleaseMutex()         ' Need to free EdgePort mutex if in use

                                        moSerDevMgr.ReleaseCommMutex(msCommPort)
                                        bResult = False
                                    End If
                                End If

                                ' A nonzero delay means a DLY split the string. The loop sleeps
                                ' that long and sends the next piece. The final piece always ends
                                ' with the fixed 100 ms pause.
                                If miDelayTime <> 0 Then
                                    ' Process any required delays by sleeping
                                    System.Threading.Thread.Sleep(miDelayTime)
                                Else
                                    System.Threading.Thread.Sleep(100)      ' Delay 100 milliseconds between command strings
                                End If
                                ' Loop if there are more command strings to issue.
                            Loop While miDelayTime <> 0
                        End If
                    End If

                    ' Now go back to the request string after all commands are issued in the command string.
                    msWorkingString = msReqStr

                    ' Start processing the request string
                    baSendData = Nothing
                    ' baSendData was reset above, so the reply section runs only when a request
                    ' frame was built on this pass. BuildRequestString returns Nothing when it has
                    ' no bytes.
                    If msWorkingString <> "" Then

                        'Send out the Request String
                        Do
                            If msProtocol = "ASCII" Then
                                baSendData = BuildRequestString()
                            ElseIf msProtocol = "Modbus" Then
                                baSendData = BuildModbusRequest()         ' Modbus request string
                                miDelayTime = 0
                            Else
                                miDelayTime = 0
                            End If

                            'miDelayTime has been parsed by the call of BuildRequestString. 
                            'Important to check after this call!
                            If msProtocol = "ASCII" Or msProtocol = "Modbus" Then

                                ' Wait for RS232 mutex from device manager
                                If Not bResult Then bResult = moSerDevMgr.WaitForCommMutex(msCommPort)
                                ' The comm mutex taken here stays held, and the port stays open,
                                ' through the 100 ms pause below until the reply has been read.
                                If bResult Then
                                    ' close port if open
                                    moRS232.Close()
                                    ' Now setup and open the port
                                    moRS232.BaudRate = miBaud
                                    moRS232.DataBit = miWordLen
                                    moRS232.Parity = meParity
                                    moRS232.StopBit = meStopBits
                                    moRS232.Open()
                                    If Not moRS232.IsOpen Then
                                        Throw New System.ApplicationException("Unable to open Comm " & msCommPort)
                                    End If

                                    ' Read timeout in ms from the Timeout key, 200 by default.
                                    ' Only the request phase sets it.
                                    moRS232.Timeout = miTimeout


                                    If Not baSendData Is Nothing Then
                                        If Not ActivityLog.Logger Is Nothing Then
                                            ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Sending RS232 request - " & ByteArrayToHexStr(baSendData) & " : CharSpace is " & miCharSpace)
                                        End If


                                        ' Empty the receive buffer to get rid of any old data
                                        EmptyReceiveBuffer(moRS232)

                                        ' Send the command
                                        ScadaPort.mEdgePortMutex.WaitOne()
                                        If miCharSpace = 0 Then
                                            moRS232.TransmitData = baSendData
                                            moRS232.Write()
                                        Else
                                            For i = 0 To UBound(baSendData)
                                                System.Threading.Thread.Sleep(miCharSpace)                    ' We'll write a byte then sleep charspace msecs.
                                                moRS232.WriteSingleChar(baSendData(i), "ScaleThread")  ' Reporting string of "ScaleThread" since scale control still uses clsscale module calling this moudule
                                            Next

                                        End If
                                        ScadaPort.mEdgePortMutex.ReleaseMutex()         ' Need to free EdgePort mutex if in use
                                    End If

                                End If
                            End If

                            If miDelayTime <> 0 Then
                                ' Process any required delays by sleeping
                                System.Threading.Thread.Sleep(miDelayTime)
                            Else
                                System.Threading.Thread.Sleep(100)      ' Delay 100 milliseconds between command strings
                            End If
                            ' Loop if there are more command strings to issue.
                        Loop While miDelayTime <> 0
                    End If
                    'Response to Request String
                    If Not baSendData Is Nothing Then
                        ' bResult is True only if the comm mutex was taken for this request. It is
                        ' cleared after the release, so a later pass does not release a mutex it
                        ' did not take. Without the mutex nothing was sent, and no reply, not the
                        ' last pass's, is parsed.
                        baRcvData = Nothing
                        If bResult = True Then
                            ' Read the response
                            If IsNumeric(msRcvLength) Then
                                ' For Modbus, BuildModbusRequest has just set RcvLength to the
                                ' exact reply size, 7 or 9 bytes, overriding the configured value.
                                moRS232.Bytes2Read = CInt(msRcvLength)
                                moRS232.Read()
                            Else
                                ' Without a fixed length, the code waits the full timeout and then
                                ' takes up to 255 buffered bytes, so each such poll costs at least
                                ' Timeout ms.
                                System.Threading.Thread.Sleep(miTimeout)            'Let port timeout and then read buffer.
                                ScadaPort.mEdgePortMutex.WaitOne()
                                moRS232.Bytes2Read = 255
                                moRS232.ReadUARTBuffer()
                                ScadaPort.mEdgePortMutex.ReleaseMutex()
                            End If

                            baRcvData = moRS232.ReceiveData
                            moRS232.Close()
                            moSerDevMgr.ReleaseCommMutex(msCommPort)
                            bResult = False
                        End If

                        If msProtocol = "ASCII" Then
                            If Not baRcvData Is Nothing Then
                                If Not ActivityLog.Logger Is Nothing Then
                                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Received RS232 response - " & ByteArrayToHexStr(baRcvData))
                                End If

                                ProcessResponseString(baRcvData)
                            Else
                                If Not ActivityLog.Logger Is Nothing Then
                                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Receive timeout with no response.")
                                End If

                                ' Increment retries if no data returned
                                miRetries = miRetries + 1
                                ' Once the count passes 3 it is held at 3 and PV is forced to 0.
                                ' Starting from 0 failures: the first two keep the old PV, the
                                ' third makes Status report 1, and the fourth zeroes PV.
                                If miRetries > 3 Then
                                    miRetries = 3
                                    mfReadValue = 0
                                End If
                            End If
                        ElseIf msProtocol = "Modbus" Then
                            If Not baRcvData Is Nothing Then
                                If Not ActivityLog.Logger Is Nothing Then
                                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.DEBUG, clsNBSEventLogger.LogTargets.FILE, "Received RS232 response - " & ByteArrayToHexStr(baRcvData))
                                End If

                                ProcessModbusResponse(baRcvData)
                            Else
                                If Not ActivityLog.Logger Is Nothing Then
                                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.DEBUG, clsNBSEventLogger.LogTargets.FILE, "Receive timeout with no response.")
                                End If

                                ' Increment retries if no data returned
                                miRetries = miRetries + 1
                                If miRetries > 3 Then
                                    miRetries = 3
                                    mfReadValue = 0
                                End If
                            End If
                        End If

                    End If
                    ' Converts seconds to ms. The full cycle is longer than this by the settle
                    ' pause, the read timeout and any character spacing.
                    System.Threading.Thread.Sleep(miUpdateInterval * 1000)      ' Write out once every UpdateInterval seconds

                Catch exI As Exception

                    ' Increment retries if no data returned after three tries
                    miRetries = miRetries + 1
                    If miRetries > 3 Then
                        miRetries = 3
                        mfReadValue = 0
                    End If
                    ' The exception may come with or without the EdgePort mutex held. ReleaseMutex
                    ' on a mutex this thread does not own throws ApplicationException, which is
                    ' swallowed here.
                    Try
                        ScadaPort.mEdgePortMutex.ReleaseMutex()
                    Catch ei As Exception

                    End Try
                    If bResult Then
                        moSerDevMgr.ReleaseCommMutex(msCommPort)
                        bResult = False
                    End If
                    ' A failed pass retries after one second instead of waiting the update
                    ' interval.
                    System.Threading.Thread.Sleep(1000)      ' Sleep a second before trying again.
                End Try
            Else
                System.Threading.Thread.Sleep(1000)
            End If

        Loop

        ' A stopped or never-started thread leaves PV at 0.
        mfReadValue = 0

    End Sub

    ''' <summary>
    ''' Frame layout: start character(s), the assembled CmdString piece, the formatted command value
    ''' on the final piece only, then end character(s). When DLY splits the string, every piece gets
    ''' the start and end characters. Start keywords match in any case. A value beginning with a
    ''' double quote sends the single character after it. A number sends that byte value, which must
    ''' be 0 to 255. The 256-byte buffer limits the frame; a longer one throws and the thread counts
    ''' a failed pass.
    ''' </summary>
    Private Function BuildCommandString() As Byte()
        ' Builds the proper command string with characters that are
        ' designated by text keywords in the configuration information.
        ' Counts only kan be letters, & and numeric entries
        ' '&' is treated as a string continuation  and is ignored.
        ' DLY dictates a delay in milliseconds
        ' Takes that string and concatenates "Value" in the proper format
        ' (if any) and appends the ending characters.

        'Build Command Characters
        Dim baWorkingBuf(255) As Byte
        Dim sWorkingStr As String
        Dim i As Integer
        Dim j As Integer

        ' Convert start characters to binary array
        ' start with start of command string
        If UCase(msCmdStChar) = "LF" Then
            baWorkingBuf(0) = &HA
            i = 1
        ElseIf UCase(msCmdStChar) = "CR" Then
            baWorkingBuf(0) = &HD
            i = 1
        ElseIf UCase(msCmdStChar) = "LFCR" Then
            baWorkingBuf(0) = &HA
            baWorkingBuf(1) = &HD
            i = 2
        ElseIf UCase(msCmdStChar) = "CRLF" Then
            baWorkingBuf(0) = &HD
            baWorkingBuf(1) = &HA
            i = 2
        ElseIf UCase(msCmdStChar) = "TAB" Then
            baWorkingBuf(0) = &H9
            i = 1
        ElseIf UCase(msCmdStChar) = "STX" Then
            baWorkingBuf(0) = &H2
            i = 1
        ElseIf UCase(msCmdStChar) = "ETX" Then
            baWorkingBuf(0) = &H3
            i = 1
        ElseIf UCase(msCmdStChar) = "ACK" Then
            baWorkingBuf(0) = &H6
            i = 1
        ElseIf UCase(msCmdStChar) = "NAK" Then
            baWorkingBuf(0) = &H15
            i = 1
        ElseIf Left(msCmdStChar, 1) = Chr(34) Then
            ' the offset to the next character is entered in the setup file as
            'a numeric string in a set a quotes, so we have to parse in only if the
            'command start char is a set off either ' or ".
            baWorkingBuf(0) = Asc(Mid(msCmdStChar, 2, 1))
            i = 1
        ElseIf IsNumeric(msCmdStChar) Then
            ' Or it is just an ascii char
            baWorkingBuf(0) = CByte(msCmdStChar)
            i = 1
        End If

        ' Now evaluate the Command String content and place in working buffer
        ' Assemble the  data into a character string
        sWorkingStr = AssembleString()
        For j = 1 To Len(sWorkingStr)
            baWorkingBuf(i + j - 1) = CByte(Asc(Mid(sWorkingStr, j, 1)))
        Next j
        ' i now points at the first free byte.
        i = i + Len(sWorkingStr)

        ' Now get the command string
        If miDelayTime = 0 Then
            ' Use config data to establish the proper format
            If msCmdFormat = "" Then
                ' Leave number alone if no format is given
                sWorkingStr = CStr(mfCmdValue)
            Else
                ' Value 12.5 with CmdFormat "0.00" gives "12.50". With no format, CStr gives
                ' "12.5". Both use the current culture's decimal separator.
                sWorkingStr = Format(mfCmdValue, msCmdFormat)
            End If
            ' Add the formated characters to the working string
            For j = 1 To Len(sWorkingStr)
                baWorkingBuf(i - 1 + j) = CByte(Asc(Mid(sWorkingStr, j, 1)))
            Next j

            ' Increment the string pointer
            i = i + Len(sWorkingStr)
        End If
        ' Now add the command end characters, if any.
        If msCmdEndChar = "LF" Then
            ' The end keywords LF, CR, LFCR and CRLF match only in upper case here. The others
            ' match in any case.
            baWorkingBuf(i) = &HA
            i = i + 1
        ElseIf msCmdEndChar = "CR" Then
            baWorkingBuf(i) = &HD
            i = i + 1
        ElseIf msCmdEndChar = "LFCR" Then
            baWorkingBuf(i) = &HA
            baWorkingBuf(i + 1) = &HD
            i = i + 2
        ElseIf msCmdEndChar = "CRLF" Then
            baWorkingBuf(i) = &HD
            baWorkingBuf(i + 1) = &HA
            i = i + 2
        ElseIf UCase(msCmdEndChar) = "TAB" Then
            baWorkingBuf(i) = &H9
            i = i + 1
        ElseIf UCase(msCmdEndChar) = "STX" Then
            baWorkingBuf(i) = &H2
            i = i + 1
        ElseIf UCase(msCmdEndChar) = "ETX" Then
            baWorkingBuf(i) = &H3
            i = i + 1
        ElseIf UCase(msCmdEndChar) = "ACK" Then
            baWorkingBuf(i) = &H6
            i = i + 1
        ElseIf UCase(msCmdEndChar) = "NAK" Then
            baWorkingBuf(i) = &H15
            i = i + 1
        ElseIf Left(msCmdEndChar, 1) = Chr(34) Then
            ' the offset to the next char is entered in the setup file as
            ' the numeric string within qoutes,  so we should parse ' or "
            baWorkingBuf(i) = Asc(Mid(msCmdEndChar, 2, 1))
            i = i + 1
        ElseIf IsNumeric(msCmdEndChar) Then
            ' or it is just an ascii char
            baWorkingBuf(i) = CByte(msCmdEndChar)
            i = i + 1
        End If

        ' Trims the buffer to the i bytes written.
        ReDim Preserve baWorkingBuf(i - 1)
        BuildCommandString = baWorkingBuf

    End Function

    ''' <summary>
    ''' Hex digits are not zero-padded: bytes 05 1A give "5 1A " with a trailing space. Nothing
    ''' gives "".
    ''' </summary>
    Private Function ByteArrayToHexStr(ByVal baInput() As Byte) As String
        ' Builds an ASCII Hex String from a byte array
        ' Returns empty string if failure
        Dim i As Integer
        ByteArrayToHexStr = ""

        ' Validate that array has data, else return empty string
        If baInput Is Nothing Then Exit Function

        ' Convert each byte to binary
        For i = 0 To UBound(baInput)
            ByteArrayToHexStr = ByteArrayToHexStr & Hex(baInput(i)) & " "
        Next i

    End Function

    ''' <summary>
    ''' The value runs from the start position through the end position inclusive, after both
    ''' offsets are applied. Example: a reply of CR "+12.5" CR with RcvStart=CR, StartOffset=1,
    ''' RcvEnd=CR and EndOffset=-1 gives start index 1. The first CR in the trimmed buffer is at 5,
    ''' minus 1 gives 4, so "+12.5" is extracted and PV becomes 12.5. The keywords CR, LF and TAB
    ''' match only in upper case here. A numeric RcvStart is a 1-based position. A numeric RcvEnd is
    ''' a 1-based position in the whole reply, converted to an index in the trimmed buffer: RcvEnd 8
    ''' with start index 2 gives 5, which is reply byte 8.
    ''' </summary>
    Private Sub ProcessResponseString(ByVal Resp() As Byte)
        ' Processes the response string from the serial probe
        ' It will parse the string content using the configured delimiters and offsets
        ' extract the value and return assign to the PV property
        ' This also impliments error checking on the received string
        Dim iStartPos As Integer
        Dim iStartChar As Integer
        Dim iEndPos As Integer
        Dim iEndChar As Integer
        Dim baInnerResp() As Byte
        baInnerResp = Nothing
        Dim i As Integer
        Dim sStringVal As String

        ' Determine response string start character
        If Left(msRcvStart, 1) = Chr(34) Then
            iStartChar = Asc(Mid(msRcvStart, 2, 1))
            ' Find start point for the data
            iStartPos = FindStartPos(Resp, iStartChar)

            If iStartPos = -1 Then
                ' Couldn't find map start character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & iStartChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf msRcvStart = "CR" Then
            iStartChar = 13
            ' Find start point for the data
            iStartPos = FindStartPos(Resp, iStartChar)

            If iStartPos = -1 Then
                ' Couldn't find map start character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & iStartChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf msRcvStart = "LF" Then
            iStartChar = 10
            ' Find start point for the data
            iStartPos = FindStartPos(Resp, iStartChar)

            If iStartPos = -1 Then
                ' Couldn't find map start character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & iStartChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf msRcvStart = "TAB" Then
            iStartChar = 9
            ' Find start point for the data
            iStartPos = FindStartPos(Resp, iStartChar)

            If iStartPos = -1 Then
                ' Couldn't find map start character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & iStartChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf IsNumeric(msRcvStart) Then
            ' start pos is an absolute number 
            iStartPos = (CInt(msRcvStart) - 1)      ' Assume that this is a char counter starting with 1 (convert to array index starting with zero)
        Else
            ' With no start setting, the value starts at the first byte. StartOffset still
            ' applies.
            iStartPos = 0
        End If

        ' Now see if there is a start offset
        If IsNumeric(msStOffset) Then
            ' add the numeric value to the start pos
            iStartPos = iStartPos + CInt(msStOffset)       ' Add to base value since it converted to a 0 based array index above
        End If
        If iStartPos < 0 Then iStartPos = 0     ' must be at least pointing to first buffer position

        ' Create working buffer from iStartPos to end of Receive buffer.
        If iStartPos <= UBound(Resp) Then
            ReDim baInnerResp(UBound(Resp) - iStartPos)
            For i = 0 To UBound(Resp) - iStartPos
                baInnerResp(i) = Resp(iStartPos + i)
            Next
        End If

        ' Now find the end of the response string
        ' determine reponse string end character
        If Left(msRcvEnd, 1) = Chr(34) Then
            ' The end search runs in the trimmed buffer. When the start and end characters are the
            ' same, StartOffset must step past the start character, or the end is found at index
            ' 0.
            iEndChar = Asc(Mid(msRcvEnd, 2, 1))
            ' Find end point for the data in the inner response array
            iEndPos = FindEndPos(baInnerResp, iEndChar)

            If iEndPos = -1 Then
                ' Couldn't find map end character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & iEndChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf msRcvEnd = "CR" Then
            iEndChar = 13
            ' Find end point for the data in the inner response array
            iEndPos = FindEndPos(baInnerResp, iEndChar)

            If iEndPos = -1 Then
                ' Couldn't find map end character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & iEndChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf msRcvEnd = "LF" Then
            iEndChar = 10
            ' Find end point for the data in the inner response array
            iEndPos = FindEndPos(baInnerResp, iEndChar)

            If iEndPos = -1 Then
                ' Couldn't find map end character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & iEndChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf msRcvEnd = "TAB" Then
            iEndChar = 9
            ' Find end point for the data in the inner response array
            iEndPos = FindEndPos(baInnerResp, iEndChar)

            If iEndPos = -1 Then
                ' Couldn't find map end character
                If Not ActivityLog.Logger Is Nothing Then
                    ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & iEndChar)
                End If
                miRetries = miRetries + 1
                Exit Sub
            End If
        ElseIf IsNumeric(msRcvEnd) Then
            ' end pos is a char count from 1
            ' Find end point for the data in the inner response array
            iEndPos = (CInt(msRcvEnd) - iStartPos - 1)
        Else
            ' end pos is the last position of the inner array
            iEndPos = UBound(baInnerResp)
        End If

        ' Now see if there is an end offset
        If IsNumeric(msEndOffset) Then
            ' add the numeric value to the end pos
            iEndPos = iEndPos + CInt(msEndOffset)      ' Add to base value 
        End If
        If iEndPos > UBound(baInnerResp) Then iEndPos = UBound(baInnerResp)
        If iEndPos < 0 Then
            'This is because our string follows a single location format of 01. It is a bad read in other cases.
            If Not ActivityLog.Logger Is Nothing Then
                ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Receive End Pos < 0")
            End If
            miRetries = miRetries + 1
            Exit Sub
        End If

        ' Now extract the value string 
        sStringVal = ""
        ' The loop includes iEndPos, so an end offset of -1 is needed to leave out the end
        ' character.
        For i = 0 To iEndPos
            sStringVal = sStringVal & Chr(baInnerResp(i))
        Next i

        ' Its assumed that all readings are numeric, so checking response for numeric result
        If IsNumeric(sStringVal) Then
            ' IsNumeric and CSng follow the current culture's decimal separator.
            mfReadValue = CSng(sStringVal)
            ' Good reading, record it.
            miRetries = 0
        Else
            ' not numeric, record fault by incrementing number of retries
            If Not ActivityLog.Logger Is Nothing Then
                ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Receive String Not Numeric")
            End If
            ' A good reading resets the count to 0. Failures in this method add to it without the
            ' cap, and PV keeps its last value until the thread's own failure paths run.
            miRetries = miRetries + 1
        End If

    End Sub

    ''' <summary>
    ''' Example: bytes STX a b STX c with RcvStartCnt=2 return 3. A count below 1, or a non-numeric
    ''' one, acts as 1.
    ''' </summary>
    Private Function FindStartPos(ByVal Resp() As Byte, ByVal Value As Integer) As Integer
        ' Find the n-th occurance of "Value" in the Byte array "Resp" (n from RcvStartCnt)
        ' Returns the array position that indicates the occurance of Value
        ' Returns -1 if no occurance  is found

        Dim i As Integer
        Dim iRcvStartPos As Integer

        FindStartPos = -1

        If Resp Is Nothing Then
            ' No response, so return -1
            Exit Function
        End If

        ' Determine the occurance of the start character needed to select the true string start
        If IsNumeric(msRcvStartCnt) Then
            iRcvStartPos = CInt(msRcvStartCnt)
            If iRcvStartPos < 1 Then
                iRcvStartPos = 1
            End If
        Else
            iRcvStartPos = 1
        End If

        For i = 0 To UBound(Resp)
            If Resp(i) = Value Then
                iRcvStartPos = iRcvStartPos - 1
                If iRcvStartPos < 1 Then
                    ' Found it
                    FindStartPos = i
                    Exit Function
                End If
            End If
        Next i

    End Function

    Private Function FindEndPos(ByVal Resp() As Byte, ByVal Value As Integer) As Integer
        ' Find the first occurance of "Value" in the Byte array "Resp"
        ' Returns the array position that indicates the occurance of Value
        ' Returns -1 if no occurance  is found

        Dim i As Integer

        FindEndPos = -1

        If Resp Is Nothing Then
            ' No response, so return -1
            Exit Function
        End If

        ' Look for the first occurence of the character Value
        For i = 0 To UBound(Resp)
            If Resp(i) = Value Then
                ' Found it
                FindEndPos = i
                Exit Function
            End If
        Next i
    End Function


    ''' <summary>
    ''' Turns the keyword and quoted-text syntax in msWorkingString into raw characters, and stops
    ''' at a DLY token. Example: `"A" DLY500 "B"` first returns "A" with miDelayTime 500 and leaves
    ''' ` "B"` in msWorkingString. The next call returns "B" with miDelayTime 0. Digits outside
    ''' quotes and unmatched letters are dropped.
    ''' </summary>
    Private Function AssembleString() As String
        ' Builds a string that contains contents parced from
        ' Assemble string is called with msWorkingString containing raw data to be assembled 
        ' Upon return, msWorkingString has its assembled contents removed
        ' Assemble string is called with before and after the command string
        ' string insertion. the msWorkingString variable should be loaded with ReqStr or
        ' CmdString appropriately. After assembly in each case, the miDelayTime
        ' variable is set to the delay in milliseconds as specified by the
        ' Variable.
        ' NOTE: if miDelayTime = 0 (not set) the comm thread will immediately
        ' send the command string and run the inner/outer loop to collect data
        ' If delay called for then delay is set accordantly, msWorkingString
        ' returned with assembled contents removed and returns control to the
        ' outer loop (commthread) to issue the delay in a sleep statement.
        ' The AssembleString function stops working when it reaches a delay
        ' command .  It can always be called again after the desired delay to
        ' assemble the next portion of the CmdString.
        ' In this manner, any number of delays can be used to allow responce in
        ' the middle of sending a command string.

        Dim i As Integer
        ' -1 means outside quotes, 0 means a quote was just opened, and a value above 0 counts the
        ' characters taken inside the quotes.
        Dim iQtFlag As Integer = -1
        Dim sWorkChar As String
        Dim sTempStr As String = ""
        Dim sWorkStr As String = ""
        Dim bDelayFlag As Boolean = False

        ' return a string of the data in assembled form

        'Go through and build the string with the requested characters
        For i = 1 To Len(msWorkingString)
            'Get next char out of command string
            sWorkChar = Mid(msWorkingString, i, 1)
            ' Test that char by char
            If bDelayFlag Then
                ' Spaces between DLY and its digits are skipped. Digits are collected until the
                ' first non-digit.
                If IsNumeric(sWorkChar) Then
                    sWorkStr = sWorkStr & sWorkChar        ' Workstr is now the number in ms of delay
                Else
                    If sWorkStr <> "" Then
                        ' delay string has all been received and worked string has been collected. 
                        ' Set the delay time based on workstr and return what we have so far.
                        miDelayTime = CInt(sWorkStr)
                        ' Keeps the character that ended the number, so the next call starts from
                        ' it.
                        msWorkingString = Right(msWorkingString, (Len(msWorkingString) - i + 1)) 'Remove the chars that were processed from the original string.
                        Return sTempStr
                    Else
                        ' Any character other than a space or a digit right after DLY ends
                        ' assembly with miDelayTime 0. The caller's loop then stops, and the rest
                        ' of the string is not sent on this pass.
                        If sWorkChar <> " " Then
                            ' Something other than a delimiter yet not a string. Just return the string, no DLY. 01
                            miDelayTime = 0
                            msWorkingString = Right(msWorkingString, (Len(msWorkingString) - i + 1)) 'Remove the chars that were processed from the original string.
                            Return sTempStr
                        End If
                    End If
                End If
            Else
                If sWorkChar = Chr(34) Then
                    If iQtFlag = -1 Then
                        iQtFlag = 0
                    ElseIf iQtFlag = 0 Then
                        ' Two quotes in a row emit one literal double quote, so `""` cannot
                        ' express an empty string.
                        sTempStr = sTempStr & Chr(34)
                        iQtFlag = -1
                    Else
                        iQtFlag = -1
                    End If
                    sWorkStr = ""
                Else
                    If iQtFlag >= 0 Then
                        ' We are in a string. Get the next char from the working string
                        ' Assume that any character in a string is the content of that string.
                        ' It is assumed no strings are spaces.delimiters.
                        sTempStr = sTempStr & sWorkChar
                        iQtFlag = iQtFlag + 1
                    Else
                        ' See if char is delimiter or part of key word CR or LF,  etc.
                        sWorkStr = sWorkStr & sWorkChar
                        If UCase(sWorkStr) = "CR" Then
                            sTempStr = sTempStr & Chr(13)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "LF" Then
                            sTempStr = sTempStr & Chr(10)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "TAB" Then
                            sTempStr = sTempStr & Chr(9)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "STX" Then
                            sTempStr = sTempStr & Chr(2)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "ETX" Then
                            sTempStr = sTempStr & Chr(3)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "ACK" Then
                            sTempStr = sTempStr & Chr(6)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "NAK" Then
                            sTempStr = sTempStr & Chr(21)
                            sWorkStr = ""
                        ElseIf UCase(sWorkStr) = "DLY" Then
                            sWorkStr = ""
                            bDelayFlag = True
                        ElseIf sWorkChar = " " Then
                            sWorkStr = ""        ' must clear out the work string
                        ElseIf sWorkChar = "&" Then
                            sWorkStr = ""        ' must clear out the work string
                        End If
                    End If
                End If
            End If
        Next i

        ' Reached when the string runs out. A DLY whose number is the last thing in the string is
        ' dropped, because its digits were never ended by another character.
        miDelayTime = 0
        Return sTempStr     'Time to send string.

    End Function


    ''' <summary>
    ''' Same layout as BuildCommandString, but no value is added. Returns Nothing when nothing was
    ''' built, so the thread neither sends nor reads on that pass.
    ''' </summary>
    Private Function BuildRequestString() As Byte()
        ' Builds the proper request string with characters that are
        ' designated by text keywords in the configuration information.
        ' Counts on only letters & and numeric entries
        ' a blank space is ignored.
        ' '&' is treated as a string continuation  and is ignored.
        ' DLY dictates a delay in milliseconds
        ' Takes that string and concatenates "Value" in the proper format
        ' (if any) and appends the ending characters.

        ' Must be below the  assembled request string length
        Dim baWorkingBuf(255) As Byte
        Dim sWorkingStr As String
        Dim i As Integer
        Dim j As Integer
        i = 0

        ' Convert start characters to binary array
        ' start with start of request string
        If UCase(msReqStChar) = "LF" Then
            baWorkingBuf(0) = &HA
            i = 1
        ElseIf UCase(msReqStChar) = "CR" Then
            baWorkingBuf(0) = &HD
            i = 1
        ElseIf UCase(msReqStChar) = "LFCR" Then
            baWorkingBuf(0) = &HA
            baWorkingBuf(1) = &HD
            i = 2
        ElseIf UCase(msReqStChar) = "CRLF" Then
            baWorkingBuf(0) = &HD
            baWorkingBuf(1) = &HA
            i = 2
        ElseIf UCase(msReqStChar) = "TAB" Then
            baWorkingBuf(0) = &H9
            i = 1
        ElseIf UCase(msReqStChar) = "STX" Then
            baWorkingBuf(0) = &H2
            i = 1
        ElseIf UCase(msReqStChar) = "ETX" Then
            baWorkingBuf(0) = &H3
            i = 1
        ElseIf UCase(msReqStChar) = "ACK" Then
            baWorkingBuf(0) = &H6
            i = 1
        ElseIf UCase(msReqStChar) = "NAK" Then
            baWorkingBuf(0) = &H15
            i = 1
        ElseIf Left(msReqStChar, 1) = Chr(34) Then
            ' the offset to the next character is entered in the setup file as
            ' a numeric string in a set a quotes, so we have to parse in only if the
            ' command start char is a set off either ' or ".
            baWorkingBuf(0) = Asc(Mid(msReqStChar, 2, 1))
            i = 1
        ElseIf IsNumeric(msReqStChar) Then
            ' Or it is just an ascii char
            baWorkingBuf(0) = CByte(msReqStChar)
            i = 1
        End If

        ' Now evaluate the request String content and place in working buffer
        ' Assemble the  data into a character string
        sWorkingStr = AssembleString()
        For j = 1 To Len(sWorkingStr)
            baWorkingBuf(i + j - 1) = CByte(Asc(Mid(sWorkingStr, j, 1)))
        Next j
        i = i + Len(sWorkingStr)

        ' Now add the command end characters, if any.
        If msReqEndChar = "LF" Then
            baWorkingBuf(i) = &HA
            i = i + 1
        ElseIf msReqEndChar = "CR" Then
            baWorkingBuf(i) = &HD
            i = i + 1
        ElseIf msReqEndChar = "LFCR" Then
            baWorkingBuf(i) = &HA
            baWorkingBuf(i + 1) = &HD
            i = i + 2
        ElseIf msReqEndChar = "CRLF" Then
            baWorkingBuf(i) = &HD
            baWorkingBuf(i + 1) = &HA
            i = i + 2
        ElseIf UCase(msReqEndChar) = "TAB" Then
            baWorkingBuf(i) = &H9
            i = i + 1
        ElseIf UCase(msReqEndChar) = "STX" Then
            baWorkingBuf(i) = &H2
            i = i + 1
        ElseIf UCase(msReqEndChar) = "ETX" Then
            baWorkingBuf(i) = &H3
            i = i + 1
        ElseIf UCase(msReqEndChar) = "ACK" Then
            baWorkingBuf(i) = &H6
            i = i + 1
        ElseIf UCase(msReqEndChar) = "NAK" Then
            baWorkingBuf(i) = &H15
            i = i + 1
        ElseIf Left(msReqEndChar, 1) = Chr(34) Then
            ' the offset to the next char is entered in the setup file as
            ' the numeric string within qoutes,  so we should parse ' or "
            baWorkingBuf(i) = Asc(Mid(msReqEndChar, 2, 1))
            i = i + 1
        ElseIf IsNumeric(msReqEndChar) Then
            ' or it is just an ascii char
            baWorkingBuf(i) = CByte(msReqEndChar)
            i = i + 1
        End If

        If i > 0 Then
            ReDim Preserve baWorkingBuf(i - 1)
            BuildRequestString = baWorkingBuf
        Else
            BuildRequestString = Nothing
        End If

    End Function

    ''' <summary>
    ''' Function 16 frame: address, 16, register high/low, register count high/low, byte count, data
    ''' words with the high word first, then the CRC. One register gives 11 bytes, two give 13.
    ''' </summary>
    Private Function BuildModbusCommand() As Byte()
        ' Builds the Modbus "Preset Registers" string based on the current "msValue" value
        ' Throws an exception if the addresses in the config file are not numeric
        Dim Result() As Byte
        Dim baCRC(1) As Byte
        Dim iCnt As Integer
        Dim iRegAddr As Integer
        Dim fData As Single
        Dim iData As Integer
        Dim Temp(1) As Short

        ' Validate some parameters
        If Not IsNumeric(msDeviceAddr) Then Throw New Exception("Modbus device address is not numeric.")
        If Not IsNumeric(msCmdAddr) Then Throw New Exception("Modbus request register address is not numeric.")

        If UCase(msCmdDataType) = "FLOAT" Then
            iCnt = 2
            fData = mfCmdValue
            ' On little-endian Windows the 4-byte copy puts the low word of the Single in Temp(0)
            ' and the high word in Temp(1). The frame sends Temp(1) first, so 1.0 goes out as 3F
            ' 80 00 00.
            CpySngToInt(Temp(0), fData, 4)        ' Copy float value to integer array
        ElseIf UCase(msCmdDataType) = "SINGLE" Then
            iCnt = 2
            fData = mfCmdValue
            CpySngToInt(Temp(0), fData, 4)        ' Copy float value to integer array
        ElseIf UCase(msCmdDataType) = "LONG" Then
            iCnt = 2
            ' CInt rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
            iData = CInt(mfCmdValue)            ' Round to integer value
            ' Store data in the integer array
            Temp(0) = ((iData And &HFFFF) Xor &H8000) - &H8000
            ' Example: 70000 splits into Temp(1)=1 and Temp(0)=4464, sent as 00 01 11 70.
            Temp(1) = (((iData >> 16) And &HFFFF) Xor &H8000) - &H8000
        Else
            iCnt = 1
            iData = CInt(mfCmdValue)            ' Round to integer value
            Temp(0) = ((iData And &HFFFF) Xor &H8000) - &H8000
        End If

        ' Build message buffer
        ReDim Result((6 + 2) + iCnt * 2)      ' Size request string according to number of registers to request.
        ' The device address must be 0 to 255, or CByte throws and the thread counts a failed
        ' pass.
        Result(0) = CByte(msDeviceAddr)      ' Address from config data
        Result(1) = 16                      ' Function code
        iRegAddr = CInt(msCmdAddr)           ' Request address
        ' The register address is sent as configured and must be 0 to 65535. For example, 40 gives
        ' 00 28.
        Result(2) = iRegAddr \ 256       ' Register number (high byte)
        Result(3) = iRegAddr Mod 256     ' Register number (low byte)
        Result(4) = 0                       ' No of registers (High byte)
        Result(5) = iCnt                    ' number of registers to request
        Result(6) = iCnt * 2                ' no of bytes to be written

        If iCnt = 2 Then
            Result(7) = (Temp(1) >> 8) And &HFF          ' Byte for high register high byte
            Result(8) = Temp(1) And &HFF        ' Byte for high register low byte
            Result(9) = (Temp(0) >> 8) And &HFF        ' Byte for low register high byte
            Result(10) = Temp(0) And &HFF        ' Byte for low register low byte
            ' The CRC covers bytes 0 to 10. baCRC(0) goes first on the wire.
            CalcCRC16(Result, 11, baCRC)
            Result(11) = baCRC(0)
            Result(12) = baCRC(1)
        Else
            Result(7) = (Temp(0) >> 8) And &HFF          'Register number (high byte)
            Result(8) = Temp(0) And &HFF        'Register number (low byte)
            CalcCRC16(Result, 9, baCRC)
            Result(9) = baCRC(0)
            Result(10) = baCRC(1)
        End If

        BuildModbusCommand = Result

    End Function

    ''' <summary>
    ''' Function 3 frame of 8 bytes: address, 3, start register high/low, count high/low, CRC. It
    ''' also sets msRcvLength, which the thread reads right after to size the read.
    ''' </summary>
    Private Function BuildModbusRequest() As Byte()
        'Builds the Modbus "Read Holding Registers" request based on the 
        ' contents of the configuration data set by the calling class
        ' Throws an exception if the addresses in the config file are not numeric
        Dim iCnt As Integer
        Dim iRegAddr As Integer
        Dim Result(7) As Byte       ' Size request string according to number of registers to request.
        Dim baCRC(1) As Byte

        ' Validate some parameters
        If Not IsNumeric(msDeviceAddr) Then Throw New Exception("Modbus device address is not numeric.")
        If Not IsNumeric(msReqAddr) Then Throw New Exception("Modbus request register address is not numeric.")

        ' Build message buffer
        Result(0) = CByte(msDeviceAddr)      ' Address from config data
        Result(1) = 3                       ' Function code
        iRegAddr = CInt(msReqAddr)           ' Request address
        ' The following shifts two bytes into the response buffer by dividing the register
        ' by 256 and taking the remainder
        Result(2) = iRegAddr \ 256       ' Register number (high byte)
        Result(3) = iRegAddr Mod 256     ' Register number (low byte)
        If UCase(msReqDataType) = "FLOAT" Then
            iCnt = 2                            ' Determine the lenght of the expected return message and set Modbus message request accordingly
            ' The reply holds the address, function and byte count, 2 bytes per register and 2 CRC
            ' bytes: 3 + 4 + 2 = 9 for two registers, and 7 for one.
            msRcvLength = "9"                   ' We <could> dynamically set this but will always want it at 9
        ElseIf UCase(msReqDataType) = "SINGLE" Then
            iCnt = 2
            msRcvLength = "9"
        ElseIf UCase(msReqDataType) = "LONG" Then
            iCnt = 2
            msRcvLength = "9"
        Else
            iCnt = 1
            msRcvLength = "7"
        End If
        Result(4) = 0                       ' No of registers (High byte)
        Result(5) = iCnt                    ' number of registers to request
        ' CRC
        CalcCRC16(Result, 6, baCRC)
        Result(6) = baCRC(0)
        Result(7) = baCRC(1)

        BuildModbusRequest = Result

    End Function

    ''' <summary>
    ''' Checks the address, function code, byte count and CRC in that order. Any mismatch increments
    ''' the retry count and leaves PV unchanged. A Modbus exception reply carries the function code
    ''' with its high bit set, so it fails the function check. A reply shorter than expected throws,
    ''' and the thread's Catch handles it.
    ''' </summary>
    Private Sub ProcessModbusResponse(ByVal Resp() As Byte)
        ' Determines the instrument response 
        ' Does error check
        ' Stores the received value in the PV property
        ' Records a failure by incrementing the retry count

        Dim baCRC(1) As Byte
        Dim iCnt As Integer
        Dim fData As Single
        Dim iData As Integer
        Dim Temp(1) As UShort

        ' Validate some parameters
        If Not IsNumeric(msDeviceAddr) Then Throw New Exception("Modbus device address is not numeric.")
        If Not IsNumeric(msReqAddr) Then Throw New Exception("Modbus request register address is not numeric.")

        If UCase(msReqDataType) = "FLOAT" Then
            iCnt = 2
        ElseIf UCase(msReqDataType) = "SINGLE" Then
            iCnt = 2
        ElseIf UCase(msReqDataType) = "LONG" Then
            iCnt = 2
        Else
            iCnt = 1
        End If

        ' Check device address
        If CByte(msDeviceAddr) <> Resp(0) Then
            ' Device addresses do not match, record the failure by ending the sub
            miRetries = miRetries + 1
            Exit Sub
        End If

        ' Verify that the response is a "Read Holding Registers" Command
        If Resp(1) <> 3 Then
            ' Different command in response, record the failure by exiting the sub
            miRetries = miRetries + 1
            Exit Sub
        End If

        ' Verify correct data length
        If Resp(2) <> (iCnt * 2) Then
            miRetries = miRetries + 1
            Exit Sub
        End If

        ' Verify Checksum - First get the number of data bytes in the response (does not include CRC bytes)
        CalcCRC16(Resp, CInt(iCnt * 2) + 3, baCRC)
        If Resp(CInt(iCnt * 2) + 3) <> baCRC(0) Then
            miRetries = miRetries + 1
            Exit Sub
        End If
        If Resp(CInt(iCnt * 2) + 4) <> baCRC(1) Then
            miRetries = miRetries + 1
            Exit Sub
        End If

        ' Package the data
        If iCnt = 2 Then
            ' The first register is the high word. For FLOAT and SINGLE the two UShorts are copied
            ' back into the Single low word first, so registers 3F80 0000 give 1.0.
            Temp(1) = Resp(3) * 256 + Resp(4)
            Temp(0) = Resp(5) * 256 + Resp(6)
        Else
            Temp(0) = Resp(3) * 256 + Resp(4)
            Temp(1) = 0
        End If

        ' Store or scale value
        If UCase(msReqDataType) = "FLOAT" Or UCase(msReqDataType) = "SINGLE" Then
            ' Copy the values to the PV property
            CpyIntToSng(fData, Temp(0), 4)        ' Copy integer array value to float
            mfReadValue = fData
        Else
            ' Example: registers 0001 1170 give 70000. A single register is read as 0 to 65535.
            iData = CInt(Temp(1)) << 16
            iData = iData + CInt(Temp(0))
            mfReadValue = iData
        End If
        ' Good reading, record it.
        miRetries = 0

    End Sub


    ''' <summary>
    ''' Returns everything after the first occurrence of Param up to the end of the line, spaces
    ''' included. The key matches case-sensitively anywhere in the line. Example: "RcvEnd=CR" with
    ''' "RcvEnd=" gives "CR". Returns "" when the key is absent; the callers then keep the earlier
    ''' value, so a later matching line wins.
    ''' </summary>
    Private Function ExtractParamValue(ByVal InString As String, ByVal Param As String) As String
        ' Searches a string for the parameter Param (e.g. 'READSTART = ') returns
        ' the rest of the string after the parameter.  This will be the
        ' character(s) that defines the parameter
        ' Examples would be quoted character (e.q. '"1') a key world (e.g. 'LF') or a numeric string.

        Dim iPos As Integer
        Dim sTempStr As String

        iPos = InStr(InString, Param)
        If iPos > 0 Then
            iPos = iPos + Len(Param) - 1        ' Advance to last character of the parameter string
            sTempStr = Right(InString, Len(InString) - iPos)
        Else
            sTempStr = ""
        End If

        ExtractParamValue = sTempStr

    End Function

    ''' <summary>
    ''' Sleeps CharSpace ms before each character and holds the EdgePort mutex only around each
    ''' single write. Errors are logged and shown in a message box, not rethrown.
    ''' </summary>
    Private Sub SendStringToSSProbe(ByVal objPort As clsRS232, ByVal SendStr As String)
        ' Sends a command string to the Phase sensor
        Dim i As Integer
        Dim bData(0) As Byte

        If objPort Is Nothing Then Exit Sub
        Try
            EmptyReceiveBuffer(objPort)       ' Empty the receive buffer first
            For i = 1 To Len(SendStr)
                System.Threading.Thread.Sleep(miCharSpace)      ' Write one character then sleep charspace ms
                bData(0) = CByte(Asc(Mid(SendStr, i, 1)))
                ScadaPort.mEdgePortMutex.WaitOne()
                objPort.WriteSingleChar(bData(0), msProtocol)
                ScadaPort.mEdgePortMutex.ReleaseMutex()         ' Need to free EdgePort mutex if in use
            Next i

        Catch exI As Exception
            If Not ActivityLog.Logger Is Nothing Then
                ActivityLog.Logger.LogEvent(clsNBSEventLogger.LogType.ERR, clsNBSEventLogger.LogTargets.FILE, "Exception in SendStringToSSProbe:" & msProtocol) ' We should not have an error in here.
            End If
            MsgBox("SendStringToSSProbe " & exI.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Each read takes up to 100 bytes under the EdgePort mutex. The loop stops only when
    ''' ReceiveData is Nothing. Errors are shown in a message box and not rethrown, so the caller
    ''' goes on to send.
    ''' </summary>
    Private Sub EmptyReceiveBuffer(ByVal objPort As clsRS232)
        ' Empties the receive buffer by reading until a buffer is read that has no data.
        Dim baWorkStr() As Byte
        Dim bHeld As Boolean = False

        Try
            Do
                ScadaPort.mEdgePortMutex.WaitOne()
                bHeld = True
                objPort.Bytes2Read = 100   'was 23 but the Edge sensor responded with more.
                objPort.ReadUARTBuffer()
                baWorkStr = objPort.ReceiveData
                ScadaPort.mEdgePortMutex.ReleaseMutex()
                bHeld = False
            Loop Until baWorkStr Is Nothing

        Catch exI As Exception
            If bHeld Then
                ScadaPort.mEdgePortMutex.ReleaseMutex()
                bHeld = False
            End If
            MsgBox("Empty Receive Buffer " & exI.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Starts from FF FF, and each byte indexes the tables through the running high byte. A Len of
    ''' 0 returns FF FF. Len must not exceed the array length. bResult is replaced by a new 2-byte
    ''' array.
    ''' </summary>
    Private Sub CalcCRC16(ByVal bArray() As Byte, ByVal Len As Integer, ByRef bResult() As Byte)
        ' This routine calculates the CRC for the Modbus - RTU via the
        ' the method described in the modbus standard.
        ' On entry, bArray() is loaded with the data in the modbus
        ' message and Len is loaded with the length of the message.
        ' The Message length does not include room for the CRC value
        ' The calculated CRC bytes will be returned in bResult()  from the function
        ' Upon return, the hi table result byte is placed in bResult(0)
        ' and the lo table result byte is placed in bResult(1)

        Dim Index As Integer
        Dim HiByte As Byte = 255
        Dim LoByte As Byte = 255
        Dim i As Integer

        For i = 0 To Len - 1
            Index = HiByte Xor bArray(i)
            HiByte = LoByte Xor HiCRC(Index)
            LoByte = LoCRC(Index)
        Next i

        ReDim bResult(1)
        bResult(0) = HiByte
        bResult(1) = LoByte

    End Sub

    ''' <summary>
    ''' Fills the 256-entry lookup tables that CalcCRC16 reads. The constructor runs this first, so
    ''' every Modbus frame and reply check sees filled tables.
    ''' </summary>
    Private Sub InitializeCRCTables()

        HiCRC(0) = &H0
        HiCRC(1) = &HC1
        HiCRC(2) = &H81
        HiCRC(3) = &H40
        HiCRC(4) = &H1
        HiCRC(5) = &HC0
        HiCRC(6) = &H80
        HiCRC(7) = &H41
        HiCRC(8) = &H1
        HiCRC(9) = &HC0
        HiCRC(10) = &H80
        HiCRC(11) = &H41
        HiCRC(12) = &H0
        HiCRC(13) = &HC1
        HiCRC(14) = &H81
        HiCRC(15) = &H40
        HiCRC(16) = &H1
        HiCRC(17) = &HC0
        HiCRC(18) = &H80
        HiCRC(19) = &H41
        HiCRC(20) = &H0
        HiCRC(21) = &HC1
        HiCRC(22) = &H81
        HiCRC(23) = &H40
        HiCRC(24) = &H0
        HiCRC(25) = &HC1
        HiCRC(26) = &H81
        HiCRC(27) = &H40
        HiCRC(28) = &H1
        HiCRC(29) = &HC0
        HiCRC(30) = &H80
        HiCRC(31) = &H41
        HiCRC(32) = &H1
        HiCRC(33) = &HC0
        HiCRC(34) = &H80
        HiCRC(35) = &H41
        HiCRC(36) = &H0
        HiCRC(37) = &HC1
        HiCRC(38) = &H81
        HiCRC(39) = &H40
        HiCRC(40) = &H0
        HiCRC(41) = &HC1
        HiCRC(42) = &H81
        HiCRC(43) = &H40
        HiCRC(44) = &H1
        HiCRC(45) = &HC0
        HiCRC(46) = &H80
        HiCRC(47) = &H41
        HiCRC(48) = &H0
        HiCRC(49) = &HC1
        HiCRC(50) = &H81
        HiCRC(51) = &H40
        HiCRC(52) = &H1
        HiCRC(53) = &HC0
        HiCRC(54) = &H80
        HiCRC(55) = &H41
        HiCRC(56) = &H1
        HiCRC(57) = &HC0
        HiCRC(58) = &H80
        HiCRC(59) = &H41
        HiCRC(60) = &H0
        HiCRC(61) = &HC1
        HiCRC(62) = &H81
        HiCRC(63) = &H40
        HiCRC(64) = &H1
        HiCRC(65) = &HC0
        HiCRC(66) = &H80
        HiCRC(67) = &H41
        HiCRC(68) = &H0
        HiCRC(69) = &HC1
        HiCRC(70) = &H81
        HiCRC(71) = &H40
        HiCRC(72) = &H0
        HiCRC(73) = &HC1
        HiCRC(74) = &H81
        HiCRC(75) = &H40
        HiCRC(76) = &H1
        HiCRC(77) = &HC0
        HiCRC(78) = &H80
        HiCRC(79) = &H41
        HiCRC(80) = &H0
        HiCRC(81) = &HC1
        HiCRC(82) = &H81
        HiCRC(83) = &H40
        HiCRC(84) = &H1
        HiCRC(85) = &HC0
        HiCRC(86) = &H80
        HiCRC(87) = &H41
        HiCRC(88) = &H1
        HiCRC(89) = &HC0
        HiCRC(90) = &H80
        HiCRC(91) = &H41
        HiCRC(92) = &H0
        HiCRC(93) = &HC1
        HiCRC(94) = &H81
        HiCRC(95) = &H40
        HiCRC(96) = &H0
        HiCRC(97) = &HC1
        HiCRC(98) = &H81
        HiCRC(99) = &H40
        HiCRC(100) = &H1
        HiCRC(101) = &HC0
        HiCRC(102) = &H80
        HiCRC(103) = &H41
        HiCRC(104) = &H1
        HiCRC(105) = &HC0
        HiCRC(106) = &H80
        HiCRC(107) = &H41
        HiCRC(108) = &H0
        HiCRC(109) = &HC1
        HiCRC(110) = &H81
        HiCRC(111) = &H40
        HiCRC(112) = &H1
        HiCRC(113) = &HC0
        HiCRC(114) = &H80
        HiCRC(115) = &H41
        HiCRC(116) = &H0
        HiCRC(117) = &HC1
        HiCRC(118) = &H81
        HiCRC(119) = &H40
        HiCRC(120) = &H0
        HiCRC(121) = &HC1
        HiCRC(122) = &H81
        HiCRC(123) = &H40
        HiCRC(124) = &H1
        HiCRC(125) = &HC0
        HiCRC(126) = &H80
        HiCRC(127) = &H41
        HiCRC(128) = &H1
        HiCRC(129) = &HC0
        HiCRC(130) = &H80
        HiCRC(131) = &H41
        HiCRC(132) = &H0
        HiCRC(133) = &HC1
        HiCRC(134) = &H81
        HiCRC(135) = &H40
        HiCRC(136) = &H0
        HiCRC(137) = &HC1
        HiCRC(138) = &H81
        HiCRC(139) = &H40
        HiCRC(140) = &H1
        HiCRC(141) = &HC0
        HiCRC(142) = &H80
        HiCRC(143) = &H41
        HiCRC(144) = &H0
        HiCRC(145) = &HC1
        HiCRC(146) = &H81
        HiCRC(147) = &H40
        HiCRC(148) = &H1
        HiCRC(149) = &HC0
        HiCRC(150) = &H80
        HiCRC(151) = &H41
        HiCRC(152) = &H1
        HiCRC(153) = &HC0
        HiCRC(154) = &H80
        HiCRC(155) = &H41
        HiCRC(156) = &H0
        HiCRC(157) = &HC1
        HiCRC(158) = &H81
        HiCRC(159) = &H40
        HiCRC(160) = &H0
        HiCRC(161) = &HC1
        HiCRC(162) = &H81
        HiCRC(163) = &H40
        HiCRC(164) = &H1
        HiCRC(165) = &HC0
        HiCRC(166) = &H80
        HiCRC(167) = &H41
        HiCRC(168) = &H1
        HiCRC(169) = &HC0
        HiCRC(170) = &H80
        HiCRC(171) = &H41
        HiCRC(172) = &H0
        HiCRC(173) = &HC1
        HiCRC(174) = &H81
        HiCRC(175) = &H40
        HiCRC(176) = &H1
        HiCRC(177) = &HC0
        HiCRC(178) = &H80
        HiCRC(179) = &H41
        HiCRC(180) = &H0
        HiCRC(181) = &HC1
        HiCRC(182) = &H81
        HiCRC(183) = &H40
        HiCRC(184) = &H0
        HiCRC(185) = &HC1
        HiCRC(186) = &H81
        HiCRC(187) = &H40
        HiCRC(188) = &H1
        HiCRC(189) = &HC0
        HiCRC(190) = &H80
        HiCRC(191) = &H41
        HiCRC(192) = &H0
        HiCRC(193) = &HC1
        HiCRC(194) = &H81
        HiCRC(195) = &H40
        HiCRC(196) = &H1
        HiCRC(197) = &HC0
        HiCRC(198) = &H80
        HiCRC(199) = &H41
        HiCRC(200) = &H1
        HiCRC(201) = &HC0
        HiCRC(202) = &H80
        HiCRC(203) = &H41
        HiCRC(204) = &H0
        HiCRC(205) = &HC1
        HiCRC(206) = &H81
        HiCRC(207) = &H40
        HiCRC(208) = &H1
        HiCRC(209) = &HC0
        HiCRC(210) = &H80
        HiCRC(211) = &H41
        HiCRC(212) = &H0
        HiCRC(213) = &HC1
        HiCRC(214) = &H81
        HiCRC(215) = &H40
        HiCRC(216) = &H0
        HiCRC(217) = &HC1
        HiCRC(218) = &H81
        HiCRC(219) = &H40
        HiCRC(220) = &H1
        HiCRC(221) = &HC0
        HiCRC(222) = &H80
        HiCRC(223) = &H41
        HiCRC(224) = &H1
        HiCRC(225) = &HC0
        HiCRC(226) = &H80
        HiCRC(227) = &H41
        HiCRC(228) = &H0
        HiCRC(229) = &HC1
        HiCRC(230) = &H81
        HiCRC(231) = &H40
        HiCRC(232) = &H0
        HiCRC(233) = &HC1
        HiCRC(234) = &H81
        HiCRC(235) = &H40
        HiCRC(236) = &H1
        HiCRC(237) = &HC0
        HiCRC(238) = &H80
        HiCRC(239) = &H41
        HiCRC(240) = &H0
        HiCRC(241) = &HC1
        HiCRC(242) = &H81
        HiCRC(243) = &H40
        HiCRC(244) = &H1
        HiCRC(245) = &HC0
        HiCRC(246) = &H80
        HiCRC(247) = &H41
        HiCRC(248) = &H1
        HiCRC(249) = &HC0
        HiCRC(250) = &H80
        HiCRC(251) = &H41
        HiCRC(252) = &H0
        HiCRC(253) = &HC1
        HiCRC(254) = &H81
        HiCRC(255) = &H40

        LoCRC(0) = &H0
        LoCRC(1) = &HC0
        LoCRC(2) = &HC1
        LoCRC(3) = &H1
        LoCRC(4) = &HC3
        LoCRC(5) = &H3
        LoCRC(6) = &H2
        LoCRC(7) = &HC2
        LoCRC(8) = &HC6
        LoCRC(9) = &H6
        LoCRC(10) = &H7
        LoCRC(11) = &HC7
        LoCRC(12) = &H5
        LoCRC(13) = &HC5
        LoCRC(14) = &HC4
        LoCRC(15) = &H4
        LoCRC(16) = &HCC
        LoCRC(17) = &HC
        LoCRC(18) = &HD
        LoCRC(19) = &HCD
        LoCRC(20) = &HF
        LoCRC(21) = &HCF
        LoCRC(22) = &HCE
        LoCRC(23) = &HE
        LoCRC(24) = &HA
        LoCRC(25) = &HCA
        LoCRC(26) = &HCB
        LoCRC(27) = &HB
        LoCRC(28) = &HC9
        LoCRC(29) = &H9
        LoCRC(30) = &H8
        LoCRC(31) = &HC8
        LoCRC(32) = &HD8
        LoCRC(33) = &H18
        LoCRC(34) = &H19
        LoCRC(35) = &HD9
        LoCRC(36) = &H1B
        LoCRC(37) = &HDB
        LoCRC(38) = &HDA
        LoCRC(39) = &H1A
        LoCRC(40) = &H1E
        LoCRC(41) = &HDE
        LoCRC(42) = &HDF
        LoCRC(43) = &H1F
        LoCRC(44) = &HDD
        LoCRC(45) = &H1D
        LoCRC(46) = &H1C
        LoCRC(47) = &HDC
        LoCRC(48) = &H14
        LoCRC(49) = &HD4
        LoCRC(50) = &HD5
        LoCRC(51) = &H15
        LoCRC(52) = &HD7
        LoCRC(53) = &H17
        LoCRC(54) = &H16
        LoCRC(55) = &HD6
        LoCRC(56) = &HD2
        LoCRC(57) = &H12
        LoCRC(58) = &H13
        LoCRC(59) = &HD3
        LoCRC(60) = &H11
        LoCRC(61) = &HD1
        LoCRC(62) = &HD0
        LoCRC(63) = &H10
        LoCRC(64) = &HF0
        LoCRC(65) = &H30
        LoCRC(66) = &H31
        LoCRC(67) = &HF1
        LoCRC(68) = &H33
        LoCRC(69) = &HF3
        LoCRC(70) = &HF2
        LoCRC(71) = &H32
        LoCRC(72) = &H36
        LoCRC(73) = &HF6
        LoCRC(74) = &HF7
        LoCRC(75) = &H37
        LoCRC(76) = &HF5
        LoCRC(77) = &H35
        LoCRC(78) = &H34
        LoCRC(79) = &HF4
        LoCRC(80) = &H3C
        LoCRC(81) = &HFC
        LoCRC(82) = &HFD
        LoCRC(83) = &H3D
        LoCRC(84) = &HFF
        LoCRC(85) = &H3F
        LoCRC(86) = &H3E
        LoCRC(87) = &HFE
        LoCRC(88) = &HFA
        LoCRC(89) = &H3A
        LoCRC(90) = &H3B
        LoCRC(91) = &HFB
        LoCRC(92) = &H39
        LoCRC(93) = &HF9
        LoCRC(94) = &HF8
        LoCRC(95) = &H38
        LoCRC(96) = &H28
        LoCRC(97) = &HE8
        LoCRC(98) = &HE9
        LoCRC(99) = &H29
        LoCRC(100) = &HEB
        LoCRC(101) = &H2B
        LoCRC(102) = &H2A
        LoCRC(103) = &HEA
        LoCRC(104) = &HEE
        LoCRC(105) = &H2E
        LoCRC(106) = &H2F
        LoCRC(107) = &HEF
        LoCRC(108) = &H2D
        LoCRC(109) = &HED
        LoCRC(110) = &HEC
        LoCRC(111) = &H2C
        LoCRC(112) = &HE4
        LoCRC(113) = &H24
        LoCRC(114) = &H25
        LoCRC(115) = &HE5
        LoCRC(116) = &H27
        LoCRC(117) = &HE7
        LoCRC(118) = &HE6
        LoCRC(119) = &H26
        LoCRC(120) = &H22
        LoCRC(121) = &HE2
        LoCRC(122) = &HE3
        LoCRC(123) = &H23
        LoCRC(124) = &HE1
        LoCRC(125) = &H21
        LoCRC(126) = &H20
        LoCRC(127) = &HE0
        LoCRC(128) = &HA0
        LoCRC(129) = &H60
        LoCRC(130) = &H61
        LoCRC(131) = &HA1
        LoCRC(132) = &H63
        LoCRC(133) = &HA3
        LoCRC(134) = &HA2
        LoCRC(135) = &H62
        LoCRC(136) = &H66
        LoCRC(137) = &HA6
        LoCRC(138) = &HA7
        LoCRC(139) = &H67
        LoCRC(140) = &HA5
        LoCRC(141) = &H65
        LoCRC(142) = &H64
        LoCRC(143) = &HA4
        LoCRC(144) = &H6C
        LoCRC(145) = &HAC
        LoCRC(146) = &HAD
        LoCRC(147) = &H6D
        LoCRC(148) = &HAF
        LoCRC(149) = &H6F
        LoCRC(150) = &H6E
        LoCRC(151) = &HAE
        LoCRC(152) = &HAA
        LoCRC(153) = &H6A
        LoCRC(154) = &H6B
        LoCRC(155) = &HAB
        LoCRC(156) = &H69
        LoCRC(157) = &HA9
        LoCRC(158) = &HA8
        LoCRC(159) = &H68
        LoCRC(160) = &H78
        LoCRC(161) = &HB8
        LoCRC(162) = &HB9
        LoCRC(163) = &H79
        LoCRC(164) = &HBB
        LoCRC(165) = &H7B
        LoCRC(166) = &H7A
        LoCRC(167) = &HBA
        LoCRC(168) = &HBE
        LoCRC(169) = &H7E
        LoCRC(170) = &H7F
        LoCRC(171) = &HBF
        LoCRC(172) = &H7D
        LoCRC(173) = &HBD
        LoCRC(174) = &HBC
        LoCRC(175) = &H7C
        LoCRC(176) = &HB4
        LoCRC(177) = &H74
        LoCRC(178) = &H75
        LoCRC(179) = &HB5
        LoCRC(180) = &H77
        LoCRC(181) = &HB7
        LoCRC(182) = &HB6
        LoCRC(183) = &H76
        LoCRC(184) = &H72
        LoCRC(185) = &HB2
        LoCRC(186) = &HB3
        LoCRC(187) = &H73
        LoCRC(188) = &HB1
        LoCRC(189) = &H71
        LoCRC(190) = &H70
        LoCRC(191) = &HB0
        LoCRC(192) = &H50
        LoCRC(193) = &H90
        LoCRC(194) = &H91
        LoCRC(195) = &H51
        LoCRC(196) = &H93
        LoCRC(197) = &H53
        LoCRC(198) = &H52
        LoCRC(199) = &H92
        LoCRC(200) = &H96
        LoCRC(201) = &H56
        LoCRC(202) = &H57
        LoCRC(203) = &H97
        LoCRC(204) = &H55
        LoCRC(205) = &H95
        LoCRC(206) = &H94
        LoCRC(207) = &H54
        LoCRC(208) = &H9C
        LoCRC(209) = &H5C
        LoCRC(210) = &H5D
        LoCRC(211) = &H9D
        LoCRC(212) = &H5F
        LoCRC(213) = &H9F
        LoCRC(214) = &H9E
        LoCRC(215) = &H5E
        LoCRC(216) = &H5A
        LoCRC(217) = &H9A
        LoCRC(218) = &H9B
        LoCRC(219) = &H5B
        LoCRC(220) = &H99
        LoCRC(221) = &H59
        LoCRC(222) = &H58
        LoCRC(223) = &H98
        LoCRC(224) = &H88
        LoCRC(225) = &H48
        LoCRC(226) = &H49
        LoCRC(227) = &H89
        LoCRC(228) = &H4B
        LoCRC(229) = &H8B
        LoCRC(230) = &H8A
        LoCRC(231) = &H4A
        LoCRC(232) = &H4E
        LoCRC(233) = &H8E
        LoCRC(234) = &H8F
        LoCRC(235) = &H4F
        LoCRC(236) = &H8D
        LoCRC(237) = &H4D
        LoCRC(238) = &H4C
        LoCRC(239) = &H8C
        LoCRC(240) = &H44
        LoCRC(241) = &H84
        LoCRC(242) = &H85
        LoCRC(243) = &H45
        LoCRC(244) = &H87
        LoCRC(245) = &H47
        LoCRC(246) = &H46
        LoCRC(247) = &H86
        LoCRC(248) = &H82
        LoCRC(249) = &H42
        LoCRC(250) = &H43
        LoCRC(251) = &H83
        LoCRC(252) = &H41
        LoCRC(253) = &H81
        LoCRC(254) = &H80
        LoCRC(255) = &H40

    End Sub


End Class
