<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPresentacion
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPresentacion))
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.txtApellido = New System.Windows.Forms.TextBox()
        Me.lblApellido = New System.Windows.Forms.Label()
        Me.grpApeNom = New System.Windows.Forms.GroupBox()
        Me.txtDocumento = New System.Windows.Forms.TextBox()
        Me.lblDocumento = New System.Windows.Forms.Label()
        Me.comboTipoDoc = New System.Windows.Forms.ComboBox()
        Me.lblTipoDoc = New System.Windows.Forms.Label()
        Me.txtLegajo = New WINDAZ4.Controles.NumericTextBox()
        Me.lblLegajo = New System.Windows.Forms.Label()
        Me.tabAjustes = New System.Windows.Forms.TabPage()
        Me.btnAgregarAjuste = New System.Windows.Forms.Button()
        Me.tabDeducciones = New System.Windows.Forms.TabPage()
        Me.btnAgregarDeduccion = New System.Windows.Forms.Button()
        Me.tabOtremp = New System.Windows.Forms.TabPage()
        Me.btnAgregarGan = New System.Windows.Forms.Button()
        Me.tabFamilia = New System.Windows.Forms.TabPage()
        Me.btnAgregarFamilia = New System.Windows.Forms.Button()
        Me.tabPresentacion = New System.Windows.Forms.TabControl()
        Me.tabAdicionales = New System.Windows.Forms.TabPage()
        Me.btnAgregarAdicional = New System.Windows.Forms.Button()
        Me.lblPiso = New System.Windows.Forms.Label()
        Me.lblDpto = New System.Windows.Forms.Label()
        Me.comboProvincia = New System.Windows.Forms.ComboBox()
        Me.txtCalle = New System.Windows.Forms.TextBox()
        Me.lblCalle = New System.Windows.Forms.Label()
        Me.lblNro = New System.Windows.Forms.Label()
        Me.lblProvincia = New System.Windows.Forms.Label()
        Me.lblCodPos = New System.Windows.Forms.Label()
        Me.grpDomicilio = New System.Windows.Forms.GroupBox()
        Me.lblLocalidad = New System.Windows.Forms.Label()
        Me.txtLocalidad = New System.Windows.Forms.TextBox()
        Me.txtCodPos = New WINDAZ4.Controles.NumericTextBox()
        Me.txtNro = New WINDAZ4.Controles.NumericTextBox()
        Me.txtPiso = New WINDAZ4.Controles.NumericTextBox()
        Me.txtDpto = New WINDAZ4.Controles.NumericTextBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.grpApeNom.SuspendLayout()
        Me.tabAjustes.SuspendLayout()
        Me.tabDeducciones.SuspendLayout()
        Me.tabOtremp.SuspendLayout()
        Me.tabFamilia.SuspendLayout()
        Me.tabPresentacion.SuspendLayout()
        Me.tabAdicionales.SuspendLayout()
        Me.grpDomicilio.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(139, 84)
        Me.txtNombre.MaxLength = 50
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.ReadOnly = True
        Me.txtNombre.Size = New System.Drawing.Size(366, 22)
        Me.txtNombre.TabIndex = 5
        Me.txtNombre.TabStop = False
        '
        'lblNombre
        '
        Me.lblNombre.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNombre.Location = New System.Drawing.Point(13, 84)
        Me.lblNombre.Name = "lblNombre"
        Me.lblNombre.Size = New System.Drawing.Size(120, 21)
        Me.lblNombre.TabIndex = 4
        Me.lblNombre.Text = "Nombre"
        Me.lblNombre.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtApellido
        '
        Me.txtApellido.Location = New System.Drawing.Point(139, 56)
        Me.txtApellido.MaxLength = 50
        Me.txtApellido.Name = "txtApellido"
        Me.txtApellido.ReadOnly = True
        Me.txtApellido.Size = New System.Drawing.Size(366, 22)
        Me.txtApellido.TabIndex = 3
        Me.txtApellido.TabStop = False
        '
        'lblApellido
        '
        Me.lblApellido.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblApellido.Location = New System.Drawing.Point(13, 56)
        Me.lblApellido.Name = "lblApellido"
        Me.lblApellido.Size = New System.Drawing.Size(120, 21)
        Me.lblApellido.TabIndex = 2
        Me.lblApellido.Text = "Apellido"
        Me.lblApellido.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpApeNom
        '
        Me.grpApeNom.BackColor = System.Drawing.Color.Transparent
        Me.grpApeNom.Controls.Add(Me.txtDocumento)
        Me.grpApeNom.Controls.Add(Me.lblDocumento)
        Me.grpApeNom.Controls.Add(Me.comboTipoDoc)
        Me.grpApeNom.Controls.Add(Me.lblTipoDoc)
        Me.grpApeNom.Controls.Add(Me.txtLegajo)
        Me.grpApeNom.Controls.Add(Me.lblLegajo)
        Me.grpApeNom.Controls.Add(Me.lblApellido)
        Me.grpApeNom.Controls.Add(Me.txtApellido)
        Me.grpApeNom.Controls.Add(Me.lblNombre)
        Me.grpApeNom.Controls.Add(Me.txtNombre)
        Me.grpApeNom.Location = New System.Drawing.Point(8, 12)
        Me.grpApeNom.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.grpApeNom.Name = "grpApeNom"
        Me.grpApeNom.Padding = New System.Windows.Forms.Padding(10)
        Me.grpApeNom.Size = New System.Drawing.Size(551, 178)
        Me.grpApeNom.TabIndex = 0
        Me.grpApeNom.TabStop = False
        Me.grpApeNom.Text = "Apellido y Nombre"
        '
        'txtDocumento
        '
        Me.txtDocumento.Location = New System.Drawing.Point(369, 113)
        Me.txtDocumento.MaxLength = 11
        Me.txtDocumento.Name = "txtDocumento"
        Me.txtDocumento.ReadOnly = True
        Me.txtDocumento.Size = New System.Drawing.Size(136, 22)
        Me.txtDocumento.TabIndex = 9
        Me.txtDocumento.TabStop = False
        '
        'lblDocumento
        '
        Me.lblDocumento.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocumento.Location = New System.Drawing.Point(275, 113)
        Me.lblDocumento.Name = "lblDocumento"
        Me.lblDocumento.Size = New System.Drawing.Size(88, 21)
        Me.lblDocumento.TabIndex = 8
        Me.lblDocumento.Text = "Documento"
        Me.lblDocumento.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'comboTipoDoc
        '
        Me.comboTipoDoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTipoDoc.Enabled = False
        Me.comboTipoDoc.FormattingEnabled = True
        Me.comboTipoDoc.Location = New System.Drawing.Point(139, 112)
        Me.comboTipoDoc.Name = "comboTipoDoc"
        Me.comboTipoDoc.Size = New System.Drawing.Size(126, 22)
        Me.comboTipoDoc.TabIndex = 7
        Me.comboTipoDoc.TabStop = False
        '
        'lblTipoDoc
        '
        Me.lblTipoDoc.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTipoDoc.Location = New System.Drawing.Point(13, 112)
        Me.lblTipoDoc.Name = "lblTipoDoc"
        Me.lblTipoDoc.Size = New System.Drawing.Size(120, 21)
        Me.lblTipoDoc.TabIndex = 6
        Me.lblTipoDoc.Text = "Tipo Doc."
        Me.lblTipoDoc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLegajo
        '
        Me.txtLegajo.Location = New System.Drawing.Point(139, 28)
        Me.txtLegajo.MaxLength = 10
        Me.txtLegajo.Name = "txtLegajo"
        Me.txtLegajo.Size = New System.Drawing.Size(87, 22)
        Me.txtLegajo.TabIndex = 1
        '
        'lblLegajo
        '
        Me.lblLegajo.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegajo.Location = New System.Drawing.Point(13, 28)
        Me.lblLegajo.Name = "lblLegajo"
        Me.lblLegajo.Size = New System.Drawing.Size(120, 21)
        Me.lblLegajo.TabIndex = 0
        Me.lblLegajo.Text = "Legajo"
        Me.lblLegajo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabAjustes
        '
        Me.tabAjustes.AutoScroll = True
        Me.tabAjustes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabAjustes.Controls.Add(Me.btnAgregarAjuste)
        Me.tabAjustes.Location = New System.Drawing.Point(4, 26)
        Me.tabAjustes.Name = "tabAjustes"
        Me.tabAjustes.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAjustes.Size = New System.Drawing.Size(607, 365)
        Me.tabAjustes.TabIndex = 4
        Me.tabAjustes.Text = "Ajustes"
        Me.tabAjustes.UseVisualStyleBackColor = True
        '
        'btnAgregarAjuste
        '
        Me.btnAgregarAjuste.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAgregarAjuste.Image = My.Resources.Resources.mas_chica
        Me.btnAgregarAjuste.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAgregarAjuste.Location = New System.Drawing.Point(5, 5)
        Me.btnAgregarAjuste.Name = "btnAgregarAjuste"
        Me.btnAgregarAjuste.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAgregarAjuste.Size = New System.Drawing.Size(93, 31)
        Me.btnAgregarAjuste.TabIndex = 2
        Me.btnAgregarAjuste.Text = "Agregar"
        Me.btnAgregarAjuste.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarAjuste.UseVisualStyleBackColor = True
        '
        'tabDeducciones
        '
        Me.tabDeducciones.AutoScroll = True
        Me.tabDeducciones.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabDeducciones.Controls.Add(Me.btnAgregarDeduccion)
        Me.tabDeducciones.Location = New System.Drawing.Point(4, 26)
        Me.tabDeducciones.Name = "tabDeducciones"
        Me.tabDeducciones.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDeducciones.Size = New System.Drawing.Size(607, 365)
        Me.tabDeducciones.TabIndex = 2
        Me.tabDeducciones.Text = "Deducciones"
        Me.tabDeducciones.UseVisualStyleBackColor = True
        '
        'btnAgregarDeduccion
        '
        Me.btnAgregarDeduccion.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAgregarDeduccion.Image = My.Resources.Resources.mas_chica
        Me.btnAgregarDeduccion.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAgregarDeduccion.Location = New System.Drawing.Point(5, 5)
        Me.btnAgregarDeduccion.Name = "btnAgregarDeduccion"
        Me.btnAgregarDeduccion.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAgregarDeduccion.Size = New System.Drawing.Size(93, 31)
        Me.btnAgregarDeduccion.TabIndex = 2
        Me.btnAgregarDeduccion.Text = "Agregar"
        Me.btnAgregarDeduccion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarDeduccion.UseVisualStyleBackColor = True
        '
        'tabOtremp
        '
        Me.tabOtremp.AutoScroll = True
        Me.tabOtremp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabOtremp.Controls.Add(Me.btnAgregarGan)
        Me.tabOtremp.Location = New System.Drawing.Point(4, 26)
        Me.tabOtremp.Name = "tabOtremp"
        Me.tabOtremp.Padding = New System.Windows.Forms.Padding(3)
        Me.tabOtremp.Size = New System.Drawing.Size(607, 365)
        Me.tabOtremp.TabIndex = 1
        Me.tabOtremp.Text = "Ingresos Otros Emp."
        Me.tabOtremp.UseVisualStyleBackColor = True
        '
        'btnAgregarGan
        '
        Me.btnAgregarGan.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAgregarGan.Image = My.Resources.Resources.mas_chica
        Me.btnAgregarGan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAgregarGan.Location = New System.Drawing.Point(5, 5)
        Me.btnAgregarGan.Name = "btnAgregarGan"
        Me.btnAgregarGan.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAgregarGan.Size = New System.Drawing.Size(93, 31)
        Me.btnAgregarGan.TabIndex = 1
        Me.btnAgregarGan.Text = "Agregar"
        Me.btnAgregarGan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarGan.UseVisualStyleBackColor = True
        '
        'tabFamilia
        '
        Me.tabFamilia.AutoScroll = True
        Me.tabFamilia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabFamilia.Controls.Add(Me.btnAgregarFamilia)
        Me.tabFamilia.Location = New System.Drawing.Point(4, 26)
        Me.tabFamilia.Name = "tabFamilia"
        Me.tabFamilia.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFamilia.Size = New System.Drawing.Size(607, 365)
        Me.tabFamilia.TabIndex = 0
        Me.tabFamilia.Text = "Familia"
        Me.tabFamilia.UseVisualStyleBackColor = True
        '
        'btnAgregarFamilia
        '
        Me.btnAgregarFamilia.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAgregarFamilia.Image = My.Resources.Resources.mas_chica
        Me.btnAgregarFamilia.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAgregarFamilia.Location = New System.Drawing.Point(5, 5)
        Me.btnAgregarFamilia.Name = "btnAgregarFamilia"
        Me.btnAgregarFamilia.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAgregarFamilia.Size = New System.Drawing.Size(93, 31)
        Me.btnAgregarFamilia.TabIndex = 0
        Me.btnAgregarFamilia.Text = "Agregar"
        Me.btnAgregarFamilia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarFamilia.UseVisualStyleBackColor = True
        '
        'tabPresentacion
        '
        Me.tabPresentacion.Controls.Add(Me.tabFamilia)
        Me.tabPresentacion.Controls.Add(Me.tabOtremp)
        Me.tabPresentacion.Controls.Add(Me.tabDeducciones)
        Me.tabPresentacion.Controls.Add(Me.tabAjustes)
        Me.tabPresentacion.Controls.Add(Me.tabAdicionales)
        Me.tabPresentacion.ItemSize = New System.Drawing.Size(112, 22)
        Me.tabPresentacion.Location = New System.Drawing.Point(565, 12)
        Me.tabPresentacion.Name = "tabPresentacion"
        Me.tabPresentacion.SelectedIndex = 0
        Me.tabPresentacion.Size = New System.Drawing.Size(615, 395)
        Me.tabPresentacion.TabIndex = 2
        '
        'tabAdicionales
        '
        Me.tabAdicionales.AutoScroll = True
        Me.tabAdicionales.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabAdicionales.Controls.Add(Me.btnAgregarAdicional)
        Me.tabAdicionales.Location = New System.Drawing.Point(4, 26)
        Me.tabAdicionales.Name = "tabAdicionales"
        Me.tabAdicionales.Size = New System.Drawing.Size(607, 365)
        Me.tabAdicionales.TabIndex = 5
        Me.tabAdicionales.Text = "Adicionales"
        Me.tabAdicionales.UseVisualStyleBackColor = True
        '
        'btnAgregarAdicional
        '
        Me.btnAgregarAdicional.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAgregarAdicional.Image = My.Resources.Resources.mas_chica
        Me.btnAgregarAdicional.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAgregarAdicional.Location = New System.Drawing.Point(5, 5)
        Me.btnAgregarAdicional.Name = "btnAgregarAdicional"
        Me.btnAgregarAdicional.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAgregarAdicional.Size = New System.Drawing.Size(93, 31)
        Me.btnAgregarAdicional.TabIndex = 1
        Me.btnAgregarAdicional.Text = "Agregar"
        Me.btnAgregarAdicional.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarAdicional.UseVisualStyleBackColor = True
        '
        'lblPiso
        '
        Me.lblPiso.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPiso.Location = New System.Drawing.Point(190, 54)
        Me.lblPiso.Name = "lblPiso"
        Me.lblPiso.Size = New System.Drawing.Size(85, 21)
        Me.lblPiso.TabIndex = 4
        Me.lblPiso.Text = "Piso"
        Me.lblPiso.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDpto
        '
        Me.lblDpto.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDpto.Location = New System.Drawing.Point(332, 55)
        Me.lblDpto.Name = "lblDpto"
        Me.lblDpto.Size = New System.Drawing.Size(85, 21)
        Me.lblDpto.TabIndex = 6
        Me.lblDpto.Text = "Dpto."
        Me.lblDpto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'comboProvincia
        '
        Me.comboProvincia.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboProvincia.FormattingEnabled = True
        Me.comboProvincia.Location = New System.Drawing.Point(139, 110)
        Me.comboProvincia.Name = "comboProvincia"
        Me.comboProvincia.Size = New System.Drawing.Size(366, 22)
        Me.comboProvincia.TabIndex = 11
        '
        'txtCalle
        '
        Me.txtCalle.Location = New System.Drawing.Point(139, 25)
        Me.txtCalle.MaxLength = 40
        Me.txtCalle.Name = "txtCalle"
        Me.txtCalle.Size = New System.Drawing.Size(366, 22)
        Me.txtCalle.TabIndex = 1
        '
        'lblCalle
        '
        Me.lblCalle.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalle.Location = New System.Drawing.Point(13, 25)
        Me.lblCalle.Name = "lblCalle"
        Me.lblCalle.Size = New System.Drawing.Size(120, 21)
        Me.lblCalle.TabIndex = 0
        Me.lblCalle.Text = "Calle"
        Me.lblCalle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNro
        '
        Me.lblNro.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNro.Location = New System.Drawing.Point(13, 54)
        Me.lblNro.Name = "lblNro"
        Me.lblNro.Size = New System.Drawing.Size(120, 21)
        Me.lblNro.TabIndex = 2
        Me.lblNro.Text = "Nro."
        Me.lblNro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProvincia
        '
        Me.lblProvincia.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProvincia.Location = New System.Drawing.Point(13, 110)
        Me.lblProvincia.Name = "lblProvincia"
        Me.lblProvincia.Size = New System.Drawing.Size(120, 21)
        Me.lblProvincia.TabIndex = 10
        Me.lblProvincia.Text = "Provincia"
        Me.lblProvincia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCodPos
        '
        Me.lblCodPos.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodPos.Location = New System.Drawing.Point(13, 139)
        Me.lblCodPos.Name = "lblCodPos"
        Me.lblCodPos.Size = New System.Drawing.Size(120, 21)
        Me.lblCodPos.TabIndex = 12
        Me.lblCodPos.Text = "Código Postal"
        Me.lblCodPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpDomicilio
        '
        Me.grpDomicilio.BackColor = System.Drawing.Color.Transparent
        Me.grpDomicilio.Controls.Add(Me.lblLocalidad)
        Me.grpDomicilio.Controls.Add(Me.txtLocalidad)
        Me.grpDomicilio.Controls.Add(Me.lblCodPos)
        Me.grpDomicilio.Controls.Add(Me.txtCodPos)
        Me.grpDomicilio.Controls.Add(Me.lblProvincia)
        Me.grpDomicilio.Controls.Add(Me.lblNro)
        Me.grpDomicilio.Controls.Add(Me.lblCalle)
        Me.grpDomicilio.Controls.Add(Me.txtCalle)
        Me.grpDomicilio.Controls.Add(Me.txtNro)
        Me.grpDomicilio.Controls.Add(Me.comboProvincia)
        Me.grpDomicilio.Controls.Add(Me.txtPiso)
        Me.grpDomicilio.Controls.Add(Me.txtDpto)
        Me.grpDomicilio.Controls.Add(Me.lblDpto)
        Me.grpDomicilio.Controls.Add(Me.lblPiso)
        Me.grpDomicilio.Location = New System.Drawing.Point(8, 203)
        Me.grpDomicilio.Margin = New System.Windows.Forms.Padding(3, 3, 3, 20)
        Me.grpDomicilio.Name = "grpDomicilio"
        Me.grpDomicilio.Padding = New System.Windows.Forms.Padding(10)
        Me.grpDomicilio.Size = New System.Drawing.Size(551, 200)
        Me.grpDomicilio.TabIndex = 1
        Me.grpDomicilio.TabStop = False
        Me.grpDomicilio.Text = "Domicilio"
        '
        'lblLocalidad
        '
        Me.lblLocalidad.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocalidad.Location = New System.Drawing.Point(13, 82)
        Me.lblLocalidad.Name = "lblLocalidad"
        Me.lblLocalidad.Size = New System.Drawing.Size(120, 21)
        Me.lblLocalidad.TabIndex = 8
        Me.lblLocalidad.Text = "Localidad"
        Me.lblLocalidad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLocalidad
        '
        Me.txtLocalidad.Location = New System.Drawing.Point(139, 82)
        Me.txtLocalidad.MaxLength = 60
        Me.txtLocalidad.Name = "txtLocalidad"
        Me.txtLocalidad.Size = New System.Drawing.Size(366, 22)
        Me.txtLocalidad.TabIndex = 9
        '
        'txtCodPos
        '
        Me.txtCodPos.Location = New System.Drawing.Point(139, 138)
        Me.txtCodPos.MaxLength = 8
        Me.txtCodPos.Name = "txtCodPos"
        Me.txtCodPos.Size = New System.Drawing.Size(126, 22)
        Me.txtCodPos.TabIndex = 13
        '
        'txtNro
        '
        Me.txtNro.Location = New System.Drawing.Point(139, 53)
        Me.txtNro.MaxLength = 6
        Me.txtNro.Name = "txtNro"
        Me.txtNro.Size = New System.Drawing.Size(70, 22)
        Me.txtNro.TabIndex = 3
        '
        'txtPiso
        '
        Me.txtPiso.Location = New System.Drawing.Point(281, 54)
        Me.txtPiso.MaxLength = 5
        Me.txtPiso.Name = "txtPiso"
        Me.txtPiso.Size = New System.Drawing.Size(65, 22)
        Me.txtPiso.TabIndex = 5
        '
        'txtDpto
        '
        Me.txtDpto.Location = New System.Drawing.Point(423, 53)
        Me.txtDpto.MaxLength = 5
        Me.txtDpto.Name = "txtDpto"
        Me.txtDpto.Size = New System.Drawing.Size(73, 22)
        Me.txtDpto.TabIndex = 7
        '
        'btnAceptar
        '
        Me.btnAceptar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAceptar.Image = My.Resources.Resources.aceptar_chica
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(466, 414)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAceptar.Size = New System.Drawing.Size(93, 31)
        Me.btnAceptar.TabIndex = 3
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(565, 414)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnCancelar.Size = New System.Drawing.Size(93, 31)
        Me.btnCancelar.TabIndex = 4
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'frmPresentacion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(1186, 457)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.grpDomicilio)
        Me.Controls.Add(Me.tabPresentacion)
        Me.Controls.Add(Me.grpApeNom)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.Name = "frmPresentacion"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Presentación"
        Me.grpApeNom.ResumeLayout(False)
        Me.grpApeNom.PerformLayout()
        Me.tabAjustes.ResumeLayout(False)
        Me.tabDeducciones.ResumeLayout(False)
        Me.tabOtremp.ResumeLayout(False)
        Me.tabFamilia.ResumeLayout(False)
        Me.tabPresentacion.ResumeLayout(False)
        Me.tabAdicionales.ResumeLayout(False)
        Me.grpDomicilio.ResumeLayout(False)
        Me.grpDomicilio.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents txtNombre As System.Windows.Forms.TextBox
    Private WithEvents lblNombre As System.Windows.Forms.Label
    Private WithEvents txtApellido As System.Windows.Forms.TextBox
    Private WithEvents lblApellido As System.Windows.Forms.Label
    Private WithEvents grpApeNom As System.Windows.Forms.GroupBox
    Private WithEvents tabAjustes As System.Windows.Forms.TabPage
    Private WithEvents tabDeducciones As System.Windows.Forms.TabPage
    Private WithEvents tabOtremp As System.Windows.Forms.TabPage
    Private WithEvents tabFamilia As System.Windows.Forms.TabPage
    Private WithEvents btnAgregarFamilia As System.Windows.Forms.Button
    Private WithEvents tabPresentacion As System.Windows.Forms.TabControl
    Private WithEvents lblPiso As System.Windows.Forms.Label
    Private WithEvents lblDpto As System.Windows.Forms.Label
    Private WithEvents txtDpto As WINDAZ4.Controles.NumericTextBox
    Private WithEvents txtPiso As WINDAZ4.Controles.NumericTextBox
    Private WithEvents comboProvincia As System.Windows.Forms.ComboBox
    Private WithEvents txtNro As WINDAZ4.Controles.NumericTextBox
    Private WithEvents txtCalle As System.Windows.Forms.TextBox
    Private WithEvents lblCalle As System.Windows.Forms.Label
    Private WithEvents lblNro As System.Windows.Forms.Label
    Private WithEvents lblProvincia As System.Windows.Forms.Label
    Private WithEvents txtCodPos As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblCodPos As System.Windows.Forms.Label
    Private WithEvents grpDomicilio As System.Windows.Forms.GroupBox
    Private WithEvents btnAceptar As System.Windows.Forms.Button
    Private WithEvents btnCancelar As System.Windows.Forms.Button
    Private WithEvents txtLegajo As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblLegajo As System.Windows.Forms.Label
    Private WithEvents txtDocumento As System.Windows.Forms.TextBox
    Private WithEvents lblDocumento As System.Windows.Forms.Label
    Private WithEvents comboTipoDoc As System.Windows.Forms.ComboBox
    Private WithEvents lblTipoDoc As System.Windows.Forms.Label
    Private WithEvents lblLocalidad As System.Windows.Forms.Label
    Private WithEvents txtLocalidad As System.Windows.Forms.TextBox
    Private WithEvents btnAgregarAjuste As System.Windows.Forms.Button
    Private WithEvents btnAgregarDeduccion As System.Windows.Forms.Button
    Private WithEvents btnAgregarGan As System.Windows.Forms.Button
    Private WithEvents tabAdicionales As System.Windows.Forms.TabPage
    Private WithEvents btnAgregarAdicional As System.Windows.Forms.Button
End Class
