''' <summary>
''' Updater.exe run as a new user would, against a fresh local server each test.
''' </summary>
<Collection("Updater")>
Public Class UpdaterTests
    ''' <summary>
    ''' Returns the first column of the first row; a query that returns no rows throws at Rows(0)
    ''' instead of yielding Nothing.
    ''' </summary>
    Private Function Valor(local As UpdaterLocal, base As String, sql As String) As Object
        Return local.Tabla(base, sql).Rows(0)(0)
    End Function

    <Fact>
    Public Sub Opciones()
        Using local As New UpdaterLocal
            Assert.Equal(0, local.Correr("-h"))
            Assert.Equal(30, local.Correr("-x"))
            Assert.Equal(255, local.Correr("-daz"))
        End Using
    End Sub

    <Fact>
    Public Sub Primera_corrida_crea_DAZ000()
        Using local As New UpdaterLocal
            ' The first run on freshly seeded databases must fill DAZ000 with the in-progress flag
            ' back at N, 24 provinces, the W80_AFIP system, one program row, 4383 date rows and
            ' the daz user, whose stored password is read through Miscelaneas.DecodificaPswd.
            Assert.Equal(0, local.Correr(""))
            Assert.Equal("N", Valor(local, "DAZ000", "SELECT P_VALOR FROM PARAMETROS WHERE P_CAMPO = 'ACTUALIZACION_EN_CURSO'"))
            Assert.Equal(24, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM TA_PCIAS")))
            Assert.Equal(1, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM TA_SIS WHERE S_SISTEMA = 'W80_AFIP'")))
            Assert.Equal(1, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM TA_PRG")))
            Assert.Equal(4383, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM TA_FECHAS")))
            Assert.Equal("<DEFAULT_PASSWORD>", New WINDAZ4.Miscelaneas().DecodificaPswd(CStr(Valor(local, "DAZ000", "SELECT U_CLAVE FROM TA_USR WHERE U_NOMBRE = 'daz'"))))
        End Using
    End Sub

    <Fact>
    Public Sub Empresa_actualiza_sus_bases()
        Using local As New UpdaterLocal
            Assert.Equal(0, local.Correr(""))
            ' The second run is answered "N" on standard input and ends with 255. Correr closes
            ' stdin after writing, so a prompt cannot wait forever.
            Assert.Equal(255, local.Correr("", "N" & vbLf))
            ' The company is added only after the first run, because AgregarEmpresa writes into
            ' DAZ000's EMPRESAS. The next run then updates DAZ001, CO001 and WO001; each is
            ' checked through one marker.
            local.AgregarEmpresa(1)
            Assert.Equal(0, local.Correr(""))
            Assert.Equal("N", Valor(local, "DAZ001", "SELECT P_VALOR FROM PARAMETROS WHERE P_CAMPO = 'ACTUALIZACION_EN_CURSO'"))
            Assert.Equal(1, CInt(Valor(local, "CO001", "SELECT COUNT(*) FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_NAME = 'DAZ_CO_EMPRESA'")))
            Assert.Equal(1, CInt(Valor(local, "WO001", "SELECT COUNT(*) FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_NAME = 'DAZ_PERIODO'")))
        End Using
    End Sub

    <Fact>
    Public Sub Tercera_corrida_no_cambia_nada()
        Using local As New UpdaterLocal
            local.Correr("")
            local.AgregarEmpresa(1)
            local.Correr("")
            ' Counts the log before the third run. The run must append at least one row, and every
            ' appended row must have an empty L_SCRIPT.
            Dim antes As Integer = CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM UPDATES_LOG"))
            Assert.Equal(0, local.Correr(""))
            Dim scripts As DataTable = local.Tabla("DAZ000", "SELECT L_SCRIPT FROM UPDATES_LOG")
            Assert.True(scripts.Rows.Count > antes)
            Assert.All(scripts.Rows.Cast(Of DataRow).Skip(antes), Sub(r) Assert.Equal("", CStr(r(0))))
        End Using
    End Sub

    <Fact>
    Public Sub Solo0_no_toca_las_empresas()
        Using local As New UpdaterLocal
            local.Correr("")
            local.AgregarEmpresa(1)
            ' With -solo0 only DAZ000 is handled, so the new company's DAZ001 still has no tables.
            Assert.Equal(0, local.Correr("-solo0"))
            Assert.Equal(0, local.Tabla("DAZ001", "SELECT * FROM INFORMATION_SCHEMA.TABLES").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Daz_solo_actualiza_esa_empresa()
        Using local As New UpdaterLocal
            local.Correr("")
            local.AgregarEmpresa(1)
            ' -daz 1 updates DAZ001 and leaves CO001 without routines.
            Assert.Equal(0, local.Correr("-daz 1"))
            Assert.Equal("N", Valor(local, "DAZ001", "SELECT P_VALOR FROM PARAMETROS WHERE P_CAMPO = 'ACTUALIZACION_EN_CURSO'"))
            Assert.Equal(0, local.Tabla("CO001", "SELECT * FROM INFORMATION_SCHEMA.ROUTINES").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Base_obligatoria_faltante()
        Using local As New UpdaterLocal
            local.Correr("")
            local.AgregarEmpresa(1)
            ' With company 2 also registered, the run ends with 12. DAZ001 gains no tables, and
            ' DAZ000's flag is still set back to N.
            local.AgregarEmpresa(2)
            Assert.Equal(12, local.Correr(""))
            Assert.Equal(0, local.Tabla("DAZ001", "SELECT * FROM INFORMATION_SCHEMA.TABLES").Rows.Count)
            Assert.Equal("N", Valor(local, "DAZ000", "SELECT P_VALOR FROM PARAMETROS WHERE P_CAMPO = 'ACTUALIZACION_EN_CURSO'"))
        End Using
    End Sub

    <Fact>
    Public Sub Base_opcional_fallida_no_deshace_las_demas()
        Using local As New UpdaterLocal
            local.Correr("")
            local.AgregarEmpresa(1)
            ' A table is created under the name of the routine that CO001's update adds. The run
            ' still exits 0, DAZ001 and WO001 keep their updates, CO001 gets no routines, and
            ' CO001's log row has L_CORRECTO false.
            local.Ejecutar("CO001", "CREATE TABLE [dbo].[DAZ_CO_EMPRESA] ([A] INT)")
            Assert.Equal(0, local.Correr(""))
            Assert.NotEqual(0, local.Tabla("DAZ001", "SELECT * FROM INFORMATION_SCHEMA.TABLES").Rows.Count)
            Assert.Equal(0, local.Tabla("CO001", "SELECT * FROM INFORMATION_SCHEMA.ROUTINES").Rows.Count)
            Assert.Equal(1, CInt(Valor(local, "WO001", "SELECT COUNT(*) FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_NAME = 'DAZ_PERIODO'")))
            Assert.False(CBool(Valor(local, "DAZ000", "SELECT L_CORRECTO FROM UPDATES_LOG WHERE L_BASE = 'CO001'")))
        End Using
    End Sub

    <Fact>
    Public Sub Parametros_solo_se_agregan()
        Using local As New UpdaterLocal
            local.Correr("")
            ' Three local edits are made: a changed description, a deleted ES_SERVER_SUBE row and
            ' an extra PROPIO row. The -solo0 run must keep the description, add ES_SERVER_SUBE
            ' back and leave PROPIO in place.
            local.Ejecutar("DAZ000", "UPDATE PARAMETROS SET P_DESCRIPCION = 'local' WHERE P_CAMPO = 'ES_SERVER_UNIFICADO'; " &
                           "DELETE FROM PARAMETROS WHERE P_CAMPO = 'ES_SERVER_SUBE'; INSERT INTO PARAMETROS VALUES ('LOCAL', 'PROPIO', 'S', 'local', 'C')")
            Assert.Equal(0, local.Correr("-solo0"))
            Assert.Equal("local", Valor(local, "DAZ000", "SELECT P_DESCRIPCION FROM PARAMETROS WHERE P_CAMPO = 'ES_SERVER_UNIFICADO'"))
            Assert.Equal(1, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM PARAMETROS WHERE P_CAMPO = 'ES_SERVER_SUBE'")))
            Assert.Equal(1, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM PARAMETROS WHERE P_CAMPO = 'PROPIO'")))
        End Using
    End Sub

    <Fact>
    Public Sub Sistemas_solo_se_agregan()
        Using local As New UpdaterLocal
            local.Correr("")
            ' The same rule holds for TA_SIS. The edited description survives and W99_LOCAL stays
            ' next to W80_AFIP, so the count is 2.
            local.Ejecutar("DAZ000", "UPDATE TA_SIS SET S_DESCRIPCION = 'local'; INSERT INTO TA_SIS VALUES ('W99_LOCAL', 'local')")
            Assert.Equal(0, local.Correr("-solo0"))
            Assert.Equal("local", Valor(local, "DAZ000", "SELECT S_DESCRIPCION FROM TA_SIS WHERE S_SISTEMA = 'W80_AFIP'"))
            Assert.Equal(2, CInt(Valor(local, "DAZ000", "SELECT COUNT(*) FROM TA_SIS")))
        End Using
    End Sub

    <Fact>
    Public Sub Server_SUBE_llena_las_tablas_SUBE_de_DAZ000()
        ' Provider 7 is written directly into UPDATE_SUBEXXX on the shared update server that
        ' UpdaterEntorno starts on port 14321. The DELETE first removes rows left by other tests.
        ' With ES_SERVER_SUBE set to S, the -solo0 run copies the row into DAZ000.
        Using local As New UpdaterLocal, sube As New SqlConnection("Data Source=127.0.0.1,14321;Initial Catalog=UPDATE_SUBEXXX;User ID=sa;Password=sa;Pooling=False"),
              cmd As New SqlCommand("DELETE FROM SUBE_PROVEEDORES; INSERT INTO SUBE_PROVEEDORES (P_PROVEEDOR, P_DES) VALUES (7, 'PROVEEDOR SUBE')", sube)
            sube.Open()
            cmd.ExecuteNonQuery()
            local.Correr("")
            local.Ejecutar("DAZ000", "UPDATE PARAMETROS SET P_VALOR = 'S' WHERE P_CAMPO = 'ES_SERVER_SUBE'")
            Assert.Equal(0, local.Correr("-solo0"))
            Assert.Equal("PROVEEDOR SUBE", Valor(local, "DAZ000", "SELECT P_DES FROM SUBE_PROVEEDORES WHERE P_PROVEEDOR = 7"))
        End Using
    End Sub

    <Fact>
    Public Sub Script_fallido_se_deshace()
        Using local As New UpdaterLocal, cn As SqlConnection = local.Abrir("DAZ000")
            Dim oUpt As New WINDAZ4.Updater.UpdaterLogica
            oUpt.InicializarC(cn)
            ' The script is run inside a transaction that the test then cancels itself.
            Dim trans As SqlTransaction = oUpt.EmpezarTransaccion(IsolationLevel.ReadCommitted)
            Dim tabla As String = "CREATE TABLE [dbo].[T] ([A] INT NOT NULL)" & vbCrLf & "GO" & vbCrLf
            ' The script is split on GO and creates table T twice. The second CREATE fails, so
            ' EjecutarUpdate returns False and UltimoScript holds that failing batch.
            Assert.False(oUpt.EjecutarUpdate("USE [DAZ001]" & vbCrLf & "GO" & vbCrLf & tabla & tabla, trans))
            Assert.Equal("CREATE TABLE [dbo].[T] ([A] INT NOT NULL)", oUpt.UltimoScript)
            ' The USE inside the script must not leave the connection on DAZ001.
            Assert.Equal("DAZ000", cn.Database)
            ' Cancelling the transaction also undoes the first CREATE, so DAZ001 ends with no
            ' tables.
            oUpt.CancelarTransaccion(trans)
            Assert.Equal(0, local.Tabla("DAZ001", "SELECT * FROM INFORMATION_SCHEMA.TABLES").Rows.Count)
        End Using
    End Sub
End Class
