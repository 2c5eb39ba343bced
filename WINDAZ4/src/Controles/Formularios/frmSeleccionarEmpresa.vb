Namespace Controles.Formularios
    ''' <summary>
    ''' Lets the user pick one of the configuration files DAZ*.dat beside the program (or in the
    ''' folder above when the program runs from a folder named bin). SelectedIni holds the chosen
    ''' file's full path, or an empty string when none was chosen.
    ''' </summary>
    Public Class frmSeleccionarEmpresa
        Inherits Form

        Public Property SelectedIni As String = String.Empty

        Private ReadOnly lstArchivos As New ListBox With {.Location = New Point(12, 12), .Size = New Size(300, 160)}
        Private WithEvents btnAceptar As New Button With {.Text = "Aceptar", .Location = New Point(106, 182), .Size = New Size(100, 30)}
        Private ReadOnly btnCancelar As New Button With {.Text = "Cancelar", .Location = New Point(212, 182), .Size = New Size(100, 30), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Dialogos.Preparar(Me, "Seleccionar empresa", New Size(324, 224))
            Dim carpeta As New IO.DirectoryInfo(Application.StartupPath)
            Dim archivos = carpeta.GetFiles("DAZ*.dat").Where(Function(f) f.Extension = ".dat").ToList
            If archivos.Count = 0 AndAlso carpeta.Name.ToLower = "bin" Then archivos = carpeta.Parent.GetFiles("DAZ*.dat").Where(Function(f) f.Extension = ".dat").ToList
            lstArchivos.DisplayMember = "Name"
            lstArchivos.DataSource = archivos
            Controls.AddRange(New Control() {lstArchivos, btnAceptar, btnCancelar})
            AcceptButton = btnAceptar
            CancelButton = btnCancelar
            AddHandler lstArchivos.DoubleClick, AddressOf btnAceptar_Click
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            If lstArchivos.SelectedItem Is Nothing Then Return
            SelectedIni = CType(lstArchivos.SelectedItem, IO.FileInfo).FullName
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
