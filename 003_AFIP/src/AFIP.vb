''' <summary>
''' Entry point passing frmPrincipal and command-line arguments to the shared form host.
''' </summary>
Public Class AFIP
    <STAThread()> _
    Public Shared Sub Main()
        WINDAZ4.Controles.Main.MainForm("W80_AFIP", GetType(frmPrincipal), My.Application.CommandLineArgs)
    End Sub
End Class
