' SQL Server stand-in: NOT SQL Server. A small TDS server so that the project's code, through
' Mono's System.Data.SqlClient, runs here without SQL Server: it speaks TDS 7.x on 127.0.0.1
' (pre-login without encryption, login with any user, batches, RPC, transactions, bulk load)
' and runs the project's T-SQL on SQLite, one file per database (DIR/<name>.sqlite, schemas
' kept as "schema.table" names inside it). See README for the dialect it understands.
'
' Usage: SqlServer --port N --data DIR [--seed FILE.sql]...
' A seed is split on lines "GO" and run at start. A seed is skipped when the database named by its
' first batch that starts with CREATE DATABASE already exists in DIR, so a restart keeps the data
' (delete DIR to reseed); a CREATE DATABASE inside a procedure body does not count.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module Program
    Function Main(args As String()) As Integer
        Dim port = 1433, data = "data"
        Dim seeds As New List(Of String)
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = Integer.Parse(args(i + 1))
                Case "--data" : data = args(i + 1)
                Case "--seed" : seeds.Add(args(i + 1))
            End Select
        Next
        Catalog.Init(data)
        For Each f In seeds
            Dim text = IO.File.ReadAllText(f)
            Dim batches = Lexer.SplitGo(text)
            Dim cd = batches.Select(Function(b) Lexer.Lex(b)).FirstOrDefault(Function(t) t.Count > 2 AndAlso t(0).IsW("CREATE") AndAlso t(1).IsW("DATABASE"))
            If cd IsNot Nothing AndAlso Catalog.Find(cd(2).Text) IsNot Nothing Then
                Console.WriteLine($"seed {f}: database {cd(2).Text} exists, skipped")
                Continue For
            End If
            Dim s As New Session(Nothing)
            s.OpenConn()
            Dim n = 0, errs = 0
            For Each b In batches
                n += 1
                s.Out = New TokWriter
                Try
                    s.ExecText(b, New Scope)
                Catch ex As Exception
                    errs += 1
                    Console.Error.WriteLine($"seed {f} batch {n}: {ex.Message}")
                End Try
            Next
            s.Conn.Dispose()
            Console.WriteLine($"seed {f}: {n} batches, {errs} errors")
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"listening on 127.0.0.1:{port}")
        Do
            Dim c = listener.AcceptTcpClient()
            c.NoDelay = True
            Dim th As New Thread(Sub() Call New Session(c).Run()) With {.IsBackground = True}
            th.Start()
        Loop
    End Function
End Module

''' <summary>The databases: one SQLite file each in the data folder.</summary>
Public Module Catalog
    Private dir As String
    Private ReadOnly lk As New Object

    Public Sub Init(d As String)
        dir = IO.Path.GetFullPath(d)
        IO.Directory.CreateDirectory(dir)
        If Find("master") Is Nothing Then Create("master")
    End Sub

    Public Function FileOf(name As String) As String
        Return IO.Path.Combine(dir, name & ".sqlite")
    End Function

    ''' <summary>Database names, master first.</summary>
    Public Function Names() As List(Of String)
        Dim r = IO.Directory.GetFiles(dir, "*.sqlite").Select(Function(f) IO.Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase).ToList()
        r.Remove("master")
        r.Insert(0, "master")
        Return r
    End Function

    ''' <summary>The database's name as created, or Nothing.</summary>
    Public Function Find(name As String) As String
        If String.IsNullOrEmpty(name) Then Return Nothing
        Return Names().FirstOrDefault(Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Sub Create(name As String)
        SyncLock lk
            If Find(name) IsNot Nothing Then Throw New SqlError($"Database '{name}' already exists. Choose a different database name.", 1801)
            Using c As New SqliteConnection("Data Source=" & FileOf(name) & ";Pooling=False")
                c.Open()
                Using cmd = c.CreateCommand()
                    cmd.CommandText = "PRAGMA journal_mode=WAL; CREATE TABLE IF NOT EXISTS __procs (schema_name TEXT COLLATE NOCASE, name TEXT COLLATE NOCASE, " &
                        "type TEXT, definition TEXT, created TEXT, modified TEXT, PRIMARY KEY (schema_name, name))"
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End SyncLock
    End Sub
End Module
