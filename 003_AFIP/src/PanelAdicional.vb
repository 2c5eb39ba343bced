' Builds a fixed-size, one-row panel with a label, a combo of additional types and a delete
' button. The combo is filled from frmPrincipal.oGan, which must exist before any panel is
' created. The same query gives MaxAdicionales its count, and read-only mode removes the delete
' button before disabling the panel.
Imports WINDAZ4.Controles

Public Class PanelAdicional
    Inherits PanelBase

    Friend Shared DefaultHeigh As Integer = 50
    Friend Shared DefaultWidth As Integer = 570
    Sub New()
        Me.BackColor = Color.Transparent
        Me.Width = DefaultWidth
        Me.Height = DefaultHeigh
        Me.BorderStyle = BorderStyle.Fixed3D

        Dim oLblTipo As Label = NuevoLabel("lblAdicional", "Adicional", 150)
        Dim oComboTipo As ComboBox = NuevoCombo("comboAdicional", 350)
        Dim oBtnEliminar As Button = NuevoBtnEliminar("btnEliminar", 35)

        Dim margen As Int16 = 5

        oLblTipo.Top = 0 + margen
        oComboTipo.Top = oLblTipo.Top
        oBtnEliminar.Top = oLblTipo.Top

        oLblTipo.Left = 0 + margen
        oComboTipo.Left = oLblTipo.Right
        ' Right-aligns the button within the panel width, leaving two margins of space; with a
        ' 35-pixel button that is 570 - 35 - 10 = 525.
        oBtnEliminar.Left = DefaultWidth - oBtnEliminar.Width - margen * 2

        AddHandler oBtnEliminar.Click, AddressOf Delete

        Funciones.LlenarCombo(oComboTipo, frmPrincipal.oGan.TraerTipoAdicional(Nothing), "A_ADICIONAL", "A_ADICIONAL_COD", True, "Seleccionar", "0")

        Me.Controls.Add(oLblTipo)
        Me.Controls.Add(oComboTipo)
        Me.Controls.Add(oBtnEliminar)

    End Sub


    Public Shared Function MaxAdicionales() As Int16
        ' Runs the query again on each call; converting the row count to Int16 throws an
        ' OverflowException above 32767 rows.
        Return frmPrincipal.oGan.TraerTipoAdicional(Nothing).Rows.Count
    End Function

    Public Overrides Sub SoloLectura()
        Me.Controls.Remove(Me.Controls("btnEliminar"))
        Me.Enabled = False
    End Sub

    Public Overrides Function Completo() As Boolean
        Return True
    End Function

End Class
