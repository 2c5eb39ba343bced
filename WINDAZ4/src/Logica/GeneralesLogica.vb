''' <summary>
''' General tables of the system database, on a connection of its own that Inicializar opens.
''' </summary>
Public Class GeneralesLogica
    Inherits BaseClass

    Public Function Inicializar(servidor As String, base As String, usuario As String, password As String,
                                pooling As Boolean, timeout As Integer, seguridadIntegrada As Boolean) As Boolean
        oDat = New Configuraciones.AccesoDatos
        Return oDat.Abrir(servidor, base, usuario, password, MessageError, pooling, timeout, seguridadIntegrada)
    End Function
End Class
