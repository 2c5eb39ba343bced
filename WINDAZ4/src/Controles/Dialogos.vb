Namespace Controles
    ''' <summary>
    ''' The layout shared by the small dialogs: a fixed, centred window and one labelled field per row.
    ''' </summary>
    Friend Module Dialogos
        Friend Sub Preparar(frm As Form, titulo As String, tamaño As Size)
            frm.Text = titulo
            frm.ClientSize = tamaño
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.MaximizeBox = False
            frm.MinimizeBox = False
        End Sub

        ''' <summary>
        ''' Adds each field under the previous one with its label on the left, then the two buttons.
        ''' </summary>
        Friend Sub AgregarCampos(frm As Form, campos As IEnumerable(Of (Etiqueta As String, Campo As TextBox)), aceptar As Button, cancelar As Button)
            Dim fila As Integer = 15
            For Each par In campos
                frm.Controls.Add(New Label With {.Text = par.Etiqueta, .Location = New Point(12, fila + 3), .Size = New Size(130, 20)})
                par.Campo.Location = New Point(148, fila)
                par.Campo.Width = 206
                frm.Controls.Add(par.Campo)
                fila += 35
            Next
            frm.Controls.AddRange(New Control() {aceptar, cancelar})
            frm.AcceptButton = aceptar
            frm.CancelButton = cancelar
        End Sub
    End Module
End Namespace
