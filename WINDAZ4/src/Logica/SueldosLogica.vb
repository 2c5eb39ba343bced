''' <summary>
''' The payroll side: the payroll program's database WOnnn (nnn = GlobalVars.nEmpresa) and the company
''' database's copy of its codes and wage book (sue.CODRUB, sue.CODSUE, sue.RUBRICA).
''' </summary>
Public Class SueldosLogica
    Inherits BaseClass

    ''' <summary>
    ''' The W04NET keys naming the payroll rubros (groups of pay codes) that the wage book sums apart.
    ''' </summary>
    Private Shared ReadOnly Rubros As String() = {"W04_RUBJUB", "W04_RUBGAN", "W04_RUBSIN", "W04_RUBOBR", "W04_RUBSAC", "W04_RUBVAC", "W04_RUBNOR", "W04_RUBVIA"}

    ''' <summary>
    ''' A table of the payroll database: [WOnnn].[dbo].[tabla].
    ''' </summary>
    Private Shared Function Wo(tabla As String) As String
        Return $"[WO{GlobalVars.nEmpresa:D3}].[dbo].[{tabla}]"
    End Function

    ''' <summary>
    ''' Runs a delete-and-insert in trans, or in a transaction of its own, so a failure keeps the old rows.
    ''' </summary>
    Private Function Reemplazar(sql As String, trans As SqlTransaction, ParamArray pares() As Object) As Boolean
        If trans IsNot Nothing Then Return Ejecutar(sql, trans, pares)
        Dim propia As SqlTransaction = EmpezarTransaccion(IsolationLevel.ReadCommitted)
        If Not Ejecutar(sql, propia, pares) Then
            CancelarTransaccion(propia)
            Return False
        End If
        ConfirmarTransaccion(propia)
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the month of mes (its first day) in sue.RUBRICA: one row per employee and pay type
    ''' with the payroll's lines of that month summed per column. Lines go by their code (sue.CODSUE):
    ''' the rubros set in W04NET pick SAC, vacation, non-remunerative, travel and the four deductions;
    ''' C_HS_EXTRA 50/100 picks overtime; class DIF back pay; the other HAB lines are the gross salary.
    ''' </summary>
    Public Function ActualizarRubrica(mes As Date, trans As SqlTransaction) As Boolean
        Dim dt As DataTable = Tabla("SELECT P_CAMPO, P_VALOR FROM [dbo].[PARAMETROS] WHERE P_GRUPO = 'W04NET'", trans)
        If dt Is Nothing Then Return False
        Dim pares As New List(Of Object) From {"@mes", New Date(mes.Year, mes.Month, 1)}
        For Each clave As String In Rubros
            Dim fila() As DataRow = dt.Select(String.Format("P_CAMPO = '{0}'", clave))
            If fila.Length = 0 Then
                MessageError = String.Format("Falta el código {0} (AFIP - Códigos)", clave)
                Return False
            End If
            pares.Add("@" & clave.Substring(4))
            pares.Add(CInt(fila(0)("P_VALOR")))
        Next
        Return Reemplazar("DELETE FROM [sue].[RUBRICA] WHERE R_PERIODO = @mes;" & vbCrLf &
            "INSERT INTO [sue].[RUBRICA] (R_LEGAJO, R_PERIODO, R_TIPO_SUE, R_SUE_BRUTO, R_VAC_BRUTO, R_SAC_BRUTO, R_DIF_BRUTO, R_ING_NOREMU, R_ING_VIATICO, " &
            "R_DED_OBRASOC, R_DED_SEGSOC, R_DED_SINDICATO, R_RET_GCIA, R_HS50, R_HS100) " &
            "SELECT r.R_LEGAJO, @mes, r.R_TIPO_SUE, " &
            "SUM(CASE WHEN c.C_CLASE = 'HAB' AND c.C_HS_EXTRA = 0 AND c.C_RUBRO NOT IN (@RUBSAC, @RUBVAC, @RUBNOR, @RUBVIA) THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBVAC THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBSAC THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_CLASE = 'DIF' THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBNOR THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBVIA THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBOBR THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBJUB THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBSIN THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_RUBRO = @RUBGAN THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_HS_EXTRA = 50 THEN r.R_IMPORTE ELSE 0 END), " &
            "SUM(CASE WHEN c.C_HS_EXTRA = 100 THEN r.R_IMPORTE ELSE 0 END) " &
            "FROM " & Wo("RUBRICA") & " r INNER JOIN [sue].[CODSUE] c ON c.C_CODIGO = r.R_CODIGO " &
            "WHERE r.R_PERIODO >= @mes AND r.R_PERIODO < DATEADD(month, 1, @mes) " &
            "GROUP BY r.R_LEGAJO, r.R_TIPO_SUE", trans, pares.ToArray)
    End Function

    ''' <summary>
    ''' The wage book rows of legajo from desde to hasta.
    ''' </summary>
    Public Function DetalleSueldo(legajo As Integer, desde As Date, hasta As Date, trans As SqlTransaction) As DataTable
        Return Tabla("SELECT R_TIPO_SUE, R_PERIODO, R_SUE_BRUTO, R_VAC_BRUTO, R_SAC_BRUTO, R_DIF_BRUTO, R_ING_NOREMU, R_ING_VIATICO, R_DED_OBRASOC, " &
                     "R_DED_SEGSOC, R_DED_SINDICATO, R_RET_GCIA, R_HS50, R_HS100 FROM [sue].[RUBRICA] " &
                     "WHERE R_LEGAJO = @legajo AND R_PERIODO >= @desde AND R_PERIODO <= @hasta ORDER BY R_PERIODO, R_TIPO_SUE",
                     trans, "@legajo", legajo, "@desde", desde, "@hasta", hasta)
    End Function

    ''' <summary>
    ''' Files a novelty (an amount of a pay code for an employee) in the payroll period periodo of
    ''' WOnnn..NOVEDADES, replacing the one the same origin filed there for that employee and code.
    ''' </summary>
    Public Function GrabarNovedad(periodo As Date, tipo As Char, legajo As Long, codigo As Short, importe As Decimal, fechaImputacion As Date,
                                  origen As String, fechaHasta As Object, cantidad As Decimal, porcentaje As Decimal, observacion As String,
                                  trans As SqlTransaction) As Boolean
        Return Ejecutar("DELETE FROM " & Wo("NOVEDADES") & " WHERE N_PERIODO = @periodo AND N_LEGAJO = @legajo AND N_CODIGO = @codigo AND N_ORIGEN = @origen;" & vbCrLf &
                        "INSERT INTO " & Wo("NOVEDADES") & " (N_PERIODO, N_TIPO, N_LEGAJO, N_CODIGO, N_IMPORTE, N_FEC_IMPUTA, N_ORIGEN, N_FEC_HASTA, N_CANTIDAD, N_PORCENTAJE, N_OBSERVACION) " &
                        "VALUES (@periodo, @tipo, @legajo, @codigo, @importe, @imputa, @origen, @hasta, @cantidad, @porcentaje, @observacion)",
                        trans, "@periodo", periodo, "@tipo", CStr(tipo), "@legajo", legajo, "@codigo", codigo, "@importe", importe,
                        "@imputa", fechaImputacion, "@origen", origen, "@hasta", fechaHasta, "@cantidad", cantidad, "@porcentaje", porcentaje,
                        "@observacion", observacion)
    End Function

    ''' <summary>
    ''' Replaces sue.CODRUB with the payroll's rubros.
    ''' </summary>
    Public Function ImportarCodRub(trans As SqlTransaction) As Boolean
        Return Reemplazar("DELETE FROM [sue].[CODRUB];" & vbCrLf &
                        "INSERT INTO [sue].[CODRUB] (C_RUBRO, C_DESCRIPCION) SELECT C_RUBRO, C_DESCRIPCION FROM " & Wo("CODRUB"), trans)
    End Function

    ''' <summary>
    ''' Replaces sue.CODSUE with the payroll's pay codes.
    ''' </summary>
    Public Function ImportarCodSue(trans As SqlTransaction) As Boolean
        Return Reemplazar("DELETE FROM [sue].[CODSUE];" & vbCrLf &
                        "INSERT INTO [sue].[CODSUE] (C_CODIGO, C_DESCRIPCION, C_RUBRO, C_CLASE, C_HS_EXTRA) " &
                        "SELECT C_CODIGO, C_DESCRIPCION, C_RUBRO, C_CLASE, C_HS_EXTRA FROM " & Wo("CODSUE"), trans)
    End Function
End Class
