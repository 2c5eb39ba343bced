Namespace Controles
    ''' <summary>
    ''' Adds a company to the system database's EMPRESAS: number (its databases are DAZnnn, COnnn,
    ''' WOnnn), name and, optionally, CUIT.
    ''' </summary>
    Public Class frmAgregarEmpresa
        Inherits Form

        ''' <summary>
        ''' Gets its connection in the ShowDialog overload below; the plain ShowDialog does not set
        ''' it.
        ''' </summary>
        Private ReadOnly oEmp As New EmpresaLogica
        ''' <summary>
        ''' Nothing when the caller works outside a transaction; it is only passed on to Agregar.
        ''' </summary>
        Private trans As SqlTransaction

        ''' <summary>
        ''' Three characters fit the range 1 to 999 that the Agregar button checks.
        ''' </summary>
        Private ReadOnly txtNumero As New TextBox With {.MaxLength = 3}
        Private ReadOnly txtNombre As New TextBox With {.MaxLength = 100}
        ''' <summary>
        ''' Thirteen characters leave room for 11 digits plus two dashes, as in nn-nnnnnnnn-n.
        ''' </summary>
        Private ReadOnly txtCuit As New TextBox With {.MaxLength = 13}
        Private WithEvents btnAceptar As New Button With {.Text = "Agregar", .Location = New Point(148, 125), .Size = New Size(100, 30)}
        Private ReadOnly btnCancelar As New Button With {.Text = "Cancelar", .Location = New Point(254, 125), .Size = New Size(100, 30), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Dialogos.Preparar(Me, "Agregar empresa", New Size(370, 170))
            Dialogos.AgregarCampos(Me, {("Número (1 a 999)", txtNumero), ("Razón social", txtNombre), ("CUIT", txtCuit)}, btnAceptar, btnCancelar)
        End Sub

        ''' <summary>
        ''' Shows the form; the company is added on conexion, inside trans when one is given.
        ''' </summary>
        Public Overloads Function ShowDialog(conexion As SqlConnection, trans As SqlTransaction) As DialogResult
            oEmp.InicializarC(conexion)
            Me.trans = trans
            ' Returns after the form closes; the result is OK only when the company was added.
            Return ShowDialog()
        End Function

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            Dim numero As Short
            ' Dashes are dropped before validation and storage, so nn-nnnnnnnn-n goes on as its 11
            ' digits.
            Dim cuit As String = txtCuit.Text.Replace("-", "").Trim
            ' Text such as "abc" or "100000" fails to parse. 0 and 1000 parse as Short but fail
            ' the range check.
            If Not Short.TryParse(txtNumero.Text, numero) OrElse numero < 1 OrElse numero > 999 OrElse txtNombre.Text.Trim.Length = 0 Then
                MessageBox.Show("Indique el número (1 a 999) y la razón social", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf cuit.Length > 0 AndAlso Not New Miscelaneas().ValidarCUIT(cuit) Then
                MessageBox.Show("El CUIT no es válido", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf Not oEmp.Agregar(numero, txtNombre.Text.Trim, If(cuit.Length > 0, cuit, Nothing), trans) Then
                MessageBox.Show("No se pudo agregar la empresa: " & oEmp.MessageError, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Closes the form with OK.
                DialogResult = DialogResult.OK
            End If
        End Sub
    End Class
End Namespace
