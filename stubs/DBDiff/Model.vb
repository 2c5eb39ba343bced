' A replacement of the schema-diff library's used surface, written from the callers (the Updater):
' a database's schema as read by Generate, or the differences Generate.Compare found, and the
' T-SQL script that creates them.
Imports System.Text.RegularExpressions
Imports DBDiff.Schema.SQLServer.Generates.Options

Namespace DBDiff.Schema.SQLServer.Generates.Model
    ''' <summary>
    ''' Schemas, tables (with columns and primary key), procedures and functions of one database.
    ''' After Process every object counts as new; after Compare only the differences are left.
    ''' </summary>
    Public Class Database
        Friend Name As String
        Friend Options As SqlOption
        Friend Schemas As New List(Of String)
        Friend Tables As New List(Of Table)
        Friend Routines As New List(Of Routine)

        ''' <summary>
        ''' The script that creates what this object holds, one batch per object: USE [Name] first,
        ''' then CREATE SCHEMA, CREATE TABLE or ALTER TABLE ... ADD for missing columns, functions
        ''' and then procedures (CREATE, or ALTER when the text differs). No differences, no batches.
        ''' </summary>
        Public Function ToSqlDiff() As SQLScriptList
            Dim lista As New SQLScriptList
            For Each esquema As String In Schemas
                lista.Lotes.Add($"CREATE SCHEMA [{esquema}]")
            Next
            For Each t As Table In Tables
                If t.Nueva Then
                    Dim partes As List(Of String) = t.Columns.Select(Function(c) "    " & c.ToSQL(False)).ToList
                    If t.PrimaryKey.Count > 0 Then partes.Add($"    PRIMARY KEY ({String.Join(", ", t.PrimaryKey.Select(Function(k) $"[{k}]"))})")
                    lista.Lotes.Add($"CREATE TABLE [{t.Schema}].[{t.Name}] (" & vbCrLf & String.Join("," & vbCrLf, partes) & vbCrLf & ")")
                Else
                    For Each c As Column In t.Columns
                        lista.Lotes.Add($"ALTER TABLE [{t.Schema}].[{t.Name}] ADD {c.ToSQL(True)}")
                    Next
                End If
            Next
            For Each r As Routine In Routines.OrderBy(Function(x) If(x.Tipo = "FUNCTION", 0, 1))
                If r.Alterar Then
                    lista.Lotes.Add(New Regex("\bCREATE(\s+(PROC|PROCEDURE|FUNCTION)\b)", RegexOptions.IgnoreCase).Replace(r.Definicion.Trim, "ALTER$1", 1))
                Else
                    lista.Lotes.Add(r.Definicion.Trim)
                End If
            Next
            If lista.Lotes.Count > 0 Then lista.Lotes.Insert(0, $"USE [{Name}]")
            Return lista
        End Function
    End Class

    ''' <summary>
    ''' The batches of a script.
    ''' </summary>
    Public Class SQLScriptList
        Friend Lotes As New List(Of String)

        ''' <summary>
        ''' The batches, each followed by a line GO; an empty string when there are none.
        ''' </summary>
        Public Function ToSQL() As String
            Return String.Concat(Lotes.Select(Function(l) l & vbCrLf & "GO" & vbCrLf))
        End Function
    End Class

    ''' <summary>
    ''' A table; when not Nueva it stands for an existing table and Columns are the ones to add.
    ''' </summary>
    Friend Class Table
        Friend Schema As String
        Friend Name As String
        Friend Columns As New List(Of Column)
        Friend PrimaryKey As New List(Of String)
        Friend Nueva As Boolean = True
    End Class

    Friend Class Column
        Friend Name As String
        Friend Tipo As String
        Friend Nullable As Boolean
        Friend DefaultValue As String

        ''' <summary>
        ''' [name] TYPE [DEFAULT x] NULL|NOT NULL. A NOT NULL column added to an existing table
        ''' without a DEFAULT goes in as NULL, so the rows already there do not stop it.
        ''' </summary>
        Friend Function ToSQL(agregada As Boolean) As String
            Dim sql As String = $"[{Name}] {Tipo}"
            If Not String.IsNullOrEmpty(DefaultValue) Then sql &= " DEFAULT " & DefaultValue
            Return sql & If(Nullable OrElse (agregada AndAlso String.IsNullOrEmpty(DefaultValue)), " NULL", " NOT NULL")
        End Function
    End Class

    ''' <summary>
    ''' A procedure or function (Tipo PROCEDURE or FUNCTION) with its CREATE text.
    ''' </summary>
    Friend Class Routine
        Friend Schema As String
        Friend Name As String
        Friend Tipo As String
        Friend Definicion As String
        Friend Alterar As Boolean
    End Class
End Namespace
