Imports System.Reflection
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' An operator at the main window that SetupScreenTests.Program starts: runs steps on its UI thread, touches
''' boxes and labels, types on the number pad (a timer on the UI thread presses the queued captions on the
''' topmost modal dialog, else OK) and reads what the unit's settings file (D:\Active\CONTROL0.CFG) holds.
''' </summary>
Public Class Screens
    Public ReadOnly P As SetupScreenTests.Program
    ''' <summary>
    ''' The button captions still to press on the modal dialogs that open (message boxes: OK), and the timer that
    ''' presses them: one for the process, as its one main window (a test class of its own) outlives each test.
    ''' </summary>
    Private Shared ReadOnly Keys As New Queue(Of String)
    Private Shared Presser As System.Windows.Forms.Timer

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
        OnUi(Sub()
                 If Presser IsNot Nothing Then Exit Sub
                 Presser = New System.Windows.Forms.Timer With {.Interval = 100}
                 AddHandler Presser.Tick, AddressOf PressKeys
                 Presser.Start()
             End Sub)
    End Sub

    Private Shared Sub PressKeys(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
        If f Is Nothing Then Exit Sub
        Dim caption As String = If(Keys.Count > 0 AndAlso Find(f, Keys.Peek()) IsNot Nothing, Keys.Dequeue(), "OK")
        Find(f, caption)?.PerformClick()
    End Sub

    Private Shared Function Find(ByVal Parent As Control, ByVal Text As String) As Button
        For Each c As Control In Parent.Controls
            If TypeOf c Is Button AndAlso c.Visible AndAlso c.Text.Replace("&", "") = Text Then Return CType(c, Button)
            Dim b As Button = Find(c, Text)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    Public Sub OnUi(ByVal a As Action)
        P.Main.Invoke(a)
        Assert.Null(P.Failed)
    End Sub

    Public Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Dim res As T = CType(P.Main.Invoke(f), T)
        Assert.Null(P.Failed)
        Return res
    End Function

    ''' <summary>The text that the control of that name inside f shows.</summary>
    Public Function Shows(ByVal f As Control, ByVal Name As String) As String
        Return OnUi(Function() Controls.Find(Of Control)(f, Name).Text)
    End Function

    ''' <summary>Loop Lp of unit 0 as the program holds it (Globals.goLoops).</summary>
    Public Shared Function UnitLoop(ByVal Lp As Integer) As clsB310Loop
        Return CType(GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField("goLoops").GetValue(Nothing), clsB310Loop(,))(0, Lp)
    End Function

    ''' <summary>Touches a box or label, which raises its Click as a touch does.</summary>
    Public Sub Touch(ByVal c As Control)
        Dim click As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        OnUi(Sub() click.Invoke(c, {EventArgs.Empty}))
    End Sub

    ''' <summary>Touches the box that opens the number pad, types Value on it and presses OK.</summary>
    Public Sub TypeOn(ByVal Box As Control, ByVal Value As String)
        For Each c As Char In Value
            Keys.Enqueue(CStr(c))
        Next
        Keys.Enqueue("OK")
        Touch(Box)
        Assert.Empty(Keys)
    End Sub

    ''' <summary>
    ''' Whether the B310 stand-in has been sent Value at register Offset of loop Lp's block on unit 0 (a Single: two
    ''' registers, high word first), waiting for the bus a few seconds.
    ''' </summary>
    Public Function UnitGot(ByVal Lp As Integer, ByVal Offset As Integer, ByVal Value As Single) As Boolean
        Dim b() As Byte = BitConverter.GetBytes(Value)
        Dim reg As Integer = 256 + Lp * 64 + Offset
        Dim lines As String = "unit 0 reg " & reg & " = " & (b(2) + 256 * b(3)) & vbLf & "unit 0 reg " & (reg + 1) & " = " & (b(0) + 256 * b(1))
        Return B310Bench.WaitFor(Function() String.Join(vbLf, P.Bench.SimOutput()).Contains(lines), 5)
    End Function

    ''' <summary>A value of loop Lp's section in the unit's saved settings (D:\Active\CONTROL0.CFG).</summary>
    Public Function Saved(ByVal Lp As Integer, ByVal Key As String) As String
        Dim lines As String() = File.ReadAllLines(P.Drives.Real("D:\Active\CONTROL0.CFG"))
        Dim start As Integer = Array.IndexOf(lines, "[" & Lp.ToString("00") & "]")
        Return lines.Skip(start + 1).TakeWhile(Function(l) Not l.StartsWith("[")).First(Function(l) l.StartsWith(Key & "=")).Substring(Key.Length + 1)
    End Function
End Class
