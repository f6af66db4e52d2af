''' <summary>
''' A device of a B310 I/O module as the operator program declares it.
''' </summary>
Public Class clsB310Device
End Class
