Imports System.IO
Imports AFIP

''' <summary>
''' Issue 6: the SiRADIG import through SiRADIGLogica.Procesar as frmSiRADIG calls it.
''' </summary>
<Collection("Servidor")>
Public Class SiRADIGTests
    Implements IDisposable
    ''' <summary>
    ''' Four fixture files. The first two belong to known staff. Desconocido's CUIL matches no staff
    ''' member. NodoNuevo carries a node the import does not know.
    ''' </summary>
    Private Const Perez As String = "20123456786_2024_presentacion_001.xml"
    Private Const Gomez As String = "27234567891_2024_presentacion_001.xml"
    Private Const Desconocido As String = "20998887772_2024_presentacion_001.xml"
    Private Const NodoNuevo As String = "27354445552_2024_presentacion_001.xml"
    ''' <summary>
    ''' Per-test helper over the AFIP tables and the import folder; disposed in Dispose.
    ''' </summary>
    Private ReadOnly e As AfipEntorno

    Public Sub New(servidor As Servidor)
        e = New AfipEntorno(servidor)
    End Sub

    ''' <summary>
    ''' Counts one sue table's rows for a legajo; the default is legajo 1.
    ''' </summary>
    Private Function Cuenta(tabla As String, Optional legajo As Integer = 1) As Integer
        Return CInt(e.Valor($"SELECT COUNT(*) FROM [sue].[{tabla}] WHERE P_LEGAJO = {legajo}"))
    End Function

    <Fact>
    Public Sub Importa_la_carpeta()
        Dim dir As String = e.Carpeta({Perez, Gomez, Desconocido, NodoNuevo})
        Dim errores As New List(Of ErrorSiRADIG)

        ' Importar returns True here, where two of the four files are saved. In the tests where no
        ' file is saved it returns False.
        Assert.True(e.Importar(dir, False, errores))

        Assert.Contains(errores, Function(x) x.Mensaje = "Error al buscar personal con CUIL 20998887772")
        Assert.Contains(errores, Function(x) x.Mensaje.StartsWith("Hay un nuevo nodo -nuevoDato- en el nodo -presentacion-"))
        ' Exactly two errors: one for the unknown CUIL and one for the new node.
        Assert.Equal(2, errores.Count)
        ' Saved files move to IMPORTADOS and refused ones to RECHAZADOS, leaving the source folder
        ' empty.
        Assert.Equal({Perez, Gomez}.OrderBy(Function(f) f), AfipEntorno.Archivos(Path.Combine(dir, "IMPORTADOS")))
        Assert.Equal({Desconocido, NodoNuevo}.OrderBy(Function(f) f), AfipEntorno.Archivos(Path.Combine(dir, "RECHAZADOS")))
        Assert.Empty(AfipEntorno.Archivos(dir))
        For Each t In {"G4TA_FAMILIA", "G4TA_LIQUIDACION", "G4TA_DEDUCCION", "G4TA_PAGOSACUENTA", "G4TA_AJUSTE", "G4TA_ADICIONAL"}
            Assert.True(Cuenta(t) > 0, t)
        Next
        ' Legajo 2's file holds two deductions.
        Assert.Equal(2, Cuenta("G4TA_DEDUCCION", 2))

        Dim grilla As DataTable = AfipEntorno.Gan.TraerUltimasPresentaciones(0L)
        Assert.Equal({1, 2}, grilla.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("P_LEGAJO"))).OrderBy(Function(x) x))
        Dim fila As DataRow = grilla.Select("P_LEGAJO = 1")(0)
        Assert.Equal(2024, CInt(fila("G_ANIO")))
        Assert.Equal(1, CInt(fila("G_SECUENCIA")))
        Assert.Equal(New Date(2024, 3, 15), CDate(fila("G_FEC_PRESEN")))
        Assert.Equal("PEREZ", fila("G_APELLIDO"))
        Assert.True(CBool(fila("G_SIRADIG")))
        Assert.False(IsDBNull(fila("G_FEC_ALTA")))
    End Sub

    <Fact>
    Public Sub Graba_cada_tipo_de_detalle()
        ' Month 2 also carries a judicial remuneration, which adds to the gross income.
        Dim judicial As String = AfipEntorno.Leer(Perez).Replace("<retGan>450</retGan>", "<retGan>450</retGan><remunJudiciales>500</remunJudiciales>")
        Dim errores As New List(Of ErrorSiRADIG)
        ' Writes a folder holding only the modified text under the fixture's file name.
        Assert.True(e.Importar(e.Carpeta({}, Perez, judicial), False, errores))
        Assert.Empty(errores)

        Dim cab As DataRow = e.Tabla("SELECT * FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 1").Rows(0)
        Assert.Equal("20123456786", cab("G_CUIL"))
        Assert.Equal("A", cab("P_DPTO"))
        ' Twelve detail records are counted for this file.
        Assert.Equal(12, CInt(cab("G_REGISTROS")))

        Dim fam As DataTable = e.Tabla("SELECT * FROM [sue].[G4TA_FAMILIA] WHERE P_LEGAJO = 1 ORDER BY P_PARENTESCO")
        Assert.Equal("25111222", fam.Rows(0)("F_NRO_DOC"))
        Assert.Equal(50, CInt(fam.Rows(1)("F_PORC_DEDUCCION")))

        Dim liq As DataTable = e.Tabla("SELECT * FROM [sue].[G4TA_LIQUIDACION] WHERE P_LEGAJO = 1 ORDER BY L_MES")
        Assert.Equal(2, liq.Rows.Count)
        Assert.Equal("30700000016", liq.Rows(0)("L_CUIT_EMPLEADOR"))
        Assert.Equal(10100.25D, CDec(liq.Rows(0)("L_SUE_BRUTO_PERCIBIDO")))
        Assert.Equal(1110D, CDec(liq.Rows(0)("L_DED_SEGSOC")))
        Assert.Equal(300.5D, CDec(liq.Rows(0)("L_DED_OBRASOC")))
        Assert.Equal(100D, CDec(liq.Rows(0)("L_ING_VIATICO")))
        Assert.Equal(800D, CDec(liq.Rows(0)("L_SAC_BRUTO")))
        Assert.Equal(450D, CDec(liq.Rows(1)("L_RET_GANANCIA")))
        Assert.Equal(10500D, CDec(liq.Rows(1)("L_SUE_BRUTO_PERCIBIDO")))

        ' Deduction type 99 is saved with document type 0, a null denomination and the additional
        ' description.
        Dim otras As DataRow = e.Tabla("SELECT * FROM [sue].[G4TA_DEDUCCION] WHERE P_LEGAJO = 1 AND D_DEDUCCION = 99").Rows(0)
        Assert.Equal(7, CInt(otras("D_MES")))
        Assert.Equal(0, CInt(otras("T_TIPO_DOC")))
        Assert.True(IsDBNull(otras("D_DENOMINACION")))
        Assert.Equal("Gastos", otras("D_DESC_ADICIONAL"))
        Assert.Equal(700D, CDec(otras("D_MONTO")))

        Dim pago As DataTable = e.Tabla("SELECT * FROM [sue].[G4TA_PAGOSACUENTA] WHERE P_LEGAJO = 1 ORDER BY C_MES")
        Assert.Equal({4, 5}, pago.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("C_MES"))))
        Assert.Equal("Percepcion - Dolar", pago.Rows(0)("C_DESC_BASICO"))
        Assert.Equal(150D, CDec(pago.Rows(0)("C_MONTO")))
        ' Payments on account keep a null document type, unlike the 0 that type-99 deductions get.
        Assert.True(IsDBNull(pago.Rows(0)("T_TIPO_DOC")))

        ' The adjustment carries the employee's CUIT, not the one in its node.
        Dim aj As DataRow = e.Tabla("SELECT * FROM [sue].[G4TA_AJUSTE] WHERE P_LEGAJO = 1").Rows(0)
        Assert.Equal("20123456786", aj("P_CUITAJUSTE"))
        Assert.Equal(250.75D, CDec(aj("P_MONTO")))

        ' valor N is not stored; the stored one is found by its code.
        Dim ad As DataTable = e.Tabla("SELECT * FROM [sue].[G4TA_ADICIONAL] WHERE P_LEGAJO = 1")
        ' One additional row is stored; the file's item with valor N is not stored.
        Assert.Equal(1, ad.Rows.Count)
        Assert.True(CBool(ad.Rows(0)("A_VALOR")))
        Dim cod As DataTable = AfipEntorno.Gan.BuscarAdicional(1, 2024, 1, New Date(2024, 3, 15))
        Assert.True(cod IsNot Nothing, AfipEntorno.Gan.MessageError)
        Assert.Equal(3, CInt(cod.Rows(0)("A_ADICIONAL_COD")))
    End Sub

    <Fact>
    Public Sub Rangos_de_meses()
        Assert.True(e.Importar(e.Carpeta({Perez}), False, New List(Of ErrorSiRADIG)))

        ' mesDesde 3 to mesHasta 5: one row per month with the monthly amount.
        Dim ded As DataTable = e.Tabla("SELECT * FROM [sue].[G4TA_DEDUCCION] WHERE P_LEGAJO = 1 AND D_DEDUCCION = 1 ORDER BY D_MES")
        Assert.Equal({3, 4, 5}, ded.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("D_MES"))))
        Assert.All(ded.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(1000.5D, CDec(r("D_MONTO"))))

        ' Spouse: from the first of mesDesde; child: from its birth date; both to the end of mesHasta.
        Dim fam As DataTable = e.Tabla("SELECT * FROM [sue].[G4TA_FAMILIA] WHERE P_LEGAJO = 1 ORDER BY P_PARENTESCO")
        Assert.Equal(New Date(2024, 3, 1), CDate(fam.Rows(0)("F_FEC_DESDE")))
        Assert.Equal(New Date(2024, 12, 31), CDate(fam.Rows(0)("F_FEC_HASTA")))
        Assert.Equal(New Date(2024, 1, 10), CDate(fam.Rows(1)("F_FEC_DESDE")))
        ' The child's period ends on the last day of February. 2024 is a leap year, so that is the
        ' 29th.
        Assert.Equal(New Date(2024, 2, 29), CDate(fam.Rows(1)("F_FEC_HASTA")))
    End Sub

    <Fact>
    Public Sub Reimportar()
        Assert.True(e.Importar(e.Carpeta({Gomez}), False, New List(Of ErrorSiRADIG)))
        ' The first import's creation date is read, so the replacement can be checked afterwards.
        Dim alta As Object = e.Valor("SELECT G_FEC_ALTA FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 2")

        ' Same file without reimport: nothing new is saved, the file still goes to IMPORTADOS.
        Dim dir As String = e.Carpeta({Gomez})
        Dim errores As New List(Of ErrorSiRADIG)
        ' Without reimport the repeated file is not saved, adds no error and returns False, and
        ' the counts below stay unchanged.
        Assert.False(e.Importar(dir, False, errores))
        Assert.Empty(errores)
        Assert.Equal({Gomez}, AfipEntorno.Archivos(Path.Combine(dir, "IMPORTADOS")))
        Assert.Equal(1, Cuenta("G4TA_PRESENTACION", 2))
        Assert.Equal(2, Cuenta("G4TA_DEDUCCION", 2))

        ' A new copy of that presentation with reimport replaces it.
        Dim cambiado As String = AfipEntorno.Leer(Gomez).Replace("mesHasta=""2""", "mesHasta=""4""")
        Assert.True(e.Importar(e.Carpeta({}, Gomez, cambiado), True, errores))
        Assert.Empty(errores)
        Assert.Equal(1, Cuenta("G4TA_PRESENTACION", 2))
        Assert.Equal(4, Cuenta("G4TA_DEDUCCION", 2))
        Assert.Equal(4, CInt(e.Valor("SELECT G_REGISTROS FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 2")))
        Assert.True(CBool(e.Valor("SELECT G_ULT_PRESEN FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 2")))
        Assert.NotNull(alta)

        ' A new copy that is not saved, for an unknown node or a failing save (a family member
        ' with an empty mesHasta), leaves the stored presentation as it was.
        Dim nodo As String = cambiado.Replace("<periodo>2024</periodo>", "<periodo>2024</periodo><nuevoDato>x</nuevoDato>")
        Dim falla As String = cambiado.Replace("<deducciones>",
            "<cargasFamilia><cargaFamilia><tipoDoc>96</tipoDoc><nroDoc>1</nroDoc><apellido>X</apellido><fechaNac>1990-01-01</fechaNac><mesDesde>1</mesDesde><mesHasta></mesHasta><parentesco>1</parentesco></cargaFamilia></cargasFamilia><deducciones>")
        For Each texto In {nodo, falla}
            errores.Clear()
            Assert.False(e.Importar(e.Carpeta({}, Gomez, texto), True, errores))
            Assert.Single(errores)
            Assert.Equal(1, Cuenta("G4TA_PRESENTACION", 2))
            Assert.Equal(4, Cuenta("G4TA_DEDUCCION", 2))
            Assert.True(CBool(e.Valor("SELECT G_ULT_PRESEN FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 2")))
        Next
    End Sub

    <Fact>
    Public Sub Cuil_desconocido()
        Dim dir As String = e.Carpeta({Desconocido})
        Dim errores As New List(Of ErrorSiRADIG)

        Assert.False(e.Importar(dir, False, errores))

        Assert.Equal("Error al buscar personal con CUIL 20998887772", Assert.Single(errores).Mensaje)
        Assert.Equal({Desconocido}, AfipEntorno.Archivos(Path.Combine(dir, "RECHAZADOS")))
        Assert.Equal(0, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[G4TA_PRESENTACION]")))
        ' Staff who left before the year is not found either.
        Dim dir2 As String = e.Carpeta({}, "20301112220_2024_presentacion_001.xml", AfipEntorno.Leer(Desconocido).Replace("20998887772", "20301112220"))
        Assert.False(e.Importar(dir2, False, errores))
        Assert.Equal("Error al buscar personal con CUIL 20301112220", errores.Last.Mensaje)
    End Sub

    <Fact>
    Public Sub Nodos_nuevos()
        ' An unknown node nested inside a deduction is also reported, naming that parent node.
        Dim anidado As String = AfipEntorno.Leer(Gomez).Replace("<descBasica>Alquiler</descBasica>", "<descBasica>Alquiler</descBasica><otroDato>x</otroDato>")
        Dim dir As String = e.Carpeta({NodoNuevo}, Gomez, anidado)
        Dim errores As New List(Of ErrorSiRADIG)

        ' No file is saved, so Importar returns False and both files go to RECHAZADOS.
        Assert.False(e.Importar(dir, False, errores))

        Assert.Contains(errores, Function(x) x.Mensaje.StartsWith("Hay un nuevo nodo -nuevoDato- en el nodo -presentacion-"))
        Assert.Contains(errores, Function(x) x.Mensaje.StartsWith("Hay un nuevo nodo -otroDato- en el nodo -deduccion-"))
        Assert.Equal({Gomez, NodoNuevo}.OrderBy(Function(f) f), AfipEntorno.Archivos(Path.Combine(dir, "RECHAZADOS")))
        Assert.Equal(0, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[G4TA_PRESENTACION]")))
    End Sub

    <Fact>
    Public Sub Una_falla_revierte_la_presentacion()
        Assert.True(e.Importar(e.Carpeta({Gomez}), False, New List(Of ErrorSiRADIG)))

        ' Presentation 2 of the same legajo with a family member with an empty mesHasta: the save fails
        ' after the header and the marking of presentation 1.
        Dim malo As String = AfipEntorno.Leer(Gomez).Replace("<nroPresentacion>1<", "<nroPresentacion>2<").Replace("<deducciones>",
            "<cargasFamilia><cargaFamilia><tipoDoc>96</tipoDoc><nroDoc>1</nroDoc><apellido>X</apellido><fechaNac>1990-01-01</fechaNac><mesDesde>1</mesDesde><mesHasta></mesHasta><parentesco>1</parentesco></cargaFamilia></cargasFamilia><deducciones>")
        ' The file name carries sequence 2, matching the changed nroPresentacion.
        Dim nombre As String = "27234567891_2024_presentacion_002.xml"
        Dim dir As String = e.Carpeta({}, nombre, malo)
        Dim errores As New List(Of ErrorSiRADIG)

        Assert.False(e.Importar(dir, False, errores))

        Assert.Single(errores)
        Assert.Equal({nombre}, AfipEntorno.Archivos(Path.Combine(dir, "RECHAZADOS")))
        Dim pres As DataTable = e.Tabla("SELECT G_SECUENCIA, G_ULT_PRESEN FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 2")
        ' Only sequence 1 remains, still flagged as latest. The header of 2 and the marking of 1
        ' were undone together.
        Assert.Equal(1, CInt(Assert.Single(pres.Rows.Cast(Of DataRow))("G_SECUENCIA")))
        Assert.True(CBool(pres.Rows(0)("G_ULT_PRESEN")))
        ' No family rows are left from the failed save.
        Assert.Equal(0, Cuenta("G4TA_FAMILIA", 2))

        ' The same presentation 2 without the fault is saved and becomes the latest.
        Dim bueno As String = AfipEntorno.Leer(Gomez).Replace("<nroPresentacion>1<", "<nroPresentacion>2<")
        ' The corrected copy is written to a fresh folder under the same name.
        Assert.True(e.Importar(e.Carpeta({}, nombre, bueno), False, errores))
        Dim ultima As DataRow = AfipEntorno.Gan.TraerUltimasPresentaciones(2L).Rows(0)
        Assert.Equal(2, CInt(ultima("G_SECUENCIA")))
        ' Exactly one presentation of legajo 2 is flagged as latest after sequence 2 is saved.
        Assert.Equal(1, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 2 AND G_ULT_PRESEN = 1")))
    End Sub

    ''' <summary>
    ''' Disposes the helper the constructor created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        e.Dispose()
    End Sub
End Class
