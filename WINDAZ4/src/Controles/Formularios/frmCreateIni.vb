Namespace Controles.Formularios
    ''' <summary>
    ''' Creates a configuration file DAZ*.dat beside the program, in the format Miscelaneas.LeerIni
    ''' reads (Servidor, Usuario, Password). On OK, Ini holds its full path.
    ''' </summary>
    Public Class frmCreateIni
        Inherits Form

        ''' <summary>
        ''' Stays empty unless a file was written, so callers should check for DialogResult OK or a
        ''' non-empty Ini.
        ''' </summary>
        Public Property Ini As String = String.Empty

        ''' <summary>
        ''' Proposed name; the checks below require the DAZ prefix and the .dat extension.
        ''' </summary>
        Private ReadOnly txtArchivo As New TextBox With {.Text = "DAZ001.dat"}
        ''' <summary>
        ''' Host and port joined by a comma, the form SQL Server's Data Source takes.
        ''' </summary>
        Private ReadOnly txtServidor As New TextBox With {.Text = "127.0.0.1,1433"}
        Private ReadOnly txtUsuario As New TextBox
        ''' <summary>
        ''' Hidden on screen only; the text is written to the file as typed.
        ''' </summary>
        Private ReadOnly txtPassword As New TextBox With {.UseSystemPasswordChar = True}
        ''' <summary>
        ''' Only btnAceptar has a handler; btnCancelar closes the form through its DialogResult.
        ''' </summary>
        Private WithEvents btnAceptar As New Button With {.Text = "Aceptar", .Location = New Point(148, 160), .Size = New Size(100, 30)}
        Private ReadOnly btnCancelar As New Button With {.Text = "Cancelar", .Location = New Point(254, 160), .Size = New Size(100, 30), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Dialogos.Preparar(Me, "Crear configuración", New Size(370, 205))
            Dialogos.AgregarCampos(Me, {("Archivo", txtArchivo), ("Servidor (host,puerto)", txtServidor), ("Usuario SQL", txtUsuario), ("Contraseña", txtPassword)}, btnAceptar, btnCancelar)
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            Dim nombre As String = txtArchivo.Text.Trim
            ' Case is ignored, so "daz002.DAT" passes. A name holding path characters such as \ is
            ' refused, which keeps the file beside the program.
            If Not nombre.StartsWith("DAZ", StringComparison.OrdinalIgnoreCase) OrElse Not nombre.EndsWith(".dat", StringComparison.OrdinalIgnoreCase) OrElse
               nombre.IndexOfAny(IO.Path.GetInvalidFileNameChars) >= 0 OrElse txtServidor.Text.Trim.Length = 0 Then
                MessageBox.Show("Indique un archivo DAZ*.dat y el servidor", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim ruta As String = IO.Path.Combine(Application.StartupPath, nombre)
            ' An existing configuration is never overwritten.
            If IO.File.Exists(ruta) Then
                MessageBox.Show("El archivo ya existe", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' Writes one key=value line each. Servidor and Usuario are trimmed but Password is
            ' not, so spaces at its ends stay part of it.
            IO.File.WriteAllLines(ruta, {"Servidor=" & txtServidor.Text.Trim, "Usuario=" & txtUsuario.Text.Trim, "Password=" & txtPassword.Text})
            Ini = ruta
            ' Setting DialogResult closes the modal form and returns OK to the caller of
            ' ShowDialog.
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
