Imports System.Text.RegularExpressions

Namespace Updater
    ''' <summary>
    ''' The Updater's work on the local server, on the connection handed in by InicializarC (the
    ''' system database DAZ000).
    ''' </summary>
    Public Class UpdaterLogica
        Inherits BaseClass

        ''' <summary>
        ''' The batch EjecutarUpdate ran last, so a failure can say where it happened.
        ''' </summary>
        Public Property UltimoScript As String = String.Empty

        ''' <summary>
        ''' Runs DAZ_UPDATE_CREATE_DAZDOC (the connection is on DAZ000), which creates DAZDOC when the server lacks it.
        ''' errorMessage is left empty on success.
        ''' </summary>
        Public Function CrearDAZDOC(trans As SqlTransaction, ByRef errorMessage As String) As Boolean
            errorMessage = String.Empty
            Return oDat.Ejecutar("EXEC [dbo].[DAZ_UPDATE_CREATE_DAZDOC]", trans, errorMessage)
        End Function

        ''' <summary>
        ''' Runs DAZ_UPDATE_FECHAS (the connection is on DAZ000), which fills TA_FECHAS with every day from desde to hasta.
        ''' </summary>
        Public Function TablaFechas(desde As Date, hasta As Date, trans As SqlTransaction, ByRef errorMessage As String) As Boolean
            errorMessage = String.Empty
            Return oDat.Ejecutar("EXEC [dbo].[DAZ_UPDATE_FECHAS] @desde = @desde, @hasta = @hasta", trans, errorMessage,
                                 New SqlParameter("@desde", SqlDbType.DateTime) With {.Value = desde}, New SqlParameter("@hasta", SqlDbType.DateTime) With {.Value = hasta})
        End Function

        ''' <summary>
        ''' Runs a script of batches separated by lines GO (a DBDiff script starts with USE [base]),
        ''' stopping at the first failure (False, the reason in MessageError, the batch in
        ''' UltimoScript). The connection goes back to its database afterwards. A script of Nothing
        ''' (the base's schema could not be read) fails with nothing run.
        ''' </summary>
        Public Function EjecutarUpdate(script As String, trans As SqlTransaction) As Boolean
            If script Is Nothing Then
                MessageError = "No se pudo leer el esquema de la base"
                UltimoScript = String.Empty
                Return False
            End If
            Dim base As String = Conexion.Database
            Try
                For Each lote As String In Regex.Split(script, "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If lote.Trim.Length = 0 Then Continue For
                    UltimoScript = lote.Trim
                    If Not Ejecutar(UltimoScript, trans) Then Return False
                Next
                Return True
            Finally
                If Conexion.State = ConnectionState.Open AndAlso Conexion.Database <> base Then oDat.ChangeDatabase(base)
            End Try
        End Function

        ''' <summary>
        ''' Writes the outcome of a base's update to DAZ000's UPDATES_LOG; MessageError is kept.
        ''' </summary>
        Public Function LoggearUpdate(base As String, correcto As Boolean, mensaje As String, script As String, trans As SqlTransaction) As Boolean
            Return oDat.Ejecutar("INSERT INTO [DAZ000].[dbo].[UPDATES_LOG] (L_FECHA, L_BASE, L_CORRECTO, L_MENSAJE, L_SCRIPT) VALUES (GETDATE(), @base, @correcto, @mensaje, @script)",
                                 trans, String.Empty, New SqlParameter("@base", base), New SqlParameter("@correcto", correcto),
                                 New SqlParameter("@mensaje", If(mensaje, String.Empty)), New SqlParameter("@script", If(script, String.Empty)))
        End Function
    End Class
End Namespace
