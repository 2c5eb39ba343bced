' Builds a fixed-size adjustment panel with stacked rows for CUIT, adjustment type, three text
' fields and an amount, plus a delete button. The type combo is bound straight to
' frmPrincipal.oGan.TraerTipoAjuste, so that object must be ready before construction. Completo
' decides whether the panel counts as filled in.
Imports WINDAZ4
Imports WINDAZ4.Controles

Public Class PanelAjuste
    Inherits PanelBase


    Friend Shared DefaultHeigh As Integer = 200
    Friend Shared DefaultWidth As Integer = 570
    Dim oMisc As New Miscelaneas

    Sub New()
        Me.BackColor = Color.Transparent
        Me.Width = DefaultWidth
        Me.Height = DefaultHeigh
        Me.BorderStyle = BorderStyle.Fixed3D
        'Creo los controles/Labels
        Dim oLblCuit As Label = NuevoLabel("lblCuit", "CUIT")
        ' The mask limits input to two digits, eight digits and a final digit, separated by
        ' hyphens.
        Dim oTxtCuit As MaskedNumericTextBox = NuevoNumericMaskedTxt("txtCuit", "00-00000000-0", 120)

        Dim olblTipo As Label = NuevoLabel("lblTipo", "Tipo")
        Dim oComboTipo As ComboBox = NuevoCombo("comboTipo", 350)

        Dim oLblDenominacion As Label = NuevoLabel("lblDenominacion", "Denominación")
        Dim oTxtDenominacion As TextBox = NuevoTxt("txtDenominacion", 450)

        Dim oLblDescBasica As Label = NuevoLabel("lblDescBasica", "Desc. Básica")
        Dim oTxtDescBasica As TextBox = NuevoTxt("txtDescBasica", 450)

        Dim oLblDescAdic As Label = NuevoLabel("lblDescAdicional", "Desc. Adic.")
        Dim oTxtDescAdic As TextBox = NuevoTxt("txtDescAdicional", 450)

        Dim oLblMonto As Label = NuevoLabel("lblMonto", "Monto")
        Dim oTxtMonto As NumericTextBox = NuevoNumericTxt("txtMonto", 170, True)

        Dim margen As Int16 = 5

        oLblCuit.Top = 0 + margen
        oTxtCuit.Top = oLblCuit.Top
        ' Each row sits one margin below the row above; with margin 5, if the CUIT label ends at
        ' y=25, the Tipo row starts at 30.
        olblTipo.Top = oLblCuit.Bottom + margen
        oComboTipo.Top = olblTipo.Top
        ' This row is measured from the combo's bottom rather than its label, so a combo taller
        ' than its label pushes every later row down.
        oLblDenominacion.Top = oComboTipo.Bottom + margen
        oTxtDenominacion.Top = oLblDenominacion.Top

        oLblDescBasica.Top = oLblDenominacion.Bottom + margen
        oTxtDescBasica.Top = oLblDescBasica.Top

        oLblDescAdic.Top = oLblDescBasica.Bottom + margen
        oTxtDescAdic.Top = oLblDescAdic.Top

        oLblMonto.Top = oLblDescAdic.Bottom + margen
        oTxtMonto.Top = oLblMonto.Top

        oLblCuit.Left = 0 + margen
        oTxtCuit.Left = oLblCuit.Right + margen
        olblTipo.Left = oLblCuit.Left
        oComboTipo.Left = olblTipo.Right + margen
        oLblDenominacion.Left = oLblCuit.Left
        ' Text and amount fields sit two margins (10 px) right of their labels, while CUIT and
        ' Tipo use one margin.
        oTxtDenominacion.Left = oLblDenominacion.Right + margen * 2

        oLblDescBasica.Left = oLblCuit.Left
        oTxtDescBasica.Left = oLblDescBasica.Right + margen * 2
        oLblDescAdic.Left = oLblCuit.Left
        oTxtDescAdic.Left = oLblDescAdic.Right + margen * 2

        oLblMonto.Left = oLblCuit.Left
        oTxtMonto.Left = oLblMonto.Right + margen * 2


        Dim oBtnEliminar As Button = NuevoBtnEliminar("btnEliminar", 35)
        ' The button goes directly under the amount row, with its right edge flush with the
        ' Denominación box.
        oBtnEliminar.Top = oLblMonto.Bottom
        oBtnEliminar.Left = oTxtDenominacion.Right - oBtnEliminar.Width
        AddHandler oBtnEliminar.Click, AddressOf Delete

        CargarComboTipo(oComboTipo)
        oTxtMonto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        oTxtMonto.MaxLength = 20

        Me.Controls.Add(oLblCuit)
        Me.Controls.Add(oTxtCuit)
        Me.Controls.Add(olblTipo)
        Me.Controls.Add(oComboTipo)
        Me.Controls.Add(oLblDenominacion)
        Me.Controls.Add(oTxtDenominacion)
        Me.Controls.Add(oLblDescBasica)
        Me.Controls.Add(oTxtDescBasica)
        Me.Controls.Add(oLblDescAdic)
        Me.Controls.Add(oTxtDescAdic)
        Me.Controls.Add(oLblMonto)
        Me.Controls.Add(oTxtMonto)
        Me.Controls.Add(oBtnEliminar)
    End Sub

    Private Sub CargarComboTipo(comboTipo As ComboBox)
        ' No "Seleccionar" placeholder is added here, unlike the additional-type combo, so the
        ' combo offers only the table's adjustment types.
        comboTipo.DataSource = frmPrincipal.oGan.TraerTipoAjuste(Nothing)
        comboTipo.ValueMember = "A_AJUSTE"
        comboTipo.DisplayMember = "A_DES"
    End Sub

    Public Overrides Function Completo() As Boolean
        ' Complete only when CUIT and Monto both hold text and ValidarCUIT accepts the CUIT;
        ' AndAlso skips validation if either field is empty. The type and description fields are
        ' not checked.
        Return (Me.Controls("txtCuit").Text.Length > 0) AndAlso _
        (Me.Controls("txtMonto").Text.Length > 0) _
        AndAlso _
        (oMisc.ValidarCUIT(Me.Controls("txtCuit").Text))

    End Function

End Class
