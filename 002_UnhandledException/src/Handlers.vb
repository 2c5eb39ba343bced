''' <summary>
''' Passes a caught exception, with the MailError, Usuario and Base values, to a PopUp dialog, then
''' kills the process. The three properties should be set before any exception arrives, because each
''' handler reads the fields at that moment.
''' </summary>
Public Class Handlers
    Private strMailError As String
    Private strUsuario As String
    Private strBase As String

    Public Property MailError() As String
        Get
            Return strMailError
        End Get
        Set(ByVal Value As String)
            strMailError = Value
        End Set
    End Property

    Public Property Usuario() As String
        Get
            Return strUsuario
        End Get
        Set(ByVal Value As String)
            strUsuario = Value
        End Set
    End Property

    Public Property Base() As String
        Get
            Return Me.strBase
        End Get
        Set(ByVal Value As String)
            Me.strBase = Value
        End Set
    End Property

    Sub New()
    End Sub

    'Plain handler attached to the "top-level exception catcher"
    Public Sub ExceptionHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        ' ExceptionObject is declared as Object, so CType converts it to System.Exception for the
        ' PopUp constructor.
        Dim ventana As New PopUp(CType(e.ExceptionObject, System.Exception), strMailError, strUsuario, strBase)
        ventana.ShowDialog()

        ' Kill runs only after ShowDialog returns, so the dialog stays open until closed and the
        ' process never resumes.
        System.Diagnostics.Process.GetCurrentProcess.Kill()
    End Sub

    'Handler for application thread exceptions
    Public Sub ThreadHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' e.Exception is already typed as Exception, so no cast is needed here.
        Dim ventana As New PopUp(e.Exception, strMailError, strUsuario, strBase)
        ventana.ShowDialog()
        System.Diagnostics.Process.GetCurrentProcess.Kill()
    End Sub
End Class
