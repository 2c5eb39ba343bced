''' <summary>
''' Shows a list of SiRADIG errors by binding it to the grid, and closes when Escape is pressed.
''' </summary>
Public Class frmErrores

    Public Sub LlenarErrores(ByVal listaErrores As List(Of ErrorSiRADIG))
        grillaErrores.DataSource = listaErrores
    End Sub

    Private Sub frmErrores_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
