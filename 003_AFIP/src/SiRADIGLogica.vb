' Imports SiRADIG presentation XML files from a folder into the database, using one transaction
' per file. Procesar scans the folder, builds a _Presentacion from each file with ParseCabecera
' and the section parsers, resolves the employee's legajo, and hands the result to
' InsertarDatosEmpleado. InsertarDatosEmpleado optionally deletes the stored copy, calls
' MarcarPresentacionesAnteriores, and writes the header and every child row under that
' transaction. The parsers report unknown child elements through listaErrores and a True return,
' which stops the save for that file. Saved or already stored files go to IMPORTADOS, and every
' presentation file still left in the folder goes to RECHAZADOS; in test mode only parsing and
' node checks run.
Imports System.IO
Imports System.Data.SqlClient
Imports WINDAZ4

''' <summary>
''' Works through two helpers, oGan and oPer. Both receive MyBase.Conexion through InicializarC at
''' the start of Procesar, so neither may be used before that call.
''' </summary>
Public Class SiRADIGLogica : Inherits BaseClass

    ''' <summary>
    ''' Used for presentation lookups, the save transaction and every Grabar call. Its MessageError
    ''' text is what goes into listaErrores when one of its steps returns False.
    ''' </summary>
    Dim oGan As New GananciasLogica()
    ''' <summary>
    ''' Used only in Procesar, to find the employee rows by CUIL for the period.
    ''' </summary>
    Dim oPer As New PersonalLogica()

    ''' <summary>
    ''' Returns True when at least one file in the folder was saved; a run where every file fails,
    ''' is skipped or is only checked returns False. In test mode it is always False because no save
    ''' runs. listaErrores collects one entry per problem, tagged with the file name without
    ''' extension. reimporta decides what happens when a presentation with the same legajo, periodo,
    ''' number and date is already stored: replace it, or skip the file and treat it as imported.
    ''' </summary>
    Public Function Procesar(selectedPath As String, ByRef listaErrores As List(Of ErrorSiRADIG), reimporta As Boolean, Optional test As Boolean = False) As Boolean
        Dim result As Boolean = False

        ' Both helpers must hold the connection before any lookup or transaction below.
        oGan.InicializarC(MyBase.Conexion)
        oPer.InicializarC(MyBase.Conexion)

        ' Only names that fit this fixed wildcard shape are parsed. The final sweep uses a looser
        ' pattern, so a presentation file with an unexpected name is never imported but still goes
        ' to RECHAZADOS.
        Dim listaArchivos As String() = Directory.GetFiles(selectedPath, "???????????_????_presentacion_???.xml")

        ' Files are independent: an exception in one is caught at the bottom of the loop, and the
        ' next file is still processed.
        For i As Integer = 0 To listaArchivos.Length - 1

            Dim archivo As String = listaArchivos(i)

            Try
                ' A malformed XML file throws here and is reported by the Catch below with its
                ' message and stack trace.
                Dim xml As XElement = XElement.Load(archivo)

                ' existeErrores blocks the save when any parser or the root check finds an unknown
                ' node. procesarArchivo is cleared when no legajo is found, or when the
                ' presentation is already stored and reimporta is off. existeImportado decides the
                ' move to IMPORTADOS, and reemplaza tells InsertarDatosEmpleado to delete the
                ' stored copy first.
                Dim existeErrores As Boolean = False
                Dim procesarArchivo As Boolean = True
                Dim existeImportado As Boolean = False
                Dim reemplaza As Boolean = False

                '
                'parsear cabecera
                '
                Dim Presentacion As _Presentacion = ParseCabecera(xml)
                ' nombreXml tags every error entry produced for this file, so it is set before any
                ' lookup or parser runs.
                Presentacion.nombreXml = Path.GetFileNameWithoutExtension(archivo)

                'legajo
                If Not test Then

                    ' Looks the employee up by CUIL for the period. This is skipped in test mode,
                    ' so there legajo stays unset and no duplicate check is made.
                    Dim tablaP As DataTable = oPer.BuscarPorCuil(Presentacion.empleado.cuit, 2, Presentacion.periodo, Nothing)

                    If tablaP.Rows.Count = 1 Then
                        Presentacion.empleado.legajo = tablaP.Rows(0)("P_LEGAJO")
                    ElseIf tablaP.Rows.Count > 1 Then
                        ' When the CUIL matches several rows, the row with the earliest
                        ' P_FEC_INGRESO wins. Select with an empty filter returns every row sorted
                        ' by that column, oldest first, and index 0 takes the oldest.
                        Dim fila As DataRow = tablaP.Select("", "P_FEC_INGRESO ASC")(0)
                        Presentacion.empleado.legajo = fila("P_LEGAJO")
                    Else
                        ' With no matching employee the file is reported and not saved. It is not
                        ' marked imported either, so the final sweep sends it to RECHAZADOS.
                        listaErrores.Add(New ErrorSiRADIG($"Error al buscar personal con CUIL {Presentacion.empleado.cuit}", Presentacion.nombreXml))
                        procesarArchivo = False
                    End If

                    ' A stored presentation with the same legajo, periodo, number and date counts
                    ' as the same presentation as this file.
                    If oGan.BuscarPresentacion(Presentacion.empleado.legajo, Presentacion.periodo, Presentacion.nroPresentacion, Presentacion.fechaPresentacion, Nothing).Rows.Count > 0 Then
                        If reimporta Then
                            ' The old copy is deleted by InsertarDatosEmpleado, inside the
                            ' transaction of the save, so it stays when the new copy is not saved.
                            reemplaza = True
                        Else
                            ' Already stored and reimporta is off: the file is neither parsed
                            ' further nor saved. existeImportado still sends it to IMPORTADOS, so
                            ' it is not rejected.
                            procesarArchivo = False
                            existeImportado = True
                        End If
                    End If
                End If

                ' Each section parser runs only for files that passed the legajo and duplicate
                ' checks. Each one fills its own list in Presentacion and returns True if it found
                ' an unknown child node.
                If procesarArchivo Then
                    '
                    'parsear familia
                    '
                    existeErrores = existeErrores Or ParseFamilia(xml, Presentacion, listaErrores)
                End If

                ' Results are combined with Or rather than OrElse, so this parser still runs and
                ' reports its own unknown nodes even after an earlier section found some.
                If procesarArchivo Then
                    '
                    'parsear otrosEmp
                    '
                    existeErrores = existeErrores Or ParseOtrosEmp(xml, Presentacion, listaErrores)
                End If

                If procesarArchivo Then
                    '
                    'parsear deduccion
                    '
                    existeErrores = existeErrores Or ParseDeduccion(xml, Presentacion, listaErrores)
                End If

                If procesarArchivo Then
                    '
                    'parsear retper
                    '
                    existeErrores = existeErrores Or ParseRetPerPago(xml, Presentacion, listaErrores)
                End If

                If procesarArchivo Then
                    '
                    'parsear ajustes
                    '
                    existeErrores = existeErrores Or ParseAjuste(xml, Presentacion, listaErrores)
                End If

                ' ParseAdicional returns False on every path, so this section never blocks the
                ' save by itself.
                If procesarArchivo Then
                    '
                    'parsear adicionales
                    '
                    existeErrores = existeErrores Or ParseAdicional(xml, Presentacion, listaErrores)

                End If

                ' The root element may only hold these children. Any other child name is reported
                ' and blocks the save, so a new element in the file format stops imports until it
                ' is added to this list.
                If procesarArchivo Then
                    '
                    ' BUSCAR NUEVOS NODOS
                    '
                    Dim listaNodosHijos As List(Of String) = New List(Of String)(New String() {"periodo", "nroPresentacion", "fechaPresentacion", "empleado", "cargasFamilia", "ganLiqOtrosEmpEnt", "deducciones", "retPerPagos", "ajustes", "datosAdicionales"})
                    For Each nodoHijo As XElement In xml.Elements()
                        ' Names are compared by local name only, as an exact, case-sensitive
                        ' match.
                        If listaNodosHijos.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                            listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{xml.Name.LocalName}- en el archivo -{Presentacion.nombreXml}-", Presentacion.nombreXml))
                            existeErrores = True
                        End If
                    Next

                End If

                '
                '
                ' GRABAR
                '
                '
                If Not test Then

                    ' Saving needs a resolved, non-duplicate presentation and no unknown nodes;
                    ' otherwise nothing is written for this file.
                    If procesarArchivo AndAlso Not existeErrores Then

                        ' On failure InsertarDatosEmpleado has already rolled back and added its
                        ' error. result and existeImportado keep their values, so this file ends
                        ' up in RECHAZADOS.
                        If InsertarDatosEmpleado(Presentacion, listaErrores, reemplaza) Then
                            result = True
                            existeImportado = True
                        End If
                    End If
                End If
                'aqui es donde hay que mover, por que el prodecode anterior reimporta y gracia por eso no entraba
                If Not test Then
                    If existeImportado Then
                        ' Passing saved files and skipped duplicates to IMPORTADOS here, before
                        ' the sweep below, is what keeps them out of RECHAZADOS.
                        Daz.MoverArchivo(archivo, Path.Combine(selectedPath, "IMPORTADOS"), True)
                    End If
                End If
            Catch ex As Exception
                ' Lands here: any exception that no parser absorbed, such as a missing required
                ' header element or a failed lookup. The file is not marked imported, so the sweep
                ' rejects it.
                listaErrores.Add(New ErrorSiRADIG(ex.Message & vbCrLf & ex.StackTrace, Path.GetFileNameWithoutExtension(archivo)))
            End Try
        Next

        '
        'Mover los que no se hayan importado a rechazado
        '
        If Not test Then
            ' Runs after every file has been handled. Every file still matching the loose
            ' presentation pattern goes to RECHAZADOS, whatever the reason it stayed.
            For Each f As String In Directory.GetFiles(selectedPath, "*_presentacion_*.xml")
                Daz.MoverArchivo(f, Path.Combine(selectedPath, "RECHAZADOS"), True)

            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Writes one presentation and all its child rows inside a single ReadCommitted transaction
    ''' owned by oGan. The order is: optional delete of the stored copy, marking of earlier
    ''' presentations, header, family loads, other employers' income, deductions, withholdings and
    ''' payments, adjustments, additional data, and finally the row count. Any step that returns
    ''' False or throws rolls the transaction back, adds one error entry and returns False. Only the
    ''' end commits and returns True.
    ''' </summary>
    Private Function InsertarDatosEmpleado(presentacion As _Presentacion, listaErrores As List(Of ErrorSiRADIG), reemplaza As Boolean) As Boolean

        ' The transaction is opened on oGan and passed to every write below. The lookups in
        ' Procesar happen before it opens.
        Dim trans As SqlTransaction = oGan.EmpezarTransaccion(IsolationLevel.ReadCommitted)
        Dim cantReg As Integer = 0

        ' Only for reimports: the stored copy with the same key is deleted first, so the header
        ' and rows written below do not meet it.
        If reemplaza AndAlso oGan.EliminarPresentacion(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, trans) = False Then
            MyBase.CancelarTransaccion(trans)
            listaErrores.Add(New ErrorSiRADIG($"Error al elimiar presentación {presentacion.nroPresentacion} del día {presentacion.fechaPresentacion} del legajo {presentacion.empleado.legajo} ({oGan.MessageError}). No se importará", presentacion.nombreXml))
            Return False
        End If

        ' Marking runs before any save and inside the transaction, so it is undone together with the
        ' rest if any later save fails.
        If Not oGan.MarcarPresentacionesAnteriores(presentacion.empleado.legajo, presentacion.nroPresentacion, presentacion.periodo, trans) Then
            MyBase.CancelarTransaccion(trans)
            listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
            Return False
        End If

        ' Holds the highest stored G_SECUENCIA among this legajo's rows flagged G_ULT_PRESEN = 1.
        ' If the read throws for any reason, the empty Catch leaves it at 0, so any positive
        ' presentation number counts as newer.
        Dim maxNroPresentacionHistorico As Short = 0

        Try
            ' The legajo goes through CLng before being formatted into the SQL text, so the WHERE
            ' clause receives a number.
            maxNroPresentacionHistorico = oGan.oDat.Registro(String.Format("SELECT G_SECUENCIA FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = {0} AND G_ULT_PRESEN = 1", CLng(presentacion.empleado.legajo)), Nothing, "")("G_SECUENCIA")
        Catch ex As Exception
        End Try

        Try
            ' The flag before trans is nroPresentacion > maxNroPresentacionHistorico. With a
            ' stored sequence of 3, presentation 4 passes True and a reimported presentation 2
            ' passes False. The same comparison is repeated in every later Grabar call except
            ' GrabarLiquidacion.
            If oGan.GrabarPresentacion(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, presentacion.empleado.tipoDoc, presentacion.empleado.cuit, presentacion.empleado.apellido, presentacion.empleado.nombre, presentacion.empleado.direccion.provincia, presentacion.empleado.direccion.cp, presentacion.empleado.direccion.localidad, presentacion.empleado.direccion.calle, presentacion.empleado.direccion.nro, MyBase.SafeDbNull(presentacion.empleado.direccion.piso), MyBase.SafeDbNull(presentacion.empleado.direccion.dpto), 0, True, presentacion.nroPresentacion > maxNroPresentacionHistorico, trans) = False Then
                oGan.CancelarTransaccion(trans)
                listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                Return False
            End If
        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            ' Writes one familiar row per load, with a validity range built from the period year
            ' and the load's months or birth date.
            For Each cargaFamilia As Cargas_Familia In presentacion.cargasFamilia

                Dim fechaDesdeCarga, fechaHastaCarga As Date

                ' For parentesco 1 the range starts on day 1 of mesDesde in the period year. For
                ' every other value it starts at the birth date, which can fall before the period.
                If cargaFamilia.parentesco = 1 Then
                    fechaDesdeCarga = DateSerial(presentacion.periodo, cargaFamilia.mesDesde.Value, 1)
                Else
                    fechaDesdeCarga = Date.Parse(cargaFamilia.fechaNac.Value)
                End If

                ' The end is the last day of mesHasta: day 1 of that month, plus one month, minus
                ' one day. With mesHasta 2 that is day 28 or 29 depending on the year; with
                ' mesHasta 12 it is day 31.
                fechaHastaCarga = DateSerial(presentacion.periodo, cargaFamilia.mesHasta.Value, 1)
                fechaHastaCarga = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, fechaHastaCarga))

                ' cantReg counts every child row sent to the database, and
                ' ActualizarRegistrosPresentacion writes it at the end. Each family load adds 1.
                cantReg += 1

                If oGan.GrabarFamiliar(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, cargaFamilia.nroDoc, cargaFamilia.tipoDoc, cargaFamilia.apellido, cargaFamilia.nombre, fechaDesdeCarga, fechaHastaCarga, cargaFamilia.parentesco.Value, cargaFamilia.porcentajeDeduccion, True, presentacion.nroPresentacion > maxNroPresentacionHistorico, trans) = False Then
                    oGan.CancelarTransaccion(trans)
                    listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                    Return False
                End If
            Next
        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            ' Writes one liquidation row per monthly ingAp of each other employer, so an employer
            ' with 12 monthly entries adds 12 to cantReg.
            For Each EmpEnt As Otros_Empleadores_Entidades In presentacion.ganLiqOtrosEmpEnt
                For Each IngAp As Ingresos_Aportes In EmpEnt.ingresosAportes

                    cantReg += 1

                    'corregido Procedure -> Grabar Liquidacion
                    'se omitian los campos ajusteRemGravadas y  ajusteRemExeNoAlcanzadas para el calculo del campo GanBrut
                    'corregido Procedure -> Grabar Liquidacion
                    'se omitia el campo segSocCajas para el calculo del campo segSoc

                    If oGan.GrabarLiquidacion(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, EmpEnt.cuit.Value, EmpEnt.denominacion, IngAp.mes, IngAp.ganBrut, IngAp.ganBrut, IngAp.ajuste, IngAp.sac, 0, IngAp.retribNoHab, IngAp.viaticos, IngAp.exento, IngAp.obraSoc, IngAp.segSoc, IngAp.sind, IngAp.retGan, IngAp.horasExtGr, IngAp.horasExtEx, IngAp.matDid, True, trans) = False Then
                        oGan.CancelarTransaccion(trans)
                        listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                        Return False
                    End If

                Next
            Next
        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            For Each deduccion As Deducciones In presentacion.deducciones
                For Each oPeriodo As Periodo In deduccion.periodos
                    ' Each period is spread into one row per month. A period with mesDesde 3 and
                    ' mesHasta 5 writes months 3, 4 and 5 and adds 3 to cantReg. A deduction of
                    ' tipo 10 has no periods and writes nothing.
                    For mes As Integer = oPeriodo.mesDesde.Value To oPeriodo.mesHasta.Value

                        cantReg += 1

                        ' nroDoc, descAdicional and montoMensual, which the parser may leave
                        ' unset, go through SafeDbNull before being written.
                        If oGan.GrabarDeduccion(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, mes, deduccion.tipoDoc, MyBase.SafeDbNull(deduccion.nroDoc), deduccion.tipo, deduccion.denominacion, deduccion.descBasica, MyBase.SafeDbNull(deduccion.descAdicional), MyBase.SafeDbNull(oPeriodo.montoMensual), True, presentacion.nroPresentacion > maxNroPresentacionHistorico, trans) = False Then
                            oGan.CancelarTransaccion(trans)
                            listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                            Return False
                        End If
                    Next
                Next
            Next
        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            For Each retPer As Retenciones_Percepciones_Pagos In presentacion.retPerPagos
                For Each oPeriodo As Periodo In retPer.periodos
                    ' Uses the same month expansion as deductions: one payment row and one count
                    ' per month in each period.
                    For mes As Integer = oPeriodo.mesDesde.Value To oPeriodo.mesHasta.Value

                        cantReg += 1

                        If oGan.GrabarPagosACuenta(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, retPer.tipo, retPer.tipoDoc, MyBase.SafeDbNull(retPer.nroDoc), mes, MyBase.SafeDbNull(retPer.denominacion), retPer.descBasica, MyBase.SafeDbNull(retPer.descAdicional), oPeriodo.montoMensual.Value, True, presentacion.nroPresentacion > maxNroPresentacionHistorico, trans) = False Then
                            oGan.CancelarTransaccion(trans)
                            listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                            Return False
                        End If
                    Next
                Next
            Next
        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            ' Writes one row per adjustment. The employee's CUIT is passed here, not the cuit that
            ' ParseAjuste reads from the adjustment.
            For Each ajuste As Ajustes In presentacion.ajustes

                cantReg += 1

                If oGan.GrabarAjuste(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, presentacion.empleado.cuit, ajuste.tipo.Value, ajuste.denominacion, ajuste.descBasica, ajuste.descAdicional, ajuste.montoTotal.Value, True, presentacion.nroPresentacion > maxNroPresentacionHistorico, trans) = False Then
                    oGan.CancelarTransaccion(trans)
                    listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                    Return False
                End If
            Next
        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            For Each adicional As Datos_Adicionales In presentacion.datosAdicionales

                cantReg += 1

                ' Stored as a flag that is True only for the exact value "S". Entries with value N
                ' in any case were already dropped by ParseAdicional.
                If oGan.GrabarAdicional(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, adicional.nombre, adicional.valor = "S", adicional.mesDesde, adicional.mesHasta, True, presentacion.nroPresentacion > maxNroPresentacionHistorico, trans) = False Then
                    oGan.CancelarTransaccion(trans)
                    listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                    Return False
                End If
            Next

        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        Try
            'Actualizamos los registros y checksum en la tabla G4TA_PRESENTACION
            If oGan.ActualizarRegistrosPresentacion(presentacion.empleado.legajo, presentacion.periodo, presentacion.nroPresentacion, presentacion.fechaPresentacion, cantReg, trans) = False Then
                oGan.CancelarTransaccion(trans)
                listaErrores.Add(New ErrorSiRADIG(oGan.MessageError, presentacion.nombreXml))
                Return False
            End If

        Catch ex As Exception
            listaErrores.Add(New ErrorSiRADIG(ex.Message, presentacion.nombreXml))
            oGan.CancelarTransaccion(trans)
            Return False
        End Try

        ' Commits only after every step has succeeded; this is the single path that returns True.
        oGan.ConfirmarTransaccion(trans)
        Return True


    End Function

