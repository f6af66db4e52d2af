Imports System.Threading
Public Class clsSCADAPort
    Private mSerialSCADAComm As SerialSCADAComm
    Private mTCPSCADAComm As TCPSCADAComm
    ''' <summary>
    ''' Four slots, one per controller number 0 to 3, holding each controller's AFS address; the
    ''' same index is used in mModBusAddresses and mControllers.
    ''' </summary>
    Private mAFSAddresses(3) As Integer
    Private mModBusAddresses(3) As Integer
    ''' <summary>
    ''' Filled only by SetAFSAddress and SetModAddress, so a slot stays Nothing until its controller
    ''' registers an address.
    ''' </summary>
    Private mControllers(3) As clsB310Controller
    Private miCommPort As Integer
    Private miTCPPort As Integer
    Private msSCADAMode As String
    Private msSCADAConnection As String
    ''' <summary>
    ''' Count of controllers attached through AddController; when RmvController brings it back to
    ''' zero both links are disposed.
    ''' </summary>
    Private miConnCount As Integer
    Private mbSoftRTS As Boolean
    Private mThreadPriority As String
    ''' <summary>
    ''' Set by the SCADAConnection setter; until then the SoftRTS, SCADAMode, SCADACommPort and
    ''' ThreadPriority setters only store their values and do not touch the serial link.
    ''' </summary>
    Private mInitComplete As Boolean


    ''' <summary>
    ''' Returns the controller in slot 0, or Nothing if no controller numbered 0 has registered an
    ''' address yet.
    ''' </summary>
    Friend ReadOnly Property ObjCtrlr() As clsB310Controller
        Get
            Return mControllers(0)
        End Get
    End Property


    Public Property SoftRTS() As Boolean
        Get
            Return mbSoftRTS
        End Get
        Set(ByVal Val As Boolean)
            Try
                mbSoftRTS = Val
                ' A value set before SCADAConnection is still applied, because SCADAConnection
                ' copies mbSoftRTS onto the serial link right after creating it.
                If Not (mSerialSCADAComm Is Nothing) Then
                    If mInitComplete = True Then
                        mSerialSCADAComm.SoftRTS = mbSoftRTS
                    End If
                End If
            Catch ex As Exception
                If Not (ActivityLog.Logger Is Nothing) Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                End If
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Whether the link in use (serial or socket) took a request since the last read; False with
    ''' no connection.
    ''' </summary>
    Public ReadOnly Property SCADA_Active() As Boolean
        Get
            If Not mSerialSCADAComm Is Nothing Then
                Return mSerialSCADAComm.SCADA_Active
            ElseIf Not mTCPSCADAComm Is Nothing Then
                Return mTCPSCADAComm.SCADA_Active
            Else
                Return False
            End If
        End Get
    End Property

    Public Property SCADAMode() As String
        Get
            Return msSCADAMode
        End Get
        Set(ByVal Val As String)
            Try
                ' Any value other than "AFS" or "Modbus" is stored as "Off"; with "Off" a later
                ' SCADAConnection assignment creates no link.
                msSCADAMode = CStr(IIf(Val = "AFS" Or Val = "Modbus", Val, "Off"))
                If Not (mSerialSCADAComm Is Nothing) Then
                    If mInitComplete = True Then
                        mSerialSCADAComm.SCADAMode = msSCADAMode
                    End If
                End If
                ' Unlike the serial link, the socket link gets the new mode at once, without
                ' waiting for initialisation.
                If Not (mTCPSCADAComm Is Nothing) Then
                    mTCPSCADAComm.TCPMode = msSCADAMode
                End If
            Catch ex As Exception
                If Not (ActivityLog.Logger Is Nothing) Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                End If
            End Try
        End Set
    End Property

    Public Property SCADACommPort() As Integer
        Get
            Return miCommPort
        End Get
        Set(ByVal Val As Integer)
            Try
                ' Values outside 1 to 98 are ignored silently and the previous port is kept.
                If Val > 0 And Val < 99 Then
                    miCommPort = Val
                    If Not (mSerialSCADAComm Is Nothing) Then
                        If mInitComplete = True Then
                            mSerialSCADAComm.CommPort = miCommPort
                        End If
                    End If
                End If
            Catch ex As Exception
                If Not (ActivityLog.Logger Is Nothing) Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                End If
            End Try
        End Set
    End Property

    Public Property ThreadPriority() As String
        Get
            Return mThreadPriority
        End Get
        Set(ByVal Val As String)
            Try
                mThreadPriority = Val
                If Not (mSerialSCADAComm Is Nothing) Then
                    If mInitComplete = True Then
                        mSerialSCADAComm.ThreadPriority = Val
                    End If
                End If
            Catch ex As Exception
                If Not (ActivityLog.Logger Is Nothing) Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                End If
            End Try
        End Set
    End Property

    Public Property SCADATCPPort() As Integer
        Get
            Return miTCPPort
        End Get
        Set(ByVal Val As Integer)
            Try
                ' An out-of-range value shows a message box and keeps the previous port; a valid
                ' one goes straight to an existing socket link.
                If Val > 1023 And Val < 65536 Then
                    miTCPPort = Val
                    If Not (mTCPSCADAComm Is Nothing) Then
                        mTCPSCADAComm.TCPPort = miTCPPort
                    End If
                Else
                    MsgBox("TCPPort must be between 1024 and 65535", MsgBoxStyle.OkOnly)
                End If
            Catch ex As Exception
                If Not (ActivityLog.Logger Is Nothing) Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                End If
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Assigning "Serial" or "Socket" is what builds the link, so SCADAMode and the matching port
    ''' should be set first; any other value is ignored and leaves the current link in place.
    ''' </summary>
    Public Property SCADAConnection() As String
        Get
            Return msSCADAConnection
        End Get
        Set(ByVal Val As String)
            Try
                If Val = "Serial" Or Val = "Socket" Then
                    msSCADAConnection = Val
                    ' Both existing links are disposed first, so reassigning the same value
                    ' restarts the link.
                    If Not mTCPSCADAComm Is Nothing Then
                        Call mTCPSCADAComm.Dispose()
                        mTCPSCADAComm = Nothing
                    End If
                    If Not mSerialSCADAComm Is Nothing Then
                        Call mSerialSCADAComm.Dispose()
                        mSerialSCADAComm = Nothing
                    End If
                    ' A serial link needs a port from 1 to 98 and an active mode; otherwise no
                    ' link is created but initialisation is still marked complete.
                    If msSCADAConnection = "Serial" And miCommPort > 0 And miCommPort < 99 And (msSCADAMode = "AFS" Or msSCADAMode = "Modbus") Then
                        mSerialSCADAComm = New SerialSCADAComm(miCommPort, msSCADAMode, Me)
                        mSerialSCADAComm.SoftRTS = mbSoftRTS
                    End If
                    If msSCADAConnection = "Socket" And (msSCADAMode = "AFS" Or msSCADAMode = "Modbus") Then
                        mTCPSCADAComm = New TCPSCADAComm(miTCPPort, msSCADAMode, Me)
                    End If
                    ' From here on the serial-side setters forward their values to the link.
                    mInitComplete = True
                End If
            Catch ex As Exception
                If Not (ActivityLog.Logger Is Nothing) Then
                    ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                End If
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Returns the reply built by the controller whose AFS address matches the message's first
    ''' byte, or Nothing when no slot matches or an exception is logged.
    ''' </summary>
    Friend Function ProcessAFSMsg(ByVal Msg() As Byte) As Byte()
        Try
            Dim iControllerNum As Integer
            ' Masking with &H7E clears the top and lowest bits, so only even addresses 0 to 126
            ' are compared; for example a first byte of &H85 gives &H04 and routes to the
            ' controller registered at AFS address 4.
            Dim iAddr As Integer = Msg(0) And &H7E
            For iControllerNum = 0 To 3
                If mAFSAddresses(iControllerNum) = iAddr Then
                    Return mControllers(iControllerNum).ProcessAFSMsg(Msg)
                End If
            Next iControllerNum
            Return Nothing
        Catch e As Exception
            If Not (ActivityLog.Logger Is Nothing) Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, e.ToString & " " & e.StackTrace)
            End If
        End Try
    End Function

    ''' <summary>
    ''' The first byte is compared unmasked with the Modbus slots; the first matching slot in order
    ''' 0 to 3 answers, otherwise Nothing is returned.
    ''' </summary>
    Friend Function ProcessModMsg(ByVal Msg() As Byte) As Byte()
        Try
            Dim iControllerNum As Integer
            Dim iAddr As Integer = Msg(0)
            For iControllerNum = 0 To 3
                If mModBusAddresses(iControllerNum) = iAddr Then
                    Return mControllers(iControllerNum).ProcessModMsg(Msg)
                End If
            Next iControllerNum
            Return Nothing
        Catch e As Exception
            If Not (ActivityLog.Logger Is Nothing) Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, e.ToString & " " & e.StackTrace)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Registers Controller in the slot given by its ControllerNumber, which must be 0 to 3; an
    ''' out-of-range number throws, is logged, and the function returns False.
    ''' </summary>
    Friend Function SetAFSAddress(ByVal Controller As clsB310Controller, ByVal AFSAddr As Integer) As Boolean
        Try
            Dim iController As Integer = Controller.ControllerNumber
            Dim iAddr As Integer

            If AFSAddr > 127 Then Return False
            ' Rejects odd addresses: for 5, (5 \ 2) * 2 is 4, which differs from 5.
            If AFSAddr <> (AFSAddr \ 2) * 2 Then Return False
            For iAddr = 0 To 3
                ' An address already held by another slot is refused, but a controller may
                ' re-register its own current address.
                If mAFSAddresses(iAddr) = AFSAddr And iAddr <> iController Then Return False
            Next iAddr
            mAFSAddresses(iController) = AFSAddr
            mControllers(iController) = Controller
            Return True
        Catch e As Exception
            If Not (ActivityLog.Logger Is Nothing) Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, e.ToString & " " & e.StackTrace)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same slot rules as SetAFSAddress, but Modbus addresses are 0 to 31 plus the value 32.
    ''' </summary>
    Friend Function SetModAddress(ByVal Controller As clsB310Controller, ByVal ModAddr As Integer) As Boolean
        Try
            Dim iController As Integer = Controller.ControllerNumber
            Dim iAddr As Integer

            ' 32 skips the duplicate check, so several controllers may hold it at the same time.
            If ModAddr = 32 Then
                mModBusAddresses(iController) = 32
                mControllers(iController) = Controller
                Return True
            End If
            If ModAddr > 31 Then Return False
            For iAddr = 0 To 3
                If mModBusAddresses(iAddr) = ModAddr And iAddr <> iController Then Return False
            Next iAddr
            mModBusAddresses(iController) = ModAddr
            mControllers(iController) = Controller
            Return True
        Catch e As Exception
            If Not (ActivityLog.Logger Is Nothing) Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, e.ToString & " " & e.StackTrace)
            End If
        End Try
    End Function

    Friend Sub AddController()
        miConnCount = miConnCount + 1
    End Sub

    ''' <summary>
    ''' Extra calls when the count is already zero do nothing, so the count never goes negative.
    ''' </summary>
    Friend Sub RmvController()
        Try
            If miConnCount > 0 Then
                miConnCount = miConnCount - 1
                If miConnCount = 0 Then
                    If Not (mSerialSCADAComm Is Nothing) Then
                        Call mSerialSCADAComm.Dispose()
                        mSerialSCADAComm = Nothing
                    End If
                    If Not (mTCPSCADAComm Is Nothing) Then
                        Call mTCPSCADAComm.Dispose()
                        mTCPSCADAComm = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            If Not (ActivityLog.Logger Is Nothing) Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears OITLocked on every controller that has registered an address; empty slots are
    ''' skipped.
    ''' </summary>
    Friend Sub UnLockAllControllers()
        Dim i As Integer
        For i = 0 To 3
            If Not mControllers(i) Is Nothing Then
                mControllers(i).OITLocked = False
            End If
        Next
    End Sub

    Friend Sub New()
        Try
            Dim i As Integer
            miConnCount = 0
            mSerialSCADAComm = Nothing
            mTCPSCADAComm = Nothing
            For i = 0 To 3
                ' &HFA lies outside the ranges both address setters accept and never equals a
                ' masked AFS byte, so an unassigned slot cannot clash with a real address in the
                ' duplicate checks or in AFS routing.
                mAFSAddresses(i) = &HFA
                mModBusAddresses(i) = &HFA
            Next
        Catch ex As Exception
            If Not (ActivityLog.Logger Is Nothing) Then
                ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raised when a SCADA write changed a setting the application keeps (loop database, control
    ''' INI, calibration file), so that it can store it for the given unit.
    ''' </summary>
    Public Event SaveDBValueRequest(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal Key As String, ByVal Value As String, ByVal Flush As Boolean)
    Public Event SaveControlIniValueRequest(ByVal Unit As Integer, ByVal Item As String, ByVal Value As String)
    Public Event SaveCalibrationValueRequest(ByVal Unit As Integer, ByVal Section As String, ByVal Item As String, ByVal Value As String)

    Friend Sub OnSaveDBValue(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal Key As String, ByVal Value As String, ByVal Flush As Boolean)
        RaiseEvent SaveDBValueRequest(Unit, LoopNum, Key, Value, Flush)
    End Sub

    Friend Sub OnSaveControlIniValue(ByVal Unit As Integer, ByVal Item As String, ByVal Value As String)
        RaiseEvent SaveControlIniValueRequest(Unit, Item, Value)
    End Sub

    Friend Sub OnSaveCalibrationValue(ByVal Unit As Integer, ByVal Section As String, ByVal Item As String, ByVal Value As String)
        RaiseEvent SaveCalibrationValueRequest(Unit, Section, Item, Value)
    End Sub

    ''' <summary>
    ''' Passed only to a serial link; with a socket connection or no link the call does nothing.
    ''' </summary>
    Public Sub TriggerModbusError(ByVal Val As Boolean)
        If Not (mSerialSCADAComm Is Nothing) Then
            mSerialSCADAComm.TriggerModbusError(Val)
        End If
    End Sub

End Class
