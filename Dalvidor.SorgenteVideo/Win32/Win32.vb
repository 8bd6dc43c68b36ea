' Declares calls into user32 for setting a window's show state, reading screen metrics and getting
' the desktop window and its device context.
Imports System.Runtime.InteropServices

Namespace Win32
Public Class Win32
    Declare Auto Function ShowWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    <DllImport("user32.dll")> _
    Public Shared Function GetSystemMetrics(<MarshalAs(UnmanagedType.I4)> ByVal metric As SystemMetrics) As Int32
    End Function


    ''' <summary>
    ''' Each value is the metric index passed to GetSystemMetrics, e.g. CXSCREEN (0) returns the
    ''' primary screen's width in pixels.
    ''' </summary>
    Public Enum SystemMetrics As Integer

        CXSCREEN = 0
        CYSCREEN = 1
        CYCAPTION = 4
        CYMENU = 15
        CXFRAME = 32
        CYFRAME = 33

    End Enum

End Class

Public MustInherit Class User32

    Public Declare Function GetDesktopWindow Lib "user32" ( _
       ) As IntPtr
    ''' <summary>
    ''' Every device context from GetDC should go back through ReleaseDC with the same window
    ''' handle.
    ''' </summary>
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As  _
       IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd _
       As IntPtr, ByVal hdc As IntPtr) As IntPtr

End Class

End Namespace
