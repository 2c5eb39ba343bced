''' <summary>
''' The yearly income-tax declarations (F.572 / SiRADIG) of the company database, schema sue: one
''' header row per presentation in G4TA_PRESENTACION, keyed by legajo, year, sequence and
''' presentation date, and its detail rows in the G4TA_* tables. The AFIP code tables are read
''' from the system database DAZ000 (schema sue).
''' </summary>
''' <remarks>
''' The siradig and ultima flags that the detail saves receive are kept on the header
''' (G_SIRADIG, G_ULT_PRESEN); the detail rows belong to it through the key.
''' </remarks>
Partial Public Class GananciasLogica
    Inherits BaseClass

    ''' <summary>
    ''' WHERE fragment for the presentation key, which the header and every detail table share. Its
    ''' parameter names must match the ones Pares produces.
    ''' </summary>
    Private Const Clave As String = "P_LEGAJO = @legajo AND G_ANIO = @anio AND G_SECUENCIA = @secuencia AND G_FEC_PRESEN = @fecha"
    ''' <summary>
    ''' Columns and values are in the same order, and each INSERT puts them first, so the key lines
    ''' up position by position.
    ''' </summary>
    Private Const ClaveColumnas As String = "P_LEGAJO, G_ANIO, G_SECUENCIA, G_FEC_PRESEN"
    Private Const ClaveValores As String = "@legajo, @anio, @secuencia, @fecha"

    ''' <summary>
    ''' Parameter pairs of the presentation key followed by the given ones.
    ''' </summary>
    Private Shared Function Pares(legajo As Long, anio As Short, secuencia As Short, fecha As Date, ParamArray resto() As Object) As Object()
        ' The key pairs come first and resto is appended after them. BaseClass.Parametros reads
        ' the array two at a time, so resto must hold whole name/value pairs. For example,
        ' Pares(5, 2023, 1, fecha, "@registros", 3) gives 10 items and 5 parameters. SqlParameter
        ' infers the SQL type from each value, so anio goes as a smallint.
        Return New Object() {"@legajo", legajo, "@anio", anio, "@secuencia", secuencia, "@fecha", fecha}.Concat(resto).ToArray()
    End Function

    ''' <summary>
    ''' Text of an optional value: Nothing, DBNull and blank text become NULL.
    ''' </summary>
    Private Shared Function Texto(valor As Object) As Object
        ' IsDBNull is checked before CStr because CStr(DBNull.Value) throws InvalidCastException.
        ' Non-string values such as numbers pass through CStr. Whitespace-only text counts as
        ' blank.
        If valor Is Nothing OrElse IsDBNull(valor) OrElse CStr(valor).Trim.Length = 0 Then Return DBNull.Value
        ' Kept text is trimmed, so "  12 " is stored as "12".
        Return CStr(valor).Trim
    End Function

    ''' <summary>
    ''' Number of an optional value (SqlClient takes no unsigned types): Nothing, DBNull and blank
    ''' text become NULL.
    ''' </summary>
    Private Shared Function Numero(valor As Object) As Object
        ' Same blank rules as Texto. Non-blank text that is not a number makes CDec throw, and
        ' because the parameters are built before Ejecutar runs, the exception reaches the caller
        ' instead of MessageError.
        If valor Is Nothing OrElse IsDBNull(valor) OrElse CStr(valor).Trim.Length = 0 Then Return DBNull.Value
        ' CDec also turns unsigned integers into Decimal, so a UShort 3 goes as 3. Text is read
        ' with the current culture's decimal separator.
        Return CDec(valor)
    End Function

