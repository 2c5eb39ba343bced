Namespace Controles.Formularios
    ''' <summary>
    ''' Base of the programs' menus. It shows the user and the company; once on screen it opens the
    ''' shared oAcd on the company database and calls DeshabilitarUI when DAZ000's TA_SIS lacks
    ''' Sistema, before the derived menu's own Shown handler runs.
    ''' </summary>
    Public Class frmMenuRENROVAN
        Inherits Form

        ''' <summary>
        ''' Shared by every menu instance, so each OnShown call to Abrir replaces the connection for
        ''' all code that reads oAcd.
        ''' </summary>
        Public Shared oAcd As New Configuraciones.AccesoDatos
        ''' <summary>
        ''' Set by Main.MainForm before the form is shown, because OnShown reads it.
        ''' </summary>
        Public Property Sistema As String = String.Empty

        ''' <summary>
        ''' Protected Friend, so derived menus can set the images and move or change these controls.
        ''' </summary>
        Protected Friend picRENROVAN As PictureBox
        Protected Friend picEmpresa As PictureBox
        Protected Friend WithEvents btnSalir As Button
        Protected Friend lblSinSistemas As Label
        Protected Friend lblUsuario As Label
        ''' <summary>
        ''' WithEvents, so a derived menu can handle its Click with Handles.
        ''' </summary>
        Protected Friend WithEvents btnInfo As Button

        Public Sub New()
            picRENROVAN = New PictureBox With {.Name = "picRENROVAN", .Location = New Point(12, 12), .Size = New Size(160, 80), .SizeMode = PictureBoxSizeMode.Zoom}
            ' Top-right anchoring here, and bottom anchoring on the buttons and label below, keep
            ' each control the same distance from its edges when a derived menu changes the form's
            ' size.
            picEmpresa = New PictureBox With {.Name = "picEmpresa", .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Location = New Point(628, 12), .Size = New Size(160, 80), .SizeMode = PictureBoxSizeMode.Zoom}
            btnSalir = New Button With {.Name = "btnSalir", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .Location = New Point(666, 298), .Size = New Size(122, 40), .Text = "Salir"}
            btnInfo = New Button With {.Name = "btnInfo", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .Location = New Point(538, 298), .Size = New Size(122, 40), .Text = "Info"}
            lblUsuario = New Label With {.Name = "lblUsuario", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left, .Location = New Point(12, 310), .Size = New Size(500, 20)}
            ' Hidden until DeshabilitarUI runs; no text is set here.
            lblSinSistemas = New Label With {.Name = "lblSinSistemas", .Location = New Point(100, 120), .Size = New Size(600, 60), .Visible = False,
                .Font = New Font("Verdana", 12.0!, FontStyle.Bold), .ForeColor = Color.DarkRed, .BackColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter}
            Controls.AddRange(New Control() {picRENROVAN, picEmpresa, btnSalir, btnInfo, lblUsuario, lblSinSistemas})
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedSingle
            MaximizeBox = False
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            ' D3 pads the company number to three digits: nEmpresa 7 shows DAZ007.
            lblUsuario.Text = $"Usuario: {GlobalVars.usuario}    Empresa: DAZ{GlobalVars.nEmpresa:D3}"
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            ' Same DAZnnn name as the label; for example, 12 gives DAZ012.
            Dim base As String = "DAZ" & GlobalVars.nEmpresa.ToString("D3")
            ' The literal String.Empty fills the ByRef message argument, so a failure message is
            ' discarded. When Abrir fails, nothing is disabled.
            If oAcd.Abrir(GlobalVars.servidorSQL, base, GlobalVars.usuarioSQL, GlobalVars.passwordSQL, String.Empty) Then
                ' The three-part name reads DAZ000 whatever database is current. The parameter
                ' passes Sistema as data, not as SQL text.
                Dim sistemas As DataTable = oAcd.Tabla("SELECT S_SISTEMA FROM [DAZ000].[dbo].[TA_SIS] WHERE S_SISTEMA = @sistema", "TA_SIS", Nothing, String.Empty,
                                                       New SqlParameter("@sistema", Sistema))
                ' A failed query, which returns Nothing, is treated the same as a missing system.
                If sistemas Is Nothing OrElse sistemas.Rows.Count = 0 Then DeshabilitarUI()
            End If
            MyBase.OnShown(e)
        End Sub

        ''' <summary>
        ''' Disables the menu while the database lacks the system; each menu adds its own entries.
        ''' </summary>
        Protected Overridable Sub DeshabilitarUI()
            ' An override that skips MyBase.DeshabilitarUI leaves this notice hidden.
            lblSinSistemas.Visible = True
        End Sub

        Private Sub btnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click
            ' Closing the form passed to Application.Run ends the message loop and with it the
            ' program.
            Close()
        End Sub
    End Class
End Namespace
