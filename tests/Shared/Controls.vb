Imports System.Windows.Forms

''' <summary>Finds the control of that name anywhere inside a form or control of the program (the first one).</summary>
Public Module Controls
    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True).First(), T)
    End Function
End Module
