' Stores trend samples for four units (0–3), each in two grids indexed by loop (0–20) and point
' position: a short buffer of recent samples and a longer history. FillTemp writes buffer samples
' and CalcPoint averages one loop's buffer. FillActual writes history slots, GetValue and IsActive
' read them back, and MoveUp scrolls the history one position toward index 0. The constructor must
' run first, because every fill and read sets or reads properties on a clsItem already placed in
' the slot. A unit number outside 0–3 matches no Select Case branch, so fills do nothing and reads
' return 0 or False.
Option Strict Off
Option Explicit On
Imports DORVONIA.RalmeVo
Imports DORVONIA.RalmeVo.Formcolor
Namespace Global.DORVONIA
Public Class ClsTrend
    ''' <summary>
    ''' Buffer grids for units 0–3. The bounds give 21 loops by 13 positions, but the constructor
    ''' fills only positions 0–11, and CalcPoint reads the first giMaxTempPoints of them.
    ''' </summary>
    Dim goTempArry0(20, 12) As clsItem
    Dim goTempArry1(20, 12) As clsItem
    Dim goTempArry2(20, 12) As clsItem
    Dim goTempArry3(20, 12) As clsItem
    '***************************************
    Dim goArry0(20, 600) As clsItem
    Dim goArry1(20, 600) As clsItem
    Dim goArry2(20, 600) As clsItem
    Dim goArry3(20, 600) As clsItem
    Dim goTempIdx As Integer = 0
    Dim goIdx As Integer = 0
    ''' <summary>
    ''' Number of buffer positions CalcPoint sums and divides by. Values above 12 reach position 12,
    ''' which holds Nothing, and 0 gives 0/0, which is NaN for Double.
    ''' </summary>
    Dim giMaxTempPoints As Integer = 12

    Public Property MaxTempPoints()
        Get
        End Get
        Set(ByVal value)
            ' The property is untyped, so under Option Strict Off the value is converted to
            ' Integer here.
            giMaxTempPoints = value
        End Set
    End Property
    ''' <summary>
    ''' Sets slots to Nothing in rows 0–3 only, for columns 0–11 of the buffers and 0–600 of the
    ''' history. Any later fill or read of a cleared slot throws NullReferenceException.
    ''' </summary>
    Public Sub dispose()
        Dim i, x As Integer
        For i = 0 To 3
            For x = 0 To 11
                goTempArry0(i, x) = Nothing
                goTempArry1(i, x) = Nothing
                goTempArry2(i, x) = Nothing
                goTempArry3(i, x) = Nothing
            Next
        Next
        For i = 0 To 3
            For x = 0 To 600
                goArry0(i, x) = Nothing
                goArry1(i, x) = Nothing
                goArry2(i, x) = Nothing
                goArry3(i, x) = Nothing
            Next
        Next
    End Sub

    ''' <summary>
    ''' Gives each slot its own clsItem. The Fill methods only set properties and never create
    ''' items, so they depend on this step.
    ''' </summary>
    Public Sub New()

        Dim i, x As Integer
        For i = 0 To 20
            For x = 0 To 11
                goTempArry0(i, x) = New clsItem
                goTempArry1(i, x) = New clsItem
                goTempArry2(i, x) = New clsItem
                goTempArry3(i, x) = New clsItem
            Next
        Next
        For i = 0 To 20
            For x = 0 To 600
                goArry0(i, x) = New clsItem
                goArry1(i, x) = New clsItem
                goArry2(i, x) = New clsItem
                goArry3(i, x) = New clsItem
            Next
        Next
    End Sub
    ''' <summary>
    ''' Overwrites the five fields of the buffer item at (iLoop, idx) for one unit. iLoop must be
    ''' 0–20 and idx 0–11. Larger indexes throw IndexOutOfRangeException, except idx 12, which
    ''' throws NullReferenceException.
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
    ''' Same as FillTemp but writes into the history grid, where idx may be 0–600.
    ''' </summary>
    Public Sub FillActual(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal bActive As Boolean, ByVal idx As Integer, _
    ByVal fValue As Double, ByVal dDate As DateTime)

        Select Case iUnit
            Case 0
                ' GetValue and IsActive accept a slot only when this stored Lp equals the loop
                ' they are asked for.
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
    ''' Returns the plain mean of the first giMaxTempPoints buffer values for one unit and loop.
    ''' Active is not checked, so inactive samples count too. Example with 12 points: eleven values
    ''' of 10 and one of 22 sum to 132, and 132 / 12 = 11.
    ''' </summary>
    Public Function CalcPoint(ByVal iunt As Integer, ByVal iLp As Integer) As Double
        Dim i As Integer = 0
        Dim fHold As Double = 0
        Dim fAv As Double = 0
        For i = 0 To giMaxTempPoints - 1
            Select Case iunt
                Case 0
                    fHold += goTempArry0(iLp, i).CurrentValue

                Case 1
                    fHold += goTempArry1(iLp, i).CurrentValue
                Case 2
                    fHold += goTempArry2(iLp, i).CurrentValue
                Case 3
                    fHold += goTempArry3(iLp, i).CurrentValue
            End Select
        Next
        ' The divisor is the configured count, not the number of positions ever filled, so
        ' never-filled positions still count toward it.
        fAv = fHold / giMaxTempPoints
        Return fAv
    End Function

    ''' <summary>
    ''' Returns the history value only when the item's Lp matches iLoop. Otherwise, and for a unit
    ''' outside 0–3, it returns 0.
    ''' </summary>
    Public Function GetValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer) As Double
        Dim fReturn As Double = 0
        Select Case iUnit
            Case 0
                If iLoop = goArry0(iLoop, idx).Lp Then
                    fReturn = goArry0(iLoop, idx).CurrentValue
                End If
            Case 1
                If iLoop = goArry1(iLoop, idx).Lp Then
                    fReturn = goArry1(iLoop, idx).CurrentValue
                End If
            Case 2
                If iLoop = goArry2(iLoop, idx).Lp Then
                    fReturn = goArry2(iLoop, idx).CurrentValue
                End If
            Case 3
                If iLoop = goArry3(iLoop, idx).Lp Then
                    fReturn = goArry3(iLoop, idx).CurrentValue
                End If
        End Select
        Return fReturn
    End Function
    ''' <summary>
    ''' Uses the same Lp check but returns the Active flag. Because the declared type is Double, VB
    ''' converts True to -1 and False to 0.
    ''' </summary>
    Public Function IsActive(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer) As Double
        Dim bReturn As Boolean = False
        Select Case iUnit
            Case 0
                If iLoop = goArry0(iLoop, idx).Lp Then
                    bReturn = goArry0(iLoop, idx).Active
                End If
            Case 1
                If iLoop = goArry1(iLoop, idx).Lp Then
                    bReturn = goArry1(iLoop, idx).Active
                End If
            Case 2
                If iLoop = goArry2(iLoop, idx).Lp Then
                    bReturn = goArry2(iLoop, idx).Active
                End If
            Case 3
                If iLoop = goArry3(iLoop, idx).Lp Then
                    bReturn = goArry3(iLoop, idx).Active
                End If
        End Select
        Return bReturn
    End Function
    ''' <summary>
    ''' For rows 0–19, each column from 0 to 148 takes the object from the next column. For example,
    ''' the item at 5 moves to 4 and the item at 0 is dropped. Row 20 and columns 150–600 are not
    ''' touched.
    ''' </summary>
    Public Sub MoveUp()
        Dim i, x As Integer
        For i = 0 To 19
            For x = 0 To 148
                goArry0(i, x) = goArry0(i, x + 1)
                goArry1(i, x) = goArry1(i, x + 1)
                goArry2(i, x) = goArry2(i, x + 1)
                goArry3(i, x) = goArry3(i, x + 1)
            Next
            ' Column 148 now holds the object that was in 149, so 149 gets a new item rather than
            ' sharing that reference.
            goArry0(i, 149) = New clsItem
            goArry1(i, 149) = New clsItem
            goArry2(i, 149) = New clsItem
            goArry3(i, 149) = New clsItem
        Next

    End Sub
    ''' <summary>
    ''' Empty body, so calling it changes no state.
    ''' </summary>
    Public Sub Update()

    End Sub
End Class
End Namespace
