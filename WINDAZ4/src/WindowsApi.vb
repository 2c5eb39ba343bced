Imports System.Runtime.InteropServices

''' <summary>
''' Calls into user32. Where there is no user32 (Mono on Linux) they do nothing.
''' </summary>
Public Class WindowsApi

    <StructLayout(LayoutKind.Sequential)>
    Private Structure FLASHWINFO
        Public cbSize As UInteger
        Public hwnd As IntPtr
        Public dwFlags As UInteger
        Public uCount As UInteger
        Public dwTimeout As UInteger
    End Structure

    Private Const FLASHW_CAPTION As UInteger = 1
    Private Const FLASHW_TRAY As UInteger = 2

    <DllImport("user32.dll")>
    Private Shared Function FlashWindowEx(ByRef pwfi As FLASHWINFO) As Boolean
    End Function

    ''' <summary>
    ''' Flashes the caption and/or taskbar button of the window count times.
    ''' </summary>
    Public Shared Sub FlashWindow(handle As IntPtr, caption As Boolean, tray As Boolean, count As Integer)
        If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse handle = IntPtr.Zero Then Return
        Dim info As New FLASHWINFO With {.hwnd = handle, .uCount = CUInt(count),
            .dwFlags = If(caption, FLASHW_CAPTION, 0UI) Or If(tray, FLASHW_TRAY, 0UI)}
        info.cbSize = CUInt(Marshal.SizeOf(info))
        FlashWindowEx(info)
    End Sub
End Class
