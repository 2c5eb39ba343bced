Imports System.IO

''' <summary>
''' The AFIP start: configuration file, menu against the system table, server down, error dialog.
''' </summary>
<Collection("Servidor")>
Public Class MenuTests
    ''' <summary>
    ''' Kept for its Datos folder, where the configuration-file test writes its file.
    ''' </summary>
    Private ReadOnly servidor As Servidor

    Public Sub New(servidor As Servidor)
        Me.servidor = servidor
    End Sub

    ''' <summary>
    ''' Shows the menu until its Shown handlers have run and returns it.
    ''' </summary>
    Private Shared Function Mostrar(sistema As String) As AFIP.frmPrincipal
        ' Pumps messages 50 times with 20 ms sleeps, roughly one second of fixed waiting, so the
        ' handlers that fill the labels have run before the caller reads them.
        Dim frm As New AFIP.frmPrincipal With {.Sistema = sistema}
        frm.Show()
        For i As Integer = 1 To 50
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Return frm
    End Function

    <Fact>
    Public Sub Menu_muestra_usuario_y_empresa_y_se_deshabilita_sin_su_sistema()
        ' Set before the menu is shown, because the user label is filled at that point and must
        ' contain this name.
        WINDAZ4.GlobalVars.usuario = "prueba"
        Using frm As AFIP.frmPrincipal = Mostrar("W80_AFIP")
            ' Checks through the menu's shared data object that its connection points at the
            ' DAZ001 database.
            Assert.Equal("DAZ001", WINDAZ4.Controles.Formularios.frmMenuRENROVAN.oAcd.Conexion.Database)
            Assert.Contains("prueba", frm.Controls("lblUsuario").Text)
            Assert.Contains("DAZ001", frm.Controls("lblUsuario").Text)
            Assert.False(frm.Controls("lblSinSistemas").Visible)
        End Using
        ' A system code that is not in the system table: the menu shows the "needs updating" label
        ' instead of hiding it.
        Using frm As AFIP.frmPrincipal = Mostrar("W99_SIN_INSTALAR")
            Assert.True(frm.Controls("lblSinSistemas").Visible)
            Assert.Equal("El sistema necesita actualizarse para poder continuar", frm.Controls("lblSinSistemas").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Inicializar_con_servidor_caido_devuelve_falso_con_el_error()
        Dim oGen As New WINDAZ4.GeneralesLogica
        ' Port 1 on the local host has no SQL Server listening, so Inicializar returns False and
        ' fills MessageError instead of throwing.
        Assert.False(oGen.Inicializar("127.0.0.1,1", "DAZ000", "sa", "sa", True, 1, False))
        Assert.NotEmpty(oGen.MessageError)
    End Sub

    <Fact>
    Public Sub LeerIni_toma_servidor_usuario_y_password_saltando_comentarios()
        Dim archivo As String = Path.Combine(servidor.Datos, "DAZ999.dat")
        ' The ";" line must be skipped. The spaces around "=" must be trimmed. The password must
        ' be split at its first "=" only, so "a=b" survives whole.
        File.WriteAllLines(archivo, {"[SQL]", "; Servidor=otro", "Servidor = 10.1.1.1,1433", "Usuario=usr", "Password=a=b"})
        ' LeerIni writes shared globals, so their previous values are saved here and restored in
        ' Finally for the tests that follow.
        Dim anteriores = {WINDAZ4.GlobalVars.servidorSQL, WINDAZ4.GlobalVars.usuarioSQL, WINDAZ4.GlobalVars.passwordSQL}
        Try
            WINDAZ4.Miscelaneas.LeerIni(archivo)
            Assert.Equal({"10.1.1.1,1433", "usr", "a=b"}, {WINDAZ4.GlobalVars.servidorSQL, WINDAZ4.GlobalVars.usuarioSQL, WINDAZ4.GlobalVars.passwordSQL})
        Finally
            WINDAZ4.GlobalVars.servidorSQL = anteriores(0)
            WINDAZ4.GlobalVars.usuarioSQL = anteriores(1)
            WINDAZ4.GlobalVars.passwordSQL = anteriores(2)
        End Try
    End Sub

    <Fact>
    Public Sub PopUp_muestra_el_error_y_Enviar_deja_el_informe_para_MailError()
        Dim ex As New InvalidOperationException("Falla de prueba")
        ' Counts the report folder's files beforehand, so the check after Enviar can require
        ' exactly one new file.
        Dim carpeta As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errores")
        Dim previos As Integer = If(Directory.Exists(carpeta), Directory.GetFiles(carpeta).Length, 0)
        Using frm As New UnhandledException.PopUp(ex, "soporte@empresa.example", "prueba", "DAZ001")
            frm.Show()
            Assert.Contains(frm.Controls.OfType(Of Label), Function(l) l.Text = "Falla de prueba")
            Assert.Contains("InvalidOperationException", frm.Controls.OfType(Of TextBox).Single.Text)
            ' Clicking Enviar must leave a report file in the Errores folder. Its contents are
            ' checked for the support address given to the constructor.
            frm.Controls.OfType(Of Button).Single(Function(b) b.Text = "Enviar").PerformClick()
        End Using
        ' The newest file by write time is taken as the report just written.
        Dim informe As String = Directory.GetFiles(carpeta).OrderBy(Function(f) File.GetLastWriteTime(f)).Last
        Assert.Equal(previos + 1, Directory.GetFiles(carpeta).Length)
        Assert.Contains("soporte@empresa.example", File.ReadAllText(informe))
    End Sub
End Class
