<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrores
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
        Dim GridViewTextBoxColumn1 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn
        Dim GridViewTextBoxColumn2 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn
        Dim TableViewDefinition1 As Telerik.WinControls.UI.TableViewDefinition = New Telerik.WinControls.UI.TableViewDefinition
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrores))
        Me.grillaErrores = New Telerik.WinControls.UI.RadGridView
        CType(Me.grillaErrores, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grillaErrores.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grillaErrores
        '
        Me.grillaErrores.AutoSizeRows = True
        Me.grillaErrores.BackColor = System.Drawing.SystemColors.Control
        Me.grillaErrores.Cursor = System.Windows.Forms.Cursors.Default
        Me.grillaErrores.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grillaErrores.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.grillaErrores.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grillaErrores.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grillaErrores.Location = New System.Drawing.Point(0, 0)
        '
        '
        '
        Me.grillaErrores.MasterTemplate.AllowAddNewRow = False
        Me.grillaErrores.MasterTemplate.AllowColumnChooser = False
        Me.grillaErrores.MasterTemplate.AllowColumnHeaderContextMenu = False
        Me.grillaErrores.MasterTemplate.AllowColumnReorder = False
        Me.grillaErrores.MasterTemplate.AllowDragToGroup = False
        Me.grillaErrores.MasterTemplate.AutoGenerateColumns = False
        Me.grillaErrores.MasterTemplate.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
        GridViewTextBoxColumn1.AllowGroup = False
        GridViewTextBoxColumn1.EnableExpressionEditor = False
        GridViewTextBoxColumn1.FieldName = "Mensaje"
        GridViewTextBoxColumn1.HeaderText = "Error"
        GridViewTextBoxColumn1.Multiline = True
        GridViewTextBoxColumn1.Name = "cMensaje"
        GridViewTextBoxColumn1.ReadOnly = True
        GridViewTextBoxColumn1.Width = 376
        GridViewTextBoxColumn1.WrapText = True
        GridViewTextBoxColumn2.AllowGroup = False
        GridViewTextBoxColumn2.EnableExpressionEditor = False
        GridViewTextBoxColumn2.FieldName = "Xml"
        GridViewTextBoxColumn2.HeaderText = "Archivo"
        GridViewTextBoxColumn2.Name = "cXml"
        GridViewTextBoxColumn2.ReadOnly = True
        GridViewTextBoxColumn2.Width = 226
        Me.grillaErrores.MasterTemplate.Columns.AddRange(New Telerik.WinControls.UI.GridViewDataColumn() {GridViewTextBoxColumn1, GridViewTextBoxColumn2})
        Me.grillaErrores.MasterTemplate.EnableAlternatingRowColor = True
        Me.grillaErrores.MasterTemplate.EnableGrouping = False
        Me.grillaErrores.MasterTemplate.MultiSelect = True
        Me.grillaErrores.MasterTemplate.PageSize = 100
        Me.grillaErrores.MasterTemplate.SelectionMode = Telerik.WinControls.UI.GridViewSelectionMode.FullRowSelect
        Me.grillaErrores.MasterTemplate.ShowRowHeaderColumn = False
        Me.grillaErrores.MasterTemplate.VerticalScrollState = Telerik.WinControls.UI.ScrollState.AlwaysShow
        Me.grillaErrores.MasterTemplate.ViewDefinition = TableViewDefinition1
        Me.grillaErrores.Name = "grillaErrores"
        Me.grillaErrores.ReadOnly = True
        Me.grillaErrores.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grillaErrores.ShowGroupPanel = False
        Me.grillaErrores.Size = New System.Drawing.Size(619, 298)
        Me.grillaErrores.TabIndex = 0
        Me.grillaErrores.Text = "RadGridView1"
        '
        'frmErrores
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(619, 298)
        Me.Controls.Add(Me.grillaErrores)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrores"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importación finalizada"
        CType(Me.grillaErrores.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grillaErrores, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grillaErrores As Telerik.WinControls.UI.RadGridView
End Class
