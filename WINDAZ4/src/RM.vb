Imports System.Runtime.InteropServices

''' <summary>
''' Restart Manager: asks Windows to start the program again after a crash or an update restart.
''' </summary>
Public Class RM
    <DllImport("kernel32.dll", EntryPoint:="RegisterApplicationRestart", CharSet:=CharSet.Unicode)>
    Private Shared Function ApiRegisterApplicationRestart(commandLine As String, flags As Integer) As Integer
    End Function

    ''' <summary>
    ''' True on Windows Vista or later (Windows NT 6+); False on any other system.
    ''' </summary>
    Public Shared Function RunningVistaOrLater() As Boolean
        Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6
    End Function

    ''' <summary>
    ''' Registers commandLine for the restart; returns the HRESULT (0 = done), or -1 where
    ''' kernel32 or the function is missing.
    ''' </summary>
    Public Shared Function RegisterApplicationRestart(commandLine As String, flags As Integer) As Integer
        Try
            Return ApiRegisterApplicationRestart(commandLine, flags)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return -1
        End Try
    End Function
End Class