#Region "parseadores"
    ''' <summary>
    ''' Builds the header and employee data. Text that fails the implicit numeric conversion throws
    ''' InvalidCastException and becomes 0, and an unparsable date becomes the default Date. A
    ''' missing element throws NullReferenceException: for nombre, nro, piso and dpto it is absorbed
    ''' and the field stays unset. For every other field it reaches the Catch in Procesar, and the
    ''' file is rejected.
    ''' </summary>
    Private Function ParseCabecera(documento As XElement) As _Presentacion
        Dim Presentacion As New _Presentacion

        Try
            Presentacion.periodo = documento.Element("periodo").Value
        Catch ex As InvalidCastException
            Presentacion.periodo = 0
        End Try

        Try
            Presentacion.nroPresentacion = documento.Element("nroPresentacion").Value
        Catch ex As InvalidCastException
            Presentacion.nroPresentacion = 0
        End Try

        Try
            Presentacion.fechaPresentacion = Date.Parse(documento.Element("fechaPresentacion").Value)
        Catch ex As FormatException
            Presentacion.fechaPresentacion = Nothing
        End Try

        Try
            Presentacion.empleado.cuit = documento.Element("empleado").Element("cuit").Value
        Catch ex As InvalidCastException
            Presentacion.empleado.cuit = 0
        End Try

        Try
            Presentacion.empleado.tipoDoc = documento.Element("empleado").Element("tipoDoc").Value
        Catch ex As InvalidCastException
            Presentacion.empleado.tipoDoc = 0
        End Try

        Presentacion.empleado.apellido = documento.Element("empleado").Element("apellido").Value


        Try
            Presentacion.empleado.nombre = documento.Element("empleado").Element("nombre").Value
        Catch ex As NullReferenceException
        End Try

        Try
            Presentacion.empleado.direccion.provincia = documento.Element("empleado").Element("direccion").Element("provincia").Value
        Catch ex As InvalidCastException
            Presentacion.empleado.direccion.provincia = 0
        End Try

        Presentacion.empleado.direccion.cp = documento.Element("empleado").Element("direccion").Element("cp").Value
        Presentacion.empleado.direccion.localidad = documento.Element("empleado").Element("direccion").Element("localidad").Value
        Presentacion.empleado.direccion.calle = documento.Element("empleado").Element("direccion").Element("calle").Value

        Try
            Presentacion.empleado.direccion.nro = documento.Element("empleado").Element("direccion").Element("nro").Value
        Catch ex As NullReferenceException
        End Try

        Try
            Presentacion.empleado.direccion.piso = documento.Element("empleado").Element("direccion").Element("piso").Value
        Catch ex As NullReferenceException
        End Try

        Try
            Presentacion.empleado.direccion.dpto = documento.Element("empleado").Element("direccion").Element("dpto").Value
        Catch ex As NullReferenceException
        End Try

        Return Presentacion

    End Function

    ''' <summary>
    ''' Adds one Cargas_Familia per cargaFamilia element. A missing cargasFamilia section, or a
    ''' missing apellido in any load, throws NullReferenceException, which the outer Catch absorbs
    ''' with no error entry. Loads already added stay in the list, and the remaining loads are not
    ''' read. Returns True if any load held an unknown child.
    ''' </summary>
    Private Function ParseFamilia(documento As XElement, ByRef datosEmpleado As _Presentacion, ByRef listaErrores As List(Of ErrorSiRADIG)) As Boolean
        Dim existeNuevoNodo As Boolean = False

        Try
            For Each cargaFamilia As XElement In documento.Element("cargasFamilia").Elements("cargaFamilia")
                Dim nuevo As New Cargas_Familia()

                Try
                    nuevo.tipoDoc = cargaFamilia.Element("tipoDoc").Value
                Catch ex As InvalidCastException
                    nuevo.tipoDoc = 0
                End Try

                Try
                    nuevo.nroDoc = cargaFamilia.Element("nroDoc").Value
                Catch ex As InvalidCastException
                    nuevo.nroDoc = 0
                End Try

                nuevo.apellido = cargaFamilia.Element("apellido").Value

                Try
                    nuevo.nombre = cargaFamilia.Element("nombre").Value
                Catch ex As NullReferenceException
                End Try

                Try
                    ' An unparsable fechaNac is left unset. A missing fechaNac throws
                    ' NullReferenceException, which only the outer Catch handles, ending the
                    ' section.
                    nuevo.fechaNac = Date.Parse(cargaFamilia.Element("fechaNac").Value)
                Catch ex As FormatException
                End Try
                Try
                    ' mesDesde and mesHasta are used later in InsertarDatosEmpleado to build the
                    ' familiar's date range.
                    nuevo.mesDesde = cargaFamilia.Element("mesDesde").Value
                Catch ex As InvalidCastException
                    nuevo.mesDesde = Nothing
                End Try

                Try
                    nuevo.mesHasta = cargaFamilia.Element("mesHasta").Value
                Catch ex As InvalidCastException
                    nuevo.mesHasta = Nothing
                End Try

                Try
                    nuevo.parentesco = cargaFamilia.Element("parentesco").Value
                Catch ex As InvalidCastException
                    nuevo.parentesco = Nothing
                End Try

                Try
                    nuevo.vigenteProximosPeriodos = cargaFamilia.Element("vigenteProximosPeriodos").Value
                Catch ex As NullReferenceException
                End Try

                Try
                    nuevo.fechaLimite = Date.Parse(cargaFamilia.Element("fechaLimite").Value)
                Catch ex As NullReferenceException
                Catch ex As InvalidCastException
                    nuevo.fechaLimite = Nothing
                End Try

                Try
                    ' When porcentajeDeduccion is absent, the load is saved with 100.
                    nuevo.porcentajeDeduccion = cargaFamilia.Element("porcentajeDeduccion").Value
                Catch ex As NullReferenceException
                    nuevo.porcentajeDeduccion = 100
                End Try

                ' The load is added before the node check. An unknown child still leaves it in the
                ' list, but the True return blocks the save in Procesar.
                datosEmpleado.cargasFamilia.Add(nuevo)

                ' BUSCAR NUEVOS NODOS
                Dim listaNodosHijos As List(Of String) = New List(Of String)(New String() {"tipoDoc", "nroDoc", "apellido", "nombre", "fechaNac", "mesDesde", "mesHasta", "parentesco", "vigenteProximosPeriodos", "fechaLimite", "porcentajeDeduccion"})
                For Each nodoHijo As XElement In cargaFamilia.Elements()
                    If listaNodosHijos.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                        listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{cargaFamilia.Name.LocalName}- en el archivo -{datosEmpleado.nombreXml}-", datosEmpleado.nombreXml))
                        existeNuevoNodo = True
                    End If
                Next

            Next
        Catch ex As NullReferenceException

        End Try

        Return existeNuevoNodo

    End Function

    ''' <summary>
    ''' Reads each other employer (empEnt) with its monthly ingAp entries. Each amount has its dots
    ''' replaced by commas before the implicit conversion, which therefore relies on a culture that
    ''' uses the comma as decimal separator: 1234.56 becomes 1234,56. Several source fields are
    ''' added into one stored amount. A NullReferenceException from a missing required element is
    ''' absorbed by the outer Catch and ends the section.
    ''' </summary>
    Private Function ParseOtrosEmp(documento As XElement, ByRef datosEmpleado As _Presentacion, ByRef listaErrores As List(Of ErrorSiRADIG)) As Boolean
        Dim existeNuevoNodo As Boolean = False

        Try
            For Each empleador As XElement In documento.Element("ganLiqOtrosEmpEnt").Elements("empEnt")
                Dim nuevo As New Otros_Empleadores_Entidades()

                Try
                    ' An unconvertible employer CUIT is left empty; InsertarDatosEmpleado reads it
                    ' with Value when saving.
                    nuevo.cuit = empleador.Element("cuit").Value
                Catch ex As InvalidCastException
                    nuevo.cuit = Nothing
                End Try

                nuevo.denominacion = empleador.Element("denominacion").Value

                ' ingresosAportes is required; without it the NullReferenceException ends the
                ' whole section.
                For Each ingApEmp As XElement In empleador.Element("ingresosAportes").Elements("ingAp")
                    Dim nuevoIngAp As New Ingresos_Aportes()
                    Try
                        ' The month comes from the mes attribute; unconvertible text becomes 0.
                        nuevoIngAp.mes = ingApEmp.Attribute("mes").Value
                    Catch ex As InvalidCastException
                        nuevoIngAp.mes = 0
                    End Try

                    Try
                        ' Only InvalidCastException is caught here, so a missing obraSoc also ends
                        ' the section.
                        nuevoIngAp.obraSoc = ingApEmp.Element("obraSoc").Value.Replace("."c, ","c)
                    Catch ex As InvalidCastException
                        nuevoIngAp.obraSoc = 0
                    End Try

                    ' segSoc is the sum of segSoc, segSocANSES and segSocCajas, each of them
                    ' optional. Values 100.50, 20 and 5 give 125.50, and when none is present it
                    ' stays 0.
                    nuevoIngAp.segSoc = 0
                    Try
                        nuevoIngAp.segSoc += ingApEmp.Element("segSoc").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.segSoc += ingApEmp.Element("segSocANSES").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.segSoc += ingApEmp.Element("segSocCajas").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.sind = ingApEmp.Element("sind").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.sind = 0
                    End Try

                    Try
                        ' ganBrut starts from ganBrut and then adds ajusteRemGravadas and
                        ' remunJudiciales when present: 1000, 50 and 200 give 1250.
                        nuevoIngAp.ganBrut = ingApEmp.Element("ganBrut").Value.Replace("."c, ","c)
                    Catch ex As InvalidCastException
                        nuevoIngAp.ganBrut = 0
                    End Try

                    '########## cambio efectuado por pedido del laburo nuevo 13-11-2020
                    'debe sumarse a ganBrut

                    Try
                        nuevoIngAp.ganBrut += ingApEmp.Element("ajusteRemGravadas").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.retGan = ingApEmp.Element("retGan").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.retGan = 0
                    End Try

                    Try
                        nuevoIngAp.retribNoHab = ingApEmp.Element("retribNoHab").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.retribNoHab = 0
                    End Try

                    ' ajuste is the sum of ajuste and ajusteRemExeNoAlcanzadas, and either of them
                    ' may be missing.
                    nuevoIngAp.ajuste = 0
                    Try
                        nuevoIngAp.ajuste += ingApEmp.Element("ajuste").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.ajuste += ingApEmp.Element("ajusteRemExeNoAlcanzadas").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try
                    'ESTO VA EN AJUSTE

                    Try
                        ' exento comes only from exeNoAlc.
                        nuevoIngAp.exento = ingApEmp.Element("exeNoAlc").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.exento = 0
                    End Try

                    Try
                        nuevoIngAp.sac = ingApEmp.Element("sac").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.sac = 0
                    End Try

                    Try
                        nuevoIngAp.horasExtGr = ingApEmp.Element("horasExtGr").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.horasExtGr = 0
                    End Try

                    Try
                        nuevoIngAp.horasExtEx = ingApEmp.Element("horasExtEx").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.horasExtEx = 0
                    End Try

                    Try
                        nuevoIngAp.matDid = ingApEmp.Element("matDid").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                        nuevoIngAp.matDid = 0
                    End Try

                    ' viaticos sums gastosMovViat, movilidad and viaticos, each optional, starting
                    ' from 0.
                    nuevoIngAp.viaticos = 0
                    Try
                        nuevoIngAp.viaticos += ingApEmp.Element("gastosMovViat").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.viaticos += ingApEmp.Element("movilidad").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        nuevoIngAp.viaticos += ingApEmp.Element("viaticos").Value.Replace("."c, ","c)
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    Try
                        ' The judicial amount is kept in its own field and also added to ganBrut.
                        ' If it is missing or unconvertible, the exception skips both lines and
                        ' ganBrut is unchanged.
                        nuevoIngAp.remuneracionesJudiciales += ingApEmp.Element("remunJudiciales").Value.Replace("."c, ","c)
                        nuevoIngAp.ganBrut += nuevoIngAp.remuneracionesJudiciales
                    Catch ex As NullReferenceException
                    Catch ex As InvalidCastException
                    End Try

                    nuevo.ingresosAportes.Add(nuevoIngAp)

                    ' BUSCAR NUEVOS NODOS
                    Dim listaNodosHijos As List(Of String) = New List(Of String)(New String() {"obraSoc", "segSoc", "sind", "ganBrut", "retGan", "retribNoHab", "ajuste", "exeNoAlc", "sac", "horasExtGr", "horasExtEx", "matDid", "gastosMovViat", "movilidad", "viaticos", "otrosConAn", "otrosConAnDetalle", "bonosProd", "bonosProdDetalle", "fallosCaja", "fallosCajaDetalle", "conSimNat", "conSimNatDetalle", "remunExentaLey27549", "suplemParticLey19101", "teletrabajoExento", "cursosSemin", "indumEquipEmp", "asignFam", "intPrestEmp", "indemLey4003", "remunLey19640", "remunCctPetro", "segSocANSES", "segSocCajas", "ajusteRemGravadas", "ajusteRemExeNoAlcanzadas", "asignFam", "intPrestEmp", "indemLey4003", "remunLey19640", "remunCctPetro", "cursosSemin", "indumEquipEmp", "remunJudiciales", "noRetMedCaut"})
                    ' Any ingAp child outside the known list is reported and makes the function
                    ' return True. The list also contains names that are accepted but never read.
                    For Each nodoHijo As XElement In ingApEmp.Elements()
                        If listaNodosHijos.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                            listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{ingApEmp.Name.LocalName}- en el archivo -{datosEmpleado.nombreXml}-", datosEmpleado.nombreXml))
                            existeNuevoNodo = True
                        End If
                    Next

                Next


                datosEmpleado.ganLiqOtrosEmpEnt.Add(nuevo)

                ' BUSCAR NUEVOS NODOS
                Dim listaNodosHijos1 As List(Of String) = New List(Of String)(New String() {"cuit", "denominacion", "ingresosAportes", "convenioColectivo", "transporteLargaDist", "transporteTerrLargaDist"})
                ' The same check for the children of the employer element itself.
                For Each nodoHijo As XElement In empleador.Elements()
                    If listaNodosHijos1.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                        listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{empleador.Name.LocalName}- en el archivo -{datosEmpleado.nombreXml}-", datosEmpleado.nombreXml))
                        existeNuevoNodo = True
                    End If
                Next

            Next
        Catch ex As NullReferenceException

        End Try

        Return existeNuevoNodo


    End Function

    ''' <summary>
    ''' Reads deductions; how the monthly periods are built depends on the tipo attribute. Tipo 9
    ''' and tipo 99 become a single-month period taken from a detalle entry, with montoTotal as the
    ''' monthly amount. Tipo 10 gets no periods, and every other tipo reads its periodos elements.
    ''' </summary>
    Private Function ParseDeduccion(documento As XElement, ByRef datosEmpleado As _Presentacion, ByRef listaErrores As List(Of ErrorSiRADIG)) As Boolean
        Dim existeNuevoNodo As Boolean = False

        Try
            For Each deduccion As XElement In documento.Element("deducciones").Elements("deduccion")
                Dim nuevo As New Deducciones()

                Try
                    nuevo.tipo = deduccion.Attribute("tipo").Value
                Catch ex As InvalidCastException
                    nuevo.tipo = 0
                End Try

                Try
                    nuevo.tipoDoc = deduccion.Element("tipoDoc").Value
                Catch ex As NullReferenceException
                Catch ex As InvalidCastException
                    nuevo.tipoDoc = Nothing
                End Try

                Try
                    nuevo.nroDoc = deduccion.Element("nroDoc").Value
                Catch ex As NullReferenceException
                Catch ex As InvalidCastException
                    nuevo.nroDoc = Nothing
                End Try

                Try
                    nuevo.denominacion = deduccion.Element("denominacion").Value
                Catch ex As NullReferenceException
                End Try
                ' descBasica is required: a missing one ends the whole section through the outer
                ' Catch.
                nuevo.descBasica = deduccion.Element("descBasica").Value

                Try
                    nuevo.descAdicional = deduccion.Element("descAdicional").Value
                Catch ex As NullReferenceException
                End Try

                Try
                    nuevo.montoTotal = deduccion.Element("montoTotal").Value.Replace("."c, ","c)
                Catch ex As InvalidCastException
                    nuevo.montoTotal = 0
                End Try

                ' A NullReferenceException while building periods is absorbed here. The deduction
                ' is still added, with whatever periods were built before it.
                Try
                    'esto es para el caso en quue el periodo demora el pago 
                    If nuevo.tipo = 9 Then
                        Dim nuevoPeriodo As New Periodo()

                        Dim fechaAportar As Date

                        ' Takes the month of the first detalle named fechaAporte. A fechaAporte in
                        ' month 7 gives a period from 7 to 7 carrying the whole montoTotal. If no
                        ' such detalle exists, mesDesde stays unset and mesHasta copies it.
                        For Each nodoDetalle As XElement In deduccion.Elements("detalles").Elements("detalle")

                            If nodoDetalle.Attribute("nombre").Value = "fechaAporte" Then
                                fechaAportar = Date.Parse(nodoDetalle.Attribute("valor").Value)
                                nuevoPeriodo.mesDesde = fechaAportar.Month
                                'si es uno se sale 
                                Exit For
                            End If
                        Next

                        nuevoPeriodo.mesHasta = nuevoPeriodo.mesDesde
                        nuevoPeriodo.montoMensual = nuevo.montoTotal
                        nuevo.periodos.Add(nuevoPeriodo)

                    ElseIf nuevo.tipo = 10 Then

                    ElseIf nuevo.tipo = 99 Then
                        ' Tipo 99 takes the month from the first detalle named mes, and stores
                        ' tipoDoc 0 whatever the file says.
                        Dim nuevoPeriodo As New Periodo()
                        Dim mes As Integer


                        For Each nodoDetalle As XElement In deduccion.Elements("detalles").Elements("detalle")
                            If nodoDetalle.Attribute("nombre").Value = "mes" Then
                                mes = Integer.Parse(nodoDetalle.Attribute("valor").Value)
                                nuevoPeriodo.mesDesde = mes
                                'si es uno se sale 
                                Exit For
                            End If
                        Next

                        nuevoPeriodo.mesHasta = nuevoPeriodo.mesDesde
                        nuevoPeriodo.montoMensual = nuevo.montoTotal
                        nuevo.tipoDoc = 0
                        nuevo.periodos.Add(nuevoPeriodo)

                    Else

                        ' Each periodo gives mesDesde, mesHasta and montoMensual from its
                        ' attributes; unconvertible values are left empty.
                        For Each periodos As XElement In deduccion.Elements("periodos").Elements("periodo")
                            Dim nuevoPeriodo As New Periodo()


                            Try
                                nuevoPeriodo.mesDesde = periodos.Attribute("mesDesde").Value
                            Catch ex As InvalidCastException
                                nuevoPeriodo.mesDesde = Nothing
                            End Try

                            Try
                                nuevoPeriodo.mesHasta = periodos.Attribute("mesHasta").Value
                            Catch ex As InvalidCastException
                                nuevoPeriodo.mesHasta = Nothing
                            End Try

                            Try
                                nuevoPeriodo.montoMensual = periodos.Attribute("montoMensual").Value.Replace("."c, ","c)
                            Catch ex As InvalidCastException
                                nuevoPeriodo.montoMensual = Nothing
                            End Try

                            nuevo.periodos.Add(nuevoPeriodo)
                        Next
                    End If

                Catch ex As NullReferenceException

                End Try

                ' Added before the node check, as in the other sections.
                datosEmpleado.deducciones.Add(nuevo)

                ' BUSCAR NUEVOS NODOS
                Dim listaNodosHijos As List(Of String) = New List(Of String)(New String() {"tipoDoc", "nroDoc", "denominacion", "descBasica", "descAdicional", "montoTotal", "periodos", "detalles"})
                For Each nodoHijo As XElement In deduccion.Elements()
                    If listaNodosHijos.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                        listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{deduccion.Name.LocalName}- en el archivo -{datosEmpleado.nombreXml}-", datosEmpleado.nombreXml))
                        existeNuevoNodo = True
                    End If
                Next

            Next
        Catch ex As NullReferenceException

        End Try

        Return existeNuevoNodo

    End Function

    ''' <summary>
    ''' Reads withholdings, perceptions and payments much like deductions, but every tipo reads its
    ''' periodos elements. A non-empty descAdicional is appended to descBasica with " - ", so "A"
    ''' and "B" become "A - B", and descAdicional itself is also kept.
    ''' </summary>
    Private Function ParseRetPerPago(documento As XElement, ByRef datosEmpleado As _Presentacion, ByRef listaErrores As List(Of ErrorSiRADIG)) As Boolean
        Dim existeNuevoNodo As Boolean = False

        Try
            For Each retPer As XElement In documento.Element("retPerPagos").Elements("retPerPago")
                Dim nuevo As New Retenciones_Percepciones_Pagos()

                Try
                    nuevo.tipo = retPer.Attribute("tipo").Value
                Catch ex As InvalidCastException
                    nuevo.tipo = 0
                End Try

                Try
                    nuevo.tipoDoc = retPer.Element("tipoDoc").Value
                Catch ex As NullReferenceException
                Catch ex As InvalidCastException
                    nuevo.tipoDoc = Nothing
                End Try

                Try
                    nuevo.nroDoc = retPer.Element("nroDoc").Value
                Catch ex As NullReferenceException
                Catch ex As InvalidCastException
                    nuevo.nroDoc = Nothing
                End Try

                Try
                    nuevo.denominacion = retPer.Element("denominacion").Value
                Catch ex As NullReferenceException
                End Try
                nuevo.descBasica = retPer.Element("descBasica").Value

                Try
                    nuevo.descAdicional = retPer.Element("descAdicional").Value
                    If Not String.IsNullOrEmpty(nuevo.descAdicional) Then
                        nuevo.descBasica += " - " & nuevo.descAdicional
                    End If
                Catch ex As NullReferenceException
                End Try

                Try
                    nuevo.montoTotal = retPer.Element("montoTotal").Value.Replace("."c, ","c)
                Catch ex As InvalidCastException
                    nuevo.montoTotal = 0
                End Try

                Try
                    ' A missing month or amount attribute throws NullReferenceException, which is
                    ' caught here. The entry is still added, with the periods built before it.
                    For Each periodos As XElement In retPer.Elements("periodos").Elements("periodo")
                        Dim nuevoPeriodo As New Periodo()

                        Try
                            nuevoPeriodo.mesDesde = periodos.Attribute("mesDesde").Value
                        Catch ex As InvalidCastException
                            nuevoPeriodo.mesDesde = Nothing
                        End Try

                        Try
                            nuevoPeriodo.mesHasta = periodos.Attribute("mesHasta").Value
                        Catch ex As InvalidCastException
                            nuevoPeriodo.mesHasta = Nothing
                        End Try

                        Try
                            nuevoPeriodo.montoMensual = periodos.Attribute("montoMensual").Value.Replace("."c, ","c)
                        Catch ex As InvalidCastException
                            nuevoPeriodo.montoMensual = Nothing
                        End Try

                        nuevo.periodos.Add(nuevoPeriodo)
                    Next
                Catch ex As NullReferenceException
                End Try

                datosEmpleado.retPerPagos.Add(nuevo)

                ' BUSCAR NUEVOS NODOS
                Dim listaNodosHijos As List(Of String) = New List(Of String)(New String() {"tipoDoc", "nroDoc", "denominacion", "descBasica", "descAdicional", "montoTotal", "periodos", "detalles"})
                For Each nodoHijo As XElement In retPer.Elements()
                    If listaNodosHijos.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                        listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{retPer.Name.LocalName}- en el archivo -{datosEmpleado.nombreXml}-", datosEmpleado.nombreXml))
                        existeNuevoNodo = True
                    End If
                Next

            Next
        Catch ex As NullReferenceException

        End Try

        Return existeNuevoNodo

    End Function

    ''' <summary>
    ''' Reads adjustments: tipo and montoTotal are left empty when unconvertible, cuit and
    ''' descAdicional are optional, and descBasica is required.
    ''' </summary>
    Private Function ParseAjuste(documento As XElement, ByRef datosEmpleado As _Presentacion, ByRef listaErrores As List(Of ErrorSiRADIG)) As Boolean
        Dim existeNuevoNodo As Boolean = False

        Try
            For Each ajuste As XElement In documento.Element("ajustes").Elements("ajuste")
                Dim nuevo As New Ajustes()

                Try
                    nuevo.tipo = ajuste.Attribute("tipo").Value
                Catch ex As InvalidCastException
                    nuevo.tipo = Nothing
                End Try

                Try
                    nuevo.cuit = ajuste.Element("cuit").Value
                Catch ex As NullReferenceException
                Catch ex As InvalidCastException
                    nuevo.cuit = Nothing
                End Try

                Try
                    nuevo.denominacion = ajuste.Element("denominacion").Value
                Catch ex As NullReferenceException
                End Try
                nuevo.descBasica = ajuste.Element("descBasica").Value

                Try
                    nuevo.descAdicional = ajuste.Element("descAdicional").Value
                Catch ex As NullReferenceException
                End Try

                Try
                    nuevo.montoTotal = ajuste.Element("montoTotal").Value.Replace("."c, ","c)
                Catch ex As InvalidCastException
                    nuevo.montoTotal = Nothing
                End Try

                datosEmpleado.ajustes.Add(nuevo)

                ' BUSCAR NUEVOS NODOS
                Dim listaNodosHijos As List(Of String) = New List(Of String)(New String() {"cuit", "denominacion", "descBasica", "descAdicional", "montoTotal", "detalles"})
                For Each nodoHijo As XElement In ajuste.Elements()
                    If listaNodosHijos.FindIndex(Function(x) x = nodoHijo.Name.LocalName) = -1 Then
                        listaErrores.Add(New ErrorSiRADIG($"Hay un nuevo nodo -{nodoHijo.Name.LocalName}- en el nodo -{ajuste.Name.LocalName}- en el archivo -{datosEmpleado.nombreXml}-", datosEmpleado.nombreXml))
                        existeNuevoNodo = True
                    End If
                Next

            Next
        Catch ex As NullReferenceException

        End Try

        Return existeNuevoNodo

    End Function

    ''' <summary>
    ''' Reads the nombre and valor attributes of each datoAdicional; a missing one ends the section
    ''' through the outer Catch. Entries whose valor is N in any case are dropped. The function
    ''' returns False on every path because it does not look for unknown nodes.
    ''' </summary>
    Private Function ParseAdicional(documento As XElement, ByRef datosEmpleado As _Presentacion, ByRef listaErrores As List(Of ErrorSiRADIG)) As Boolean

        Try
            For Each datoAdicional As XElement In documento.Element("datosAdicionales").Elements("datoAdicional")
                Dim nuevo As New Datos_Adicionales()

                nuevo.nombre = datoAdicional.Attribute("nombre").Value
                nuevo.valor = datoAdicional.Attribute("valor").Value

                Try
                    ' If mesDesde is missing, mesHasta is not read either, and both keep their
                    ' defaults.
                    nuevo.mesDesde = datoAdicional.Attribute("mesDesde").Value
                    nuevo.mesHasta = datoAdicional.Attribute("mesHasta").Value
                Catch ex As Exception
                    'si no están se valorian en 0 o vacio
                End Try

                ' ToUpper makes "n" and "N" both skip the entry. Any other value, including "s",
                ' is kept.
                If Not nuevo.valor.ToUpper = "N" Then
                    datosEmpleado.datosAdicionales.Add(nuevo)
                End If

            Next
        Catch ex As NullReferenceException

        End Try

        Return False

    End Function
#End Region


End Class
