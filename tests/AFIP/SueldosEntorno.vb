Imports System.Reflection
Imports AFIP

''' <summary>
''' Issue 8's surroundings: AfipEntorno plus frmPrincipal's oPam and oSue on DAZ001, the payroll
''' codes set (W04NET), W80NET unset (the screens' defaults), the payroll's codes and staff imported,
''' the wage book of April to June 2024 built, and a test scale and general deductions for 2024 in
''' DAZ000 (even amounts).
''' </summary>
Public Class SueldosEntorno
    Inherits AfipEntorno

    Public Shared ReadOnly Codigos As New Dictionary(Of String, Integer) From {
        {"W04_CODNOR", 400}, {"W04_CODVIA", 500}, {"W04_CODVIAAJU", 501}, {"W04_CODGAN", 700}, {"W04_RUBJUB", 10}, {"W04_RUBGAN", 13},
        {"W04_RUBSIN", 12}, {"W04_RUBOBR", 11}, {"W04_RUBSAC", 2}, {"W04_RUBVAC", 3}, {"W04_RUBNOR", 4}, {"W04_RUBVIA", 5}}

    Public Shared Function Principal(Of T)(nombre As String) As T
        Return CType(GetType(frmPrincipal).GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), T)
    End Function

    Public Shared ReadOnly Property Sue As WINDAZ4.SueldosLogica
        Get
            Return Principal(Of WINDAZ4.SueldosLogica)("oSue")
        End Get
    End Property

    Public Sub New(servidor As Servidor)
        MyBase.New(servidor)
        Principal(Of WINDAZ4.ParametrosLogica)("oPam").InicializarC(Conexion)
        Sue.InicializarC(Conexion)
        WINDAZ4.GlobalVars.nEmpresa = 1
        Ejecutar("DELETE FROM [dbo].[PARAMETROS] WHERE P_GRUPO IN ('W04NET', 'W80NET')")
        For Each c In Codigos
            Ejecutar("INSERT INTO [dbo].[PARAMETROS] (P_GRUPO, P_CAMPO, P_VALOR, P_TIPO) VALUES ('W04NET', @c, @v, 'N')", "@c", c.Key, "@v", c.Value.ToString)
        Next
        Assert.True(Sue.ImportarCodRub(Nothing) AndAlso Sue.ImportarCodSue(Nothing) AndAlso Per.ImportarPersonal(Nothing), Sue.MessageError & Per.MessageError)
        For mes As Integer = 4 To 6
            Assert.True(Sue.ActualizarRubrica(New Date(2024, mes, 1), Nothing), Sue.MessageError)
        Next
        Ejecutar("DELETE FROM [DAZ000].[sue].[G4TA_ESCALA] WHERE E_ANIO = 2024;" & vbCrLf &
                 "DELETE FROM [DAZ000].[sue].[G4TA_DEDUGENERAL] WHERE D_ANIO = 2024;" & vbCrLf &
                 "INSERT INTO [DAZ000].[sue].[G4TA_DEDUGENERAL] (D_ANIO, D_DEDUCCION, D_DES, D_IMPORTE) VALUES (2024, 1, 'Ganancia no imponible', 3091032);" & vbCrLf &
                 "INSERT INTO [DAZ000].[sue].[G4TA_DEDUGENERAL] (D_ANIO, D_DEDUCCION, D_DES, D_IMPORTE) VALUES (2024, 2, 'Deducción especial', 14836968);" & vbCrLf &
                 "INSERT INTO [DAZ000].[sue].[G4TA_ESCALA] (E_ANIO, E_TRAMO, E_DESDE, E_HASTA, E_FIJO, E_PORCENTAJE) VALUES (2024, 1, 0, 1200000, 0, 5);" & vbCrLf &
                 "INSERT INTO [DAZ000].[sue].[G4TA_ESCALA] (E_ANIO, E_TRAMO, E_DESDE, E_HASTA, E_FIJO, E_PORCENTAJE) VALUES (2024, 2, 1200000, 2400000, 60000, 9);" & vbCrLf &
                 "INSERT INTO [DAZ000].[sue].[G4TA_ESCALA] (E_ANIO, E_TRAMO, E_DESDE, E_HASTA, E_FIJO, E_PORCENTAJE) VALUES (2024, 3, 2400000, 6000000, 168000, 12);" & vbCrLf &
                 "INSERT INTO [DAZ000].[sue].[G4TA_ESCALA] (E_ANIO, E_TRAMO, E_DESDE, E_HASTA, E_FIJO, E_PORCENTAJE) VALUES (2024, 4, 6000000, 999999999998, 600000, 35);" & vbCrLf &
                 "DELETE FROM [WO001].[dbo].[NOVEDADES]")
    End Sub

    Public Shared Function Ctl(Of T As Control)(f As Control, nombre As String) As T
        Return CType(f.Controls.Find(nombre, True).Single, T)
    End Function

    ''' <summary>
    ''' Runs accion with a timer that offers every open form to manejador until it returns True
    ''' (it handles the modal dialog accion opens). Returns whether it did.
    ''' </summary>
    Public Shared Function Dialogo(accion As Action, manejador As Func(Of Form, Boolean)) As Boolean
        Dim hecho, ocupado As Boolean
        Using reloj As New Timer With {.Interval = 50}
            AddHandler reloj.Tick, Sub()
                                       If hecho OrElse ocupado Then Return
                                       ocupado = True
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                           If manejador(f) Then hecho = True : Exit For
                                       Next
                                       ocupado = False
                                   End Sub
            reloj.Start()
            accion()
            reloj.Stop()
        End Using
        Return hecho
    End Function

    ''' <summary>
    ''' A handler for frmLlevarNovedades / frmExportarClipper: once the work ends and Cerrar shows,
    ''' keeps the title in titulo(0) and closes with Cerrar. A Cerrar made on the worker's thread
    ''' can't be clicked: titulo(0) then says so and the form is closed without it.
    ''' </summary>
    Public Shared Function AlTerminar(tipo As String, titulo As String()) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.GetType.Name <> tipo Then Return False
                   Dim cerrar As Button = Ctl(Of Button)(f, "btnCerrar")
                   If Not cerrar.Visible Then Return False
                   If cerrar.InvokeRequired Then
                       titulo(0) = "Cerrar hecho en otro hilo"
                       f.Close()
                   Else
                       titulo(0) = f.Controls.Find("lblTitulo", True).Single.Text
                       cerrar.PerformClick()
                   End If
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' The stand-in grid's inner DataGridView.
    ''' </summary>
    Public Shared Function Filas(grilla As Control) As DataGridView
        Return grilla.Controls.OfType(Of DataGridView).Single
    End Function
End Class
