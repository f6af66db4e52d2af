' Carries one trend sample: its unit and loop numbers, a value, a timestamp and an active flag,
' exposed through untyped properties whose values are converted to the field types on assignment.
' Unit and loop start at 255, and ClsTrend relies on that to tell slots that were never filled
' from real loops 0 to 20.
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA

Public Class clsItem
    Dim UnitNumber As Integer = 255
    Dim LoopNumber As Integer = 255
    Dim Time As DateTime
    Dim CurrVal As Double
    Dim bActive As Boolean = False
    Public Property Unit()
        Set(ByVal Value)
            UnitNumber = Value
        End Set
        Get
            Unit = UnitNumber
        End Get
    End Property

    Public Property Lp()
        Set(ByVal Value)
            LoopNumber = Value
        End Set
        Get
            Lp = LoopNumber
        End Get
    End Property
    Public Property Timestamp()
        Set(ByVal Value)
            Time = Value
        End Set
        Get
            Timestamp = Time
        End Get
    End Property
    Public Property CurrentValue()
        Set(ByVal Value)
            CurrVal = Value
        End Set
        Get
            CurrentValue = CurrVal
        End Get
    End Property
    Public Property Active()
        Set(ByVal Value)
            bActive = Value
        End Set
        Get
            Active = bActive
        End Get
    End Property

End Class
End Namespace
