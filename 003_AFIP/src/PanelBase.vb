''' <summary>
''' Common base for the form panels. It builds consistently styled labels, text boxes, combos, date
''' pickers and a remove button, and it reads and writes field values by finding child controls by
''' name. Derived panels create their children through the Nuevo factories and add them to Controls.
''' Each child gets the exact name that the Set and Get methods look up. A Set or Get for a name the
''' panel never added finds no control. Combo values pass through SelectedValue, so the combos must
''' be bound with a ValueMember. Completo reports whether the panel is filled, and SoloLectura
''' freezes it for display.
''' </summary>
Public MustInherit Class PanelBase

    ''' <summary>
    ''' This has the Click handler signature so it can be wired straight to a remove button. It
    ''' takes the panel out of its parent's Controls, so the panel must already be hosted in a
    ''' parent, and then disposes it.
    ''' </summary>
    Friend Sub Delete(sender As Object, e As EventArgs)
        Me.Parent.Controls.Remove(Me)
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Each derived panel reports here whether its required fields are filled; the shown
    ''' implementations test text lengths and require combo values greater than zero.
    ''' </summary>
    Public MustOverride Function Completo() As Boolean

    ''' <summary>
    ''' Shrinks the panel by the remove button's height before removing the button, so the space the
    ''' button took goes away. The panel must contain a control named btnEliminar, since both lines
    ''' look it up by that name. Setting Enabled to False then disables every child control at once.
    ''' </summary>
    Public Overridable Sub SoloLectura()
        Me.Height = Me.Height - Me.Controls("btnEliminar").Height

        Me.Controls.Remove(Me.Controls("btnEliminar"))
        Me.Enabled = False
    End Sub

    ''' <summary>
    ''' Parses with the current culture's number format; empty or unparsable text such as "abc"
    ''' gives 0 instead of an exception, so the amount getters below never throw on a blank field.
    ''' </summary>
    Private Function GetDecimal(ByVal s As String) As Decimal
        Dim d As Decimal
        If Not Decimal.TryParse(s, d) Then
            d = 0
        End If
        Return d
    End Function

    ''' <summary>
    ''' Auto-sized label: its width follows its text, so the layout code places the next control
    ''' from this label's Right edge.
    ''' </summary>
    Friend Function NuevoLabel(Name As String, Text As String) As Label
        Dim lbl As New Label
        lbl.Font = New System.Drawing.Font("Verdana", 10)
        lbl.Text = Text
        lbl.BackColor = Color.Transparent
        lbl.AutoSize = True
        lbl.Name = Name
        Return lbl
    End Function

    ''' <summary>
    ''' Fixed-width variant: the text is right-aligned inside the given width, so labels given the
    ''' same width line up their text on the right.
    ''' </summary>
    Friend Function NuevoLabel(Name As String, Text As String, Width As Short) As Label
        Dim lbl As New Label
        lbl.Font = New System.Drawing.Font("Verdana", 10)
        lbl.Text = Text
        lbl.BackColor = Color.Transparent
        lbl.AutoSize = False
        lbl.Width = Width
        lbl.TextAlign = ContentAlignment.MiddleRight
        lbl.Name = Name
        Return lbl
    End Function

    ''' <summary>
    ''' Plain text box; the name given here must be the one the Set and Get methods use.
    ''' </summary>
    Friend Function NuevoTxt(Name As String, Optional Width As Short = 170) As TextBox
        Dim txt As New TextBox
        txt.Font = New System.Drawing.Font("Verdana", 9)
        txt.Width = Width
        txt.Name = Name

        Return txt
    End Function

    ''' <summary>
    ''' Same styling as NuevoTxt, but builds a NumericTextBox and passes WithComma to its
    ''' constructor.
    ''' </summary>
    Friend Function NuevoNumericTxt(Name As String, Optional Width As Short = 170, Optional WithComma As Boolean = False) As WINDAZ4.Controles.NumericTextBox
        Dim txt As New WINDAZ4.Controles.NumericTextBox(WithComma)
        txt.Font = New System.Drawing.Font("Verdana", 9)
        txt.Width = Width
        txt.Name = Name

        Return txt
    End Function

    Friend Function NuevoNumericMaskedTxt(Name As String, Mask As String, Optional Width As Short = 170) As WINDAZ4.Controles.MaskedNumericTextBox
        Dim txt As New WINDAZ4.Controles.MaskedNumericTextBox(Mask)
        txt.Font = New System.Drawing.Font("Verdana", 9)
        txt.Width = Width
        txt.Mask = Mask
        ' With ExcludePromptAndLiterals, Text returns only the characters typed, without the
        ' mask's literal or prompt characters, so getters reading Text receive the bare input.
        txt.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
        txt.Name = Name

        Return txt
    End Function

    ''' <summary>
    ''' Image-only button with an empty caption; the derived panels name it btnEliminar and wire its
    ''' Click to Delete, and SoloLectura finds it by that name.
    ''' </summary>
    Friend Function NuevoBtnEliminar(Name As String, Optional Width As Short = 35) As Button
        Dim btn As New Button
        btn.Font = New System.Drawing.Font("Verdana", 7)
        btn.UseVisualStyleBackColor = True
        btn.Width = Width
        btn.Text = ""
        btn.Image = My.Resources.cancelar_chica
        btn.Name = Name

        Return btn
    End Function

    Friend Function NuevoCombo(name As String, Optional Width As Short = 170) As ComboBox
        Dim combo As New ComboBox
        ' DropDownList lets the user pick only an existing item, so SelectedValue is either a
        ' value from the bound list or nothing.
        combo.DropDownStyle = ComboBoxStyle.DropDownList
        combo.Width = Width
        combo.Name = name
        ' Each combo gets its own BindingContext, so two combos bound to the same data source keep
        ' independent current positions instead of moving together.
        combo.BindingContext = New BindingContext

        Return combo
    End Function

    Friend Function NuevoDatePicker(name As String, Optional Width As Short = 170) As DateTimePicker
        Dim dtp As New DateTimePicker
        dtp.Format = DateTimePickerFormat.Short
        dtp.Width = Width
        dtp.Name = name

        Return dtp
    End Function

