Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports AFIP

''' <summary>
''' The AFIP screens' surroundings on the Servidor stand-in: frmPrincipal's shared logic objects on
''' DAZ001 (GeneralesLogica on DAZ000), no presentations, staff imported from WO001, culture es-AR
''' (decimal comma, as the XML amounts and the screens expect).
''' </summary>
Public Class AfipEntorno
    Implements IDisposable

    Public Shared ReadOnly Datos As String = Path.Combine(Servidor.Raiz, "tests", "AFIP", "data")
    Public ReadOnly Conexion As SqlConnection
    Private ReadOnly carpetas As New List(Of String)

    Public Shared ReadOnly Property Gan As WINDAZ4.GananciasLogica
        Get
            Return Campo("oGan")
        End Get
    End Property

    Public Shared ReadOnly Property Per As WINDAZ4.PersonalLogica
        Get
            Return Campo("oPer")
        End Get
    End Property

    Private Shared Function Campo(nombre As String) As Object
        Return GetType(frmPrincipal).GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Public Sub New(servidor As Servidor)
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("es-AR")
        Conexion = servidor.Abrir("DAZ001")
        Gan.InicializarC(Conexion)
        Per.InicializarC(Conexion)
        Dim gen As WINDAZ4.GeneralesLogica = Campo("oGen")
        Assert.True(gen.Inicializar(WINDAZ4.GlobalVars.servidorSQL, "DAZ000", WINDAZ4.GlobalVars.usuarioSQL, WINDAZ4.GlobalVars.passwordSQL, True, 30, False), gen.MessageError)
        For Each t In {"G4TA_FAMILIA", "G4TA_LIQUIDACION", "G4TA_DEDUCCION", "G4TA_PAGOSACUENTA", "G4TA_AJUSTE", "G4TA_ADICIONAL", "G4TA_EXENTOSSAC", "G4TA_PRESENTACION"}
            Ejecutar($"DELETE FROM [sue].[{t}]")
        Next
        Assert.True(Per.ImportarPersonal(Nothing), Per.MessageError)
    End Sub

    ''' <summary>
    ''' Runs sql with name/value parameter pairs.
    ''' </summary>
    Public Sub Ejecutar(sql As String, ParamArray pares() As Object)
        Using cmd As New SqlCommand(sql, Conexion)
            For i As Integer = 0 To pares.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(pares(i)), pares(i + 1))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Tabla(sql As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sql, Conexion)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Public Function Valor(sql As String) As Object
        Using cmd As New SqlCommand(sql, Conexion)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' A new folder holding copies of the named data files, and the extra files given as name/text.
    ''' </summary>
    Public Function Carpeta(archivos As IEnumerable(Of String), ParamArray extra() As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "siradig-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        carpetas.Add(dir)
        For Each a In archivos
            File.Copy(Path.Combine(Datos, a), Path.Combine(dir, a))
        Next
        For i As Integer = 0 To extra.Length - 2 Step 2
            File.WriteAllText(Path.Combine(dir, extra(i)), extra(i + 1))
        Next
        Return dir
    End Function

    Public Shared Function Leer(archivo As String) As String
        Return File.ReadAllText(Path.Combine(Datos, archivo))
    End Function

    Public Shared Function Archivos(dir As String) As String()
        If Not Directory.Exists(dir) Then Return {}
        Return Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray
    End Function

    ''' <summary>
    ''' What frmSiRADIG's Importar does once the folder is chosen: staff and categories from the
    ''' payroll database, then SiRADIGLogica.Procesar on frmPrincipal.oGan's connection.
    ''' </summary>
    Public Function Importar(dir As String, reimporta As Boolean, errores As List(Of ErrorSiRADIG)) As Boolean
        Assert.True(Per.ImportarCategoria(Nothing), Per.MessageError)
        Assert.True(Per.ImportarPersonal(Nothing), Per.MessageError)
        Assert.True(Per.TriggerPersonal(False, Nothing), Per.MessageError)
        Dim sirad As New SiRADIGLogica
        sirad.InicializarC(Gan.Conexion)
        Return sirad.Procesar(dir, errores, reimporta, False)
    End Function

    ''' <summary>
    ''' Runs accion on this thread and returns the texts of the message boxes it showed, each closed
    ''' as soon as it opens.
    ''' </summary>
    Public Shared Function Mensajes(accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        Using reloj As New Timer With {.Interval = 30}
            AddHandler reloj.Tick, Sub()
                                       For Each f As Form In Application.OpenForms
                                           Dim campo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           If campo IsNot Nothing Then
                                               textos.Add(CStr(campo.GetValue(f)))
                                               f.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            reloj.Start()
            accion()
            reloj.Stop()
        End Using
        Return textos
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each d As String In carpetas
            Directory.Delete(d, True)
        Next
        Conexion.Dispose()
    End Sub
End Class
