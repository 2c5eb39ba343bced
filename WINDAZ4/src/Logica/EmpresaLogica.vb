''' <summary>
''' The companies of the system database (DAZ000's EMPRESAS).
''' </summary>
Public Class EmpresaLogica
    Inherits BaseClass

    ''' <summary>
    ''' Companies whose name contains nombre (empty = all), by number; Nothing on failure.
    ''' </summary>
    Public Function Buscar(nombre As String, trans As SqlTransaction) As DataTable
        Return Tabla("SELECT * FROM [dbo].[EMPRESAS] WHERE E_NOMBRE LIKE @nombre ORDER BY E_EMPRESA", trans, "@nombre", "%" & nombre & "%")
    End Function

    ''' <summary>
    ''' Adds company empresa (its databases are DAZnnn, COnnn, WOnnn); cuit may be empty.
    ''' </summary>
    Public Function Agregar(empresa As Short, nombre As String, cuit As String, trans As SqlTransaction) As Boolean
        Return Ejecutar("INSERT INTO [dbo].[EMPRESAS] (E_EMPRESA, E_NOMBRE, E_CUIT, E_LINEA_SUBE_DB) VALUES (@empresa, @nombre, @cuit, 0)",
                        trans, "@empresa", empresa, "@nombre", nombre, "@cuit", cuit)
    End Function
End Class
