Namespace Controles.Formularios
    ''' <summary>
    ''' The program's information: its title and the contacts for support.
    ''' </summary>
    Public Class frmInformacion
        Inherits Form

        ''' <summary>
        ''' personas may be empty; then only the title and the button are shown.
        ''' </summary>
        Public Sub New(titulo As String, ParamArray personas() As DatosPersona)
            Text = "Información"
            StartPosition = FormStartPosition.CenterParent
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            Dim lista As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(12)}
            lista.Controls.Add(New Label With {.AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Text = titulo, .Margin = New Padding(0, 0, 0, 12)})
            For Each p As DatosPersona In personas
                ' Empty fields are left out, so a person with only a name and an email gets two
                ' lines. A Nothing field is dropped too, since VB compares Nothing as equal to the
                ' empty string.
                lista.Controls.Add(New Label With {.AutoSize = True, .Text = String.Join(Environment.NewLine, New String() {p.Nombre, p.Email, p.Telefono, p.Cargo}.Where(Function(s) s <> String.Empty)), .Margin = New Padding(0, 0, 0, 8)})
            Next
            Dim btnCerrar As New Button With {.Text = "Cerrar", .DialogResult = DialogResult.Cancel}
            lista.Controls.Add(btnCerrar)
            Controls.Add(lista)
            CancelButton = btnCerrar
            ' Height grows 70 pixels per contact from 120: two contacts give 360 by 260.
            ClientSize = New Size(360, 120 + 70 * personas.Length)
        End Sub
    End Class
End Namespace
