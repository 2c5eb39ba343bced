''' <summary>
''' Shows one employee's salary detail between two dates. The constructor looks up the employee's
''' name by number and binds the detail rows to the grid, and the formatting handler styles the
''' grid's summary rows.
''' </summary>
Public Class frmDetalleSueldo

    Public Sub New(ByVal Legajo As Integer, ByVal Desde As Date, ByVal Hasta As Date)
        InitializeComponent()

        lblLegajo.Text = Legajo

        Dim dt As DataTable
        dt = frmPrincipal.oPer.BuscarPorLegajo(Legajo, True, Nothing)
        ' Reads only the first returned row, so the lookup must return at least one row.
        lblNombre.Text = String.Format("{0} {1}", dt.Rows(0)!P_APELLIDO, dt.Rows(0)!P_NOMBRE)

        grillaDatos.DataSource = frmPrincipal.oSue.DetalleSueldo(Legajo, Desde, Hasta, Nothing)
        ' Fill stretches the columns across the grid's width before BestFitColumns sizes them to
        ' their content.
        grillaDatos.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
        grillaDatos.BestFitColumns()
    End Sub

    Private Sub grillaDatos_ViewCellFormatting(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.CellFormattingEventArgs) Handles grillaDatos.ViewCellFormatting
        ' Only summary rows are right-aligned and bolded, which sets totals apart from the detail
        ' rows.
        If TypeOf e.CellElement.RowInfo Is Telerik.WinControls.UI.GridViewSummaryRowInfo Then
            e.CellElement.TextAlignment = ContentAlignment.MiddleRight
            e.CellElement.Font = New Font(e.CellElement.Font, System.Drawing.FontStyle.Bold)
        End If
    End Sub

    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
End Class
