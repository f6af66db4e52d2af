Option Explicit On

Imports B310CTRL

''' <summary>
''' One output device that the sequencer drives: device OutDev of hardware module OutMod on the
''' controller, switched as a slow PWM of Period ms with Duty ms on. CtrlLoop and CtrlSP are the
''' loop and set point of the CTRL mode. MaintMode lets the service screens force the device off
''' or on whatever the phase says.
''' </summary>
Public Class clsOutputCtrl

    ''' <summary>
    ''' Values of MaintMode: Open forces the device off, Close forces it on.
    ''' </summary>
    Public Enum MaintModeCd
        Normal = 0
        Open = 1
        Close = 2
    End Enum

    Public Property Name() As String = ""
    Public Property OutMod() As Integer
    Public Property OutDev() As Integer
    Public Property CtrlLoop() As Integer = -1
    Public Property CtrlSP() As Single

    ''' <summary>
    ''' PWM period in ms.
    ''' </summary>
    Public Property Period() As Integer

    ''' <summary>
    ''' On time in ms within Period, set by the sequencer before OverrideOutput.
    ''' </summary>
    Public Property Duty() As Integer

    ''' <summary>
    ''' 0 (Normal) follows the sequencer, 1 (Open) holds the device off, 2 (Close) holds it on.
    ''' </summary>
    Public Property MaintMode() As Integer

    ''' <summary>
    ''' The controller whose module carries the device. Without one nothing is sent.
    ''' </summary>
    Public Property Ctrlr() As clsB310Controller

    ''' <summary>
    ''' Forces the device to Duty (or to the maintenance state), holding the module's lock while
    ''' it is sent.
    ''' </summary>
    Public Sub OverrideOutput()
        Dim hdw As clsB310HdwModule = GetModule()
        If hdw Is Nothing Then Exit Sub

        hdw.WaitForMutex()
        Try
            SendOverride(hdw, Duty)
        Finally
            hdw.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Hands the device back to the module's own control, unless maintenance holds it.
    ''' </summary>
    Public Sub ReleaseOutput()
        Dim hdw As clsB310HdwModule = GetModule()
        If hdw Is Nothing Then Exit Sub

        If MaintMode = MaintModeCd.Open Or MaintMode = MaintModeCd.Close Then
            SendOverride(hdw, Duty)
        Else
            hdw.ReleaseSPWM(OutDev)
        End If
    End Sub

    Private Function GetModule() As clsB310HdwModule
        If Ctrlr Is Nothing Then Return Nothing
        Return Ctrlr.HdwModules(OutMod)
    End Function

    Private Sub SendOverride(ByVal hdw As clsB310HdwModule, ByVal OnTime As Integer)
        Select Case MaintMode
            Case MaintModeCd.Open
                OnTime = 0
            Case MaintModeCd.Close
                OnTime = Period
        End Select
        hdw.OverrideSPWM(OutDev, Period, OnTime)
    End Sub

End Class
