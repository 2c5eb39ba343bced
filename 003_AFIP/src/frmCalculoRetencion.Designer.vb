Imports Telerik.WinControls.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculoRetencion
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
        Dim GridViewSummaryItem1 As Telerik.WinControls.UI.GridViewSummaryItem = New Telerik.WinControls.UI.GridViewSummaryItem()
        Dim TableViewDefinition1 As Telerik.WinControls.UI.TableViewDefinition = New Telerik.WinControls.UI.TableViewDefinition()
        Me.lblTipoFecha = New System.Windows.Forms.Label()
        Me.dtpPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.chkBaja = New Telerik.WinControls.UI.RadToggleSwitch()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.picExcel = New System.Windows.Forms.PictureBox()
        Me.grillaRetenciones = New Telerik.WinControls.UI.RadGridView()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        CType(Me.chkBaja, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grillaRetenciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grillaRetenciones.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTipoFecha
        '
        Me.lblTipoFecha.BackColor = System.Drawing.Color.Transparent
        Me.lblTipoFecha.Location = New System.Drawing.Point(12, 14)
        Me.lblTipoFecha.Name = "lblTipoFecha"
        Me.lblTipoFecha.Size = New System.Drawing.Size(65, 23)
        Me.lblTipoFecha.TabIndex = 0
        Me.lblTipoFecha.Text = "Período:"
        Me.lblTipoFecha.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpPeriodo
        '
        Me.dtpPeriodo.CustomFormat = "MM / yyyy"
        Me.dtpPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpPeriodo.Location = New System.Drawing.Point(83, 14)
        Me.dtpPeriodo.Name = "dtpPeriodo"
        Me.dtpPeriodo.Size = New System.Drawing.Size(110, 22)
        Me.dtpPeriodo.TabIndex = 1
        '
        'chkBaja
        '
        Me.chkBaja.BackColor = System.Drawing.Color.Transparent
        Me.chkBaja.Location = New System.Drawing.Point(211, 14)
        Me.chkBaja.Name = "chkBaja"
        Me.chkBaja.Size = New System.Drawing.Size(150, 23)
        Me.chkBaja.TabIndex = 2
        Me.chkBaja.Text = "Incluir bajas"
        Me.chkBaja.Value = False
        '
        'btnBuscar
        '
        Me.btnBuscar.Image = My.Resources.Resources.lupa_chica
        Me.btnBuscar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBuscar.Location = New System.Drawing.Point(375, 8)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnBuscar.Size = New System.Drawing.Size(105, 35)
        Me.btnBuscar.TabIndex = 3
        Me.btnBuscar.Text = "&Buscar"
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'picExcel
        '
        Me.picExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picExcel.BackColor = System.Drawing.Color.Transparent
        Me.picExcel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picExcel.Image = My.Resources.Resources.Excel
        Me.picExcel.Location = New System.Drawing.Point(808, 5)
        Me.picExcel.Name = "picExcel"
        Me.picExcel.Size = New System.Drawing.Size(40, 40)
        Me.picExcel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picExcel.TabIndex = 4
        Me.picExcel.TabStop = False
        '
        'grillaRetenciones
        '
        Me.grillaRetenciones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grillaRetenciones.BackColor = System.Drawing.SystemColors.Control
        Me.grillaRetenciones.Cursor = System.Windows.Forms.Cursors.Default
        Me.grillaRetenciones.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.grillaRetenciones.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grillaRetenciones.Location = New System.Drawing.Point(12, 52)
        '
        'grillaRetenciones.MasterTemplate
        '
        Me.grillaRetenciones.MasterTemplate.AllowAddNewRow = False
        Me.grillaRetenciones.MasterTemplate.AllowDeleteRow = False
        Me.grillaRetenciones.MasterTemplate.AllowEditRow = False
        Me.grillaRetenciones.MasterTemplate.EnableAlternatingRowColor = True
        Me.grillaRetenciones.MasterTemplate.EnableGrouping = False
        GridViewSummaryItem1.Aggregate = Telerik.WinControls.UI.GridAggregateFunction.Sum
        GridViewSummaryItem1.AggregateExpression = Nothing
        GridViewSummaryItem1.FormatString = "{0:N2}"
        GridViewSummaryItem1.Name = "A_RETENER"
        Me.grillaRetenciones.MasterTemplate.SummaryRowsBottom.Add(New Telerik.WinControls.UI.GridViewSummaryRowItem(New Telerik.WinControls.UI.GridViewSummaryItem() {GridViewSummaryItem1}))
        Me.grillaRetenciones.MasterTemplate.ViewDefinition = TableViewDefinition1
        Me.grillaRetenciones.Name = "grillaRetenciones"
        Me.grillaRetenciones.ReadOnly = True
        Me.grillaRetenciones.ShowGroupPanel = False
        Me.grillaRetenciones.Size = New System.Drawing.Size(836, 350)
        Me.grillaRetenciones.TabIndex = 5
        Me.grillaRetenciones.Text = "Retenciones"
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.Image = My.Resources.Resources.aceptar_chica
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(632, 413)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnAceptar.Size = New System.Drawing.Size(105, 35)
        Me.btnAceptar.TabIndex = 6
        Me.btnAceptar.Text = "&Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCerrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCerrar.Location = New System.Drawing.Point(743, 413)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnCerrar.Size = New System.Drawing.Size(105, 35)
        Me.btnCerrar.TabIndex = 7
        Me.btnCerrar.Text = "&Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'frmCalculoRetencion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(860, 460)
        Me.Controls.Add(Me.lblTipoFecha)
        Me.Controls.Add(Me.dtpPeriodo)
        Me.Controls.Add(Me.chkBaja)
        Me.Controls.Add(Me.btnBuscar)
        Me.Controls.Add(Me.picExcel)
        Me.Controls.Add(Me.grillaRetenciones)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnCerrar)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(700, 300)
        Me.Name = "frmCalculoRetencion"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cálculo de Retenciones"
        CType(Me.chkBaja, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grillaRetenciones.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grillaRetenciones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents dtpPeriodo As System.Windows.Forms.DateTimePicker
    Private WithEvents lblTipoFecha As System.Windows.Forms.Label
    Private WithEvents btnCerrar As System.Windows.Forms.Button
    Private WithEvents btnBuscar As System.Windows.Forms.Button
    Private WithEvents grillaRetenciones As RadGridView
    Private WithEvents picExcel As System.Windows.Forms.PictureBox
    Private WithEvents btnAceptar As System.Windows.Forms.Button
    Private WithEvents chkBaja As RadToggleSwitch

End Class
