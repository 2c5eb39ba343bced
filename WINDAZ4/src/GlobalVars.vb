''' <summary>
''' Values shared by the whole program. Miscelaneas.LeerIni fills the server and the SQL login from
''' the configuration file; Controles.Main sets the company and the user.
''' </summary>
Public Class GlobalVars
    Public Shared servidorSQL As String = String.Empty
    Public Shared usuarioSQL As String = String.Empty
    Public Shared passwordSQL As String = String.Empty
    Public Shared nEmpresa As Integer = 1
    Public Shared usuario As String = String.Empty
End Class
