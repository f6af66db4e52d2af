' Holds trend data for four units, numbered 0 to 3, each split into loops indexed 0 to 20.
' FillTemp writes samples into a 12-slot scratch row per unit and loop, and CalcPoint averages
' that row. FillActual writes into a 601-slot history row, which GetValue and IsActive read back.
' MoveUp shifts every history row one slot toward index 0 and leaves a fresh item at index 600.
' The unit number only picks one of four parallel array sets, and a unit outside 0 to 3 matches no
' Select Case branch, so the call has no effect.
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA

Public Class ClsTrend
    ''' <summary>
    ''' Scratch rows: the first index is the loop (0 to 20) and the second the sample slot. VB
    ''' bounds are inclusive, so each array is 21 by 13, but New creates items only for slots 0 to
    ''' 11.
    ''' </summary>
    Dim goTempArry0(20, 12) As clsItem
    Dim goTempArry1(20, 12) As clsItem
    Dim goTempArry2(20, 12) As clsItem
    Dim goTempArry3(20, 12) As clsItem

    ''' <summary>
    ''' History rows per unit, 21 loops by 601 slots (0 to 600 inclusive). New fills every slot with
    ''' an item, and MoveUp keeps every slot filled.
    ''' </summary>
    Dim goArry0(20, 600) As clsItem
    Dim goArry1(20, 600) As clsItem
    Dim goArry2(20, 600) As clsItem
    Dim goArry3(20, 600) As clsItem

    Dim goTempIdx As Integer = 0
    Dim goIdx As Integer = 0

    ''' <summary>
    ''' Number of scratch slots CalcPoint averages. It must stay between 1 and 12, because only
    ''' slots 0 to 11 hold items; a value of 0 makes the average 0/0, which is NaN for Double.
    ''' </summary>
    Dim giMaxTempPoints As Integer = 12
    Public Property MaxTempPoints()
        Get
            MaxTempPoints = giMaxTempPoints
        End Get
        Set(ByVal Value)
            giMaxTempPoints = Value
        End Set
    End Property
    ''' <summary>
    ''' Releases item references by assigning Nothing, which leaves the items to the garbage
    ''' collector.
    ''' </summary>
    Public Sub dispose()
        Dim i As Integer = 0
        Dim j As Integer = 0

        For i = 0 To 3
            For j = 0 To 11
                goTempArry0(i, j) = Nothing
                goTempArry1(i, j) = Nothing
                goTempArry2(i, j) = Nothing
                goTempArry3(i, j) = Nothing
            Next
        Next
        For i = 0 To 3
            For j = 0 To 600
                goArry0(i, j) = Nothing
                goArry1(i, j) = Nothing
                goArry2(i, j) = Nothing
                goArry3(i, j) = Nothing
            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates every item up front so the Fill methods can set properties in place without checking
    ''' for Nothing. Scratch column 12 is left as Nothing.
    ''' </summary>
    Public Sub New()
        Dim i As Integer = 0
        Dim j As Integer = 0

        For i = 0 To 20
            For j = 0 To 11
                goTempArry0(i, j) = New clsItem()
                goTempArry1(i, j) = New clsItem()
                goTempArry2(i, j) = New clsItem()
                goTempArry3(i, j) = New clsItem()
            Next
        Next
        For i = 0 To 20
            For j = 0 To 600
                goArry0(i, j) = New clsItem()
                goArry1(i, j) = New clsItem()
                goArry2(i, j) = New clsItem()
                goArry3(i, j) = New clsItem()
            Next
        Next

    End Sub
    ''' <summary>
    ''' Overwrites one scratch slot in place. iLoop must be 0 to 20 and idx 0 to 11, because column
    ''' 12 holds no item and larger indexes fall outside the array.
    ''' </summary>
    Public Sub FillTemp(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal bActive As Boolean, ByVal idx As Integer, _
        ByVal fValue As Double, ByVal dDate As DateTime)
        Select Case iUnit
            Case 0
                goTempArry0(iLoop, idx).Unit = iUnit
                goTempArry0(iLoop, idx).Lp = iLoop
                goTempArry0(iLoop, idx).CurrentValue = fValue
                goTempArry0(iLoop, idx).Timestamp = dDate
                goTempArry0(iLoop, idx).Active = bActive
            Case 1
                goTempArry1(iLoop, idx).Unit = iUnit
                goTempArry1(iLoop, idx).Lp = iLoop
                goTempArry1(iLoop, idx).CurrentValue = fValue
                goTempArry1(iLoop, idx).Timestamp = dDate
                goTempArry1(iLoop, idx).Active = bActive
            Case 2
                goTempArry2(iLoop, idx).Unit = iUnit
                goTempArry2(iLoop, idx).Lp = iLoop
                goTempArry2(iLoop, idx).CurrentValue = fValue
                goTempArry2(iLoop, idx).Timestamp = dDate
                goTempArry2(iLoop, idx).Active = bActive
            Case 3
                goTempArry3(iLoop, idx).Unit = iUnit
                goTempArry3(iLoop, idx).Lp = iLoop
                goTempArry3(iLoop, idx).CurrentValue = fValue
                goTempArry3(iLoop, idx).Timestamp = dDate
                goTempArry3(iLoop, idx).Active = bActive
        End Select
    End Sub

    ''' <summary>
    ''' Works like FillTemp but writes to the history row, where idx may go up to 600. GetValue and
    ''' IsActive return data only when a slot's Lp equals the loop asked for, so writing Lp here is
    ''' what makes the slot readable.
    ''' </summary>
    Public Sub FillActual(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal bActive As Boolean, ByVal idx As Integer, _
    ByVal fValue As Double, ByVal dDate As DateTime)

        Select Case iUnit
            Case 0
                goArry0(iLoop, idx).Unit = iUnit
                goArry0(iLoop, idx).Lp = iLoop
                goArry0(iLoop, idx).CurrentValue = fValue
                goArry0(iLoop, idx).Timestamp = dDate
                goArry0(iLoop, idx).Active = bActive
            Case 1
                goArry1(iLoop, idx).Unit = iUnit
                goArry1(iLoop, idx).Lp = iLoop
                goArry1(iLoop, idx).CurrentValue = fValue
                goArry1(iLoop, idx).Timestamp = dDate
                goArry1(iLoop, idx).Active = bActive
            Case 2
                goArry2(iLoop, idx).Unit = iUnit
                goArry2(iLoop, idx).Lp = iLoop
                goArry2(iLoop, idx).CurrentValue = fValue
                goArry2(iLoop, idx).Timestamp = dDate
                goArry2(iLoop, idx).Active = bActive
            Case 3
                goArry3(iLoop, idx).Unit = iUnit
                goArry3(iLoop, idx).Lp = iLoop
                goArry3(iLoop, idx).CurrentValue = fValue
                goArry3(iLoop, idx).Timestamp = dDate
                goArry3(iLoop, idx).Active = bActive

        End Select
    End Sub
    ''' <summary>
    ''' Averages CurrentValue over slots 0 to giMaxTempPoints - 1 of one scratch row. For example,
    ''' 12 slots holding 10 each sum to 120, and 120 / 12 gives 10. An iunt outside 0 to 3 adds
    ''' nothing, so the result is 0.
    ''' </summary>
    Public Function CalcPoint(ByVal iunt As Integer, ByVal iLp As Integer) As Double
        Dim i As Integer = 0
        Dim fTemp As Double = 0
        Dim fAvg As Double = 0
        For i = 0 To giMaxTempPoints - 1
            Select Case iunt
                Case 0
                    fTemp = fTemp + goTempArry0(iLp, i).CurrentValue
                Case 1
                    fTemp = fTemp + goTempArry1(iLp, i).CurrentValue
                Case 2
                    fTemp = fTemp + goTempArry2(iLp, i).CurrentValue
                Case 3
                    fTemp = fTemp + goTempArry3(iLp, i).CurrentValue
            End Select
        Next
        ' Divides by the configured count, not by how many slots were actually filled. Slots that
        ' were never written still count, with whatever value their items hold.
        fAvg = fTemp / giMaxTempPoints

        Return fAvg
    End Function

    ''' <summary>
    ''' Returns the stored value only when the slot's Lp matches iLoop, and 0 otherwise. An unknown
    ''' unit also gives 0, so a caller cannot tell a stored zero from a missing point.
    ''' </summary>
    Public Function GetValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer) As Double
        Dim fValue As Double = 0
        Select Case iUnit
            Case 0
                If iLoop = goArry0(iLoop, idx).Lp Then
                    fValue = goArry0(iLoop, idx).CurrentValue
                End If

            Case 1
                If iLoop = goArry1(iLoop, idx).Lp Then
                    fValue = goArry1(iLoop, idx).CurrentValue
                End If

            Case 2
                If iLoop = goArry2(iLoop, idx).Lp Then
                    fValue = goArry2(iLoop, idx).CurrentValue
                End If

            Case 3
                If iLoop = goArry3(iLoop, idx).Lp Then
                    fValue = goArry3(iLoop, idx).CurrentValue
                End If

        End Select
        Return fValue
    End Function
    ''' <summary>
    ''' Mirrors GetValue for the Active flag and returns False on an Lp mismatch or an unknown unit.
    ''' The Boolean is converted to the Double return type, so True comes back as -1 and False as 0.
    ''' </summary>
    Public Function IsActive(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer) As Double
        Dim fActive As Boolean = False
        Select Case iUnit
            Case 0
                If iLoop = goArry0(iLoop, idx).Lp Then
                    fActive = goArry0(iLoop, idx).Active
                End If

            Case 1
                If iLoop = goArry1(iLoop, idx).Lp Then
                    fActive = goArry1(iLoop, idx).Active
                End If

            Case 2
                If iLoop = goArry2(iLoop, idx).Lp Then
                    fActive = goArry2(iLoop, idx).Active
                End If

            Case 3
                If iLoop = goArry3(iLoop, idx).Lp Then
                    fActive = goArry3(iLoop, idx).Active
                End If

        End Select
        Return fActive
    End Function

    ''' <summary>
    ''' Shifts each history row of all four units one slot toward index 0 by moving references: the
    ''' item at 0 is dropped and the item at 600 moves to 599. For example, a point written at idx
    ''' 600 before the call is read at idx 599 after it.
    ''' </summary>
    Public Sub MoveUp()
        Dim i As Integer = 0
        Dim j As Integer = 0

        For i = 0 To 20
            ' Stops at 599 because each step reads j + 1.
            For j = 0 To 599
                goArry0(i, j) = goArry0(i, j + 1)
                goArry1(i, j) = goArry1(i, j + 1)
                goArry2(i, j) = goArry2(i, j + 1)
                goArry3(i, j) = goArry3(i, j + 1)
            Next
            ' Slot 599 now holds the same reference as slot 600, so 600 needs a fresh item.
            ' Without it, a write to 600 would also change 599.
            goArry0(i, 600) = New clsItem()
            goArry1(i, 600) = New clsItem()
            goArry2(i, 600) = New clsItem()
            goArry3(i, 600) = New clsItem()
        Next
    End Sub

    Public Sub Update()

    End Sub
End Class
End Namespace