#Region "Presentación"
    ''' <summary>
    ''' The header of one presentation (zero or one row). T_TIPO_DOC and P_PCIA come as stored
    ''' (smallint): the screen selects its combos with them.
    ''' </summary>
    Public Function BuscarPresentacion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, Optional trans As SqlTransaction = Nothing) As DataTable
        ' Only the ISNULL columns are guaranteed to be text. G_NOMBRE, P_NRO, P_PISO, P_DPTO,
        ' P_LOCA and the two codes can still come back as DBNull.
        Return Tabla("SELECT P_LEGAJO, ISNULL(G_APELLIDO, '') AS G_APELLIDO, G_NOMBRE, T_TIPO_DOC, ISNULL(G_CUIL, '') AS G_CUIL, " &
                     "ISNULL(P_CALLE, '') AS P_CALLE, P_NRO, P_PISO, P_DPTO, P_PCIA, P_LOCA, ISNULL(P_CODPOS, '') AS P_CODPOS " &
                     "FROM [sue].[G4TA_PRESENTACION] WHERE " & Clave, trans, Pares(legajo, anio, secuencia, fecha))
    End Function

    ''' <summary>
    ''' Deletes a presentation with all its detail rows.
    ''' </summary>
    Public Function EliminarPresentacion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, trans As SqlTransaction) As Boolean
        ' Builds one batch, so all eight DELETEs go in a single round trip with one set of key
        ' parameters.
        Dim sql As String = String.Empty
        ' The detail tables come first and the header last. Passing trans lets the caller roll
        ' back all eight deletes together.
        For Each t As String In {"G4TA_FAMILIA", "G4TA_LIQUIDACION", "G4TA_DEDUCCION", "G4TA_PAGOSACUENTA", "G4TA_AJUSTE", "G4TA_ADICIONAL", "G4TA_EXENTOSSAC", "G4TA_PRESENTACION"}
            sql &= $"DELETE FROM [sue].[{t}] WHERE {Clave};" & vbCrLf
        Next
        Return Ejecutar(sql, trans, Pares(legajo, anio, secuencia, fecha))
    End Function

    ''' <summary>
    ''' Before a presentation is saved: the legajo's presentations of that year up to that sequence
    ''' stop being the latest one.
    ''' </summary>
    Public Function MarcarPresentacionesAnteriores(legajo As Long, secuencia As Short, anio As Short, trans As SqlTransaction) As Boolean
        ' Uses <=, so the sequence being saved is cleared too, while later sequences are
        ' untouched. Example: sequences 1, 2 and 3 with 3 as the latest; saving 2 sets 1 and 2 to
        ' 0, 3 keeps 1, and GrabarPresentacion then stores 2 with G_ULT_PRESEN 0. Note that
        ' secuencia comes before anio in the argument list.
        Return Ejecutar("UPDATE [sue].[G4TA_PRESENTACION] SET G_ULT_PRESEN = 0 WHERE P_LEGAJO = @legajo AND G_ANIO = @anio AND G_SECUENCIA <= @secuencia",
                        trans, "@legajo", legajo, "@anio", anio, "@secuencia", secuencia)
    End Function

    ''' <summary>
    ''' Saves the header. registros starts the detail count (ActualizarRegistrosPresentacion sets the
    ''' final one); siradig tells an imported presentation from a manual one; ultima marks it as the
    ''' latest, unless the legajo already has a later sequence that year.
    ''' </summary>
    Public Function GrabarPresentacion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, tipoDoc As Short, cuil As String,
                                       apellido As String, nombre As String, provincia As Short, codPos As String, localidad As String,
                                       calle As String, nro As String, piso As Object, dpto As Object, registros As Integer,
                                       siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        ' INSERT … SELECT is used so a CASE can compute G_ULT_PRESEN: it is 1 only when ultima is
        ' set and no later sequence of that legajo and year is already the latest. G_FEC_ALTA
        ' takes the server clock. Blank optional texts become NULL through Texto; apellido and
        ' nombre are stored as given, and Nothing becomes NULL.
        Return Ejecutar("INSERT INTO [sue].[G4TA_PRESENTACION] (" & ClaveColumnas & ", T_TIPO_DOC, G_CUIL, G_APELLIDO, G_NOMBRE, P_PCIA, P_CODPOS, P_LOCA, " &
                        "P_CALLE, P_NRO, P_PISO, P_DPTO, G_REGISTROS, G_SIRADIG, G_ULT_PRESEN, G_FEC_ALTA) " &
                        "SELECT " & ClaveValores & ", @tipoDoc, @cuil, @apellido, @nombre, @provincia, @codPos, @localidad, @calle, @nro, @piso, @dpto, " &
                        "@registros, @siradig, CASE WHEN @ultima = 1 AND NOT EXISTS (SELECT 1 FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = @legajo " &
                        "AND G_ANIO = @anio AND G_SECUENCIA > @secuencia AND G_ULT_PRESEN = 1) THEN 1 ELSE 0 END, GETDATE()",
                        trans, Pares(legajo, anio, secuencia, fecha, "@tipoDoc", tipoDoc, "@cuil", Texto(cuil), "@apellido", apellido, "@nombre", nombre,
                                     "@provincia", provincia, "@codPos", Texto(codPos), "@localidad", Texto(localidad), "@calle", Texto(calle), "@nro", Texto(nro),
                                     "@piso", Texto(piso), "@dpto", Texto(dpto), "@registros", registros, "@siradig", siradig, "@ultima", ultima))
    End Function

    ''' <summary>
    ''' Stores the number of detail rows saved with the presentation.
    ''' </summary>
    Public Function ActualizarRegistrosPresentacion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, registros As Integer, trans As SqlTransaction) As Boolean
        ' Called after the detail rows are saved, with the same key used for GrabarPresentacion.
        Return Ejecutar("UPDATE [sue].[G4TA_PRESENTACION] SET G_REGISTROS = @registros WHERE " & Clave, trans, Pares(legajo, anio, secuencia, fecha, "@registros", registros))
    End Function

    ''' <summary>
    ''' The latest presentation of each legajo and year, latest year first; legajo 0 gives every
    ''' legajo.
    ''' </summary>
    Public Function TraerUltimasPresentaciones(legajo As Long, Optional trans As SqlTransaction = Nothing) As DataTable
        ' A legajo of 0 disables the legajo test and lists everyone. Only rows flagged
        ' G_ULT_PRESEN = 1 are returned, normally one per legajo and year when the marking calls
        ' above are kept in order.
        Return Tabla("SELECT P_LEGAJO, G_ANIO, G_SECUENCIA, G_FEC_PRESEN, G_APELLIDO, G_NOMBRE, G_FEC_ALTA, G_SIRADIG FROM [sue].[G4TA_PRESENTACION] " &
                     "WHERE G_ULT_PRESEN = 1 AND (@legajo = 0 OR P_LEGAJO = @legajo) ORDER BY G_ANIO DESC, P_LEGAJO", trans, "@legajo", legajo)
    End Function

    ''' <summary>
    ''' The presentations of a legajo in a year.
    ''' </summary>
    Public Function BuscarPresentacionesCorrientes(legajo As Long, anio As Integer, Optional trans As SqlTransaction = Nothing) As DataTable
        ' Returns only the key columns, in sequence order, so the last row holds the highest
        ' sequence and each row can be passed back to the Buscar* methods.
        Return Tabla("SELECT " & ClaveColumnas & " FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = @legajo AND G_ANIO = @anio ORDER BY G_SECUENCIA",
                     trans, "@legajo", legajo, "@anio", anio)
    End Function
