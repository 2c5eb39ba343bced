''' <summary>
''' Shape shared by every *Logica class: it works on a connection handed in by InicializarC, and
''' each data member returns Nothing or False on failure with the reason in MessageError.
''' </summary>
Public Class BaseClass
    Public oDat As New Configuraciones.AccesoDatos
    Public MessageError As String = String.Empty

    Public Sub InicializarC(conexion As SqlConnection)
        oDat = New Configuraciones.AccesoDatos(conexion)
    End Sub

    Public ReadOnly Property Conexion As SqlConnection
        Get
            Return oDat.Conexion
        End Get
    End Property

    Public Function EmpezarTransaccion(nivel As IsolationLevel) As SqlTransaction
        Return oDat.EmpezarTransaccion(nivel)
    End Function

    Public Sub ConfirmarTransaccion(trans As SqlTransaction)
        oDat.ConfirmarTransaccion(trans)
    End Sub

    Public Sub CancelarTransaccion(trans As SqlTransaction)
        oDat.CancelarTransaccion(trans)
    End Sub

    ''' <summary>
    ''' Nothing becomes DBNull, so an unset value is saved as NULL.
    ''' </summary>
    Public Function SafeDbNull(valor As Object) As Object
        Return If(valor, DBNull.Value)
    End Function

    ''' <summary>
    ''' Builds the parameters from name/value pairs: "@a", 1, "@b", "x". Nothing goes as NULL.
    ''' </summary>
    Private Shared Function Parametros(pares() As Object) As SqlParameter()
        Dim lista As New List(Of SqlParameter)
        For i As Integer = 0 To pares.Length - 2 Step 2
            lista.Add(New SqlParameter(CStr(pares(i)), If(pares(i + 1), DBNull.Value)))
        Next
        Return lista.ToArray
    End Function

    ''' <summary>
    ''' Runs a query with name/value parameter pairs; Nothing on failure.
    ''' </summary>
    Protected Function Tabla(sql As String, trans As SqlTransaction, ParamArray pares() As Object) As DataTable
        Return oDat.Tabla(sql, "tabla", trans, MessageError, Parametros(pares))
    End Function

    ''' <summary>
    ''' Runs a statement with name/value parameter pairs; False on failure.
    ''' </summary>
    Protected Function Ejecutar(sql As String, trans As SqlTransaction, ParamArray pares() As Object) As Boolean
        Return oDat.Ejecutar(sql, trans, MessageError, Parametros(pares))
    End Function
End Class
