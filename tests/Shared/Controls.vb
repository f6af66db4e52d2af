Imports System.Windows.Forms

Public Module Controls
    ''' <summary>Finds the control of that name anywhere inside a form or control of the program (the first one).</summary>
    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True).First(), T)
    End Function

    ''' <summary>Clicks the button of a message box that reads Text; whether there was one.</summary>
    Public Function Button(ByVal f As Form, ByVal Text As String) As Boolean
        Dim b As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = Text)
        b?.PerformClick()
        Return b IsNot Nothing
    End Function
End Module
