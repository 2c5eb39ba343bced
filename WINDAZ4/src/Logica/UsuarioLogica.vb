Namespace Usuarios
    ''' <summary>
    ''' The users of the system database's TA_USR (U_USUARIO number, U_NOMBRE, U_CLAVE coded with
    ''' Miscelaneas.CodificaPswd).
    ''' </summary>
    Public Class UsuarioLogica
        Inherits BaseClass

        Public Function BuscarUsuarioPorNombre(nombre As String, trans As SqlTransaction) As DataTable
            Return Tabla("SELECT * FROM [dbo].[TA_USR] WHERE U_NOMBRE = @nombre", trans, "@nombre", nombre)
        End Function

        ''' <summary>
        ''' Stores the already coded password of user usuario.
        ''' </summary>
        Public Function CambiarClave(usuario As Integer, claveCodificada As String, trans As SqlTransaction) As Boolean
            Return Ejecutar("UPDATE [dbo].[TA_USR] SET U_CLAVE = @clave WHERE U_USUARIO = @usuario", trans, "@clave", claveCodificada, "@usuario", usuario)
        End Function
    End Class
End Namespace
