''' <summary>
''' Lets the user pick a folder, runs SiRADIGLogica over it with the main form's connection, and
''' reports whether any errors were collected, listing them in frmErrores.
''' </summary>
Public Class frmTest

    ''' <summary>
    ''' Kept as a field so one dialog instance is reused on every click.
    ''' </summary>
    Private folderDialog As New FolderBrowserDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnImportarDaz_Click(sender As Object, e As EventArgs) Handles btnImportarDaz.Click

        If folderDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim oListErrores As New List(Of ErrorSiRADIG)
            Dim oLogica As New SiRADIGLogica()
            oLogica.InicializarC(frmPrincipal.oGan.Conexion)
            ' Procesar fills oListErrores, which is then checked below.
            oLogica.Procesar(folderDialog.SelectedPath, oListErrores, True, True)

            If oListErrores.Count > 0 Then
                MessageBox.Show("Test finalizado con errores", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Using disposes the error form once its modal dialog closes.
                Using oFrmError As New frmErrores
                    oFrmError.LlenarErrores(oListErrores)
                    oFrmError.ShowDialog()
                End Using
            Else
                MessageBox.Show("Test finalizado sin errores", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

End Class
