''' <summary>
''' File helpers.
''' </summary>
Public Class Daz

    ''' <summary>
    ''' Moves archivo into carpeta (created when missing); with sobreescribir a file of the same
    ''' name there is replaced. False when the move fails.
    ''' </summary>
    Public Shared Function MoverArchivo(archivo As String, carpeta As String, sobreescribir As Boolean) As Boolean
        Try
            IO.Directory.CreateDirectory(carpeta)
            Dim destino As String = IO.Path.Combine(carpeta, IO.Path.GetFileName(archivo))
            If sobreescribir AndAlso IO.File.Exists(destino) Then IO.File.Delete(destino)
            IO.File.Move(archivo, destino)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
