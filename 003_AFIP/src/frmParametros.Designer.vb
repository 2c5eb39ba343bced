<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParametros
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParametros))
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.lblTipoFecha = New System.Windows.Forms.Label()
        Me.comboTipoFecha = New System.Windows.Forms.ComboBox()
        Me.comboNoRemunerativo = New System.Windows.Forms.ComboBox()
        Me.lblNoRemunerativo = New System.Windows.Forms.Label()
        Me.comboViaticos = New System.Windows.Forms.ComboBox()
        Me.lblViaticos = New System.Windows.Forms.Label()
        Me.comboSindicato = New System.Windows.Forms.ComboBox()
        Me.lblSidicato = New System.Windows.Forms.Label()
        Me.lblTopeVia = New System.Windows.Forms.Label()
        Me.txtTopeVia = New WINDAZ4.Controles.NumericTextBox()
        Me.lblHS50 = New System.Windows.Forms.Label()
        Me.txtHS50D = New WINDAZ4.Controles.NumericTextBox()
        Me.txtHS50T = New WINDAZ4.Controles.NumericTextBox()
        Me.lblHS50D = New System.Windows.Forms.Label()
        Me.lblHS50T = New System.Windows.Forms.Label()
        Me.lblHS100T = New System.Windows.Forms.Label()
        Me.lblHS100D = New System.Windows.Forms.Label()
        Me.txtHS100T = New WINDAZ4.Controles.NumericTextBox()
        Me.txtHS100D = New WINDAZ4.Controles.NumericTextBox()
        Me.lblHS100 = New System.Windows.Forms.Label()
        Me.btnCodigos = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(229, 373)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnCancelar.Size = New System.Drawing.Size(93, 31)
        Me.btnCancelar.TabIndex = 22
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAceptar.Image = My.Resources.Resources.aceptar_chica
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(130, 373)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnAceptar.Size = New System.Drawing.Size(93, 31)
        Me.btnAceptar.TabIndex = 21
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'lblTipoFecha
        '
        Me.lblTipoFecha.BackColor = System.Drawing.Color.Transparent
        Me.lblTipoFecha.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTipoFecha.Location = New System.Drawing.Point(13, 11)
        Me.lblTipoFecha.Name = "lblTipoFecha"
        Me.lblTipoFecha.Size = New System.Drawing.Size(161, 21)
        Me.lblTipoFecha.TabIndex = 0
        Me.lblTipoFecha.Text = "Tipo Fecha"
        Me.lblTipoFecha.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'comboTipoFecha
        '
        Me.comboTipoFecha.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTipoFecha.FormattingEnabled = True
        Me.comboTipoFecha.Location = New System.Drawing.Point(180, 12)
        Me.comboTipoFecha.Name = "comboTipoFecha"
        Me.comboTipoFecha.Size = New System.Drawing.Size(145, 21)
        Me.comboTipoFecha.TabIndex = 1
        '
        'comboNoRemunerativo
        '
        Me.comboNoRemunerativo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboNoRemunerativo.FormattingEnabled = True
        Me.comboNoRemunerativo.Location = New System.Drawing.Point(180, 44)
        Me.comboNoRemunerativo.Name = "comboNoRemunerativo"
        Me.comboNoRemunerativo.Size = New System.Drawing.Size(145, 21)
        Me.comboNoRemunerativo.TabIndex = 3
        '
        'lblNoRemunerativo
        '
        Me.lblNoRemunerativo.BackColor = System.Drawing.Color.Transparent
        Me.lblNoRemunerativo.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoRemunerativo.Location = New System.Drawing.Point(13, 43)
        Me.lblNoRemunerativo.Name = "lblNoRemunerativo"
        Me.lblNoRemunerativo.Size = New System.Drawing.Size(161, 21)
        Me.lblNoRemunerativo.TabIndex = 2
        Me.lblNoRemunerativo.Text = "Toma No Remunerativo"
        Me.lblNoRemunerativo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'comboViaticos
        '
        Me.comboViaticos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboViaticos.FormattingEnabled = True
        Me.comboViaticos.Location = New System.Drawing.Point(180, 76)
        Me.comboViaticos.Name = "comboViaticos"
        Me.comboViaticos.Size = New System.Drawing.Size(145, 21)
        Me.comboViaticos.TabIndex = 5
        '
        'lblViaticos
        '
        Me.lblViaticos.BackColor = System.Drawing.Color.Transparent
        Me.lblViaticos.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViaticos.Location = New System.Drawing.Point(13, 75)
        Me.lblViaticos.Name = "lblViaticos"
        Me.lblViaticos.Size = New System.Drawing.Size(161, 21)
        Me.lblViaticos.TabIndex = 4
        Me.lblViaticos.Text = "Toma Viáticos"
        Me.lblViaticos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'comboSindicato
        '
        Me.comboSindicato.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboSindicato.FormattingEnabled = True
        Me.comboSindicato.Location = New System.Drawing.Point(180, 108)
        Me.comboSindicato.Name = "comboSindicato"
        Me.comboSindicato.Size = New System.Drawing.Size(145, 21)
        Me.comboSindicato.TabIndex = 7
        '
        'lblSidicato
        '
        Me.lblSidicato.BackColor = System.Drawing.Color.Transparent
        Me.lblSidicato.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSidicato.Location = New System.Drawing.Point(13, 107)
        Me.lblSidicato.Name = "lblSidicato"
        Me.lblSidicato.Size = New System.Drawing.Size(161, 21)
        Me.lblSidicato.TabIndex = 6
        Me.lblSidicato.Text = "Toma Sindicato"
        Me.lblSidicato.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTopeVia
        '
        Me.lblTopeVia.BackColor = System.Drawing.Color.Transparent
        Me.lblTopeVia.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopeVia.Location = New System.Drawing.Point(12, 141)
        Me.lblTopeVia.Name = "lblTopeVia"
        Me.lblTopeVia.Size = New System.Drawing.Size(161, 21)
        Me.lblTopeVia.TabIndex = 8
        Me.lblTopeVia.Text = "Tope Deduc. Viáticos"
        Me.lblTopeVia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTopeVia
        '
        Me.txtTopeVia.Location = New System.Drawing.Point(178, 141)
        Me.txtTopeVia.Name = "txtTopeVia"
        Me.txtTopeVia.Size = New System.Drawing.Size(146, 21)
        Me.txtTopeVia.TabIndex = 9
        '
        'lblHS50
        '
        Me.lblHS50.BackColor = System.Drawing.Color.Transparent
        Me.lblHS50.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHS50.Location = New System.Drawing.Point(13, 181)
        Me.lblHS50.Name = "lblHS50"
        Me.lblHS50.Size = New System.Drawing.Size(161, 21)
        Me.lblHS50.TabIndex = 10
        Me.lblHS50.Text = "Horas Extra 50%"
        Me.lblHS50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtHS50D
        '
        Me.txtHS50D.Location = New System.Drawing.Point(178, 205)
        Me.txtHS50D.Name = "txtHS50D"
        Me.txtHS50D.Size = New System.Drawing.Size(146, 21)
        Me.txtHS50D.TabIndex = 12
        '
        'txtHS50T
        '
        Me.txtHS50T.Location = New System.Drawing.Point(178, 232)
        Me.txtHS50T.Name = "txtHS50T"
        Me.txtHS50T.Size = New System.Drawing.Size(146, 21)
        Me.txtHS50T.TabIndex = 14
        '
        'lblHS50D
        '
        Me.lblHS50D.BackColor = System.Drawing.Color.Transparent
        Me.lblHS50D.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHS50D.Location = New System.Drawing.Point(13, 205)
        Me.lblHS50D.Name = "lblHS50D"
        Me.lblHS50D.Size = New System.Drawing.Size(161, 21)
        Me.lblHS50D.TabIndex = 11
        Me.lblHS50D.Text = "Porc. Deducción"
        Me.lblHS50D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHS50T
        '
        Me.lblHS50T.BackColor = System.Drawing.Color.Transparent
        Me.lblHS50T.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHS50T.Location = New System.Drawing.Point(13, 232)
        Me.lblHS50T.Name = "lblHS50T"
        Me.lblHS50T.Size = New System.Drawing.Size(161, 21)
        Me.lblHS50T.TabIndex = 13
        Me.lblHS50T.Text = "Porc. Tabla"
        Me.lblHS50T.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHS100T
        '
        Me.lblHS100T.BackColor = System.Drawing.Color.Transparent
        Me.lblHS100T.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHS100T.Location = New System.Drawing.Point(12, 317)
        Me.lblHS100T.Name = "lblHS100T"
        Me.lblHS100T.Size = New System.Drawing.Size(161, 21)
        Me.lblHS100T.TabIndex = 18
        Me.lblHS100T.Text = "Porc. Tabla"
        Me.lblHS100T.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHS100D
        '
        Me.lblHS100D.BackColor = System.Drawing.Color.Transparent
        Me.lblHS100D.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHS100D.Location = New System.Drawing.Point(12, 290)
        Me.lblHS100D.Name = "lblHS100D"
        Me.lblHS100D.Size = New System.Drawing.Size(161, 21)
        Me.lblHS100D.TabIndex = 16
        Me.lblHS100D.Text = "Porc. Deducción"
        Me.lblHS100D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHS100T
        '
        Me.txtHS100T.Location = New System.Drawing.Point(177, 317)
        Me.txtHS100T.Name = "txtHS100T"
        Me.txtHS100T.Size = New System.Drawing.Size(146, 21)
        Me.txtHS100T.TabIndex = 19
        '
        'txtHS100D
        '
        Me.txtHS100D.Location = New System.Drawing.Point(177, 290)
        Me.txtHS100D.Name = "txtHS100D"
        Me.txtHS100D.Size = New System.Drawing.Size(146, 21)
        Me.txtHS100D.TabIndex = 17
        '
        'lblHS100
        '
        Me.lblHS100.BackColor = System.Drawing.Color.Transparent
        Me.lblHS100.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHS100.Location = New System.Drawing.Point(12, 266)
        Me.lblHS100.Name = "lblHS100"
        Me.lblHS100.Size = New System.Drawing.Size(161, 21)
        Me.lblHS100.TabIndex = 15
        Me.lblHS100.Text = "Horas Extra 100%"
        Me.lblHS100.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCodigos
        '
        Me.btnCodigos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCodigos.Image = My.Resources.Resources.lupa_chica
        Me.btnCodigos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCodigos.Location = New System.Drawing.Point(12, 373)
        Me.btnCodigos.Name = "btnCodigos"
        Me.btnCodigos.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnCodigos.Size = New System.Drawing.Size(93, 31)
        Me.btnCodigos.TabIndex = 20
        Me.btnCodigos.Text = "Códigos"
        Me.btnCodigos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCodigos.UseVisualStyleBackColor = True
        '
        'frmParametros
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(334, 416)
        Me.Controls.Add(Me.btnCodigos)
        Me.Controls.Add(Me.lblHS100T)
        Me.Controls.Add(Me.lblHS100D)
        Me.Controls.Add(Me.txtHS100T)
        Me.Controls.Add(Me.txtHS100D)
        Me.Controls.Add(Me.lblHS100)
        Me.Controls.Add(Me.lblHS50T)
        Me.Controls.Add(Me.lblHS50D)
        Me.Controls.Add(Me.txtHS50T)
        Me.Controls.Add(Me.txtHS50D)
        Me.Controls.Add(Me.lblHS50)
        Me.Controls.Add(Me.txtTopeVia)
        Me.Controls.Add(Me.lblTopeVia)
        Me.Controls.Add(Me.comboSindicato)
        Me.Controls.Add(Me.lblSidicato)
        Me.Controls.Add(Me.comboViaticos)
        Me.Controls.Add(Me.lblViaticos)
        Me.Controls.Add(Me.comboNoRemunerativo)
        Me.Controls.Add(Me.lblNoRemunerativo)
        Me.Controls.Add(Me.comboTipoFecha)
        Me.Controls.Add(Me.lblTipoFecha)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParametros"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AFIP - Parámetros"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnCancelar As System.Windows.Forms.Button
    Private WithEvents btnAceptar As System.Windows.Forms.Button
    Private WithEvents lblTipoFecha As System.Windows.Forms.Label
    Private WithEvents comboTipoFecha As System.Windows.Forms.ComboBox
    Private WithEvents comboNoRemunerativo As System.Windows.Forms.ComboBox
    Private WithEvents lblNoRemunerativo As System.Windows.Forms.Label
    Private WithEvents comboViaticos As System.Windows.Forms.ComboBox
    Private WithEvents lblViaticos As System.Windows.Forms.Label
    Private WithEvents comboSindicato As System.Windows.Forms.ComboBox
    Private WithEvents lblSidicato As System.Windows.Forms.Label
    Private WithEvents lblTopeVia As System.Windows.Forms.Label
    Friend WithEvents txtTopeVia As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblHS50 As System.Windows.Forms.Label
    Friend WithEvents txtHS50D As WINDAZ4.Controles.NumericTextBox
    Friend WithEvents txtHS50T As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblHS50D As System.Windows.Forms.Label
    Private WithEvents lblHS50T As System.Windows.Forms.Label
    Private WithEvents lblHS100T As System.Windows.Forms.Label
    Private WithEvents lblHS100D As System.Windows.Forms.Label
    Friend WithEvents txtHS100T As WINDAZ4.Controles.NumericTextBox
    Friend WithEvents txtHS100D As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblHS100 As System.Windows.Forms.Label
    Private WithEvents btnCodigos As System.Windows.Forms.Button
End Class
