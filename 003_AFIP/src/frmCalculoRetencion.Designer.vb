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

    Private WithEvents dtpPeriodo As System.Windows.Forms.DateTimePicker
    Private WithEvents lblTipoFecha As System.Windows.Forms.Label
    Private WithEvents btnCerrar As System.Windows.Forms.Button
    Private WithEvents btnBuscar As System.Windows.Forms.Button
    Private WithEvents grillaRetenciones As RadGridView
    Private WithEvents picExcel As System.Windows.Forms.PictureBox
    Private WithEvents btnAceptar As System.Windows.Forms.Button
    Private WithEvents chkBaja As RadToggleSwitch

End Class
