''' <summary>
''' Builds in code a fixed-size panel for one family member: document type and number, surname and
''' first name, relationship, a date, a month range and a percentage, with a remove button. The
''' controls come from the PanelBase factories under the names the inherited Set and Get methods
''' expect. The constructor lays them out in five rows, binds them to their lists and then adds them
''' to Controls. The panel keeps the base SoloLectura, which removes the button and shrinks the
''' panel by its height, and overrides Completo with its own required fields.
''' </summary>
Public Class PanelFamiliar
    Friend Shared DefaultHeigh As Integer = 175
    Friend Shared DefaultWidth As Integer = 570

    Public Sub New()

        ' Add desired initialization code here. if any 
        Me.BackColor = Color.Transparent
        Me.Width = DefaultWidth
        Me.Height = DefaultHeigh
        Me.BorderStyle = BorderStyle.Fixed3D

        'creo los controles

        'Apellido
        Dim lblApellido As Label = NuevoLabel("lblApellido", "Apellido")
        Dim txtApellido As TextBox = NuevoTxt("txtApellido")

        'Nombre
        Dim lblNombre As Label = NuevoLabel("lblNombre", "Nombre")
        Dim txtNombre As TextBox = NuevoTxt("txtNombre")

        'Parentesco
        Dim lblParentesco As Label = NuevoLabel("lblParentesco", "Parentesco")
        Dim comboParentesco As ComboBox = NuevoCombo("comboParentesco")

        'Tipo Doc
        Dim lblTipoDoc As Label = NuevoLabel("lblTipoDoc", "Tipo Doc.")
        Dim comboTipoDoc As ComboBox = NuevoCombo("comboTipoDoc")

        'Nro Doc
        Dim lblNroDoc As Label = NuevoLabel("lblNroDoc", "Documento")
        ' The document number uses a NumericTextBox held in a TextBox variable and built with
        ' WithComma False; MaxLength later caps it at 11 characters.
        Dim txtNroDoc As TextBox = NuevoNumericTxt("txtNroDoc",, False)

        'Fecha
        Dim lblFechaDesde As Label = NuevoLabel("lblFechaDesde", "Fecha")
        Dim dtpFecha As DateTimePicker = NuevoDatePicker("dtpFecha")

        'Mes Desde
        Dim lblMesDesde As Label = NuevoLabel("lblMesDesde", "Mes Desde")
        Dim comboDesde As ComboBox = NuevoCombo("comboDesde")

        'Mes Hasta
        Dim lblMesHasta As Label = NuevoLabel("lblMesHasta", "Mes Hasta")
        Dim comboHasta As ComboBox = NuevoCombo("comboHasta")

        'Porcentaje de deduccion
        Dim lblPorcentaje As Label = NuevoLabel("lblPorcentaje", "Porcentaje")
        Dim txtPorcentaje As WINDAZ4.Controles.NumericTextBox = NuevoNumericTxt("txtPorcentaje",, False)

        'boton de eliminar
        Dim btnEliminar As Button = NuevoBtnEliminar("btnEliminar")

        'posicion y comportamiento
        Dim margen As Integer = 5
        'Tipo Doc
        lblTipoDoc.Top = 0 + margen
        comboTipoDoc.Top = lblTipoDoc.Top
        'Nro Doc
        lblNroDoc.Top = lblTipoDoc.Top
        ' Rows are Tipo Doc with Documento, Apellido with Nombre, Parentesco with Fecha, and Mes
        ' Desde with Mes Hasta, with Porcentaje last and alone. Each row starts at the previous
        ' row's label Bottom plus margen.
        txtNroDoc.Top = lblTipoDoc.Top

        'Apellido
        lblApellido.Top = lblTipoDoc.Bottom + margen
        txtApellido.Top = lblApellido.Top
        'Nombre
        lblNombre.Top = lblApellido.Top
        txtNombre.Top = lblNombre.Top

        'Parentesco
        lblParentesco.Top = lblApellido.Bottom + margen
        comboParentesco.Top = lblParentesco.Top
        'Fecha
        lblFechaDesde.Top = lblParentesco.Top
        dtpFecha.Top = lblFechaDesde.Top

        'Mes Desde
        lblMesDesde.Top = lblParentesco.Bottom + margen
        comboDesde.Top = lblMesDesde.Top
        'Mes Hasta
        lblMesHasta.Top = lblMesDesde.Top
        comboHasta.Top = lblMesHasta.Top

        'Porcentaje
        lblPorcentaje.Top = lblMesHasta.Bottom + margen
        txtPorcentaje.Top = lblPorcentaje.Top

        'Tipo Doc
        lblTipoDoc.Left = 0 + margen
        comboTipoDoc.Left = lblTipoDoc.Right + margen
        'Nro Doc
        lblNroDoc.Left = comboTipoDoc.Right + margen
        txtNroDoc.Left = lblNroDoc.Right + margen
        'Apellido
        lblApellido.Left = lblTipoDoc.Left
        txtApellido.Left = lblApellido.Right + margen
        'Nombre
        lblNombre.Left = txtApellido.Right + margen
        txtNombre.Left = lblNombre.Right + margen
        'Parentesco
        lblParentesco.Left = lblTipoDoc.Left
        comboParentesco.Left = lblParentesco.Right + margen
        lblFechaDesde.Left = comboParentesco.Right + margen
        dtpFecha.Left = lblFechaDesde.Right + margen
        'Mes Desde
        lblMesDesde.Left = lblTipoDoc.Left
        comboDesde.Left = lblMesDesde.Right + margen
        'Mes Hasta
        lblMesHasta.Left = comboDesde.Right + margen
        comboHasta.Left = lblMesHasta.Right + margen
        'Porcentaje
        lblPorcentaje.Left = lblTipoDoc.Left
        txtPorcentaje.Left = lblPorcentaje.Right + margen
        'Boton eliminar
        btnEliminar.Top = comboHasta.Bottom + margen
        btnEliminar.Left = comboHasta.Right - btnEliminar.Width

        'manejadores de eventos
        AddHandler btnEliminar.Click, AddressOf Delete

        'opciones
        txtApellido.MaxLength = 50
        txtNombre.MaxLength = 50
        txtNroDoc.MaxLength = 11
        ' Three characters allow a percentage of up to three digits, such as 100.
        txtPorcentaje.MaxLength = 3


        'cargando combos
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

        comboDesde.DataSource = dt
        comboDesde.ValueMember = "Value"
        comboDesde.DisplayMember = "Mes"

        ' Hasta gets its own copy of the month table, so the two combos do not share one DataTable
        ' and each keeps its own selection.
        comboHasta.DataSource = dt.Copy()
        comboHasta.ValueMember = "Value"
        comboHasta.DisplayMember = "Mes"

        comboTipoDoc.DataSource = frmPrincipal.oGan.TraerTipoDoc()
        comboTipoDoc.DisplayMember = "T_DES"
        comboTipoDoc.ValueMember = "T_TIPO_DOC"


        comboParentesco.DataSource = frmPrincipal.oGan.TraerParentescos()
        comboParentesco.DisplayMember = "P_DES"
        comboParentesco.ValueMember = "P_PARENTESCO"
        ' The open list is twice the combo's width, 340 pixels with the default 170, so longer
        ' descriptions show while the closed combo keeps its size.
        comboParentesco.DropDownWidth = comboParentesco.Width * 2


        'agrego los controles
        Me.Controls.Add(lblTipoDoc)
        Me.Controls.Add(comboTipoDoc)
        Me.Controls.Add(lblNroDoc)
        Me.Controls.Add(txtNroDoc)
        Me.Controls.Add(lblApellido)
        Me.Controls.Add(txtApellido)
        Me.Controls.Add(lblNombre)
        Me.Controls.Add(txtNombre)
        Me.Controls.Add(lblParentesco)
        Me.Controls.Add(comboParentesco)
        Me.Controls.Add(lblFechaDesde)
        Me.Controls.Add(dtpFecha)
        Me.Controls.Add(lblMesDesde)
        Me.Controls.Add(comboDesde)
        Me.Controls.Add(lblMesHasta)
        Me.Controls.Add(comboHasta)
        Me.Controls.Add(lblPorcentaje)
        Me.Controls.Add(txtPorcentaje)

        Me.Controls.Add(btnEliminar)

    End Sub

    Public Overrides Function Completo() As Boolean
        ' Requires both names, a document number, a document type and a relationship above zero,
        ' and a percentage. An empty combo selection gives Nothing, which compares as 0 and fails.
        ' The date and the months are not checked.
        Return Me.Controls("txtNombre").Text.Length > 0 AndAlso
                    Me.Controls("txtApellido").Text.Length > 0 AndAlso
                    Me.Controls("txtNroDoc").Text.Length > 0 AndAlso
                    DirectCast(Me.Controls("comboTipoDoc"), ComboBox).SelectedValue > 0 AndAlso
                    DirectCast(Me.Controls("comboParentesco"), ComboBox).SelectedValue > 0 AndAlso
                      Me.Controls("txtPorcentaje").Text.Length > 0
    End Function

End Class
