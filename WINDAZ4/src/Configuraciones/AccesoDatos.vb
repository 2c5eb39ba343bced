Namespace Configuraciones
    ''' <summary>
    ''' One SQL Server connection and the plain operations on it. Every failure is returned (Nothing
    ''' or False) with its message in errorMessage, never thrown.
    ''' </summary>
    Public Class AccesoDatos
        ''' <summary>
        ''' Set by Abrir or by the second constructor. Comando, ChangeDatabase and the transaction
        ''' methods all read it, so one of those must run first.
        ''' </summary>
        Public Property Conexion As SqlConnection

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Wraps a connection made elsewhere, so several AccesoDatos objects can share one
        ''' connection. It is kept as given, open or not.
        ''' </summary>
        Public Sub New(conexion As SqlConnection)
            Me.Conexion = conexion
        End Sub

        ''' <summary>
        ''' Opens a connection to base on servidor ("host,port"); with seguridadIntegrada the
        ''' Windows login is used instead of usuario and password.
        ''' </summary>
        Public Function Abrir(servidor As String, base As String, usuario As String, password As String, ByRef errorMessage As String,
                              Optional pooling As Boolean = True, Optional timeout As Integer = 30, Optional seguridadIntegrada As Boolean = False) As Boolean
            Dim csb As New SqlConnectionStringBuilder With {.DataSource = servidor, .InitialCatalog = base, .Pooling = pooling,
                .ConnectTimeout = timeout, .IntegratedSecurity = seguridadIntegrada}
            ' The SQL login is set only without integrated security; otherwise usuario and
            ' password are ignored.
            If Not seguridadIntegrada Then
                csb.UserID = usuario
                csb.Password = password
            End If
            Try
                ' Conexion is replaced before Open, so if Open fails it holds the new, closed
                ' connection rather than any earlier one.
                Conexion = New SqlConnection(csb.ConnectionString)
                Conexion.Open()
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function

        Private Function Comando(sql As String, trans As SqlTransaction, parametros() As SqlParameter) As SqlCommand
            ' CommandTimeout 0 lets a command run with no time limit. trans may be Nothing for
            ' work outside a transaction, but when one is given it must belong to Conexion.
            Dim cmd As New SqlCommand(sql, Conexion, trans) With {.CommandTimeout = 0}
            ' An empty ParamArray, which is what a call with no parameters passes, adds nothing.
            If parametros IsNot Nothing Then cmd.Parameters.AddRange(parametros)
            Return cmd
        End Function

        Public Function Tabla(sql As String, nombreTabla As String, trans As SqlTransaction, ByRef errorMessage As String, ParamArray parametros() As SqlParameter) As DataTable
            Try
                ' nombreTabla names the DataTable, such as "TA_SIS" in the menu's system check.
                Dim dt As New DataTable(nombreTabla)
                ' Fill opens and closes the connection itself when it is closed, and leaves an
                ' open one open.
                Using da As New SqlDataAdapter(Comando(sql, trans, parametros))
                    da.Fill(dt)
                End Using
                Return dt
            Catch ex As Exception
                errorMessage = ex.Message
                ' Nothing marks failure; a query with no rows returns a table with zero rows.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The caller reads and closes the reader; until then the connection takes no other command.
        ''' </summary>
        Public Function Registro(sql As String, trans As SqlTransaction, ByRef errorMessage As String, ParamArray parametros() As SqlParameter) As SqlDataReader
            Try
                ' Only errors from starting the query are caught here, not those raised later
                ' while reading rows.
                Return Comando(sql, trans, parametros).ExecuteReader()
            Catch ex As Exception
                errorMessage = ex.Message
                Return Nothing
            End Try
        End Function

        Public Function Ejecutar(sql As String, trans As SqlTransaction, ByRef errorMessage As String, ParamArray parametros() As SqlParameter) As Boolean
            Try
                ' The count of affected rows is dropped; True only means the statement ran without
                ' error.
                Comando(sql, trans, parametros).ExecuteNonQuery()
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function

        Public Sub ChangeDatabase(base As String)
            ' Needs an open Conexion; any exception here goes straight to the caller.
            Conexion.ChangeDatabase(base)
        End Sub

        Public Function EmpezarTransaccion(nivel As IsolationLevel) As SqlTransaction
            ' Pass the returned transaction to Tabla, Registro or Ejecutar so their commands join
            ' it.
            Return Conexion.BeginTransaction(nivel)
        End Function

        Public Sub ConfirmarTransaccion(trans As SqlTransaction)
            ' After Commit the transaction is finished and cannot be reused; start a new one for
            ' further work.
            trans.Commit()
        End Sub

        Public Sub CancelarTransaccion(trans As SqlTransaction)
            ' After Rollback the transaction is finished as well.
            trans.Rollback()
        End Sub
    End Class
End Namespace
