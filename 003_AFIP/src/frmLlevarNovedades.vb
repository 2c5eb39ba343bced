' Loads retention amounts into payroll entries on a background thread while the dialog shows a
' loading image. ShowDialog stores the date range and the flag for past employees, and Shown then
' starts tUi. tUi starts tNovedades and waits for it to finish. tNovedades reads the latest period
' date and a code parameter, then saves every nonzero amount within one transaction. Any failure
' rolls the transaction back and puts its message in strError. After Join, tUi reports strError or
' success through the Invoke helpers.
Imports WINDAZ4
Imports System.Threading
Public Class frmLlevarNovedades
    Private threadNovedades As Thread
    Private threadUI As Thread
    Private desde As Date
    Private hasta As Date
    Private bajas As Boolean
    ''' <summary>
    ''' Empty means success. Only the worker thread writes it, and tUi reads it after Join, so the
    ''' two threads never touch it at the same time.
    ''' </summary>
    Private strError As String = String.Empty

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Use this overload so the fields are set before the modal loop raises Shown. A plain
    ''' ShowDialog would leave the range at its default dates.
    ''' </summary>
    Friend Overloads Sub ShowDialog(desde As Date, hasta As Date, traeBajas As Boolean)
        Me.desde = desde
        Me.hasta = hasta
        Me.bajas = traeBajas
        MyBase.ShowDialog()
    End Sub

    Private Sub frmLlevarNovedades_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not Me.DesignMode Then
            threadUI = New Thread(New ThreadStart(AddressOf tUi))
            threadUI.IsBackground = True
            threadUI.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs off the UI thread so the wait in Join does not freeze the dialog. Every control change
    ''' therefore goes through the Invoke helpers.
    ''' </summary>
    Private Sub tUi()
        threadNovedades = New Thread(New ThreadStart(AddressOf tNovedades))
        threadNovedades.IsBackground = True
        threadNovedades.Start()

        threadNovedades.Join()
        If String.IsNullOrEmpty(strError) Then
            SetTextLblTitulo("Carga finalizada")
            SetColorLblTitulo(Color.Green)
        Else
            SetTextLblTitulo(strError)
            SetColorLblTitulo(Color.Red)
        End If
        SetVisibleLoading(False)
        SetVisibleCerrar(True)
        Dim h As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        WindowsApi.FlashWindow(h, True, True, 1)
    End Sub

    Private Sub tNovedades()
        Dim desdeW2 As Date
        Dim pCodGan As Short
        Try
            ' The database name is WO plus the company number padded to three digits, so company 7
            ' gives WO007. An empty table makes MAX return null, the parse fails, and its message
            ' is reported.
            desdeW2 = Date.Parse(frmPrincipal.oSue.oDat.Tabla(String.Format("SELECT MAX(D_FEC_PER) FROM WO{0}..DATO_LIQ", nEmpresa.ToString("D3")), "tabla", Nothing, "").Rows(0)(0))
        Catch ex As Exception
            strError = ex.Message
            Exit Sub
        End Try
        Try
            pCodGan = Short.Parse(frmPrincipal.oPam.Traer("W04NET", "W04_CODGAN", Nothing).Rows(0)("P_VALOR"))
        Catch ex As Exception
            ' Traer gives Nothing when the read fails, with the reason in MessageError; a missing
            ' W04_CODGAN row or a value that is not a short number throws with its own message.
            strError = If(TypeOf ex Is NullReferenceException, frmPrincipal.oPam.MessageError, ex.Message)
            Exit Sub
        End Try
        ' The transaction wraps the query and every save, so a failure partway through keeps no
        ' entries at all.
        Dim trans As SqlClient.SqlTransaction = frmPrincipal.oGan.EmpezarTransaccion(IsolationLevel.ReadCommitted)
        Try
            For Each r As DataRow In frmPrincipal.oGan.TraerRetencionesPorLegajo(desde, hasta, bajas, trans).Rows
                ' Zero amounts are skipped. The period date passed is the first day of the month
                ' of hasta, so a mid-March hasta gives March 1.
                If Decimal.Parse(r("A_RETENER")) <> 0.0D _
                AndAlso Not frmPrincipal.oSue.GrabarNovedad(desdeW2, "L"c, CLng(r("P_LEGAJO")), pCodGan, CDec(r("A_RETENER")), DateSerial(hasta.Year, hasta.Month, 1), "W80NET", Nothing, 0, 0, "", trans) Then
                    strError = frmPrincipal.oSue.MessageError
                    frmPrincipal.oGan.CancelarTransaccion(trans)
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' The query failed (Nothing, with the reason in MessageError) or an amount does not read
            ' as a number: nothing is kept, as for a failed save.
            strError = If(TypeOf ex Is NullReferenceException, frmPrincipal.oGan.MessageError, ex.Message)
            frmPrincipal.oGan.CancelarTransaccion(trans)
            Exit Sub
        End Try
        ' This is reached only after every row has been saved or skipped.
        frmPrincipal.oGan.ConfirmarTransaccion(trans)
    End Sub

    ''' <summary>
    ''' When called from the worker thread, this runs itself again on the UI thread through Invoke.
    ''' </summary>
    Private Sub SetTextLblTitulo(s As String)
        If lblTitulo.InvokeRequired Then
            lblTitulo.Invoke(New Action(Of String)(AddressOf SetTextLblTitulo), {s})
        Else
            lblTitulo.Text = s
        End If
    End Sub

    Private Sub SetColorLblTitulo(c As Color)
        If lblTitulo.InvokeRequired Then
            lblTitulo.Invoke(New Action(Of Color)(AddressOf SetColorLblTitulo), {c})
        Else
            lblTitulo.ForeColor = c
        End If
    End Sub

    Private Sub CloseForm()
        If Me.InvokeRequired Then
            Me.Invoke(New Action(AddressOf CloseForm))
        Else
            Me.Close()
        End If
    End Sub

    Private Sub SetVisibleLoading(b As Boolean)
        If picLoading.InvokeRequired Then
            picLoading.Invoke(New Action(Of Boolean)(AddressOf SetVisibleLoading), {b})
        Else
            picLoading.Visible = b
        End If
    End Sub

    Private Sub frmLlevarNovedades_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

    Private Sub SetVisibleCerrar(b As Boolean)
        ' Tests the form instead of the button. Both belong to the same UI thread, so the outcome
        ' is the same.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Boolean)(AddressOf SetVisibleCerrar), {b})
        Else
            btnCerrar.Visible = b
        End If
    End Sub
End Class
