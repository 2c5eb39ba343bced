''' <summary>
''' A support contact shown by frmInformacion.
''' </summary>
Public Class DatosPersona
    Public ReadOnly Nombre, Email, Telefono, Cargo As String

    Public Sub New(nombre As String, email As String, telefono As String, Optional cargo As String = "")
        Me.Nombre = nombre
        Me.Email = email
        Me.Telefono = telefono
        Me.Cargo = cargo
    End Sub
End Class
