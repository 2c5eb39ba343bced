''' <summary>
''' The declarations seen from the payroll side: their export to the payroll program (Mediator,
''' tables MEDIATOR_* of its database WOnnn) and the withholding of each employee.
''' </summary>
Partial Public Class GananciasLogica

    ''' <summary>
    ''' Latest presentation of the detail row d (G_ULT_PRESEN = 1).
    ''' </summary>
    Private Const UltimaPresentacion As String = "INNER JOIN [sue].[G4TA_PRESENTACION] p ON p.P_LEGAJO = d.P_LEGAJO AND p.G_ANIO = d.G_ANIO " &
        "AND p.G_SECUENCIA = d.G_SECUENCIA AND p.G_FEC_PRESEN = d.G_FEC_PRESEN WHERE p.G_ULT_PRESEN = 1"

    ''' <summary>
    ''' Replaces WO{empresa}..MEDIATOR_FAMILIA with the family of each legajo's latest presentation.
    ''' </summary>
    Public Function ExportarMediatorFamilia(empresa As String, trans As SqlTransaction) As Boolean
        Const columnas As String = "P_LEGAJO, G_ANIO, T_TIPO_DOC, F_NRO_DOC, F_APELLIDO, F_NOMBRE, P_PARENTESCO, F_FEC_DESDE, F_FEC_HASTA, F_PORC_DEDUCCION"
        Return Ejecutar($"DELETE FROM [WO{empresa}].[dbo].[MEDIATOR_FAMILIA];" & vbCrLf &
                        $"INSERT INTO [WO{empresa}].[dbo].[MEDIATOR_FAMILIA] ({columnas}) SELECT d.{columnas.Replace(", ", ", d.")} " &
                        "FROM [sue].[G4TA_FAMILIA] d " & UltimaPresentacion, trans)
    End Function

    ''' <summary>
    ''' Replaces WO{empresa}..MEDIATOR_DEDUCCIONES with the deductions of each legajo's latest
    ''' presentation.
    ''' </summary>
    Public Function ExportarMediatorDeducciones(empresa As String, trans As SqlTransaction) As Boolean
        Const columnas As String = "P_LEGAJO, G_ANIO, D_MES, T_TIPO_DOC, D_NRO_DOC, D_DEDUCCION, D_DENOMINACION, D_DESC_BASICO, D_DESC_ADICIONAL, D_MONTO"
        Return Ejecutar($"DELETE FROM [WO{empresa}].[dbo].[MEDIATOR_DEDUCCIONES];" & vbCrLf &
                        $"INSERT INTO [WO{empresa}].[dbo].[MEDIATOR_DEDUCCIONES] ({columnas}) SELECT d.{columnas.Replace(", ", ", d.")} " &
                        "FROM [sue].[G4TA_DEDUCCION] d " & UltimaPresentacion, trans)
    End Function

    ''' <summary>
    ''' The income-tax withholding of each employee from desde (1 January) to hasta (end of a month of the
    ''' same year); with bajas, of those who left too. Columns P_LEGAJO (first), P_APELLIDO, P_NOMBRE and
    ''' the year-to-date amounts A_GAN_BRUTA, A_APORTES, A_DEDUCCIONES, A_GAN_NETA, A_IMPUESTO, A_RETENIDO,
    ''' A_RETENER.
    ''' </summary>
    ''' <remarks>
    ''' Reading kept plain, m = months up to hasta, year's settings from W80NET (frmParametros' defaults
    ''' when unset): gross = wage book (sue.RUBRICA: salary, vacation, SAC, back pay, overtime at
    ''' G4TA_HS50T / G4TA_HS100T %, non-remunerative and travel when G4TA_NOREMU / G4TA_VIATICO = "S")
    ''' plus the other employers' declared income; contributions = health, pension and (G4TA_SINDICATO =
    ''' "S") union, both sides; deductions = declared deductions up to month m + travel up to G4TA_TOPE_VIA
    ''' a month + the year's G4TA_DEDUGENERAL amounts x m / 12; net = gross - contributions - deductions,
    ''' not below 0; tax = the year's G4TA_ESCALA with its amounts x m / 12; withheld = wage book's and
    ''' other employers' withholdings + declared payments on account; to withhold = tax - withheld.
    ''' Declarations count from each legajo's latest presentation of the year.
    ''' </remarks>
    Public Function TraerRetencionesPorLegajo(desde As Date, hasta As Date, bajas As Boolean, trans As SqlTransaction) As DataTable
        Dim dt As DataTable = Tabla("SELECT P_CAMPO, P_VALOR FROM [dbo].[PARAMETROS] WHERE P_GRUPO = 'W80NET'", trans)
        If dt Is Nothing Then Return Nothing
        Dim valor = Function(clave As String, defecto As Object) As Object
                        Dim filas() As DataRow = dt.Select($"P_CAMPO = '{clave}'")
                        Return If(filas.Length = 0 OrElse IsDBNull(filas(0)("P_VALOR")), defecto, filas(0)("P_VALOR"))
                    End Function
        Const declaracion As String = " d " & UltimaPresentacion & " AND d.G_ANIO = @anio AND "
        Const neta As String = "SUM(m.BRUTO) - SUM(m.APORTES) - SUM(m.DEDUCCIONES) - @general - CASE WHEN SUM(m.VIATICOS) > @topeVia THEN @topeVia ELSE SUM(m.VIATICOS) END"
        Const impuesto As String = "ISNULL(e.E_FIJO * @meses / 12 + (n.A_GAN_NETA - e.E_DESDE * @meses / 12) * e.E_PORCENTAJE / 100, 0)"
        Return Tabla("IF OBJECT_ID('tempdb..#mov') IS NOT NULL DROP TABLE #mov;" & vbCrLf &
            "IF OBJECT_ID('tempdb..#neta') IS NOT NULL DROP TABLE #neta;" & vbCrLf &
            "CREATE TABLE #mov (LEGAJO INT, BRUTO MONEY, APORTES MONEY, VIATICOS MONEY, DEDUCCIONES MONEY, RETENIDO MONEY);" & vbCrLf &
            "INSERT INTO #mov SELECT R_LEGAJO, R_SUE_BRUTO + R_VAC_BRUTO + R_SAC_BRUTO + R_DIF_BRUTO + R_HS50 * @hs50 / 100 + R_HS100 * @hs100 / 100 " &
            "+ CASE WHEN @noRemu = 'S' THEN R_ING_NOREMU ELSE 0 END + CASE WHEN @viatico = 'S' THEN R_ING_VIATICO ELSE 0 END, " &
            "R_DED_OBRASOC + R_DED_SEGSOC + CASE WHEN @sindicato = 'S' THEN R_DED_SINDICATO ELSE 0 END, " &
            "CASE WHEN @viatico = 'S' THEN R_ING_VIATICO ELSE 0 END, 0, R_RET_GCIA FROM [sue].[RUBRICA] WHERE R_PERIODO >= @desde AND R_PERIODO <= @hasta;" & vbCrLf &
            "INSERT INTO #mov SELECT d.P_LEGAJO, ISNULL(d.L_SUE_BRUTO_PERCIBIDO, 0) + ISNULL(d.L_VAC_BRUTO, 0) + ISNULL(d.L_SAC_BRUTO, 0) + ISNULL(d.L_DIF_BRUTO, 0) " &
            "+ CASE WHEN @noRemu = 'S' THEN ISNULL(d.L_ING_NoRemunerativo, 0) ELSE 0 END + CASE WHEN @viatico = 'S' THEN ISNULL(d.L_ING_VIATICO, 0) ELSE 0 END, " &
            "ISNULL(d.L_DED_OBRASOC, 0) + ISNULL(d.L_DED_SEGSOC, 0) + CASE WHEN @sindicato = 'S' THEN ISNULL(d.L_DED_SINDICATO, 0) ELSE 0 END, " &
            "CASE WHEN @viatico = 'S' THEN ISNULL(d.L_ING_VIATICO, 0) ELSE 0 END, 0, ISNULL(d.L_RET_GANANCIA, 0) FROM [sue].[G4TA_LIQUIDACION]" & declaracion & "d.L_MES <= @meses;" & vbCrLf &
            "INSERT INTO #mov SELECT d.P_LEGAJO, 0, 0, 0, ISNULL(d.D_MONTO, 0), 0 FROM [sue].[G4TA_DEDUCCION]" & declaracion & "d.D_MES <= @meses;" & vbCrLf &
            "INSERT INTO #mov SELECT d.P_LEGAJO, 0, 0, 0, 0, ISNULL(d.C_MONTO, 0) FROM [sue].[G4TA_PAGOSACUENTA]" & declaracion & "d.C_MES <= @meses;" & vbCrLf &
            "DECLARE @general MONEY;" & vbCrLf &
            "SELECT @general = ISNULL(SUM(D_IMPORTE), 0) * @meses / 12 FROM [DAZ000].[sue].[G4TA_DEDUGENERAL] WHERE D_ANIO = @anio;" & vbCrLf &
            "SELECT e.P_LEGAJO, e.P_APELLIDO, e.P_NOMBRE, SUM(m.BRUTO) AS A_GAN_BRUTA, SUM(m.APORTES) AS A_APORTES, " &
            "SUM(m.DEDUCCIONES) + @general + CASE WHEN SUM(m.VIATICOS) > @topeVia THEN @topeVia ELSE SUM(m.VIATICOS) END AS A_DEDUCCIONES, " &
            "CASE WHEN " & neta & " > 0 THEN " & neta & " ELSE 0 END AS A_GAN_NETA, SUM(m.RETENIDO) AS A_RETENIDO " &
            "INTO #neta FROM [rrhh].[PERSONAL] e INNER JOIN #mov m ON m.LEGAJO = e.P_LEGAJO WHERE @bajas = 1 OR e.P_FEC_EGRESO IS NULL " &
            "GROUP BY e.P_LEGAJO, e.P_APELLIDO, e.P_NOMBRE;" & vbCrLf &
            "SELECT n.P_LEGAJO, n.P_APELLIDO, n.P_NOMBRE, CAST(n.A_GAN_BRUTA AS DECIMAL(18,2)) AS A_GAN_BRUTA, CAST(n.A_APORTES AS DECIMAL(18,2)) AS A_APORTES, " &
            "CAST(n.A_DEDUCCIONES AS DECIMAL(18,2)) AS A_DEDUCCIONES, CAST(n.A_GAN_NETA AS DECIMAL(18,2)) AS A_GAN_NETA, " &
            "CAST(" & impuesto & " AS DECIMAL(18,2)) AS A_IMPUESTO, CAST(n.A_RETENIDO AS DECIMAL(18,2)) AS A_RETENIDO, " &
            "CAST(" & impuesto & " - n.A_RETENIDO AS DECIMAL(18,2)) AS A_RETENER " &
            "FROM #neta n LEFT JOIN [DAZ000].[sue].[G4TA_ESCALA] e ON e.E_ANIO = @anio AND n.A_GAN_NETA > e.E_DESDE * @meses / 12 " &
            "AND n.A_GAN_NETA <= e.E_HASTA * @meses / 12 ORDER BY n.P_LEGAJO",
            trans, "@desde", desde, "@hasta", hasta, "@bajas", bajas, "@anio", CShort(hasta.Year), "@meses", hasta.Month,
            "@noRemu", CStr(valor("G4TA_NOREMU", "S")), "@viatico", CStr(valor("G4TA_VIATICO", "S")), "@sindicato", CStr(valor("G4TA_SINDICATO", "S")),
            "@hs50", CDec(valor("G4TA_HS50T", 100)), "@hs100", CDec(valor("G4TA_HS100T", 50)), "@topeVia", CDec(valor("G4TA_TOPE_VIA", 1732)) * hasta.Month)
    End Function
End Class
