<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportarClipper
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportarClipper))
        Me.btnCerrar = New System.Windows.Forms.Button
        Me.btnImportarCodSue = New System.Windows.Forms.Button
        Me.btnImportarCodRub = New System.Windows.Forms.Button
        Me.btnImportarCategoria = New System.Windows.Forms.Button
        Me.btnImportarPersonal = New System.Windows.Forms.Button
        Me.btnSueldos = New System.Windows.Forms.Button
        Me.grpSueldos = New System.Windows.Forms.GroupBox
        Me.lblDesde = New System.Windows.Forms.Label
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker
        Me.grpAuto = New System.Windows.Forms.GroupBox
        Me.btnTriggerPersonalDesactivar = New System.Windows.Forms.Button
        Me.btnTriggerPersonal = New System.Windows.Forms.Button
        Me.grpSueldos.SuspendLayout()
        Me.grpAuto.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCerrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCerrar.Location = New System.Drawing.Point(439, 193)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.btnCerrar.Size = New System.Drawing.Size(120, 43)
        Me.btnCerrar.TabIndex = 6
        Me.btnCerrar.Text = "Cerrar      "
        Me.btnCerrar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'btnImportarCodSue
        '
        Me.btnImportarCodSue.Image = My.Resources.Resources.descargar1_chica
        Me.btnImportarCodSue.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarCodSue.Location = New System.Drawing.Point(159, 19)
        Me.btnImportarCodSue.Margin = New System.Windows.Forms.Padding(10)
        Me.btnImportarCodSue.Name = "btnImportarCodSue"
        Me.btnImportarCodSue.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.btnImportarCodSue.Size = New System.Drawing.Size(120, 43)
        Me.btnImportarCodSue.TabIndex = 1
        Me.btnImportarCodSue.Text = "Importar   " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cod.Sueldos"
        Me.btnImportarCodSue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarCodSue.UseVisualStyleBackColor = True
        '
        'btnImportarCodRub
        '
        Me.btnImportarCodRub.Image = My.Resources.Resources.descargar1_chica
        Me.btnImportarCodRub.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarCodRub.Location = New System.Drawing.Point(19, 19)
        Me.btnImportarCodRub.Margin = New System.Windows.Forms.Padding(10)
        Me.btnImportarCodRub.Name = "btnImportarCodRub"
        Me.btnImportarCodRub.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.btnImportarCodRub.Size = New System.Drawing.Size(120, 43)
        Me.btnImportarCodRub.TabIndex = 0
        Me.btnImportarCodRub.Text = "Importar   " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cod. Rubros"
        Me.btnImportarCodRub.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarCodRub.UseVisualStyleBackColor = True
        '
        'btnImportarCategoria
        '
        Me.btnImportarCategoria.Image = My.Resources.Resources.descargar1_chica
        Me.btnImportarCategoria.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarCategoria.Location = New System.Drawing.Point(299, 19)
        Me.btnImportarCategoria.Margin = New System.Windows.Forms.Padding(10)
        Me.btnImportarCategoria.Name = "btnImportarCategoria"
        Me.btnImportarCategoria.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btnImportarCategoria.Size = New System.Drawing.Size(120, 43)
        Me.btnImportarCategoria.TabIndex = 2
        Me.btnImportarCategoria.Text = "Importar " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Categorías"
        Me.btnImportarCategoria.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarCategoria.UseVisualStyleBackColor = True
        '
        'btnImportarPersonal
        '
        Me.btnImportarPersonal.Image = My.Resources.Resources.descargar1_chica
        Me.btnImportarPersonal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarPersonal.Location = New System.Drawing.Point(439, 19)
        Me.btnImportarPersonal.Margin = New System.Windows.Forms.Padding(10)
        Me.btnImportarPersonal.Name = "btnImportarPersonal"
        Me.btnImportarPersonal.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btnImportarPersonal.Size = New System.Drawing.Size(120, 43)
        Me.btnImportarPersonal.TabIndex = 3
        Me.btnImportarPersonal.Text = "Importar" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Personal"
        Me.btnImportarPersonal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarPersonal.UseVisualStyleBackColor = True
        '
        'btnSueldos
        '
        Me.btnSueldos.BackColor = System.Drawing.Color.Transparent
        Me.btnSueldos.Image = My.Resources.Resources.descargar1_chica
        Me.btnSueldos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSueldos.Location = New System.Drawing.Point(13, 15)
        Me.btnSueldos.Margin = New System.Windows.Forms.Padding(10)
        Me.btnSueldos.Name = "btnSueldos"
        Me.btnSueldos.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.btnSueldos.Size = New System.Drawing.Size(120, 43)
        Me.btnSueldos.TabIndex = 0
        Me.btnSueldos.Text = "Importar   " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sueldos    "
        Me.btnSueldos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSueldos.UseVisualStyleBackColor = False
        '
        'grpSueldos
        '
        Me.grpSueldos.BackColor = System.Drawing.Color.Transparent
        Me.grpSueldos.Controls.Add(Me.lblDesde)
        Me.grpSueldos.Controls.Add(Me.dtpDesde)
        Me.grpSueldos.Controls.Add(Me.btnSueldos)
        Me.grpSueldos.Location = New System.Drawing.Point(19, 82)
        Me.grpSueldos.Name = "grpSueldos"
        Me.grpSueldos.Size = New System.Drawing.Size(400, 67)
        Me.grpSueldos.TabIndex = 4
        Me.grpSueldos.TabStop = False
        '
        'lblDesde
        '
        Me.lblDesde.AutoSize = True
        Me.lblDesde.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesde.Location = New System.Drawing.Point(155, 23)
        Me.lblDesde.Name = "lblDesde"
        Me.lblDesde.Size = New System.Drawing.Size(59, 18)
        Me.lblDesde.TabIndex = 1
        Me.lblDesde.Text = "Desde"
        Me.lblDesde.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dtpDesde
        '
        Me.dtpDesde.CustomFormat = "MM / yyyy"
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDesde.Location = New System.Drawing.Point(220, 23)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.ShowUpDown = True
        Me.dtpDesde.Size = New System.Drawing.Size(116, 22)
        Me.dtpDesde.TabIndex = 2
        '
        'grpAuto
        '
        Me.grpAuto.BackColor = System.Drawing.Color.Transparent
        Me.grpAuto.Controls.Add(Me.btnTriggerPersonalDesactivar)
        Me.grpAuto.Controls.Add(Me.btnTriggerPersonal)
        Me.grpAuto.Location = New System.Drawing.Point(19, 153)
        Me.grpAuto.Name = "grpAuto"
        Me.grpAuto.Size = New System.Drawing.Size(400, 83)
        Me.grpAuto.TabIndex = 7
        Me.grpAuto.TabStop = False
        Me.grpAuto.Text = "Importación Automática de Personal"
        '
        'btnTriggerPersonalDesactivar
        '
        Me.btnTriggerPersonalDesactivar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTriggerPersonalDesactivar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnTriggerPersonalDesactivar.Image = My.Resources.Resources.cancelar_chica
        Me.btnTriggerPersonalDesactivar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTriggerPersonalDesactivar.Location = New System.Drawing.Point(158, 27)
        Me.btnTriggerPersonalDesactivar.Name = "btnTriggerPersonalDesactivar"
        Me.btnTriggerPersonalDesactivar.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.btnTriggerPersonalDesactivar.Size = New System.Drawing.Size(120, 43)
        Me.btnTriggerPersonalDesactivar.TabIndex = 7
        Me.btnTriggerPersonalDesactivar.Text = "Desactivar "
        Me.btnTriggerPersonalDesactivar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTriggerPersonalDesactivar.UseVisualStyleBackColor = True
        '
        'btnTriggerPersonal
        '
        Me.btnTriggerPersonal.Image = My.Resources.Resources.recargar_chica
        Me.btnTriggerPersonal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTriggerPersonal.Location = New System.Drawing.Point(13, 27)
        Me.btnTriggerPersonal.Margin = New System.Windows.Forms.Padding(10)
        Me.btnTriggerPersonal.Name = "btnTriggerPersonal"
        Me.btnTriggerPersonal.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btnTriggerPersonal.Size = New System.Drawing.Size(120, 43)
        Me.btnTriggerPersonal.TabIndex = 6
        Me.btnTriggerPersonal.Text = "Activar      "
        Me.btnTriggerPersonal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTriggerPersonal.UseVisualStyleBackColor = True
        '
        'frmImportarClipper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(578, 248)
        Me.Controls.Add(Me.grpAuto)
        Me.Controls.Add(Me.grpSueldos)
        Me.Controls.Add(Me.btnImportarPersonal)
        Me.Controls.Add(Me.btnImportarCategoria)
        Me.Controls.Add(Me.btnImportarCodRub)
        Me.Controls.Add(Me.btnImportarCodSue)
        Me.Controls.Add(Me.btnCerrar)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportarClipper"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importar desde Clipper"
        Me.grpSueldos.ResumeLayout(False)
        Me.grpSueldos.PerformLayout()
        Me.grpAuto.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnCerrar As System.Windows.Forms.Button
    Private WithEvents btnImportarCodSue As System.Windows.Forms.Button
    Private WithEvents btnImportarCodRub As System.Windows.Forms.Button
    Private WithEvents btnImportarCategoria As System.Windows.Forms.Button
    Private WithEvents btnImportarPersonal As System.Windows.Forms.Button
    Private WithEvents btnSueldos As System.Windows.Forms.Button
    Private WithEvents grpSueldos As System.Windows.Forms.GroupBox
    Private WithEvents dtpDesde As System.Windows.Forms.DateTimePicker
    Private WithEvents lblDesde As System.Windows.Forms.Label
    Private WithEvents grpAuto As System.Windows.Forms.GroupBox
    Private WithEvents btnTriggerPersonalDesactivar As System.Windows.Forms.Button
    Private WithEvents btnTriggerPersonal As System.Windows.Forms.Button
End Class
