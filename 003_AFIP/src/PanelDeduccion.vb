''' <summary>
''' Builds in code a fixed-size panel for entering one deduction: document type and number,
''' deduction type, month, denomination, two descriptions and an amount, plus a remove button. Each
''' input comes from the PanelBase factories with the name the inherited Set and Get methods look
''' up. The constructor positions the inputs row by row, binds them to their lists where needed, and
''' only then adds them to Controls. Completo decides whether the entry is usable, and SoloLectura
''' locks it for display.
''' </summary>
Public Class PanelDeduccion

    ''' <summary>
    ''' Friend Shared, so other code can read the default size without an instance; the constructor
    ''' applies both values.
    ''' </summary>
    Friend Shared DefaultHeigh As Integer = 200
    Friend Shared DefaultWidth As Integer = 570

    Public Sub New()

        ' Add desired initialization code here. if any 
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Width = DefaultWidth
        Me.Height = DefaultHeigh
        Me.BorderStyle = BorderStyle.Fixed3D

        'creo los controles
        'Tipo Doc
        Dim lblTipoDoc As Label = NuevoLabel("lblTipoDoc", "Tipo Doc.")
        Dim comboTipoDoc As ComboBox = NuevoCombo("comboTipoDoc")

        'Nro Doc
        Dim lblNroDoc As Label = NuevoLabel("lblNroDoc", "Documento")
        Dim txtNroDoc As TextBox = NuevoTxt("txtNroDoc")

        'Tipo
        Dim lblTipo As Label = NuevoLabel("lblTipo", "Tipo")
        Dim comboTipo As ComboBox = NuevoCombo("comboTipo", 350)

        'Mes:
        Dim lblMes As Label = NuevoLabel("lblMes", "Mes:")
        Dim comboMes As ComboBox = NuevoCombo("comboMes")

        'Denominacion
        Dim lblDenominacion As Label = NuevoLabel("lblDenominacion", "Denominación")
        Dim txtDenominacion As TextBox = NuevoTxt("txtDenominacion", 450)

        'Desc Basica
        Dim lblDescBasica As Label = NuevoLabel("lblDescBasica", "Desc. Básica")
        Dim txtDescBasica As TextBox = NuevoTxt("txtDescBasica", 450)

        'Desc Adicional
        Dim lblDescAdicional As Label = NuevoLabel("lblDescAdicional", "Desc. Adic.")
        Dim txtDescAdicional As TextBox = NuevoTxt("txtDescAdicional", 450)

        'Monto
        Dim lblMonto As Label = NuevoLabel("lblMonto", "Monto")
        Dim txtMonto As WINDAZ4.Controles.NumericTextBox = NuevoNumericTxt("txtMonto", , True)

        'posicion y comportamiento
        Dim margen As Short = 5
        'Tipo Doc
        lblTipoDoc.Top = 0 + margen
        ' Rows stack by placing each label at the previous label's Bottom plus margen, and each
        ' input takes its label's Top; Tipo Doc and Documento share the first row.
        comboTipoDoc.Top = lblTipoDoc.Top
        'Nro Doc
        lblNroDoc.Top = lblTipoDoc.Top
        txtNroDoc.Top = lblNroDoc.Top
        'Tipo
        lblTipo.Top = lblTipoDoc.Bottom + margen
        comboTipo.Top = lblTipo.Top
        'Mes
        lblMes.Top = lblTipo.Bottom + margen
        comboMes.Top = lblMes.Top
        'Denominacion
        lblDenominacion.Top = lblMes.Bottom + margen
        txtDenominacion.Top = lblDenominacion.Top
        'Desc Basica
        lblDescBasica.Top = lblDenominacion.Bottom + margen
        txtDescBasica.Top = lblDescBasica.Top
        'Desc Adicional
        lblDescAdicional.Top = lblDescBasica.Bottom + margen
        txtDescAdicional.Top = lblDescAdicional.Top
        'Monto
        lblMonto.Top = lblDescAdicional.Bottom + margen
        txtMonto.Top = lblMonto.Top

        'Tipo Doc
        lblTipoDoc.Left = 0 + margen
        ' Left positions chain from the Right of the preceding control, and every row starts at
        ' lblTipoDoc.Left. The wide text boxes and the amount sit twice the margin after their
        ' label.
        comboTipoDoc.Left = lblTipoDoc.Right + margen
        'Nro Doc
        lblNroDoc.Left = comboTipoDoc.Right + margen
        txtNroDoc.Left = lblNroDoc.Right + margen
        'Tipo
        lblTipo.Left = lblTipoDoc.Left
        comboTipo.Left = lblTipo.Right + margen
        'Mes
        lblMes.Left = lblTipoDoc.Left
        comboMes.Left = lblMes.Right + margen
        'Denominacion
        lblDenominacion.Left = lblTipoDoc.Left
        txtDenominacion.Left = lblDenominacion.Right + (margen * 2)
        'Desc Basica
        lblDescBasica.Left = lblTipoDoc.Left
        txtDescBasica.Left = lblDescBasica.Right + (margen * 2)
        'Desc Adicional
        lblDescAdicional.Left = lblTipoDoc.Left
        txtDescAdicional.Left = lblDescAdicional.Right + (margen * 2)
        'Monto
        lblMonto.Left = lblTipoDoc.Left
        txtMonto.Left = lblMonto.Right + (margen * 2)

        'boton de eliminar
        Dim btnEliminar As Button = NuevoBtnEliminar("btnEliminar")
        btnEliminar.Top = lblMonto.Top
        ' The button's right edge lines up with txtNroDoc's right edge, on the Monto row; with the
        ' default width of 35, Left is txtNroDoc.Right minus 35.
        btnEliminar.Left = txtNroDoc.Right - btnEliminar.Width

        'manejadores de eventos
        AddHandler btnEliminar.Click, AddressOf Delete

        'cargando combos
        comboTipoDoc.DataSource = frmPrincipal.oGan.TraerTipoDoc()
        ' These name columns of the table TraerTipoDoc returns; the T_TIPO_DOC value is what
        ' SetTipoDoc and GetTipoDoc exchange.
        comboTipoDoc.DisplayMember = "T_DES"
        comboTipoDoc.ValueMember = "T_TIPO_DOC"

        ' Local month list with values 1 to 12; the Value column is Int16, the same type SetMes
        ' and GetMes pass as Short.
        Dim dt As New DataTable
        dt.Columns.Add("Mes", Type.GetType("System.String"))
        dt.Columns.Add("Value", Type.GetType("System.Int16"))
        dt.Rows.Add("Enero", 1)
        dt.Rows.Add("Febrero", 2)
        dt.Rows.Add("Marzo", 3)
        dt.Rows.Add("Abril", 4)
        dt.Rows.Add("Mayo", 5)
        dt.Rows.Add("Junio", 6)
        dt.Rows.Add("Julio", 7)
        dt.Rows.Add("Agosto", 8)
        dt.Rows.Add("Septiembre", 9)
        dt.Rows.Add("Octubre", 10)
        dt.Rows.Add("Noviembre", 11)
        dt.Rows.Add("Diciembre", 12)

        comboMes.DataSource = dt
        comboMes.ValueMember = "Value"
        comboMes.DisplayMember = "Mes"

        CargarComboTipo(comboTipo)

        'opciones
        txtMonto.TextAlign = HorizontalAlignment.Right
        txtMonto.MaxLength = 20


        'agrego los controles
        Me.Controls.Add(lblTipoDoc)
        ' Controls are added only after all have been named, placed and bound; from here on the
        ' inherited lookups by name find them.
        Me.Controls.Add(comboTipoDoc)
        Me.Controls.Add(lblNroDoc)
        Me.Controls.Add(txtNroDoc)
        Me.Controls.Add(lblTipo)
        Me.Controls.Add(comboTipo)
        Me.Controls.Add(lblMes)
        Me.Controls.Add(comboMes)
        Me.Controls.Add(lblDenominacion)
        Me.Controls.Add(txtDenominacion)
        Me.Controls.Add(lblDescBasica)
        Me.Controls.Add(txtDescBasica)
        Me.Controls.Add(lblDescAdicional)
        Me.Controls.Add(txtDescAdicional)
        Me.Controls.Add(lblMonto)
        Me.Controls.Add(txtMonto)

        Me.Controls.Add(btnEliminar)

    End Sub

    Public Overrides Sub SoloLectura()
        ' Unlike the base version, this does not shrink the panel, because the button sits on the
        ' Monto row beside other inputs and removing it frees no height.
        Me.Controls.Remove(Me.Controls("btnEliminar"))
        Me.Enabled = False
    End Sub

    Public Overrides Function Completo() As Boolean
        ' Requires a document number, a denomination, an amount and a deduction type above zero.
        ' An empty type selection gives Nothing, which compares as 0 and fails. Tipo Doc and Mes
        ' are not checked here.
        Return Me.Controls("txtNroDoc").Text.Length > 0 AndAlso
                   Me.Controls("txtDenominacion").Text.Length > 0 AndAlso
                   Me.Controls("txtMonto").Text.Length > 0 AndAlso DirectCast(Me.Controls("comboTipo"), ComboBox).SelectedValue > 0
    End Function

    Private Sub CargarComboTipo(comboTipo As ComboBox)
        ' D_DEDUCCION and D_DES are columns of the table TraerTipoDeduccion returns; SetTipo and
        ' GetTipo exchange the D_DEDUCCION value.
        comboTipo.DataSource = frmPrincipal.oGan.TraerTipoDeduccion()
        comboTipo.ValueMember = "D_DEDUCCION"
        comboTipo.DisplayMember = "D_DES"
    End Sub

End Class
