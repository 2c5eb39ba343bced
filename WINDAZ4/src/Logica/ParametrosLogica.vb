''' <summary>
''' The PARAMETROS table of the connected database: one row per group (P_GRUPO) and key (P_CAMPO).
''' </summary>
Public Class ParametrosLogica
    Inherits BaseClass

    ''' <summary>
    ''' Rows of grupo and clave; an empty grupo or clave matches all. Nothing on failure.
    ''' </summary>
    Public Function Traer(grupo As String, clave As String, Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT * FROM [dbo].[PARAMETROS] WHERE (@grupo = '' OR P_GRUPO = @grupo) AND (@clave = '' OR P_CAMPO = @clave) ORDER BY P_GRUPO, P_CAMPO",
                     trans, "@grupo", grupo, "@clave", clave)
    End Function

    ''' <summary>
    ''' Inserts the value when esNuevo, otherwise updates the stored one.
    ''' </summary>
    Public Function Llevar(grupo As String, clave As String, valor As Object, descripcion As String, tipo As String, esNuevo As Boolean) As Boolean
        If esNuevo Then
            Return Ejecutar("INSERT INTO [dbo].[PARAMETROS] (P_GRUPO, P_CAMPO, P_VALOR, P_DESCRIPCION, P_TIPO) VALUES (@grupo, @clave, @valor, @descripcion, @tipo)",
                            Nothing, "@grupo", grupo, "@clave", clave, "@valor", CStr(valor), "@descripcion", descripcion, "@tipo", CStr(tipo))
        End If
        Return Ejecutar("UPDATE [dbo].[PARAMETROS] SET P_VALOR = @valor, P_DESCRIPCION = @descripcion, P_TIPO = @tipo WHERE P_GRUPO = @grupo AND P_CAMPO = @clave",
                        Nothing, "@grupo", grupo, "@clave", clave, "@valor", CStr(valor), "@descripcion", descripcion, "@tipo", CStr(tipo))
    End Function

    ''' <summary>
    ''' Sets the value of clave in whatever group holds it.
    ''' </summary>
    Public Function Update(clave As String, valor As String) As Boolean
        Return Ejecutar("UPDATE [dbo].[PARAMETROS] SET P_VALOR = @valor WHERE P_CAMPO = @clave", Nothing, "@clave", clave, "@valor", valor)
    End Function

    ''' <summary>
    ''' The value of clave read as tipo: "L" (logical) gives True only for "S"; any other tipo gives
    ''' the stored text. A missing key reads as False or an empty string.
    ''' </summary>
    Public Function Valor(clave As String, tipo As String, trans As SqlTransaction) As Object
        Dim dt As DataTable = Traer("", clave, trans)
        Dim texto As String = If(dt IsNot Nothing AndAlso dt.Rows.Count > 0, CStr(dt.Rows(0)("P_VALOR")).Trim, String.Empty)
        If tipo = "L" Then Return texto = "S"
        Return texto
    End Function
End Class
