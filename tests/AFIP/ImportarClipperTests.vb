Imports AFIP

''' <summary>
''' Issue 8: frmImportarClipper's buttons bring the payroll's codes, categories, staff and wage book
''' into DAZ001 and say so, or show the error.
''' </summary>
<Collection("Servidor")>
Public Class ImportarClipperTests
    ''' <summary>
    ''' Payroll-database helper from the shared server fixture, used to clear tables and count rows.
    ''' </summary>
    Private ReadOnly e As SueldosEntorno

    Public Sub New(servidor As Servidor)
        e = New SueldosEntorno(servidor)
    End Sub

    ''' <summary>
    ''' Clicks the named button and returns every message it raised, joined by line feeds. A failure
    ''' that shows a title plus error text can then be checked with one StartsWith against its first
    ''' lines.
    ''' </summary>
    Private Shared Function Clic(f As Form, boton As String) As String
        Return String.Join(vbLf, AfipEntorno.Mensajes(Sub() SueldosEntorno.Ctl(Of Button)(f, boton).PerformClick()))
    End Function

    <Fact>
    Public Sub Los_botones_informan_exito_o_error()
        ' Empties the code and wage-book tables first, so the counts below come only from these
        ' clicks. PERSONAL is not cleared here.
        e.Ejecutar("DELETE FROM [sue].[CODSUE]; DELETE FROM [sue].[CODRUB]; DELETE FROM [sue].[RUBRICA]")
        Using f As New frmImportarClipper()
            ' Show plus DoEvents lets the form's Load run before any button is clicked.
            f.Show()
            Application.DoEvents()
            Assert.Equal("Importación de códigos de rubros finalizada correctamente", Clic(f, "btnImportarCodRub"))
            Assert.Equal("Importación de códigos de sueldos finalizada correctamente", Clic(f, "btnImportarCodSue"))
            Assert.Equal("Importación de categorías finalizada correctamente", Clic(f, "btnImportarCategoria"))
            Assert.Equal("Importación de personal finalizada correctamente", Clic(f, "btnImportarPersonal"))
            Assert.Equal("Importación automática de personal habilitada correctamente", Clic(f, "btnTriggerPersonal"))
            ' Imports wages from May on. With legajos 1, 2 and 4 over two months, plus two SAC
            ' rows, that gives 3 × 2 + 2 = 8 rows.
            SueldosEntorno.Ctl(Of DateTimePicker)(f, "dtpDesde").Value = New Date(2024, 5, 1)
            Assert.Equal("Importación de sueldos finalizada correctamente", Clic(f, "btnSueldos"))
            Assert.Equal(9, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[CODRUB]")))
            Assert.Equal(13, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[CODSUE]")))
            Assert.Equal(4, CInt(e.Valor("SELECT COUNT(*) FROM [rrhh].[PERSONAL]")))
            ' May and June of legajos 1, 2 and 4, and June's SAC of 1 and 4.
            Assert.Equal(8, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[RUBRICA]")))
            Assert.Equal(7500000D, CDec(e.Valor("SELECT SUM(R_SUE_BRUTO + R_SAC_BRUTO) FROM [sue].[RUBRICA] WHERE R_LEGAJO = 4")))

            ' With the W04_RUBSAC parameter gone, the wage import fails, and the missing code's
            ' name appears on the line after the failure title.
            e.Ejecutar("DELETE FROM [dbo].[PARAMETROS] WHERE P_CAMPO = 'W04_RUBSAC'")
            Assert.StartsWith("La importación de sueldos falló" & Environment.NewLine & "Falta el código W04_RUBSAC", Clic(f, "btnSueldos"))
            ' Company 2 makes both code imports fail. Finally restores company 1 for the rest of
            ' the collection.
            WINDAZ4.GlobalVars.nEmpresa = 2
            Try
                Assert.StartsWith("La importación de códigos de rubros falló" & Environment.NewLine, Clic(f, "btnImportarCodRub"))
                Assert.StartsWith("La importación de códigos de sueldos falló" & Environment.NewLine, Clic(f, "btnImportarCodSue"))
            Finally
                WINDAZ4.GlobalVars.nEmpresa = 1
            End Try
            ' CODRUB still holds 9 rows, so the failed code import left the earlier rows in place.
            Assert.Equal(9, CInt(e.Valor("SELECT COUNT(*) FROM [sue].[CODRUB]")))
        End Using
    End Sub
End Class