#End Region

#Region "Detalle"
    ''' <summary>
    ''' A blank nroDoc is stored as NULL. siradig and ultima are received like the other detail
    ''' saves, but only the key and the listed columns are written.
    ''' </summary>
    Public Function GrabarFamiliar(legajo As Long, anio As Short, secuencia As Short, fecha As Date, nroDoc As String, tipoDoc As Short,
                                   apellido As String, nombre As String, desde As Date, hasta As Date, parentesco As Short, porcentaje As Short,
                                   siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        Return Ejecutar("INSERT INTO [sue].[G4TA_FAMILIA] (" & ClaveColumnas & ", T_TIPO_DOC, F_NRO_DOC, F_APELLIDO, F_NOMBRE, P_PARENTESCO, F_FEC_DESDE, F_FEC_HASTA, F_PORC_DEDUCCION) " &
                        "VALUES (" & ClaveValores & ", @tipoDoc, @nroDoc, @apellido, @nombre, @parentesco, @desde, @hasta, @porcentaje)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@tipoDoc", tipoDoc, "@nroDoc", Texto(nroDoc), "@apellido", apellido, "@nombre", nombre,
                                     "@parentesco", parentesco, "@desde", desde, "@hasta", hasta, "@porcentaje", porcentaje))
    End Function

    ''' <summary>
    ''' One month (0: the whole year) of income from another employer.
    ''' </summary>
    Public Function GrabarLiquidacion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, cuit As String, denominacion As String, mes As Short,
                                      percibido As Decimal, devengado As Decimal, vacaciones As Decimal, sac As Decimal, diferencias As Decimal,
                                      noRemunerativo As Decimal, viaticos As Decimal, exento As Decimal, obraSocial As Decimal, seguridadSocial As Decimal,
                                      sindicato As Decimal, retencion As Decimal, horasExtGravadas As Decimal, horasExtExentas As Decimal,
                                      materialDidactico As Decimal, siradig As Boolean, trans As SqlTransaction) As Boolean
        ' Every amount is a non-null Decimal, so missing amounts are stored as 0, not NULL; only a
        ' blank cuit becomes NULL. TraerRetencionesPorLegajo keeps rows with L_MES <= the months
        ' reached, so a mes 0 row counts for every period of its year.
        Return Ejecutar("INSERT INTO [sue].[G4TA_LIQUIDACION] (" & ClaveColumnas & ", L_CUIT_EMPLEADOR, L_NOMBRE_EMPLEADOR, L_MES, L_SUE_BRUTO_PERCIBIDO, " &
                        "L_SUE_BRUTO_DEVENGADO, L_VAC_BRUTO, L_SAC_BRUTO, L_DIF_BRUTO, L_ING_NoRemunerativo, L_ING_VIATICO, L_ING_EXENTO, L_DED_OBRASOC, " &
                        "L_DED_SEGSOC, L_DED_SINDICATO, L_RET_GANANCIA, L_HS_EXT_GRAVADAS, L_HS_EXT_EXENTAS, L_MAT_DIDACTICO) " &
                        "VALUES (" & ClaveValores & ", @cuit, @denominacion, @mes, @percibido, @devengado, @vac, @sac, @dif, @noRemu, @viaticos, @exento, " &
                        "@obraSoc, @segSoc, @sindicato, @retencion, @hsGr, @hsEx, @matDid)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@cuit", Texto(cuit), "@denominacion", denominacion, "@mes", mes,
                                     "@percibido", percibido, "@devengado", devengado, "@vac", vacaciones, "@sac", sac, "@dif", diferencias,
                                     "@noRemu", noRemunerativo, "@viaticos", viaticos, "@exento", exento, "@obraSoc", obraSocial,
                                     "@segSoc", seguridadSocial, "@sindicato", sindicato, "@retencion", retencion,
                                     "@hsGr", horasExtGravadas, "@hsEx", horasExtExentas, "@matDid", materialDidactico))
    End Function

    ''' <summary>
    ''' One month of a deduction. Document type and number, denominación, additional description
    ''' and amount are optional.
    ''' </summary>
    Public Function GrabarDeduccion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, mes As Short, tipoDoc As Object, nroDoc As Object,
                                    tipo As Integer, denominacion As Object, descBasica As String, descAdicional As Object, monto As Object,
                                    siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        ' tipoDoc and monto go through Numero and may be NULL. BuscarDeduccion and the withholding
        ' calculation read a NULL monto as 0. descBasica is stored as given.
        Return Ejecutar("INSERT INTO [sue].[G4TA_DEDUCCION] (" & ClaveColumnas & ", D_MES, T_TIPO_DOC, D_NRO_DOC, D_DEDUCCION, D_DENOMINACION, D_DESC_BASICO, D_DESC_ADICIONAL, D_MONTO) " &
                        "VALUES (" & ClaveValores & ", @mes, @tipoDoc, @nroDoc, @tipo, @denominacion, @descBasica, @descAdicional, @monto)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@mes", mes, "@tipoDoc", Numero(tipoDoc), "@nroDoc", Texto(nroDoc), "@tipo", tipo,
                                     "@denominacion", Texto(denominacion), "@descBasica", descBasica, "@descAdicional", Texto(descAdicional), "@monto", Numero(monto)))
    End Function

    ''' <summary>
    ''' One month of a withholding, perception or payment on account.
    ''' </summary>
    Public Function GrabarPagosACuenta(legajo As Long, anio As Short, secuencia As Short, fecha As Date, tipo As Short, tipoDoc As Object, nroDoc As Object,
                                       mes As Short, denominacion As Object, descBasica As String, descAdicional As Object, monto As Decimal,
                                       siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        ' Unlike GrabarDeduccion, monto is a required Decimal, so it is never NULL.
        Return Ejecutar("INSERT INTO [sue].[G4TA_PAGOSACUENTA] (" & ClaveColumnas & ", C_TIPO, T_TIPO_DOC, C_NRO_DOC, C_MES, C_DENOMINACION, C_DESC_BASICO, C_DESC_ADICIONAL, C_MONTO) " &
                        "VALUES (" & ClaveValores & ", @tipo, @tipoDoc, @nroDoc, @mes, @denominacion, @descBasica, @descAdicional, @monto)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@tipo", tipo, "@tipoDoc", Numero(tipoDoc), "@nroDoc", Texto(nroDoc), "@mes", mes,
                                     "@denominacion", Texto(denominacion), "@descBasica", descBasica, "@descAdicional", Texto(descAdicional), "@monto", monto))
    End Function

    Public Function GrabarAjuste(legajo As Long, anio As Short, secuencia As Short, fecha As Date, cuit As String, tipo As Integer, denominacion As String,
                                 descBasica As String, descAdicional As String, monto As Decimal, siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        ' cuit, denominacion and descAdicional become NULL when blank. BuscarAjuste returns '' for
        ' the first two but leaves P_DESCADIC as stored.
        Return Ejecutar("INSERT INTO [sue].[G4TA_AJUSTE] (" & ClaveColumnas & ", P_CUITAJUSTE, A_AJUSTE, P_DENOMINACION, P_DESCBASICA, P_DESCADIC, P_MONTO) " &
                        "VALUES (" & ClaveValores & ", @cuit, @tipo, @denominacion, @descBasica, @descAdicional, @monto)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@cuit", Texto(cuit), "@tipo", tipo, "@denominacion", Texto(denominacion),
                                     "@descBasica", descBasica, "@descAdicional", Texto(descAdicional), "@monto", monto))
    End Function

    ''' <summary>
    ''' One additional data item of an imported presentation, by its name in the file.
    ''' </summary>
    Public Function GrabarAdicional(legajo As Long, anio As Short, secuencia As Short, fecha As Date, nombre As String, valor As Boolean,
                                    mesDesde As Short?, mesHasta As Short?, siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        ' mesDesde and mesHasta are Nullable(Of Short); a value without content boxes to Nothing,
        ' which Parametros sends as NULL.
        Return Ejecutar("INSERT INTO [sue].[G4TA_ADICIONAL] (" & ClaveColumnas & ", A_NOMBRE, A_VALOR, A_MES_DESDE, A_MES_HASTA) " &
                        "VALUES (" & ClaveValores & ", @nombre, @valor, @mesDesde, @mesHasta)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@nombre", nombre, "@valor", valor, "@mesDesde", mesDesde, "@mesHasta", mesHasta))
    End Function

    ''' <summary>
    ''' A manual presentation's additional data item: the SAC exemption of the year anioExento.
    ''' </summary>
    Public Function GrabarExentosSAC(legajo As Long, anio As Short, secuencia As Short, fecha As Date, anioExento As Short,
                                     siradig As Boolean, ultima As Boolean, trans As SqlTransaction) As Boolean
        ' One row per exempt year. BuscarAdicional maps that year back to a code through
        ' GAN_CODADICIONALES.A_ANIO.
        Return Ejecutar("INSERT INTO [sue].[G4TA_EXENTOSSAC] (" & ClaveColumnas & ", A_ANIO) VALUES (" & ClaveValores & ", @anioExento)",
                        trans, Pares(legajo, anio, secuencia, fecha, "@anioExento", anioExento))
    End Function

    Public Function BuscarFamilia(legajo As Long, anio As Short, secuencia As Short, fecha As Date, Optional trans As SqlTransaction = Nothing) As DataTable
        ' A NULL document type is returned as 0 and NULL texts as ''. Rows are ordered by
        ' relationship, then by start date.
        Return Tabla("SELECT ISNULL(T_TIPO_DOC, 0) AS T_TIPO_DOC, ISNULL(F_NRO_DOC, '') AS F_NRO_DOC, ISNULL(F_APELLIDO, '') AS F_APELLIDO, " &
                     "ISNULL(F_NOMBRE, '') AS F_NOMBRE, P_PARENTESCO, F_FEC_DESDE, F_FEC_HASTA, F_PORC_DEDUCCION " &
                     "FROM [sue].[G4TA_FAMILIA] WHERE " & Clave & " ORDER BY P_PARENTESCO, F_FEC_DESDE", trans, Pares(legajo, anio, secuencia, fecha))
    End Function

    Public Function BuscarLiquidacion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, Optional trans As SqlTransaction = Nothing) As DataTable
        ' Ordered by employer, then month, but L_MES itself is not returned, and neither are the
        ' overtime and material columns that GrabarLiquidacion saves.
        Return Tabla("SELECT ISNULL(L_CUIT_EMPLEADOR, '') AS L_CUIT_EMPLEADOR, ISNULL(L_NOMBRE_EMPLEADOR, '') AS L_NOMBRE_EMPLEADOR, L_SUE_BRUTO_PERCIBIDO, " &
                     "L_SUE_BRUTO_DEVENGADO, L_VAC_BRUTO, L_SAC_BRUTO, L_DIF_BRUTO, L_ING_NoRemunerativo, L_ING_VIATICO, L_ING_EXENTO, L_DED_OBRASOC, " &
                     "L_DED_SEGSOC, L_DED_SINDICATO, L_RET_GANANCIA FROM [sue].[G4TA_LIQUIDACION] WHERE " & Clave & " ORDER BY L_CUIT_EMPLEADOR, L_MES",
                     trans, Pares(legajo, anio, secuencia, fecha))
    End Function

    Public Function BuscarDeduccion(legajo As Long, anio As Short, secuencia As Short, fecha As Date, Optional trans As SqlTransaction = Nothing) As DataTable
        ' A NULL D_MONTO is returned as 0. D_NRO_DOC, D_DENOMINACION and D_DESC_ADICIONAL may come
        ' back as DBNull.
        Return Tabla("SELECT D_MES, ISNULL(T_TIPO_DOC, 0) AS T_TIPO_DOC, D_NRO_DOC, D_DEDUCCION, D_DENOMINACION, ISNULL(D_DESC_BASICO, '') AS D_DESC_BASICO, " &
                     "D_DESC_ADICIONAL, ISNULL(D_MONTO, 0) AS D_MONTO FROM [sue].[G4TA_DEDUCCION] WHERE " & Clave & " ORDER BY D_DEDUCCION, D_MES",
                     trans, Pares(legajo, anio, secuencia, fecha))
    End Function

    Public Function BuscarAjuste(legajo As Long, anio As Short, secuencia As Short, fecha As Date, Optional trans As SqlTransaction = Nothing) As DataTable
        ' P_DESCADIC and P_MONTO are returned as stored, so they may be DBNull.
        Return Tabla("SELECT ISNULL(P_CUITAJUSTE, '') AS P_CUITAJUSTE, A_AJUSTE, ISNULL(P_DENOMINACION, '') AS P_DENOMINACION, " &
                     "ISNULL(P_DESCBASICA, '') AS P_DESCBASICA, P_DESCADIC, P_MONTO FROM [sue].[G4TA_AJUSTE] WHERE " & Clave & " ORDER BY A_AJUSTE",
                     trans, Pares(legajo, anio, secuencia, fecha))
    End Function

    ''' <summary>
    ''' The additional data types (codes) of a presentation: imported items by their name, and the
    ''' SAC exemptions of a manual one by their year.
    ''' </summary>
    Public Function BuscarAdicional(legajo As Long, anio As Short, secuencia As Short, fecha As Date, Optional trans As SqlTransaction = Nothing) As DataTable
        ' Rows come from the catalog, so a code matched by both EXISTS appears once, and stored
        ' items whose name or year is not in the catalog are left out. Imported items match on
        ' A_NOMBRE = A_ADICIONAL, and SAC exemptions match on their year.
        Return Tabla("SELECT c.A_ADICIONAL_COD FROM [DAZ000].[sue].[GAN_CODADICIONALES] c WHERE " &
                     "EXISTS (SELECT 1 FROM [sue].[G4TA_ADICIONAL] a WHERE a.P_LEGAJO = @legajo AND a.G_ANIO = @anio AND a.G_SECUENCIA = @secuencia " &
                     "AND a.G_FEC_PRESEN = @fecha AND a.A_NOMBRE = c.A_ADICIONAL) OR " &
                     "EXISTS (SELECT 1 FROM [sue].[G4TA_EXENTOSSAC] e WHERE e.P_LEGAJO = @legajo AND e.G_ANIO = @anio AND e.G_SECUENCIA = @secuencia " &
                     "AND e.G_FEC_PRESEN = @fecha AND e.A_ANIO = c.A_ANIO) ORDER BY c.A_ADICIONAL_COD",
                     trans, Pares(legajo, anio, secuencia, fecha))
    End Function
