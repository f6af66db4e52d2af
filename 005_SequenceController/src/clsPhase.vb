Option Explicit On

''' <summary>
''' One phase of the sequence: how it ends (TrigMode with PhaseTime, TrigLoop and TrigValue),
''' where it goes next (NextPhase, AbortPhase, both one-based phase numbers) and what each output
''' device does while it runs (OutMode and OutPct, one entry per device, numbered from one).
''' </summary>
Public Class clsPhase

    ''' <summary>
    ''' Mode of each device, index 0 unused so that device N is mOutMode(N): ON, OFF, CTRL or DEF.
    ''' </summary>
    Private mOutMode() As String
    ''' <summary>
    ''' Percent of the device's Period used by ON and CTRL, indexed like mOutMode.
    ''' </summary>
    Private mOutPct() As Single

    Public Sub New(ByVal NumOutputs As Integer)
        ReDim mOutMode(0)
        ReDim mOutPct(0)
        AddOutputs(NumOutputs)
    End Sub

    Public Property Name() As String = ""

    ''' <summary>
    ''' Time the phase lasts, in the units passed to clsSequencer.TickNSecond (seconds).
    ''' </summary>
    Public Property PhaseTime() As Integer

    ''' <summary>
    ''' Controller loop 0..31 that the value triggers watch; -1 means none.
    ''' </summary>
    Public Property TrigLoop() As Integer = -1

    Public Property TrigValue() As Single

    ''' <summary>
    ''' START, TIME, CVG, CVL, ERRG, ERRL, T_OR_CVG, T_OR_CVL, T_AND_CVG, T_AND_CVL, T_OR_ERRL,
    ''' T_AND_ERRL, T_OR_ERRG or T_AND_ERRG.
    ''' </summary>
    Public Property TrigMode() As String = ""

    Public Property NextPhase() As Integer

    Public Property AbortPhase() As Integer

    ''' <summary>
    ''' Consecutive low readings counted by the sequencer's sterilize hold.
    ''' </summary>
    Public Property ErrorCount() As Integer

    ''' <summary>
    ''' Mode of device OutNum (one-based). A number outside the phase's devices reads "NO OUTPUT"
    ''' and is not stored.
    ''' </summary>
    Public Property OutMode(ByVal OutNum As Integer) As String
        Get
            If OutNum < 1 Or OutNum > UBound(mOutMode) Then Return "NO OUTPUT"
            Return mOutMode(OutNum)
        End Get
        Set(ByVal value As String)
            If OutNum >= 1 And OutNum <= UBound(mOutMode) Then mOutMode(OutNum) = value
        End Set
    End Property

    ''' <summary>
    ''' Percent of device OutNum (one-based); 0 outside the phase's devices.
    ''' </summary>
    Public Property OutPct(ByVal OutNum As Integer) As Single
        Get
            If OutNum < 1 Or OutNum > UBound(mOutPct) Then Return 0
            Return mOutPct(OutNum)
        End Get
        Set(ByVal value As Single)
            If OutNum >= 1 And OutNum <= UBound(mOutPct) Then mOutPct(OutNum) = value
        End Set
    End Property

    ''' <summary>
    ''' Grows the pattern to LastDevNum devices, new ones in DEF at 0 percent; never shrinks it.
    ''' </summary>
    Public Sub AddOutputs(ByVal LastDevNum As Integer)
        Dim N As Integer
        Dim prevCount As Integer = UBound(mOutMode)

        If LastDevNum > prevCount Then
            ReDim Preserve mOutMode(LastDevNum)
            ReDim Preserve mOutPct(LastDevNum)
            For N = prevCount + 1 To LastDevNum
                mOutMode(N) = "DEF"
                mOutPct(N) = 0
            Next
        End If
    End Sub

End Class
