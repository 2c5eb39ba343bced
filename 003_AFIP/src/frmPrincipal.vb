' Main window of the sworn-declaration system. When first shown, it opens the general SQL
' connection, exiting if that fails, then passes the menu form's connection to the other four
' logic objects. Its controls open an information dialog or the SiRADIG form modally.
Imports WINDAZ4
Imports WINDAZ4.Controles.Formularios

Public Class frmPrincipal

#Region "Propiedades"

    ''' <summary>
    ''' Shared, so every form uses these same logic instances, which the Shown handler initializes.
    ''' </summary>
    Friend Shared oGan As New GananciasLogica
    Friend Shared oPer As New PersonalLogica
    Friend Shared oGen As New GeneralesLogica
    Friend Shared oPam As New ParametrosLogica
    Friend Shared oSue As New SueldosLogica
#End Region

    Private Sub frmPrincipal_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        'Agregar aca todas las inicializaciones que se necesitan
        If Not (oGen.Inicializar(GlobalVars.servidorSQL, "DAZ000", GlobalVars.usuarioSQL, GlobalVars.passwordSQL, True, 30, False)) Then
            MessageBox.Show($"Error conectando al servidor {GlobalVars.servidorSQL}{Environment.NewLine}La aplicación se cerrará", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Application.Exit()
        End If

        oGan.InicializarC(frmMenuRENROVAN.oAcd.Conexion)
        oPer.InicializarC(frmMenuRENROVAN.oAcd.Conexion)
        oPam.InicializarC(frmMenuRENROVAN.oAcd.Conexion)
        oSue.InicializarC(frmMenuRENROVAN.oAcd.Conexion)
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        Dim oPersona1 As New DatosPersona("Juan Pérez", "jperez@soporte.example", "5555-0100 int 111")
        Dim oPersona2 As New DatosPersona("Ing. Laura Gómez", "lgomez@soporte.example", "5555-0100 int 110")
        Dim oPersona3 As New DatosPersona("Ing. Martín López", "mlopez@soporte.example", "", "")
        Dim oInfo As New frmInformacion("Sistema de manejo de declaraciones juradas", oPersona1, oPersona2, oPersona3)
        oInfo.ShowDialog()
    End Sub

    Protected Overrides Sub DeshabilitarUI()

        lblSinSistemas.Text = "El sistema necesita actualizarse para poder continuar"
        lblSinSistemas.Visible = True
        ' Brought to front so the update notice covers the other controls.
        lblSinSistemas.BringToFront()
    End Sub

    ''' <summary>
    ''' The picture and the label share this handler, so clicking either one opens the form.
    ''' </summary>
    Private Sub picSiRADIG_Click(sender As Object, e As EventArgs) Handles picSiRADIG.Click, lblSiRADIG.Click
        My.Forms.frmSiRADIG.ShowDialog()
    End Sub

End Class
