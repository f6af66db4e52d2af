' Stores trend display settings for units 0 to 3: selected loop, display range, sample rate,
' colour and parameter for positions 0 to 7, plus time-axis minutes and vertical-axis mode per
' unit. Each indexed property reads or writes one array cell, so an index beyond those ranges
' throws IndexOutOfRangeException. Only SampleRate acts beyond its own array, passing the new rate
' on to the data logger.
Option Strict Off
Option Explicit On
Public Class clsTrendSettings
	Implements IDisposable
	''' <summary>
	''' Must be assigned before SampleRate is set, because that setter calls it without a null
	''' check.
	''' </summary>
	Private moLogger As clsDataLogger

	Public Property DataLogger() As clsDataLogger
		Get
			DataLogger = moLogger
		End Get
		Set(ByVal Value As clsDataLogger)
			moLogger = Value
		End Set
	End Property

	Private miSelLoop(3, 7) As Integer
	Private msDispHi(3, 7) As Single
	Private msDispLo(3, 7) As Single
	Private miSampleRate(3, 7) As Integer
	Private mcColor(3, 7) As System.Drawing.Color
	Private miTimeAxis(3) As Integer
	Private miVertAxisMode(3) As Integer
	Private miTrendParam(3, 7) As Integer

	Public Property SelectedLoopNumber(ByVal Unit As Integer, ByVal Position As Integer) As Integer
		Get
			Return miSelLoop(Unit, Position)
		End Get
		Set(ByVal Value As Integer)
			miSelLoop(Unit, Position) = Value
		End Set
	End Property

	''' <summary>
	''' Default property, so settings(u, p) reads or writes DisplayHigh(u, p).
	''' </summary>
	Default Public Property DisplayHigh(ByVal Unit As Integer, ByVal Position As Integer) As Single
		Get
			Return msDispHi(Unit, Position)
		End Get
		Set(ByVal Value As Single)
			msDispHi(Unit, Position) = Value
		End Set
	End Property

	Public Property DisplayLow(ByVal Unit As Integer, ByVal Position As Integer) As Single
		Get
			Return msDispLo(Unit, Position)
		End Get
		Set(ByVal Value As Single)
			msDispLo(Unit, Position) = Value
		End Set
	End Property

	Public Property SampleRate(ByVal Unit As Integer, ByVal Position As Integer) As Integer
		Get
			Return miSampleRate(Unit, Position)
		End Get
		Set(ByVal Value As Integer)
			miSampleRate(Unit, Position) = Value
			' The logger is called only when this position's selected loop is 0 to 31, so set
			' SelectedLoopNumber before SampleRate; the rate is stored here either way.
			If miSelLoop(Unit, Position) >= 0 And miSelLoop(Unit, Position) < 32 Then
				moLogger.SetLogInterval(Unit, miSelLoop(Unit, Position), Value)
			End If
		End Set
	End Property

    Public Property DisplayColor(ByVal Unit As Integer, ByVal Position As Integer) As System.Drawing.Color
		Get
			Return mcColor(Unit, Position)
		End Get
        Set(ByVal Value As System.Drawing.Color)
			mcColor(Unit, Position) = Value
		End Set
	End Property

	Public Property TimeAxisMins(ByVal Unit As Integer) As Integer
		Get
			Return miTimeAxis(Unit)
		End Get
		Set(ByVal Value As Integer)
			miTimeAxis(Unit) = Value
		End Set
	End Property

	Public Property VerticalAxisMode(ByVal Unit As Integer) As Integer
		Get
			Return miVertAxisMode(Unit)
		End Get
		Set(ByVal Value As Integer)
			miVertAxisMode(Unit) = Value
		End Set
	End Property

	Public Property TrendParam(ByVal Unit As Integer, ByVal Position As Integer) As Integer
		Get
			Return miTrendParam(Unit, Position)
		End Get
		Set(ByVal Value As Integer)
			miTrendParam(Unit, Position) = Value
		End Set
	End Property

	''' <summary>
	''' Standard dispose pattern, but the disposing branch is empty, so the only effect is
	''' suppressing finalization.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
		End If
	End Sub
End Class
