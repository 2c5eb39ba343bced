Imports System.Text

''' <summary>DDL, procedures and functions, catalog views.</summary>
Partial Public Class Session
    Private Shared ReadOnly TextTypes As String() = {"VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "TEXT", "NTEXT", "SYSNAME", "UNIQUEIDENTIFIER", "XML"}

    ''' <summary>Encodes a T-SQL column type as a SQLite declared type that keeps its parameters (NVARCHAR(50) -> NVARCHAR_50);
    ''' DECIMAL/NUMERIC/MONEY end in _REAL (REAL affinity) so whole amounts still compute as decimals.</summary>
    Private Shared Function TypeEnc(t As List(Of Tok), ByRef i As Integer) As String
        Dim nm = t(i).Text.ToUpperInvariant()
        i += 1
        Dim args As New List(Of String)
        If i < t.Count AndAlso t(i).Kind = TK.LP Then
            Dim m = Match(t, i)
            For k = i + 1 To m - 1
                If t(k).Kind <> TK.Comma Then args.Add(t(k).Text.ToUpperInvariant())
            Next
            i = m + 1
        End If
        Select Case nm
            Case "INTEGER" : nm = "INT"
            Case "DEC" : nm = "DECIMAL"
            Case "TEXT" : Return "VARCHAR_MAX"
            Case "NTEXT", "XML" : Return "NVARCHAR_MAX"
            Case "SYSNAME" : Return "NVARCHAR_128"
            Case "UNIQUEIDENTIFIER" : Return "NVARCHAR_36"
            Case "IMAGE" : Return "VARBINARY_MAX"
            ' REAL and FLOAT share one declared type here, while SQL Server keeps REAL as
            ' float(24) and FLOAT as float(53).
            Case "REAL", "FLOAT" : Return "FLOAT"
            Case "MONEY", "SMALLMONEY" : Return nm & "_REAL"
            ' DATETIME2 and DATETIMEOFFSET map to DATETIME, so the offset and extra fractional
            ' precision SQL Server keeps for them get no type of their own here.
            Case "DATETIME2", "DATETIMEOFFSET" : Return "DATETIME"
        End Select
        Select Case nm
            Case "DECIMAL", "NUMERIC"
                Return $"{nm}_{If(args.Count > 0, args(0), "18")}_{If(args.Count > 1, args(1), "0")}_REAL"
            Case "VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "VARBINARY", "BINARY"
                Return nm & "_" & If(args.Count > 0, args(0), "1")
        End Select
        Return nm
    End Function

    ''' <summary>One column definition of CREATE TABLE / ALTER TABLE ADD.</summary>
    Private Function ColDef(d As List(Of Tok), ByRef identity As Boolean) As String
        Dim sb As New StringBuilder(Q(d(0).Text) & " ")
        Dim i = 1
        ' Computed columns raise an error here, though SQL Server supports them.
        If i >= d.Count OrElse d(i).IsW("AS") Then Throw New SqlError("Computed columns are not supported by the stand-in.")
        Dim typ = TypeEnc(d, i)
        Dim rest As New StringBuilder
        identity = False
        While i < d.Count
            Dim x = d(i)
            If x.IsW("NOT") Then
                rest.Append(" NOT NULL") : i += 2
            ElseIf x.IsW("IDENTITY") Then
                identity = True : i += 1
                ' The IDENTITY seed and increment in parentheses are skipped, while SQL Server
                ' starts and steps the column by them.
                If i < d.Count AndAlso d(i).Kind = TK.LP Then i = Match(d, i) + 1
            ElseIf x.IsW("DEFAULT") Then
                i += 1
                Dim a = i
                If d(i).Kind = TK.Op Then i += 1
                If d(i).Kind = TK.LP Then
                    i = Match(d, i) + 1
                ElseIf i + 1 < d.Count AndAlso d(i + 1).Kind = TK.LP Then
                    i = Match(d, i + 1) + 1
                Else
                    i += 1
                End If
                rest.Append(" DEFAULT (" & Translate(Rng(d, a, i)) & ")")
            ElseIf x.IsW("CONSTRAINT", "COLLATE") Then
                ' A column COLLATE clause is skipped and text columns get the case-insensitive
                ' TSQL collation, so a case-sensitive collation SQL Server would honor has no
                ' effect.
                i += 2
            ElseIf x.IsW("PRIMARY") Then
                rest.Append(" PRIMARY KEY") : i += 2
            ElseIf x.IsW("UNIQUE") Then
                rest.Append(" UNIQUE") : i += 1
            ElseIf x.Kind = TK.LP Then
                i = Match(d, i) + 1
            Else
                i += 1
            End If
        End While
        sb.Append(typ)
        If identity Then sb.Append(" IDENTITY") : rest.Replace(" NOT NULL", "")
        If TextTypes.Any(Function(tt) typ.StartsWith(tt & "_")) Then sb.Append(" COLLATE TSQL")
        Return sb.ToString() & rest.ToString()
    End Function

    Private Sub DoCreate(t As List(Of Tok), sc As Scope)
        Dim what = If(t.Count > 1, t(1).U, "")
        Dim i = 2
        Select Case what
            Case "TABLE"
                Dim target = ResolveTable(NameAt(t, i))
                Dim m = Match(t, i)
                Dim defs As New List(Of String), idents As New List(Of String)
                For Each d In SplitTop(t, i + 1, m)
                    If d(0).IsW("CONSTRAINT") Then d = Rng(d, 2)
                    ' FOREIGN KEY, CHECK and INDEX entries fall through with no effect, so those
                    ' constraints are not enforced as they are in SQL Server.
                    If d(0).IsW("PRIMARY", "UNIQUE") Then
                        Dim lp = d.FindIndex(Function(x) x.Kind = TK.LP)
                        Dim names = Rng(d, lp + 1, Match(d, lp)).Where(Function(x) x.Kind = TK.QName OrElse x.IsName).Select(Function(x) Q(x.Text))
                        defs.Add(If(d(0).IsW("PRIMARY"), "PRIMARY KEY", "UNIQUE") & " (" & String.Join(", ", names) & ")")
                    ElseIf d(0).IsW("FOREIGN", "CHECK", "INDEX") Then
                    Else
                        Dim ident As Boolean
                        defs.Add(ColDef(d, ident))
                        If ident Then idents.Add(d(0).Text)
                    End If
                Next
                RawExec($"CREATE TABLE {target} ({String.Join(", ", defs)})")
                For Each c In idents : IdentityTrigger(target, c) : Next
            Case "DATABASE"
                Dim nm = NameAt(t, i)(0)
                Catalog.Create(nm)
                If TranCount = 0 Then Attach(nm)
            ' CREATE SCHEMA, INDEX and STATISTICS are accepted and do nothing, while SQL Server
            ' creates the object.
            Case "SCHEMA", "INDEX", "UNIQUE", "NONCLUSTERED", "CLUSTERED", "STATISTICS"
            Case Else
                Throw New SqlError($"CREATE {what} is not supported by the SQL Server stand-in.")
        End Select
        DoneTok(0, 0, False)
    End Sub

    Private Sub DoDrop(t As List(Of Tok))
        Dim what = t(1).U
        Dim i = 2
        Dim ifExists = t.Count > 3 AndAlso t(2).IsW("IF")
        If ifExists Then i = 4
        Select Case what
            Case "TABLE"
                For Each n In SplitTop(t, i, t.Count)
                    Dim k = 0
                    RawExec("DROP TABLE " & If(ifExists, "IF EXISTS ", "") & ResolveTable(NameAt(n, k)))
                Next
            Case "PROC", "PROCEDURE", "FUNCTION"
                Dim nm = NameAt(t, i)
                Dim dbn = If(nm.Count >= 3 AndAlso nm(0) <> "", nm(0), Db)
                Dim sch = If(nm.Count >= 2 AndAlso nm(nm.Count - 2) <> "", nm(nm.Count - 2), "dbo")
                Using c = Conn.CreateCommand()
                    c.CommandText = $"DELETE FROM {Attach(dbn)}.__procs WHERE schema_name = @s AND name = @n"
                    c.Parameters.AddWithValue("@s", sch) : c.Parameters.AddWithValue("@n", nm(nm.Count - 1))
                    ' The type column is not filtered, so DROP FUNCTION also removes a procedure
                    ' of that name, where SQL Server refuses a DROP whose kind does not match the
                    ' object.
                    If c.ExecuteNonQuery() = 0 AndAlso Not ifExists Then Throw New SqlError($"Cannot drop the procedure '{nm(nm.Count - 1)}', because it does not exist.", 3701)
                End Using
            Case "INDEX", "STATISTICS", "SCHEMA"
            Case Else
                Throw New SqlError($"DROP {what} is not supported by the SQL Server stand-in.")
        End Select
        DoneTok(0, 0, False)
    End Sub

    Private Sub DoAlter(t As List(Of Tok))
        If Not t(1).IsW("TABLE") Then Throw New SqlError("ALTER " & t(1).Text & " is not supported by the SQL Server stand-in.")
        Dim i = 2
        Dim target = ResolveTable(NameAt(t, i))
        If t(i).IsW("ADD") Then
            For Each d In SplitTop(t, i + 1, t.Count)
                ' Constraints added by ALTER TABLE ADD are skipped without effect, unlike SQL
                ' Server.
                If d(0).IsW("CONSTRAINT", "PRIMARY", "FOREIGN", "CHECK", "UNIQUE") Then Continue For
                Dim ident As Boolean
                RawExec($"ALTER TABLE {target} ADD COLUMN {ColDef(d, ident)}")
            Next
        ElseIf t(i).IsW("DROP") AndAlso t(i + 1).IsW("COLUMN") Then
            For Each d In SplitTop(t, i + 2, t.Count)
                RawExec($"ALTER TABLE {target} DROP COLUMN {Q(d(0).Text)}")
            Next
        ElseIf Not t(i).IsW("DROP") Then
            Throw New SqlError("This ALTER TABLE form is not supported by the SQL Server stand-in.")
        End If
        DoneTok(0, 0, False)
    End Sub

    ' ---- procedures and functions ----

    Private Sub StoreProc(s As Stmt)
        Dim t = s.Toks
        Dim k = t.FindIndex(Function(x) x.IsW("PROC", "PROCEDURE", "FUNCTION"))
        Dim isAlter = t(0).IsW("ALTER") OrElse t(1).IsW("OR")
        Dim i = k + 1
        Dim nm = NameAt(t, i)
        Dim dbn = If(nm.Count >= 3 AndAlso nm(0) <> "", nm(0), Db)
        Dim sch = If(nm.Count >= 2 AndAlso nm(nm.Count - 2) <> "", nm(nm.Count - 2), "dbo")
        Dim name = nm(nm.Count - 1)
        Dim def = "CREATE " & s.Text.Substring(t(k).Pos - t(0).Pos)
        Dim sal = Attach(dbn)
        Dim exists = LoadDef(sal, sch, name) IsNot Nothing
        If Not isAlter AndAlso ObjectId($"[{dbn}].[{sch}].[{name}]") IsNot Nothing Then Throw New SqlError($"There is already an object named '{name}' in the database.", 2714)
        If Not exists AndAlso t(0).IsW("ALTER") Then Throw New SqlError($"Invalid object name '{name}'.", 208)
        Using c = Conn.CreateCommand()
            c.CommandText = $"INSERT OR REPLACE INTO {sal}.__procs (schema_name, name, type, definition, created, modified) VALUES " &
                $"(@s, @n, @t, @d, COALESCE((SELECT created FROM {sal}.__procs WHERE schema_name = @s AND name = @n), {NowSql}), {NowSql})"
            c.Parameters.AddWithValue("@s", sch) : c.Parameters.AddWithValue("@n", name)
            c.Parameters.AddWithValue("@t", If(t(k).IsW("FUNCTION"), "FUNCTION", "PROCEDURE")) : c.Parameters.AddWithValue("@d", def)
            c.ExecuteNonQuery()
        End Using
        DoneTok(0, 0, False)
    End Sub

    Private Function LoadDef(sal As String, sch As String, name As String) As String
        Using c = Conn.CreateCommand()
            c.CommandText = $"SELECT definition FROM {sal}.__procs WHERE name = @n AND (schema_name = @s OR @s = '') ORDER BY schema_name <> 'dbo' LIMIT 1"
            c.Parameters.AddWithValue("@s", sch) : c.Parameters.AddWithValue("@n", name)
            Return TryCast(c.ExecuteScalar(), String)
        End Using
    End Function

    ''' <summary>Finds and parses a procedure or function (cached by its text).</summary>
    Private Function FindProc(nm As List(Of String)) As ProcDef
        Dim dbn = If(nm.Count >= 3 AndAlso nm(nm.Count - 3) <> "", nm(nm.Count - 3), Db)
        Dim sch = If(nm.Count >= 2, nm(nm.Count - 2), "")
        Dim name = nm(nm.Count - 1)
        Dim text = LoadDef(Attach(dbn), sch, name)
        If text Is Nothing Then Throw New SqlError($"Could not find stored procedure '{name}'.", 2812)
        SyncLock procCache
            Dim pd As ProcDef = Nothing
            If procCache.TryGetValue(dbn & "|" & text, pd) Then Return pd
        End SyncLock
        Dim p As New ProcDef With {.Db = Catalog.Find(dbn), .Name = name}
        Dim t = Lexer.Lex(text)
        Dim i = t.FindIndex(Function(x) x.IsW("PROC", "PROCEDURE", "FUNCTION"))
        p.IsFunc = t(i).IsW("FUNCTION")
        i += 1
        NameAt(t, i)
        Dim stopAt = t.FindIndex(i, Function(x) x.IsW("AS", "RETURNS"))
        Dim a = i, b = stopAt
        If i < t.Count AndAlso t(i).Kind = TK.LP Then a = i + 1 : b = Match(t, i) : stopAt = t.FindIndex(b, Function(x) x.IsW("AS", "RETURNS"))
        For Each d In SplitTop(t, a, b)
            If d.Count = 0 OrElse d(0).Kind <> TK.Var Then Continue For
            Dim k = 1
            If d(k).IsW("AS") Then k += 1
            Dim eq = d.FindIndex(Function(x) x.Kind = TK.Op AndAlso x.Text = "=")
            Dim te = d.FindIndex(k, Function(x) x.IsW("OUTPUT", "OUT", "READONLY"))
            Dim typEnd = If(eq > 0, eq, If(te > 0, te, d.Count))
            Dim dflt As List(Of Tok) = Nothing
            If eq > 0 Then dflt = Rng(d, eq + 1, If(te > eq, te, d.Count))
            p.Params.Add((d(0).Text, TypeText(d, k, typEnd), dflt))
        Next
        i = stopAt
        If t(i).IsW("RETURNS") Then
            Dim asAt = t.FindIndex(i, Function(x) x.IsW("AS"))
            p.RetType = TypeText(t, i + 1, asAt)
            Dim w = p.RetType.IndexOf("WITH", StringComparison.OrdinalIgnoreCase)
            If w > 0 Then p.RetType = p.RetType.Substring(0, w)
            i = asAt
        End If
        p.Body = StmtParser.Parse(text.Substring(t(i + 1).Pos))
        SyncLock procCache
            procCache(dbn & "|" & text) = p
        End SyncLock
        Return p
    End Function

    ''' <summary>Runs a procedure (or function) with arguments; returns the RETURN value.</summary>
    Public Function CallProc(name As List(Of Tok), args As List(Of Arg), caller As Scope) As Object
        Dim i = 0
        Dim nm = NameAt(name, i)
        Dim last = nm(nm.Count - 1).ToLowerInvariant()
        If last = "sp_executesql" Then
            Dim sc As New Scope
            For Each a In args.Skip(2)
                sc.Vars(a.Name) = New VarV With {.Value = a.Value, .Type = a.Type}
            Next
            procDepth += 1
            Try
                If args.Count > 0 Then ExecText(ToStr(args(0).Value), sc)
                For Each a In args.Skip(2)
                    a.Value = sc.Vars(a.Name).Value
                Next
            Finally
                procDepth -= 1
            End Try
            Return 0
        End If
        If last.StartsWith("sp_tablecollations") Then TableCollations(ToStr(args(0).Value)) : Return 0
        If last = "sp_reset_connection" Then ResetSession() : Return 0
        Dim p = FindProc(nm)
        Dim scope As New Scope
        ' Arguments with no matching parameter are ignored, while SQL Server raises error 8144 for
        ' too many arguments.
        For k = 0 To p.Params.Count - 1
            Dim pr = p.Params(k)
            Dim a = args.FirstOrDefault(Function(x) x.Name.Equals(pr.Name, StringComparison.OrdinalIgnoreCase))
            If a Is Nothing AndAlso k < args.Count AndAlso args(k).Name = "" Then a = args(k)
            Dim v As Object
            If a IsNot Nothing AndAlso Not a.IsDefault Then
                v = a.Value
            ElseIf pr.Def IsNot Nothing Then
                v = Eval(pr.Def, scope)
            Else
                Throw New SqlError($"Procedure or function '{p.Name}' expects parameter '{pr.Name}', which was not supplied.", 201)
            End If
            scope.Vars(pr.Name) = New VarV With {.Value = CastTo(v, pr.Type), .Type = pr.Type}
        Next
        Dim oldDb = Db
        procDepth += 1
        Try
            Db = p.Db
            For Each s In p.Body
                ExecStmt(s, scope)
                If scope.Returned Then Exit For
            Next
        Finally
            procDepth -= 1
            Db = oldDb
        End Try
        If p.IsFunc Then Return CastTo(scope.RetVal, p.RetType)
        Return scope.RetVal
    End Function

    Private Sub DoExec(t As List(Of Tok), sc As Scope)
        Dim i = If(t(0).IsW("EXEC", "EXECUTE"), 1, 0)
        If i < t.Count AndAlso t(i).Kind = TK.LP Then
            Dim sql = ToStr(Eval(Rng(t, i), sc))
            procDepth += 1
            Try
                ExecText(sql, New Scope)
            Finally
                procDepth -= 1
            End Try
            DoneTok(0, &HE0, False)
            Return
        End If
        Dim retVar As String = Nothing
        If t(i).Kind = TK.Var AndAlso i + 1 < t.Count AndAlso t(i + 1).Text = "=" Then retVar = t(i).Text : i += 2
        Dim a = i
        NameAt(t, i)
        Dim name = Rng(t, a, i)
        Dim args As New List(Of Arg)
        For Each d In SplitTop(t, i, t.Count)
            Dim ar As New Arg With {.Name = ""}
            If d.Count > 2 AndAlso d(0).Kind = TK.Var AndAlso d(1).Text = "=" Then ar.Name = d(0).Text : d = Rng(d, 2)
            ' The OUTPUT keyword is only stripped: no value is copied back to the caller's
            ' variable after the call, unlike SQL Server.
            If d.Count > 0 AndAlso d(d.Count - 1).IsW("OUTPUT", "OUT") Then d = Rng(d, 0, d.Count - 1)
            If d.Count = 1 AndAlso d(0).IsW("DEFAULT") Then ar.IsDefault = True Else ar.Value = Eval(d, sc)
            args.Add(ar)
        Next
        Dim rv = CallProc(name, args, sc)
        ' An undeclared return variable is skipped silently here, while SQL Server rejects the
        ' batch with "Must declare the scalar variable".
        If retVar IsNot Nothing AndAlso sc.Vars.ContainsKey(retVar) Then sc.Vars(retVar).Value = If(rv, 0L)
        DoneTok(0, &HE0, False)
    End Sub

    ''' <summary>A scalar function called from SQL (tsql_udf).</summary>
    Public Function CallFunc(dbn As String, qname As String, args As Object()) As Object
        Dim parts As New List(Of Tok) From {New Tok(TK.QName, dbn), New Tok(TK.Dot, "."), New Tok(TK.QName, qname.Substring(0, qname.IndexOf("."c))),
            New Tok(TK.Dot, "."), New Tok(TK.QName, qname.Substring(qname.IndexOf("."c) + 1))}
        Dim saveOut = Out, saveVars = lastVars
        Out = New TokWriter
        Try
            Return CallProc(parts, args.Select(Function(v) New Arg With {.Name = "", .Value = If(IsNull(v), Nothing, v)}).ToList(), Nothing)
        Finally
            Out = saveOut : lastVars = saveVars
        End Try
    End Function

    ' ---- catalog views ----

    Private Sub MakeTemp(name As String, cols As String, rows As List(Of Object()))
        RawExec($"DROP TABLE IF EXISTS temp.{Q(name)}")
        RawExec($"CREATE TABLE temp.{Q(name)} ({cols})")
        If rows.Count = 0 Then Return
        Using c = Conn.CreateCommand()
            c.CommandText = $"INSERT INTO temp.{Q(name)} VALUES ({String.Join(",", Enumerable.Range(0, rows(0).Length).Select(Function(k) "@p" & k))})"
            For Each r In rows
                c.Parameters.Clear()
                For k = 0 To r.Length - 1 : c.Parameters.AddWithValue("@p" & k, If(r(k), DBNull.Value)) : Next
                c.ExecuteNonQuery()
            Next
        End Using
    End Sub

    Private Function Rows(sql As String) As List(Of Object())
        Dim r As New List(Of Object())
        Using c = Conn.CreateCommand()
            c.CommandText = sql
            Using rd = c.ExecuteReader()
                While rd.Read()
                    Dim v(rd.FieldCount - 1) As Object
                    For k = 0 To v.Length - 1 : v(k) = If(rd.IsDBNull(k), Nothing, rd.GetValue(k)) : Next
                    r.Add(v)
                End While
            End Using
        End Using
        Return r
    End Function

    Private Function SysDatabases() As String
        Dim names = Catalog.Names()
        MakeTemp("sysdatabases", "name NVARCHAR_128 COLLATE TSQL, dbid SMALLINT, database_id INT",
                 names.Select(Function(n, k) New Object() {n, CLng(k + 1), CLng(k + 1)}).ToList())
        Return "temp.""sysdatabases"""
    End Function

    ''' <summary>The tables of a database as (schema, name) pairs.</summary>
    Private Function Tables(sal As String) As List(Of String())
        Return Rows($"SELECT name FROM {sal}.sqlite_master WHERE type = 'table' AND name LIKE '%.%' ORDER BY name").
            Select(Function(r) New String() {CStr(r(0)).Substring(0, CStr(r(0)).IndexOf("."c)), CStr(r(0)).Substring(CStr(r(0)).IndexOf("."c) + 1)}).ToList()
    End Function

    ''' <summary>Fills a temp table that stands for db.INFORMATION_SCHEMA.view and returns its name.</summary>
    Private Function InfoSchema(dbn As String, view As String) As String
        Dim sal = Attach(dbn)
        Dim real = Catalog.Find(dbn)
        Dim tn = real & ".INFORMATION_SCHEMA." & view
        Dim nv = " NVARCHAR_128 COLLATE TSQL"
        Dim rowsOut As New List(Of Object())
        Select Case view
            Case "TABLES"
                ' Only SQLite tables are listed, each as BASE TABLE, so views do not appear as
                ' they would in SQL Server.
                For Each t In Tables(sal) : rowsOut.Add({real, t(0), t(1), "BASE TABLE"}) : Next
                MakeTemp(tn, $"TABLE_CATALOG{nv}, TABLE_SCHEMA{nv}, TABLE_NAME{nv}, TABLE_TYPE{nv}", rowsOut)
            Case "COLUMNS", "KEY_COLUMN_USAGE", "TABLE_CONSTRAINTS"
                Dim keys As New List(Of Object()), cons As New List(Of Object())
                For Each t In Tables(sal)
                    Dim pk = 0
                    For Each c In Rows($"PRAGMA {sal}.table_info({Lit(t(0) & "." & t(1))})")
                        Dim ci = ColInfo.FromDecl(CStr(c(1)), CStr(c(2)))
                        Dim baseName = CStr(c(2)).Split("_"c, " "c)(0).ToLowerInvariant()
                        Dim len As Object = Nothing, prec As Object = Nothing, scale As Object = Nothing
                        If ci IsNot Nothing Then
                            Select Case ci.Kind
                                Case CK.NVarChar, CK.VarChar, CK.NChar, CK.Char, CK.VarBinary : len = CLng(ci.Size)
                                Case CK.Dec : prec = CLng(ci.Prec) : scale = CLng(ci.Scale)
                                Case CK.Int : prec = 10L : scale = 0L
                                Case CK.BigInt : prec = 19L : scale = 0L
                                Case CK.SmallInt : prec = 5L : scale = 0L
                                Case CK.TinyInt : prec = 3L : scale = 0L
                                Case CK.Money : prec = 19L : scale = 4L
                                Case CK.Float : prec = 53L
                            End Select
                        End If
                        rowsOut.Add({real, t(0), t(1), c(1), CLng(c(0)) + 1, If(c(4) Is Nothing, Nothing, "(" & CStr(c(4)) & ")"),
                                     If(CLng(c(3)) = 1, "NO", "YES"), baseName, len, prec, scale, If(ci IsNot Nothing AndAlso ci.Identity, 1L, 0L)})
                        ' Constraint names are always PK_ plus the table name, not the declared or
                        ' generated name SQL Server would report.
                        If CLng(c(5)) > 0 Then keys.Add({"PK_" & t(1), real, t(0), t(1), c(1), c(5)}) : pk += 1
                    Next
                    If pk > 0 Then cons.Add({real, t(0), "PK_" & t(1), t(0), t(1), "PRIMARY KEY"})
                Next
                If view = "COLUMNS" Then
                    MakeTemp(tn, $"TABLE_CATALOG{nv}, TABLE_SCHEMA{nv}, TABLE_NAME{nv}, COLUMN_NAME{nv}, ORDINAL_POSITION INT, COLUMN_DEFAULT NVARCHAR_4000, " &
                             $"IS_NULLABLE VARCHAR_3, DATA_TYPE{nv}, CHARACTER_MAXIMUM_LENGTH INT, NUMERIC_PRECISION TINYINT, NUMERIC_SCALE INT, IS_IDENTITY INT", rowsOut)
                ElseIf view = "KEY_COLUMN_USAGE" Then
                    MakeTemp(tn, $"CONSTRAINT_NAME{nv}, TABLE_CATALOG{nv}, TABLE_SCHEMA{nv}, TABLE_NAME{nv}, COLUMN_NAME{nv}, ORDINAL_POSITION INT", keys)
                Else
                    MakeTemp(tn, $"CONSTRAINT_CATALOG{nv}, CONSTRAINT_SCHEMA{nv}, CONSTRAINT_NAME{nv}, TABLE_SCHEMA{nv}, TABLE_NAME{nv}, CONSTRAINT_TYPE{nv}", cons)
                End If
            Case "ROUTINES"
                For Each r In Rows($"SELECT schema_name, name, type, definition, created, modified FROM {sal}.__procs ORDER BY schema_name, name")
                    Dim dt As Object = Nothing
                    If CStr(r(2)) = "FUNCTION" Then
                        Try : dt = FindProc(New List(Of String) From {real, CStr(r(0)), CStr(r(1))}).RetType.Split("("c)(0).Trim().ToLowerInvariant() : Catch : End Try
                    End If
                    rowsOut.Add({real, r(0), r(1), real, r(0), r(1), r(2), r(3), dt, r(4), r(5)})
                Next
                MakeTemp(tn, $"SPECIFIC_CATALOG{nv}, SPECIFIC_SCHEMA{nv}, SPECIFIC_NAME{nv}, ROUTINE_CATALOG{nv}, ROUTINE_SCHEMA{nv}, ROUTINE_NAME{nv}, " &
                         $"ROUTINE_TYPE NVARCHAR_20, ROUTINE_DEFINITION NVARCHAR_MAX, DATA_TYPE{nv}, CREATED DATETIME, LAST_ALTERED DATETIME", rowsOut)
            Case Else
                Throw New SqlError($"Invalid object name 'INFORMATION_SCHEMA.{view}'.", 208)
        End Select
        Return "temp." & Q(tn)
    End Function

    ''' <summary>sp_tablecollations_100 as SqlBulkCopy reads it: one row per column.</summary>
    Private Sub TableCollations(objName As String)
        Dim t = Lexer.Lex(objName)
        Dim i = 0
        Dim nm = NameAt(t, i)
        Dim target = ResolveTable(nm)
        Dim cols As List(Of ColInfo) = Nothing
        Dim c0 = Query($"SELECT * FROM {target} LIMIT 0", Nothing, cols)
        Dim rows = cols.Select(Function(c, k) New Object() {CLng(k + 1), c.Name, Nothing,
            If(c.Kind >= CK.NVarChar AndAlso c.Kind <> CK.VarBinary, "SQL_Latin1_General_CP1_CI_AS", Nothing)}).ToList()
        Dim meta As New List(Of ColInfo) From {New ColInfo With {.Name = "colid", .Kind = CK.Int}, New ColInfo With {.Name = "name", .Kind = CK.NVarChar, .Size = 128},
            New ColInfo With {.Name = "tds_collation", .Kind = CK.VarBinary, .Size = 5}, New ColInfo With {.Name = "collation_name", .Kind = CK.NVarChar, .Size = 128}}
        SendRows(meta, rows)
    End Sub
    ''' <summary>OBJECT_ID: a number when the table, procedure or function exists, else NULL.</summary>
    Public Function ObjectId(name As String) As Object
        Dim t = Lexer.Lex(name)
        Dim i = 0
        Dim nm = NameAt(t, i)
        If nm.Count = 0 Then Return Nothing
        Dim n = nm(nm.Count - 1)
        Dim sch = If(nm.Count >= 2 AndAlso nm(nm.Count - 2) <> "", nm(nm.Count - 2), "dbo")
        Dim dbn = If(nm.Count >= 3 AndAlso nm(nm.Count - 3) <> "", nm(nm.Count - 3), Db)
        Dim sal As String, tname As String
        If n.StartsWith("#") Then
            sal = "temp" : tname = n
        Else
            If Catalog.Find(dbn) Is Nothing Then Return Nothing
            sal = Attach(dbn) : tname = sch & "." & n
        End If
        Using c = Conn.CreateCommand()
            c.CommandText = $"SELECT 1 FROM {sal}.sqlite_master WHERE type = 'table' AND name = @n COLLATE NOCASE" &
                If(sal = "temp", "", $" UNION ALL SELECT 1 FROM {sal}.__procs WHERE schema_name = @s AND name = @o")
            c.Parameters.AddWithValue("@n", tname) : c.Parameters.AddWithValue("@s", sch) : c.Parameters.AddWithValue("@o", n)
            If c.ExecuteScalar() Is Nothing Then Return Nothing
        End Using
        ' The number is a 31-bit hash of the lowercased qualified name, not a stored ID as in SQL
        ' Server, so distinct objects can share a number.
        Return CLng((dbn & "." & tname).ToLowerInvariant().GetHashCode() And &H7FFFFFFF)
    End Function
End Class
