' Main menu window of the sworn-declaration system, built on the shared frmMenuRENROVAN menu form.
' When first shown, it connects oGen to the SQL server and then gives the oGan, oPer, oPam and
' oSue logic objects the connection held in oAcd.Conexion. Each picture and its label open one
' module form, most of them as modal dialogs. When the base menu calls DeshabilitarUI, every
' module entry is disabled and a notice asking for an update is shown.
Imports WINDAZ4.Controles.Formularios
Imports WINDAZ4

Public Class frmPrincipal_old
    Inherits WINDAZ4.Controles.Formularios.frmMenuRENROVAN

    ''' <summary>
    ''' These are Friend Shared, so code anywhere in the assembly uses these same instances once the
    ''' Shown handler has initialized them.
    ''' </summary>
    Friend Shared oGan As New WINDAZ4.GananciasLogica()
    Friend Shared oPer As New WINDAZ4.PersonalLogica()
    Friend Shared oGen As New WINDAZ4.GeneralesLogica()
    Friend Shared oPam As New WINDAZ4.ParametrosLogica()
    Friend Shared oSue As New WINDAZ4.SueldosLogica()

    Private Sub frmPrincipal_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' If oGen fails to connect, the user is told which server failed and the application is
        ' asked to exit.
        If Not oGen.Inicializar(GlobalVars.servidorSQL, "DAZ000", GlobalVars.usuarioSQL, GlobalVars.passwordSQL, True, 30, False) Then
            MessageBox.Show(String.Format("Error conectando al servidor {0}" + Environment.NewLine + "La aplicación se cerrará", GlobalVars.servidorSQL), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Application.Exit()
        End If
        ' The other logic objects do not receive credentials; they use the connection exposed by
        ' oAcd.Conexion.
        oGan.InicializarC(oAcd.Conexion)
        oPer.InicializarC(oAcd.Conexion)
        oPam.InicializarC(oAcd.Conexion)
        oSue.InicializarC(oAcd.Conexion)
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim Dev1 As New DatosPersona("Desarrollador Uno", "dev1@empresa.example", "555-0100 int 111")
        Dim Dev2 As New DatosPersona("Desarrollador Dos", "dev2@empresa.example", "555-0100 int 110")
        Dim Dev3 As New DatosPersona("Desarrollador Tres", "dev3@empresa.example", "", "")
        Dim frm As New frmInformacion("Sistema de manejo de declaraciones juradas", Dev1, Dev2, Dev3)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Overrides the base menu hook. It disables every module picture and label pair, then brings
    ''' the notice label to the front so it sits above them.
    ''' </summary>
    Protected Overrides Sub DeshabilitarUI()
        picRetencion.Enabled = False
        lblRetencion.Enabled = False
        picPresentaciones.Enabled = False
        lblPresentaciones.Enabled = False
        picSiRADIG.Enabled = False
        lblSiRADIG.Enabled = False
        picSiCORE.Enabled = False
        lblSiCORE.Enabled = False
        picRepGral.Enabled = False
        lblRepGral.Enabled = False
        picRepSueldos.Enabled = False
        lblRepSueldos.Enabled = False
        picImportarClipper.Enabled = False
        lblImportarClipper.Enabled = False
        picParametros.Enabled = False
        lblParametros.Enabled = False
        lblSinSistemas.Text = "El sistema necesita actualizarse para poder continuar"
        lblSinSistemas.Visible = True
        lblSinSistemas.BringToFront()
    End Sub

    Private Sub picSiRADIG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSiRADIG.Click, picSiRADIG.Click
        ' This opens the VB default instance of frmSiRADIG rather than a newly created form,
        ' unlike the other entries.
        frmSiRADIG.ShowDialog()
    End Sub

    Private Sub picPresentaciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmPresentacion()
        ' Setting Owner ties the modal dialog to this menu window.
        frm.Owner = Me
        frm.ShowDialog()
    End Sub

    Private Sub picParametros_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmParametros()
        frm.Owner = Me
        frm.ShowDialog()
    End Sub

    Private Sub picRetencion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRetencion.Click, lblRetencion.Click

        Dim frmCalculoRetencion1 As New frmCalculoRetencion()
        ' Show is modeless, so the menu stays usable and each click opens another independent
        ' calculation window.
        frmCalculoRetencion1.Show()
    End Sub

    Private Sub picImportarClipper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblImportarClipper.Click, picImportarClipper.Click
        Dim frm As New frmImportarClipper()
        frm.ShowDialog()
    End Sub

End Class
