Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Data.Sqlite

''' <summary>One client connection: TDS messages in, token streams out, one SQLite connection with the databases attached.</summary>
Partial Public Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly net As Stream
    Private packetSize As Integer = 4096
    Private tdsVersion As UInteger = &H74000004UI
    Private loginDb As String = "master"
    Private packetId As Integer
    Public Conn As SqliteConnection
    Public Db As String = "master"
    Public Out As New TokWriter
    Private isRpc As Boolean
    Private tranDesc As Long = 0
    Private Shared tranCounter As Long = 0

    Public Sub New(c As TcpClient)
        client = c
        If c IsNot Nothing Then net = c.GetStream()
    End Sub

    ''' <summary>Serves the client until it disconnects.</summary>
    Public Sub Run()
        Try
            Do
                Dim hdr(7) As Byte
                If Not ReadFull(hdr, 8) Then Exit Do
                Dim type = hdr(0), status = hdr(1)
                Dim ms As New MemoryStream
                Do
                    Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
                    Dim body(len - 9) As Byte
                    If Not ReadFull(body, len - 8) Then Exit Sub
                    ms.Write(body, 0, body.Length)
                    If (hdr(1) And 1) <> 0 Then Exit Do
                    If Not ReadFull(hdr, 8) Then Exit Sub
                Loop
                Dim data = ms.ToArray()
                ' Both reset flags in this mask go through the same reset, so a reset that asks to
                ' keep the open transaction still rolls it back, unlike SQL Server.
                If (status And &H18) <> 0 Then ResetSession()
                Out = New TokWriter
                Select Case type
                    Case 18 : Prelogin() : Continue Do
                    Case 16 : Login(data)
                    Case 1 : OnBatch(Encoding.Unicode.GetString(data, SkipHeaders(data), data.Length - SkipHeaders(data)))
                    Case 3 : OnRpc(data)
                    Case 14 : OnTm(data)
                    Case 7 : OnBulk(data)
                    ' Attention is only acknowledged. Each request has already run to completion
                    ' before the next message is read, so nothing is cancelled as SQL Server would
                    ' do.
                    Case 6 : Out.Done(&HFD, &H20, 0, 0)
                    Case Else : Out.Done(&HFD, 0, 0, 0)
                End Select
                Send(4, Out.Ms.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("session error: " & ex.ToString())
        Finally
            Try : client.Close() : Catch : End Try
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Sub

    Private Function ReadFull(buf As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim k = net.Read(buf, got, n - got)
            If k <= 0 Then Return False
            got += k
        End While
        Return True
    End Function

    Private Sub Send(type As Integer, payload As Byte())
        Dim max = packetSize - 8, pos = 0
        Do
            Dim n = Math.Min(max, payload.Length - pos)
            Dim last = pos + n >= payload.Length
            Dim pk(n + 7) As Byte
            pk(0) = CByte(type) : pk(1) = If(last, 1, 0)
            pk(2) = CByte((n + 8) >> 8) : pk(3) = CByte((n + 8) And &HFF)
            ' Every connection reports server process id 51 in its packet headers, whereas SQL
            ' Server gives each session its own id.
            pk(4) = 0 : pk(5) = 51 : pk(6) = CByte(packetId And &HFF) : pk(7) = 0
            packetId += 1
            Array.Copy(payload, pos, pk, 8, n)
            net.Write(pk, 0, pk.Length)
            pos += n
            If last Then Exit Do
        Loop
        net.Flush()
    End Sub

    Private Function SkipHeaders(data As Byte()) As Integer
        If tdsVersion < &H72000000UI OrElse data.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(data, 0)
        Return If(total >= 4 AndAlso total <= data.Length, total, 0)
    End Function

    ''' <summary>
    ''' The client's pre-login message is never read: every client gets this same fixed reply,
    ''' whereas SQL Server answers according to the options the client sends.
    ''' </summary>
    Private Sub Prelogin()
        Dim b As New List(Of Byte) From {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 4, 4, 0, 38, 0, 1, &HFF,
            10, 50, &H17, &H70, 0, 0, 2, 0, 0, 0, 0, 0, 0}
        Send(4, b.ToArray())
    End Sub

    ''' <summary>
    ''' Only the TDS version, packet size and database are taken from the login; the user name and
    ''' password are never checked, unlike SQL Server, which authenticates the login.
    ''' </summary>
    Private Sub Login(data As Byte())
        tdsVersion = BitConverter.ToUInt32(data, 4)
        Dim ps = BitConverter.ToInt32(data, 8)
        Dim ib = BitConverter.ToUInt16(data, 68), cch = BitConverter.ToUInt16(data, 70)
        Dim dbn = Encoding.Unicode.GetString(data, ib, cch * 2)
        If dbn = "" Then dbn = "master"
        Try
            Dim real = Catalog.Find(dbn)
            If real Is Nothing Then Throw New SqlError($"Cannot open database ""{dbn}"" requested by the login. The login failed.", 4060)
            OpenConn()
            Db = real : loginDb = real
            Attach(real)
        Catch ex As Exception
            WriteError(ex)
            Out.Done(&HFD, 2, 0, 0)
            Return
        End Try
        If ps >= 512 AndAlso ps <= 32767 Then packetSize = ps
        Out.EnvChange(1, Db, "master")
        Out.EnvChangeBin(7, TokWriter.Collation, {})
        Out.EnvChange(2, "us_english", "")
        Out.EnvChange(4, packetSize.ToString(), "4096")
        Dim prog = "Microsoft SQL Server"
        Out.B(&HAD) : Out.U16(1 + 4 + 1 + 2 * prog.Length + 4) : Out.B(1)
        Out.B(CInt(tdsVersion >> 24)) : Out.B(CInt((tdsVersion >> 16) And &HFF)) : Out.B(CInt((tdsVersion >> 8) And &HFF)) : Out.B(CInt(tdsVersion And &HFF))
        Out.BVar(prog) : Out.B(10) : Out.B(50) : Out.B(&H17) : Out.B(&H70)
        Out.Done(&HFD, 0, 0, 0)
    End Sub

    ''' <summary>Pooled connection reuse: back to the login state (temp tables dropped, transaction rolled back).</summary>
    Private Sub ResetSession()
        If Conn Is Nothing Then Return
        Try
            If TranCount > 0 Then RawExec("ROLLBACK")
        Catch
        End Try
        TranCount = 0
        Dim names As New List(Of String)
        Using c = Conn.CreateCommand()
            c.CommandText = "SELECT name FROM temp.sqlite_master WHERE type='table'"
            Using r = c.ExecuteReader()
                While r.Read() : names.Add(r.GetString(0)) : End While
            End Using
        End Using
        For Each n In names : RawExec("DROP TABLE temp." & Q(n)) : Next
        Db = loginDb : NoCount = False : FmtOnly = False
    End Sub

    Public Sub WriteError(ex As Exception)
        Dim num = 50000, msg = ex.Message
        If TypeOf ex Is SqlError Then
            num = CType(ex, SqlError).Number
        ElseIf TypeOf ex Is SqliteException Then
            msg = MapSqliteMessage(msg, num)
        Else
            Console.Error.WriteLine(ex.ToString())
        End If
        ' Every error goes out with severity 16, and errors of any other kind get number 50000,
        ' whereas SQL Server sends each error's own severity and number.
        Out.Message(True, num, 16, msg)
    End Sub

    Private Shared Function MapSqliteMessage(m As String, ByRef num As Integer) As String
        Dim p = m.IndexOf("'"), body = If(p >= 0, m.Substring(p + 1).TrimEnd("."c).TrimEnd("'"c), m)
        Dim k = body.IndexOf(": ")
        Dim arg = If(k >= 0, body.Substring(k + 2), "")
        Dim lastPart = Function(s As String) s.Substring(s.LastIndexOf("."c) + 1)
        If body.StartsWith("no such table") Then num = 208 : Return $"Invalid object name '{If(arg.Count(Function(ch) ch = "."c) >= 2, arg.Substring(arg.IndexOf("."c) + 1), arg)}'."
        If body.StartsWith("no such column") Then num = 207 : Return $"Invalid column name '{lastPart(arg)}'."
        ' Every SQLite uniqueness failure becomes error 2627, even one on a unique index; SQL
        ' Server raises 2601 in that case and names the index and the table.
        If body.StartsWith("UNIQUE constraint failed") Then num = 2627 : Return $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key ({arg})."
        If body.StartsWith("NOT NULL constraint failed") Then num = 515 : Return $"Cannot insert the value NULL into column '{lastPart(arg)}'; column does not allow nulls. INSERT fails."
        If body.Contains("already exists") Then num = 2714 : Return "There is already an object named " & body.Replace("table ", "").Replace(" already exists", "") & " in the database."
        Return body
    End Function

    Private Sub OnBatch(text As String)
        isRpc = False
        Try
            If text.TrimStart().StartsWith("insert bulk", StringComparison.OrdinalIgnoreCase) Then
                PrepareBulk(text)
                Out.Done(&HFD, 0, 0, 0)
            Else
                ExecText(text, New Scope)
            End If
        Catch ex As Exception
            WriteError(ex)
            Out.Done(&HFD, 2, 0, 0)
        End Try
        FinishBatch()
    End Sub

    Private Sub FinishBatch()
        If Out.LastDone >= 0 AndAlso Out.LastDone + 13 = Out.Ms.Length AndAlso Out.Ms.GetBuffer()(Out.LastDone) = &HFD Then
            Out.Ms.GetBuffer()(Out.LastDone + 1) = CByte(Out.Ms.GetBuffer()(Out.LastDone + 1) And &HFE)
        Else
            Out.Done(&HFD, 0, 0, 0)
        End If
    End Sub

    Private Sub OnRpc(data As Byte())
        isRpc = True
        Dim r As New TdsReader(data, SkipHeaders(data))
        Dim failed = False
        Try
            Dim nl = r.R.ReadUInt16()
            Dim name As String
            If nl = &HFFFF Then
                Dim id = r.R.ReadUInt16()
                ' Only procedure id 10 gets its real name; any other id becomes a name such as
                ' sp_12, whereas SQL Server maps each id to its own system procedure.
                name = If(id = 10, "sp_executesql", "sp_" & id)
            Else
                name = r.Chars(nl)
            End If
            r.R.ReadUInt16()
            Dim args As New List(Of Arg)
            Dim salidas As New List(Of (Arg, ColInfo))
            While Not r.AtEnd
                Dim pk = data(CInt(r.R.BaseStream.Position))
                If pk = &H80 OrElse pk = &HFF Then Exit While
                Dim nombre = r.BVar()
                Dim salida = (r.R.ReadByte() And 1) = 1
                Dim ti = r.ReadType()
                args.Add(New Arg With {.Name = nombre.ToLowerInvariant(), .Value = ToStore(r.ReadValue(ti)), .Type = ti.SqlName()})
                Dim k = 0
                If salida Then salidas.Add((args.Last, ColInfo.FromDecl(nombre, TypeEnc(Lexer.Lex(args.Last.Type), k))))
            End While
            CallProc(Lexer.Lex(name), args, New Scope)
            For Each s In salidas ' output parameters (sp_executesql), as SqlTransaction asks @@trancount
                Out.ReturnValue(args.IndexOf(s.Item1), s.Item2, s.Item1.Value)
            Next
        Catch ex As Exception
            WriteError(ex)
            failed = True
        End Try
        ' The return status is always 0, whereas SQL Server sends the procedure's RETURN value.
        Out.B(&H79) : Out.I32(0)
        Out.Done(&HFE, If(failed, 2, 0), 0, 0)
    End Sub

    Private Sub OnTm(data As Byte())
        Dim r As New TdsReader(data, SkipHeaders(data))
        Try
            Select Case r.R.ReadUInt16()
                ' The isolation level and transaction name carried in the begin request are not
                ' read, whereas SQL Server applies them.
                Case 5 : BeginTran()
                Case 7 : CommitTran()
                Case 8 ' with a name (its length in bytes), back to that savepoint only
                    Dim nombre = r.Chars(r.R.ReadByte() \ 2)
                    If nombre = "" Then RollbackTran() Else RawExec($"ROLLBACK TO [{nombre}]")
                Case 9 : RawExec($"SAVEPOINT [{r.Chars(r.R.ReadByte() \ 2)}]")
                Case Else : Throw New SqlError("Transaction request not supported.")
            End Select
            Out.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            WriteError(ex)
            Out.Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Public Sub BeginTran()
        If TranCount = 0 Then
            RawExec("BEGIN")
            tranDesc = Threading.Interlocked.Increment(tranCounter)
            If client IsNot Nothing Then Out.EnvChangeBin(8, BitConverter.GetBytes(tranDesc), {})
        End If
        TranCount += 1
    End Sub

    Public Sub CommitTran()
        If TranCount = 0 Then Throw New SqlError("The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3902)
        TranCount -= 1
        If TranCount = 0 Then
            RawExec("COMMIT")
            If client IsNot Nothing Then Out.EnvChangeBin(9, {}, BitConverter.GetBytes(tranDesc))
        End If
    End Sub

    Public Sub RollbackTran()
        If TranCount = 0 Then Throw New SqlError("The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3903)
        TranCount = 0
        RawExec("ROLLBACK")
        If client IsNot Nothing Then Out.EnvChangeBin(10, {}, BitConverter.GetBytes(tranDesc))
    End Sub

    ' ---- bulk load (SqlBulkCopy): "insert bulk T (cols)" then a BULK LOAD message ----
    Private bulkTarget As List(Of String)
    Private bulkCols As List(Of String)

    Private Sub PrepareBulk(text As String)
        Dim t = Lexer.Lex(text)
        Dim i = 2
        Dim parts As New List(Of String)
        While i < t.Count AndAlso t(i).Kind <> TK.LP
            If t(i).Kind = TK.Word OrElse t(i).Kind = TK.QName Then parts.Add(t(i).Text)
            If t(i).Kind = TK.Dot AndAlso i + 1 < t.Count AndAlso t(i + 1).Kind = TK.Dot Then parts.Add("")
            i += 1
        End While
        bulkTarget = parts
        bulkCols = New List(Of String)
        Dim d = 0, expectName = True
        For k = i To t.Count - 1
            If t(k).Kind = TK.LP Then d += 1 : Continue For
            If t(k).Kind = TK.RP Then d -= 1 : If d = 0 Then Exit For Else Continue For
            If d = 1 AndAlso t(k).Kind = TK.Comma Then expectName = True : Continue For
            If d = 1 AndAlso expectName Then bulkCols.Add(t(k).Text) : expectName = False
        Next
    End Sub

    Private Sub OnBulk(data As Byte())
        Dim r As New TdsReader(data, 0)
        Dim count = 0
        Try
            If bulkTarget Is Nothing Then Throw New SqlError("Bulk load without insert bulk.")
            Dim types As New List(Of InType)
            Dim sqlText As String = Nothing
            Dim cmd As SqliteCommand = Nothing
            While Not r.AtEnd
                Dim tok = r.R.ReadByte()
                If tok = &H81 Then
                    Dim n = r.R.ReadUInt16()
                    For k = 1 To n
                        r.R.ReadUInt32() : r.R.ReadUInt16()
                        Dim ti = r.ReadType()
                        If ti.T = &H23 OrElse ti.T = &H63 OrElse ti.T = &H22 Then
                            Dim np = r.R.ReadByte()
                            For qq = 1 To np : r.Chars(r.R.ReadUInt16()) : Next
                        End If
                        r.BVar()
                        types.Add(ti)
                    Next
                    Dim names = String.Join(",", bulkCols.Take(types.Count).Select(Function(c) Q(c)))
                    Dim ps = String.Join(",", Enumerable.Range(0, types.Count).Select(Function(k) "@p" & k))
                    cmd = Conn.CreateCommand()
                    cmd.CommandText = $"INSERT INTO {ResolveTable(bulkTarget)} ({names}) VALUES ({ps})"
                ElseIf tok = &HD1 Then
                    cmd.Parameters.Clear()
                    For k = 0 To types.Count - 1
                        cmd.Parameters.AddWithValue("@p" & k, If(BindValue(ToStore(r.ReadValue(types(k)))), DBNull.Value))
                    Next
                    cmd.ExecuteNonQuery()
                    count += 1
                Else
                    Exit While
                End If
            End While
            Out.Done(&HFD, &H10, &HC3, count)
        Catch ex As Exception
            WriteError(ex)
            Out.Done(&HFD, 2, 0, 0)
        End Try
        bulkTarget = Nothing
    End Sub

    ' ---- SQLite connection and attached databases ----
    Private ReadOnly attached As New List(Of String)

    Public Sub OpenConn()
        Conn = New SqliteConnection("Data Source=" & Catalog.FileOf("master") & ";Default Timeout=15;Pooling=False")
        Conn.Open()
        Functions.Register(Me)
        attached.Add("master")
        For Each d In Catalog.Names()
            If attached.Count >= 10 Then Exit For
            If Not attached.Contains(d, StringComparer.OrdinalIgnoreCase) Then Attach(d)
        Next
    End Sub

    ''' <summary>Makes sure database dbn is attached; returns its SQLite schema name.</summary>
    Public Function Attach(dbn As String) As String
        If dbn.Equals("master", StringComparison.OrdinalIgnoreCase) Then Return "main"
        Dim have = attached.FirstOrDefault(Function(a) a.Equals(dbn, StringComparison.OrdinalIgnoreCase))
        If have IsNot Nothing Then Return Q(have)
        Dim real = Catalog.Find(dbn)
        If real Is Nothing Then Throw New SqlError($"Database '{dbn}' does not exist. Make sure that the name is entered correctly.", 911)
        If TranCount > 0 Then Throw New SqlError($"Database '{dbn}' cannot be opened inside this transaction (stand-in limit).", 911)
        If attached.Count >= 10 Then
            Dim victim = attached.First(Function(a) a <> "master" AndAlso Not a.Equals(Db, StringComparison.OrdinalIgnoreCase))
            RawExec("DETACH DATABASE " & Q(victim))
            attached.Remove(victim)
        End If
        RawExec("ATTACH DATABASE " & Lit(Catalog.FileOf(real)) & " AS " & Q(real))
        attached.Add(real)
        Return Q(real)
    End Function

    Public Sub RawExec(sql As String)
        Using c = Conn.CreateCommand()
            c.CommandText = sql
            c.ExecuteNonQuery()
        End Using
    End Sub
End Class