#Region "Set"
    Public Sub SetTipoDoc(Tipo As Short)
        Dim combo As ComboBox = Me.Controls("comboTipoDoc")
        ' CreateControl builds the combo now, even before the panel is shown, so its bound list
        ' exists when SelectedValue is assigned; every combo setter below repeats this pattern.
        combo.CreateControl()
        combo.SelectedValue = Tipo
    End Sub

    Public Sub SetDocumento(Documento As String)
        Me.Controls("txtNroDoc").Text = Documento
    End Sub

    Public Sub SetApellido(Apellido As String)
        Me.Controls("txtApellido").Text = Apellido
    End Sub

    Public Sub SetNombre(Nombre As String)
        Me.Controls("txtNombre").Text = Nombre
    End Sub

    Public Sub SetParentesco(Parentesco As Short)
        Dim combo As ComboBox = Me.Controls("comboParentesco")
        combo.CreateControl()
        combo.SelectedValue = Parentesco
    End Sub

    Public Sub SetFecha(Fecha As Date)
        Dim dtp As DateTimePicker = Me.Controls("dtpFecha")
        dtp.Value = Fecha
    End Sub

    Public Sub SetMes(Mes As Short)
        Dim combo As ComboBox = Me.Controls("comboMes")
        combo.CreateControl()
        combo.SelectedValue = Mes
    End Sub

    Public Sub SetMesDesde(Mes As Short)
        Dim combo As ComboBox = Me.Controls("comboDesde")
        combo.CreateControl()
        combo.SelectedValue = Mes
    End Sub

    Public Sub SetMesHasta(Mes As Short)
        Dim combo As ComboBox = Me.Controls("comboHasta")
        combo.CreateControl()
        combo.SelectedValue = Mes
    End Sub

    Public Sub SetPorcentaje(Porc As Short)
        Dim txt As WINDAZ4.Controles.NumericTextBox = Me.Controls("txtPorcentaje")
        ' The Short is converted implicitly to text, e.g. 25 becomes "25".
        txt.Text = Porc
    End Sub

    Public Sub SetCuitEmpleador(Cuit As String)
        Me.Controls("txtCuitEmpleador").Text = Cuit
    End Sub

    Public Sub SetNombreEmpleador(Nombre As String)
        Me.Controls("txtNombreEmpleador").Text = Nombre
    End Sub

    Public Sub SetSueldoPercibido(Sueldo As Double)
        ' Double.ToString uses the current culture, the same number format GetDecimal parses with
        ' when the value is read back.
        Me.Controls("txtSueldoBrutoPercibido").Text = Sueldo.ToString()
    End Sub

    Public Sub SetSueldoDevengado(Sueldo As Double)
        Me.Controls("txtSueldoBrutoDevengado").Text = Sueldo.ToString()
    End Sub

    Public Sub SetVacBruto(Vac As Double)
        Me.Controls("txtVacBruto").Text = Vac.ToString()
    End Sub

    Public Sub SetSacBruto(Sac As Double)
        Me.Controls("txtSacBruto").Text = Sac.ToString()
    End Sub

    Public Sub SetDifBruto(Dif As Double)
        Me.Controls("txtDifBruto").Text = Dif.ToString()
    End Sub

    Public Sub SetIngNoRemunerativo(Ing As Double)
        Me.Controls("txtIngNoRemunerativo").Text = Ing.ToString()
    End Sub

    Public Sub SetIngViatico(Ing As Double)
        Me.Controls("txtIngViatico").Text = Ing.ToString()
    End Sub

    Public Sub SetIngExento(Ing As Double)
        Me.Controls("txtIngExento").Text = Ing.ToString()
    End Sub

    Public Sub SetDedObraSoc(ObraSoc As Double)
        Me.Controls("txtDedObraSoc").Text = ObraSoc.ToString()
    End Sub

    Public Sub SetDedSegSoc(SegSoc As Double)
        Me.Controls("txtDedSegSoc").Text = SegSoc.ToString()
    End Sub

    Public Sub SetDedSindicato(Sindicato As Double)
        Me.Controls("txtDedSindicato").Text = Sindicato.ToString()
    End Sub

    Public Sub SetRetGanancia(Ret As Double)
        Me.Controls("txtRetGanancia").Text = Ret.ToString()
    End Sub

    Public Sub SetTipo(Tipo As Integer)
        Dim combo As ComboBox = Me.Controls("comboTipo")
        combo.CreateControl()
        combo.SelectedValue = Tipo
    End Sub

    Public Sub SetDenominacion(Denominacion As String)
        Me.Controls("txtDenominacion").Text = Denominacion
    End Sub

    Public Sub SetDescBasica(Desc As String)
        Me.Controls("txtDescBasica").Text = Desc
    End Sub

    Public Sub SetDescAdicional(Desc As String)
        Me.Controls("txtDescAdicional").Text = Desc
    End Sub

    Public Sub SetMonto(Monto As String)
        Me.Controls("txtMonto").Text = Monto
    End Sub

    Public Sub SetAdicional(Adicional As Short)
        Dim combo As ComboBox = Me.Controls("comboAdicional")
        combo.CreateControl()
        combo.SelectedValue = Adicional
    End Sub

    Public Sub SetValor(Valor As Boolean)
        ' Stores the flag as the single letter S or N, which GetValor turns back into a Boolean.
        If Valor Then
            Me.Controls("txtValor").Text = "S"
        Else
            Me.Controls("txtValor").Text = "N"
        End If
    End Sub

    Public Sub SetCuit(Valor As String)
        Me.Controls("txtCuit").Text = Valor
    End Sub
