Imports AFIP

''' <summary>
''' Issue 8: frmExportarClipper (frmSiRADIG's Llevar) writes the family and deductions of each
''' legajo's latest presentation into the payroll database's Mediator tables.
''' </summary>
<Collection("Servidor")>
Public Class ExportarMediatorTests
    ''' <summary>
    ''' Per-test helper over the payroll database, built from the shared server fixture; the test
    ''' uses it to run raw SQL and to read tables back.
    ''' </summary>
    Private ReadOnly e As SueldosEntorno

    Public Sub New(servidor As Servidor)
        e = New SueldosEntorno(servidor)
    End Sub

    ''' <summary>
    ''' Opens the export screen modally through SueldosEntorno.Dialogo, which must return True. The
    ''' one-slot array is handed to AlTerminar and its slot is returned afterwards, and callers
    ''' compare that string with the screen's closing message.
    ''' </summary>
    Private Shared Function Exportar() As String
        Dim titulo(0) As String
        Using f As New frmExportarClipper()
            Assert.True(SueldosEntorno.Dialogo(Sub() f.ShowDialog(), SueldosEntorno.AlTerminar("frmExportarClipper", titulo)))
        End Using
        Return titulo(0)
    End Function

    <Fact>
    Public Sub Exporta_familia_y_deducciones_de_la_ultima_presentacion()
        Dim g = AfipEntorno.Gan
        ' Saves two presentations for legajo 1 in the same year. Each one differs by its sequence:
        ' the day of its date, the last digit of the family document, and the deduction amount
        ' (1000 × sec). This lets the checks below tell which one was exported.
        For Each sec As Short In {1, 2}
            Dim fecha As New Date(2024, 3, sec)
            ' Earlier presentations are marked before each save, so sequence 2 ends as the latest
            ' one, which is the one the export must pick.
            Assert.True(g.MarcarPresentacionesAnteriores(1, sec, 2024, Nothing), g.MessageError)
            Assert.True(g.GrabarPresentacion(1, 2024, sec, fecha, 86, "20123456786", "PEREZ", "JUAN", 1, "1043", "CABA", "CORRIENTES", "1234", Nothing, Nothing, 0, True, True, Nothing), g.MessageError)
            Assert.True(g.GrabarFamiliar(1, 2024, sec, fecha, "4011122" & sec, 96, "PEREZ", "LUCIA", New Date(2024, 1, 1), New Date(2024, 12, 31), 3, 100, True, True, Nothing), g.MessageError)
            For mes As Short = 4 To 5
                Assert.True(g.GrabarDeduccion(1, 2024, sec, fecha, mes, 80, "30500010912", 1, "OSDE", "Cuota médico asistencial", Nothing, 1000D * sec, True, True, Nothing), g.MessageError)
            Next
        Next
        e.Ejecutar("INSERT INTO [WO001].[dbo].[MEDIATOR_FAMILIA] (P_LEGAJO, G_ANIO, F_APELLIDO) VALUES (9, 2023, 'VIEJO')")

        Assert.Equal("Exportación finalizada", Exportar())
        Dim fam As DataTable = e.Tabla("SELECT P_LEGAJO, G_ANIO, F_NRO_DOC, P_PARENTESCO, F_PORC_DEDUCCION FROM [WO001].[dbo].[MEDIATOR_FAMILIA]")
        ' The document "40111222" is "4011122" & 2, so the one family row comes from sequence 2,
        ' not sequence 1.
        Assert.Equal("1 2024 40111222 3 100", String.Join(" ", fam.Rows.Cast(Of DataRow).Single.ItemArray))
        Dim ded As DataTable = e.Tabla("SELECT D_MES, D_DEDUCCION, D_MONTO FROM [WO001].[dbo].[MEDIATOR_DEDUCCIONES] WHERE P_LEGAJO = 1 AND G_ANIO = 2024 ORDER BY D_MES")
        ' Both sequences saved months 4 and 5. Only two rows remain, each worth 1000 × 2 = 2000,
        ' so sequence 1's rows of 1000 were not exported.
        Assert.Equal({4, 5}, ded.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray)
        Assert.All(ded.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(2000D, CDec(r("D_MONTO"))))

        ' Company 2 has no payroll database: the screen shows the error and nothing is kept.
        WINDAZ4.GlobalVars.nEmpresa = 2
        ' Finally puts company 1 back, so later tests in the shared collection do not run against
        ' company 2.
        Try
            Assert.StartsWith("Error al intentar exportar datos de Familia", Exportar())
        Finally
            WINDAZ4.GlobalVars.nEmpresa = 1
        End Try
    End Sub
End Class
