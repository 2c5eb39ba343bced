Imports AFIP

''' <summary>
''' Issue 8: frmParametros (W80NET) and frmCodigos (W04NET) create, load and save their values.
''' </summary>
<Collection("Servidor")>
Public Class ParametrosTests
    ''' <summary>
    ''' Payroll-database helper; it reads the PARAMETROS table back.
    ''' </summary>
    Private ReadOnly e As SueldosEntorno

    Public Sub New(servidor As Servidor)
        e = New SueldosEntorno(servidor)
        ' Removing both groups in the constructor means every test starts with no stored values,
        ' so the forms must create their defaults.
        e.Ejecutar("DELETE FROM [dbo].[PARAMETROS] WHERE P_GRUPO IN ('W04NET', 'W80NET')")
    End Sub

    ''' <summary>
    ''' Renders a parameter group as "CAMPO=VALOR" pairs ordered by field and joined by spaces, for
    ''' example "A=1 B=2", so a whole group compares as one string.
    ''' </summary>
    Private Function Grupo(g As String) As String
        Return String.Join(" ", e.Tabla($"SELECT P_CAMPO, P_VALOR FROM [dbo].[PARAMETROS] WHERE P_GRUPO = '{g}' ORDER BY P_CAMPO").Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}={r(1)}"))
    End Function

    ''' <summary>
    ''' Opens the dialog, runs accion on it (after Load), clicks Aceptar.
    ''' </summary>
    Private Shared Sub Aceptar(f As Form, accion As Action(Of Form))
        ' Show plus DoEvents runs Load before accion. The empty message list after Aceptar means
        ' the save raised no dialog.
        f.Show()
        Application.DoEvents()
        accion(f)
        Assert.Empty(AfipEntorno.Mensajes(Sub() SueldosEntorno.Ctl(Of Button)(f, "btnAceptar").PerformClick()))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub Parametros_y_codigos_se_cargan_y_se_graban()
        ' The first open against an empty group stores the defaults. Index 1 of the union combo is
        ' stored as G4TA_SINDICATO=N, per the expected string.
        Aceptar(New frmParametros, Sub(f) SueldosEntorno.Ctl(Of ComboBox)(f, "comboSindicato").SelectedIndex = 1)
        Assert.Equal("G4TA_COMO=P G4TA_HS100D=50 G4TA_HS100T=50 G4TA_HS50D=0 G4TA_HS50T=100 G4TA_NOREMU=S G4TA_SINDICATO=N G4TA_TOPE_VIA=1732 G4TA_VIATICO=S", Grupo("W80NET"))
        ' The second open must load the stored values (1732 and 100). The private handler is
        ' invoked by reflection after changing the text, so the new value is applied before
        ' Aceptar.
        Aceptar(New frmParametros, Sub(f)
                                       Dim tope = SueldosEntorno.Ctl(Of TextBox)(f, "txtTopeVia")
                                       Assert.Equal("1732", tope.Text)
                                       Assert.Equal("100", SueldosEntorno.Ctl(Of TextBox)(f, "txtHS50T").Text)
                                       tope.Text = "2000"
                                       f.GetType.GetMethod("txtTopeVia_ValueChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
                                   End Sub)
        ' The trailing space anchors the value to the next field, so a stored 20000 would not
        ' match.
        Assert.Contains("G4TA_TOPE_VIA=2000 ", Grupo("W80NET"))

        ' The twelve boxes are paired with SueldosEntorno.Codigos values in order. Zip stops at
        ' the shorter of the two sequences.
        Dim cajas = {"txtCodNoRemu", "txtCodVia", "txtCodViaAju", "txtCodGan", "txtRubJub", "txtRubGan", "txtRubSin", "txtRubOS", "txtRubSAC", "txtRubVac", "txtRubNoRemu", "txtRubVia"}
        Aceptar(New frmCodigos, Sub(f)
                                    For Each c In cajas.Zip(SueldosEntorno.Codigos.Values, Function(n, v) (n, v))
                                        SueldosEntorno.Ctl(Of TextBox)(f, c.n).Text = c.v.ToString
                                    Next
                                End Sub)
        ' Sorting keys with the ordinal comparer matches the ORDER BY P_CAMPO used by Grupo.
        Assert.Equal(String.Join(" ", SueldosEntorno.Codigos.OrderBy(Function(c) c.Key, StringComparer.Ordinal).Select(Function(c) $"{c.Key}={c.Value}")), Grupo("W04NET"))
        ' Reopening must show the saved 700 in txtCodGan. It is then changed to 701, and the
        ' trailing space in the check anchors that value.
        Aceptar(New frmCodigos, Sub(f)
                                    Assert.Equal("700", SueldosEntorno.Ctl(Of TextBox)(f, "txtCodGan").Text)
                                    SueldosEntorno.Ctl(Of TextBox)(f, "txtCodGan").Text = "701"
                                End Sub)
        Assert.Contains("W04_CODGAN=701 ", Grupo("W04NET"))
    End Sub
End Class
