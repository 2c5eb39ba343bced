' Replacement of the used surface of Telerik's ExportToExcelML, written from the AFIP form that
' calls it: writes a RadGridView to a SpreadsheetML (XML Spreadsheet 2003) file. Not Telerik's code.
Imports System.Globalization
Imports System.Xml

Namespace Telerik.WinControls.UI.Export

    ''' <summary>Accepted on GridViewDateTimeColumn.ExcelExportType; the export writes dates as date-times.</summary>
    Public Enum DisplayFormatType
        ''' <summary>
        ''' Writes a RadGridView to a SpreadsheetML file. RunExport takes each non-command column of
        ''' the master template, writes a header row, then one row per grid row, plus the summary
        ''' rows with ExportAll. WriteCell gives each value a Number, DateTime, Boolean or String
        ''' type, and date cells get the shared date style. SafeSheetName cleans the sheet name
        ''' before it is written.
        ''' </summary>
        None = 0
        ShortTime = 1
    End Enum

    Public Enum SummariesOption
        DoNotExport = 0
        ExportAll = 1
    End Enum

    ''' <summary>
    ''' Writes the grid's header, its data rows in their shown order and, with ExportAll, its summary
    ''' rows. Numbers, dates and booleans keep their type; command columns are left out. With
    ''' ExportVisualSettings the column widths and a bold header/summary style are written too.
    ''' </summary>
    Public Class ExportToExcelML
        Private Const Ns As String = "urn:schemas-microsoft-com:office:spreadsheet"
        Private ReadOnly grid As RadGridView

        Public Property ExportVisualSettings As Boolean
        Public Property SheetName As String = "Sheet1"
        Public Property SummariesExportOption As SummariesOption

        Public Sub New(grid As RadGridView)
            Me.grid = grid
        End Sub

        Public Sub RunExport(fileName As String)
            Dim columns As List(Of GridViewDataColumn) = grid.MasterTemplate.Columns.Where(Function(c) Not TypeOf c Is GridViewCommandColumn).ToList()
            Dim settings As New XmlWriterSettings With {.Indent = True}
            Using w As XmlWriter = XmlWriter.Create(fileName, settings)
                w.WriteStartDocument()
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("", "Workbook", Ns)
                w.WriteAttributeString("xmlns", "ss", Nothing, Ns)
                w.WriteStartElement("", "Styles", Ns)
                WriteStyle(w, "date", Nothing, "Short Date")
                WriteStyle(w, "bold", "1", Nothing)
                w.WriteEndElement()
                w.WriteStartElement("", "Worksheet", Ns)
                w.WriteAttributeString("ss", "Name", Ns, SafeSheetName(SheetName))
                w.WriteStartElement("", "Table", Ns)
                If ExportVisualSettings Then
                    For Each column As GridViewDataColumn In columns
                        w.WriteStartElement("", "Column", Ns)
                        w.WriteAttributeString("ss", "Width", Ns, (column.Width * 0.75).ToString(CultureInfo.InvariantCulture))
                        w.WriteEndElement()
                    Next
                End If
                w.WriteStartElement("", "Row", Ns)
                For Each column As GridViewDataColumn In columns
                    WriteCell(w, column.HeaderText, ExportVisualSettings)
                Next
                w.WriteEndElement()
                Dim rows As IEnumerable(Of GridViewRowInfo) = grid.Rows
                If SummariesExportOption = SummariesOption.ExportAll Then rows = rows.Concat(grid.SummaryRowInfos)
                For Each row As GridViewRowInfo In rows
                    w.WriteStartElement("", "Row", Ns)
                    For Each column As GridViewDataColumn In columns
                        WriteCell(w, row.GetValue(column), ExportVisualSettings AndAlso TypeOf row Is GridViewSummaryRowInfo)
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndDocument()
            End Using
        End Sub

        Private Shared Sub WriteStyle(w As XmlWriter, id As String, bold As String, numberFormat As String)
            w.WriteStartElement("", "Style", Ns)
            w.WriteAttributeString("ss", "ID", Ns, id)
            If bold IsNot Nothing Then
                w.WriteStartElement("", "Font", Ns)
                w.WriteAttributeString("ss", "Bold", Ns, bold)
                w.WriteEndElement()
            End If
            If numberFormat IsNot Nothing Then
                w.WriteStartElement("", "NumberFormat", Ns)
                w.WriteAttributeString("ss", "Format", Ns, numberFormat)
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub

        Private Shared Sub WriteCell(w As XmlWriter, value As Object, bold As Boolean)
            w.WriteStartElement("", "Cell", Ns)
            If TypeOf value Is Date Then
                w.WriteAttributeString("ss", "StyleID", Ns, "date")
            ElseIf bold Then
                w.WriteAttributeString("ss", "StyleID", Ns, "bold")
            End If
            If value IsNot Nothing AndAlso value IsNot DBNull.Value Then
                Dim type As String, text As String
                Select Case System.Type.GetTypeCode(value.GetType())
                    Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                         TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        type = "Number" : text = Convert.ToString(value, CultureInfo.InvariantCulture)
                    Case TypeCode.DateTime
                        type = "DateTime" : text = CDate(value).ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture)
                    Case TypeCode.Boolean
                        type = "Boolean" : text = If(CBool(value), "1", "0")
                    Case Else
                        type = "String" : text = Convert.ToString(value, CultureInfo.CurrentCulture)
                End Select
                w.WriteStartElement("", "Data", Ns)
                w.WriteAttributeString("ss", "Type", Ns, type)
                w.WriteString(text)
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub

        ''' <summary>Excel refuses sheet names with : \ / ? * [ ] or over 31 characters.</summary>
        Private Shared Function SafeSheetName(name As String) As String
            Dim safe As String = New String(If(name, "").Select(Function(ch) If(":\/?*[]".Contains(ch), "-"c, ch)).ToArray()).Trim()
            If safe.Length = 0 Then safe = "Sheet1"
            Return If(safe.Length > 31, safe.Substring(0, 31), safe)
        End Function
    End Class

End Namespace
