''' <summary>
''' Staff (rrhh.PERSONAL) and categories (rrhh.CATEGORIAS) of the company database, copied from the
''' payroll database WOnnn of the same company.
''' </summary>
Public Class PersonalLogica
    Inherits BaseClass

    Private Shared ReadOnly Property BaseSueldos As String
        Get
            Return "WO" & GlobalVars.nEmpresa.ToString("D3")
        End Get
    End Property

    ''' <summary>
    ''' Staff records (P_LEGAJO, P_FEC_INGRESO) with that CUIL. tipo 2 keeps those in service at
    ''' some time of the year periodo; any other tipo keeps them all.
    ''' </summary>
    Public Function BuscarPorCuil(cuil As String, tipo As Integer, periodo As Short, trans As SqlTransaction) As DataTable
        Return Tabla("SELECT P_LEGAJO, P_FEC_INGRESO FROM [rrhh].[PERSONAL] WHERE P_CUIL = @cuil AND (@tipo <> 2 OR " &
                     "(YEAR(P_FEC_INGRESO) <= @periodo AND (P_FEC_EGRESO IS NULL OR YEAR(P_FEC_EGRESO) >= @periodo)))",
                     trans, "@cuil", cuil, "@tipo", tipo, "@periodo", periodo)
    End Function

    ''' <summary>
    ''' One staff record; without conBajas, only while still in service.
    ''' </summary>
    Public Function BuscarPorLegajo(legajo As Long, conBajas As Boolean, Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT P_LEGAJO, ISNULL(P_APELLIDO, '') AS P_APELLIDO, ISNULL(P_NOMBRE, '') AS P_NOMBRE, ISNULL(P_CUIL, '') AS P_CUIL, " &
                     "ISNULL(P_CALLE, '') AS P_CALLE, ISNULL(P_PUERTA, '') AS P_PUERTA, P_PISO, P_DEPTO, P_LOCA, ISNULL(P_PCIA, 0) AS P_PCIA, " &
                     "ISNULL(P_CODPOS, '') AS P_CODPOS FROM [rrhh].[PERSONAL] WHERE P_LEGAJO = @legajo AND (@conBajas = 1 OR P_FEC_EGRESO IS NULL)",
                     trans, "@legajo", legajo, "@conBajas", conBajas)
    End Function

    ''' <summary>
    ''' Replaces the categories with the payroll database's.
    ''' </summary>
    Public Function ImportarCategoria(trans As SqlTransaction) As Boolean
        Return Ejecutar("DELETE FROM [rrhh].[CATEGORIAS];" & vbCrLf &
                        $"INSERT INTO [rrhh].[CATEGORIAS] (C_CATEGORIA, C_DES) SELECT C_CATEGORIA, C_DES FROM [{BaseSueldos}].[dbo].[CATEGORIAS]", trans)
    End Function

    ''' <summary>
    ''' Replaces the staff with the payroll database's.
    ''' </summary>
    Public Function ImportarPersonal(trans As SqlTransaction) As Boolean
        Const columnas As String = "P_LEGAJO, P_CUIL, P_APELLIDO, P_NOMBRE, P_FEC_INGRESO, P_FEC_EGRESO, P_CALLE, P_PUERTA, P_PISO, P_DEPTO, P_LOCA, P_PCIA, P_CODPOS, C_CATEGORIA"
        Return Ejecutar("DELETE FROM [rrhh].[PERSONAL];" & vbCrLf &
                        $"INSERT INTO [rrhh].[PERSONAL] ({columnas}) SELECT {columnas} FROM [{BaseSueldos}].[dbo].[PERSONAL]", trans)
    End Function

    ''' <summary>
    ''' Records whether staff changes made here go back to the payroll program (parameter RRHH /
    ''' TRIGGER_PERSONAL, "S" or "N"); the import turns it off.
    ''' </summary>
    Public Function TriggerPersonal(activo As Boolean, trans As SqlTransaction) As Boolean
        Return Ejecutar("IF EXISTS (SELECT 1 FROM [dbo].[PARAMETROS] WHERE P_GRUPO = 'RRHH' AND P_CAMPO = 'TRIGGER_PERSONAL') " &
                        "UPDATE [dbo].[PARAMETROS] SET P_VALOR = @valor WHERE P_GRUPO = 'RRHH' AND P_CAMPO = 'TRIGGER_PERSONAL' " &
                        "ELSE INSERT INTO [dbo].[PARAMETROS] (P_GRUPO, P_CAMPO, P_VALOR, P_DESCRIPCION, P_TIPO) " &
                        "VALUES ('RRHH', 'TRIGGER_PERSONAL', @valor, 'Cambios de personal al sistema de sueldos', 'B')",
                        trans, "@valor", If(activo, "S", "N"))
    End Function
End Class
