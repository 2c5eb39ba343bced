<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
    Inherits WINDAZ4.Controles.Formularios.frmMenuRENROVAN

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

    Private components As System.ComponentModel.IContainer

    'Se puede modificar usando el Diseñador de Windows Form.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSiRADIG = New System.Windows.Forms.Label()
        Me.picSiRADIG = New System.Windows.Forms.PictureBox()
        CType(Me.picRENROVAN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picEmpresa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSiRADIG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSalir
        '
        Me.btnSalir.Location = New System.Drawing.Point(666, 298)
        '
        'lblSiRADIG
        '
        Me.lblSiRADIG.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSiRADIG.BackColor = System.Drawing.Color.Transparent
        Me.lblSiRADIG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSiRADIG.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiRADIG.Location = New System.Drawing.Point(340, 281)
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
        Me.picSiRADIG.Location = New System.Drawing.Point(340, 160)
        Me.picSiRADIG.Name = "picSiRADIG"
        Me.picSiRADIG.Size = New System.Drawing.Size(120, 120)
        Me.picSiRADIG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picSiRADIG.TabIndex = 47
        Me.picSiRADIG.TabStop = False
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 353)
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
        CType(Me.picRENROVAN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picEmpresa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSiRADIG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblSiRADIG As Label
    Private WithEvents picSiRADIG As PictureBox
End Class
