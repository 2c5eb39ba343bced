Imports System.Globalization
Imports System.IO
Imports System.Numerics
Imports System.Text

''' <summary>Column types the stand-in sends.</summary>
Public Enum CK
    Int
    BigInt
    SmallInt
    TinyInt
    Bit
    Dec
    Money
    Float
    DateTime
    [Date]
    NVarChar
    VarChar
    NChar
    [Char]
    VarBinary
End Enum

''' <summary>A result column: name and TDS type, taken from the declared SQLite type or from the values.</summary>
Public Class ColInfo
    Public Name As String
    Public Kind As CK
    Public Prec As Integer = 18
    Public Scale As Integer
    Public Size As Integer = 4000   ' characters/bytes; -1 = MAX
    Public Identity As Boolean

    ''' <summary>Reads the encoded declared type (INT, DECIMAL_12_2, NVARCHAR_50, INT IDENTITY ...); Nothing when unknown.</summary>
    Public Shared Function FromDecl(name As String, decl As String) As ColInfo
        If String.IsNullOrEmpty(decl) Then Return Nothing
        Dim c As New ColInfo With {.Name = name}
        Dim d = decl.ToUpperInvariant()
        If d.EndsWith(" IDENTITY") Then c.Identity = True : d = d.Substring(0, d.Length - 9)
        Dim parts = d.Split("_"c)
        Dim n1 = If(parts.Length > 1, If(parts(1) = "MAX", -1, CInt(Val(parts(1)))), -2)
        Select Case parts(0)
            Case "INT" : c.Kind = CK.Int
            Case "BIGINT" : c.Kind = CK.BigInt
            Case "SMALLINT" : c.Kind = CK.SmallInt
            Case "TINYINT" : c.Kind = CK.TinyInt
            Case "BIT" : c.Kind = CK.Bit
            Case "DECIMAL", "NUMERIC"
                c.Kind = CK.Dec
                c.Prec = If(n1 > 0, n1, 18)
                c.Scale = If(parts.Length > 2, CInt(Val(parts(2))), 0)
            ' SMALLMONEY columns are described and sent as 8-byte MONEY in this stub, whereas SQL
            ' Server describes a smallmoney column with its own 4-byte form.
            Case "MONEY", "SMALLMONEY" : c.Kind = CK.Money
            Case "FLOAT" : c.Kind = CK.Float
            ' SMALLDATETIME and DATETIME2 columns are both described and sent as DATETIME here,
            ' whereas SQL Server sends each with its own type, so a DATETIME2 value arrives with
            ' DATETIME precision only.
            Case "DATETIME", "SMALLDATETIME", "DATETIME2" : c.Kind = CK.DateTime
            Case "DATE" : c.Kind = CK.Date
            Case "NVARCHAR", "NTEXT" : c.Kind = CK.NVarChar : c.Size = If(n1 = -2, 4000, n1)
            ' A TIME column is sent as VARCHAR text in this stub, whereas SQL Server describes it
            ' with its own time type.
            Case "VARCHAR", "TIME" : c.Kind = CK.VarChar : c.Size = If(n1 = -2, 8000, n1)
            Case "NCHAR" : c.Kind = CK.NChar : c.Size = If(n1 = -2, 1, n1)
            Case "CHAR" : c.Kind = CK.Char : c.Size = If(n1 = -2, 1, n1)
            Case "VARBINARY", "BINARY", "IMAGE" : c.Kind = CK.VarBinary : c.Size = If(n1 = -2, 8000, n1)
            Case Else : Return Nothing
        End Select
        Return c
    End Function

    ''' <summary>The encoded declared type for a CREATE TABLE (SELECT INTO).</summary>
    Public Function Decl() As String
        Dim sz = If(Size = -1, "MAX", Size.ToString())
        Dim r As String
        Select Case Kind
            Case CK.Dec : r = $"DECIMAL_{Prec}_{Scale}_REAL"
            Case CK.Money : r = "MONEY_REAL"
            Case CK.NVarChar, CK.VarChar, CK.NChar, CK.Char, CK.VarBinary : r = Kind.ToString().ToUpperInvariant() & "_" & sz
            Case Else : r = Kind.ToString().ToUpperInvariant()
        End Select
        Return r & If(Identity, " IDENTITY", "")
    End Function

    ''' <summary>Picks a type from the values when SQLite knows no declared type.</summary>
    Public Shared Function Infer(name As String, rows As List(Of Object()), i As Integer) As ColInfo
        Dim c As New ColInfo With {.Name = name, .Kind = CK.Int}
        Dim seen = False, allLong = True, allNum = True, allDate = True
        For Each r In rows
            Dim v = r(i)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
            seen = True
            If Not TypeOf v Is Long Then allLong = False
            If Not (TypeOf v Is Long OrElse TypeOf v Is Double) Then allNum = False
            If Not (TypeOf v Is String AndAlso Conv.LooksDate(CStr(v))) Then allDate = False
            If TypeOf v Is Byte() Then c.Kind = CK.VarBinary : c.Size = -1 : Return c
        Next
        If Not seen Then Return c
        If allLong Then
            For Each r In rows
                If TypeOf r(i) Is Long AndAlso (CLng(r(i)) > Integer.MaxValue OrElse CLng(r(i)) < Integer.MinValue) Then c.Kind = CK.BigInt
            Next
        ElseIf allNum Then
            c.Kind = CK.Float
        ElseIf allDate Then
            c.Kind = CK.DateTime
        Else
            c.Kind = CK.NVarChar : c.Size = 1
        End If
        Return c
    End Function
End Class

''' <summary>Value conversions shared by results, parameters and T-SQL CAST/CONVERT.</summary>
Public Module Conv
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly DateFmts As String() = {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyyMMdd", "yyyy-MM-ddTHH:mm:ss",
        "yyyy-MM-ddTHH:mm:ss.fff", "yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"}
    Public ReadOnly Cp1252 As Encoding = Init1252()
    Private Function Init1252() As Encoding
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Return Encoding.GetEncoding(1252)
    End Function

    Public Function DateStr(d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    Public Function LooksDate(s As String) As Boolean
        Return (s.Length = 10 OrElse (s.Length >= 19 AndAlso s.Length <= 23 AndAlso s(10) = " "c AndAlso s(13) = ":"c)) AndAlso s(4) = "-"c AndAlso s(7) = "-"c AndAlso ParseDate(s).HasValue
    End Function

    Public Function ParseDate(s As String, Optional style As Integer = -1) As DateTime?
        Dim d As DateTime
        s = s.Trim()
        If style = 103 OrElse style = 3 Then
            If DateTime.TryParseExact(s, {"dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss", "dd/MM/yy"}, Inv, DateTimeStyles.None, d) Then Return d
        End If
        If DateTime.TryParseExact(s, DateFmts, Inv, DateTimeStyles.None, d) Then Return d
        If DateTime.TryParse(s, Inv, DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    ''' <summary>Turns a .NET value into what SQLite stores: Long, Double, String (dates ISO), Byte() or Nothing.</summary>
    Public Function ToStore(v As Object) As Object
        If IsNull(v) Then Return Nothing
        Select Case True
            Case TypeOf v Is DateTime : Return DateStr(CDate(v))
            Case TypeOf v Is DateTimeOffset : Return DateStr(CType(v, DateTimeOffset).DateTime)
            Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
            Case TypeOf v Is Decimal
                Dim m = CDec(v)
                If m = Decimal.Truncate(m) AndAlso Math.Abs(m) < 1.0E+18D Then Return CLng(m)
                Return CDbl(m)
            Case TypeOf v Is Double, TypeOf v Is Single : Return CDbl(v)
            Case TypeOf v Is Integer, TypeOf v Is Long, TypeOf v Is Short, TypeOf v Is Byte, TypeOf v Is SByte, TypeOf v Is UShort, TypeOf v Is UInteger : Return CLng(v)
            Case TypeOf v Is Guid, TypeOf v Is TimeSpan : Return v.ToString()
            Case TypeOf v Is Byte(), TypeOf v Is String, TypeOf v Is Long : Return v
        End Select
        Return v.ToString()
    End Function

    Public Function ToDbl(v As Object) As Double
        If TypeOf v Is String Then
            Dim d As Double
            If Double.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, d) Then Return d
            Throw New SqlError("Error converting data type varchar to numeric.", 8114)
        End If
        Return Convert.ToDouble(v, Inv)
    End Function

    Public Function ToLng(v As Object) As Long
        If TypeOf v Is String Then
            Dim l As Long
            If Long.TryParse(CStr(v).Trim(), NumberStyles.Integer, Inv, l) Then Return l
            Throw New SqlError("Conversion failed when converting the varchar value '" & CStr(v) & "' to data type int.", 245)
        End If
        If TypeOf v Is Double Then Return CLng(Math.Truncate(CDbl(v)))
        Return Convert.ToInt64(v, Inv)
    End Function

    Public Function ToStr(v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, Inv)
    End Function

    Public Function ToDate(v As Object, Optional style As Integer = -1) As DateTime
        If TypeOf v Is Long OrElse TypeOf v Is Double Then Return New DateTime(1900, 1, 1).AddDays(ToDbl(v))
        Dim d = ParseDate(ToStr(v), style)
        If Not d.HasValue Then Throw New SqlError("Conversion failed when converting date and/or time from character string.", 241)
        Return d.Value
    End Function

    ''' <summary>T-SQL CAST/CONVERT and typed variables: converts a stored value to a T-SQL type.</summary>
    Public Function CastTo(v As Object, typ As String, Optional style As Integer = -1) As Object
        If IsNull(v) Then Return Nothing
        Dim t = typ.ToUpperInvariant().Replace(" ", "")
        Dim len = -1
        Dim lp = t.IndexOf("("c)
        Dim args As String() = {}
        If lp > 0 Then
            args = t.Substring(lp + 1).TrimEnd(")"c).Split(","c)
            t = t.Substring(0, lp)
            If args(0) <> "MAX" Then len = CInt(Val(args(0)))
        End If
        Select Case t
            ' All integer targets return a Long with no range check, so CAST(70000 AS SMALLINT)
            ' yields 70000 here, whereas SQL Server raises an arithmetic overflow error for a
            ' value outside the target type's range.
            Case "INT", "INTEGER", "BIGINT", "SMALLINT", "TINYINT"
                Return ToLng(v)
            Case "BIT"
                If TypeOf v Is String AndAlso {"TRUE", "FALSE"}.Contains(CStr(v).ToUpperInvariant()) Then Return If(CStr(v).ToUpperInvariant() = "TRUE", 1L, 0L)
                Return If(ToDbl(v) <> 0, 1L, 0L)
            ' Only the scale is applied; the precision is ignored, so a value with too many
            ' integer digits comes back rounded instead of raising the arithmetic overflow error
            ' that SQL Server gives.
            Case "DECIMAL", "NUMERIC", "DEC"
                Dim sc = If(args.Length > 1, CInt(Val(args(1))), 0)
                Dim d = Math.Round(ToDbl(v), sc, MidpointRounding.AwayFromZero)
                Return If(sc = 0, CObj(CLng(d)), CObj(d))
            Case "MONEY", "SMALLMONEY" : Return Math.Round(ToDbl(v), 4)
            Case "FLOAT", "REAL" : Return ToDbl(v)
            ' The result keeps whole milliseconds, so 12:00:00.001 stays .001, whereas SQL
            ' Server's DATETIME rounds to its 1/300-second steps (.000, .003, .007) and DATETIME2
            ' keeps up to seven fractional digits.
            Case "DATETIME", "SMALLDATETIME", "DATETIME2" : Return DateStr(ToDate(v, style))
            Case "DATE" : Return DateStr(ToDate(v, style).Date)
            Case "VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "TEXT", "NTEXT"
                Dim s As String
                ' Styles are applied only when the input is a string that parses as a date. Any
                ' style outside the seven listed passes the text through unchanged, whereas SQL
                ' Server formats each of its documented styles.
                If TypeOf v Is String AndAlso style >= 0 AndAlso ParseDate(CStr(v)).HasValue Then
                    Dim d = ToDate(v)
                    Select Case style
                        Case 103 : s = d.ToString("dd/MM/yyyy", Inv)
                        Case 3 : s = d.ToString("dd/MM/yy", Inv)
                        Case 112 : s = d.ToString("yyyyMMdd", Inv)
                        Case 101 : s = d.ToString("MM/dd/yyyy", Inv)
                        Case 108 : s = d.ToString("HH:mm:ss", Inv)
                        Case 23 : s = d.ToString("yyyy-MM-dd", Inv)
                        Case 120 : s = d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
                        Case Else : s = CStr(v)
                    End Select
                Else
                    s = ToStr(v)
                End If
                If len < 0 AndAlso lp < 0 Then len = 30
                If len >= 0 AndAlso s.Length > len Then s = s.Substring(0, len)
                Return s
        End Select
        Return v
    End Function
End Module

''' <summary>Builds a TDS token stream (the server's reply) in memory.</summary>
Public Class TokWriter
    Public ReadOnly Ms As New MemoryStream
    Public LastDone As Integer = -1
    Private ReadOnly W As BinaryWriter
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New()
        W = New BinaryWriter(Ms, Encoding.Unicode)
    End Sub
    Public Sub B(v As Integer)
        W.Write(CByte(v))
    End Sub
    Public Sub U16(v As Integer)
        W.Write(CUShort(v And &HFFFF))
    End Sub
    Public Sub I32(v As Integer)
        W.Write(v)
    End Sub
    Public Sub I64(v As Long)
        W.Write(v)
    End Sub
    Public Sub Bytes(b As Byte())
        W.Write(b)
    End Sub
    Public Sub BVar(s As String)
        B(s.Length) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVar(s As String)
        U16(s.Length) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Integer, newV As String, oldV As String)
        B(&HE3) : U16(3 + 2 * (newV.Length + oldV.Length)) : B(type) : BVar(newV) : BVar(oldV)
    End Sub
    Public Sub EnvChangeBin(type As Integer, newV As Byte(), oldV As Byte())
        B(&HE3) : U16(3 + newV.Length + oldV.Length) : B(type)
        B(newV.Length) : Bytes(newV) : B(oldV.Length) : Bytes(oldV)
    End Sub

    Public Sub Done(tok As Integer, status As Integer, curCmd As Integer, count As Long)
        LastDone = CInt(Ms.Position)
        B(tok) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public Sub Message(isError As Boolean, number As Integer, cls As Integer, msg As String, Optional proc As String = "")
        ' Every message names the server SQLSTANDIN and reports state 1 and line number 1 in this
        ' stub, whereas SQL Server sends its own server name, the error's state and the batch line
        ' where it occurred.
        Dim srv = "SQLSTANDIN"
        B(If(isError, &HAA, &HAB))
        U16(4 + 1 + 1 + 2 + 2 * msg.Length + 1 + 2 * srv.Length + 1 + 2 * proc.Length + 4)
        I32(number) : B(1) : B(cls) : UsVar(msg) : BVar(srv) : BVar(proc) : I32(1)
    End Sub

    ''' <summary>RETURNVALUE: an output parameter's value once the RPC has run.</summary>
    Public Sub ReturnValue(ordinal As Integer, c As ColInfo, v As Object)
        B(&HAC) : U16(ordinal) : BVar(c.Name) : B(1) : I32(0) : U16(0)
        TypeInfo(c) : Value(c, v)
    End Sub

    Public Sub ColMeta(cols As List(Of ColInfo))
        B(&H81) : U16(cols.Count)
        For Each c In cols
            I32(0)
            U16(&H9 Or If(c.Identity, &H10, 0))
            TypeInfo(c)
            BVar(c.Name)
        Next
    End Sub

    Private Sub TypeInfo(c As ColInfo)
        Select Case c.Kind
            Case CK.Int : B(&H26) : B(4)
            Case CK.BigInt : B(&H26) : B(8)
            Case CK.SmallInt : B(&H26) : B(2)
            Case CK.TinyInt : B(&H26) : B(1)
            Case CK.Bit : B(&H68) : B(1)
            Case CK.Dec : B(&H6A) : B(17) : B(c.Prec) : B(c.Scale)
            Case CK.Money : B(&H6E) : B(8)
            Case CK.Float : B(&H6D) : B(8)
            Case CK.DateTime : B(&H6F) : B(8)
            Case CK.Date : B(&H28)
            ' Every character column carries the same fixed Collation bytes in this stub, whereas
            ' SQL Server sends the collation of each column.
            Case CK.NVarChar : B(&HE7) : U16(If(c.Size < 0, &HFFFF, c.Size * 2)) : Bytes(Collation)
            Case CK.NChar : B(&HEF) : U16(c.Size * 2) : Bytes(Collation)
            Case CK.VarChar : B(&HA7) : U16(If(c.Size < 0, &HFFFF, c.Size)) : Bytes(Collation)
            Case CK.Char : B(&HAF) : U16(c.Size) : Bytes(Collation)
            Case CK.VarBinary : B(&HA5) : U16(If(c.Size < 0, &HFFFF, c.Size))
        End Select
    End Sub

    ''' <summary>Grows string columns so every value fits (SQLite does not enforce lengths).</summary>
    Public Shared Sub FitSizes(cols As List(Of ColInfo), rows As List(Of Object()))
        For i = 0 To cols.Count - 1
            Dim c = cols(i)
            If c.Size < 0 OrElse c.Kind < CK.NVarChar Then Continue For
            For Each r In rows
                If Conv.IsNull(r(i)) Then Continue For
                Dim l = If(TypeOf r(i) Is Byte(), CType(r(i), Byte()).Length, Conv.ToStr(r(i)).Length)
                If l > c.Size Then c.Size = l
            Next
            Dim limit = If(c.Kind = CK.NVarChar OrElse c.Kind = CK.NChar, 4000, 8000)
            If c.Size > limit Then
                c.Size = -1
                If c.Kind = CK.NChar Then c.Kind = CK.NVarChar
                If c.Kind = CK.Char Then c.Kind = CK.VarChar
            End If
        Next
    End Sub

    Public Sub Row(cols As List(Of ColInfo), vals As Object())
        B(&HD1)
        For i = 0 To cols.Count - 1
            Value(cols(i), vals(i))
        Next
    End Sub

    Private Sub Plp(data As Byte())
        If data Is Nothing Then I64(-1) : Return
        I64(data.Length)
        If data.Length > 0 Then I32(data.Length) : Bytes(data)
        I32(0)
    End Sub

    Private Sub Value(c As ColInfo, v As Object)
        Dim isNull = Conv.IsNull(v)
        Select Case c.Kind
            Case CK.Int, CK.BigInt, CK.SmallInt, CK.TinyInt
                Dim n = Choose(c.Kind + 1, 4, 8, 2, 1)
                If isNull Then B(0) : Return
                Dim l = Conv.ToLng(v)
                B(n)
                Select Case n
                    Case 4 : I32(CInt(l))
                    Case 8 : I64(l)
                    Case 2 : U16(CInt(l))
                    Case 1 : B(CInt(l) And &HFF)
                End Select
            Case CK.Bit
                If isNull Then B(0) Else B(1) : B(If(Conv.ToDbl(v) <> 0, 1, 0))
            Case CK.Float
                If isNull Then B(0) Else B(8) : W.Write(Conv.ToDbl(v))
            Case CK.Money
                If isNull Then B(0) : Return
                Dim m = CLng(Math.Round(CDec(Conv.ToDbl(v)) * 10000D))
                B(8) : I32(CInt(m >> 32)) : W.Write(CUInt(m And &HFFFFFFFFL))
            Case CK.Dec
                If isNull Then B(0) : Return
                Dim d = Decimal.Round(If(TypeOf v Is Long, CDec(CLng(v)), CDec(Conv.ToDbl(v))), c.Scale, MidpointRounding.AwayFromZero)
                Dim bi = New BigInteger(Decimal.Round(Math.Abs(d) * CDec(Math.Pow(10, c.Scale))))
                Dim raw = bi.ToByteArray()
                Dim buf(15) As Byte
                Array.Copy(raw, buf, Math.Min(16, raw.Length))
                B(17) : B(If(d < 0, 0, 1)) : Bytes(buf)
            Case CK.DateTime
                If isNull Then B(0) : Return
                Dim d = Conv.ToDate(v)
                Dim days = CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)
                Dim ticks = CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                B(8) : I32(days) : W.Write(ticks)
            Case CK.Date
                If isNull Then B(0) : Return
                Dim days = CInt((Conv.ToDate(v).Date - DateTime.MinValue).TotalDays)
                B(3) : B(days And &HFF) : B((days >> 8) And &HFF) : B((days >> 16) And &HFF)
            Case CK.NVarChar, CK.NChar, CK.VarChar, CK.Char
                Dim s = If(isNull, Nothing, Conv.ToStr(v))
                If s IsNot Nothing AndAlso (c.Kind = CK.Char OrElse c.Kind = CK.NChar) AndAlso s.Length < c.Size Then s = s.PadRight(c.Size)
                Dim data = If(s Is Nothing, Nothing, If(c.Kind = CK.NVarChar OrElse c.Kind = CK.NChar, Encoding.Unicode.GetBytes(s), Conv.Cp1252.GetBytes(s)))
                If c.Size < 0 Then Plp(data) : Return
                If data Is Nothing Then U16(&HFFFF) Else U16(data.Length) : Bytes(data)
            Case CK.VarBinary
                Dim data = If(isNull, Nothing, If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(Conv.ToStr(v))))
                If c.Size < 0 Then Plp(data) : Return
                If data Is Nothing Then U16(&HFFFF) Else U16(data.Length) : Bytes(data)
        End Select
    End Sub
End Class

''' <summary>The TYPE_INFO of an incoming value (RPC parameter or bulk-load column).</summary>
Public Class InType
    Public T As Integer
    Public Len As Integer
    Public Prec As Integer
    Public Scale As Integer
    Public Plp As Boolean

    ''' <summary>A T-SQL type name for typed variables.</summary>
    Public Function SqlName() As String
        Select Case T
            Case &H26, &H30, &H34, &H38, &H7F : Return If(Len = 8, "BIGINT", "INT")
            Case &H68, &H32 : Return "BIT"
            Case &H6A, &H6C : Return $"DECIMAL({Prec},{Scale})"
            Case &H6E, &H3C, &H7A : Return "MONEY"
            Case &H6D, &H3B, &H3E : Return "FLOAT"
            Case &H6F, &H3A, &H3D, &H2A, &H2B : Return "DATETIME"
            Case &H28 : Return "DATE"
        End Select
        Return "NVARCHAR(MAX)"
    End Function
End Class

''' <summary>Reads TYPE_INFO and values sent by the client.</summary>
Public Class TdsReader
    Public ReadOnly R As BinaryReader
    Public Sub New(data As Byte(), start As Integer)
        R = New BinaryReader(New MemoryStream(data), Encoding.Unicode)
        R.BaseStream.Position = start
    End Sub
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return R.BaseStream.Position >= R.BaseStream.Length
        End Get
    End Property
    Public Function Chars(n As Integer) As String
        Return Encoding.Unicode.GetString(R.ReadBytes(n * 2))
    End Function
    Public Function BVar() As String
        Return Chars(R.ReadByte())
    End Function

    Public Function ReadType() As InType
        Dim ti As New InType With {.T = R.ReadByte()}
        Select Case ti.T
            Case &H30, &H32 : ti.Len = 1
            Case &H34 : ti.Len = 2
            Case &H38, &H3A, &H3B, &H7A : ti.Len = 4
            Case &H3C, &H3D, &H3E, &H7F : ti.Len = 8
            Case &H1F : ti.Len = 0
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : ti.Len = R.ReadByte()
            Case &H6A, &H6C : ti.Len = R.ReadByte() : ti.Prec = R.ReadByte() : ti.Scale = R.ReadByte()
            Case &H28
            Case &H29, &H2A, &H2B : ti.Scale = R.ReadByte()
            Case &HA7, &HAF, &HE7, &HEF
                ti.Len = R.ReadUInt16() : R.ReadBytes(5) : ti.Plp = ti.Len = &HFFFF
            Case &HA5, &HAD
                ti.Len = R.ReadUInt16() : ti.Plp = ti.Len = &HFFFF
            Case &H23, &H63
                ti.Len = R.ReadInt32() : R.ReadBytes(5)
            Case &H22
                ti.Len = R.ReadInt32()
            Case Else
                Throw New SqlError("Unsupported TDS type 0x" & ti.T.ToString("X2"))
        End Select
        Return ti
    End Function

    Private Function ReadPlp() As Byte()
        Dim total = R.ReadUInt64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = R.ReadInt32()
            If n = 0 Then Exit Do
            ms.Write(R.ReadBytes(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function Txt(t As Integer, b As Byte()) As Object
        If b Is Nothing Then Return Nothing
        If t = &HE7 OrElse t = &HEF OrElse t = &H63 Then Return Encoding.Unicode.GetString(b)
        If t = &HA7 OrElse t = &HAF OrElse t = &H23 Then Return Conv.Cp1252.GetString(b)
        Return b
    End Function

    Private Function TimeOf(scale As Integer, n As Integer) As TimeSpan
        Dim b = R.ReadBytes(n)
        Dim v As Long = 0
        For k = n - 1 To 0 Step -1 : v = (v << 8) Or b(k) : Next
        Return TimeSpan.FromTicks(v * CLng(Math.Pow(10, 7 - scale)))
    End Function
    Private Function DateOf() As DateTime
        Dim b = R.ReadBytes(3)
        Return DateTime.MinValue.AddDays(CInt(b(0)) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
    End Function

    ''' <summary>Reads one value; returns a .NET value (Nothing for NULL).</summary>
    Public Function ReadValue(ti As InType) As Object
        Dim l As Integer
        Select Case ti.T
            Case &H1F : Return Nothing
            Case &H30, &H32, &H34, &H38, &H3A, &H3B, &H7A, &H3C, &H3D, &H3E, &H7F
                l = ti.Len
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24, &H6A, &H6C, &H28, &H29, &H2A, &H2B
                l = R.ReadByte()
                If l = 0 Then Return Nothing
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD
                If ti.Plp Then Return Txt(ti.T, ReadPlp())
                l = R.ReadUInt16()
                If l = &HFFFF Then Return Nothing
                Return Txt(ti.T, R.ReadBytes(l))
            Case &H23, &H63, &H22
                l = R.ReadByte()
                If l = 0 Then Return Nothing
                R.ReadBytes(l + 8)
                Dim n = R.ReadInt32()
                Return Txt(ti.T, R.ReadBytes(n))
        End Select
        Select Case ti.T
            Case &H30, &H32, &H34, &H38, &H7F, &H26, &H68
                Select Case l
                    Case 1 : Return CLng(R.ReadByte())
                    Case 2 : Return CLng(R.ReadInt16())
                    Case 4 : Return CLng(R.ReadInt32())
                    Case Else : Return R.ReadInt64()
                End Select
            Case &H3B, &H3E, &H6D
                Return If(l = 4, CDbl(R.ReadSingle()), R.ReadDouble())
            Case &H3C, &H7A, &H6E
                If l = 4 Then Return R.ReadInt32() / 10000.0
                Dim hi = CLng(R.ReadInt32()), lo = CLng(R.ReadUInt32())
                Return CDbl(CDec((hi << 32) Or lo) / 10000D)
            Case &H3A, &H3D, &H6F
                If l = 4 Then
                    Dim dd = R.ReadUInt16(), mm = R.ReadUInt16()
                    Return New DateTime(1900, 1, 1).AddDays(dd).AddMinutes(mm)
                End If
                Dim days = R.ReadInt32(), ticks = R.ReadUInt32()
                Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3))
            Case &H24 : Return New Guid(R.ReadBytes(16)).ToString()
            Case &H6A, &H6C
                Dim sign = R.ReadByte()
                Dim mag = New BigInteger(R.ReadBytes(l - 1).Concat({CByte(0)}).ToArray())
                Dim d = CDec(mag) / CDec(Math.Pow(10, ti.Scale))
                Return If(sign = 0, -d, d)
            Case &H28 : Return DateOf()
            Case &H29 : Return TimeOf(ti.Scale, l).ToString()
            Case &H2A
                Dim tm = TimeOf(ti.Scale, l - 3)
                Return DateOf().Add(tm)
            Case &H2B
                Dim tm = TimeOf(ti.Scale, l - 5)
                Dim d = DateOf().Add(tm)
                Dim off = R.ReadInt16()
                Return d.AddMinutes(off)
        End Select
        Return Nothing
    End Function
End Class
