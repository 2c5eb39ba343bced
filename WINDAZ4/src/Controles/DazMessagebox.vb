Namespace Controles
    ''' <summary>
    ''' The answer of a DazMessagebox; Cancelar when it was closed without choosing.
    ''' </summary>
    Public Enum DazDialogResult
        ''' <summary>
        ''' First member, so it is the enum's default value 0, which Show starts from.
        ''' </summary>
        Cancelar
        SeleccionarArchivo
        CrearConfiguracion
    End Enum

    Public Enum DazMessageBoxButtons
        ''' <summary>"Buscar archivo", "Crear configuración" and "Cancelar".</summary>
        BuscarArchivo_CrearConfiguracion
    End Enum

    ''' <summary>
    ''' A message box whose buttons give answers of its own.
    ''' </summary>
    Public Class DazMessagebox
        ''' <summary>
        ''' Builds and shows a new modal window on each call. The answer comes from the button
        ''' clicked, not from the form's DialogResult.
        ''' </summary>
        Public Shared Function Show(texto As String, titulo As String, botones As DazMessageBoxButtons, icono As MessageBoxIcon) As DazDialogResult
            ' Stays Cancelar unless one of the two handlers below changes it, so Esc, the close
            ' box and btnCancelar all give Cancelar.
            Dim resultado As DazDialogResult = DazDialogResult.Cancelar
            Using frm As New Form With {.Text = titulo, .ClientSize = New Size(460, 140), .FormBorderStyle = FormBorderStyle.FixedDialog,
                                        .StartPosition = FormStartPosition.CenterScreen, .MaximizeBox = False, .MinimizeBox = False}
                Dim imagen As Icon = Nothing
                ' Only these four icons get a picture. Any other value, such as None, leaves
                ' imagen Nothing, so no picture box is added and the label keeps its place.
                Select Case icono
                    Case MessageBoxIcon.Question : imagen = SystemIcons.Question
                    Case MessageBoxIcon.Error : imagen = SystemIcons.Error
                    Case MessageBoxIcon.Warning : imagen = SystemIcons.Warning
                    Case MessageBoxIcon.Information : imagen = SystemIcons.Information
                End Select
                If imagen IsNot Nothing Then frm.Controls.Add(New PictureBox With {.Image = imagen.ToBitmap, .Location = New Point(12, 15), .Size = New Size(32, 32)})
                ' The label has a fixed 390 by 60 size, so text longer than that is cut off.
                frm.Controls.Add(New Label With {.Text = texto, .Location = New Point(56, 15), .Size = New Size(390, 60)})
                Dim btnBuscar As New Button With {.Text = "Buscar archivo", .Location = New Point(56, 95), .Size = New Size(125, 30)}
                Dim btnCrear As New Button With {.Text = "Crear configuración", .Location = New Point(187, 95), .Size = New Size(140, 30)}
                Dim btnCancelar As New Button With {.Text = "Cancelar", .Location = New Point(333, 95), .Size = New Size(113, 30), .DialogResult = DialogResult.Cancel}
                ' The lambdas capture resultado and frm. Setting resultado before Close makes the
                ' answer visible after ShowDialog returns.
                AddHandler btnBuscar.Click, Sub()
                                                resultado = DazDialogResult.SeleccionarArchivo
                                                frm.Close()
                                            End Sub
                AddHandler btnCrear.Click, Sub()
                                               resultado = DazDialogResult.CrearConfiguracion
                                               frm.Close()
                                           End Sub
                frm.Controls.AddRange(New Control() {btnBuscar, btnCrear, btnCancelar})
                ' Esc presses btnCancelar, whose DialogResult closes the dialog.
                frm.CancelButton = btnCancelar
                ' Blocks until frm closes; Using then disposes it together with its controls.
                frm.ShowDialog()
            End Using
            Return resultado
        End Function
    End Class
End Namespace
