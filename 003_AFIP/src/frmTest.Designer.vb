<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTest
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
        Me.btnImportarDaz = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnImportarDaz
        '
        Me.btnImportarDaz.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnImportarDaz.Image = My.Resources.Resources.descargar1_chica
        Me.btnImportarDaz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarDaz.Location = New System.Drawing.Point(54, 12)
        Me.btnImportarDaz.Name = "btnImportarDaz"
        Me.btnImportarDaz.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnImportarDaz.Size = New System.Drawing.Size(119, 43)
        Me.btnImportarDaz.TabIndex = 2
        Me.btnImportarDaz.Text = "Importar     SiRADIG    "
        Me.btnImportarDaz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarDaz.UseVisualStyleBackColor = True
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Image = My.Resources.Resources.cancelar_chica
        Me.btnCerrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCerrar.Location = New System.Drawing.Point(54, 125)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnCerrar.Size = New System.Drawing.Size(119, 35)
        Me.btnCerrar.TabIndex = 5
        Me.btnCerrar.Text = "&Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'frmTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(228, 172)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.btnImportarDaz)
        Me.Name = "frmTest"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Test"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnImportarDaz As System.Windows.Forms.Button
    Private WithEvents btnCerrar As System.Windows.Forms.Button
End Class
