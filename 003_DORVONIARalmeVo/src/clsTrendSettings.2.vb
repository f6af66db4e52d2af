''' <summary>
''' Keeps trend display settings for four units with eight positions each, in parallel
''' two-dimensional arrays indexed by (Unit, Position), plus a time-axis length and a vertical axis
''' mode per unit. Each property reads or writes one array cell, except SampleRate. Its setter also
''' passes the new interval to the attached data logger for the loop selected at that cell. The
''' logger comes from outside through DataLogger, and SelectedLoopNumber should be set before
''' SampleRate so that the interval reaches the intended loop.
''' </summary>
Public Class clsTrendSettings
    Implements IDisposable
    Public Sub New()
        MyBase.New()
    End Sub

#Region " Member Declarations "

    Private moLogger As clsDataLogger

    ''' <summary>
    ''' The bounds 3 and 7 are upper indices, giving 4 x 8 cells. An index outside 0-3 or 0-7 makes
    ''' any indexer throw IndexOutOfRangeException.
    ''' </summary>
    Private miSelLoop(3, 7) As Integer
    Private msDispHi(3, 7) As Single
    Private msDispLo(3, 7) As Single
    Private miSampleRate(3, 7) As Integer
    Private mcColor(3, 7) As System.Drawing.Color
    Private miTimeAxis(3) As Integer
    Private miVertAxisMode(3) As Integer
    Private miTrendParam(3, 7) As Integer

#End Region

#Region "Derived"
    Property DataLogger() As clsDataLogger
        Get
            Return moLogger
        End Get
        Set(ByVal Value As clsDataLogger)
            moLogger = Value
        End Set
    End Property

#End Region
#Region " Member Properties "

    ''' <summary>
    ''' This is the default property, so settings(u, p) reads or writes DisplayHigh.
    ''' </summary>
    Default Property DisplayHigh(ByVal Unit As Integer, ByVal Position As Integer) As Single
        Get
            Return msDispHi(Unit, Position)
        End Get
        Set(ByVal Value As Single)
            msDispHi(Unit, Position) = Value
        End Set
    End Property

    Property DisplayLow(ByVal Unit As Integer, ByVal Position As Integer) As Single
        Get
            Return msDispLo(Unit, Position)
        End Get
        Set(ByVal Value As Single)
            msDispLo(Unit, Position) = Value
        End Set
    End Property

    Property SampleRate(ByVal Unit As Integer, ByVal Position As Integer) As Integer
        Get
            Return miSampleRate(Unit, Position)
        End Get
        Set(ByVal Value As Integer)
            miSampleRate(Unit, Position) = Value
            ' Only loop numbers 0 to 31 are forwarded; any other value, such as -1, just stores
            ' the rate. Every cell of a fresh instance holds loop 0. Setting SampleRate(1, 2) = 30
            ' there therefore calls SetLogInterval(1, 0, 30), which throws NullReferenceException
            ' if DataLogger was never assigned.
            If miSelLoop(Unit, Position) >= 0 And miSelLoop(Unit, Position) < 32 Then
                moLogger.SetLogInterval(Unit, miSelLoop(Unit, Position), Value)
            End If
        End Set
    End Property

    Property DisplayColor(ByVal Unit As Integer, ByVal Position As Integer) As System.Drawing.Color
        Get
            Return mcColor(Unit, Position)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mcColor(Unit, Position) = Value
        End Set
    End Property

    Property SelectedLoopNumber(ByVal Unit As Integer, ByVal Position As Integer) As Integer
        Get
            Return miSelLoop(Unit, Position)
        End Get
        Set(ByVal Value As Integer)
            ' Changing the loop here does not resend the stored sample rate to the logger. Only
            ' the SampleRate setter does that.
            miSelLoop(Unit, Position) = Value
        End Set
    End Property

    Property TimeAxisMins(ByVal Unit As Integer) As Integer
        Get
            Return miTimeAxis(Unit)
        End Get
        Set(ByVal Value As Integer)
            miTimeAxis(Unit) = Value
        End Set
    End Property

    Property VerticalAxisMode(ByVal Unit As Integer) As Integer
        Get
            Return miVertAxisMode(Unit)
        End Get
        Set(ByVal Value As Integer)
            miVertAxisMode(Unit) = Value
        End Set
    End Property

    Property TrendParam(ByVal Unit As Integer, ByVal Position As Integer) As Integer
        Get
            Return miTrendParam(Unit, Position)
        End Get
        Set(ByVal Value As Integer)
            miTrendParam(Unit, Position) = Value
        End Set
    End Property

#End Region

#Region "IDisposable Support"
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
        End If
    End Sub
#End Region

End Class
