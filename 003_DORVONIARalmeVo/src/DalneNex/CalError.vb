' Shows a modal notice that closes on the next left mouse click anywhere on screen. When the form
' is activated or shown, it installs a low-level mouse hook. The hook callback only raises a
' shared flag. A timer tick on the form's thread then sees the flag, clears it, removes the hook
' and closes the form.
Imports DORVONIA.RalmeVo
Imports System.Runtime.InteropServices
Namespace Global.DalneNex
Public Class CalError
    Private Declare Function SetWindowsHookExW Lib "user32.dll" (ByVal idHook As Integer, ByVal HookProc As CallBack, ByVal hInstance As IntPtr, ByVal wParam As Integer) As IntPtr
    Private Declare Function UnhookWindowsHookEx Lib "user32.dll" (ByVal hook As IntPtr) As Boolean
    Private Declare Function CallNextHookEx Lib "user32.dll" (ByVal idHook As Integer, ByVal nCode As Integer, ByVal wParam As IntPtr, ByRef lParam As MSLLHOOKSTRUCT) As Integer
    Private Declare Function GetCurrentThreadId Lib "kernel32.dll" () As Integer
    Private Declare Function GetModuleHandleW Lib "kernel32.dll" (ByVal fakezero As IntPtr) As IntPtr

    Private Structure MSLLHOOKSTRUCT
        Public pt As Point
        Public mouseData As Int32
        Public flags As Int32
        Public time As Int32
        Public extra As IntPtr
    End Structure

    Private Const WM_LBUTTONDOWN As Integer = 513
    Private Const WM_RBUTTONDOWN As Integer = 516
    ''' <summary>
    ''' Shared, and cleared when a notice closes so a later CalError in the same process waits for
    ''' its own click.
    ''' </summary>
    Private Shared LeftButtonPressed As Boolean = False
    Private Shared HookInstalled As Boolean = False

    Private _mouseHook As IntPtr

    Private mHook As Integer
    Private Const WH_MOUSE_LL As Integer = 14
    Private Delegate Function CallBack(ByVal nCode As Integer, ByVal wParam As IntPtr, ByRef lParam As MSLLHOOKSTRUCT) As Integer
    ''' <summary>
    ''' Kept in a field so the delegate passed to SetWindowsHookExW stays referenced while native
    ''' code can still call it; otherwise the garbage collector could reclaim it.
    ''' </summary>
    <MarshalAs(UnmanagedType.FunctionPtr)> Private _mouseProc As CallBack

    ''' <summary>
    ''' Installs the hook at most once per instance, because a nonzero mHook skips the call.
    ''' HookInstalled is set even when installation fails, so the Activated handler does not retry;
    ''' the return value reports whether a hook handle exists.
    ''' </summary>
    Public Function InstallHook() As Boolean
        If mHook = IntPtr.Zero.ToInt32 Then
            _mouseProc = AddressOf MouseHookProc
            mHook = SetWindowsHookExW(WH_MOUSE_LL, _mouseProc, GetModuleHandleW(IntPtr.Zero), 0).ToInt32
        End If
        HookInstalled = True
        Return mHook <> IntPtr.Zero.ToInt32
    End Function
    Public Sub RemoveHook()
        If mHook = IntPtr.Zero.ToInt32 Then Exit Sub
        Dim hook As New IntPtr(mHook)
        UnhookWindowsHookEx(hook)
        mHook = IntPtr.Zero.ToInt32
    End Sub

    ''' <summary>
    ''' Runs for every mouse event on the desktop. It records left-button presses and always passes
    ''' the event on, so other windows still get the click.
    ''' </summary>
    Private Shared Function MouseHookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByRef lParam As MSLLHOOKSTRUCT) As Integer
        Dim input As Integer = wParam.ToInt32()
        Select Case input
            Case WM_LBUTTONDOWN
                LeftButtonPressed = True
        End Select

        Return CallNextHookEx(WH_MOUSE_LL, nCode, wParam, lParam)
    End Function


    ''' <summary>
    ''' Polling the flag here does the closing on the form's thread, since the hook callback does no
    ''' UI work itself.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If LeftButtonPressed Then
            LeftButtonPressed = False
            RemoveHook()
            HookInstalled = False
            Me.Close()
        End If

    End Sub

    Private Sub CalError_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        If Not HookInstalled Then InstallHook()
    End Sub

    Private Sub CalError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Puts the form's bottom edge 20 pixels above y = 600; for example, a 200-pixel-high form
        ' gets Top 380.
        Me.Top = (600 - Me.Height) - 20
    End Sub
End Class
End Namespace
