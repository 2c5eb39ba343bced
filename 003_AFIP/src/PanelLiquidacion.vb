' Builds a fixed-size bordered panel for one employer entry. The top row holds the employer CUIT
' and name, below it a column of twelve amount fields, and a delete button sits on the last row.
' Completo reports the entry complete only when both employer fields are filled and the CUIT
' passes oMisc.ValidarCUIT; the amounts are never checked. SoloLectura locks the panel for
' viewing. Completo and SoloLectura look the controls up by name string in Me.Controls, so those
' strings must match the names given when the controls are created here.
Imports WINDAZ4.Controles

Public Class PanelLiquidacion
    Inherits PanelBase

    ''' <summary>
    ''' Used only by Completo, to check the CUIT.
    ''' </summary>
    Private oMisc As New WINDAZ4.Miscelaneas

    ''' <summary>
    ''' Read by the constructor, so changing these shared values only affects panels created
    ''' afterwards.
    ''' </summary>
    Friend Shared DefaultHeigh As Integer = 320
    Friend Shared DefaultWidth As Integer = 570

    Public Sub New()

        Me.BackColor = System.Drawing.Color.Transparent
        Me.Width = DefaultWidth
        Me.Height = DefaultHeigh

        Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D

        ' First row: the CUIT field uses an 11-digit mask and is 120 wide, and the name field is
        ' 220 wide.
        Dim lblCuitEmpleador As Label = NuevoLabel("lblCuitEmpleador", "CUIT Empl:")
        Dim txtCuitEmpleador As MaskedNumericTextBox = NuevoNumericMaskedTxt("txtCuitEmpleador", "00-00000000-0", 120)
        Dim lblNombreEmpleador As Label = NuevoLabel("lblNombreEmpleador", "Nom. Empl:")
        Dim txtNombreEmpleador As TextBox = NuevoTxt("txtNombreEmpleador", 220)


        ' Every amount row uses a label 180 wide and a field 250 wide, so the value fields line up
        ' in one column.
        Dim lblSueldoBrutoPercibido As Label = NuevoLabel("lblSueldoBrutoPercibido", "Bruto Percibido:", 180)
        Dim txtSueldoBrutoPercibido As NumericTextBox = NuevoNumericTxt("txtSueldoBrutoPercibido", 250, True)
        Dim lblSueldoBrutoDevengado As Label = NuevoLabel("lblSueldoBrutoDevengado", "Bruto Devengado:", 180)
        Dim txtSueldoBrutoDevengado As NumericTextBox = NuevoNumericTxt("txtSueldoBrutoDevengado", 250, True)
        Dim lblVacBruto As Label = NuevoLabel("lblVacBruto", "Vac. Bruto:", 180)
        Dim txtVacBruto As NumericTextBox = NuevoNumericTxt("txtVacBruto", 250, True)
        Dim lblSacBruto As Label = NuevoLabel("lblSacBruto", "SAC Bruto:", 180)
        Dim txtSacBruto As NumericTextBox = NuevoNumericTxt("txtSacBruto", 250, True)
        Dim lblDifBruto As Label = NuevoLabel("lblDifBruto", "Dif. Bruto:", 180)
        Dim txtDifBruto As NumericTextBox = NuevoNumericTxt("txtDifBruto", 250, True)
        Dim lblIngNoRemunerativo As Label = NuevoLabel("lblIngNoRemunerativo", "Ing. No Remu:", 180)
        Dim txtIngNoRemunerativo As NumericTextBox = NuevoNumericTxt("txtIngNoRemunerativo", 250, True)
        Dim lblIngViatico As Label = NuevoLabel("lblIngViatico", "Ing. Viático:", 180)
        Dim txtIngViatico As NumericTextBox = NuevoNumericTxt("txtIngViatico", 250, True)
        Dim lblIngExento As Label = NuevoLabel("lblIngExento", "Ing. Exento:", 180)
        Dim txtIngExento As NumericTextBox = NuevoNumericTxt("txtIngExento", 250, True)
        Dim lblDedObraSoc As Label = NuevoLabel("lblDedObraSoc", "Ded. Obra Soc:", 180)
        Dim txtDedObraSoc As NumericTextBox = NuevoNumericTxt("txtDedObraSoc", 250, True)
        Dim lblDedSegSoc As Label = NuevoLabel("lblDedSegSoc", "Ded. Seg. Soc:", 180)
        Dim txtDedSegSoc As NumericTextBox = NuevoNumericTxt("txtDedSegSoc", 250, True)
        Dim lblDedSindicato As Label = NuevoLabel("lblDedSindicato", "Ded. Sindicato:", 180)
        Dim txtDedSindicato As NumericTextBox = NuevoNumericTxt("txtDedSindicato", 250, True)
        Dim lblRetGanancia As Label = NuevoLabel("lblRetGanancia", "Ret. Ganancia:", 180)
        Dim txtRetGanancia As NumericTextBox = NuevoNumericTxt("txtRetGanancia", 250, True)


        ' The button is 35 wide; it is placed on the last amount row further down.
        Dim btnEliminar As Button = NuevoBtnEliminar("btnEliminar", 35)

        ' Gap in pixels used between the first two rows and between neighbours in a row.
        Dim margen As Short = 5

        ' ACOMODAR

        ' Arriba -----------------------
        lblCuitEmpleador.Top = 0 + margen
        ' The whole top row shares one Top, so the four controls sit on a single line.
        txtCuitEmpleador.Top = lblCuitEmpleador.Top
        lblNombreEmpleador.Top = lblCuitEmpleador.Top
        txtNombreEmpleador.Top = lblNombreEmpleador.Top

        ' Only the first amount row gets a margen gap. Each later row starts at the previous
        ' label's Bottom with no gap, so the rows are as tall as the labels. For example, 20-pixel
        ' labels put the rows at 30, 50, 70 and so on. Thirteen label heights plus the two gaps
        ' must fit inside DefaultHeigh or the last rows are clipped.
        lblSueldoBrutoPercibido.Top = lblCuitEmpleador.Bottom + margen
        txtSueldoBrutoPercibido.Top = lblSueldoBrutoPercibido.Top
        lblSueldoBrutoDevengado.Top = lblSueldoBrutoPercibido.Bottom
        txtSueldoBrutoDevengado.Top = lblSueldoBrutoDevengado.Top
        lblVacBruto.Top = lblSueldoBrutoDevengado.Bottom
        txtVacBruto.Top = lblVacBruto.Top
        lblSacBruto.Top = lblVacBruto.Bottom
        txtSacBruto.Top = lblSacBruto.Top
        lblDifBruto.Top = lblSacBruto.Bottom
        txtDifBruto.Top = lblDifBruto.Top
        lblIngNoRemunerativo.Top = lblDifBruto.Bottom
        txtIngNoRemunerativo.Top = lblIngNoRemunerativo.Top
        lblIngViatico.Top = lblIngNoRemunerativo.Bottom
        txtIngViatico.Top = lblIngViatico.Top
        lblIngExento.Top = lblIngViatico.Bottom
        txtIngExento.Top = lblIngExento.Top
        lblDedObraSoc.Top = lblIngExento.Bottom
        txtDedObraSoc.Top = lblDedObraSoc.Top
        lblDedSegSoc.Top = lblDedObraSoc.Bottom
        txtDedSegSoc.Top = lblDedSegSoc.Top
        lblDedSindicato.Top = lblDedSegSoc.Bottom
        txtDedSindicato.Top = lblDedSindicato.Top
        lblRetGanancia.Top = lblDedSindicato.Bottom
        txtRetGanancia.Top = lblRetGanancia.Top

        ' Izquierda -----------------------
        lblCuitEmpleador.Left = 0 + margen
        ' Each Left is read from the Right of a control placed just before it, so these lines must
        ' run in this order. Right depends on a Left that has already been set.
        txtCuitEmpleador.Left = lblCuitEmpleador.Right + margen
        lblNombreEmpleador.Left = txtCuitEmpleador.Right + margen
        txtNombreEmpleador.Left = lblNombreEmpleador.Right + margen

        ' All amount labels take the first label's Left, so the label column and the field column
        ' stay aligned down the panel.
        lblSueldoBrutoPercibido.Left = lblCuitEmpleador.Left
        txtSueldoBrutoPercibido.Left = lblSueldoBrutoPercibido.Right + margen
        lblSueldoBrutoDevengado.Left = lblCuitEmpleador.Left
        txtSueldoBrutoDevengado.Left = lblSueldoBrutoDevengado.Right + margen
        lblVacBruto.Left = lblCuitEmpleador.Left
        txtVacBruto.Left = lblVacBruto.Right + margen
        lblSacBruto.Left = lblCuitEmpleador.Left
        txtSacBruto.Left = lblSacBruto.Right + margen
        lblDifBruto.Left = lblCuitEmpleador.Left
        txtDifBruto.Left = lblDifBruto.Right + margen
        lblIngNoRemunerativo.Left = lblCuitEmpleador.Left
        txtIngNoRemunerativo.Left = lblIngNoRemunerativo.Right + margen
        lblIngViatico.Left = lblCuitEmpleador.Left
        txtIngViatico.Left = lblIngViatico.Right + margen
        lblIngExento.Left = lblCuitEmpleador.Left
        txtIngExento.Left = lblIngExento.Right + margen
        lblDedObraSoc.Left = lblCuitEmpleador.Left
        txtDedObraSoc.Left = lblDedObraSoc.Right + margen
        lblDedSegSoc.Left = lblCuitEmpleador.Left
        txtDedSegSoc.Left = lblDedSegSoc.Right + margen
        lblDedSindicato.Left = lblCuitEmpleador.Left
        txtDedSindicato.Left = lblDedSindicato.Right + margen
        lblRetGanancia.Left = lblCuitEmpleador.Left
        txtRetGanancia.Left = lblRetGanancia.Right + margen

        ' The button's right edge lines up with the name field's right edge, which needs
        ' txtNombreEmpleador.Left from the earlier horizontal pass.
        btnEliminar.Top = txtRetGanancia.Top
        btnEliminar.Left = txtNombreEmpleador.Right - btnEliminar.Width

        ' Clicking the button runs the inherited Delete with the button's event arguments.
        AddHandler btnEliminar.Click, AddressOf Me.Delete
        'cuil = 11 digitos
        txtCuitEmpleador.MaxLength = 11

        ' The controls become children only here. Completo and SoloLectura find them through
        ' Me.Controls, so a control left out would make its Item lookup return Nothing.
        Me.Controls.Add(lblCuitEmpleador)
        Me.Controls.Add(txtCuitEmpleador)
        Me.Controls.Add(lblNombreEmpleador)
        Me.Controls.Add(txtNombreEmpleador)
        Me.Controls.Add(lblSueldoBrutoPercibido)
        Me.Controls.Add(txtSueldoBrutoPercibido)
        Me.Controls.Add(lblSueldoBrutoDevengado)
        Me.Controls.Add(txtSueldoBrutoDevengado)
        Me.Controls.Add(lblVacBruto)
        Me.Controls.Add(txtVacBruto)
        Me.Controls.Add(lblSacBruto)
        Me.Controls.Add(txtSacBruto)
        Me.Controls.Add(lblDifBruto)
        Me.Controls.Add(txtDifBruto)
        Me.Controls.Add(lblIngNoRemunerativo)
        Me.Controls.Add(txtIngNoRemunerativo)
        Me.Controls.Add(lblIngViatico)
        Me.Controls.Add(txtIngViatico)
        Me.Controls.Add(lblIngExento)
        Me.Controls.Add(txtIngExento)
        Me.Controls.Add(lblDedObraSoc)
        Me.Controls.Add(txtDedObraSoc)
        Me.Controls.Add(lblDedSegSoc)
        Me.Controls.Add(txtDedSegSoc)
        Me.Controls.Add(lblDedSindicato)
        Me.Controls.Add(txtDedSindicato)
        Me.Controls.Add(lblRetGanancia)
        Me.Controls.Add(txtRetGanancia)

        ' The button is added last, so it is the last child in Me.Controls.
        Me.Controls.Add(btnEliminar)

    End Sub

    ''' <summary>
    ''' AndAlso stops at the first false test, so ValidarCUIT is only called once both fields hold
    ''' text. For example, an empty name returns False without validating the CUIT.
    ''' </summary>
    Public Overrides Function Completo() As Boolean
        Return Me.Controls.Item("txtCuitEmpleador").Text.Length > 0 _
           AndAlso Me.Controls.Item("txtNombreEmpleador").Text.Length > 0 _
           AndAlso oMisc.ValidarCUIT(Me.Controls.Item("txtCuitEmpleador").Text)
    End Function

    ''' <summary>
    ''' The delete button is removed outright rather than only greyed out. Disabling the panel then
    ''' disables every remaining child field.
    ''' </summary>
    Public Overrides Sub SoloLectura()
        Me.Controls.Remove(Me.Controls.Item("btnEliminar"))
        Me.Enabled = False
    End Sub

End Class
