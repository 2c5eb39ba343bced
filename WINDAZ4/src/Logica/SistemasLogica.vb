''' <summary>
''' The systems (programs sold as a unit, e.g. W80_AFIP) of the system database's TA_SIS.
''' </summary>
Public Class SistemasLogica
    Inherits BaseClass

    ''' <summary>
    ''' The row of sistema, or every row when sistema is empty; Nothing on failure.
    ''' </summary>
    Public Function TraerSistema(sistema As String, trans As SqlTransaction) As DataTable
        Return Tabla("SELECT * FROM [dbo].[TA_SIS] WHERE @sistema = '' OR S_SISTEMA = @sistema ORDER BY S_SISTEMA", trans, "@sistema", sistema)
    End Function
End Class
