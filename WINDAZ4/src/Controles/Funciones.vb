Namespace Controles
    ''' <summary>
    ''' Helpers for forms.
    ''' </summary>
    Public NotInheritable Class Funciones

        ''' <summary>
        ''' Binds combo to a copy of tabla; with agregarPrimero a first item (primerTexto,
        ''' primerValor) goes before the rows. A combo not yet on a form gets a BindingContext of its
        ''' own, so its items (and SelectedValue) work at once. False when tabla is Nothing.
        ''' </summary>
        Public Shared Function LlenarCombo(combo As ComboBox, tabla As DataTable, displayMember As String, valueMember As String,
                                           agregarPrimero As Boolean, primerTexto As Object, primerValor As Object) As Boolean
            If tabla Is Nothing Then Return False
            Dim dt As DataTable = tabla.Copy()
            If agregarPrimero Then
                Dim fila As DataRow = dt.NewRow()
                fila(displayMember) = primerTexto
                fila(valueMember) = primerValor
                dt.Rows.InsertAt(fila, 0)
            End If
            If combo.BindingContext Is Nothing Then combo.BindingContext = New BindingContext()
            combo.DataSource = dt
            combo.DisplayMember = displayMember
            combo.ValueMember = valueMember
            Return True
        End Function
    End Class
End Namespace
