Imports System.Net.Mail

''' <summary>
''' Shows an unhandled error: its message and detail, the user and the database. Enviar writes the
''' report as a mail to MailError; with no mail server at hand it is dropped as an .eml file in the
''' folder "Errores" beside the program, ready for any mail client to send.
''' </summary>
Public Class PopUp
    Inherits Form

    Private ReadOnly ex As Exception
    Private ReadOnly mail As String
    Private ReadOnly usuario As String
    Private ReadOnly base As String
    Friend WithEvents txtDetalle As TextBox
    Friend WithEvents btnEnviar As Button
    Friend WithEvents btnCerrar As Button

    Public Sub New(ex As Exception, mail As String, usuario As String, base As String)
        Me.ex = ex
        Me.mail = mail
        Me.usuario = usuario
        Me.base = base

        Text = "Error inesperado"
        ClientSize = New Size(600, 380)
        StartPosition = FormStartPosition.CenterScreen
        Dim lblMensaje As New Label With {.Location = New Point(12, 12), .Size = New Size(576, 48), .Font = New Font(Font, FontStyle.Bold), .Text = ex.Message}
        Dim lblDatos As New Label With {.Location = New Point(12, 64), .Size = New Size(576, 20), .Text = $"Usuario: {usuario}    Base: {base}"}
        txtDetalle = New TextBox With {.Location = New Point(12, 88), .Size = New Size(576, 240), .Multiline = True, .ReadOnly = True,
            .ScrollBars = ScrollBars.Both, .Text = ex.ToString}
        btnEnviar = New Button With {.Location = New Point(402, 340), .Size = New Size(90, 28), .Text = "Enviar"}
        btnCerrar = New Button With {.Location = New Point(498, 340), .Size = New Size(90, 28), .Text = "Cerrar", .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lblMensaje, lblDatos, txtDetalle, btnEnviar, btnCerrar})
        CancelButton = btnCerrar
    End Sub

    Private Sub btnEnviar_Click(sender As Object, e As EventArgs) Handles btnEnviar.Click
        Dim carpeta As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errores")
        IO.Directory.CreateDirectory(carpeta)
        Using mensaje As New MailMessage("errores@localhost", mail, $"Error en {Application.ProductName} - {usuario} - {base}", ex.ToString),
              cliente As New SmtpClient With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = carpeta}
            cliente.Send(mensaje)
        End Using
        Close()
    End Sub
End Class
