' A form that fetches income-tax withholdings for a chosen month, shows them in a Telerik grid,
' opens a detail form for a row, exports the grid to Excel, or hands the same range to
' frmLlevarNovedades. Every query uses the same range, from 1 January of the selected year to the
' last day of the selected month, and it is rebuilt from dtpPeriodo in each handler. Aceptar stays
' disabled until a search has run. The detail form opens only after the mouse double-click handler
' has set muestraDetalle.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Export
Imports System.Windows.Forms

Partial Public Class frmCalculoRetencion
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the mouse double-click handler and read by the cell double-click handler.
    ''' </summary>
    Private muestraDetalle As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmCalculoRetenciones_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The period picker can move this many months past today: 1 by default, or 2 when the
        ' parameter value is "D".
        Dim mesesAdelante As Int16 = 1

        Try
            If frmPrincipal.oPam.Traer("W80NET", "G4TA_COMO", Nothing).Rows(0)("P_VALOR") = "D" Then
                mesesAdelante = 2
            End If
        Catch ex As System.IndexOutOfRangeException

        End Try

        ' For example, with one month ahead the latest period the user can pick is the same day
        ' next month.
        dtpPeriodo.MaxDate = DateAdd(DateInterval.Month, mesesAdelante, Today.Date)
        dtpPeriodo.CustomFormat = "MM / yyyy"
        dtpPeriodo.Format = DateTimePickerFormat.Custom

        btnAceptar.Enabled = False

        ' The first day of the current month is passed; on failure the error is only shown, and
        ' the form stays usable.
        If Not frmPrincipal.oSue.ActualizarRubrica(DateSerial(Today.Year, Today.Month, 1), Nothing) Then
            MessageBox.Show(frmPrincipal.oSue.MessageError)
        End If

    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click

        ' The controls stay greyed until the grid has been filled below.
        btnBuscar.Enabled = False
        btnCerrar.Enabled = False
        dtpPeriodo.Enabled = False
        btnAceptar.Enabled = False
        chkBaja.Enabled = False

        ' Month + 1 may reach 13: for December of year Y, DateSerial(Y, 13, 1) rolls to 1 January
        ' of Y+1, and subtracting one day gives 31 December of Y, so the end is always the last
        ' day of the month.
        grillaRetenciones.DataSource = frmPrincipal.oGan.TraerRetencionesPorLegajo(DateSerial(dtpPeriodo.Value.Year, 1, 1), DateAdd(DateInterval.Day, -1, DateSerial(dtpPeriodo.Value.Year, dtpPeriodo.Value.Month + 1, 1)), chkBaja.Value, Nothing)
        grillaRetenciones.AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill

        btnBuscar.Enabled = True
        btnCerrar.Enabled = True
        dtpPeriodo.Enabled = True
        ' Aceptar first becomes usable here, after a search has loaded the grid.
        btnAceptar.Enabled = True
        chkBaja.Enabled = True

    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        Dim llevarNovedad As frmLlevarNovedades = New frmLlevarNovedades()

        ' The same range and the same chkBaja value as the search are passed on.
        llevarNovedad.ShowDialog(DateSerial(dtpPeriodo.Value.Year, 1, 1), DateAdd(DateInterval.Day, -1, DateSerial(dtpPeriodo.Value.Year, dtpPeriodo.Value.Month + 1, 1)), chkBaja.Value)
        llevarNovedad.Dispose()
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Close()
        Dispose()
        Finalize()
    End Sub

    Private Sub grillaRetenciones_CellDoubleClick(sender As Object, e As GridViewCellEventArgs) Handles grillaRetenciones.CellDoubleClick
        If muestraDetalle Then
            ' Only data rows open the detail form; header and other row types are ignored.
            If e.Row.RowElementType Is GetType(GridDataRowElement) Then
                ' The first cell's value, converted with CInt, is passed together with the same
                ' date range as the search.
                Dim detalleGanancias As frmDetalleSueldo = New frmDetalleSueldo(CInt(e.Row.Cells(0).Value), DateSerial(dtpPeriodo.Value.Year, 1, 1), DateAdd(DateInterval.Day, -1, DateSerial(dtpPeriodo.Value.Year, dtpPeriodo.Value.Month + 1, 1)))
                detalleGanancias.ShowDialog()
                detalleGanancias.Dispose()
            End If
        End If
    End Sub
    Private Sub grillaRetenciones_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles grillaRetenciones.MouseDoubleClick
        ' Only a left-button double-click allows the cell handler to open the detail form.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            muestraDetalle = True
        Else
            muestraDetalle = False
        End If
    End Sub


    Private Sub picExcel_Click(sender As Object, e As EventArgs) Handles picExcel.Click
        ' The name combines the selected year and month with the current date and time; D2
        ' zero-pads, so March becomes "03".
        Dim fileName As String = String.Format("Retenciones_{0}{1}_{2}{3}{4}_{5}{6}{7}.xls", dtpPeriodo.Value.Year, dtpPeriodo.Value.Month.ToString("D2"), Today.Year, Today.Month.ToString("D2"), Today.Day.ToString("D2"), Now.Hour.ToString("D2"), Now.Minute.ToString("D2"), Now.Second.ToString("D2"))

        Dim dialog As SaveFileDialog = New SaveFileDialog()

        dialog.AddExtension = True
        dialog.AutoUpgradeEnabled = True
        dialog.CheckPathExists = True
        dialog.DefaultExt = "xls"
        dialog.FileName = fileName
        dialog.Filter = "Archivos de Microsoft Excel|*.xls"
        dialog.InitialDirectory = FileIO.SpecialDirectories.MyDocuments
        dialog.OverwritePrompt = True
        dialog.RestoreDirectory = False
        dialog.Title = "Exportar a Excel"

        If dialog.ShowDialog() = DialogResult.OK Then
            Dim excel_export As ExportToExcelML
            excel_export = New ExportToExcelML(grillaRetenciones)

            excel_export.ExportVisualSettings = True
            ' The picker's text ("MM / yyyy") holds a slash, which Excel refuses in a sheet name.
            excel_export.SheetName = "Retenciones " & dtpPeriodo.Value.ToString("MM-yyyy")
            ' Grid summary rows are written to the sheet as well.
            excel_export.SummariesExportOption = SummariesOption.ExportAll

            excel_export.RunExport(dialog.FileName)

            ' The exported file is opened with whatever program the system associates with .xls.
            Process.Start(dialog.FileName)
        End If
    End Sub

End Class
