Imports System.IO
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in once for the whole run, on a fresh folder: the local databases of
''' stubs/SqlServer/local.sql, then each update script under its local name, so DAZ000 and DAZ001
''' hold the project's tables as the Updater would leave them. GlobalVars points at it.
''' </summary>
Public Class Servidor
    Implements IDisposable

    Public Shared ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Servidor).Assembly.Location), ".."))
    Public Const Puerto As Integer = 14390
    Public ReadOnly Datos As String = Path.Combine(Path.GetTempPath(), "tests-sql-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly proceso As Process

    Public Sub New()
        Directory.CreateDirectory(Datos)
        ' One seed: the local databases, then each update script under its local name.
        Dim seed As New Text.StringBuilder(File.ReadAllText(Path.Combine(Raiz, "stubs", "SqlServer", "local.sql")))
        For Each par In {({"UPDATE_RENROVAN000", "DAZ000"}), ({"UPDATE_DAZXXX", "DAZ001"}), ({"UPDATE_WOXXX", "WO001"}), ({"UPDATE_COXXX", "CO001"})}
            Dim origen As String = Path.Combine(Raiz, "sql", par(0) & ".sql")
            If File.Exists(origen) Then seed.AppendLine().AppendLine("GO").Append(File.ReadAllText(origen).Replace("CREATE DATABASE [" & par(0) & "]", "").Replace(par(0), par(1)))
        Next
        Dim archivo As String = Path.Combine(Datos, "seed.sql")
        File.WriteAllText(archivo, seed.ToString)
        proceso = Iniciar(Puerto, Path.Combine(Datos, "local"), {archivo})
        WINDAZ4.GlobalVars.servidorSQL = "127.0.0.1," & Puerto
        WINDAZ4.GlobalVars.usuarioSQL = "sa"
        WINDAZ4.GlobalVars.passwordSQL = "sa"
        WINDAZ4.GlobalVars.nEmpresa = 1
    End Sub

    ''' <summary>
    ''' Starts a stand-in on puerto with its data in datos and waits until it answers.
    ''' </summary>
    Public Shared Function Iniciar(puerto As Integer, datos As String, seeds As IEnumerable(Of String)) As Process
        Dim args As String = $"""{Path.Combine(Raiz, "bin", "SqlServer", "SqlServer.dll")}"" --port {puerto} --data ""{datos}""" &
            String.Concat(seeds.Select(Function(s) $" --seed ""{s}"""))
        Dim p As Process = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.BeginOutputReadLine()
        For i As Integer = 1 To 600
            Try
                Using c As New TcpClient("127.0.0.1", puerto)
                    Return p
                End Using
            Catch ex As SocketException
                If p.HasExited Then Throw New InvalidOperationException("El servidor SQL no arrancó")
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException("El servidor SQL no responde")
    End Function

    ''' <summary>
    ''' An open connection to base on the local stand-in.
    ''' </summary>
    Public Function Abrir(base As String) As SqlConnection
        Dim acd As New WINDAZ4.Configuraciones.AccesoDatos
        Dim err As String = String.Empty
        If Not acd.Abrir(WINDAZ4.GlobalVars.servidorSQL, base, WINDAZ4.GlobalVars.usuarioSQL, WINDAZ4.GlobalVars.passwordSQL, err) Then Throw New InvalidOperationException(err)
        Return acd.Conexion
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not proceso.HasExited Then proceso.Kill()
        proceso.WaitForExit()
        Directory.Delete(Datos, True)
    End Sub
End Class

<CollectionDefinition("Servidor")>
Public Class ServidorCollection
    Implements ICollectionFixture(Of Servidor)
End Class
