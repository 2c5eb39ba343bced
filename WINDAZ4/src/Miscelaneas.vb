''' <summary>
''' Helpers with no table of their own.
''' </summary>
Public Class Miscelaneas

    ''' <summary>
    ''' Reads the configuration file into GlobalVars. The file holds lines "key=value" with the
    ''' keys Servidor ("host,port"), Usuario and Password; blank lines, [sections] and lines
    ''' starting with ; are skipped.
    ''' </summary>
    Public Shared Sub LeerIni(archivo As String)
        For Each linea As String In IO.File.ReadAllLines(archivo)
            Dim pos As Integer = linea.IndexOf("="c)
            If pos < 1 OrElse linea.TrimStart.StartsWith(";") Then Continue For
            Dim valor As String = linea.Substring(pos + 1).Trim
            Select Case linea.Substring(0, pos).Trim.ToLower
                Case "servidor" : GlobalVars.servidorSQL = valor
                Case "usuario" : GlobalVars.usuarioSQL = valor
                Case "password" : GlobalVars.passwordSQL = valor
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Passwords are stored in TA_USR as base64 of their UTF-8 text.
    ''' </summary>
    Public Function CodificaPswd(clave As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(clave))
    End Function

    Public Function DecodificaPswd(clave As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(clave.Trim))
    End Function

    ''' <summary>
    ''' True for 11 digits (dashes and spaces aside) whose last one is the modulo 11 check digit of
    ''' the first ten (weights 5,4,3,2,7,6,5,4,3,2; 11 gives 0 and 10 gives 9).
    ''' </summary>
    Public Function ValidarCUIT(cuit As String) As Boolean
        Dim digitos As String = New String(If(cuit, String.Empty).Where(Function(c) Char.IsDigit(c)).ToArray)
        If digitos.Length <> 11 OrElse digitos.Length <> If(cuit, String.Empty).Replace("-", "").Replace(" ", "").Length Then Return False
        Dim pesos() As Integer = {5, 4, 3, 2, 7, 6, 5, 4, 3, 2}
        Dim suma As Integer = 0
        For i As Integer = 0 To 9
            suma += (AscW(digitos(i)) - 48) * pesos(i)
        Next
        Dim verificador As Integer = 11 - suma Mod 11
        If verificador = 11 Then verificador = 0
        If verificador = 10 Then verificador = 9
        Return verificador = AscW(digitos(10)) - 48
    End Function
End Class
