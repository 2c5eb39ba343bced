Imports System.Globalization

''' <summary>T-SQL built-ins as SQLite functions, and the TSQL collation (case-insensitive, trailing blanks ignored).</summary>
Public Module Functions
    Public Sub Register(s As Session)
        Dim c = s.Conn
        c.CreateCollation("TSQL", Function(a As String, b As String) String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), Inv, CompareOptions.IgnoreCase))
        Dim F = Sub(name As String, fn As Func(Of Object(), Object))
                    c.CreateFunction(Of Object)(name, Function(a As Object()) If(fn(a.Select(Function(v) If(TypeOf v Is DBNull, Nothing, v)).ToArray()), DBNull.Value), False)
                End Sub
        F("tsql_add", Function(a) Add(a(0), a(1)))
        F("tsql_len", Function(a) If(IsNull(a(0)), Nothing, CObj(CLng(ToStr(a(0)).TrimEnd(" "c).Length))))
        F("tsql_left", Function(a) If(IsNull(a(0)), Nothing, CObj(Left(ToStr(a(0)), CInt(ToLng(a(1)))))))
        F("tsql_right", Function(a) If(IsNull(a(0)), Nothing, CObj(Right(ToStr(a(0)), CInt(ToLng(a(1)))))))
        F("tsql_year", Function(a) If(IsNull(a(0)), Nothing, CObj(CLng(ToDate(a(0)).Year))))
        F("tsql_month", Function(a) If(IsNull(a(0)), Nothing, CObj(CLng(ToDate(a(0)).Month))))
        F("tsql_day", Function(a) If(IsNull(a(0)), Nothing, CObj(CLng(ToDate(a(0)).Day))))
        F("tsql_dateadd", Function(a) If(IsNull(a(1)) OrElse IsNull(a(2)), Nothing, CObj(DateStr(DateAdd(CStr(a(0)), ToDbl(a(1)), ToDate(a(2)))))))
        F("tsql_datediff", Function(a) If(IsNull(a(1)) OrElse IsNull(a(2)), Nothing, CObj(DateDiff(CStr(a(0)), ToDate(a(1)), ToDate(a(2))))))
        F("tsql_object_id", Function(a) s.ObjectId(ToStr(a(0))))
        F("tsql_db_name", Function(a) s.Db)
        F("tsql_serverproperty", Function(a)
                                     Select Case ToStr(a(0)).ToLowerInvariant()
                                         Case "productversion" : Return "10.50.6000.34"
                                         Case "productlevel" : Return "SP3"
                                         Case "edition" : Return "Express Edition (SQLite stand-in)"
                                         Case "engineedition" : Return 4L
                                         Case "servername", "machinename" : Return "SQLSTANDIN"
                                         Case "collation" : Return "SQL_Latin1_General_CP1_CI_AS"
                                     End Select
                                     Return Nothing
                                 End Function)
        F("tsql_cast", Function(a) CastTo(a(0), CStr(a(1)), If(a.Length > 2 AndAlso Not IsNull(a(2)), CInt(ToLng(a(2))), -1)))
        F("tsql_udf", Function(a) s.CallFunc(CStr(a(0)), CStr(a(1)), a.Skip(2).ToArray()))
    End Sub

    ''' <summary>T-SQL +: two strings concatenate, a date plus a number adds days, otherwise numbers add.</summary>
    Public Function Add(a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        Dim sa = TypeOf a Is String, sb = TypeOf b Is String
        If sa AndAlso sb Then Return CStr(a) & CStr(b)
        If sa AndAlso LooksDate(CStr(a)) Then Return DateStr(ToDate(a).AddDays(ToDbl(b)))
        If sb AndAlso LooksDate(CStr(b)) Then Return DateStr(ToDate(b).AddDays(ToDbl(a)))
        Dim d As Double
        ' Where a string operand does not parse as a number, the two values are concatenated here,
        ' while SQL Server raises a conversion error, for example on 'abc' + 1.
        If (sa AndAlso Not Double.TryParse(CStr(a), NumberStyles.Float, Inv, d)) OrElse (sb AndAlso Not Double.TryParse(CStr(b), NumberStyles.Float, Inv, d)) Then
            Return ToStr(a) & ToStr(b)
        End If
        If sa Then a = If(CStr(a).Contains("."), CObj(ToDbl(a)), CObj(ToLng(a)))
        If sb Then b = If(CStr(b).Contains("."), CObj(ToDbl(b)), CObj(ToLng(b)))
        If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
        Return ToDbl(a) + ToDbl(b)
    End Function

    Private Function Part(p As String) As String
        Select Case p.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "y"
            Case "month", "mm", "m" : Return "m"
            Case "day", "dd", "d" : Return "d"
            Case "hour", "hh" : Return "h"
            Case "minute", "mi", "n" : Return "n"
            Case "second", "ss", "s" : Return "s"
        End Select
        ' Parts such as week, quarter or millisecond raise error 155 here, though SQL Server
        ' accepts them.
        Throw New SqlError($"'{p}' is not a recognized datepart option.", 155)
    End Function

    Public Function DateAdd(p As String, n As Double, d As DateTime) As DateTime
        Dim k = CInt(Math.Truncate(n))
        Select Case Part(p)
            Case "y" : Return d.AddYears(k)
            Case "m" : Return d.AddMonths(k)
            Case "h" : Return d.AddHours(k)
            Case "n" : Return d.AddMinutes(k)
            Case "s" : Return d.AddSeconds(k)
        End Select
        Return d.AddDays(k)
    End Function

    ''' <summary>DATEDIFF counts boundaries crossed, as T-SQL does.</summary>
    Public Function DateDiff(p As String, a As DateTime, b As DateTime) As Long
        Select Case Part(p)
            Case "y" : Return b.Year - a.Year
            Case "m" : Return (b.Year - a.Year) * 12 + b.Month - a.Month
            ' Hours, minutes and seconds come from the floor of elapsed time, not from boundaries
            ' crossed as in SQL Server: 10:59 to 11:01 gives 0 hours here and 1 there.
            Case "h" : Return CLng(Math.Floor((b - a).TotalHours))
            Case "n" : Return CLng(Math.Floor((b - a).TotalMinutes))
            Case "s" : Return CLng(Math.Floor((b - a).TotalSeconds))
        End Select
        Return CLng((b.Date - a.Date).TotalDays)
    End Function
End Module