#End Region

#Region "Códigos AFIP (DAZ000)"
    ''' <summary>
    ''' The code tables are read through three-part names, so the connection's server must host
    ''' DAZ000. Each one is ordered by its code for the screen's combos.
    ''' </summary>
    Public Function TraerTipoDoc(Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT T_TIPO_DOC, T_DES FROM [DAZ000].[sue].[GAN_CODTIPODOC] ORDER BY T_TIPO_DOC", trans)
    End Function

    Public Function TraerParentescos(Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT P_PARENTESCO, P_DES FROM [DAZ000].[sue].[GAN_CODPARENTESCO] ORDER BY P_PARENTESCO", trans)
    End Function

    Public Function TraerTipoDeduccion(Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT D_DEDUCCION, D_DES FROM [DAZ000].[sue].[GAN_CODDEDUC] ORDER BY D_DEDUCCION", trans)
    End Function

    Public Function TraerTipoAjuste(Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT A_AJUSTE, A_DES FROM [DAZ000].[sue].[GAN_CODAJUSTE] ORDER BY A_AJUSTE", trans)
    End Function

    ''' <summary>
    ''' A_ANIO is included so a SAC exemption code can be turned into its year when GrabarExentosSAC
    ''' is called.
    ''' </summary>
    Public Function TraerTipoAdicional(Optional trans As SqlTransaction = Nothing) As DataTable
        Return Tabla("SELECT A_ADICIONAL_COD, A_ADICIONAL, A_ANIO FROM [DAZ000].[sue].[GAN_CODADICIONALES] ORDER BY A_ADICIONAL_COD", trans)
    End Function

    Public Function BuscarTipoAdicional(codigo As Short, Optional trans As SqlTransaction = Nothing) As DataTable
        ' Returns the catalog rows carrying that code; an unknown code gives an empty table, not
        ' Nothing.
        Return Tabla("SELECT A_ADICIONAL_COD, A_ADICIONAL, A_ANIO FROM [DAZ000].[sue].[GAN_CODADICIONALES] WHERE A_ADICIONAL_COD = @codigo",
                     trans, "@codigo", codigo)
    End Function
#End Region

End Class
