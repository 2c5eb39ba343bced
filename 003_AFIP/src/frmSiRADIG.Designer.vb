<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSiRADIG
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim GridViewCommandColumn1 As Telerik.WinControls.UI.GridViewCommandColumn = New Telerik.WinControls.UI.GridViewCommandColumn()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSiRADIG))
        Dim GridViewTextBoxColumn3 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn1 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn2 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewDateTimeColumn2 As Telerik.WinControls.UI.GridViewDateTimeColumn = New Telerik.WinControls.UI.GridViewDateTimeColumn()
        Dim GridViewTextBoxColumn4 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn5 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewDateTimeColumn1 As Telerik.WinControls.UI.GridViewDateTimeColumn = New Telerik.WinControls.UI.GridViewDateTimeColumn()
        Dim cSiRADIG As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim TableViewDefinition1 As Telerik.WinControls.UI.TableViewDefinition = New Telerik.WinControls.UI.TableViewDefinition()
        Me.btnImportarDaz = New System.Windows.Forms.Button()
        Me.grillaPresentaciones = New Telerik.WinControls.UI.RadGridView()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.lblPresentaciones = New System.Windows.Forms.Label()
        Me.btnLlevarMediator = New System.Windows.Forms.Button()
        Me.picLoading = New System.Windows.Forms.PictureBox()
        Me.chkReimporta = New System.Windows.Forms.CheckBox()
        CType(Me.grillaPresentaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grillaPresentaciones.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnImportarDaz
        '
        Me.btnImportarDaz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportarDaz.Image = My.Resources.Resources.descargar1_chica
        Me.btnImportarDaz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarDaz.Location = New System.Drawing.Point(602, 0)
        Me.btnImportarDaz.Name = "btnImportarDaz"
        Me.btnImportarDaz.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnImportarDaz.Size = New System.Drawing.Size(119, 43)
        Me.btnImportarDaz.TabIndex = 1
        Me.btnImportarDaz.Text = "Importar   SiRADIG    "
        Me.btnImportarDaz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarDaz.UseVisualStyleBackColor = True
        '
        'grillaPresentaciones
        '
        Me.grillaPresentaciones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grillaPresentaciones.BackColor = System.Drawing.SystemColors.Control
        Me.grillaPresentaciones.Cursor = System.Windows.Forms.Cursors.Default
        Me.grillaPresentaciones.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.grillaPresentaciones.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grillaPresentaciones.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grillaPresentaciones.Location = New System.Drawing.Point(12, 61)
        '
        'grillaPresentaciones.MasterTemplate
        '
        Me.grillaPresentaciones.MasterTemplate.AllowAddNewRow = False
        Me.grillaPresentaciones.MasterTemplate.AllowRowResize = False
        Me.grillaPresentaciones.MasterTemplate.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
        GridViewCommandColumn1.AllowHide = False
        GridViewCommandColumn1.AllowResize = False
        GridViewCommandColumn1.AllowSort = False
        GridViewCommandColumn1.DefaultText = "Ir a Presentacion"
        GridViewCommandColumn1.DisableHTMLRendering = False
        GridViewCommandColumn1.EnableExpressionEditor = False
        GridViewCommandColumn1.Image = CType(resources.GetObject("GridViewCommandColumn1.Image"), System.Drawing.Image)
        GridViewCommandColumn1.ImageLayout = System.Windows.Forms.ImageLayout.Center
        GridViewCommandColumn1.IsPinned = True
        GridViewCommandColumn1.Name = "cIrAPresentacion"
        GridViewCommandColumn1.PinPosition = Telerik.WinControls.UI.PinnedColumnPosition.Left
        GridViewCommandColumn1.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        GridViewCommandColumn1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        GridViewCommandColumn1.VisibleInColumnChooser = False
        GridViewCommandColumn1.Width = 20
        GridViewTextBoxColumn3.EnableExpressionEditor = False
        GridViewTextBoxColumn3.FieldName = "P_LEGAJO"
        GridViewTextBoxColumn3.HeaderText = "Legajo"
        GridViewTextBoxColumn3.Name = "cLegajo"
        GridViewTextBoxColumn3.ReadOnly = True
        GridViewTextBoxColumn3.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn3.Width = 81
        GridViewTextBoxColumn1.EnableExpressionEditor = False
        GridViewTextBoxColumn1.FieldName = "G_ANIO"
        GridViewTextBoxColumn1.HeaderText = "Año"
        GridViewTextBoxColumn1.MaxLength = 4
        GridViewTextBoxColumn1.Name = "cAño"
        GridViewTextBoxColumn1.ReadOnly = True
        GridViewTextBoxColumn1.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn1.Width = 81
        GridViewTextBoxColumn2.EnableExpressionEditor = False
        GridViewTextBoxColumn2.FieldName = "G_SECUENCIA"
        GridViewTextBoxColumn2.HeaderText = "Secuencia"
        GridViewTextBoxColumn2.Name = "cSecuencia"
        GridViewTextBoxColumn2.ReadOnly = True
        GridViewTextBoxColumn2.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        GridViewTextBoxColumn2.Width = 81
        GridViewDateTimeColumn2.EnableExpressionEditor = False
        GridViewDateTimeColumn2.FieldName = "G_FEC_PRESEN"
        GridViewDateTimeColumn2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        GridViewDateTimeColumn2.FormatString = "{0:d}"
        GridViewDateTimeColumn2.HeaderText = "Fecha Presen"
        GridViewDateTimeColumn2.Name = "cFecha"
        GridViewDateTimeColumn2.ReadOnly = True
        GridViewDateTimeColumn2.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        GridViewDateTimeColumn2.Width = 78
        GridViewTextBoxColumn4.EnableExpressionEditor = False
        GridViewTextBoxColumn4.FieldName = "G_APELLIDO"
        GridViewTextBoxColumn4.HeaderText = "Apellido"
        GridViewTextBoxColumn4.Name = "cApellido"
        GridViewTextBoxColumn4.ReadOnly = True
        GridViewTextBoxColumn4.Width = 172
        GridViewTextBoxColumn5.EnableExpressionEditor = False
        GridViewTextBoxColumn5.FieldName = "G_NOMBRE"
        GridViewTextBoxColumn5.HeaderText = "Nombre"
        GridViewTextBoxColumn5.Name = "cNombre"
        GridViewTextBoxColumn5.ReadOnly = True
        GridViewTextBoxColumn5.Width = 140
        GridViewDateTimeColumn1.EnableExpressionEditor = False
        GridViewDateTimeColumn1.ExcelExportType = Telerik.WinControls.UI.Export.DisplayFormatType.ShortTime
        GridViewDateTimeColumn1.FieldName = "G_FEC_ALTA"
        GridViewDateTimeColumn1.FilteringMode = Telerik.WinControls.UI.GridViewTimeFilteringMode.Time
        GridViewDateTimeColumn1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        GridViewDateTimeColumn1.FormatInfo = New System.Globalization.CultureInfo("es-AR")
        GridViewDateTimeColumn1.FormatString = "{0: dd/MM/yyyy}"
        GridViewDateTimeColumn1.HeaderText = "Fecha Carga"
        GridViewDateTimeColumn1.Name = "cFechaAlta"
        GridViewDateTimeColumn1.ReadOnly = True
        GridViewDateTimeColumn1.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        GridViewDateTimeColumn1.UseDataTypeConverterWhenSorting = True
        GridViewDateTimeColumn1.Width = 74
        cSiRADIG.DataType = GetType(Boolean)
        cSiRADIG.EnableExpressionEditor = True
        cSiRADIG.FieldName = "G_SIRADIG"
        cSiRADIG.HeaderText = "SiRADIG?"
        cSiRADIG.Name = "cSiRADIG"
        cSiRADIG.ReadOnly = True
        cSiRADIG.Width = 77
        Me.grillaPresentaciones.MasterTemplate.Columns.AddRange(New Telerik.WinControls.UI.GridViewDataColumn() {GridViewCommandColumn1, GridViewTextBoxColumn3, GridViewTextBoxColumn1, GridViewTextBoxColumn2, GridViewDateTimeColumn2, GridViewTextBoxColumn4, GridViewTextBoxColumn5, GridViewDateTimeColumn1, cSiRADIG})
        Me.grillaPresentaciones.MasterTemplate.EnableAlternatingRowColor = True
        Me.grillaPresentaciones.MasterTemplate.EnableFiltering = True
        Me.grillaPresentaciones.MasterTemplate.EnableGrouping = False
        Me.grillaPresentaciones.MasterTemplate.ShowGroupedColumns = True
        Me.grillaPresentaciones.MasterTemplate.VerticalScrollState = Telerik.WinControls.UI.ScrollState.AlwaysShow
        Me.grillaPresentaciones.MasterTemplate.ViewDefinition = TableViewDefinition1
        Me.grillaPresentaciones.Name = "grillaPresentaciones"
        Me.grillaPresentaciones.ReadOnly = True
        Me.grillaPresentaciones.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grillaPresentaciones.Size = New System.Drawing.Size(834, 330)
        Me.grillaPresentaciones.TabIndex = 2
        Me.grillaPresentaciones.Text = "Presentaciones a importar"
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCerrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCerrar.Location = New System.Drawing.Point(741, 403)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnCerrar.Size = New System.Drawing.Size(105, 35)
        Me.btnCerrar.TabIndex = 4
        Me.btnCerrar.Text = "&Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'lblPresentaciones
        '
        Me.lblPresentaciones.BackColor = System.Drawing.Color.Transparent
        Me.lblPresentaciones.Font = New System.Drawing.Font("Verdana", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPresentaciones.Location = New System.Drawing.Point(12, 9)
        Me.lblPresentaciones.Name = "lblPresentaciones"
        Me.lblPresentaciones.Size = New System.Drawing.Size(508, 46)
        Me.lblPresentaciones.TabIndex = 5
        Me.lblPresentaciones.Text = "Presentaciones"
        Me.lblPresentaciones.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'btnLlevarMediator
        '
        Me.btnLlevarMediator.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLlevarMediator.Image = My.Resources.Resources.Upload_chica
        Me.btnLlevarMediator.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLlevarMediator.Location = New System.Drawing.Point(727, 0)
        Me.btnLlevarMediator.Name = "btnLlevarMediator"
        Me.btnLlevarMediator.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnLlevarMediator.Size = New System.Drawing.Size(119, 43)
        Me.btnLlevarMediator.TabIndex = 6
        Me.btnLlevarMediator.Text = "Exportar a  Clipper  "
        Me.btnLlevarMediator.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLlevarMediator.UseVisualStyleBackColor = True
        '
        'picLoading
        '
        Me.picLoading.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picLoading.BackColor = System.Drawing.Color.Transparent
        Me.picLoading.Image = My.Resources.Resources.Loading
        Me.picLoading.Location = New System.Drawing.Point(526, 0)
        Me.picLoading.Name = "picLoading"
        Me.picLoading.Size = New System.Drawing.Size(70, 60)
        Me.picLoading.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLoading.TabIndex = 7
        Me.picLoading.TabStop = False
        Me.picLoading.Visible = False
        '
        'chkReimporta
        '
        Me.chkReimporta.BackColor = System.Drawing.Color.Transparent
        Me.chkReimporta.Location = New System.Drawing.Point(617, 42)
        Me.chkReimporta.Name = "chkReimporta"
        Me.chkReimporta.Size = New System.Drawing.Size(104, 18)
        Me.chkReimporta.TabIndex = 8
        Me.chkReimporta.Text = "Reimporta?"
        Me.chkReimporta.UseVisualStyleBackColor = False
        '
        'frmSiRADIG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(858, 450)
        Me.Controls.Add(Me.btnImportarDaz)
        Me.Controls.Add(Me.chkReimporta)
        Me.Controls.Add(Me.picLoading)
        Me.Controls.Add(Me.btnLlevarMediator)
        Me.Controls.Add(Me.lblPresentaciones)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.grillaPresentaciones)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "frmSiRADIG"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SiRADIG"
        CType(Me.grillaPresentaciones.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grillaPresentaciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnImportarDaz As System.Windows.Forms.Button
    Friend WithEvents MasterTemplate As Telerik.WinControls.UI.RadGridView
    Private WithEvents btnCerrar As System.Windows.Forms.Button
    Private WithEvents grillaPresentaciones As Telerik.WinControls.UI.RadGridView
    Private WithEvents lblPresentaciones As System.Windows.Forms.Label
    Private WithEvents btnLlevarMediator As System.Windows.Forms.Button
    Private WithEvents picLoading As System.Windows.Forms.PictureBox
    Private WithEvents chkReimporta As System.Windows.Forms.CheckBox

End Class
