Imports System.Text

''' <summary>T-SQL to SQLite translation of one statement's tokens.</summary>
Partial Public Class Session
    Private trVars As HashSet(Of String)

    Private Shared ReadOnly FuncMap As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"ISNULL", "ifnull"}, {"LEN", "tsql_len"}, {"SUBSTRING", "substr"}, {"LEFT", "tsql_left"}, {"RIGHT", "tsql_right"},
        {"YEAR", "tsql_year"}, {"MONTH", "tsql_month"}, {"DAY", "tsql_day"}, {"DATEADD", "tsql_dateadd"}, {"DATEDIFF", "tsql_datediff"},
        {"OBJECT_ID", "tsql_object_id"}, {"DB_NAME", "tsql_db_name"}, {"SERVERPROPERTY", "tsql_serverproperty"}}

    ''' <summary>Date literals are stored like date parameters (yyyy-MM-dd HH:mm:ss.fff) so they compare equal.</summary>
    Private Shared ReadOnly IsoDate As New Text.RegularExpressions.Regex("^\d{4}-\d{2}-\d{2}( \d{2}:\d{2}(:\d{2}(\.\d{1,3})?)?)?$")
    Private Shared ReadOnly NowSql As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"

    Public Shared Function Q(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
    Public Shared Function Lit(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>Translates tokens to SQLite text; the @variables used are collected for binding.</summary>
    Public Function Translate(toks As List(Of Tok)) As String
        Dim outer = trVars Is Nothing
        If outer Then trVars = New HashSet(Of String) : trTables.Clear()
        Try
            Return Emit(Tr(toks))
        Finally
            If outer Then lastVars = trVars : trVars = Nothing
        End Try
    End Function
    Private lastVars As HashSet(Of String)
    ''' <summary>The SQLite tables the last statement's translation named (DoSelect reads their column types).</summary>
    Private trTables As New List(Of String)

    Private Function Sub1(toks As List(Of Tok), a As Integer, b As Integer) As Tok
        Return New Tok(TK.Raw, Emit(Tr(toks.GetRange(a, b - a))))
    End Function

    Private Shared Function Match(t As List(Of Tok), i As Integer) As Integer
        Dim d = 0
        For k = i To t.Count - 1
            If t(k).Kind = TK.LP Then d += 1
            If t(k).Kind = TK.RP Then d -= 1 : If d = 0 Then Return k
        Next
        Throw New SqlError("Incorrect syntax: missing ')'.", 102)
    End Function

    ''' <summary>Positions of commas at nesting level 1 between ( at i and its ) at j.</summary>
    Private Shared Function ArgCommas(t As List(Of Tok), i As Integer, j As Integer) As List(Of Integer)
        Dim r As New List(Of Integer), d = 0
        For k = i + 1 To j - 1
            If t(k).Kind = TK.LP Then d += 1
            If t(k).Kind = TK.RP Then d -= 1
            If d = 0 AndAlso t(k).Kind = TK.Comma Then r.Add(k)
        Next
        Return r
    End Function

    Private Function Tr(src As List(Of Tok)) As List(Of Tok)
        Dim o As New List(Of Tok)
        Dim inFrom As New Dictionary(Of Integer, Boolean)
        Dim depth = 0
        Dim i = 0
        While i < src.Count
            Dim x = src(i)
            Dim prev = If(i > 0, src(i - 1), Nothing)
            Dim prev2 = If(i > 1, src(i - 2), Nothing)
            Select Case x.Kind
                Case TK.LP : depth += 1 : o.Add(x) : i += 1 : Continue While
                Case TK.RP : inFrom.Remove(depth) : depth -= 1 : o.Add(x) : i += 1 : Continue While
                Case TK.Str
                    Dim txt = x.Text
                    If IsoDate.IsMatch(txt) Then txt = DateStr(ToDate(txt))
                    o.Add(New Tok(TK.Raw, Lit(txt))) : i += 1 : Continue While
                Case TK.Var
                    Dim nm = If(x.Text.StartsWith("@@"), "@__" & x.Text.Substring(2), x.Text)
                    trVars.Add(nm)
                    o.Add(New Tok(TK.Raw, nm)) : i += 1 : Continue While
                Case TK.Word, TK.QName
                Case Else : o.Add(x) : i += 1 : Continue While
            End Select
            Dim nxt = If(i + 1 < src.Count, src(i + 1), Nothing)
            If x.Kind = TK.Word AndAlso Lexer.Keywords.Contains(x.U) AndAlso Not (x.IsW("LEFT", "RIGHT") AndAlso nxt IsNot Nothing AndAlso nxt.Kind = TK.LP) Then
                Select Case x.U
                    Case "FROM" : inFrom(depth) = True
                    Case "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "ON", "SET", "EXCEPT", "INTERSECT" : inFrom(depth) = False
                    ' The collation name after COLLATE is dropped along with the keyword, so the
                    ' comparison keeps SQLite's default collation, whereas SQL Server applies the
                    ' named collation.
                    Case "COLLATE" : i += 2 : Continue While
                    Case "WITH"
                        ' A WITH followed directly by a parenthesised list is skipped up to its
                        ' closing parenthesis, so table hints have no effect here, unlike SQL
                        ' Server, which applies them.
                        If nxt IsNot Nothing AndAlso nxt.Kind = TK.LP Then i = Match(src, i + 1) + 1 : Continue While
                End Select
                o.Add(x) : i += 1 : Continue While
            End If
            If x.IsW("CURRENT_TIMESTAMP") Then o.Add(New Tok(TK.Raw, NowSql)) : i += 1 : Continue While
            ' multi-part name
            Dim parts As New List(Of String)
            Dim j = i
            parts.Add(src(j).Text) : j += 1
            While j < src.Count AndAlso src(j).Kind = TK.Dot
                If j + 1 < src.Count AndAlso src(j + 1).Kind = TK.Dot Then
                    parts.Add("") : j += 1
                ElseIf j + 1 < src.Count AndAlso (src(j + 1).Kind = TK.Word OrElse src(j + 1).Kind = TK.QName) Then
                    parts.Add(src(j + 1).Text) : j += 2
                ElseIf j + 1 < src.Count AndAlso src(j + 1).Kind = TK.Op AndAlso src(j + 1).Text = "*" Then
                    Exit While
                Else
                    Exit While
                End If
            End While
            nxt = If(j < src.Count, src(j), Nothing)
            Dim isTable = prev IsNot Nothing AndAlso (prev.IsW("FROM", "JOIN", "INTO", "UPDATE", "TABLE") OrElse
                (prev.Kind = TK.Comma AndAlso inFrom.ContainsKey(depth) AndAlso inFrom(depth)) OrElse
                (prev.IsW("EXISTS") AndAlso prev2 IsNot Nothing AndAlso prev2.IsW("IF")) OrElse prev.IsW("DELETE", "INSERT"))
            If isTable AndAlso (nxt Is Nothing OrElse nxt.Kind <> TK.LP OrElse prev.IsW("INTO", "TABLE")) Then
                trTables.Add(ResolveTable(parts))
                o.Add(New Tok(TK.Raw, trTables(trTables.Count - 1)))
                Dim wantAlias = prev.IsW("FROM", "JOIN", "UPDATE") OrElse prev.Kind = TK.Comma
                If prev.IsW("FROM") AndAlso prev2 IsNot Nothing AndAlso prev2.IsW("DELETE") Then wantAlias = False
                If wantAlias Then
                    Dim hasAlias = nxt IsNot Nothing AndAlso (nxt.IsW("AS") OrElse nxt.IsName)
                    If Not hasAlias Then o.Add(New Tok(TK.Raw, "AS " & Q(parts(parts.Count - 1))))
                End If
                i = j : Continue While
            End If
            If nxt IsNot Nothing AndAlso nxt.Kind = TK.LP AndAlso x.Kind = TK.Word Then
                Dim fn = parts(parts.Count - 1).ToUpperInvariant()
                If parts.Count >= 2 Then
                    Dim dbx = If(parts.Count >= 3 AndAlso parts(parts.Count - 3) <> "", parts(parts.Count - 3), Db)
                    Dim sch = If(parts(parts.Count - 2) = "", "dbo", parts(parts.Count - 2))
                    o.Add(New Tok(TK.Word, "tsql_udf")) : o.Add(nxt)
                    o.Add(New Tok(TK.Raw, Lit(dbx) & "," & Lit(sch & "." & parts(parts.Count - 1))))
                    If j + 1 < src.Count AndAlso src(j + 1).Kind <> TK.RP Then o.Add(New Tok(TK.Comma, ","))
                    depth += 1
                    i = j + 1 : Continue While
                End If
                Dim m = Match(src, j)
                Select Case fn
                    Case "CAST"
                        Dim asAt = -1, d = 0
                        For k = j + 1 To m - 1
                            If src(k).Kind = TK.LP Then d += 1
                            If src(k).Kind = TK.RP Then d -= 1
                            If d = 0 AndAlso src(k).IsW("AS") Then asAt = k
                        Next
                        If asAt < 0 Then Throw New SqlError("Incorrect syntax near 'CAST'.", 102)
                        o.Add(New Tok(TK.Raw, "tsql_cast(" & Sub1(src, j + 1, asAt).Text & "," & Lit(TypeText(src, asAt + 1, m)) & ")"))
                        i = m + 1 : Continue While
                    Case "CONVERT"
                        Dim cs = ArgCommas(src, j, m)
                        If cs.Count = 0 Then Throw New SqlError("Incorrect syntax near 'CONVERT'.", 102)
                        Dim e2 = If(cs.Count > 1, cs(1), m)
                        Dim sty = If(cs.Count > 1, "," & Sub1(src, cs(1) + 1, m).Text, "")
                        o.Add(New Tok(TK.Raw, "tsql_cast(" & Sub1(src, cs(0) + 1, e2).Text & "," & Lit(TypeText(src, j + 1, cs(0))) & sty & ")"))
                        i = m + 1 : Continue While
                    ' GETUTCDATE gives the same local time as GETDATE here, while SQL Server's
                    ' GETUTCDATE returns UTC. SYSDATETIME keeps only milliseconds, while SQL
                    ' Server returns a datetime2 with seven fractional digits.
                    Case "GETDATE", "SYSDATETIME", "GETUTCDATE"
                        o.Add(New Tok(TK.Raw, NowSql)) : i = m + 1 : Continue While
                    Case "DATEADD", "DATEDIFF"
                        o.Add(New Tok(TK.Word, FuncMap(fn))) : o.Add(nxt)
                        o.Add(New Tok(TK.Raw, Lit(src(j + 1).Text.ToLowerInvariant())))
                        depth += 1
                        i = j + 2 : Continue While
                End Select
                Dim mapped As String = Nothing
                o.Add(New Tok(TK.Word, If(FuncMap.TryGetValue(fn, mapped), mapped, parts(0))))
                i = j : Continue While
            End If
            ' column reference: keep the last two parts
            If parts.Count = 1 AndAlso x.Kind = TK.Word Then
                o.Add(x)
            ElseIf parts.Count = 1 Then
                o.Add(New Tok(TK.Raw, Q(parts(0))))
            Else
                Dim a = parts(parts.Count - 2), b = parts(parts.Count - 1)
                o.Add(New Tok(TK.Raw, Q(a) & "." & Q(b)))
            End If
            If nxt IsNot Nothing AndAlso nxt.Kind = TK.Dot AndAlso j + 1 < src.Count AndAlso src(j + 1).Kind = TK.Op Then
                o.Add(New Tok(TK.Raw, ".*")) : j += 2
            End If
            i = j
        End While
        Top(o)
        Plus(o)
        Return o
    End Function

    Private Shared Function TypeText(t As List(Of Tok), a As Integer, b As Integer) As String
        Dim sb As New StringBuilder
        For k = a To b - 1
            sb.Append(t(k).Text)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>TOP n becomes LIMIT n at the end of the same SELECT.</summary>
    Private Shared Sub Top(o As List(Of Tok))
        For i = 0 To o.Count - 2
            If Not o(i).IsW("TOP") Then Continue For
            Dim n As String, cnt As Integer
            If o(i + 1).Kind = TK.LP Then
                Dim m = Match(o, i + 1)
                n = Emit(o.GetRange(i + 1, m - i)) : cnt = m - i + 1
            Else
                n = o(i + 1).Text : cnt = 2
            End If
            ' PERCENT is removed and n stays a row count, so TOP 10 PERCENT yields LIMIT 10,
            ' whereas SQL Server returns ten percent of the rows.
            If i + cnt < o.Count AndAlso o(i + cnt).IsW("PERCENT") Then cnt += 1
            o.RemoveRange(i, cnt)
            Dim d = 0, k = i
            While k < o.Count
                If o(k).Kind = TK.LP Then d += 1
                If o(k).Kind = TK.RP Then d -= 1 : If d < 0 Then Exit While
                k += 1
            End While
            o.Insert(k, New Tok(TK.Raw, "LIMIT " & n))
            Top(o) : Return
        Next
    End Sub

    Private Shared ReadOnly ArithOps As String() = {"+", "-", "*", "/", "%", "&", "|", "^", "~"}

    Private Shared Function IsOperandEnd(t As Tok) As Boolean
        Select Case t.Kind
            Case TK.Num, TK.Str, TK.Var, TK.QName, TK.RP, TK.Raw : Return True
            Case TK.Word : Return t.IsW("END", "NULL") OrElse Not Lexer.Keywords.Contains(t.U)
        End Select
        Return False
    End Function

    ''' <summary>Binary + becomes tsql_add(a, b): concatenation for two strings, addition otherwise.</summary>
    Private Shared Sub Plus(o As List(Of Tok))
        Dim i = 0
        While i < o.Count
            If Not (o(i).Kind = TK.Op AndAlso o(i).Text = "+" AndAlso i > 0 AndAlso IsOperandEnd(o(i - 1))) Then i += 1 : Continue While
            ' left operand
            Dim s = i - 1
            Do
                s = UnitBack(o, s)
                If s < 0 Then Exit Do
                If s > 0 AndAlso o(s - 1).Kind = TK.Op AndAlso ArithOps.Contains(o(s - 1).Text) AndAlso o(s - 1).Text <> "+" Then
                    s -= 1
                    If s > 0 AndAlso IsOperandEnd(o(s - 1)) Then s -= 1 : Continue Do
                End If
                Exit Do
            Loop
            ' right operand
            Dim e = i + 1
            While e < o.Count AndAlso o(e).Kind = TK.Op AndAlso (o(e).Text = "-" OrElse o(e).Text = "~") : e += 1 : End While
            e = UnitFwd(o, e)
            While e + 1 < o.Count AndAlso o(e + 1).Kind = TK.Op AndAlso (o(e + 1).Text = "*" OrElse o(e + 1).Text = "/" OrElse o(e + 1).Text = "%")
                e = UnitFwd(o, e + 2)
            End While
            If s < 0 OrElse e >= o.Count Then i += 1 : Continue While
            Dim left = o.GetRange(s, i - s), right = o.GetRange(i + 1, e - i)
            o.RemoveRange(s, e - s + 1)
            o.Insert(s, New Tok(TK.Raw, "tsql_add(" & Emit(left) & ", " & Emit(right) & ")"))
            i = s
        End While
    End Sub

    ''' <summary>Start index of the operand that ends at k.</summary>
    Private Shared Function UnitBack(o As List(Of Tok), k As Integer) As Integer
        If k < 0 Then Return -1
        Dim t = o(k)
        If t.Kind = TK.RP Then
            Dim d = 0
            For m = k To 0 Step -1
                If o(m).Kind = TK.RP Then d += 1
                If o(m).Kind = TK.LP Then
                    d -= 1
                    If d = 0 Then
                        If m > 0 AndAlso (o(m - 1).Kind = TK.Word AndAlso Not Lexer.Keywords.Contains(o(m - 1).U) OrElse o(m - 1).IsW("LEFT", "RIGHT")) Then Return m - 1
                        Return m
                    End If
                End If
            Next
            Return -1
        End If
        If t.IsW("END") Then
            Dim d = 0
            For m = k To 0 Step -1
                If o(m).IsW("END") Then d += 1
                If o(m).IsW("CASE") Then d -= 1 : If d = 0 Then Return m
            Next
            Return -1
        End If
        If IsOperandEnd(t) Then Return k
        Return -1
    End Function

    ''' <summary>End index of the operand that starts at k.</summary>
    Private Shared Function UnitFwd(o As List(Of Tok), k As Integer) As Integer
        If k >= o.Count Then Return o.Count
        Dim t = o(k)
        If t.Kind = TK.LP Then Return Match(o, k)
        If t.IsW("CASE") Then
            Dim d = 0
            For m = k To o.Count - 1
                If o(m).IsW("CASE") Then d += 1
                If o(m).IsW("END") Then d -= 1 : If d = 0 Then Return m
            Next
            Return o.Count
        End If
        If k + 1 < o.Count AndAlso o(k + 1).Kind = TK.LP AndAlso t.Kind = TK.Word Then Return Match(o, k + 1)
        Return k
    End Function

    Public Shared Function Emit(o As List(Of Tok)) As String
        Dim sb As New StringBuilder
        For Each t In o
            If sb.Length > 0 Then sb.Append(" "c)
            Select Case t.Kind
                Case TK.QName : sb.Append(Q(t.Text))
                Case TK.Str : sb.Append(Lit(t.Text))
                Case Else : sb.Append(t.Text)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Maps a T-SQL table name (db.schema.name, #temp, catalog views) to a SQLite name.</summary>
    Public Function ResolveTable(parts As List(Of String)) As String
        Dim n = parts.Count
        Dim name = parts(n - 1)
        Dim sch = If(n >= 2, parts(n - 2), "")
        Dim dbn = If(n >= 3, parts(n - 3), "")
        If name.StartsWith("#") Then Return "temp." & Q(name)
        If dbn.Equals("tempdb", StringComparison.OrdinalIgnoreCase) Then Return "temp." & Q(name)
        If dbn = "" Then dbn = Db
        If sch.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) Then Return InfoSchema(dbn, name.ToUpperInvariant())
        If name.Equals("sysdatabases", StringComparison.OrdinalIgnoreCase) OrElse
            (sch.Equals("sys", StringComparison.OrdinalIgnoreCase) AndAlso name.Equals("databases", StringComparison.OrdinalIgnoreCase)) Then Return SysDatabases()
        If sch = "" Then sch = "dbo"
        Return Attach(dbn) & "." & Q(sch & "." & name)
    End Function

    ''' <summary>Splits a SELECT list: returns item ranges, list start/end and the INTO target range.</summary>
    Public Shared Sub SplitSelect(t As List(Of Tok), ByRef listStart As Integer, ByRef listEnd As Integer, items As List(Of Integer()), ByRef intoA As Integer, ByRef intoB As Integer)
        Dim i = 1
        If i < t.Count AndAlso t(i).IsW("ALL", "DISTINCT") Then i += 1
        If i < t.Count AndAlso t(i).IsW("TOP") Then
            i += 1
            If t(i).Kind = TK.LP Then i = Match(t, i)
            i += 1
            If i < t.Count AndAlso t(i).IsW("PERCENT") Then i += 1
        End If
        listStart = i
        Dim d = 0, st = i
        intoA = -1 : intoB = -1
        While i < t.Count
            If t(i).Kind = TK.LP Then d += 1
            If t(i).Kind = TK.RP Then d -= 1
            If d = 0 AndAlso t(i).IsW("FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT", "OPTION") Then Exit While
            If d = 0 AndAlso t(i).Kind = TK.Comma Then items.Add({st, i}) : st = i + 1
            i += 1
        End While
        items.Add({st, i})
        listEnd = i
        If i < t.Count AndAlso t(i).IsW("INTO") Then
            intoA = i
            i += 1
            While i < t.Count AndAlso Not t(i).IsW("FROM", "WHERE", "GROUP", "ORDER", "UNION") : i += 1 : End While
            intoB = i
        End If
    End Sub
End Class
