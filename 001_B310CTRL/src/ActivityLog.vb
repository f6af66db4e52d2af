''' <summary>
''' The library-wide logger: the last clsQUAVOVEXEventLogger created registers itself here, and every
''' class of the library logs through it when it is set.
''' </summary>
Public Module ActivityLog
    Public Property Logger As clsQUAVOVEXEventLogger
End Module
