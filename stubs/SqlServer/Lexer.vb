Imports System.Text

''' <summary>Kinds of T-SQL tokens.</summary>
Public Enum TK
    Word    ' identifier or keyword, unquoted (also #temp names)
    QName   ' [bracketed] or "quoted" identifier, Text unquoted
    Str     ' string literal, Text unescaped
    Num
    Var     ' @name or @@name, Text lowercased
    Op
    LP
    RP
    Comma
    Semi
    Dot
    Raw     ' already translated SQLite text
End Enum

''' <summary>One T-SQL token; Pos is its offset in the source.</summary>
Public Class Tok
    Public Kind As TK
    Public Text As String
    Public Pos As Integer
    Public Sub New(k As TK, t As String, Optional p As Integer = -1)
        Kind = k : Text = t : Pos = p
    End Sub
    Public ReadOnly Property U As String
        Get
            Return If(Kind = TK.Word, Text.ToUpperInvariant(), "")
        End Get
    End Property
    Public Function IsW(ParamArray words() As String) As Boolean
        If Kind <> TK.Word Then Return False
        Dim up = U
        For Each w In words
            If up = w Then Return True
        Next
        Return False
    End Function
    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TK.QName OrElse (Kind = TK.Word AndAlso Not Lexer.Keywords.Contains(U))
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

''' <summary>Splits T-SQL text into tokens (comments dropped).</summary>
Public Module Lexer
    Public ReadOnly Keywords As New HashSet(Of String)(("SELECT FROM WHERE JOIN INNER LEFT RIGHT FULL OUTER CROSS ON ORDER GROUP HAVING UNION EXCEPT INTERSECT " &
        "SET WITH VALUES INTO AND OR NOT AS INSERT UPDATE DELETE IF ELSE BEGIN END EXEC EXECUTE RETURN DECLARE CREATE DROP ALTER USE " &
        "PRINT OUTPUT OPTION GO WHEN THEN CASE IS NULL IN LIKE BETWEEN EXISTS DISTINCT TOP BY ASC DESC ALL COMMIT ROLLBACK TRUNCATE " &
        "WHILE RAISERROR GRANT LIMIT COLLATE TABLE PRIMARY KEY DEFAULT CONSTRAINT").Split(" "c))

    Public Function Lex(s As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim i = 0, n = s.Length
        While i < n
            Dim c = s(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                While i < n AndAlso s(i) <> vbLf(0) : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                Dim e = s.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c) Then
                Dim st = i
                If c <> "'"c Then i += 1
                i += 1
                Dim sb As New StringBuilder
                While i < n
                    If s(i) = "'"c Then
                        If i + 1 < n AndAlso s(i + 1) = "'"c Then
                            sb.Append("'"c) : i += 2
                        Else
                            Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                ' A string with no closing quote runs to the end of the text without error, while
                ' SQL Server reports an unclosed quotation mark.
                i += 1
                r.Add(New Tok(TK.Str, sb.ToString(), st))
            ElseIf c = "["c OrElse c = """"c Then
                Dim close = If(c = "["c, "]"c, """"c)
                Dim st = i
                i += 1
                Dim sb As New StringBuilder
                While i < n
                    If s(i) = close Then
                        If i + 1 < n AndAlso s(i + 1) = close Then
                            sb.Append(close) : i += 2
                        Else
                            Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                i += 1
                r.Add(New Tok(TK.QName, sb.ToString(), st))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                Dim st = i
                If c = "0"c AndAlso i + 1 < n AndAlso (s(i + 1) = "x"c OrElse s(i + 1) = "X"c) Then
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(s(i)) : i += 1 : End While
                Else
                    While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c) : i += 1 : End While
                    If i < n AndAlso (s(i) = "e"c OrElse s(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(s(i + 1)) OrElse s(i + 1) = "-"c OrElse s(i + 1) = "+"c) Then
                        i += 2
                        While i < n AndAlso Char.IsDigit(s(i)) : i += 1 : End While
                    End If
                End If
                r.Add(New Tok(TK.Num, s.Substring(st, i - st), st))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c Then
                Dim st = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "#"c OrElse s(i) = "@"c OrElse s(i) = "$"c) : i += 1 : End While
                Dim w = s.Substring(st, i - st)
                If c = "@"c Then
                    r.Add(New Tok(TK.Var, w.ToLowerInvariant(), st))
                Else
                    r.Add(New Tok(TK.Word, w, st))
                End If
            Else
                Dim st = i
                Select Case c
                    Case "("c : r.Add(New Tok(TK.LP, "(", st)) : i += 1
                    Case ")"c : r.Add(New Tok(TK.RP, ")", st)) : i += 1
                    Case ","c : r.Add(New Tok(TK.Comma, ",", st)) : i += 1
                    Case ";"c : r.Add(New Tok(TK.Semi, ";", st)) : i += 1
                    Case "."c : r.Add(New Tok(TK.Dot, ".", st)) : i += 1
                    Case Else
                        Dim two = If(i + 1 < n, s.Substring(i, 2), "")
                        ' Only += and -= form one token; *=, /=, %= and the other compound
                        ' assignments SQL Server accepts lex as two separate operators.
                        If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" OrElse two = "+=" OrElse two = "-=" Then
                            r.Add(New Tok(TK.Op, two, st)) : i += 2
                        Else
                            r.Add(New Tok(TK.Op, c.ToString(), st)) : i += 1
                        End If
                End Select
            End If
        End While
        Return r
    End Function

    ''' <summary>Splits a script into batches on lines that hold only GO.</summary>
    Public Function SplitGo(script As String) As List(Of String)
        Dim res As New List(Of String)
        Dim sb As New StringBuilder
        For Each line In script.Replace(vbCrLf, vbLf).Split(vbLf(0))
            ' Only a line holding GO alone ends a batch; the GO n repeat count that sqlcmd and
            ' Management Studio accept is not recognized.
            If line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                res.Add(sb.ToString()) : sb.Clear()
            Else
                sb.Append(line).Append(vbLf)
            End If
        Next
        res.Add(sb.ToString())
        Return res.FindAll(Function(b) b.Trim().Length > 0)
    End Function
