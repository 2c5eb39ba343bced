<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetalleSueldo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim GridViewTextBoxColumn1 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn2 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn3 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn4 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn5 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn6 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn7 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn8 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn9 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn10 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn11 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn12 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn13 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn14 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim SortDescriptor1 As Telerik.WinControls.Data.SortDescriptor = New Telerik.WinControls.Data.SortDescriptor()
        Dim GridViewSummaryItem1 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem2 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem3 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem4 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem5 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem6 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem7 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem8 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem9 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem10 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem11 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim GridViewSummaryItem12 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim TableViewDefinition1 As Telerik.WinControls.UI.TableViewDefinition = New Telerik.WinControls.UI.TableViewDefinition()
        Me.lblLegajo = New System.Windows.Forms.Label()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.grillaDatos = New Telerik.WinControls.UI.RadGridView()
        Me.btnCerrar = New System.Windows.Forms.Button()
        CType(Me.grillaDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grillaDatos.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLegajo
        '
        Me.lblLegajo.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegajo.Location = New System.Drawing.Point(12, 9)
        Me.lblLegajo.Name = "lblLegajo"
        Me.lblLegajo.Size = New System.Drawing.Size(63, 23)
        Me.lblLegajo.TabIndex = 0
        Me.lblLegajo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNombre
        '
        Me.lblNombre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNombre.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNombre.Location = New System.Drawing.Point(81, 9)
        Me.lblNombre.Name = "lblNombre"
        Me.lblNombre.Size = New System.Drawing.Size(1091, 23)
        Me.lblNombre.TabIndex = 1
        Me.lblNombre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grillaDatos
        '
        Me.grillaDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grillaDatos.BackColor = System.Drawing.SystemColors.Control
        Me.grillaDatos.Cursor = System.Windows.Forms.Cursors.Default
        Me.grillaDatos.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.grillaDatos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grillaDatos.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grillaDatos.Location = New System.Drawing.Point(15, 35)
        '
        'grillaDatos.MasterTemplate
        '
        Me.grillaDatos.MasterTemplate.AllowAddNewRow = False
        Me.grillaDatos.MasterTemplate.AllowColumnChooser = False
        Me.grillaDatos.MasterTemplate.AllowColumnReorder = False
        Me.grillaDatos.MasterTemplate.AllowDeleteRow = False
        Me.grillaDatos.MasterTemplate.AllowDragToGroup = False
        Me.grillaDatos.MasterTemplate.AllowEditRow = False
        Me.grillaDatos.MasterTemplate.AllowRowResize = False
        GridViewTextBoxColumn1.EnableExpressionEditor = False
        GridViewTextBoxColumn1.FieldName = "R_TIPO_SUE"
        GridViewTextBoxColumn1.HeaderText = "Tipo"
        GridViewTextBoxColumn1.Name = "cTipoSue"
        GridViewTextBoxColumn1.SortOrder = Telerik.WinControls.UI.RadSortOrder.Ascending
        GridViewTextBoxColumn2.DataType = GetType(Date)
        GridViewTextBoxColumn2.EnableExpressionEditor = False
        GridViewTextBoxColumn2.FieldName = "R_PERIODO"
        GridViewTextBoxColumn2.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn2.FormatString = "{0:MM-yyyy}"
        GridViewTextBoxColumn2.HeaderText = "Período"
        GridViewTextBoxColumn2.Name = "cPeriodo"
        GridViewTextBoxColumn2.Width = 60
        GridViewTextBoxColumn3.DataType = GetType(Decimal)
        GridViewTextBoxColumn3.EnableExpressionEditor = False
        GridViewTextBoxColumn3.FieldName = "R_SUE_BRUTO"
        GridViewTextBoxColumn3.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn3.FormatString = "{0:C}"
        GridViewTextBoxColumn3.HeaderText = "Sueldo Bruto"
        GridViewTextBoxColumn3.Name = "cSueBruto"
        GridViewTextBoxColumn3.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn3.Width = 73
        GridViewTextBoxColumn4.DataType = GetType(Decimal)
        GridViewTextBoxColumn4.EnableExpressionEditor = False
        GridViewTextBoxColumn4.FieldName = "R_VAC_BRUTO"
        GridViewTextBoxColumn4.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn4.FormatString = "{0:C}"
        GridViewTextBoxColumn4.HeaderText = "Vac. Bruto"
        GridViewTextBoxColumn4.Name = "cVacBruto"
        GridViewTextBoxColumn4.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn4.Width = 64
        GridViewTextBoxColumn5.DataType = GetType(Decimal)
        GridViewTextBoxColumn5.EnableExpressionEditor = False
        GridViewTextBoxColumn5.FieldName = "R_SAC_BRUTO"
        GridViewTextBoxColumn5.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn5.FormatString = "{0:C}"
        GridViewTextBoxColumn5.HeaderText = "SAC Bruto"
        GridViewTextBoxColumn5.Name = "cSacBruto"
        GridViewTextBoxColumn5.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn5.Width = 64
        GridViewTextBoxColumn6.DataType = GetType(Decimal)
        GridViewTextBoxColumn6.EnableExpressionEditor = False
        GridViewTextBoxColumn6.FieldName = "R_DIF_BRUTO"
        GridViewTextBoxColumn6.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn6.FormatString = "{0:C}"
        GridViewTextBoxColumn6.HeaderText = "Dif. Bruto"
        GridViewTextBoxColumn6.Name = "cDifBruto"
        GridViewTextBoxColumn6.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn6.Width = 64
        GridViewTextBoxColumn7.DataType = GetType(Decimal)
        GridViewTextBoxColumn7.EnableExpressionEditor = False
        GridViewTextBoxColumn7.FieldName = "R_ING_NOREMU"
        GridViewTextBoxColumn7.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn7.FormatString = "{0:C}"
        GridViewTextBoxColumn7.HeaderText = "No Remunerativo"
        GridViewTextBoxColumn7.Name = "cIngNoremu"
        GridViewTextBoxColumn7.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn7.Width = 96
        GridViewTextBoxColumn8.DataType = GetType(Decimal)
        GridViewTextBoxColumn8.EnableExpressionEditor = False
        GridViewTextBoxColumn8.FieldName = "R_ING_VIATICO"
        GridViewTextBoxColumn8.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn8.FormatString = "{0:C}"
        GridViewTextBoxColumn8.HeaderText = "Viáticos"
        GridViewTextBoxColumn8.Name = "cIngViatico"
        GridViewTextBoxColumn8.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn8.Width = 64
        GridViewTextBoxColumn9.DataType = GetType(Decimal)
        GridViewTextBoxColumn9.EnableExpressionEditor = False
        GridViewTextBoxColumn9.FieldName = "R_DED_OBRASOC"
        GridViewTextBoxColumn9.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn9.FormatString = "{0:C}"
        GridViewTextBoxColumn9.HeaderText = "Obra Social"
        GridViewTextBoxColumn9.Name = "cDedObrasoc"
        GridViewTextBoxColumn9.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn9.Width = 65
        GridViewTextBoxColumn10.DataType = GetType(Decimal)
        GridViewTextBoxColumn10.EnableExpressionEditor = False
        GridViewTextBoxColumn10.FieldName = "R_DED_SEGSOC"
        GridViewTextBoxColumn10.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn10.FormatString = "{0:C}"
        GridViewTextBoxColumn10.HeaderText = "Jubilación"
        GridViewTextBoxColumn10.Name = "cDedSegsoc"
        GridViewTextBoxColumn10.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn10.Width = 64
        GridViewTextBoxColumn11.DataType = GetType(Decimal)
        GridViewTextBoxColumn11.EnableExpressionEditor = False
        GridViewTextBoxColumn11.FieldName = "R_DED_SINDICATO"
        GridViewTextBoxColumn11.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn11.FormatString = "{0:C}"
        GridViewTextBoxColumn11.HeaderText = "Sindicato"
        GridViewTextBoxColumn11.Name = "cDedSindicato"
        GridViewTextBoxColumn11.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn11.Width = 64
        GridViewTextBoxColumn12.DataType = GetType(Decimal)
        GridViewTextBoxColumn12.EnableExpressionEditor = False
        GridViewTextBoxColumn12.FieldName = "R_RET_GCIA"
        GridViewTextBoxColumn12.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn12.FormatString = "{0:C}"
        GridViewTextBoxColumn12.HeaderText = "Ret. Anteriores"
        GridViewTextBoxColumn12.Name = "cRetGcias"
        GridViewTextBoxColumn12.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn12.Width = 82
        GridViewTextBoxColumn13.DataType = GetType(Decimal)
        GridViewTextBoxColumn13.EnableExpressionEditor = False
        GridViewTextBoxColumn13.FieldName = "R_HS50"
        GridViewTextBoxColumn13.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn13.FormatString = "{0:C}"
        GridViewTextBoxColumn13.HeaderText = "HS 50%"
        GridViewTextBoxColumn13.Name = "cHS50"
        GridViewTextBoxColumn13.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn13.Width = 64
        GridViewTextBoxColumn14.DataType = GetType(Decimal)
        GridViewTextBoxColumn14.EnableExpressionEditor = False
        GridViewTextBoxColumn14.FieldName = "R_HS100"
        GridViewTextBoxColumn14.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewTextBoxColumn14.FormatString = "{0:C}"
        GridViewTextBoxColumn14.HeaderText = "HS 100%"
        GridViewTextBoxColumn14.Name = "cHS100"
        GridViewTextBoxColumn14.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn14.Width = 64
        Me.grillaDatos.MasterTemplate.Columns.AddRange(New Telerik.WinControls.UI.GridViewDataColumn() {GridViewTextBoxColumn1, GridViewTextBoxColumn2, GridViewTextBoxColumn3, GridViewTextBoxColumn4, GridViewTextBoxColumn5, GridViewTextBoxColumn6, GridViewTextBoxColumn7, GridViewTextBoxColumn8, GridViewTextBoxColumn9, GridViewTextBoxColumn10, GridViewTextBoxColumn11, GridViewTextBoxColumn12, GridViewTextBoxColumn13, GridViewTextBoxColumn14})
        Me.grillaDatos.MasterTemplate.EnableAlternatingRowColor = True
        Me.grillaDatos.MasterTemplate.EnableFiltering = True
        Me.grillaDatos.MasterTemplate.EnableGrouping = False
        SortDescriptor1.PropertyName = "cTipoSue"
        Me.grillaDatos.MasterTemplate.SortDescriptors.AddRange(New Telerik.WinControls.Data.SortDescriptor() {SortDescriptor1})
        GridViewSummaryItem1.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem1.AggregateExpression = Nothing
        GridViewSummaryItem1.FormatString = "{0:C}"
        GridViewSummaryItem1.Name = "cSueBruto"
        GridViewSummaryItem2.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem2.AggregateExpression = Nothing
        GridViewSummaryItem2.FormatString = "{0:C}"
        GridViewSummaryItem2.Name = "cVacBruto"
        GridViewSummaryItem3.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem3.AggregateExpression = Nothing
        GridViewSummaryItem3.FormatString = "{0:C}"
        GridViewSummaryItem3.Name = "cSacBruto"
        GridViewSummaryItem4.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem4.AggregateExpression = Nothing
        GridViewSummaryItem4.FormatString = "{0:C}"
        GridViewSummaryItem4.Name = "cDifBruto"
        GridViewSummaryItem5.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem5.AggregateExpression = Nothing
        GridViewSummaryItem5.FormatString = "{0:C}"
        GridViewSummaryItem5.Name = "cIngNoremu"
        GridViewSummaryItem6.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem6.AggregateExpression = Nothing
        GridViewSummaryItem6.FormatString = "{0:C}"
        GridViewSummaryItem6.Name = "cIngViatico"
        GridViewSummaryItem7.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem7.AggregateExpression = Nothing
        GridViewSummaryItem7.FormatString = "{0:C}"
        GridViewSummaryItem7.Name = "cDedObrasoc"
        GridViewSummaryItem8.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem8.AggregateExpression = Nothing
        GridViewSummaryItem8.FormatString = "{0:C}"
        GridViewSummaryItem8.Name = "cDedSegsoc"
        GridViewSummaryItem9.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem9.AggregateExpression = Nothing
        GridViewSummaryItem9.FormatString = "{0:C}"
        GridViewSummaryItem9.Name = "cDedSindicato"
        GridViewSummaryItem10.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem10.AggregateExpression = Nothing
        GridViewSummaryItem10.FormatString = "{0:C}"
        GridViewSummaryItem10.Name = "cRetGcias"
        GridViewSummaryItem11.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem11.AggregateExpression = Nothing
        GridViewSummaryItem11.FormatString = "{0:C}"
        GridViewSummaryItem11.Name = "cHS50"
        GridViewSummaryItem12.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem12.AggregateExpression = Nothing
        GridViewSummaryItem12.FormatString = "{0:C}"
        GridViewSummaryItem12.Name = "cHS100"
        Me.grillaDatos.MasterTemplate.SummaryRowsBottom.Add(New Telerik.WinControls.UI.GridViewSummaryRowItem(New Telerik.WinControls.UI.GridViewSummaryItem() {GridViewSummaryItem1, GridViewSummaryItem2, GridViewSummaryItem3, GridViewSummaryItem4, GridViewSummaryItem5, GridViewSummaryItem6, GridViewSummaryItem7, GridViewSummaryItem8, GridViewSummaryItem9, GridViewSummaryItem10, GridViewSummaryItem11, GridViewSummaryItem12}))
        Me.grillaDatos.MasterTemplate.ViewDefinition = TableViewDefinition1
        Me.grillaDatos.Name = "grillaDatos"
        Me.grillaDatos.ReadOnly = True
        Me.grillaDatos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grillaDatos.ShowGroupPanel = False
        Me.grillaDatos.Size = New System.Drawing.Size(1157, 282)
        Me.grillaDatos.TabIndex = 2
        Me.grillaDatos.Text = "RadGridView1"
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCerrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCerrar.Location = New System.Drawing.Point(1079, 323)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnCerrar.Size = New System.Drawing.Size(93, 31)
        Me.btnCerrar.TabIndex = 12
        Me.btnCerrar.Text = "Cerrar   "
        Me.btnCerrar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'frmDetalleSueldo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(1184, 366)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.grillaDatos)
        Me.Controls.Add(Me.lblNombre)
        Me.Controls.Add(Me.lblLegajo)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "frmDetalleSueldo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Detalle"
        CType(Me.grillaDatos.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grillaDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblLegajo As System.Windows.Forms.Label
    Private WithEvents lblNombre As System.Windows.Forms.Label
    Friend WithEvents grillaDatos As Telerik.WinControls.UI.RadGridView
    Private WithEvents btnCerrar As System.Windows.Forms.Button
End Class
