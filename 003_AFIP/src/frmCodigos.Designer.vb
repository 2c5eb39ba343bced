<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCodigos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCodigos))
        Me.lblCodNoRemu = New System.Windows.Forms.Label
        Me.btnCancelar = New System.Windows.Forms.Button
        Me.btnAceptar = New System.Windows.Forms.Button
        Me.lblCodVia = New System.Windows.Forms.Label
        Me.lblCodViaAju = New System.Windows.Forms.Label
        Me.lblCodGan = New System.Windows.Forms.Label
        Me.lblRubJub = New System.Windows.Forms.Label
        Me.lblRubGan = New System.Windows.Forms.Label
        Me.lblRubSin = New System.Windows.Forms.Label
        Me.lblRubOS = New System.Windows.Forms.Label
        Me.lblRubSAC = New System.Windows.Forms.Label
        Me.lblRubVac = New System.Windows.Forms.Label
        Me.lblRubNoRemu = New System.Windows.Forms.Label
        Me.lblRubVia = New System.Windows.Forms.Label
        Me.txtRubVia = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubNoRemu = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubVac = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubSAC = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubOS = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubSin = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubGan = New WINDAZ4.Controles.NumericTextBox
        Me.txtRubJub = New WINDAZ4.Controles.NumericTextBox
        Me.txtCodGan = New WINDAZ4.Controles.NumericTextBox
        Me.txtCodViaAju = New WINDAZ4.Controles.NumericTextBox
        Me.txtCodVia = New WINDAZ4.Controles.NumericTextBox
        Me.txtCodNoRemu = New WINDAZ4.Controles.NumericTextBox
        Me.SuspendLayout()
        '
        'lblCodNoRemu
        '
        Me.lblCodNoRemu.BackColor = System.Drawing.Color.Transparent
        Me.lblCodNoRemu.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodNoRemu.Location = New System.Drawing.Point(11, 12)
        Me.lblCodNoRemu.Name = "lblCodNoRemu"
        Me.lblCodNoRemu.Size = New System.Drawing.Size(161, 21)
        Me.lblCodNoRemu.TabIndex = 0
        Me.lblCodNoRemu.Text = "Código No Remu."
        Me.lblCodNoRemu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.btnCancelar.TabIndex = 25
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
        Me.btnAceptar.TabIndex = 24
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'lblCodVia
        '
        Me.lblCodVia.BackColor = System.Drawing.Color.Transparent
        Me.lblCodVia.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodVia.Location = New System.Drawing.Point(11, 40)
        Me.lblCodVia.Name = "lblCodVia"
        Me.lblCodVia.Size = New System.Drawing.Size(161, 21)
        Me.lblCodVia.TabIndex = 2
        Me.lblCodVia.Text = "Código Viáticos"
        Me.lblCodVia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCodViaAju
        '
        Me.lblCodViaAju.BackColor = System.Drawing.Color.Transparent
        Me.lblCodViaAju.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodViaAju.Location = New System.Drawing.Point(11, 68)
        Me.lblCodViaAju.Name = "lblCodViaAju"
        Me.lblCodViaAju.Size = New System.Drawing.Size(161, 21)
        Me.lblCodViaAju.TabIndex = 4
        Me.lblCodViaAju.Text = "Código Viáticos Ajus."
        Me.lblCodViaAju.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCodGan
        '
        Me.lblCodGan.BackColor = System.Drawing.Color.Transparent
        Me.lblCodGan.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodGan.Location = New System.Drawing.Point(11, 96)
        Me.lblCodGan.Name = "lblCodGan"
        Me.lblCodGan.Size = New System.Drawing.Size(161, 21)
        Me.lblCodGan.TabIndex = 6
        Me.lblCodGan.Text = "Código Ganancias"
        Me.lblCodGan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubJub
        '
        Me.lblRubJub.BackColor = System.Drawing.Color.Transparent
        Me.lblRubJub.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubJub.Location = New System.Drawing.Point(9, 129)
        Me.lblRubJub.Name = "lblRubJub"
        Me.lblRubJub.Size = New System.Drawing.Size(161, 26)
        Me.lblRubJub.TabIndex = 8
        Me.lblRubJub.Text = "Rubro Jubilación"
        Me.lblRubJub.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubGan
        '
        Me.lblRubGan.BackColor = System.Drawing.Color.Transparent
        Me.lblRubGan.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubGan.Location = New System.Drawing.Point(9, 157)
        Me.lblRubGan.Name = "lblRubGan"
        Me.lblRubGan.Size = New System.Drawing.Size(161, 26)
        Me.lblRubGan.TabIndex = 10
        Me.lblRubGan.Text = "Rubro Ganancias"
        Me.lblRubGan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubSin
        '
        Me.lblRubSin.BackColor = System.Drawing.Color.Transparent
        Me.lblRubSin.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubSin.Location = New System.Drawing.Point(9, 185)
        Me.lblRubSin.Name = "lblRubSin"
        Me.lblRubSin.Size = New System.Drawing.Size(161, 26)
        Me.lblRubSin.TabIndex = 12
        Me.lblRubSin.Text = "Rubro Sindicato"
        Me.lblRubSin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubOS
        '
        Me.lblRubOS.BackColor = System.Drawing.Color.Transparent
        Me.lblRubOS.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubOS.Location = New System.Drawing.Point(9, 213)
        Me.lblRubOS.Name = "lblRubOS"
        Me.lblRubOS.Size = New System.Drawing.Size(161, 26)
        Me.lblRubOS.TabIndex = 14
        Me.lblRubOS.Text = "Rubro Obra Social"
        Me.lblRubOS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubSAC
        '
        Me.lblRubSAC.BackColor = System.Drawing.Color.Transparent
        Me.lblRubSAC.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubSAC.Location = New System.Drawing.Point(9, 241)
        Me.lblRubSAC.Name = "lblRubSAC"
        Me.lblRubSAC.Size = New System.Drawing.Size(161, 26)
        Me.lblRubSAC.TabIndex = 16
        Me.lblRubSAC.Text = "Rubro SAC"
        Me.lblRubSAC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubVac
        '
        Me.lblRubVac.BackColor = System.Drawing.Color.Transparent
        Me.lblRubVac.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubVac.Location = New System.Drawing.Point(9, 269)
        Me.lblRubVac.Name = "lblRubVac"
        Me.lblRubVac.Size = New System.Drawing.Size(161, 26)
        Me.lblRubVac.TabIndex = 18
        Me.lblRubVac.Text = "Rubro Vacaciones"
        Me.lblRubVac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubNoRemu
        '
        Me.lblRubNoRemu.BackColor = System.Drawing.Color.Transparent
        Me.lblRubNoRemu.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubNoRemu.Location = New System.Drawing.Point(9, 297)
        Me.lblRubNoRemu.Name = "lblRubNoRemu"
        Me.lblRubNoRemu.Size = New System.Drawing.Size(161, 26)
        Me.lblRubNoRemu.TabIndex = 20
        Me.lblRubNoRemu.Text = "Rubro No Remu."
        Me.lblRubNoRemu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRubVia
        '
        Me.lblRubVia.BackColor = System.Drawing.Color.Transparent
        Me.lblRubVia.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRubVia.Location = New System.Drawing.Point(9, 325)
        Me.lblRubVia.Name = "lblRubVia"
        Me.lblRubVia.Size = New System.Drawing.Size(161, 26)
        Me.lblRubVia.TabIndex = 22
        Me.lblRubVia.Text = "Rubro Viáticos"
        Me.lblRubVia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRubVia
        '
        Me.txtRubVia.Location = New System.Drawing.Point(176, 325)
        Me.txtRubVia.Name = "txtRubVia"
        Me.txtRubVia.Size = New System.Drawing.Size(146, 22)
        Me.txtRubVia.TabIndex = 23
        '
        'txtRubNoRemu
        '
        Me.txtRubNoRemu.Location = New System.Drawing.Point(176, 297)
        Me.txtRubNoRemu.Name = "txtRubNoRemu"
        Me.txtRubNoRemu.Size = New System.Drawing.Size(146, 22)
        Me.txtRubNoRemu.TabIndex = 21
        '
        'txtRubVac
        '
        Me.txtRubVac.Location = New System.Drawing.Point(176, 269)
        Me.txtRubVac.Name = "txtRubVac"
        Me.txtRubVac.Size = New System.Drawing.Size(146, 22)
        Me.txtRubVac.TabIndex = 19
        '
        'txtRubSAC
        '
        Me.txtRubSAC.Location = New System.Drawing.Point(176, 241)
        Me.txtRubSAC.Name = "txtRubSAC"
        Me.txtRubSAC.Size = New System.Drawing.Size(146, 22)
        Me.txtRubSAC.TabIndex = 17
        '
        'txtRubOS
        '
        Me.txtRubOS.Location = New System.Drawing.Point(176, 213)
        Me.txtRubOS.Name = "txtRubOS"
        Me.txtRubOS.Size = New System.Drawing.Size(146, 22)
        Me.txtRubOS.TabIndex = 15
        '
        'txtRubSin
        '
        Me.txtRubSin.Location = New System.Drawing.Point(176, 185)
        Me.txtRubSin.Name = "txtRubSin"
        Me.txtRubSin.Size = New System.Drawing.Size(146, 22)
        Me.txtRubSin.TabIndex = 13
        '
        'txtRubGan
        '
        Me.txtRubGan.Location = New System.Drawing.Point(176, 157)
        Me.txtRubGan.Name = "txtRubGan"
        Me.txtRubGan.Size = New System.Drawing.Size(146, 22)
        Me.txtRubGan.TabIndex = 11
        '
        'txtRubJub
        '
        Me.txtRubJub.Location = New System.Drawing.Point(176, 129)
        Me.txtRubJub.Name = "txtRubJub"
        Me.txtRubJub.Size = New System.Drawing.Size(146, 22)
        Me.txtRubJub.TabIndex = 9
        '
        'txtCodGan
        '
        Me.txtCodGan.Location = New System.Drawing.Point(176, 96)
        Me.txtCodGan.Name = "txtCodGan"
        Me.txtCodGan.Size = New System.Drawing.Size(146, 22)
        Me.txtCodGan.TabIndex = 7
        '
        'txtCodViaAju
        '
        Me.txtCodViaAju.Location = New System.Drawing.Point(176, 68)
        Me.txtCodViaAju.Name = "txtCodViaAju"
        Me.txtCodViaAju.Size = New System.Drawing.Size(146, 22)
        Me.txtCodViaAju.TabIndex = 5
        '
        'txtCodVia
        '
        Me.txtCodVia.Location = New System.Drawing.Point(176, 40)
        Me.txtCodVia.Name = "txtCodVia"
        Me.txtCodVia.Size = New System.Drawing.Size(146, 22)
        Me.txtCodVia.TabIndex = 3
        '
        'txtCodNoRemu
        '
        Me.txtCodNoRemu.Location = New System.Drawing.Point(176, 12)
        Me.txtCodNoRemu.Name = "txtCodNoRemu"
        Me.txtCodNoRemu.Size = New System.Drawing.Size(146, 22)
        Me.txtCodNoRemu.TabIndex = 1
        '
        'frmCodigos
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(334, 416)
        Me.Controls.Add(Me.lblRubVia)
        Me.Controls.Add(Me.txtRubVia)
        Me.Controls.Add(Me.lblRubNoRemu)
        Me.Controls.Add(Me.txtRubNoRemu)
        Me.Controls.Add(Me.lblRubVac)
        Me.Controls.Add(Me.txtRubVac)
        Me.Controls.Add(Me.lblRubSAC)
        Me.Controls.Add(Me.txtRubSAC)
        Me.Controls.Add(Me.lblRubOS)
        Me.Controls.Add(Me.txtRubOS)
        Me.Controls.Add(Me.lblRubSin)
        Me.Controls.Add(Me.txtRubSin)
        Me.Controls.Add(Me.lblRubGan)
        Me.Controls.Add(Me.txtRubGan)
        Me.Controls.Add(Me.lblRubJub)
        Me.Controls.Add(Me.txtRubJub)
        Me.Controls.Add(Me.lblCodGan)
        Me.Controls.Add(Me.txtCodGan)
        Me.Controls.Add(Me.lblCodViaAju)
        Me.Controls.Add(Me.txtCodViaAju)
        Me.Controls.Add(Me.lblCodVia)
        Me.Controls.Add(Me.txtCodVia)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.lblCodNoRemu)
        Me.Controls.Add(Me.txtCodNoRemu)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCodigos"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AFIP - Códigos"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblCodNoRemu As System.Windows.Forms.Label
    Friend WithEvents txtCodNoRemu As WINDAZ4.Controles.NumericTextBox
    Private WithEvents btnCancelar As System.Windows.Forms.Button
    Private WithEvents btnAceptar As System.Windows.Forms.Button
    Private WithEvents lblCodVia As System.Windows.Forms.Label
    Friend WithEvents txtCodVia As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblCodViaAju As System.Windows.Forms.Label
    Friend WithEvents txtCodViaAju As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblCodGan As System.Windows.Forms.Label
    Friend WithEvents txtCodGan As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubJub As System.Windows.Forms.Label
    Friend WithEvents txtRubJub As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubGan As System.Windows.Forms.Label
    Friend WithEvents txtRubGan As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubSin As System.Windows.Forms.Label
    Friend WithEvents txtRubSin As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubOS As System.Windows.Forms.Label
    Friend WithEvents txtRubOS As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubSAC As System.Windows.Forms.Label
    Friend WithEvents txtRubSAC As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubVac As System.Windows.Forms.Label
    Friend WithEvents txtRubVac As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubNoRemu As System.Windows.Forms.Label
    Friend WithEvents txtRubNoRemu As WINDAZ4.Controles.NumericTextBox
    Private WithEvents lblRubVia As System.Windows.Forms.Label
    Friend WithEvents txtRubVia As WINDAZ4.Controles.NumericTextBox
End Class