#End Region

#Region "Get"
    Public Function GetTipoDoc() As Short
        ' SelectedValue comes back as Object and is converted implicitly to Short; with nothing
        ' selected it is Nothing, which converts to 0.
        Return DirectCast(Me.Controls("comboTipoDoc"), ComboBox).SelectedValue
    End Function

    Public Function GetDocumento() As String
        Return Me.Controls("txtNroDoc").Text
    End Function

    Public Function GetApellido() As String
        Return Me.Controls("txtApellido").Text
    End Function

    Public Function GetNombre() As String
        Return Me.Controls("txtNombre").Text
    End Function

    Public Function GetParentesco() As Short
        Return DirectCast(Me.Controls("comboParentesco"), ComboBox).SelectedValue
    End Function

    Public Function GetFecha() As Date
        Return DirectCast(Me.Controls("dtpFecha"), DateTimePicker).Value
    End Function

    Public Function GetMes() As Short
        Return DirectCast(Me.Controls("comboMes"), ComboBox).SelectedValue
    End Function

    Public Function GetHasta(año As Short) As Date
        ' Builds the first day of the month chosen in comboHasta within the given year, adds one
        ' month and steps back one day to reach that month's last day. For month 12 the addition
        ' moves into the next year and the step back lands on the 31st; for month 4 it lands on
        ' the 30th.
        Dim hasta As Date = DateSerial(año, DirectCast(Me.Controls("comboHasta"), ComboBox).SelectedValue, 1)
        hasta = DateAdd(DateInterval.Month, 1, hasta)
        hasta = DateAdd(DateInterval.Day, -1, hasta)
        Return hasta
    End Function

    Public Function GetPorcentaje() As Short
        Dim txt As WINDAZ4.Controles.NumericTextBox = Me.Controls("txtPorcentaje")
        Return txt.IntValue
    End Function

    Public Function GetCuitEmpleador() As String
        Return Me.Controls("txtCuitEmpleador").Text
    End Function

    Public Function GetNombreEmpleador() As String
        Return Me.Controls("txtNombreEmpleador").Text
    End Function

    Public Function GetBrutoPercibido() As Decimal
        ' The amount getters all go through GetDecimal, so a blank or unparsable field reads as 0.
        Return GetDecimal(Me.Controls("txtSueldoBrutoPercibido").Text)
    End Function

    Public Function GetBrutoDevengado() As Decimal
        Return GetDecimal(Me.Controls("txtSueldoBrutoDevengado").Text)
    End Function

    Public Function GetVacBruto() As Decimal
        Return GetDecimal(Me.Controls("txtVacBruto").Text)
    End Function

    Public Function GetSacBruto() As Decimal
        Return GetDecimal(Me.Controls("txtSacBruto").Text)
    End Function

    Public Function GetDifBruto() As Decimal
        Return GetDecimal(Me.Controls("txtDifBruto").Text)
    End Function

    Public Function GetIngNoRemunerativo() As Decimal
        Return GetDecimal(Me.Controls("txtIngNoRemunerativo").Text)
    End Function

    Public Function GetIngViatico() As Decimal
        Return GetDecimal(Me.Controls("txtIngViatico").Text)
    End Function

    Public Function GetIngExento() As Decimal
        Return GetDecimal(Me.Controls("txtIngExento").Text)
    End Function

    Public Function GetDedObraSoc() As Decimal
        Return GetDecimal(Me.Controls("txtDedObraSoc").Text)
    End Function

    Public Function GetDedSegSoc() As Decimal
        Return GetDecimal(Me.Controls("txtDedSegSoc").Text)
    End Function

    Public Function GetDedSindicato() As Decimal
        Return GetDecimal(Me.Controls("txtDedSindicato").Text)
    End Function

    Public Function GetRetGanancia() As Decimal
        Return GetDecimal(Me.Controls("txtRetGanancia").Text)
    End Function

    Public Function GetTipo() As Integer
        Return DirectCast(Me.Controls("comboTipo"), ComboBox).SelectedValue
    End Function

    Public Function GetDenominacion() As String
        Return Me.Controls("txtDenominacion").Text
    End Function

    Public Function GetDescBasica() As String
        Return Me.Controls("txtDescBasica").Text
    End Function

    Public Function GetDescAdicional() As String
        Return Me.Controls("txtDescAdicional").Text
    End Function

    Public Function GetMonto() As Decimal
        ' Unlike the other amount getters, this parses directly, so empty or non-numeric text
        ' raises a FormatException instead of returning 0.
        Return Decimal.Parse(Me.Controls("txtMonto").Text)
    End Function

    Public Function GetAdiconal() As Short
        Return DirectCast(Me.Controls("comboAdicional"), ComboBox).SelectedValue
    End Function

    Public Function GetValor() As Boolean
        ' Any text other than S, including an empty box, reads as False.
        Return Me.Controls("txtValor").Text = "S"
    End Function

    Public Function GetCuit() As String
        Return Me.Controls("txtCuit").Text
    End Function
#End Region
End Class
