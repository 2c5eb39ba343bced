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

    ''' <summary>
    ''' The provinces (P_DES, P_COD_AFIP) by name; with codigo, the one of that province code.
    ''' </summary>
    Public Function BuscarProvincia(Optional codigo As Object = Nothing) As DataTable
        Return Tabla("SELECT P_DES, P_COD_AFIP FROM [dbo].[TA_PCIAS] WHERE (@todas = 1 OR P_PCIA = @codigo) ORDER BY P_DES",
                     Nothing, "@todas", codigo Is Nothing, "@codigo", codigo)
    End Function
End Class
