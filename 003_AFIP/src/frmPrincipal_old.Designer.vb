<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal_old
    Inherits WINDAZ4.Controles.Formularios.frmMenuRENROVAN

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.lblSiRADIG = New System.Windows.Forms.Label()
        Me.picSiRADIG = New System.Windows.Forms.PictureBox()
        Me.lblRetencion = New System.Windows.Forms.Label()
        Me.picRetencion = New System.Windows.Forms.PictureBox()
        Me.lblPresentaciones = New System.Windows.Forms.Label()
        Me.picPresentaciones = New System.Windows.Forms.PictureBox()
        Me.lblSiCORE = New System.Windows.Forms.Label()
        Me.picSiCORE = New System.Windows.Forms.PictureBox()
        Me.lblParametros = New System.Windows.Forms.Label()
        Me.picParametros = New System.Windows.Forms.PictureBox()
        Me.lblRepGral = New System.Windows.Forms.Label()
        Me.picRepGral = New System.Windows.Forms.PictureBox()
        Me.lblRepSueldos = New System.Windows.Forms.Label()
        Me.picRepSueldos = New System.Windows.Forms.PictureBox()
        Me.lblImportarClipper = New System.Windows.Forms.Label()
        Me.picImportarClipper = New System.Windows.Forms.PictureBox()
        CType(Me.picRENROVAN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picEmpresa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSiRADIG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRetencion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPresentaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSiCORE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picParametros, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRepGral, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRepSueldos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picImportarClipper, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSalir
        '
        Me.btnSalir.Location = New System.Drawing.Point(666, 527)
        '
        'lblSiRADIG
        '
        Me.lblSiRADIG.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSiRADIG.BackColor = System.Drawing.Color.Transparent
        Me.lblSiRADIG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSiRADIG.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiRADIG.Location = New System.Drawing.Point(420, 281)
        Me.lblSiRADIG.Name = "lblSiRADIG"
        Me.lblSiRADIG.Size = New System.Drawing.Size(120, 54)
        Me.lblSiRADIG.TabIndex = 48
        Me.lblSiRADIG.Text = "Importar datos SiRADIG"
        Me.lblSiRADIG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSiRADIG.UseCompatibleTextRendering = True
        '
        'picSiRADIG
        '
        Me.picSiRADIG.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picSiRADIG.BackColor = System.Drawing.Color.Transparent
        Me.picSiRADIG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picSiRADIG.Image = My.Resources.Resources.descargar1
        Me.picSiRADIG.Location = New System.Drawing.Point(420, 160)
        Me.picSiRADIG.Name = "picSiRADIG"
        Me.picSiRADIG.Size = New System.Drawing.Size(120, 120)
        Me.picSiRADIG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picSiRADIG.TabIndex = 47
        Me.picSiRADIG.TabStop = False
        '
        'lblRetencion
        '
        Me.lblRetencion.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblRetencion.BackColor = System.Drawing.Color.Transparent
        Me.lblRetencion.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRetencion.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetencion.Location = New System.Drawing.Point(50, 281)
        Me.lblRetencion.Name = "lblRetencion"
        Me.lblRetencion.Size = New System.Drawing.Size(120, 54)
        Me.lblRetencion.TabIndex = 50
        Me.lblRetencion.Text = "Cálculo de Retención"
        Me.lblRetencion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRetencion.UseCompatibleTextRendering = True
        '
        'picRetencion
        '
        Me.picRetencion.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picRetencion.BackColor = System.Drawing.Color.Transparent
        Me.picRetencion.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picRetencion.Image = My.Resources.Resources.Calculadora
        Me.picRetencion.Location = New System.Drawing.Point(50, 160)
        Me.picRetencion.Name = "picRetencion"
        Me.picRetencion.Size = New System.Drawing.Size(120, 120)
        Me.picRetencion.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picRetencion.TabIndex = 49
        Me.picRetencion.TabStop = False
        '
        'lblPresentaciones
        '
        Me.lblPresentaciones.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblPresentaciones.BackColor = System.Drawing.Color.Transparent
        Me.lblPresentaciones.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPresentaciones.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPresentaciones.Location = New System.Drawing.Point(235, 281)
        Me.lblPresentaciones.Name = "lblPresentaciones"
        Me.lblPresentaciones.Size = New System.Drawing.Size(120, 54)
        Me.lblPresentaciones.TabIndex = 54
        Me.lblPresentaciones.Text = "Carga de Presentaciones"
        Me.lblPresentaciones.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblPresentaciones.UseCompatibleTextRendering = True
        '
        'picPresentaciones
        '
        Me.picPresentaciones.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picPresentaciones.BackColor = System.Drawing.Color.Transparent
        Me.picPresentaciones.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPresentaciones.Image = CType(resources.GetObject("picPresentaciones.Image"), System.Drawing.Image)
        Me.picPresentaciones.Location = New System.Drawing.Point(235, 160)
        Me.picPresentaciones.Name = "picPresentaciones"
        Me.picPresentaciones.Size = New System.Drawing.Size(120, 120)
        Me.picPresentaciones.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPresentaciones.TabIndex = 53
        Me.picPresentaciones.TabStop = False
        '
        'lblSiCORE
        '
        Me.lblSiCORE.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSiCORE.BackColor = System.Drawing.Color.Transparent
        Me.lblSiCORE.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSiCORE.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiCORE.Location = New System.Drawing.Point(605, 281)
        Me.lblSiCORE.Name = "lblSiCORE"
        Me.lblSiCORE.Size = New System.Drawing.Size(120, 54)
        Me.lblSiCORE.TabIndex = 58
        Me.lblSiCORE.Text = "Exportar Retenciones a SiCORE"
        Me.lblSiCORE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSiCORE.UseCompatibleTextRendering = True
        Me.lblSiCORE.Visible = False
        '
        'picSiCORE
        '
        Me.picSiCORE.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picSiCORE.BackColor = System.Drawing.Color.Transparent
        Me.picSiCORE.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picSiCORE.Image = My.Resources.Resources.Upload
        Me.picSiCORE.Location = New System.Drawing.Point(605, 160)
        Me.picSiCORE.Name = "picSiCORE"
        Me.picSiCORE.Size = New System.Drawing.Size(120, 120)
        Me.picSiCORE.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picSiCORE.TabIndex = 57
        Me.picSiCORE.TabStop = False
        Me.picSiCORE.Visible = False
        '
        'lblParametros
        '
        Me.lblParametros.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblParametros.BackColor = System.Drawing.Color.Transparent
        Me.lblParametros.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblParametros.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParametros.Location = New System.Drawing.Point(605, 470)
        Me.lblParametros.Name = "lblParametros"
        Me.lblParametros.Size = New System.Drawing.Size(120, 54)
        Me.lblParametros.TabIndex = 62
        Me.lblParametros.Text = "Parámetros"
        Me.lblParametros.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblParametros.UseCompatibleTextRendering = True
        '
        'picParametros
        '
        Me.picParametros.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picParametros.BackColor = System.Drawing.Color.Transparent
        Me.picParametros.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picParametros.Image = My.Resources.Resources.engranaje
        Me.picParametros.Location = New System.Drawing.Point(605, 349)
        Me.picParametros.Name = "picParametros"
        Me.picParametros.Size = New System.Drawing.Size(120, 120)
        Me.picParametros.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picParametros.TabIndex = 61
        Me.picParametros.TabStop = False
        '
        'lblRepGral
        '
        Me.lblRepGral.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblRepGral.BackColor = System.Drawing.Color.Transparent
        Me.lblRepGral.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRepGral.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepGral.Location = New System.Drawing.Point(50, 470)
        Me.lblRepGral.Name = "lblRepGral"
        Me.lblRepGral.Size = New System.Drawing.Size(120, 54)
        Me.lblRepGral.TabIndex = 64
        Me.lblRepGral.Text = "Resumen General de Conceptos"
        Me.lblRepGral.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRepGral.UseCompatibleTextRendering = True
        Me.lblRepGral.Visible = False
        '
        'picRepGral
        '
        Me.picRepGral.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picRepGral.BackColor = System.Drawing.Color.Transparent
        Me.picRepGral.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picRepGral.Image = My.Resources.Resources.legajo
        Me.picRepGral.Location = New System.Drawing.Point(50, 349)
        Me.picRepGral.Name = "picRepGral"
        Me.picRepGral.Size = New System.Drawing.Size(120, 120)
        Me.picRepGral.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picRepGral.TabIndex = 63
        Me.picRepGral.TabStop = False
        Me.picRepGral.Visible = False
        '
        'lblRepSueldos
        '
        Me.lblRepSueldos.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblRepSueldos.BackColor = System.Drawing.Color.Transparent
        Me.lblRepSueldos.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRepSueldos.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepSueldos.Location = New System.Drawing.Point(235, 470)
        Me.lblRepSueldos.Name = "lblRepSueldos"
        Me.lblRepSueldos.Size = New System.Drawing.Size(120, 54)
        Me.lblRepSueldos.TabIndex = 66
        Me.lblRepSueldos.Text = "Sueldos Generales"
        Me.lblRepSueldos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRepSueldos.UseCompatibleTextRendering = True
        Me.lblRepSueldos.Visible = False
        '
        'picRepSueldos
        '
        Me.picRepSueldos.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picRepSueldos.BackColor = System.Drawing.Color.Transparent
        Me.picRepSueldos.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picRepSueldos.Image = My.Resources.Resources.legajo
        Me.picRepSueldos.Location = New System.Drawing.Point(235, 349)
        Me.picRepSueldos.Name = "picRepSueldos"
        Me.picRepSueldos.Size = New System.Drawing.Size(120, 120)
        Me.picRepSueldos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picRepSueldos.TabIndex = 65
        Me.picRepSueldos.TabStop = False
        Me.picRepSueldos.Visible = False
        '
        'lblImportarClipper
        '
        Me.lblImportarClipper.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblImportarClipper.BackColor = System.Drawing.Color.Transparent
        Me.lblImportarClipper.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblImportarClipper.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportarClipper.Location = New System.Drawing.Point(420, 470)
        Me.lblImportarClipper.Name = "lblImportarClipper"
        Me.lblImportarClipper.Size = New System.Drawing.Size(120, 54)
        Me.lblImportarClipper.TabIndex = 68
        Me.lblImportarClipper.Text = "Importar Información Clipper"
        Me.lblImportarClipper.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblImportarClipper.UseCompatibleTextRendering = True
        '
        'picImportarClipper
        '
        Me.picImportarClipper.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picImportarClipper.BackColor = System.Drawing.Color.Transparent
        Me.picImportarClipper.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picImportarClipper.Image = My.Resources.Resources.lupa
        Me.picImportarClipper.Location = New System.Drawing.Point(420, 349)
        Me.picImportarClipper.Name = "picImportarClipper"
        Me.picImportarClipper.Size = New System.Drawing.Size(120, 120)
        Me.picImportarClipper.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picImportarClipper.TabIndex = 67
        Me.picImportarClipper.TabStop = False
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 582)
        Me.Controls.Add(Me.lblImportarClipper)
        Me.Controls.Add(Me.picImportarClipper)
        Me.Controls.Add(Me.lblRepSueldos)
        Me.Controls.Add(Me.picRepSueldos)
        Me.Controls.Add(Me.lblRepGral)
        Me.Controls.Add(Me.picRepGral)
        Me.Controls.Add(Me.lblParametros)
        Me.Controls.Add(Me.picParametros)
        Me.Controls.Add(Me.lblSiCORE)
        Me.Controls.Add(Me.picSiCORE)
        Me.Controls.Add(Me.lblPresentaciones)
        Me.Controls.Add(Me.picPresentaciones)
        Me.Controls.Add(Me.lblRetencion)
        Me.Controls.Add(Me.picRetencion)
        Me.Controls.Add(Me.lblSiRADIG)
        Me.Controls.Add(Me.picSiRADIG)
        Me.Name = "frmPrincipal"
        Me.Text = "AFIP"
        Me.Controls.SetChildIndex(Me.lblSinSistemas, 0)
        Me.Controls.SetChildIndex(Me.picRENROVAN, 0)
        Me.Controls.SetChildIndex(Me.picEmpresa, 0)
        Me.Controls.SetChildIndex(Me.btnSalir, 0)
        Me.Controls.SetChildIndex(Me.lblUsuario, 0)
        Me.Controls.SetChildIndex(Me.btnInfo, 0)
        Me.Controls.SetChildIndex(Me.picSiRADIG, 0)
        Me.Controls.SetChildIndex(Me.lblSiRADIG, 0)
        Me.Controls.SetChildIndex(Me.picRetencion, 0)
        Me.Controls.SetChildIndex(Me.lblRetencion, 0)
        Me.Controls.SetChildIndex(Me.picPresentaciones, 0)
        Me.Controls.SetChildIndex(Me.lblPresentaciones, 0)
        Me.Controls.SetChildIndex(Me.picSiCORE, 0)
        Me.Controls.SetChildIndex(Me.lblSiCORE, 0)
        Me.Controls.SetChildIndex(Me.picParametros, 0)
        Me.Controls.SetChildIndex(Me.lblParametros, 0)
        Me.Controls.SetChildIndex(Me.picRepGral, 0)
        Me.Controls.SetChildIndex(Me.lblRepGral, 0)
        Me.Controls.SetChildIndex(Me.picRepSueldos, 0)
        Me.Controls.SetChildIndex(Me.lblRepSueldos, 0)
        Me.Controls.SetChildIndex(Me.picImportarClipper, 0)
        Me.Controls.SetChildIndex(Me.lblImportarClipper, 0)
        CType(Me.picRENROVAN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picEmpresa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSiRADIG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRetencion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPresentaciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSiCORE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picParametros, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRepGral, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRepSueldos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picImportarClipper, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents lblSiRADIG As System.Windows.Forms.Label
    Private WithEvents picSiRADIG As System.Windows.Forms.PictureBox
    Private WithEvents lblRetencion As System.Windows.Forms.Label
    Private WithEvents picRetencion As System.Windows.Forms.PictureBox
    Private WithEvents lblPresentaciones As System.Windows.Forms.Label
    Private WithEvents picPresentaciones As System.Windows.Forms.PictureBox
    Private WithEvents lblSiCORE As System.Windows.Forms.Label
    Private WithEvents picSiCORE As System.Windows.Forms.PictureBox
    Private WithEvents lblParametros As System.Windows.Forms.Label
    Private WithEvents picParametros As System.Windows.Forms.PictureBox
    Private WithEvents lblRepGral As System.Windows.Forms.Label
    Private WithEvents picRepGral As System.Windows.Forms.PictureBox
    Private WithEvents lblRepSueldos As System.Windows.Forms.Label
    Private WithEvents picRepSueldos As System.Windows.Forms.PictureBox
    Private WithEvents lblImportarClipper As System.Windows.Forms.Label
    Private WithEvents picImportarClipper As System.Windows.Forms.PictureBox

End Class
