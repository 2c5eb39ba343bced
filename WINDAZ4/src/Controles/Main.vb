Namespace Controles
    ''' <summary>
    ''' Start of every menu program.
    ''' </summary>
    Public Class Main
        Private Const MailErrores As String = "errores@soporte.example"

        ''' <summary>
        ''' Joins the error dialog to the application's exception events, reads the first DAZ*.dat
        ''' beside the program into GlobalVars, takes the company number (first argument, default 1)
        ''' and the user (second argument, default the session's user), and runs the menu form of
        ''' type menu for sistema.
        ''' </summary>
        Public Shared Sub MainForm(sistema As String, menu As Type, args As IList(Of String))
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            Dim ini As String = IO.Directory.GetFiles(Application.StartupPath, "DAZ*.dat").FirstOrDefault(Function(f) IO.Path.GetExtension(f) = ".dat")
            If ini Is Nothing Then
                MessageBox.Show("No se ha encontrado ningún archivo de configuración válido en la carpeta de instalación", sistema, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            Miscelaneas.LeerIni(ini)
            If args.Count > 0 AndAlso IsNumeric(args(0)) Then GlobalVars.nEmpresa = CInt(args(0))
            GlobalVars.usuario = If(args.Count > 1, args(1), Environment.UserName)

            Dim handlers As New UnhandledException.Handlers With {.MailError = MailErrores, .Usuario = GlobalVars.usuario, .Base = "DAZ" & GlobalVars.nEmpresa.ToString("D3")}
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf handlers.ExceptionHandler
            AddHandler Application.ThreadException, AddressOf handlers.ThreadHandler
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)

            Dim frm As Formularios.frmMenuRENROVAN = CType(Activator.CreateInstance(menu), Formularios.frmMenuRENROVAN)
            frm.Sistema = sistema
            Application.Run(frm)
        End Sub
    End Class
End Namespace
