Option Strict Off
Option Explicit On 

Imports System.Threading
''' <summary>
''' Each instance serves one parameter of one serial probe. The constructor reads the configuration
''' and starts a polling thread. That thread alone talks to the port: it sends any pending command,
''' then the request, reads and parses the reply, and sleeps. Callers act only through the
''' properties, SendCmd, SetCalParams and CloseDevice. These just set fields that the thread reads
''' on its next pass, so every caller-side change takes effect with up to one cycle of lag.
''' </summary>
Public Class clsSerialDevice
    Private msConfigFile As String = ""                 'Config file path name
    Private msDriverID As String = ""                   'Driver ID for this serial device
    Private moSerDevMgr As clsRS232PortMgr              'Serial device manager object
    ''' <summary>
    ''' The text "0" marks a device with no usable port. ReadConfigFile sets it on any configuration
    ''' error, and InitializeDevice then takes no port reference, so the polling loop never runs.
    ''' </summary>
    Private msCommPort As String                        'Comm port used by this serial device, a string containing a number.
    Private msCommSettings As String                    'Communication Settings (eg. 9600,8,1,E)
    ''' <summary>
    ''' Compared case-sensitively against "ASCII" and "Modbus", both in ReadConfigFile's validation
    ''' and in every branch of the polling thread. Any other spelling sends nothing.
    ''' </summary>
    Private msProtocol As String = ""                   'Serial protocol (ie. ASCII or Modbus)
    Private moRS232 As clsRS232                         'Low level object for communicating with Comm port
    '-----------------------------------------------------------------------------------------------------------
    'Device Params
    Private msDeviceAddr As String = ""                 'Device Address (Modbus only)
    ''' <summary>
    ''' Selects which numbered parameter section of the config file this instance reads. For
    ''' example, 2 reads the lines under [Param2].
    ''' </summary>
    Private miParam As Integer                          'Param number for process variable
    Private msReqStChar As String = ""                  'The request start character(s) (ie. CR, LF, CRLF, LFCR, &19, TAB) (ASCII)
    ''' <summary>
    ''' Parsed by AssembleString. Quoted text is sent literally, and bare CR, LF, TAB, STX, ETX, ACK
    ''' and NAK become control bytes. DLY followed by digits splits the string into segments that
    ''' are sent with a pause between them.
    ''' </summary>
    Private msReqStr As String = ""                     'The request string for the specific parameter (ASCII)
    Private msReqEndChar As String = ""                 'The request end character(s) (ie. CR, LF, CRLF, LFCR, &19, TAB)
    Private msTimeout As String = ""                    'Timeout to wait for a response for this request
    ''' <summary>
    ''' Numeric text asks for a fixed-length read of that many bytes. Anything else makes the thread
    ''' wait the full timeout and take whatever arrived. BuildModbusRequest overwrites this with "9"
    ''' or "7" on every Modbus request.
    ''' </summary>
    Private msRcvLength As String = ""                  'Expected receive string length
    ''' <summary>
    ''' Either a quote followed by one literal character, or CR, LF or TAB, or a 1-based decimal
    ''' position in the reply. Any other value, including empty, starts parsing at the first byte.
    ''' </summary>
    Private msRcvStart As String = ""                   'Expected receive string start characters or byte value
    Private msRcvStartCnt As String = ""                'Expected receive string start count. Defaults to 1
    ''' <summary>
    ''' Added to the start index after the start character or position is found. Negative results
    ''' are clamped to 0.
    ''' </summary>
    Private msStOffset As String = ""                   'Receive string start offset to value portion
    Private msRcvEnd As String = ""                     'Expected receive string end characters or byte value
    ''' <summary>
    ''' Added to the end index, which is relative to the start. A value of -1 drops the terminator
    ''' itself from the extracted text.
    ''' </summary>
    Private msEndOffset As String = ""                  'Receive string end offset from value portion
    Private msChkSum As String = "N"                    'Is checksum included in the response? Y/N
    Private msCmdStr As String = ""                     'The write command sequence for the specific parameter (ASCII)
    Private msCmdStChar As String = ""                  'The write command start character(s) (ie. CR, LF, CRLF, LFCR, &19, TAB) (ASCII)
    Private msCmdEndChar As String = ""                 'The write command end character(s) (ie. CR, LF, CRLF, LFCR, &19, TAB)
    Private msUpdateInterval As String = ""             'The update interval in seconds
    Private msReqAddr As String = ""                    'Parameter request address (Modbus)
    Private msReqDataType As String = ""                'Request data type (Modbus)
    Private msCmdAddr As String = ""                    'Command register address (Modbus)
    Private msCmdDataType As String = ""                'Command data type (Modbus)
    Private msRequestString As String = ""              'ASCII - Parameter request string
    Private msCmdFormat As String = ""                  'Command format
    'Runtime variables
    Private mfReadValue As Single                       'This is a copy of the last variable read, ie. PV
    Private mfCmdValue As Single                        'This is the last command sent to the BCS or PRG
    ''' <summary>
    ''' Raised by SendCmd and SetCalParams and cleared by the thread just before it builds a
    ''' command. A call made while a command is going out therefore arms another send on the next
    ''' cycle rather than being lost.
    ''' </summary>
    Private mbCmdFlag As Boolean                        'True if mfCmdValue has a new value
    Private miCalStep As Integer                        'To track pH probe calibration steps.
    'Runtime Device Params
    Private miDevAddr As Integer                        'Device Address
    ''' <summary>
    ''' Stored in milliseconds and applied to the port before each request. The TimeOut property
    ''' converts it to and from whole seconds.
    ''' </summary>
    Private miTimeout As Integer                        'Timeout in mS.
    Private miUpdateInterval As Integer                 'The update interval in seconds
    'Serial comm object attributes
    Private mbSerCommFlag As Boolean                    'SerialCommThread continues to execute while True
    ''' <summary>
    ''' The only thread that touches moRS232 for this device. CloseDevice joins it before giving the
    ''' port reference back.
    ''' </summary>
    Private mtSerCommThrd As System.Threading.Thread    'Serial Comm reading, writing thread
    Private miBaud As Integer                           'baud rate
    Private miWordLen As Integer                        'word length
    Private meStopBits As clsRS232.DataStopBit          'stop bits
    Private meParity As clsRS232.DataParity             'Parity
    ''' <summary>
    ''' Lookup tables that InitializeCRCTables fills in the constructor and CalcCRC16 indexes. Every
    ''' Modbus packet built or checked depends on them being filled first.
    ''' </summary>
    Private HiCRC(255) As Byte
    Private LoCRC(255) As Byte
    ''' <summary>
    ''' Set by AssembleString. A nonzero value means the segment just built ended at a DLY marker
    ''' and more text remains, which keeps the send loops in SerialCommThread repeating.
    ''' </summary>
    Private miDelayTime As Integer                      'Delay requested (mS)
    ''' <summary>
    ''' Holds the unsent remainder of the command or request string. AssembleString trims off what
    ''' it has consumed, and the thread reloads this field from msCmdStr or msReqStr before each
    ''' send sequence.
    ''' </summary>
    Private msWorkingString As String                   'Running string
    ''' <summary>
    ''' Counts failed cycles. Status reports stopped at 3 or more. The thread caps the count at 3
    ''' and zeroes mfReadValue when a further failure arrives. A numeric ASCII reply resets it to 0.
    ''' </summary>
    Private miRetries As Integer                        'The number of retry attempts, should be 3 or less.
    Private miPhaseMax As Integer                       'Parameter value for pH probe cal step 1, fluid at 10 degrees
    Private miPhaseMin As Integer                       'Parameter value for pH probe cal step 2, fluid at 7 degrees
    Private midpH As Integer                            'Parameter value for pH probe cal step 1, 28 degrees Slope advance
    Private mipH0 As Integer                            'Parameter value for pH probe cal step 2, 28 degrees Zero advance
    ''' <summary>
    ''' 0 sends each packet in one write. Any other value is the pause in milliseconds before every
    ''' single byte. ReadConfigFile clamps file values to 2 through 5000.
    ''' </summary>
    Private miCharSpace As Integer                      'Outbound char to char delay, was a trimmer pot
    Private msResponse As String                        'Latest response string minus first char
    ''' <summary>
    ''' While True, the thread skips all port traffic and checks the flag again every second.
    ''' </summary>
    Private mbPauseCommThread As Boolean                'Pause communicating with probe.
    Dim mbCommWasOpen As Boolean = False                'If comm port was open on entry to Freeze mode.

    ''' <summary>
    ''' RtlMoveMemory copies raw bytes without numeric conversion. These declarations move the four
    ''' bytes of a Single into two 16-bit words and back, and every call here passes a length of 4.
    ''' </summary>
    Private Declare Sub CpySngToInt Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Short, ByRef Source As Single, ByVal Length As Long)
    Private Declare Sub CpyIntToSng Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Single, ByRef Source As UShort, ByVal Length As Long)

    ReadOnly Property PV() As Single
        Get
            PV = mfReadValue
        End Get
    End Property
    ReadOnly Property SSType() As String
        Get
            SSType = msProtocol
        End Get
    End Property
    ''' <summary>
    ''' Returns 1 both when no port object exists and when miRetries has reached 3. A device with a
    ''' bad configuration and a device that stopped answering therefore look the same to callers.
    ''' </summary>
    ReadOnly Property Status() As Integer
        Get
            If miRetries >= 3 Or moRS232 Is Nothing Then
                Status = 1                  'Stopped
            Else
                Status = 0                  'Running
            End If
        End Get
    End Property
    ''' <summary>
    ''' Integer division truncates, so 200 ms reads back as 0 and 1500 ms as 1. Setting 2 stores
    ''' 2000 ms, which the thread applies on its next request.
    ''' </summary>
    Property TimeOut() As Integer
        Get
            TimeOut = miTimeout \ 1000
        End Get
        Set(ByVal Value As Integer)
            miTimeout = Value * 1000
        End Set
    End Property
    ''' <summary>
    ''' Read by the thread before every byte it writes, so a change applies from the next byte sent.
    ''' 0 switches to whole-packet writes.
    ''' </summary>
    Property CharSpace() As Integer
        Get
            CharSpace = miCharSpace
        End Get
        Set(ByVal Value As Integer)
            miCharSpace = Value
        End Set
    End Property
    ''' <summary>
    ''' Also reachable from other threads. The polling thread tests it once per pass, so a pause
    ''' begins only after any exchange in progress has ended.
    ''' </summary>
    Property PauseCommThread() As Boolean
        Get
            PauseCommThread = mbPauseCommThread
        End Get
        Set(ByVal Value As Boolean)
            mbPauseCommThread = Value
        End Set
    End Property
    ''' <summary>
    ''' Acts only when msProtocol is "SSpH". Each value is scaled by 100 into an Integer, so 6.86
    ''' becomes 686, and the step counter returns to 0. Raising mbCmdFlag makes the thread send a
    ''' command on its next cycle.
    ''' </summary>
    Public Sub SetCalParams(ByVal fMax As Single, ByVal fMin As Single, ByVal dpH As Single, ByVal pH0 As Single)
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
    ''' Stores the value and raises the flag only. The thread sends on its next cycle, which can be
    ''' up to one update interval away. Two calls inside that window send only the later value.
    ''' </summary>
    Public Sub SendCmd(ByVal Value As Single)
        'Send command to Probe.
        mfCmdValue = Value
        mbCmdFlag = True
    End Sub
    ''' <summary>
    ''' Order matters here. The CRC tables must exist before any Modbus packet is built.
    ''' ReadConfigFile must set the settings and protocol before InitializeDevice reads them and
    ''' starts the thread. CommPort is kept as its decimal text, so 0 becomes "0".
    ''' </summary>
    Public Sub New(ByVal ConfigFile As String, ByVal Param As Integer, ByVal CommPort As Integer, ByVal DevMgr As clsRS232PortMgr)
        msConfigFile = ConfigFile
        msCommPort = CommPort
        miParam = Param
        moSerDevMgr = DevMgr
        ' The default spacing of 20 ms applies unless ReadConfigFile finds a CharSpace value.
        miCharSpace = 20
        mbPauseCommThread = False
        miRetries = 0
        InitializeCRCTables()
        ReadConfigFile()
        InitializeDevice()
    End Sub
    Public Sub CloseDevice()
        'Kill the comm thread
        mbSerCommFlag = False                                                   'instruct to exit
        If Not (mtSerCommThrd Is Nothing) Then mtSerCommThrd.Join(5000)         'Wait for exit
        mtSerCommThrd = Nothing
        If Not (moRS232 Is Nothing) Then
            'close the port object
            moSerDevMgr.ReleaseCommPortRef(msCommPort)
            moRS232 = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Works in two passes. First it sorts the lines into three section strings, each line ending
    ''' in CR. Then it splits each string back into lines and looks for known keys on every line,
    ''' with later lines overwriting earlier values. Any exception, such as a missing file, sets
    ''' msCommPort to "0".
    ''' </summary>
    Private Sub ReadConfigFile()
        'Locals
        Dim strOneLine As String        'One line from the object's config file
        Dim strResult As String         'Result of Extracting a param value from a string.
        Dim intCommaLoc As Integer      'Location of Comma in String.
        Dim intCommaLoc2 As Integer     'Location of Comma in String.
        Dim strTmp As String            'Temp used when converting string values to Ints
        Dim strCommSection As String    'Holds the [Comm Parameters] section of the config file.
        Dim strDriverSection As String  'Holds the [Driver] section of the config file.
        Dim strParamSection As String   'Holds the [Param#] section of the config file.
        Dim strWorking As String        'For holding section text
        Dim objFileReader As System.IO.StreamReader    'Object for raw config file output

        msCommSettings = ""             'Init to null before looking for any settings in the config file.
        ' The reader is closed only on the normal path. An exception before Close leaves it to be
        ' collected.
        Try
            'First read the config file into 3 sections, [Comm Parameters], [Driver], [Param#]
            objFileReader = New System.IO.StreamReader(msConfigFile)
            strCommSection = ""
            strDriverSection = ""
            strParamSection = ""
            strWorking = ""
            strOneLine = objFileReader.ReadLine()
            While Not (strOneLine Is Nothing)
                ' Headers match anywhere in a line. This instance's own [ParamN] is tested before
                ' the generic "[Param" test, so any other parameter section turns collection off.
                ' Other unrecognised headers change nothing, so their lines go to whichever
                ' section was active. Lines before any header are dropped.
                If InStr(strOneLine, "[Comm Parameters]") > 0 Then
                    strWorking = "Comm"
                ElseIf InStr(strOneLine, "[Driver]") > 0 Then
                    strWorking = "Driver"
                ElseIf InStr(strOneLine, "[Param" & miParam & "]") > 0 Then
                    strWorking = "Params"
                ElseIf InStr(strOneLine, "[Param") > 0 Then
                    strWorking = ""
                ElseIf strWorking = "Comm" Then
                    'Append to Comm Section
                    strCommSection = strCommSection & strOneLine & vbCr
                ElseIf strWorking = "Driver" Then
                    'Append to Driver Section
                    strDriverSection = strDriverSection & strOneLine & vbCr
                ElseIf strWorking = "Params" Then
                    strParamSection = strParamSection & strOneLine & vbCr
                End If
                strOneLine = objFileReader.ReadLine()
            End While
            objFileReader.Close()
            'Process the Comm section
            intCommaLoc = InStr(strCommSection, vbCr)
            If intCommaLoc > 0 Then
                strOneLine = Microsoft.VisualBasic.Left(strCommSection, intCommaLoc - 1)
                strCommSection = Microsoft.VisualBasic.Right(strCommSection, Len(strCommSection) - intCommaLoc)
            Else
                strOneLine = Nothing
            End If
            While Not (strOneLine Is Nothing)
                'Extract the Parameter Value for CommSettings.
                strResult = ExtractParamValue(strOneLine, "CommSettings=")
                If strResult <> "" Then msCommSettings = strResult
                'Extract the Parameter Value for CharSpace.
                strResult = ExtractParamValue(strOneLine, "CharSpace=")
                ' A stored 0 is kept to mean no spacing. Values of 1 rise to 2, values over 5000
                ' fall to 5000, and non-numeric text gives 20.
                If strResult <> "" Then
                    If IsNumeric(strResult) Then
                        miCharSpace = CInt(strResult)
                        If miCharSpace <> 0 Then
                            If miCharSpace < 2 Then miCharSpace = 2 'min
                            If miCharSpace > 5000 Then miCharSpace = 5000 '5 seconds is the max
                        End If
                    Else
                        miCharSpace = 20                                            'Default
                    End If
                End If
                'Location a CR in remaining comm section and extract the line.
                intCommaLoc = InStr(strCommSection, vbCr)
                If intCommaLoc > 0 Then
                    strOneLine = Microsoft.VisualBasic.Left(strCommSection, intCommaLoc - 1)
                    strCommSection = Microsoft.VisualBasic.Right(strCommSection, Len(strCommSection) - intCommaLoc)
                Else
                    strOneLine = Nothing
                End If
            End While
            'Process the Driver section
            intCommaLoc = InStr(strDriverSection, vbCr)
            If intCommaLoc > 0 Then
                strOneLine = Microsoft.VisualBasic.Left(strDriverSection, intCommaLoc - 1)
                strDriverSection = Microsoft.VisualBasic.Right(strDriverSection, Len(strDriverSection) - intCommaLoc)
            Else
                strOneLine = Nothing
            End If
            While Not (strOneLine Is Nothing)
                'Extract the Parameter Value for DriverID.
                strResult = ExtractParamValue(strOneLine, "DriverID=")
                If strResult <> "" Then msDriverID = strResult
                'Extract the Parameter Value for Protocol.
                strResult = ExtractParamValue(strOneLine, "Protocol=")
                If strResult <> "" Then msProtocol = strResult
                'Extract the Parameter Value for DeviceAddress.
                strResult = ExtractParamValue(strOneLine, "DeviceAddress=")
                If strResult <> "" Then msDeviceAddr = strResult
                'Locate a CR in remaining Driver section and extract the line.
                intCommaLoc = InStr(strDriverSection, vbCr)
                If intCommaLoc > 0 Then
                    strOneLine = Microsoft.VisualBasic.Left(strDriverSection, intCommaLoc - 1)
                    strDriverSection = Microsoft.VisualBasic.Right(strDriverSection, Len(strDriverSection) - intCommaLoc)
                Else
                    strOneLine = Nothing
                End If
            End While
            'Process the Params section
            intCommaLoc = InStr(strParamSection, vbCr)
            If intCommaLoc > 0 Then
                strOneLine = Microsoft.VisualBasic.Left(strParamSection, intCommaLoc - 1)
                strParamSection = Microsoft.VisualBasic.Right(strParamSection, Len(strParamSection) - intCommaLoc)
            Else
                strOneLine = Nothing
            End If
            While Not (strOneLine Is Nothing)
                'Extract the Parameter Values for each.
                strResult = ExtractParamValue(strOneLine, "ReqStartChar=")
                If strResult <> "" Then msReqStChar = strResult
                strResult = ExtractParamValue(strOneLine, "ReqString=")
                If strResult <> "" Then msReqStr = strResult
                strResult = ExtractParamValue(strOneLine, "ReqEndChar=")
                If strResult <> "" Then msReqEndChar = strResult
                strResult = ExtractParamValue(strOneLine, "Timeout=")
                If strResult <> "" Then msTimeout = strResult
                strResult = ExtractParamValue(strOneLine, "RcvStart=")
                If strResult <> "" Then msRcvStart = strResult
                strResult = ExtractParamValue(strOneLine, "RcvStartCnt=")
                If strResult <> "" Then msRcvStartCnt = strResult
                strResult = ExtractParamValue(strOneLine, "RcvLength=")
                If strResult <> "" Then msRcvLength = strResult
                strResult = ExtractParamValue(strOneLine, "StartOffset=")
                If strResult <> "" Then msStOffset = strResult
                strResult = ExtractParamValue(strOneLine, "RcvEnd=")
                If strResult <> "" Then msRcvEnd = strResult
                strResult = ExtractParamValue(strOneLine, "EndOffset=")
                If strResult <> "" Then msEndOffset = strResult
                strResult = ExtractParamValue(strOneLine, "CheckSum=")
                If strResult <> "" Then msChkSum = strResult
                strResult = ExtractParamValue(strOneLine, "CmdStartChar=")
                If strResult <> "" Then msCmdStChar = strResult
                strResult = ExtractParamValue(strOneLine, "CmdString=")
                If strResult <> "" Then msCmdStr = strResult
                strResult = ExtractParamValue(strOneLine, "CmdFormat=")
                If strResult <> "" Then msCmdFormat = strResult
                strResult = ExtractParamValue(strOneLine, "CmdEndChar=")
                If strResult <> "" Then msCmdEndChar = strResult
                strResult = ExtractParamValue(strOneLine, "UpdateInterval=")
                If strResult <> "" Then msUpdateInterval = strResult
                strResult = ExtractParamValue(strOneLine, "ReqAddress=")
                If strResult <> "" Then msReqAddr = strResult
                strResult = ExtractParamValue(strOneLine, "ReqDataType=")
                If strResult <> "" Then msReqDataType = strResult
                strResult = ExtractParamValue(strOneLine, "CmdAddress=")
                If strResult <> "" Then msCmdAddr = strResult
                strResult = ExtractParamValue(strOneLine, "CmdDataType=")
                If strResult <> "" Then msCmdDataType = strResult
                'Locate a CR in remaining Param section and extract the line.
                intCommaLoc = InStr(strParamSection, vbCr)
                If intCommaLoc > 0 Then
                    strOneLine = Microsoft.VisualBasic.Left(strParamSection, intCommaLoc - 1)
                    strParamSection = Microsoft.VisualBasic.Right(strParamSection, Len(strParamSection) - intCommaLoc)
                Else
                    strOneLine = Nothing
                End If
            End While
            ' Every failure below shows a message box and sets msCommPort to "0". That leaves
            ' moRS232 unset in InitializeDevice and the thread idle.
            If msCommPort = "0" Then
                'No Comm Port specified
                MsgBox("No comm port specified in serial config file.")
            Else
                If IsNumeric(msCommPort) = False Then
                    MsgBox("The specified comm port is not numeric.")
                    msCommPort = "0"
                Else
                    If msCommSettings = "" Then
                        MsgBox("No comm settings string specified in serial config file.")
                        msCommPort = "0"
                    Else
                        ' For example, "9600,8,1,E" has commas at 5, 7 and 9, giving baud 9600, 8
                        ' data bits and 1 stop bit. A third comma is required, so "9600,8,1" is
                        ' rejected as having invalid stop bits. Each field must be non-empty
                        ' because adjacent commas fail the position checks.
                        intCommaLoc = InStr(msCommSettings, ",")
                        If intCommaLoc > 1 Then
                            'Get the port speed (baud).
                            strTmp = Microsoft.VisualBasic.Left(msCommSettings, intCommaLoc - 1)
                            If IsNumeric(strTmp) Then
                                miBaud = CInt(strTmp)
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
                        ' The search starts just after the first comma, and the word length must
                        ' lie strictly between the two commas.
                        intCommaLoc2 = InStr(intCommaLoc + 1, msCommSettings, ",")
                        If intCommaLoc2 > intCommaLoc + 1 Then
                            'Get the word length.
                            strTmp = Mid(msCommSettings, intCommaLoc + 1, intCommaLoc2 - intCommaLoc - 1)
                            If IsNumeric(strTmp) Then
                                miWordLen = CInt(strTmp)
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
                        intCommaLoc = InStr(intCommaLoc2 + 1, msCommSettings, ",")
                        If intCommaLoc > intCommaLoc2 + 1 Then
                            'Get the stop bits.
                            strTmp = Mid(msCommSettings, intCommaLoc2 + 1, intCommaLoc - intCommaLoc2 - 1)
                            If IsNumeric(strTmp) Then
                                ' intCommaLoc2 is reused to hold the stop-bit count. 2 or more
                                ' selects two stop bits, while 1 or 0 selects one.
                                intCommaLoc2 = CInt(strTmp)
                                If intCommaLoc2 > 1 Then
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
                        'Get the parity
                        If InStr(msCommSettings, "E") > 0 Then
                            meParity = clsRS232.DataParity.PARITY_EVEN
                        ElseIf InStr(msCommSettings, "O") > 0 Then
                            meParity = clsRS232.DataParity.PARITY_ODD
                        ElseIf InStr(msCommSettings, "M") > 0 Then
                            meParity = clsRS232.DataParity.PARITY_MARK
                        Else
                            meParity = clsRS232.DataParity.PARITY_NONE
                        End If

                        ' Reached only when the comm settings parsed. An unknown protocol disables
                        ' the port in the same way as a bad setting.
                        If msProtocol <> "ASCII" And msProtocol <> "Modbus" Then
                            MsgBox("No valid protocol specified in serial config file.")
                            msCommPort = "0"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'Clean up anything that needs to be cleaned up and then
            msCommPort = "0"
            MsgBox("Error reading serial device configuration file.")
        End Try
    End Sub
    ''' <summary>
    ''' Only ports 24 through 31 get a reference. Any other number, including "0", leaves moRS232
    ''' Nothing, so the thread's loop condition fails at once and Status reports 1.
    ''' </summary>
    Private Sub InitializeDevice()
        Dim lngPort As Integer      'Port Number

        lngPort = CInt(msCommPort)
        If lngPort > 23 And lngPort < 32 Then
            'Get a reference to the specified comm port
            moRS232 = moSerDevMgr.GetCommPortRef(msCommPort)
        End If
        'Device Address specified ?
        If IsNumeric(msDeviceAddr) Then
            miDevAddr = CInt(msDeviceAddr)
        Else
            miDevAddr = 0             'Assume no address specified
        End If
        'Timeout specified ?
        If IsNumeric(msTimeout) Then
            miTimeout = CInt(msTimeout)
        Else
            miTimeout = 200     'Assume default of 200 mS
        End If
        'Update interval specified?
        If IsNumeric(msUpdateInterval) Then
            miUpdateInterval = CInt(msUpdateInterval)
        Else
            miUpdateInterval = 5        'Assume 5 seconds
        End If
        'Make sure mutex is created.
        If mEdgePortMutex Is Nothing Then mEdgePortMutex = New Mutex(False)
        'Now start the Serial Comm thread for this device
        mtSerCommThrd = New System.Threading.Thread(AddressOf SerialCommThread)
        mtSerCommThrd.Start()
    End Sub
    ''' <summary>
    ''' Each pass runs the optional command, then the request, then the read and parse, then a sleep
    ''' of UpdateInterval seconds. Any exception counts as a failure, releases mEdgePortMutex and
    ''' the manager's comm mutex if this thread holds them, and waits one second. The loop ends
    ''' when CloseDevice clears mbSerCommFlag or when there is no port object.
    ''' </summary>
    Private Sub SerialCommThread()
        'Locals
        Dim lngIdx As Integer
        Dim lngIdx2 As Integer
        Dim boolWait As Boolean             'True if we need to Wait for Comm Port.
        Dim bArray() As Byte = Nothing
        Dim baRcvBuff() As Byte = Nothing
        'Loop continually until all processing is required
        mbSerCommFlag = True
        mbCommWasOpen = True
        ' Starting the count at 0 makes Status report running until real failures accumulate.
        miRetries = 0
        Do While mbSerCommFlag And Not moRS232 Is Nothing
            If mbPauseCommThread = False Then
                Try
                    ' The flag is cleared before sending, so a new SendCmd arriving mid-send is
                    ' kept for the next cycle.
                    If mbCmdFlag Then
                        'Send Command to Probe
                        mbCmdFlag = False
                        'Send command string first
                        msWorkingString = msCmdStr
                        If msWorkingString <> "" Then
                            ' Each pass sends one DLY-delimited segment, and the loop repeats
                            ' while AssembleString reports a delay. For `"SP" DLY500 "GO" CR`, the
                            ' first pass sends SP and sleeps 500 ms. The second sends GO, CR and
                            ' the value, then sleeps 100 ms and leaves.
                            Do
                                If msProtocol = "ASCII" Then
                                    bArray = BuildCommandString()
                                ElseIf msProtocol = "Modbus" Then
                                    ' Modbus packets have no DLY segments, so the delay is forced
                                    ' to 0 and the loop runs once.
                                    bArray = BuildModbusCommand()
                                    miDelayTime = 0                 'Disable delay
                                Else
                                    miDelayTime = 0                 'Don't know which protocol, disable delay
                                End If
                                'Make sure we're supposed to send a command to a serial probe
                                If msProtocol = "ASCII" Or msProtocol = "Modbus" Then
                                    'Send the Command
                                    If Not boolWait Then boolWait = moSerDevMgr.WaitForCommMutex(msCommPort)
                                    If boolWait Then
                                        'We got the mutex.
                                        moRS232.Close()                     'First close the port
                                        moRS232.BaudRate = miBaud
                                        moRS232.DataBit = miWordLen
                                        moRS232.Parity = meParity
                                        moRS232.StopBit = meStopBits
                                        moRS232.Open()                      'reopen it
                                        If moRS232.IsOpen = False Then
                                            'Try again
                                            Throw New ApplicationException("Unable to open Comm " & msCommPort)
                                        End If
                                        'OK to send now
                                        If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Sending RS232 command - " & ByteArrayToHexStr(bArray))
                                        'Make sure no data waiting in the Rec buffer
                                        EmptyReceiveBuffer(moRS232)
                                        mEdgePortMutex.WaitOne()
                                        ' With spacing set, each byte is preceded by a sleep. A
                                        ' 10-byte packet at 20 ms therefore takes at least 200 ms,
                                        ' all while mEdgePortMutex is held.
                                        If miCharSpace = 0 Then
                                            moRS232.TransmitData = bArray
                                            moRS232.Write()
                                        Else
                                            For lngIdx = 0 To UBound(bArray)
                                                Thread.Sleep(miCharSpace)               'Delay between chars
                                                moRS232.WriteSingleChar(bArray(lngIdx), "ScaleThread")
                                            Next
                                        End If
                                        mEdgePortMutex.ReleaseMutex()
                                        ' The command path keeps the manager's mutex only for the
                                        ' send. No reply is read for commands.
                                        moSerDevMgr.ReleaseCommMutex(msCommPort)
                                        boolWait = False
                                    End If
                                End If
                                If miDelayTime <> 0 Then
                                    Thread.Sleep(miDelayTime)           'Wait for Delay time (mS).
                                Else
                                    Thread.Sleep(100)                   'short pause between cmd and requests.
                                End If
                            Loop While miDelayTime <> 0
                        End If
                    End If
                    'Handle the Request String next
                    'Send the request string
                    msWorkingString = msReqStr
                    ' Reset so that an empty request string, or a builder that returns Nothing,
                    ' skips the receive step below.
                    bArray = Nothing    'Assume no Request String
                    If msWorkingString <> "" Then
                        Do
                            'Build the array containing the request string and the start and end chars
                            'We're cycling in this Do loop until all Delays have expired.
                            If msProtocol = "ASCII" Then
                                bArray = BuildRequestString()
                            ElseIf msProtocol = "Modbus" Then
                                bArray = BuildModbusRequest()
                                miDelayTime = 0                 'Disable delay
                            Else
                                miDelayTime = 0                 'Don't know which protocol, disable delay
                            End If
                            'Make sure we're supposed to send a request to a serial device before
                            'wasting time looking for a response a response.
                            If msProtocol = "ASCII" Or msProtocol = "Modbus" Then
                                'Send the Request
                                If Not boolWait Then boolWait = moSerDevMgr.WaitForCommMutex(msCommPort)
                                If boolWait Then
                                    'We got the mutex.
                                    moRS232.Close()                     'First close the port
                                    moRS232.BaudRate = miBaud
                                    moRS232.DataBit = miWordLen
                                    moRS232.Parity = meParity
                                    moRS232.StopBit = meStopBits
                                    moRS232.Open()                      'reopen it
                                    If moRS232.IsOpen = False Then
                                        'Try again
                                        Throw New ApplicationException("Unable to open Comm " & msCommPort)
                                    End If
                                    ' The timeout is set before sending so that the fixed-length
                                    ' read below waits the configured time.
                                    moRS232.Timeout = miTimeout
                                    'OK to send now
                                    If Not (bArray Is Nothing) Then
                                        If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Sending RS232 request - " & ByteArrayToHexStr(bArray) & " : CharSpace is " & miCharSpace)
                                        'Handle the Rec buffer
                                        EmptyReceiveBuffer(moRS232)
                                        mEdgePortMutex.WaitOne()
                                        If miCharSpace = 0 Then
                                            moRS232.TransmitData = bArray
                                            moRS232.Write()
                                        Else
                                            For lngIdx2 = 0 To UBound(bArray)
                                                Thread.Sleep(miCharSpace)               'Delay between chars
                                                moRS232.WriteSingleChar(bArray(lngIdx2), "ScaleThread")
                                            Next
                                        End If
                                        mEdgePortMutex.ReleaseMutex()
                                    End If
                                End If
                            End If
                            If miDelayTime <> 0 Then
                                Thread.Sleep(miDelayTime)           'Wait for Delay time (mS).
                            Else
                                Thread.Sleep(100)                   'short pause between cmd and requests.
                            End If
                        Loop While miDelayTime <> 0
                    End If
                    'Now attempt to Receive and process the response
                    If Not (bArray Is Nothing) Then
                        ' boolWait being True means this cycle holds the manager's mutex and has
                        ' sent its request, so it must read and then release. Without it nothing
                        ' was sent, and no reply, not the last cycle's, is parsed.
                        baRcvBuff = Nothing
                        If boolWait Then
                            'Read response
                            If IsNumeric(msRcvLength) Then
                                moRS232.Bytes2Read = CInt(msRcvLength)     'Now set the length to read
                                moRS232.Read()
                            Else
                                Thread.Sleep(miTimeout)
                                mEdgePortMutex.WaitOne()
                                moRS232.Bytes2Read = 255
                                moRS232.ReadUARTBuffer()
                                mEdgePortMutex.ReleaseMutex()
                            End If
                            'Grab the receive buffer
                            baRcvBuff = moRS232.ReceiveData
                            ' The port is closed after every exchange. The next exchange reopens
                            ' it with this device's settings.
                            moRS232.Close()                     'Close the port
                            moSerDevMgr.ReleaseCommMutex(msCommPort)    'Release mutex
                            boolWait = False
                        End If
                        If msProtocol = "ASCII" Then
                            'got a response from the ASCII device?
                            If Not (baRcvBuff Is Nothing) Then
                                'Yes, process the response
                                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Received RS232 response - " & ByteArrayToHexStr(baRcvBuff))
                                ProcessResponseString(baRcvBuff)
                            Else
                                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Receive timeout with no response.")
                                'No response or incomplete response
                                miRetries += 1
                                If miRetries > 3 Then
                                    miRetries = 3
                                    mfReadValue = 0
                                End If
                            End If
                        ElseIf msProtocol = "Modbus" Then
                            'Got a parameter value (a response from the probe.)
                            If Not (baRcvBuff Is Nothing) Then
                                'Yes, process the response
                                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Received RS232 response - " & ByteArrayToHexStr(baRcvBuff))
                                ProcessModbusResponse(baRcvBuff)
                            Else
                                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Receive timeout with no response.")
                                'No response or incomplete response
                                miRetries += 1
                                If miRetries > 3 Then
                                    miRetries = 3
                                    mfReadValue = 0
                                End If
                            End If
                        End If
                    End If
                    ' The sleep is inside the Try, so a cycle that throws skips it and uses the
                    ' one-second wait instead.
                    Thread.Sleep(miUpdateInterval * 1000)       'Now wait for the update interval
                Catch ex As Exception
                    miRetries += 1
                    If miRetries > 3 Then
                        miRetries = 3
                        mfReadValue = 0
                    End If
                    'Just in case thread has the mutex after exception
                    Try
                        mEdgePortMutex.ReleaseMutex()
                    Catch ex2 As Exception

                    End Try
                    If boolWait Then
                        moSerDevMgr.ReleaseCommMutex(msCommPort)
                        boolWait = False
                    End If
                    Thread.Sleep(1000)
                End Try
            Else            'Write orders are paused.
                Thread.Sleep(1000)
            End If
        Loop
        ' After the loop ends, PV reads 0 rather than the last value.
        mfReadValue = 0                     'Replace exception value
    End Sub
    ''' <summary>
    ''' Fills a 256-byte buffer with the start byte, the assembled segment, the value (final segment
    ''' only) and the end byte, then trims it. For example, no start char, CmdString `"SP"`,
    ''' CmdFormat "0.00", value 7.5 and CmdEndChar CR give S P 7 . 5 0 13, seven bytes. Exceeding
    ''' 256 bytes throws, and the thread counts that as a failure.
    ''' </summary>
    Private Function BuildCommandString() As Byte()
        'Return Value: Reference to a byte array containing the characters in the command string.
        'Locals
        Dim bArray(255) As Byte
        Dim lngIdx As Integer
        Dim lngLength As Integer
        Dim lngCnt As Integer
        Dim strTmp As String

        'Fill in the start char first
        If UCase(msCmdStChar) = "LF" Then
            bArray(0) = 10
            lngCnt = 1
        ElseIf UCase(msCmdStChar) = "CR" Then
            bArray(0) = 13
            lngCnt = 1
        ElseIf UCase(msCmdStChar) = "LFCR" Then
            bArray(0) = 10
            bArray(1) = 13
            lngCnt = 2
        ElseIf UCase(msCmdStChar) = "CRLF" Then
            bArray(0) = 13
            bArray(1) = 10
            lngCnt = 2
        ElseIf UCase(msCmdStChar) = "TAB" Then
            bArray(0) = 9
            lngCnt = 1
        ElseIf UCase(msCmdStChar) = "STX" Then
            bArray(0) = 2
            lngCnt = 1
        ElseIf UCase(msCmdStChar) = "ETX" Then
            bArray(0) = 3
            lngCnt = 1
        ElseIf UCase(msCmdStChar) = "ACK" Then
            bArray(0) = 6
            lngCnt = 1
        ElseIf UCase(msCmdStChar) = "NAK" Then
            bArray(0) = 21
            lngCnt = 1
        ElseIf Microsoft.VisualBasic.Left(msCmdStChar, 1) = Chr(34) Then
            bArray(0) = Asc(Mid$(msCmdStChar, 2, 1))
            lngCnt = 1
        ElseIf IsNumeric(msCmdStChar) Then
            'Treat the value as a decimal number
            bArray(0) = msCmdStChar
            lngCnt = 1
        End If

        'Now fill in the command string.
        strTmp = AssembleString()
        lngLength = Len(strTmp)
        For lngIdx = 1 To lngLength
            bArray(lngCnt + lngIdx - 1) = Asc(Mid$(strTmp, lngIdx, 1))
        Next lngIdx
        lngCnt = lngCnt + Len(strTmp)

        'Now fill in the value
        If miDelayTime = 0 Then        'Delay set? If yes, skip the value
            If msCmdFormat = "" Then
                'Write the command as a single precision float
                strTmp = CStr(mfCmdValue)
            Else
                'Write the command as formated.
                strTmp = Format(mfCmdValue, msCmdFormat)
            End If
            For lngIdx = 1 To Len(strTmp)
                bArray(lngCnt - 1 + lngIdx) = Asc(Mid$(strTmp, lngIdx, 1))
            Next lngIdx
            lngCnt = lngCnt + Len(strTmp)               'Add length of value obtained above
        End If

        'Now fill in the end char
        If msCmdEndChar = "LF" Then
            bArray(lngCnt) = 10
            lngCnt = lngCnt + 1
        ElseIf msCmdEndChar = "CR" Then
            bArray(lngCnt) = 13
            lngCnt = lngCnt + 1
        ElseIf msCmdEndChar = "LFCR" Then
            bArray(lngCnt) = 10
            bArray(lngCnt + 1) = 13
            lngCnt = lngCnt + 2
        ElseIf msCmdEndChar = "CRLF" Then
            bArray(lngCnt) = 13
            bArray(lngCnt + 1) = 10
            lngCnt = lngCnt + 2
        ElseIf UCase(msCmdEndChar) = "TAB" Then
            bArray(lngCnt) = 9
            lngCnt += 1
        ElseIf UCase(msCmdEndChar) = "STX" Then
            bArray(lngCnt) = 2
            lngCnt += 1
        ElseIf UCase(msCmdEndChar) = "ETX" Then
            bArray(lngCnt) = 3
            lngCnt += 1
        ElseIf UCase(msCmdEndChar) = "ACK" Then
            bArray(lngCnt) = 6
            lngCnt += 1
        ElseIf UCase(msCmdEndChar) = "NAK" Then
            bArray(lngCnt) = 21
            lngCnt += 1
        ElseIf Microsoft.VisualBasic.Left(msCmdEndChar, 1) = Chr(34) Then
            bArray(lngCnt) = Asc(Mid$(msCmdEndChar, 2, 1))
            lngCnt = lngCnt + 1
        ElseIf IsNumeric(msCmdEndChar) Then
            'Treat the value as a decimal number
            bArray(lngCnt) = msCmdEndChar
            lngCnt = lngCnt + 1
        End If
        ' The buffer is trimmed to the bytes actually written, so the send loops' UBound covers
        ' exactly the packet.
        ReDim Preserve bArray(lngCnt - 1)
        BuildCommandString = bArray
    End Function
    ''' <summary>
    ''' Produces unpadded hex with a trailing space, so {1, 16, 255} gives "1 10 FF ". An input of
    ''' Nothing gives an empty string.
    ''' </summary>
    Private Function ByteArrayToHexStr(ByVal baInput() As Byte) As String
        'baInput  -  byte array of characters to be converted to a Hex string
        Dim lngIdx As Integer       'Loop idx.
        ByteArrayToHexStr = ""
        'Make sure data is ok.
        If baInput Is Nothing Then Exit Function
        'iterate through the array creating the hex string.
        For lngIdx = 0 To UBound(baInput)
            ByteArrayToHexStr = ByteArrayToHexStr & Hex(baInput(lngIdx)) & " "
        Next lngIdx
    End Function
    ''' <summary>
    ''' Finds the start, applies StartOffset, copies the tail into baResult, finds the end inside
    ''' baResult, applies EndOffset, and requires the text of bytes 0 through end to be numeric.
    ''' Example: "PV=12.5" plus CR, with RcvStart `"=`, StartOffset 1, RcvEnd CR and EndOffset -1,
    ''' yields 12.5. Each failure path increments miRetries and returns, leaving mfReadValue
    ''' unchanged.
    ''' </summary>
    Private Sub ProcessResponseString(ByVal Resp() As Byte)
        Dim lngRcvEnd As Integer
        Dim lngRcvStart As Integer
        Dim bValue As Integer
        Dim baResult() As Byte = Nothing
        Dim lngIdx As Integer
        Dim strResult As String

        'Find the start location
        If Microsoft.VisualBasic.Left(msRcvStart, 1) = Chr(34) Then
            'Have specified an alpha character to search for 
            bValue = Asc(Mid$(msRcvStart, 2, 1))
            lngRcvStart = FindStartPos(Resp, bValue)
            If lngRcvStart = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf msRcvStart = "CR" Then
            'Search for carriage return
            bValue = 13
            lngRcvStart = FindStartPos(Resp, bValue)
            If lngRcvStart = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf msRcvStart = "LF" Then
            'Search for line feed
            bValue = 10
            lngRcvStart = FindStartPos(Resp, bValue)
            If lngRcvStart = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf msRcvStart = "TAB" Then
            'Search for tab
            bValue = 9
            lngRcvStart = FindStartPos(Resp, bValue)
            If lngRcvStart = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find Start Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf IsNumeric(msRcvStart) Then
            'Start value specified as an integer
            lngRcvStart = CInt(msRcvStart) - 1
        Else
            'Assume version like the SSLite's which do not reply with a start string?
            lngRcvStart = 0
        End If
        ' StartOffset applies after every kind of start, and a result below 0 is clamped to 0.
        If IsNumeric(msStOffset) Then lngRcvStart = lngRcvStart + CInt(msStOffset)
        If lngRcvStart < 0 Then  'Error? CInt returns 0 if no offset was specified.
            lngRcvStart = 0
        End If

        'Extract the value from the response string
        If lngRcvStart <= UBound(Resp) Then
            ReDim baResult(UBound(Resp) - lngRcvStart)
            For lngIdx = 0 To UBound(Resp) - lngRcvStart
                baResult(lngIdx) = Resp(lngRcvStart + lngIdx)
            Next lngIdx
        End If

        'Now find the end char
        If Microsoft.VisualBasic.Left(msRcvEnd, 1) = Chr(34) Then
            bValue = Asc(Mid$(msRcvEnd, 2, 1))
            lngRcvEnd = FindEndPos(baResult, bValue)
            If lngRcvEnd = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf msRcvEnd = "CR" Then
            'Search for carriage return
            bValue = 13
            lngRcvEnd = FindEndPos(baResult, bValue)
            If lngRcvEnd = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf msRcvEnd = "LF" Then
            'Search for line feed
            bValue = 10
            lngRcvEnd = FindEndPos(baResult, bValue)
            If lngRcvEnd = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf msRcvEnd = "TAB" Then
            'Search for tab
            bValue = 9
            lngRcvEnd = FindEndPos(baResult, bValue)
            If lngRcvEnd = -1 Then
                'Couldn't Find Char
                If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Couldn't Find End Char - " & bValue)
                miRetries += 1
                Return
            End If
        ElseIf IsNumeric(msRcvEnd) Then
            'End value specified as an integer
            lngRcvEnd = CInt(msRcvEnd) - lngRcvStart - 1
        Else
            'Use full string
            lngRcvEnd = UBound(baResult)        'Use everything to end of response
        End If

        'Check for offset from end char
        If IsNumeric(msEndOffset) Then lngRcvEnd = lngRcvEnd + CInt(msEndOffset)

        'Make sure lngRcvEnd doesn't go beyond the end of array.
        If lngRcvEnd > UBound(baResult) Then
            lngRcvEnd = UBound(baResult)
            'Program will check for array length incompatibility with cmd resp string length if required.
        End If

        'Less than 0 error check
        If lngRcvEnd < 0 Then
            If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Receive End Pos < 0")
            miRetries += 1
            Return
        End If

        'Extract, place and check the value in a singe response string
        strResult = ""
        ' Each byte becomes one character, so multi-byte or binary data is not decoded here.
        For lngIdx = 0 To lngRcvEnd
            strResult = strResult & Chr(baResult(lngIdx))
        Next lngIdx

        'Make sure strResult is numeric.
        If IsNumeric(strResult) Then
            'Response is valid.
            mfReadValue = CSng(strResult)
            miRetries = 0
        Else
            If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Receive String Not Numeric")
            miRetries += 1
        End If
    End Sub
    ''' <summary>
    ''' RcvStartCnt picks which occurrence to return. For "A,1,2", searching for a comma with a
    ''' count of 2 returns 3. A missing count or a count below 1 means the first occurrence. Too few
    ''' occurrences, or a Nothing array, give -1.
    ''' </summary>
    Private Function FindStartPos(ByVal Resp() As Byte, ByVal Value As Integer) As Integer
        'Returns -1 if char doesn't exist in response
        Dim lngCnt As Integer
        Dim lngStartCnt As Integer
        FindStartPos = -1                               'Assume an error
        If Resp Is Nothing Then Exit Function          'No sense trying to find anyhting in an empty string
        If IsNumeric(msRcvStartCnt) Then
            lngStartCnt = CInt(msRcvStartCnt)
            If lngStartCnt < 1 Then lngStartCnt = 1 '     0 or < 0 is invalid count, assume 1
        Else
            lngStartCnt = 1                             'Assume we are looking for the 1st occurance
        End If
        For lngCnt = 0 To UBound(Resp)
            If Resp(lngCnt) = Value Then
                lngStartCnt = lngStartCnt - 1
                If lngStartCnt < 1 Then
                    'Found it.
                    FindStartPos = lngCnt
                    Exit For            'Done
                End If
            End If
        Next lngCnt
    End Function
    ''' <summary>
    ''' Always returns the first occurrence. Because it is called on the already-trimmed array, the
    ''' index is relative to the start position.
    ''' </summary>
    Private Function FindEndPos(ByVal Resp() As Byte, ByVal Value As Integer) As Integer
        'FindEndPos returns -1 if char doesn't exist in response
        Dim lngCnt As Integer
        FindEndPos = -1     'Assume an error
        If Resp Is Nothing Then Exit Function
        For lngCnt = 0 To UBound(Resp)
            If Resp(lngCnt) = Value Then
                'Found it
                FindEndPos = lngCnt
                Exit For
            End If
        Next lngCnt
    End Function
    ''' <summary>
    ''' Outside quotes, only keywords reach the output. Other letters pile up in strTmp2 until a
    ''' space or "&amp;" clears them, so "XCR" never matches and literal text must be quoted. A
    ''' doubled quote yields one literal quote. For `"SP" DLY500 "GO" CR`, the first call returns
    ''' "SP", sets the delay to 500 and leaves ` "GO" CR`. The next returns "GO" plus CR and sets 0.
    ''' </summary>
    Private Function AssembleString() As String
        'Start and end chars have already been removed.
        'The COMMAND or REQUEST string is put together one char at a time. Special strings are
        '      embedded inside of quotation marks. These special strings are checked for when the next char is put on
        '      the end of the growing string. The Special strings are components of the COMMAND or REQUEST string that
        '      cannot be represented by text, such as CR, LF and TAB. Other Special strings that must be checked for
        '      and stripped out as they are found are Start and End character strings and response stream offset data.
        'This function returns the string ready to be sent to the RS232 port.
        'Locals
        Dim intSpecialStr As Integer 'will index into arstrSpecialChrs
        Dim intWorkingLen As Integer 'Length of m_strWorkingString
        Dim lngIdx As Integer        'A loop index
        Dim strOneChar As String     'One char that comes out of m_strWorkingString
        Dim strTemp As String        'Accumulates one char and the result is what comes out of the function
        Dim strTmp2 As String        'Accumulates chars which may or not make up a special string.
        Dim blnInDelay As Boolean    'True if we're in a Delay
        'Init
        'Place quotations marks around TAB, CR, LF or HH strings to specify that they are Special Characters.
        intSpecialStr = -1  'intSpecialStr = -1 = not in special str, intSpecialStr >=0 = in special str
        strTemp = ""        'Init to nothing here.
        strTmp2 = ""
        blnInDelay = False
        intWorkingLen = Len(msWorkingString)
        For lngIdx = 1 To intWorkingLen
            'Get the next char in the string and look at it.
            strOneChar = Mid$(msWorkingString, lngIdx, 1)
            ' Digits accumulate, spaces before the first digit are skipped, and the first
            ' non-digit after digits ends the delay. A non-space, non-digit before any digit
            ' returns with delay 0, so the calling loop stops and the rest is never sent.
            If blnInDelay Then
                'Building a delay value
                If IsNumeric(strOneChar) Then
                    strTmp2 = strTmp2 & strOneChar
                ElseIf strTmp2 <> "" Then
                    'End of delay time string.
                    miDelayTime = CInt(strTmp2)
                    ' Keeps the text from the terminating character onward. For a 20-character
                    ' string ending its delay at position 10, the last 11 characters remain.
                    msWorkingString = Microsoft.VisualBasic.Right(msWorkingString, Len(msWorkingString) - lngIdx + 1)
                    Return strTemp
                ElseIf strOneChar <> " " Then
                    'Not numeric and not part of a delay string.
                    miDelayTime = 0
                    msWorkingString = Microsoft.VisualBasic.Right(msWorkingString, Len(msWorkingString) - lngIdx + 1)
                    Return strTemp
                End If
            ElseIf strOneChar = Chr(34) Then
                'Found a quotation mark.
                If intSpecialStr = -1 Then
                    'This char is the first char in a special string.
                    intSpecialStr = 0
                ElseIf intSpecialStr = 0 Then
                    'Special str is only a single quote.
                    'This char is the second (last) quote in a pair.
                    strTemp = strTemp & Chr(34)
                    intSpecialStr = -1
                Else
                    'Special string starts and stops with a quote and there's at least one
                    'char in between, so get out.
                    intSpecialStr = -1
                End If
                ' Clearing the keyword buffer at each quote stops letters before a quoted section
                ' from combining with letters after it.
                strTmp2 = ""
            ElseIf intSpecialStr >= 0 Then
                'We are in the middle of a special string
                'Place the char right at the end of the result string reguardless of what it is.
                strTemp = strTemp & strOneChar
                intSpecialStr = intSpecialStr + 1
            Else
                'character not in a special string and not a quotation mark.
                'Must check for Hex promoted TAB, LF, CR, STX, ETX, ACK, NAK.
                strTmp2 = strTmp2 & strOneChar
                If UCase(strTmp2) = "CR" Then
                    strTemp = strTemp & vbCr
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "LF" Then
                    strTemp = strTemp & vbLf
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "TAB" Then
                    strTemp = strTemp & vbTab
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "STX" Then
                    strTemp = strTemp & Chr(2)
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "ETX" Then
                    strTemp = strTemp & Chr(3)
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "ACK" Then
                    strTemp = strTemp & Chr(6)
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "NAK" Then
                    strTemp = strTemp & Chr(21)
                    strTmp2 = ""
                ElseIf UCase(strTmp2) = "DLY" Then         'Start of a delay string
                    strTmp2 = ""
                    blnInDelay = True
                ElseIf strOneChar = " " Then
                    'Skip space chars
                    strTmp2 = ""
                ElseIf strOneChar = "&" Then
                    'Skip "&".
                    strTmp2 = ""
                End If
            End If
        Next lngIdx

        'Fell to the end of the string without getting a delay value ? Yes, then there is no delay value,
        miDelayTime = 0  'Then set m_intDelayTime = 0, meaning there is no delay specified.

        'Done
        AssembleString = strTemp
    End Function
    ''' <summary>
    ''' Same layout as BuildCommandString but without the value. It returns Nothing when no byte was
    ''' produced, which makes the thread skip both the send and the read.
    ''' </summary>
    Private Function BuildRequestString() As Byte()
        'Return Value: Reference to a byte array containing the characters in the request string.
        'Locals
        Dim lngIdx2 As Integer
        Dim lngLength As Integer
        Dim lngCnt As Integer
        Dim bArray(255) As Byte
        Dim strTmp As String

        'Fill in the start char first
        If UCase(msReqStChar) = "LF" Then
            bArray(0) = 10
            lngCnt = 1
        ElseIf UCase(msReqStChar) = "CR" Then
            bArray(0) = 13
            lngCnt = 1
        ElseIf UCase(msReqStChar) = "LFCR" Then
            bArray(0) = 10
            bArray(1) = 13
            lngCnt = 2
        ElseIf UCase(msReqStChar) = "CRLF" Then
            bArray(0) = 13
            bArray(1) = 10
            lngCnt = 2
        ElseIf UCase(msReqStChar) = "TAB" Then
            bArray(0) = 9
            lngCnt = 1
        ElseIf UCase(msReqStChar) = "STX" Then
            bArray(0) = 2
            lngCnt = 1
        ElseIf UCase(msReqStChar) = "ETX" Then
            bArray(0) = 3
            lngCnt = 1
        ElseIf UCase(msReqStChar) = "ACK" Then
            bArray(0) = 6
            lngCnt = 1
        ElseIf UCase(msReqStChar) = "NAK" Then
            bArray(0) = 21
            lngCnt = 1
        ElseIf Microsoft.VisualBasic.Left(msReqStChar, 1) = Chr(34) Then
            bArray(0) = Asc(Mid$(msReqStChar, 2, 1))
            lngCnt = 1
        ElseIf IsNumeric(msReqStChar) Then
            'Treat the value as a decimal number
            bArray(0) = msReqStChar
            lngCnt = 1
        End If

        'Now fill in the request string.
        strTmp = AssembleString()
        lngLength = Len(strTmp)
        For lngIdx2 = 1 To lngLength
            ' The assembled text starts right after however many start bytes were written, which
            ' is 0, 1 or 2.
            bArray(lngCnt + lngIdx2 - 1) = Asc(Mid$(strTmp, lngIdx2, 1))
        Next lngIdx2
        lngCnt = lngCnt + Len(strTmp)

        'Now fill in the end char
        If msReqEndChar = "LF" Then
            bArray(lngCnt) = 10
            lngCnt = lngCnt + 1
        ElseIf msReqEndChar = "CR" Then
            bArray(lngCnt) = 13
            lngCnt = lngCnt + 1
        ElseIf msReqEndChar = "LFCR" Then
            bArray(lngCnt) = 10
            bArray(lngCnt + 1) = 13
            lngCnt = lngCnt + 2
        ElseIf msReqEndChar = "CRLF" Then
            bArray(lngCnt) = 13
            bArray(lngCnt + 1) = 10
            lngCnt = lngCnt + 2
        ElseIf UCase(msReqEndChar) = "TAB" Then
            bArray(lngCnt) = 9
            lngCnt = lngCnt + 1
        ElseIf UCase(msReqEndChar) = "STX" Then
            bArray(lngCnt) = 2
            lngCnt = lngCnt + 1
        ElseIf UCase(msReqEndChar) = "ETX" Then
            bArray(lngCnt) = 3
            lngCnt = lngCnt + 1
        ElseIf UCase(msReqEndChar) = "ACK" Then
            bArray(lngCnt) = 6
            lngCnt = lngCnt + 1
        ElseIf UCase(msReqEndChar) = "NAK" Then
            bArray(lngCnt) = 21
            lngCnt = lngCnt + 1
        ElseIf Microsoft.VisualBasic.Left(msReqEndChar, 1) = Chr(34) Then
            bArray(lngCnt) = Asc(Mid$(msReqEndChar, 2, 1))
            lngCnt = lngCnt + 1
        ElseIf IsNumeric(msReqEndChar) Then
            'Treat the value as a decimal number
            bArray(lngCnt) = msReqEndChar
            lngCnt = lngCnt + 1
        End If
        ' Any segment that produced at least one byte is returned trimmed to its exact length.
        If lngCnt > 0 Then
            ReDim Preserve bArray(lngCnt - 1)
            BuildRequestString = bArray
        Else
            BuildRequestString = Nothing
        End If
    End Function
    ''' <summary>
    ''' Builds a function-16 packet: address, function, register high and low, count high and low,
    ''' byte count, data words high byte first, then the CRC. The array holds 9 + 2n bytes, 13 for
    ''' two registers and 11 for one. A non-numeric device or register address throws, and the
    ''' thread counts that as a failed cycle.
    ''' </summary>
    Private Function BuildModbusCommand() As Byte()
        'Locals
        Dim bModbusPkt() As Byte
        Dim baResult(1) As Byte
        Dim intNbrPts As Integer
        Dim lngAddr As Integer
        Dim fValue As Single
        Dim intLongVal As Integer
        Dim usVal() As Short = New Short(1) {}

        'If data address is unspecified, cancel the send.
        If IsNumeric(msDeviceAddr) = False Then
            Throw New Exception("Modbus device address is not numeric.")
        End If
        If IsNumeric(msCmdAddr) = False Then
            Throw New Exception("Modbus request register address is not numeric.")
        End If
        ' FLOAT and SINGLE send the raw bits of the Single across two registers. LONG splits an
        ' integer across two registers, and any other type sends one register.
        If UCase(msCmdDataType) = "FLOAT" Then
            intNbrPts = 2
            'Copy the whole single precision value to two 2 byte ints.
            fValue = mfCmdValue
            CpySngToInt(usVal(0), fValue, 4)
        ElseIf UCase(msCmdDataType) = "SINGLE" Then
            intNbrPts = 2
            'Copy the whole single precision value to two 2 byte ints.
            fValue = mfCmdValue
            CpySngToInt(usVal(0), fValue, 4)
        ElseIf UCase(msCmdDataType) = "LONG" Then
            intNbrPts = 2
            'Split the long value into two 2 byte ints, low word first.
            intLongVal = CInt(mfCmdValue)
            ' 70000 splits into a low word of 4464 and a high word of 1. Each word keeps its 16 bits,
            ' so 40000 goes out as 00 00 9C 40 and -1 as FF FF FF FF.
            usVal(0) = CShort(((intLongVal And &HFFFF) Xor &H8000) - &H8000)
            usVal(1) = CShort((((intLongVal >> 16) And &HFFFF) Xor &H8000) - &H8000)
        Else
            intNbrPts = 1
            'Single register value.
            intLongVal = CInt(mfCmdValue)
            usVal(0) = CShort(((intLongVal And &HFFFF) Xor &H8000) - &H8000)
        End If

        'Construct the register write string.
        ReDim bModbusPkt(8 + (intNbrPts * 2))
        ' CByte throws for addresses above 255, failing the cycle before anything is sent.
        bModbusPkt(0) = CByte(msDeviceAddr)            'Device Addr
        bModbusPkt(1) = 16                   'Modbus Function Code, Write Multiple Data Registers
        lngAddr = CInt(msCmdAddr)      'Request Data Address
        bModbusPkt(2) = lngAddr \ 256
        bModbusPkt(3) = lngAddr Mod 256
        bModbusPkt(4) = 0                    'hi byte Nbr of Reg's to write
        bModbusPkt(5) = CByte(intNbrPts)     'lo byte Nbr of Reg's to write
        bModbusPkt(6) = CByte(intNbrPts * 2) 'nbr of bytes to follow
        ' The higher word, usVal(1), goes out first, followed by the lower word.
        If intNbrPts = 2 Then
            bModbusPkt(7) = (usVal(1) >> 8) And &HFF
            bModbusPkt(8) = usVal(1) And &HFF
            bModbusPkt(9) = (usVal(0) >> 8) And &HFF
            bModbusPkt(10) = usVal(0) And &HFF
            ' The CRC covers every byte before it, and its two result bytes are appended in the
            ' order CalcCRC16 returns them.
            CalcCRC16(bModbusPkt, 11, baResult)      'baResult = 2 bytes containing MSB and LSB of result.
            bModbusPkt(11) = baResult(0)
            bModbusPkt(12) = baResult(1)
        Else
            bModbusPkt(7) = (usVal(0) >> 8) And &HFF
            bModbusPkt(8) = usVal(0) And &HFF
            CalcCRC16(bModbusPkt, 9, baResult)      'baResult = 2 bytes containing MSB and LSB of result.
            bModbusPkt(9) = baResult(0)
            bModbusPkt(10) = baResult(1)
        End If
        BuildModbusCommand = bModbusPkt
    End Function
    ''' <summary>
    ''' Always an 8-byte read-holding-registers request. Register address 300 is sent as bytes 1 and
    ''' 44.
    ''' </summary>
    Private Function BuildModbusRequest() As Byte()
        'Locals
        Dim bModbusPkt(7) As Byte
        Dim baResult(1) As Byte
        Dim intNbrPts As Integer
        Dim lngAddr As Integer

        'Myst have a Modbus device address
        If IsNumeric(msDeviceAddr) = False Then
            Throw New Exception("Modbus device address is not numeric.")
        End If
        If IsNumeric(msReqAddr) = False Then
            Throw New Exception("Modbus request register address is not numeric.")
        End If
        'Initialize the modbus packet (Request Data from Device)
        bModbusPkt(0) = CByte(msDeviceAddr)        'Modbus Slave Device Address
        bModbusPkt(1) = 3                 'Modbus command function number, Read Holding Registers
        lngAddr = CInt(msReqAddr)              'Request Data Address
        bModbusPkt(2) = lngAddr \ 256
        bModbusPkt(3) = lngAddr Mod 256
        'Now establish data type. Sets Nbr of points and response len
        If UCase(msReqDataType) = "FLOAT" Then
            'Reading floats
            intNbrPts = 2
            ' 9 counts the address, function, byte count, four data bytes and two CRC bytes, and 7
            ' is the one-register equivalent. The thread reads msRcvLength after building the
            ' request, which sizes the fixed-length read.
            msRcvLength = "9"               'Grab the report ID byte too plus the CRC.
        ElseIf UCase(msReqDataType) = "SINGLE" Then
            'Reading floats
            intNbrPts = 2
            msRcvLength = "9"               'Grab the report ID byte too plus the CRC.
        ElseIf UCase(msReqDataType) = "LONG" Then
            'Reading longs
            intNbrPts = 2
            msRcvLength = "9"               'Grab the report ID byte too plus the CRC.
        Else
            intNbrPts = 1
            msRcvLength = "7"               'Grab the report ID byte too plus the CRC.
        End If
        bModbusPkt(4) = 0                          'Modbus number of registers to read Hi Byte
        bModbusPkt(5) = CByte(intNbrPts)           'Modbus number of registers to read Lo Byte
        CalcCRC16(bModbusPkt, 6, baResult)       'Calc Modbus CRC
        bModbusPkt(6) = baResult(0)                'CRC MSB
        bModbusPkt(7) = baResult(1)                'CRC LSB
        BuildModbusRequest = bModbusPkt
    End Function
    ''' <summary>
    ''' Checks the address, function 3, a byte count of twice the register count, and the CRC, then
    ''' decodes the value. Each failed check increments miRetries and returns, leaving mfReadValue
    ''' unchanged. A reply shorter than the indices used throws, and the thread counts that as a
    ''' failure.
    ''' </summary>
    Private Sub ProcessModbusResponse(ByVal Resp() As Byte)
        'Locals
        Dim baResult(1) As Byte 'just to hold the CRC value after a check of it.
        Dim intNbrPts As Integer
        Dim fValue As Single    'used to assemble a float from an array of 2 element array of integers
        Dim intLongVal As Integer
        Dim usVal() As UInt16 = New UInt16(1) {}

        'Make sure we have a valid modbus device address and register address
        If IsNumeric(msDeviceAddr) = False Then
            Throw New Exception("Modbus device address is not numeric.")
        End If
        If IsNumeric(msReqAddr) = False Then
            Throw New Exception("Modbus request register address is not numeric.")
        End If

        'Initialize types
        If UCase(msReqDataType) = "FLOAT" Then
            intNbrPts = 2
        ElseIf UCase(msReqDataType) = "SINGLE" Then
            intNbrPts = 2
        ElseIf UCase(msReqDataType) = "LONG" Then
            intNbrPts = 2
        Else
            intNbrPts = 1
        End If
        ' CByte throws for an address above 255, so a bad address fails here just as it fails when
        ' the request is built.
        If CByte(msDeviceAddr) <> Resp(0) Then
            'Not our unit
            miRetries += 1
            Return
        End If
        If Resp(1) <> 3 Then
            'Returned wrong function code
            miRetries += 1
            Return
        End If
        If Resp(2) <> (intNbrPts * 2) Then
            'Return data of wrong length
            miRetries += 1
            Return
        End If
        'Test CRC
        CalcCRC16(Resp, (intNbrPts * 2) + 3, baResult)      'baResult = 2 bytes containing MSB and LSB of result.
        If Resp(intNbrPts * 2 + 3) <> baResult(0) Then
            'Bad Hi CRC
            miRetries += 1
            Return
        End If
        If Resp((intNbrPts * 2) + 4) <> baResult(1) Then
            'Bad Lo CRC
            miRetries += 1
            Return
        End If
        'Now extract and convert the Data into a single value.
        If intNbrPts = 2 Then
            '2 point variable
            usVal(1) = Convert.ToUInt16(Resp(3) * 256 + Resp(4))
            usVal(0) = Convert.ToUInt16(Resp(5) * 256 + Resp(6))
        Else
            '1 point variable
            usVal(0) = Convert.ToUInt16(Resp(3) * 256 + Resp(4))
            usVal(1) = Convert.ToUInt16(0)
        End If

        'Make sure we are getting a single precision float.
        If UCase(msReqDataType) = "FLOAT" Or UCase(msReqDataType) = "SINGLE" Then
            'Yes, build up the value from the two returned registers.
            CpyIntToSng(fValue, usVal(0), 4)
            'Stuff the value of the parameter.
            mfReadValue = fValue
        Else
            ' Combines high times 65536 plus low, so registers 1 and 4464 give 70000. For a
            ' one-register type, usVal(1) is 0 and the reading is just the register value.
            intLongVal = Convert.ToInt32(usVal(1)) << 16
            intLongVal = intLongVal + Convert.ToInt32(usVal(0))
            mfReadValue = intLongVal
        End If
        miRetries = 0
    End Sub
    ''' <summary>
    ''' Finds the keyword anywhere in the line and returns everything after it, spaces included. For
    ''' "Protocol=ASCII" and "Protocol=", the keyword is at 1, intLoc becomes 9, and the last 5
    ''' characters give "ASCII". A missing keyword gives "".
    ''' </summary>
    Private Function ExtractParamValue(ByVal InString As String, ByVal Param As String) As String
        'This function parses a string for the given parameter value.
        'Inputs:
        'InString  -  a string containing the to search for the parameter, ie. DriverID=FS2LC1.6099.310C
        'Param     -  A string containing the Parameter Keyword to look for, ie. DriverID=
        ExtractParamValue = ""              'init to noting found.
        'Make sure parameter is present.
        Dim intLoc As Integer = 0
        intLoc = InStr(InString, Param)
        If intLoc > 0 Then
            'Param is present, extract the value.
            intLoc = intLoc + Len(Param) - 1
            ExtractParamValue = Microsoft.VisualBasic.Right(InString, Len(InString) - intLoc)
        End If
    End Function
    ''' <summary>
    ''' Drains the receive buffer first. It then takes mEdgePortMutex for each character separately,
    ''' so other users can interleave between characters. Each character is preceded by a sleep of
    ''' miCharSpace milliseconds.
    ''' </summary>
    Private Sub SendStringToSSProbe(ByVal objPort As clsRS232, ByVal SendStr As String)
        'Send Sendstr to objPort one char at a time ensuring that Mutex is not held for too long, causing
        '   lag into the normal operation of the rest of of the code.
        'Param objPort   = clsRS232 object to send SendStr to.
        'Param SendStr   = String to be sent to objPort. Assume no starting or ending chars.
        'Locals
        Dim intLoop As Integer          'Index into SendStr to access a char.
        Dim bArray(0) As Byte           'Single item array. Get type-checking (conversion errors) out of the loop.
        'Init
        If objPort Is Nothing Then Exit Sub     'Don't attempt to send anything if objPort is nothing.
        Try
            EmptyReceiveBuffer(objPort)        'Remove any junk received.
            For intLoop = 1 To Len(SendStr)
                'Delay for a little while before sending another know to moRS232
                Thread.Sleep(miCharSpace)       'Delay before transmitting each char
                bArray(0) = Asc(Mid$(SendStr, intLoop, 1))  'Init the array with the next value in.
                mEdgePortMutex.WaitOne()                   'Wait for mutex
                objPort.WriteSingleChar(bArray(0), msProtocol)        'Send the char to moRS232. Use Probe type or table name as Identifier.
                mEdgePortMutex.ReleaseMutex()              'Done send, release the mutex.
            Next intLoop
        Catch ex As Exception
            If Not (ActivityLog.Logger Is Nothing) Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "Exception in SendStringToSSProbe:" & msProtocol)
            MsgBox("SendStringToSSProbe " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads up to 100 bytes per pass and repeats until ReceiveData is Nothing, releasing the mutex
    ''' between passes. Errors are shown in a message box and not passed to the caller.
    ''' </summary>
    Private Sub EmptyReceiveBuffer(ByVal objPort As clsRS232)
        'This routine may be called when a string has been sent to the SerialSensor
        '      controller and no response is expected from the controller. When a string is sent
        '      to the controller, the echo of the string is provided as a response from the
        '      controller. Therefore, the response string must be retrieved from the SerialSensor
        '      object. Otherwise data related problems (Periodic failures of array dimensionality
        '      and conversion problems between string and numeric variables) can occur.
        '      Retrieve the response information from the port object.
        'NOTE:  Strategy for using this function. This sub can remove a response to a query only if the
        '      response is received by the port before this routine is called. The response will be
        '      discarded. If the response is not in the buffer AND the originating string is in the buffer
        '      (unechoed), when a response is received, this routine may be invoked and it disposes of all
        '      characters in the buffer which starts with the original string. Since all characters are lost
        '      by this action, then a subsequent response to the next string may not be successful in locating
        '      the match string or end of response.
        'Input:
        '      objPort - Reference to the port object that has the junk in it.
        'Locals
        Dim bArray() As Byte 'to hold the array of received dat
        Dim bHeld As Boolean = False

        Try
            Do
                mEdgePortMutex.WaitOne()           'Obtain port mutex before using port.
                bHeld = True
                objPort.Bytes2Read = 100           'Clear input buffer of SerialSensor controller.
                objPort.ReadUARTBuffer()           'Load the UART buffer just in case.
                bArray = objPort.ReceiveData
                mEdgePortMutex.ReleaseMutex()      'Release the mutex and let other use port.
                bHeld = False
            Loop While Not (bArray Is Nothing)  'Done clearing the buffer.
        Catch ex As Exception
            If bHeld Then mEdgePortMutex.ReleaseMutex()
            MsgBox("Empty Receive Buffer " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' bHi and bLo both start at 255. Each byte XORed with bHi gives the table index, so a first
    ''' byte of 1 gives index 254. The new bHi is bLo XORed with that index's HiCRC entry, and the
    ''' new bLo is its LoCRC entry. The parameter Len hides the Len function inside this method, and
    ''' only bytes 0 through Len - 1 are used.
    ''' </summary>
    Private Sub CalcCRC16(ByVal bArray() As Byte, ByVal Len As Integer, ByRef bResult() As Byte)
        'bArray  -  array containing values to be checksumed.
        'Len     -  number of bytes to use in CRC16 calculation
        'bResult - 2 bytes containing MSB and LSB of result
        Dim bTemp As Integer    'to move signed values to an unsigned var so I can use it as a table index
        Dim bHi As Byte = 255   'init these to value to avoid compiler warning
        Dim bLo As Byte = 255   'init these to value to avoid compiler warning
        Dim lngIdx As Integer   'to calculate the checksum

        For lngIdx = 0 To Len - 1
            bTemp = bHi Xor bArray(lngIdx)
            bHi = bLo Xor HiCRC(bTemp)
            bLo = LoCRC(bTemp)
        Next lngIdx
        ' bResult is reallocated, so any array the caller passes in is replaced by a fresh
        ' two-element one.
        ReDim bResult(1)
        bResult(0) = bHi
        bResult(1) = bLo
    End Sub
    Private Sub InitializeCRCTables()
        'Locals
        'Data point to high value lookup table, HiCRC
        HiCRC(0) = 0
        HiCRC(1) = 193
        HiCRC(2) = 129
        HiCRC(3) = 64
        HiCRC(4) = 1
        HiCRC(5) = 192
        HiCRC(6) = 128
        HiCRC(7) = 65
        HiCRC(8) = 1
        HiCRC(9) = 192
        HiCRC(10) = 128
        HiCRC(11) = 65
        HiCRC(12) = 0
        HiCRC(13) = 193
        HiCRC(14) = 129
        HiCRC(15) = 64
        HiCRC(16) = 1
        HiCRC(17) = 192
        HiCRC(18) = 128
        HiCRC(19) = 65
        HiCRC(20) = 0
        HiCRC(21) = 193
        HiCRC(22) = 129
        HiCRC(23) = 64
        HiCRC(24) = 0
        HiCRC(25) = 193
        HiCRC(26) = 129
        HiCRC(27) = 64
        HiCRC(28) = 1
        HiCRC(29) = 192
        HiCRC(30) = 128
        HiCRC(31) = 65
        HiCRC(32) = 1
        HiCRC(33) = 192
        HiCRC(34) = 128
        HiCRC(35) = 65
        HiCRC(36) = 0
        HiCRC(37) = 193
        HiCRC(38) = 129
        HiCRC(39) = 64
        HiCRC(40) = 0
        HiCRC(41) = 193
        HiCRC(42) = 129
        HiCRC(43) = 64
        HiCRC(44) = 1
        HiCRC(45) = 192
        HiCRC(46) = 128
        HiCRC(47) = 65
        HiCRC(48) = 0
        HiCRC(49) = 193
        HiCRC(50) = 129
        HiCRC(51) = 64
        HiCRC(52) = 1
        HiCRC(53) = 192
        HiCRC(54) = 128
        HiCRC(55) = 65
        HiCRC(56) = 1
        HiCRC(57) = 192
        HiCRC(58) = 128
        HiCRC(59) = 65
        HiCRC(60) = 0
        HiCRC(61) = 193
        HiCRC(62) = 129
        HiCRC(63) = 64
        HiCRC(64) = 1
        HiCRC(65) = 192
        HiCRC(66) = 128
        HiCRC(67) = 65
        HiCRC(68) = 0
        HiCRC(69) = 193
        HiCRC(70) = 129
        HiCRC(71) = 64
        HiCRC(72) = 0
        HiCRC(73) = 193
        HiCRC(74) = 129
        HiCRC(75) = 64
        HiCRC(76) = 1
        HiCRC(77) = 192
        HiCRC(78) = 128
        HiCRC(79) = 65
        HiCRC(80) = 0
        HiCRC(81) = 193
        HiCRC(82) = 129
        HiCRC(83) = 64
        HiCRC(84) = 1
        HiCRC(85) = 192
        HiCRC(86) = 128
        HiCRC(87) = 65
        HiCRC(88) = 1
        HiCRC(89) = 192
        HiCRC(90) = 128
        HiCRC(91) = 65
        HiCRC(92) = 0
        HiCRC(93) = 193
        HiCRC(94) = 129
        HiCRC(95) = 64
        HiCRC(96) = 0
        HiCRC(97) = 193
        HiCRC(98) = 129
        HiCRC(99) = 64
        HiCRC(100) = 1
        HiCRC(101) = 192
        HiCRC(102) = 128
        HiCRC(103) = 65
        HiCRC(104) = 1
        HiCRC(105) = 192
        HiCRC(106) = 128
        HiCRC(107) = 65
        HiCRC(108) = 0
        HiCRC(109) = 193
        HiCRC(110) = 129
        HiCRC(111) = 64
        HiCRC(112) = 1
        HiCRC(113) = 192
        HiCRC(114) = 128
        HiCRC(115) = 65
        HiCRC(116) = 0
        HiCRC(117) = 193
        HiCRC(118) = 129
        HiCRC(119) = 64
        HiCRC(120) = 0
        HiCRC(121) = 193
        HiCRC(122) = 129
        HiCRC(123) = 64
        HiCRC(124) = 1
        HiCRC(125) = 192
        HiCRC(126) = 128
        HiCRC(127) = 65
        HiCRC(128) = 1
        HiCRC(129) = 192
        HiCRC(130) = 128
        HiCRC(131) = 65
        HiCRC(132) = 0
        HiCRC(133) = 193
        HiCRC(134) = 129
        HiCRC(135) = 64
        HiCRC(136) = 0
        HiCRC(137) = 193
        HiCRC(138) = 129
        HiCRC(139) = 64
        HiCRC(140) = 1
        HiCRC(141) = 192
        HiCRC(142) = 128
        HiCRC(143) = 65
        HiCRC(144) = 0
        HiCRC(145) = 193
        HiCRC(146) = 129
        HiCRC(147) = 64
        HiCRC(148) = 1
        HiCRC(149) = 192
        HiCRC(150) = 128
        HiCRC(151) = 65
        HiCRC(152) = 1
        HiCRC(153) = 192
        HiCRC(154) = 128
        HiCRC(155) = 65
        HiCRC(156) = 0
        HiCRC(157) = 193
        HiCRC(158) = 129
        HiCRC(159) = 64
        HiCRC(160) = 0
        HiCRC(161) = 193
        HiCRC(162) = 129
        HiCRC(163) = 64
        HiCRC(164) = 1
        HiCRC(165) = 192
        HiCRC(166) = 128
        HiCRC(167) = 65
        HiCRC(168) = 1
        HiCRC(169) = 192
        HiCRC(170) = 128
        HiCRC(171) = 65
        HiCRC(172) = 0
        HiCRC(173) = 193
        HiCRC(174) = 129
        HiCRC(175) = 64
        HiCRC(176) = 1
        HiCRC(177) = 192
        HiCRC(178) = 128
        HiCRC(179) = 65
        HiCRC(180) = 0
        HiCRC(181) = 193
        HiCRC(182) = 129
        HiCRC(183) = 64
        HiCRC(184) = 0
        HiCRC(185) = 193
        HiCRC(186) = 129
        HiCRC(187) = 64
        HiCRC(188) = 1
        HiCRC(189) = 192
        HiCRC(190) = 128
        HiCRC(191) = 65
        HiCRC(192) = 0
        HiCRC(193) = 193
        HiCRC(194) = 129
        HiCRC(195) = 64
        HiCRC(196) = 1
        HiCRC(197) = 192
        HiCRC(198) = 128
        HiCRC(199) = 65
        HiCRC(200) = 1
        HiCRC(201) = 192
        HiCRC(202) = 128
        HiCRC(203) = 65
        HiCRC(204) = 0
        HiCRC(205) = 193
        HiCRC(206) = 129
        HiCRC(207) = 64
        HiCRC(208) = 1
        HiCRC(209) = 192
        HiCRC(210) = 128
        HiCRC(211) = 65
        HiCRC(212) = 0
        HiCRC(213) = 193
        HiCRC(214) = 129
        HiCRC(215) = 64
        HiCRC(216) = 0
        HiCRC(217) = 193
        HiCRC(218) = 129
        HiCRC(219) = 64
        HiCRC(220) = 1
        HiCRC(221) = 192
        HiCRC(222) = 128
        HiCRC(223) = 65
        HiCRC(224) = 1
        HiCRC(225) = 192
        HiCRC(226) = 128
        HiCRC(227) = 65
        HiCRC(228) = 0
        HiCRC(229) = 193
        HiCRC(230) = 129
        HiCRC(231) = 64
        HiCRC(232) = 0
        HiCRC(233) = 193
        HiCRC(234) = 129
        HiCRC(235) = 64
        HiCRC(236) = 1
        HiCRC(237) = 192
        HiCRC(238) = 128
        HiCRC(239) = 65
        HiCRC(240) = 0
        HiCRC(241) = 193
        HiCRC(242) = 129
        HiCRC(243) = 64
        HiCRC(244) = 1
        HiCRC(245) = 192
        HiCRC(246) = 128
        HiCRC(247) = 65
        HiCRC(248) = 1
        HiCRC(249) = 192
        HiCRC(250) = 128
        HiCRC(251) = 65
        HiCRC(252) = 0
        HiCRC(253) = 193
        HiCRC(254) = 129
        HiCRC(255) = 64

        'Data point to low value lookup table, LoCRC
        LoCRC(0) = 0
        LoCRC(1) = 192
        LoCRC(2) = 193
        LoCRC(3) = 1
        LoCRC(4) = 195
        LoCRC(5) = 3
        LoCRC(6) = 2
        LoCRC(7) = 194
        LoCRC(8) = 198
        LoCRC(9) = 6
        LoCRC(10) = 7
        LoCRC(11) = 199
        LoCRC(12) = 5
        LoCRC(13) = 197
        LoCRC(14) = 196
        LoCRC(15) = 4
        LoCRC(16) = 204
        LoCRC(17) = 12
        LoCRC(18) = 13
        LoCRC(19) = 205
        LoCRC(20) = 15
        LoCRC(21) = 207
        LoCRC(22) = 206
        LoCRC(23) = 14
        LoCRC(24) = 10
        LoCRC(25) = 202
        LoCRC(26) = 203
        LoCRC(27) = 11
        LoCRC(28) = 201
        LoCRC(29) = 9
        LoCRC(30) = 8
        LoCRC(31) = 200
        LoCRC(32) = 216
        LoCRC(33) = 24
        LoCRC(34) = 25
        LoCRC(35) = 217
        LoCRC(36) = 27
        LoCRC(37) = 219
        LoCRC(38) = 218
        LoCRC(39) = 26
        LoCRC(40) = 30
        LoCRC(41) = 222
        LoCRC(42) = 223
        LoCRC(43) = 31
        LoCRC(44) = 221
        LoCRC(45) = 29
        LoCRC(46) = 28
        LoCRC(47) = 220
        LoCRC(48) = 20
        LoCRC(49) = 212
        LoCRC(50) = 213
        LoCRC(51) = 21
        LoCRC(52) = 215
        LoCRC(53) = 23
        LoCRC(54) = 22
        LoCRC(55) = 214
        LoCRC(56) = 210
        LoCRC(57) = 18
        LoCRC(58) = 19
        LoCRC(59) = 211
        LoCRC(60) = 17
        LoCRC(61) = 209
        LoCRC(62) = 208
        LoCRC(63) = 16
        LoCRC(64) = 240
        LoCRC(65) = 48
        LoCRC(66) = 49
        LoCRC(67) = 241
        LoCRC(68) = 51
        LoCRC(69) = 243
        LoCRC(70) = 242
        LoCRC(71) = 50
        LoCRC(72) = 54
        LoCRC(73) = 246
        LoCRC(74) = 247
        LoCRC(75) = 55
        LoCRC(76) = 245
        LoCRC(77) = 53
        LoCRC(78) = 52
        LoCRC(79) = 244
        LoCRC(80) = 60
        LoCRC(81) = 252
        LoCRC(82) = 253
        LoCRC(83) = 61
        LoCRC(84) = 255
        LoCRC(85) = 63
        LoCRC(86) = 62
        LoCRC(87) = 254
        LoCRC(88) = 250
        LoCRC(89) = 58
        LoCRC(90) = 59
        LoCRC(91) = 251
        LoCRC(92) = 57
        LoCRC(93) = 249
        LoCRC(94) = 248
        LoCRC(95) = 56
        LoCRC(96) = 40
        LoCRC(97) = 232
        LoCRC(98) = 233
        LoCRC(99) = 41
        LoCRC(100) = 235
        LoCRC(101) = 43
        LoCRC(102) = 42
        LoCRC(103) = 234
        LoCRC(104) = 238
        LoCRC(105) = 46
        LoCRC(106) = 47
        LoCRC(107) = 239
        LoCRC(108) = 45
        LoCRC(109) = 237
        LoCRC(110) = 236
        LoCRC(111) = 44
        LoCRC(112) = 228
        LoCRC(113) = 36
        LoCRC(114) = 37
        LoCRC(115) = 229
        LoCRC(116) = 39
        LoCRC(117) = 231
        LoCRC(118) = 230
        LoCRC(119) = 38
        LoCRC(120) = 34
        LoCRC(121) = 226
        LoCRC(122) = 227
        LoCRC(123) = 35
        LoCRC(124) = 225
        LoCRC(125) = 33
        LoCRC(126) = 32
        LoCRC(127) = 224
        LoCRC(128) = 160
        LoCRC(129) = 96
        LoCRC(130) = 97
        LoCRC(131) = 161
        LoCRC(132) = 99
        LoCRC(133) = 163
        LoCRC(134) = 162
        LoCRC(135) = 98
        LoCRC(136) = 102
        LoCRC(137) = 166
        LoCRC(138) = 167
        LoCRC(139) = 103
        LoCRC(140) = 165
        LoCRC(141) = 101
        LoCRC(142) = 100
        LoCRC(143) = 164
        LoCRC(144) = 108
        LoCRC(145) = 172
        LoCRC(146) = 173
        LoCRC(147) = 109
        LoCRC(148) = 175
        LoCRC(149) = 111
        LoCRC(150) = 110
        LoCRC(151) = 174
        LoCRC(152) = 170
        LoCRC(153) = 106
        LoCRC(154) = 107
        LoCRC(155) = 171
        LoCRC(156) = 105
        LoCRC(157) = 169
        LoCRC(158) = 168
        LoCRC(159) = 104
        LoCRC(160) = 120
        LoCRC(161) = 184
        LoCRC(162) = 185
        LoCRC(163) = 121
        LoCRC(164) = 187
        LoCRC(165) = 123
        LoCRC(166) = 122
        LoCRC(167) = 186
        LoCRC(168) = 190
        LoCRC(169) = 126
        LoCRC(170) = 127
        LoCRC(171) = 191
        LoCRC(172) = 125
        LoCRC(173) = 189
        LoCRC(174) = 188
        LoCRC(175) = 124
        LoCRC(176) = 180
        LoCRC(177) = 116
        LoCRC(178) = 117
        LoCRC(179) = 181
        LoCRC(180) = 119
        LoCRC(181) = 183
        LoCRC(182) = 182
        LoCRC(183) = 118
        LoCRC(184) = 114
        LoCRC(185) = 178
        LoCRC(186) = 179
        LoCRC(187) = 115
        LoCRC(188) = 177
        LoCRC(189) = 113
        LoCRC(190) = 112
        LoCRC(191) = 176
        LoCRC(192) = 80
        LoCRC(193) = 144
        LoCRC(194) = 145
        LoCRC(195) = 81
        LoCRC(196) = 147
        LoCRC(197) = 83
        LoCRC(198) = 82
        LoCRC(199) = 146
        LoCRC(200) = 150
        LoCRC(201) = 86
        LoCRC(202) = 87
        LoCRC(203) = 151
        LoCRC(204) = 85
        LoCRC(205) = 149
        LoCRC(206) = 148
        LoCRC(207) = 84
        LoCRC(208) = 156
        LoCRC(209) = 92
        LoCRC(210) = 93
        LoCRC(211) = 157
        LoCRC(212) = 95
        LoCRC(213) = 159
        LoCRC(214) = 158
        LoCRC(215) = 94
        LoCRC(216) = 90
        LoCRC(217) = 154
        LoCRC(218) = 155
        LoCRC(219) = 91
        LoCRC(220) = 153
        LoCRC(221) = 89
        LoCRC(222) = 88
        LoCRC(223) = 152
        LoCRC(224) = 136
        LoCRC(225) = 72
        LoCRC(226) = 73
        LoCRC(227) = 137
        LoCRC(228) = 75
        LoCRC(229) = 139
        LoCRC(230) = 138
        LoCRC(231) = 74
        LoCRC(232) = 78
        LoCRC(233) = 142
        LoCRC(234) = 143
        LoCRC(235) = 79
        LoCRC(236) = 141
        LoCRC(237) = 77
        LoCRC(238) = 76
        LoCRC(239) = 140
        LoCRC(240) = 68
        LoCRC(241) = 132
        LoCRC(242) = 133
        LoCRC(243) = 69
        LoCRC(244) = 135
        LoCRC(245) = 71
        LoCRC(246) = 70
        LoCRC(247) = 134
        LoCRC(248) = 130
        LoCRC(249) = 66
        LoCRC(250) = 67
        LoCRC(251) = 131
        LoCRC(252) = 65
        LoCRC(253) = 129
        LoCRC(254) = 128
        LoCRC(255) = 64
    End Sub

End Class
