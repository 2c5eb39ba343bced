' Windows form for running imports through the oSue and oPer objects held by frmPrincipal: rubro
' codes, salary codes, categories, staff and monthly salary records, plus switching automatic
' staff import on or off. Most handlers follow one pattern: ChangeUI(False), one call that returns
' a Boolean, then a success message or the object's MessageError, then ChangeUI(True). The salary
' import loops month by month from the month chosen in dtpDesde up to the current month. Every
' call runs on the UI thread, so the form is blocked until it returns.
Imports WINDAZ4
Imports Telerik.WinControls.UI

Public Class frmImportarClipper

    Private Sub frmImportarClipper_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Defaults the start date to the first of the current month by adding 1 - Today.Day days;
        ' on the 17th that adds -16 days, giving the 1st.
        dtpDesde.Value = DateAdd(DateInterval.Day, 1 - Today.Day, Today)
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' True restores the default cursor and enables the listed controls; False shows the wait
    ''' cursor and disables them so no second import can start mid-run. Every exit path of a handler
    ''' that passes False must later pass True, or the form stays locked.
    ''' </summary>
    Private Sub ChangeUI(estado As Boolean)
        If estado = True Then
            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.WaitCursor
        End If
        btnCerrar.Enabled = estado
        btnImportarCategoria.Enabled = estado
        btnImportarCodRub.Enabled = estado
        btnImportarCodSue.Enabled = estado
        btnImportarPersonal.Enabled = estado
        btnSueldos.Enabled = estado
        dtpDesde.Enabled = estado
        btnTriggerPersonal.Enabled = estado
        btnTriggerPersonalDesactivar.Enabled = estado
    End Sub

    Private Sub btnImportarCodRub_Click(sender As Object, e As EventArgs) Handles btnImportarCodRub.Click
        ChangeUI(False)

        ' The argument is passed as Nothing; on a False result the reason is read from
        ' oSue.MessageError.
        If frmPrincipal.oSue.ImportarCodRub(Nothing) = True Then
            MessageBox.Show("Importación de códigos de rubros finalizada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("La importación de códigos de rubros falló" & Environment.NewLine & frmPrincipal.oSue.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If


        ChangeUI(True)
        
    End Sub

    Private Sub btnImportarCodSue_Click(sender As Object, e As EventArgs) Handles btnImportarCodSue.Click
        ChangeUI(False)
        If frmPrincipal.oSue.ImportarCodSue(Nothing) = True Then
            MessageBox.Show("Importación de códigos de sueldos finalizada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("La importación de códigos de sueldos falló" & Environment.NewLine & frmPrincipal.oSue.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ChangeUI(True)
    End Sub

    Private Sub btnImportarCategoria_Click(sender As Object, e As EventArgs) Handles btnImportarCategoria.Click
        ChangeUI(False)
        If frmPrincipal.oPer.ImportarCategoria(Nothing) = True Then
            MessageBox.Show("Importación de categorías finalizada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("La importación de categorías falló" & Environment.NewLine & frmPrincipal.oPer.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ChangeUI(True)
    End Sub

    Private Sub btnImportarPersonal_Click(sender As Object, e As EventArgs) Handles btnImportarPersonal.Click
        ChangeUI(False)
        If frmPrincipal.oPer.ImportarPersonal(Nothing) = True Then
            MessageBox.Show("Importación de personal finalizada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("La importación de personal falló" & Environment.NewLine & frmPrincipal.oPer.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ChangeUI(True)
    End Sub

    Private Sub btnTriggerPersonal_Click(sender As Object, e As EventArgs) Handles btnTriggerPersonal.Click
        ChangeUI(False)
        ' True enables automatic staff import; the button below calls the same method with False
        ' to turn it off.
        If frmPrincipal.oPer.TriggerPersonal(True, Nothing) = True Then
            MessageBox.Show("Importación automática de personal habilitada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("La habilitación de la importación automática de personal falló" & Environment.NewLine & frmPrincipal.oPer.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ChangeUI(True)
    End Sub

    Private Sub btnTriggerPersonalDesactivar_Click(sender As Object, e As EventArgs) Handles btnTriggerPersonalDesactivar.Click
        If frmPrincipal.oPer.TriggerPersonal(False, Nothing) = True Then
            MessageBox.Show("Importación automática de personal deshabilitada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("La deshabilitación de la importación automática de personal falló" & Environment.NewLine & frmPrincipal.oPer.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub



    Private Sub btnSueldos_Click(sender As Object, e As EventArgs) Handles btnSueldos.Click
        ChangeUI(False)

        ' DateDiff is negative when the chosen date is in an earlier month. For example, with
        ' today in June and dtpDesde in March, meses runs -3, -2, -1, 0, covering March through
        ' June. If the chosen month is after the current one, the loop body never runs and the
        ' success message still shows.
        For meses As Integer = DateDiff(DateInterval.Month, Today, dtpDesde.Value) To 0
            Dim primerodemes As Date = DateAdd(DateInterval.Day, 1 - Today.Day, Today)
            ' Offsets are added to the first of the month, so short months never shift the day.
            Dim p As Date = DateAdd(DateInterval.Month, meses, primerodemes)

            ' Processing stops at the first failing month: earlier months have already been
            ' processed and later ones are not attempted. ChangeUI(True) runs before Exit Sub so
            ' the form is usable again.
            If frmPrincipal.oSue.ActualizarRubrica(p, Nothing) = False Then
                MessageBox.Show("La importación de sueldos falló" & Environment.NewLine & frmPrincipal.oSue.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ChangeUI(True)
                Exit Sub
            End If
        Next


        MessageBox.Show("Importación de sueldos finalizada correctamente", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ChangeUI(True)
    End Sub


    Private Sub dtpDesde_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDesde.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter in the date picker starts the salary import just as the button does. The
            ' handler ignores sender and e, so passing Nothing is harmless.
            btnSueldos_Click(Nothing, Nothing)

        End If
    End Sub
End Class
