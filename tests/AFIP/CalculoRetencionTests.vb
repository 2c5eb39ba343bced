Imports System.IO
Imports System.Reflection
Imports AFIP
Imports Telerik.WinControls.UI

''' <summary>
''' Issue 8: frmCalculoRetencion (search, detail, Excel, Aceptar into frmLlevarNovedades) on the
''' payroll sample of WO001 (April to June 2024) with no declarations and W80NET's defaults.
''' </summary>
<Collection("Servidor")>
Public Class CalculoRetencionTests
    ''' <summary>
    ''' Test environment built anew for each test, since xUnit creates a fresh instance of the class
    ''' for every Fact; the Servidor fixture comes from the "Servidor" collection.
    ''' </summary>
    Private ReadOnly e As SueldosEntorno

    Public Sub New(servidor As Servidor)
        e = New SueldosEntorno(servidor)
    End Sub

    ''' <summary>
    ''' The screen shown, June 2024 chosen and Buscar clicked.
    ''' </summary>
    Private Shared Function Buscar(Optional bajas As Boolean = False) As frmCalculoRetencion
        Dim f As New frmCalculoRetencion()
        f.Show()
        ' Pumps pending messages so the freshly shown form has finished loading before its
        ' controls are set.
        Application.DoEvents()
        ' Any day in June selects the June 2024 period; the 15th is used here.
        SueldosEntorno.Ctl(Of DateTimePicker)(f, "dtpPeriodo").Value = New Date(2024, 6, 15)
        SueldosEntorno.Ctl(Of RadToggleSwitch)(f, "chkBaja").Value = bajas
        SueldosEntorno.Ctl(Of Button)(f, "btnBuscar").PerformClick()
        Return f
    End Function

    Private Shared Function Grilla(f As Form) As RadGridView
        Return SueldosEntorno.Ctl(Of RadGridView)(f, "grillaRetenciones")
    End Function

    <Fact>
    Public Sub Lista_las_retenciones_por_legajo_con_totales()
        ' Gives legajo 3 an April 2024 row of 100,000 gross. Even so, legajo 3 only appears once
        ' bajas is on.
        e.Ejecutar("INSERT INTO [sue].[RUBRICA] (R_LEGAJO, R_PERIODO, R_TIPO_SUE, R_SUE_BRUTO) VALUES (3, @p, 1, 100000)", "@p", New Date(2024, 4, 1))
        Dim f = Buscar()
        Dim dt As DataTable = CType(Grilla(f).DataSource, DataTable)
        Assert.Equal({1, 2, 4}, dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray)
        Assert.Equal("P_LEGAJO", dt.Columns(0).ColumnName)
        ' Legajo 4: gross 9,000,000 + SAC 1,500,000; contributions 1,470,000; general deductions
        ' 17,928,000 x 6 / 12; net 66,000 at 5 %; 450,000 already withheld.
        Dim r4 As DataRow = dt.Select("P_LEGAJO = 4")(0)
        ' Traced for legajo 4: gross 9,000,000 + 1,500,000 = 10,500,000; deductions 17,928,000 × 6
        ' / 12 = 8,964,000; net 10,500,000 − 1,470,000 − 8,964,000 = 66,000; tax 5 % = 3,300; to
        ' withhold 3,300 − 450,000 = −446,700.
        Assert.Equal({10500000D, 1470000D, 8964000D, 66000D, 3300D, 450000D, -446700D},
                     {"A_GAN_BRUTA", "A_APORTES", "A_DEDUCCIONES", "A_GAN_NETA", "A_IMPUESTO", "A_RETENIDO", "A_RETENER"}.Select(Function(c) CDec(r4(c))).ToArray)
        ' Legajo 1: overtime 100 % and 50 %, travel up to 1,732 a month; net 3,115,608 in the last bracket.
        Assert.Equal(340462.8D, CDec(dt.Select("P_LEGAJO = 1")(0)("A_RETENER")))
        Assert.Equal(0D, CDec(dt.Select("P_LEGAJO = 2")(0)("A_RETENER")))
        ' The grid's last row is the totals row.
        Dim total As DataGridViewRow = SueldosEntorno.Filas(Grilla(f)).Rows.Cast(Of DataGridViewRow).Last
        ' The totals row holds 340,462.8 + 0 − 446,700 = −106,237.2, formatted with N2 in the
        ' current culture, as the grid shows it.
        Assert.Contains(String.Format("{0:N2}", -106237.2D), total.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue)))
        f.Dispose()

        f = Buscar(True)
        Assert.Equal({1, 2, 3, 4}, CType(Grilla(f).DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub Doble_click_abre_el_detalle_del_legajo()
        Dim f = Buscar()
        Dim dgv As DataGridView = SueldosEntorno.Filas(Grilla(f))
        ' Cell (0, 0) is legajo 1's first cell. The click point is 2 pixels inside it so that it
        ' lands on the row and not on its border.
        Dim celda As Drawing.Rectangle = dgv.GetCellDisplayRectangle(0, 0, False)
        Dim nombre As String = Nothing, filas As DataTable = Nothing
        ' The grid's private Grid_MouseDoubleClick handler is called through reflection with a
        ' two-click left-button event, in place of a real double click.
        Assert.True(SueldosEntorno.Dialogo(
            Sub() Grilla(f).GetType.GetMethod("Grid_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grilla(f), {dgv, New MouseEventArgs(MouseButtons.Left, 2, celda.X + 2, celda.Y + 2, 0)}),
            Function(d)
                ' Any other window that opens is left to the helper, and only the detail form is
                ' read and closed.
                If TypeOf d IsNot frmDetalleSueldo Then Return False
                nombre = SueldosEntorno.Ctl(Of Label)(d, "lblLegajo").Text & " " & SueldosEntorno.Ctl(Of Label)(d, "lblNombre").Text
                filas = CType(SueldosEntorno.Ctl(Of RadGridView)(d, "grillaDatos").DataSource, DataTable)
                d.Close()
                Return True
            End Function))
        Assert.Equal("1 PEREZ JUAN", nombre)
        Assert.Equal(4, filas.Rows.Count)
        ' Summed over the four rows of legajo 1's detail, gross plus SAC comes to 14,000,000.
        Assert.Equal(14000000D, filas.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("R_SUE_BRUTO")) + CDec(r("R_SAC_BRUTO"))))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub Aceptar_lleva_las_retenciones_como_novedades()
        Dim f = Buscar()
        ' One-element array, so the helper can hand back the title of frmLlevarNovedades once it
        ' finishes.
        Dim titulo(0) As String
        Assert.True(SueldosEntorno.Dialogo(Sub() SueldosEntorno.Ctl(Of Button)(f, "btnAceptar").PerformClick(), SueldosEntorno.AlTerminar("frmLlevarNovedades", titulo)))
        f.Dispose()
        Assert.Equal("Carga finalizada", titulo(0))
        Dim nov As DataTable = e.Tabla("SELECT N_LEGAJO, N_PERIODO, N_TIPO, N_CODIGO, N_IMPORTE, N_FEC_IMPUTA, N_ORIGEN FROM [WO001].[dbo].[NOVEDADES] ORDER BY N_LEGAJO")
        ' Legajo 2, whose amount to withhold is 0, gets no novelty. Only legajos 1 and 4 are
        ' written.
        Assert.Equal({1, 4}, nov.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray)
        ' The novelty's period is July 2024, the month after the one searched. Its imputation date
        ' stays June 2024, and its origin is W80NET.
        Assert.Equal({"2024-07-01", "L", "700", "2024-06-01", "W80NET"},
                     {CDate(nov.Rows(0)(1)).ToString("yyyy-MM-dd"), CStr(nov.Rows(0)(2)), CStr(nov.Rows(0)(3)), CDate(nov.Rows(0)(5)).ToString("yyyy-MM-dd"), CStr(nov.Rows(0)(6))})
        Assert.Equal(340462.8D, CDec(nov.Rows(0)(4)))
        Assert.Equal(-446700D, CDec(nov.Rows(1)(4)))
    End Sub

    <Fact>
    Public Sub Aceptar_sin_codigo_de_ganancias_informa_el_error()
        ' Removes the Ganancias concept code, so that carrying the retentions over has to fail.
        e.Ejecutar("DELETE FROM [dbo].[PARAMETROS] WHERE P_GRUPO = 'W04NET' AND P_CAMPO = 'W04_CODGAN'")
        ' As at the program's start: no earlier failure of the parameters' object.
        SueldosEntorno.Principal(Of WINDAZ4.ParametrosLogica)("oPam").MessageError = String.Empty
        Dim f = Buscar()
        Dim titulo(0) As String
        Assert.True(SueldosEntorno.Dialogo(Sub() SueldosEntorno.Ctl(Of Button)(f, "btnAceptar").PerformClick(), SueldosEntorno.AlTerminar("frmLlevarNovedades", titulo)))
        f.Dispose()
        Assert.False(String.IsNullOrEmpty(titulo(0)))
        Assert.NotEqual("Carga finalizada", titulo(0))
        ' The failure leaves NOVEDADES empty, so no partial load is written.
        Assert.Equal(0, CInt(e.Valor("SELECT COUNT(*) FROM [WO001].[dbo].[NOVEDADES]")))
    End Sub

    <Fact>
    Public Sub Excel_escribe_el_archivo()
        Dim f = Buscar()
        ' A unique temporary name, so that runs do not collide. The file is deleted at the end.
        Dim archivo As String = Path.Combine(Path.GetTempPath(), "retenciones-" & Guid.NewGuid.ToString("N") & ".xls")
        Assert.True(SueldosEntorno.Dialogo(
            Sub()
                Try
                    ' PictureBox has no PerformClick, so its protected OnClick is invoked through
                    ' reflection.
                    GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(SueldosEntorno.Ctl(Of PictureBox)(f, "picExcel"), {EventArgs.Empty})
                Catch ex As TargetInvocationException When TypeOf ex.InnerException Is ComponentModel.Win32Exception
                    ' Process.Start opening the file: no program for it here.
                End Try
            End Sub,
            Function(d)
                ' Only the internal form of the save dialog is handled. Its owning FileDialog is
                ' reached through private fields, the file name is typed in, and Save is pressed.
                If d.GetType.Name <> "DialogForm" Then Return False
                Dim dialogo As Object = GetType(CommonDialog).Assembly.GetType("System.Windows.Forms.CommonDialog+DialogForm").GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d)
                Dim campo = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogo)
                CType(campo("fileNameComboBox"), ComboBox).Text = archivo
                CType(campo("openSaveButton"), Button).PerformClick()
                Return True
            End Function))
        f.Dispose()
        ' The file must exist by now, since the save completed inside the dialog step.
        Dim texto As String = File.ReadAllText(archivo)
        Assert.Contains("Worksheet", texto)
        Assert.Contains("Retenciones 06", texto)
        Assert.Contains("DIAZ", texto)
        File.Delete(archivo)
    End Sub
End Class
