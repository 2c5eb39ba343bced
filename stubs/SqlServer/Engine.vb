Imports System.Text
Imports Microsoft.Data.Sqlite

''' <summary>A typed T-SQL variable.</summary>
Public Class VarV
    Public Value As Object
    Public Type As String
End Class

''' <summary>Variables of one batch, procedure or function call.</summary>
Public Class Scope
    Public Vars As New Dictionary(Of String, VarV)(StringComparer.OrdinalIgnoreCase)
    Public Returned As Boolean
    Public RetVal As Object
End Class

''' <summary>An argument of a procedure call (name lowercased with @, or empty when positional).</summary>
Public Class Arg
    Public Name As String
    Public Value As Object
    Public Type As String
    Public IsDefault As Boolean
End Class

''' <summary>A parsed procedure or scalar function.</summary>
Public Class ProcDef
    Public Db, Schema, Name As String
    Public IsFunc As Boolean
    Public RetType As String
    Public Params As New List(Of (Name As String, Type As String, Def As List(Of Tok)))
    Public Body As List(Of Stmt)
End Class

''' <summary>The T-SQL interpreter: control flow here, each DML statement translated and run by SQLite.</summary>
Partial Public Class Session
    Public TranCount As Integer
    Public NoCount As Boolean
    Public FmtOnly As Boolean
    Public RowCount As Long
    Private procDepth As Integer
    Private Shared ReadOnly procCache As New Dictionary(Of String, ProcDef)

    Public Sub ExecText(text As String, sc As Scope)
        For Each s In StmtParser.Parse(text)
            ExecStmt(s, sc)
            If sc.Returned Then Exit For
        Next
    End Sub

    Private Sub DoneTok(count As Long, curCmd As Integer, hasCount As Boolean)
        Dim tok = If(procDepth > 0 OrElse isRpc, &HFF, &HFD)
        Out.Done(tok, 1 Or If(hasCount AndAlso Not NoCount, &H10, 0), curCmd, count)
    End Sub

    Private Function Cmd(sql As String, sc As Scope) As SqliteCommand
        Dim c = Conn.CreateCommand()
        c.CommandText = sql
        If lastVars IsNot Nothing Then
            For Each v In lastVars
                c.Parameters.AddWithValue(v, If(BindValue(VarValue(v, sc)), DBNull.Value))
            Next
        End If
        Return c
    End Function

    Public Shared Function BindValue(v As Object) As Object
        ' Decimals are passed to SQLite as Double, so values with more than about 15 significant
        ' digits lose precision, unlike SQL Server, which keeps decimal values exact.
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return v
    End Function

    Private Function VarValue(v As String, sc As Scope) As Object
        If v.StartsWith("@__") Then
            Select Case v.Substring(3)
                Case "trancount" : Return CLng(TranCount)
                Case "rowcount" : Return RowCount
                ' These system values are fixed here: the session id is always 51 and the server
                ' name and version never change, unlike SQL Server, which gives each connection
                ' its own session id.
                Case "version" : Return "Microsoft SQL Server 2008 R2 (10.50.6000.34) - SQL Server stand-in on SQLite"
                Case "spid" : Return 51L
                Case "servername" : Return "SQLSTANDIN"
                Case Else : Return Nothing
            End Select
        End If
        Dim x As VarV = Nothing
        If sc Is Nothing OrElse Not sc.Vars.TryGetValue(v, x) Then Throw New SqlError($"Must declare the scalar variable ""{v}"".", 137)
        Return x.Value
    End Function

    Public Function Eval(toks As List(Of Tok), sc As Scope) As Object
        If toks.Count = 0 Then Return Nothing
        Using c = Cmd("SELECT " & Translate(toks), sc)
            Dim v = c.ExecuteScalar()
            Return If(IsNull(v), Nothing, v)
        End Using
    End Function

    Private Function EvalBool(toks As List(Of Tok), sc As Scope) As Boolean
        Using c = Cmd("SELECT CASE WHEN " & Translate(toks) & " THEN 1 ELSE 0 END", sc)
            Return CLng(c.ExecuteScalar()) = 1
        End Using
    End Function

    Private Shared Function Rng(t As List(Of Tok), a As Integer, Optional b As Integer = -1) As List(Of Tok)
        If b < 0 Then b = t.Count
        If a >= b Then Return New List(Of Tok)
        Return t.GetRange(a, b - a)
    End Function

    Private Shared Function SplitTop(t As List(Of Tok), a As Integer, b As Integer) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok)), d = 0, st = a
        For k = a To b - 1
            If t(k).Kind = TK.LP Then d += 1
            If t(k).Kind = TK.RP Then d -= 1
            If d = 0 AndAlso t(k).Kind = TK.Comma Then r.Add(Rng(t, st, k)) : st = k + 1
        Next
        If st < b Then r.Add(Rng(t, st, b))
        Return r
    End Function

    ''' <summary>Reads a dotted name starting at i; i moves past it.</summary>
    Private Shared Function NameAt(t As List(Of Tok), ByRef i As Integer) As List(Of String)
        Dim parts As New List(Of String)
        While i < t.Count
            If t(i).Kind = TK.Word OrElse t(i).Kind = TK.QName Then
                parts.Add(t(i).Text) : i += 1
                If i < t.Count AndAlso t(i).Kind = TK.Dot Then i += 1 Else Exit While
            ElseIf t(i).Kind = TK.Dot Then
                parts.Add("") : i += 1
            Else
                Exit While
            End If
        End While
        Return parts
    End Function

    Public Sub ExecStmt(s As Stmt, sc As Scope)
        Dim t = s.Toks
        Select Case s.Kind
            Case "BLOCK"
                For Each x In s.Body
                    ExecStmt(x, sc)
                    If sc.Returned Then Exit For
                Next
            Case "IF"
                If EvalBool(s.Cond, sc) Then
                    ExecStmt(s.Thn, sc)
                ElseIf s.Els IsNot Nothing Then
                    ExecStmt(s.Els, sc)
                End If
            Case "DECLARE"
                For Each d In SplitTop(t, 1, t.Count)
                    If d.Count < 2 OrElse d(0).Kind <> TK.Var Then Throw New SqlError("Incorrect syntax near 'DECLARE'.", 102)
                    Dim k = 1
                    If d(k).IsW("AS") Then k += 1
                    If d(k).IsW("TABLE") Then Throw New SqlError("Table variables are not supported by the stand-in.")
                    Dim eq = d.FindIndex(Function(x) x.Kind = TK.Op AndAlso x.Text = "=")
                    Dim typ = TypeText(d, k, If(eq < 0, d.Count, eq))
                    Dim v As New VarV With {.Type = typ}
                    If eq > 0 Then v.Value = CastTo(Eval(Rng(d, eq + 1), sc), typ)
                    sc.Vars(d(0).Text) = v
                Next
            Case "SET" : DoSet(t, sc)
            Case "SELECT" : DoSelect(t, sc)
            Case "INSERT", "UPDATE", "DELETE"
                Using c = Cmd(Translate(t), sc)
                    RowCount = c.ExecuteNonQuery()
                End Using
                DoneTok(RowCount, If(s.Kind = "INSERT", &HC3, If(s.Kind = "DELETE", &HC4, &HC5)), True)
            Case "TRUNCATE"
                Dim i = 2
                Dim nm = NameAt(t, i)
                RawExec("DELETE FROM " & ResolveTable(nm))
                DoneTok(0, 0, False)
            Case "CREATE" : DoCreate(t, sc)
            Case "DROP" : DoDrop(t)
            Case "ALTER" : DoAlter(t)
            Case "EXEC" : DoExec(t, sc)
            Case "RETURN"
                If t.Count > 1 Then sc.RetVal = Eval(Rng(t, 1), sc)
                sc.Returned = True
            Case "USE"
                Dim i = 1
                Dim nm = NameAt(t, i)
                UseDb(nm(0))
            Case "PRINT"
                Out.Message(False, 0, 0, ToStr(Eval(Rng(t, 1), sc)))
            Case "RAISERROR"
                ' Only the message and severity arguments are read. State and substitution
                ' arguments are ignored, so placeholders in the message are sent as written,
                ' unlike SQL Server, which fills them in.
                Dim a = SplitTop(t, 2, t.Count - 1)
                Dim msg = ToStr(Eval(a(0), sc))
                Dim sev = If(a.Count > 1, ToLng(Eval(a(1), sc)), 16)
                If sev >= 11 Then Throw New SqlError(msg)
                Out.Message(False, 50000, CInt(sev), msg)
            Case "BEGINTRAN" : BeginTran() : DoneTok(0, 0, False)
            Case "COMMIT" : CommitTran() : DoneTok(0, 0, False)
            Case "ROLLBACK" : RollbackTran() : DoneTok(0, 0, False)
            Case "CREATEPROC" : StoreProc(s)
            ' GRANT is accepted and does nothing, unlike SQL Server, which records the permission.
            Case "GRANT"
            Case Else : Throw New SqlError($"'{s.Kind}' is not supported by the SQL Server stand-in.")
        End Select
    End Sub

    Public Sub UseDb(name As String)
        Dim real = Catalog.Find(name)
        If real Is Nothing Then Throw New SqlError($"Database '{name}' does not exist. Make sure that the name is entered correctly.", 911)
        Attach(real)
        Dim old = Db
        Db = real
        If procDepth = 0 Then Out.EnvChange(1, real, old)
    End Sub

    Private Sub DoSet(t As List(Of Tok), sc As Scope)
        If t.Count > 2 AndAlso t(1).Kind = TK.Var Then
            Dim x As VarV = Nothing
            If Not sc.Vars.TryGetValue(t(1).Text, x) Then Throw New SqlError($"Must declare the scalar variable ""{t(1).Text}"".", 137)
            Dim v = Eval(Rng(t, 3), sc)
            ' Only += is treated as compound. Any other compound operator, such as -=, assigns the
            ' right side as a plain =, unlike SQL Server.
            If t(2).Text = "+=" Then v = Functions.Add(x.Value, v)
            x.Value = CastTo(v, x.Type)
            Return
        End If
        ' Every SET option other than NOCOUNT and FMTONLY is accepted and ignored here, unlike SQL
        ' Server, where options such as XACT_ABORT change behaviour.
        Dim opt = If(t.Count > 1, t(1).Text.ToUpperInvariant(), "")
        Dim onoff = t(t.Count - 1).IsW("ON")
        If opt = "NOCOUNT" Then NoCount = onoff
        If opt = "FMTONLY" Then FmtOnly = onoff
    End Sub

    ''' <summary>Runs a query and buffers rows with their column types.</summary>
    Private Function Query(sql As String, sc As Scope, ByRef cols As List(Of ColInfo)) As List(Of Object())
        Dim rows As New List(Of Object())
        Using c = Cmd(sql, sc)
            Using r = c.ExecuteReader()
                Dim n = r.FieldCount
                Dim decl(n - 1) As String
                For i = 0 To n - 1
                    Try : decl(i) = r.GetDataTypeName(i) : Catch : decl(i) = "" : End Try
                Next
                While r.Read()
                    Dim v(n - 1) As Object
                    For i = 0 To n - 1
                        v(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i))
                    Next
                    rows.Add(v)
                End While
                cols = New List(Of ColInfo)
                For i = 0 To n - 1
                    Dim nm = r.GetName(i)
                    If nm.StartsWith("__nc") Then nm = ""
                    Dim ci = If(ColInfo.FromDecl(nm, decl(i)), ColInfo.Infer(nm, rows, i))
                    cols.Add(ci)
                Next
            End Using
        End Using
        TokWriter.FitSizes(cols, rows)
        Return rows
    End Function

    Public Sub SendRows(cols As List(Of ColInfo), rows As List(Of Object()))
        Out.ColMeta(cols)
        If Not FmtOnly Then
            For Each r In rows : Out.Row(cols, r) : Next
        End If
        RowCount = If(FmtOnly, 0, rows.Count)
        DoneTok(RowCount, &HC1, True)
    End Sub

    Private Sub DoSelect(t As List(Of Tok), sc As Scope)
        Dim ls = 0, le = 0, ia = -1, ib = -1
        Dim items As New List(Of Integer())
        SplitSelect(t, ls, le, items, ia, ib)
        Dim assign = t.Count > ls + 1 AndAlso t(ls).Kind = TK.Var AndAlso t(ls + 1).Kind = TK.Op AndAlso t(ls + 1).Text = "="
        Dim nt As New List(Of Tok)(Rng(t, 0, ls))
        Dim targets As New List(Of String), exprs As New List(Of List(Of Tok))
        Dim nc = 0
        For Each it In items
            Dim a = it(0), b = it(1)
            If nt.Count > ls Then nt.Add(New Tok(TK.Comma, ","))
            exprs.Add(Nothing)
            If assign Then
                targets.Add(t(a).Text)
                nt.AddRange(Rng(t, a + 2, b))
                Continue For
            End If
            If b - a > 2 AndAlso t(a + 1).Kind = TK.Op AndAlso t(a + 1).Text = "=" AndAlso (t(a).Kind = TK.QName OrElse t(a).Kind = TK.Str OrElse t(a).IsName) Then
                nt.AddRange(Rng(t, a + 2, b)) : nt.Add(New Tok(TK.Word, "AS")) : nt.Add(New Tok(TK.QName, t(a).Text))
                exprs(exprs.Count - 1) = Rng(t, a + 2, b)
                Continue For
            End If
            nt.AddRange(Rng(t, a, b))
            Dim last = t(b - 1)
            Dim simple = True
            For k = a To b - 1
                If Not (t(k).Kind = TK.Dot OrElse t(k).IsName OrElse (t(k).Kind = TK.Op AndAlso t(k).Text = "*")) Then simple = False
            Next
            Dim hasAlias = b - a >= 2 AndAlso (last.Kind = TK.QName OrElse last.IsName OrElse last.Kind = TK.Str) AndAlso t(b - 2).Kind <> TK.Dot AndAlso
                (t(b - 2).IsW("AS") OrElse IsOperandEnd(t(b - 2)))
            If hasAlias AndAlso last.Kind = TK.Str Then nt(nt.Count - 1) = New Tok(TK.QName, last.Text)
            If Not simple AndAlso Not hasAlias Then nt.Add(New Tok(TK.Raw, "AS ""__nc" & nc & """")) : nc += 1
            If Not simple Then exprs(exprs.Count - 1) = Rng(t, a, If(Not hasAlias, b, If(t(b - 2).IsW("AS"), b - 2, b - 1)))
        Next
        nt.AddRange(Rng(t, le, If(ia >= 0, ia, t.Count)))
        If ia >= 0 Then nt.AddRange(Rng(t, ib))
        Dim cols As List(Of ColInfo) = Nothing
        Dim sql = Translate(nt)
        Dim colTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each tb In trTables
            Using c = Conn.CreateCommand()
                c.CommandText = $"SELECT * FROM {tb} LIMIT 0"
                Using r = c.ExecuteReader()
                    For k = 0 To r.FieldCount - 1
                        Try : colTypes.TryAdd(r.GetName(k), r.GetDataTypeName(k)) : Catch : End Try
                    Next
                End Using
            End Using
        Next
        Dim rows = Query(sql, sc, cols)
        Dim isStar As Predicate(Of Integer()) = Function(it) t(it(1) - 1).Kind = TK.Op AndAlso t(it(1) - 1).Text = "*"
        Dim star1 = items.FindIndex(isStar), star2 = items.FindLastIndex(isStar)
        For k = 0 To exprs.Count - 1
            Dim j = If(star1 < 0 OrElse k < star1, k, If(k > star2, k + cols.Count - items.Count, -1))
            Dim ty = If(exprs(k) Is Nothing OrElse j < 0, Nothing, ExprType(exprs(k), colTypes))
            If ty IsNot Nothing Then ty.Name = cols(j).Name : ty.Identity = False : cols(j) = ty
        Next
        TokWriter.FitSizes(cols, rows)
        If assign Then
            If rows.Count > 0 Then
                Dim r = rows(rows.Count - 1)
                For k = 0 To targets.Count - 1
                    Dim x As VarV = Nothing
                    If Not sc.Vars.TryGetValue(targets(k), x) Then Throw New SqlError($"Must declare the scalar variable ""{targets(k)}"".", 137)
                    x.Value = CastTo(r(k), x.Type)
                Next
            End If
            RowCount = rows.Count
        ElseIf ia >= 0 Then
            Dim i = ia + 1
            Dim target = ResolveTable(NameAt(t, i))
            CreateFrom(target, cols)
            InsertRows(target, cols, rows)
            RowCount = rows.Count
            DoneTok(rows.Count, &HC1, True)
        Else
            SendRows(cols, rows)
        End If
    End Sub

    ''' <summary>The T-SQL type of a select expression SQLite cannot tell: CAST/CONVERT give the named type, ISNULL its first
    ''' argument's, SUM/MIN/MAX and + - * / their DECIMAL or MONEY operand's; Nothing lets the values decide.</summary>
    Private Shared Function ExprType(e As List(Of Tok), colTypes As Dictionary(Of String, String)) As ColInfo
        If e.Count = 0 Then Return Nothing
        Dim lit = e(0).Text
        If e.Count = 1 AndAlso e(0).Kind = TK.Num AndAlso lit.Contains(".") AndAlso Not lit.ToUpperInvariant().Contains("E") Then Return New ColInfo With {.Kind = CK.Dec, .Scale = lit.Length - lit.IndexOf(".") - 1}
        If e(0).Kind = TK.LP AndAlso Match(e, 0) = e.Count - 1 Then Return ExprType(Rng(e, 1, e.Count - 1), colTypes)
        Dim decl As String = Nothing, i = 2
        If e.All(Function(x) x.Kind = TK.Dot OrElse x.IsName) AndAlso colTypes.TryGetValue(e(e.Count - 1).Text, decl) Then Return ColInfo.FromDecl("", decl)
        If e.Count > 2 AndAlso e(0).Kind = TK.Word AndAlso e(1).Kind = TK.LP AndAlso Match(e, 1) = e.Count - 1 Then
            Select Case e(0).Text.ToUpperInvariant()
                Case "CAST" : i = e.FindLastIndex(Function(x) x.IsW("AS")) + 1 : Return ColInfo.FromDecl("", TypeEnc(e, i))
                Case "CONVERT" : Return ColInfo.FromDecl("", TypeEnc(e, i))
                Case "ISNULL" : Return ExprType(Rng(e, 2, ArgCommas(e, 1, e.Count - 1)(0)), colTypes)
                Case "SUM", "MIN", "MAX"
                    Dim c = ExprType(Rng(e, 2, e.Count - 1), colTypes)
                    If c Is Nothing OrElse Not e(0).IsW("SUM") Then Return c
                    c.Prec = 38
                    Return If(c.Kind = CK.Dec OrElse c.Kind = CK.Money, c, Nothing)
            End Select
        End If
        ' arithmetic: DECIMAL wins over MONEY; scale as SQL Server (+ - the larger, * the sum, / at least 6)
        Dim res As ColInfo = Nothing, d = 0, st = 0, scale = 0, op = ""
        For k = 0 To e.Count
            If k < e.Count Then
                If e(k).Kind = TK.LP OrElse e(k).IsW("CASE") Then d += 1
                If e(k).Kind = TK.RP OrElse e(k).IsW("END") Then d -= 1
                If d <> 0 OrElse e(k).Kind <> TK.Op OrElse Not "+-*/%".Contains(e(k).Text) Then Continue For
            ElseIf st = 0 Then
                Return Nothing
            End If
            Dim c = ExprType(Rng(e, st, k), colTypes)
            If c IsNot Nothing AndAlso (c.Kind = CK.Float OrElse c.Kind >= CK.DateTime) Then Return Nothing
            Dim s = If(c Is Nothing OrElse c.Kind < CK.Dec, 0, If(c.Kind = CK.Money, 4, c.Scale))
            scale = If(op = "*", scale + s, If(op = "/", Math.Max(6, scale), Math.Max(scale, s)))
            If c IsNot Nothing AndAlso (c.Kind = CK.Dec OrElse (c.Kind = CK.Money AndAlso res Is Nothing)) Then res = c
            If k < e.Count Then op = e(k).Text : st = k + 1
        Next
        If res IsNot Nothing AndAlso res.Kind = CK.Dec Then res.Prec = 38 : res.Scale = Math.Min(scale, 10)
        Return res
    End Function

    Private Sub CreateFrom(target As String, cols As List(Of ColInfo))
        Dim defs = cols.Select(Function(c) Q(c.Name) & " " & c.Decl() & If(c.Kind >= CK.NVarChar AndAlso c.Kind <> CK.VarBinary, " COLLATE TSQL", ""))
        RawExec($"CREATE TABLE {target} ({String.Join(", ", defs)})")
        For Each c In cols.Where(Function(x) x.Identity) : IdentityTrigger(target, c.Name) : Next
    End Sub

    ''' <summary>IDENTITY: a row inserted without a value gets MAX + 1.</summary>
    Private Sub IdentityTrigger(target As String, col As String)
        ' The next value is MAX + 1 of the rows present, so once the highest rows are deleted
        ' their values are reused, unlike SQL Server, whose identity seed never goes back. A row
        ' inserted with an explicit value keeps it.
        Dim k = target.IndexOf(".""")
        Dim prefix = target.Substring(0, k), local = target.Substring(k + 1)
        Dim trg = prefix & "." & Q("identity_" & local.Trim(""""c) & "_" & col)
        col = Q(col)
        RawExec($"CREATE TRIGGER {trg} AFTER INSERT ON {local} FOR EACH ROW WHEN NEW.{col} IS NULL BEGIN " &
                 $"UPDATE {local} SET {col} = (SELECT IFNULL(MAX({col}), 0) + 1 FROM {local}) WHERE rowid = NEW.rowid; END")
    End Sub

    Private Sub InsertRows(target As String, cols As List(Of ColInfo), rows As List(Of Object()))
        If rows.Count = 0 Then Return
        Using c = Conn.CreateCommand()
            c.CommandText = $"INSERT INTO {target} VALUES ({String.Join(",", cols.Select(Function(x, k) "@p" & k))})"
            For Each r In rows
                c.Parameters.Clear()
                For k = 0 To cols.Count - 1 : c.Parameters.AddWithValue("@p" & k, If(r(k), DBNull.Value)) : Next
                c.ExecuteNonQuery()
            Next
        End Using
    End Sub
End Class
