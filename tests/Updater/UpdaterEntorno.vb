Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The Updater's surroundings: the update server as ConfiguracionUpdater fixes it
''' (updates.example,14321; the hosts entry comes from the README's start script), seeded from
''' sql/*.sql and started once; each test takes a fresh Local.
''' </summary>
Public Class UpdaterEntorno
    Implements IDisposable

    Private ReadOnly actualizacion As Process
    Private ReadOnly datos As String = Path.Combine(Path.GetTempPath(), "updater-sql-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        actualizacion = Servidor.Iniciar(14321, datos, Directory.GetFiles(Path.Combine(Servidor.Raiz, "sql"), "*.sql"))
    End Sub

    ''' <summary>
    ''' Stops the stand-in and removes its folder.
    ''' </summary>
    Public Shared Sub Detener(p As Process, carpeta As String)
        If Not p.HasExited Then p.Kill()
        p.WaitForExit()
        Directory.Delete(carpeta, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Detener(actualizacion, datos)
    End Sub
End Class

''' <summary>
''' A local server seeded with stubs/SqlServer/local.sql (DAZ000, DAZ001, DAZDOC, CO001, WO001
''' empty) and a folder holding Updater.exe, its libraries and a DAZ001.dat pointing at it.
''' </summary>
Public Class UpdaterLocal
    Implements IDisposable

    Public ReadOnly Puerto As Integer
    ''' <summary>What the last run printed.</summary>
    Public Salida As String = String.Empty
    Public ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly proceso As Process

    Public Sub New()
        Dim libre As New TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Puerto = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        Directory.CreateDirectory(Carpeta)
        proceso = Servidor.Iniciar(Puerto, Path.Combine(Carpeta, "datos"), {Path.Combine(Servidor.Raiz, "stubs", "SqlServer", "local.sql")})
        For Each archivo In {"Updater.exe", "Updater.exe.config", "WINDAZ4.dll", "DBDiff.dll", "NLog.dll", "UnhandledException.dll"}
            File.Copy(Path.Combine(Servidor.Raiz, "bin", archivo), Path.Combine(Carpeta, archivo))
        Next
        File.WriteAllLines(Path.Combine(Carpeta, "DAZ001.dat"), {"Servidor=127.0.0.1," & Puerto, "Usuario=sa", "Password=sa"})
    End Sub

    ''' <summary>
    ''' Runs Updater.exe under Mono with args and the given input; returns its exit code.
    ''' </summary>
    Public Function Correr(args As String, Optional entrada As String = "") As Integer
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Carpeta, "Updater.exe") & """ " & args) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .WorkingDirectory = Carpeta}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(entrada)
            p.StandardInput.Close()
            Dim lectura = p.StandardOutput.ReadToEndAsync
            ' A run that hangs is ended, so the test fails instead of waiting forever.
            If Not p.WaitForExit(300000) Then p.Kill()
            Salida = lectura.Result
            Return p.ExitCode
        End Using
    End Function

    Public Function Abrir(base As String) As SqlConnection
        Dim cn As New SqlConnection($"Data Source=127.0.0.1,{Puerto};Initial Catalog={base};User ID=sa;Password=sa;Pooling=False")
        cn.Open()
        Return cn
    End Function

    ''' <summary>
    ''' The rows of sql on base.
    ''' </summary>
    Public Function Tabla(base As String, sql As String) As DataTable
        Dim dt As New DataTable
        Using cn As SqlConnection = Abrir(base), da As New SqlDataAdapter(sql, cn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Public Sub Ejecutar(base As String, sql As String)
        Using cn As SqlConnection = Abrir(base), cmd As New SqlCommand(sql, cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' What frmAgregarEmpresa does: company numero in DAZ000's EMPRESAS.
    ''' </summary>
    Public Sub AgregarEmpresa(numero As Short)
        Using cn As SqlConnection = Abrir("DAZ000")
            Dim oEmp As New WINDAZ4.EmpresaLogica
            oEmp.InicializarC(cn)
            If Not oEmp.Agregar(numero, "Empresa " & numero, Nothing, Nothing) Then Throw New InvalidOperationException(oEmp.MessageError)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        UpdaterEntorno.Detener(proceso, Carpeta)
    End Sub
End Class

<CollectionDefinition("Updater")>
Public Class UpdaterCollection
    Implements ICollectionFixture(Of UpdaterEntorno)
End Class
