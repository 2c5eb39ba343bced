' Runs the export when the form is first shown, without blocking its message loop. A coordinating
' background thread starts a worker thread and waits for it with Join. The worker exports family
' data and then deductions inside one SQL transaction. The coordinator then shows success in green
' or the error in red, hides the loading picture, reveals the close button and flashes the main
' window. strError is the only state the two threads share, and the coordinator reads it only
' after Join returns.
Imports System.Threading
Imports WINDAZ4

Public Class frmExportarClipper

    Dim threadExportar As Thread
    Dim threadUI As Thread
    ''' <summary>
    ''' Stays empty on success. Only tExportar writes it, with the first failure's message, and tUi
    ''' reads it afterwards.
    ''' </summary>
    Dim strError As String = String.Empty

    Private Sub frmExportarClipper_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not Me.DesignMode Then
            threadUI = New Thread(AddressOf tUi)
            threadUI.IsBackground = True
            threadUI.Start()
        End If
    End Sub

    Private Sub tUi()
        threadExportar = New Thread(AddressOf tExportar)
        threadExportar.IsBackground = True
        threadExportar.Start()

        ' Join blocks only this coordinating thread, so the UI thread stays free to process the
        ' Invoke calls made below.
        threadExportar.Join()

        If String.IsNullOrEmpty(strError) Then
            SetTextLblTitulo("Exportación finalizada")
            SetColorLblTitulo(Color.Green)
        Else
            SetTextLblTitulo(strError)
            SetColorLblTitulo(Color.Red)
        End If

        SetVisibleLoading(False)
        SetVisibleCerrar(True)

        Dim ptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        WindowsApi.FlashWindow(ptr, True, True, 1)
    End Sub

    Private Sub tExportar()
        ' Both exports share this transaction, so a deductions failure also rolls back the family
        ' export. The company number is padded to three digits, so 7 becomes "007".
        Dim sqlT As SqlClient.SqlTransaction = frmPrincipal.oGan.EmpezarTransaccion(IsolationLevel.ReadCommitted)

        If Not frmPrincipal.oGan.ExportarMediatorFamilia(WINDAZ4.GlobalVars.nEmpresa.ToString("D3"), sqlT) Then
            strError = "Error al intentar exportar datos de Familia" & Environment.NewLine & frmPrincipal.oGan.MessageError
            frmPrincipal.oGan.CancelarTransaccion(sqlT)
            Return
        End If

        If Not frmPrincipal.oGan.ExportarMediatorDeducciones(WINDAZ4.GlobalVars.nEmpresa.ToString("D3"), sqlT) Then
            strError = "Error al intentar exportar datos de Deducciones" & Environment.NewLine & frmPrincipal.oGan.MessageError
            frmPrincipal.oGan.CancelarTransaccion(sqlT)
            Return
        End If

        ' Reached only when both exports succeeded.
        frmPrincipal.oGan.ConfirmarTransaccion(sqlT)
    End Sub

    Private Sub SetTextLblTitulo(ByVal s As String)
        If lblTitulo.InvokeRequired Then
            ' Invoke runs this same method again on the UI thread, where InvokeRequired is false,
            ' so the label is set there.
            lblTitulo.Invoke(New Action(Of String)(AddressOf SetTextLblTitulo), New Object() {s})
        Else
            lblTitulo.Text = s
        End If
    End Sub

    Private Sub SetColorLblTitulo(ByVal c As System.Drawing.Color)
        If lblTitulo.InvokeRequired Then
            lblTitulo.Invoke(New Action(Of Color)(AddressOf SetColorLblTitulo), New Object() {c})
        Else
            lblTitulo.ForeColor = c
        End If
    End Sub

    Private Sub CloseForm()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Action(AddressOf CloseForm))
        Else
            Me.Close()
        End If
    End Sub

    Private Sub SetVisibleLoading(ByVal b As Boolean)
        If Me.picLoading.InvokeRequired Then
            Me.picLoading.Invoke(New Action(Of Boolean)(AddressOf SetVisibleLoading), New Object() {b})
        Else
            Me.picLoading.Visible = b
        End If
    End Sub

    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

    Private Sub SetVisibleCerrar(ByVal b As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Boolean)(AddressOf SetVisibleCerrar), New Object() {b})
        Else
            Me.btnCerrar.Visible = b
        End If
    End Sub
End Class
