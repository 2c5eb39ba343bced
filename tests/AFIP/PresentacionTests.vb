Imports System.Reflection
Imports AFIP

''' <summary>
''' Issue 7: frmPresentacion and its panels, driven through the screen's own controls.
''' </summary>
<Collection("Servidor")>
Public Class PresentacionTests
    Implements IDisposable
    ''' <summary>
    ''' Per-test helper over the AFIP tables; disposed in Dispose.
    ''' </summary>
    Private ReadOnly e As AfipEntorno
    ''' <summary>
    ''' The current year, because manual presentations made through the screen are dated today.
    ''' </summary>
    Private ReadOnly anio As Integer = Date.Today.Year

    Public Sub New(servidor As Servidor)
        e = New AfipEntorno(servidor)
    End Sub

    ''' <summary>
    ''' Finds a control by name anywhere on the form, skipping controls whose parent is a PanelBase,
    ''' so names repeated inside panels do not count. Single throws if zero or several remain.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, nombre As String) As T
        Return CType(f.Controls.Find(nombre, True).Single(Function(c) Not TypeOf c.Parent Is PanelBase), T)
    End Function

    ''' <summary>
    ''' The panels placed directly on the tab page, in the order of its control collection.
    ''' </summary>
    Private Shared Function Paneles(Of T As Control)(f As Form, tab As String) As T()
        Return Ctl(Of TabPage)(f, tab).Controls.OfType(Of T).ToArray
    End Function

    ''' <summary>
    ''' A blank screen with legajo typed in and left, as a user loads a manual presentation.
    ''' </summary>
    Private Shared Function Nueva(legajo As Integer) As frmPresentacion
        ' Invoking the protected OnLeave raises Leave on the box as if the user tabbed out. That
        ' is when the screen loads the legajo's data, checked later through txtApellido and
        ' comboProvincia.
        Dim f As New frmPresentacion()
        f.Show()
        Dim txt As TextBox = Ctl(Of TextBox)(f, "txtLegajo")
        txt.Text = legajo.ToString
        GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(txt, {EventArgs.Empty})
        Return f
    End Function

    ''' <summary>
    ''' Selects the tab before clicking its add button. The newly added panel is taken to be the
    ''' last one on the page.
    ''' </summary>
    Private Shared Function Agregar(Of T As Control)(f As Form, tab As String, boton As String) As T
        Ctl(Of TabControl)(f, "tabPresentacion").SelectedTab = Ctl(Of TabPage)(f, tab)
        Ctl(Of Button)(f, boton).PerformClick()
        Return Paneles(Of T)(f, tab).Last
    End Function

    ''' <summary>
    ''' Clicks Aceptar and returns every message it raised. Tests compare the list, either with one
    ''' success text or with a single error.
    ''' </summary>
    Private Shared Function Aceptar(f As Form) As List(Of String)
        Return AfipEntorno.Mensajes(Sub() Ctl(Of Button)(f, "btnAceptar").PerformClick())
    End Function

    ''' <summary>
    ''' Seeds a manual presentation: sequence 1, dated 20 days ago, not from SiRADIG and flagged as
    ''' the latest. A new manual one for the same legajo then becomes sequence 2 and clears that
    ''' flag.
    ''' </summary>
    Private Sub PresentacionManual(legajo As Integer)
        e.Ejecutar("INSERT INTO [sue].[G4TA_PRESENTACION] (P_LEGAJO, G_ANIO, G_SECUENCIA, G_FEC_PRESEN, G_APELLIDO, G_NOMBRE, G_REGISTROS, G_SIRADIG, G_ULT_PRESEN, G_FEC_ALTA) " &
                   "VALUES (@legajo, @anio, 1, @fecha, 'DIAZ', 'MARIA', 0, 0, 1, @fecha)", "@legajo", legajo, "@anio", anio, "@fecha", Date.Today.AddDays(-20))
    End Sub

    <Fact>
    Public Sub Abre_una_presentacion_importada()
        ' Imports one fixture file, so legajo 1 has a full SiRADIG presentation to open.
        Assert.True(e.Importar(e.Carpeta({"20123456786_2024_presentacion_001.xml"}), False, New List(Of ErrorSiRADIG)))

        ' As frmSiRADIG's grid opens it: constructor, then shown.
        Dim f As New frmPresentacion(1, 2024, 1, New Date(2024, 3, 15))
        f.Show()
        Application.DoEvents()

        Assert.Equal("PEREZ", Ctl(Of TextBox)(f, "txtApellido").Text)
        Assert.Equal("JUAN", Ctl(Of TextBox)(f, "txtNombre").Text)
        Assert.Equal("20123456786", Ctl(Of TextBox)(f, "txtDocumento").Text)
        Assert.Equal(86, CInt(Ctl(Of ComboBox)(f, "comboTipoDoc").SelectedValue))
        Assert.Equal("1234", Ctl(Of TextBox)(f, "txtNro").Text)
        Assert.Equal("A", Ctl(Of TextBox)(f, "txtDpto").Text)
        Assert.Equal("1043", Ctl(Of TextBox)(f, "txtCodPos").Text)
        Assert.Equal("CABA", Ctl(Of TextBox)(f, "txtLocalidad").Text)

        Dim fam = Paneles(Of PanelFamiliar)(f, "tabFamilia")
        ' Family panels come in stored order, so indexes 0 and 1 line up with the parentesco texts
        ' checked below.
        Assert.Equal({"GARCIA", "PEREZ"}, fam.Select(Function(p) p.GetApellido))
        Assert.Equal("25111222", fam(0).GetDocumento)
        Assert.Equal(New Date(2024, 1, 10), fam(1).GetFecha.Date)
        Assert.Equal(50S, fam(1).GetPorcentaje)
        Assert.Equal({"Cónyuge", "Hijo/a menor de 18 años"}, fam.Select(Function(p) p.Controls("comboParentesco").Text))

        Dim liq = Paneles(Of PanelLiquidacion)(f, "tabOtremp")
        Assert.Equal(2, liq.Length)
        Assert.Equal("30700000016", liq(0).GetCuitEmpleador)
        Assert.Equal("OTRA SA", liq(0).GetNombreEmpleador)
        Assert.Equal(10100.25D, liq(0).GetBrutoPercibido)
        Assert.Equal(450D, liq(1).GetRetGanancia)

        Dim ded = Paneles(Of PanelDeduccion)(f, "tabDeducciones")
        Assert.Equal({1000.5D, 1000.5D, 1000.5D, 700D}, ded.Select(Function(p) p.GetMonto))
        Assert.Equal("PREPAGA SA", ded(0).GetDenominacion)
        Assert.Equal("Cuotas médico asistenciales", ded(0).Controls("comboTipo").Text)
        Assert.Equal("Gastos", ded(3).GetDescAdicional)

        Dim aj As PanelAjuste = Assert.Single(Paneles(Of PanelAjuste)(f, "tabAjustes"))
        Assert.Equal("20123456786", aj.GetCuit)
        Assert.Equal(250.75D, aj.GetMonto)

        Assert.Equal(3S, Assert.Single(Paneles(Of PanelAdicional)(f, "tabAdicionales")).GetAdiconal)
        ' An imported presentation opens read-only: its Aceptar button stays disabled.
        Assert.False(Ctl(Of Button)(f, "btnAceptar").Enabled)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub Guarda_una_presentacion_manual()
        PresentacionManual(4)
        Dim f As frmPresentacion = Nueva(4)
        Assert.Equal("DIAZ", Ctl(Of TextBox)(f, "txtApellido").Text)
        ' Province 3 comes from the legajo's data loaded on Leave, not from anything typed.
        Assert.Equal(3, CInt(Ctl(Of ComboBox)(f, "comboProvincia").SelectedValue))

        Dim fam As PanelFamiliar = Agregar(Of PanelFamiliar)(f, "tabFamilia", "btnAgregarFamilia")
        fam.SetTipoDoc(96)
        fam.SetDocumento("45111222")
        fam.SetApellido("DIAZ")
        fam.SetNombre("SOFIA")
        fam.SetParentesco(3)
        fam.SetPorcentaje(100)
        Dim ded As PanelDeduccion = Agregar(Of PanelDeduccion)(f, "tabDeducciones", "btnAgregarDeduccion")
        ded.SetTipoDoc(80)
        ded.SetDocumento("30500000029")
        ded.SetTipo(1)
        ded.SetMes(3)
        ded.SetDenominacion("PREPAGA SA")
        ded.SetDescBasica("Cuota")
        ' The amount is typed with a decimal comma, "1500,50", and is stored as 1500.5.
        ded.SetMonto("1500,50")

        ' The screen must report success with exactly one message.
        Assert.Equal({"Presentación cargada con éxito"}, Aceptar(f))
        f.Dispose()

        Dim pres As DataTable = e.Tabla("SELECT G_SECUENCIA, G_ULT_PRESEN, G_SIRADIG, G_REGISTROS, G_CUIL FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 4 ORDER BY G_SECUENCIA")
        Assert.Equal(2, pres.Rows.Count)
        Assert.False(CBool(pres.Rows(0)("G_ULT_PRESEN")))
        Assert.True(CBool(pres.Rows(1)("G_ULT_PRESEN")))
        Assert.False(CBool(pres.Rows(1)("G_SIRADIG")))
        ' Two detail rows were added: one family member and one deduction.
        Assert.Equal(2, CInt(pres.Rows(1)("G_REGISTROS")))
        ' The CUIL is not typed; it is filled from the legajo's staff data.
        Assert.Equal("27354445552", pres.Rows(1)("G_CUIL"))
        Assert.Equal(3, CInt(e.Valor("SELECT P_PCIA FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 4 AND G_SECUENCIA = 2")))
        Dim famRow As DataRow = e.Tabla("SELECT * FROM [sue].[G4TA_FAMILIA] WHERE P_LEGAJO = 4 AND G_SECUENCIA = 2").Rows(0)
        Assert.Equal("SOFIA", famRow("F_NOMBRE"))
        ' No end date was set on the family member, so it is saved as the last day of the current
        ' year.
        Assert.Equal(New Date(anio, 12, 31), CDate(famRow("F_FEC_HASTA")))
        Dim dedRow As DataRow = e.Tabla("SELECT * FROM [sue].[G4TA_DEDUCCION] WHERE P_LEGAJO = 4 AND G_SECUENCIA = 2").Rows(0)
        Assert.Equal(1500.5D, CDec(dedRow("D_MONTO")))
        Assert.Equal(3, CInt(dedRow("D_MES")))

        ' frmSiRADIG's grid lists it.
        Dim s As New frmSiRADIG
        s.Show()
        Application.DoEvents()
        ' Reads the grid's DataTable source and takes legajo 4's single row. The form is disposed
        ' before the checks, which use only the copied row.
        Dim grilla As DataRow = CType(Ctl(Of Telerik.WinControls.UI.RadGridView)(s, "grillaPresentaciones").DataSource, DataTable).Select("P_LEGAJO = 4").Single
        s.Dispose()
        Assert.Equal(2, CInt(grilla("G_SECUENCIA")))
        Assert.Equal(Date.Today, CDate(grilla("G_FEC_PRESEN")))
        Assert.False(CBool(grilla("G_SIRADIG")))
    End Sub

    <Fact>
    Public Sub Error_al_grabar_la_cabecera_deja_la_pantalla_abierta()
        ' Legajo 4's only presentation this year is number 2, of today, so the new one takes number
        ' 2 too and its header clashes with it.
        e.Ejecutar("INSERT INTO [sue].[G4TA_PRESENTACION] (P_LEGAJO, G_ANIO, G_SECUENCIA, G_FEC_PRESEN, G_APELLIDO, G_NOMBRE, G_REGISTROS, G_SIRADIG, G_ULT_PRESEN, G_FEC_ALTA) " &
                   "VALUES (4, @anio, 2, @fecha, 'DIAZ', 'MARIA', 0, 0, 1, @fecha)", "@anio", anio, "@fecha", Date.Today)
        Dim f As frmPresentacion = Nueva(4)
        ' The header save fails with a single message.
        Assert.Single(Aceptar(f))
        ' None keeps a modally shown form open with what was typed.
        Assert.Equal(DialogResult.None, f.DialogResult)
        ' The existing row keeps its latest flag, so the failed save left the earlier marking
        ' unchanged.
        Assert.True(CBool(e.Valor("SELECT G_ULT_PRESEN FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 4")))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub Presentacion_inexistente_avisa_y_no_se_muestra()
        Dim f As frmPresentacion = Nothing
        ' The constructor itself must raise the "not found" message when legajo 9 has no such
        ' presentation.
        Assert.Equal({"La presentación solicitada no se encuentra en el sistema"},
                     AfipEntorno.Mensajes(Sub() f = New frmPresentacion(9, 2024, 1, New Date(2024, 3, 15))))
        ' As frmSiRADIG's grid opens it: shown modally right after the constructor. It must close
        ' on its own; one still open after two seconds is closed here and fails the test.
        Dim reloj As Stopwatch = Stopwatch.StartNew()
        ' Dialogo is expected to return False here, meaning the predicate never had to close the
        ' form: it closed by itself before the two seconds passed.
        Assert.False(SueldosEntorno.Dialogo(Sub() f.ShowDialog(),
                                            Function(d)
                                                If d IsNot f OrElse reloj.ElapsedMilliseconds < 2000 Then Return False
                                                d.Close()
                                                Return True
                                            End Function))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub Rechaza_si_la_ultima_es_de_SiRADIG()
        ' Legajo 1's latest presentation now comes from SiRADIG, so a manual one must be refused.
        Assert.True(e.Importar(e.Carpeta({"20123456786_2024_presentacion_001.xml"}), False, New List(Of ErrorSiRADIG)))
        Dim f As frmPresentacion = Nueva(1)

        Assert.Equal({"No se puede cargar presentación manual porque el legajo tiene una presentación cargada por SiRADIG"}, Aceptar(f))
        f.Dispose()
        ' Still one presentation, so the refusal saved nothing.
        Assert.Equal(1, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[G4TA_PRESENTACION] WHERE P_LEGAJO = 1")))
    End Sub

    <Fact>
    Public Sub Rechaza_un_familiar_incompleto()
        Dim f As frmPresentacion = Nueva(4)
        Dim fam As PanelFamiliar = Agregar(Of PanelFamiliar)(f, "tabFamilia", "btnAgregarFamilia")
        ' Only the surname is filled, which leaves the family member incomplete.
        fam.SetApellido("DIAZ")

        Assert.Equal({"Debe completar el familiar ingresado"}, Aceptar(f))
        f.Dispose()
        ' Zero presentations: validation stops the save before any header is written.
        Assert.Equal(0, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[G4TA_PRESENTACION]")))
    End Sub

    <Fact>
    Public Sub Ajuste_con_CUIT_erroneo_y_adicional()
        Dim f As frmPresentacion = Nueva(4)
        Dim aj As PanelAjuste = Agregar(Of PanelAjuste)(f, "tabAjustes", "btnAgregarAjuste")
        ' A CUIT the screen treats as invalid, so the adjustment counts as incomplete.
        aj.SetCuit("20123456780")
        aj.SetTipo(2)
        aj.SetDescBasica("Reintegro")
        aj.SetMonto("100,25")

        Assert.Equal({"Debe completar el ajuste ingresado"}, Aceptar(f))
        Assert.Equal(0, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[G4TA_PRESENTACION]")))

        ' With a valid CUIT and an additional data item (SAC exemption 2022) it is saved.
        aj.SetCuit("30700000016")
        Dim ad As PanelAdicional = Agregar(Of PanelAdicional)(f, "tabAdicionales", "btnAgregarAdicional")
        ad.SetAdicional(2)
        Assert.Equal({"Presentación cargada con éxito"}, Aceptar(f))
        f.Dispose()

        Dim ajRow As DataRow = e.Tabla("SELECT * FROM [sue].[G4TA_AJUSTE] WHERE P_LEGAJO = 4").Rows(0)
        Assert.Equal("30700000016", ajRow("P_CUITAJUSTE"))
        Assert.Equal(2, CInt(ajRow("A_AJUSTE")))
        Assert.Equal(100.25D, CDec(ajRow("P_MONTO")))
        Assert.Equal(2022, CInt(e.Valor("SELECT A_ANIO FROM [sue].[G4TA_EXENTOSSAC] WHERE P_LEGAJO = 4")))
        ' The additional's code is read back for legajo 4, the current year, sequence 1, dated
        ' today.
        Assert.Equal(2, CInt(AfipEntorno.Gan.BuscarAdicional(4, CShort(anio), 1, Date.Today).Rows(0)("A_ADICIONAL_COD")))
    End Sub

    ''' <summary>
    ''' Disposes the helper the constructor created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        e.Dispose()
    End Sub
End Class