End Module

''' <summary>A parsed T-SQL statement: a block, an IF, or a simple statement (its tokens).</summary>
Public Class Stmt
    Public Kind As String
    Public Toks As List(Of Tok)
    Public Body As List(Of Stmt)
    Public Cond As List(Of Tok)
    Public Thn As Stmt
    Public Els As Stmt
    Public Text As String
End Class

''' <summary>Cuts a token list into statements (T-SQL needs no semicolons).</summary>
Public Class StmtParser
    Private ReadOnly t As List(Of Tok)
    Private ReadOnly src As String
    Private p As Integer
    Private Shared ReadOnly Starts As New HashSet(Of String)(("SELECT INSERT UPDATE DELETE CREATE ALTER DROP DECLARE SET IF ELSE BEGIN END EXEC EXECUTE " &
        "RETURN USE PRINT TRUNCATE WHILE COMMIT ROLLBACK RAISERROR GRANT").Split(" "c))

    Public Sub New(source As String)
        src = source
        t = Lex(source)
    End Sub

    Public Shared Function Parse(source As String) As List(Of Stmt)
        Dim sp As New StmtParser(source)
        Dim r As New List(Of Stmt)
        While sp.SkipSemis()
            r.Add(sp.ParseOne())
        End While
        Return r
    End Function

    Private Function SkipSemis() As Boolean
        While p < t.Count AndAlso t(p).Kind = TK.Semi : p += 1 : End While
        Return p < t.Count
    End Function

    Private Function Peek(Optional k As Integer = 0) As Tok
        Return If(p + k < t.Count, t(p + k), New Tok(TK.Semi, ";"))
    End Function

    Private Function ParseOne() As Stmt
        SkipSemis()
        Dim a = Peek()
        If a.IsW("BEGIN") Then
            If Peek(1).IsW("TRAN", "TRANSACTION") Then
                p += 2
                If Peek().IsName AndAlso Not Starts.Contains(Peek().U) Then p += 1
                Return New Stmt With {.Kind = "BEGINTRAN"}
            End If
            p += 1
            Dim blk As New Stmt With {.Kind = "BLOCK", .Body = New List(Of Stmt)}
            While SkipSemis() AndAlso Not Peek().IsW("END")
                blk.Body.Add(ParseOne())
            End While
            If p >= t.Count Then Throw New SqlError("Incorrect syntax: BEGIN without END.")
            p += 1
            Return blk
        End If
        If a.IsW("IF") Then
            p += 1
            Dim s As New Stmt With {.Kind = "IF", .Cond = Scan("IF")}
            If Not SkipSemis() Then Throw New SqlError("Incorrect syntax near the end of IF.")
            s.Thn = ParseOne()
            Dim save = p
            SkipSemis()
            If Peek().IsW("ELSE") Then
                p += 1
                s.Els = ParseOne()
            Else
                p = save
            End If
            Return s
        End If
        If a.IsW("COMMIT", "ROLLBACK") Then
            p += 1
            If Peek().IsW("TRAN", "TRANSACTION", "WORK") Then p += 1
            If Peek().IsName AndAlso Not Starts.Contains(Peek().U) Then p += 1
            Return New Stmt With {.Kind = a.U}
        End If
        If a.IsW("CREATE", "ALTER") Then
            Dim k = 1
            If Peek(1).IsW("OR") Then k = 3
            If Peek(k).IsW("PROC", "PROCEDURE", "FUNCTION") Then
                ' CREATE PROCEDURE or FUNCTION is taken wherever it starts a statement, with the
                ' rest of the batch as its body, while SQL Server requires it to be the first
                ' statement in its batch.
                Dim st = New Stmt With {.Kind = "CREATEPROC", .Text = src.Substring(a.Pos), .Toks = t.GetRange(p, t.Count - p)}
                p = t.Count
                Return st
            End If
        End If
        ' This and the other syntax errors carry number 50000 from the SqlError default, whereas
        ' SQL Server reports this message as error 156.
        If a.IsW("ELSE", "END") Then Throw New SqlError("Incorrect syntax near the keyword '" & a.U & "'.")
        Dim kind = If(a.Kind = TK.Word AndAlso Starts.Contains(a.U), a.U, If(a.Kind = TK.LP, "SELECT", "EXEC"))
        If kind = "EXECUTE" Then kind = "EXEC"
        Dim toks = Scan(kind)
        Return New Stmt With {.Kind = kind, .Toks = toks}
    End Function

    ''' <summary>Takes tokens until a new statement starts at nesting level 0.</summary>
    Private Function Scan(kind As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim depth = 0, caseDepth = 0
        Dim seenSelect = False, seenSet = False
        Dim first = True
        While p < t.Count
            Dim x = t(p)
            If Not first AndAlso depth = 0 AndAlso caseDepth = 0 Then
                If x.Kind = TK.Semi Then Exit While
                If x.Kind = TK.Word AndAlso Starts.Contains(x.U) Then
                    Dim cont = False
                    Dim prev = If(r.Count > 0, r(r.Count - 1), Nothing)
                    If x.U = "SELECT" AndAlso prev IsNot Nothing AndAlso prev.IsW("UNION", "ALL", "EXCEPT", "INTERSECT") Then cont = True
                    If x.U = "SELECT" AndAlso kind = "INSERT" AndAlso Not seenSelect Then cont = True
                    If x.U = "SET" AndAlso kind = "UPDATE" AndAlso Not seenSet Then cont = True
                    If x.U = "EXEC" AndAlso kind = "INSERT" AndAlso Not seenSelect Then cont = True
                    If kind = "CREATE" AndAlso r.Count < 2 Then cont = True
                    If Not cont Then Exit While
                    If x.U = "SELECT" Then seenSelect = True
                    If x.U = "SET" Then seenSet = True
                End If
            End If
            If x.IsW("VALUES") AndAlso kind = "INSERT" Then seenSelect = True
            If x.Kind = TK.LP Then depth += 1
            If x.Kind = TK.RP Then depth -= 1
            If x.IsW("CASE") Then caseDepth += 1
            If x.IsW("END") AndAlso caseDepth > 0 Then caseDepth -= 1
            If first AndAlso kind <> "IF" Then
                If x.IsW("SELECT") Then seenSelect = True
            End If
            first = False
            r.Add(x)
            p += 1
        End While
        Return r
    End Function
End Class

''' <summary>An error that goes back to the client as a TDS ERROR token.</summary>
Public Class SqlError
    Inherits Exception
    Public Number As Integer
    Public Sub New(msg As String, Optional num As Integer = 50000)
        MyBase.New(msg)
        Number = num
    End Sub
End Class
