' Declares the user32 calls to install, chain and remove a Windows hook, plus sequential-layout
' classes that let a mouse hook's lParam be marshaled into MouseHookStruct.
Imports System.Runtime.InteropServices
Public Class Win32Api

#Region "User32.DLL"

    Public Declare Auto Function SetWindowsHookEx Lib "user32.dll" (ByVal idHook As Integer, ByVal lpfn As HookProc, ByVal hInstance As IntPtr, ByVal threadId As Integer) As Integer

    Public Declare Auto Function UnhookWindowsHookEx Lib "user32.dll" (ByVal idHook As Integer) As Boolean

    Public Declare Auto Function CallNextHookEx Lib "user32.dll" (ByVal idHook As Integer, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer

    ''' <summary>
    ''' The delegate given to SetWindowsHookEx must stay referenced while the hook is installed, or
    ''' the garbage collector may free it.
    ''' </summary>
    Public Delegate Function HookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer

#End Region

#Region "Structures"

    '鼠标HOOK结构

    <StructLayout(LayoutKind.Sequential)> _
    Public Class MouseHookStruct


        Public pt As POINT


        Public hwnd As Integer

        Public wHitTestCode As Integer

        Public dwExtraInfo As Integer

    End Class

    <StructLayout(LayoutKind.Sequential)> _
    Public Class POINT

        Public x As Integer

        Public y As Integer

    End Class

#End Region

End Class
