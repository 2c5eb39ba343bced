' Shows and edits nine settings used for withholding calculations, stored under group "W80NET" in
' the parameter store reached through frmPrincipal.oPam. Load reads each key with Traer and puts
' its P_VALOR into a combo or text box. A missing key gets a default and is flagged as both
' changed and new, so Aceptar will insert it. Change handlers are attached only at the end of
' Load, so filling the controls does not count as an edit. Aceptar then sends each flagged key
' through Llevar, and a failure keeps the dialog open for another try.
Imports WINDAZ4

Public Class frmParametros

    ''' <summary>
    ''' Leaves without calling Llevar, so any edits made on the form are dropped.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelar.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub frmParametros_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Each combo binds a two-column table: DisplayMember gives the visible text and
        ' ValueMember gives the Char code that is compared with P_VALOR on load and sent to Llevar
        ' on save.
        Dim tablaTipoFecha As New DataTable
        tablaTipoFecha.Columns.Add("Tipo", Type.GetType("System.String"))
        tablaTipoFecha.Columns.Add("Valor", Type.GetType("System.Char"))
        tablaTipoFecha.Rows.Add(New Object() {"Percibido", "P"})
        tablaTipoFecha.Rows.Add(New Object() {"Devengado", "D"})
        comboTipoFecha.DataSource = tablaTipoFecha
        comboTipoFecha.DisplayMember = "Tipo"
        comboTipoFecha.ValueMember = "Valor"

        Dim tablaSiNo As New DataTable
        tablaSiNo.Columns.Add("Des", Type.GetType("System.String"))
        tablaSiNo.Columns.Add("Valor", Type.GetType("System.Char"))
        tablaSiNo.Rows.Add(New Object() {"Si", "S"})
        tablaSiNo.Rows.Add(New Object() {"No", "N"})
        comboNoRemunerativo.DataSource = tablaSiNo
        comboNoRemunerativo.DisplayMember = "Des"
        comboNoRemunerativo.ValueMember = "Valor"

        ' Each combo gets its own copy of the Si/No table because combos bound to the same
        ' DataTable share one currency manager in the form's BindingContext, and they would then
        ' change selection together.
        comboViaticos.DataSource = tablaSiNo.Copy()
        comboViaticos.DisplayMember = "Des"
        comboViaticos.ValueMember = "Valor"

        comboSindicato.DataSource = tablaSiNo.Copy
        comboSindicato.DisplayMember = "Des"
        comboSindicato.ValueMember = "Valor"

        Dim dtP_COMO As DataTable
        Dim dtP_NOREMU As DataTable
        Dim dtP_VIATICO As DataTable
        Dim dtP_SINDICATO As DataTable
        Dim dtP_TOPE_VIA As DataTable
        Dim dtHS50D As DataTable
        Dim dtHS50T As DataTable
        Dim dtHS100D As DataTable
        Dim dtHS100T As DataTable

        ' Each key is read in its own Try, so a failing read only shows oPam.MessageError and the
        ' remaining keys still load. After a failed read that control's flags stay False, so
        ' nothing is saved for it unless the user edits it.
        Try
            dtP_COMO = frmPrincipal.oPam.Traer("W80NET", "G4TA_COMO", Nothing)
            If dtP_COMO.Rows.Count > 0 Then
                ' Only the first row returned is used. Setting SelectedValue picks the row whose
                ' Valor matches the stored code.
                comboTipoFecha.SelectedValue = dtP_COMO.Rows(0)("P_VALOR")
            Else
                ' With no stored row the combo keeps its first item, so Percibido ("P") is what
                ' gets inserted on Aceptar even if the user never touches the combo.
                cambioTipoFecha = True
                esNuevoTipoFecha = True
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtP_NOREMU = frmPrincipal.oPam.Traer("W80NET", "G4TA_NOREMU", Nothing)
            If dtP_NOREMU.Rows.Count > 0 Then
                comboNoRemunerativo.SelectedValue = dtP_NOREMU.Rows(0)("P_VALOR")
            Else
                cambioNoRemu = True
                esNuevoNoRemu = True
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtP_VIATICO = frmPrincipal.oPam.Traer("W80NET", "G4TA_VIATICO", Nothing)
            If dtP_VIATICO.Rows.Count > 0 Then
                comboViaticos.SelectedValue = dtP_VIATICO.Rows(0)("P_VALOR")
            Else
                cambioViaticos = True
                esNuevoViaticos = True
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtP_SINDICATO = frmPrincipal.oPam.Traer("W80NET", "G4TA_SINDICATO", Nothing)
            If dtP_SINDICATO.Rows.Count > 0 Then
                comboSindicato.SelectedValue = dtP_SINDICATO.Rows(0)("P_VALOR")
            Else
                cambioSindicato = True
                esNuevoSindicato = True
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtP_TOPE_VIA = frmPrincipal.oPam.Traer("W80NET", "G4TA_TOPE_VIA", Nothing)
            If dtP_TOPE_VIA.Rows.Count > 0 Then
                ' The stored P_VALOR is shown as text. On save it is read back through
                ' DecimalValue, not through Text.
                txtTopeVia.Text = dtP_TOPE_VIA.Rows(0)("P_VALOR")
            Else
                cambioTopeVia = True
                esNuevoTopeVia = True
                ' Default shown and later inserted when the key has no row.
                txtTopeVia.Text = 1732
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtHS50D = frmPrincipal.oPam.Traer("W80NET", "G4TA_HS50D", Nothing)
            If dtHS50D.Rows.Count > 0 Then
                txtHS50D.Text = dtHS50D.Rows(0)("P_VALOR")
            Else
                cambioHS50D = True
                esNuevoHS50D = True
                ' The other missing-key defaults are HS50D 0, HS50T 100, HS100D 50 and HS100T 50.
                ' Like the value at txtTopeVia, each is inserted on Aceptar because both flags are
                ' set.
                txtHS50D.Text = 0
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtHS50T = frmPrincipal.oPam.Traer("W80NET", "G4TA_HS50T", Nothing)
            If dtHS50T.Rows.Count > 0 Then
                txtHS50T.Text = dtHS50T.Rows(0)("P_VALOR")
            Else
                cambioHS50T = True
                esNuevoHS50T = True
                txtHS50T.Text = 100
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtHS100D = frmPrincipal.oPam.Traer("W80NET", "G4TA_HS100D", Nothing)
            If dtHS100D.Rows.Count > 0 Then
                txtHS100D.Text = dtHS100D.Rows(0)("P_VALOR")
            Else
                cambioHS100D = True
                esNuevoHS100D = True
                txtHS100D.Text = 50
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            dtHS100T = frmPrincipal.oPam.Traer("W80NET", "G4TA_HS100T", Nothing)
            If dtHS100T.Rows.Count > 0 Then
                txtHS100T.Text = dtHS100T.Rows(0)("P_VALOR")
            Else
                cambioHS100T = True
                esNuevoHS100T = True
                txtHS100T.Text = 50
            End If
        Catch ex As Exception
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The handlers are attached only after the loads above. Otherwise the SelectedValue and
        ' Text assignments made while loading would mark every field as changed and cause it to be
        ' saved again. Text boxes are wired to Leave, so just tabbing through a box marks it
        ' changed even when its text is the same.
        AddHandler comboTipoFecha.SelectedValueChanged, AddressOf comboTipoFecha_ValueChanged
        AddHandler comboNoRemunerativo.SelectedValueChanged, AddressOf comboNoRemunerativo_ValueChanged
        AddHandler comboViaticos.SelectedValueChanged, AddressOf comboViaticos_ValueChanged
        AddHandler comboSindicato.SelectedValueChanged, AddressOf comboSindicato_ValueChanged
        AddHandler txtTopeVia.Leave, AddressOf txtTopeVia_ValueChanged
        AddHandler txtHS50D.Leave, AddressOf txtHS50D_ValueChanged
        AddHandler txtHS50T.Leave, AddressOf txtHS50T_ValueChanged
        AddHandler txtHS100D.Leave, AddressOf txtHS100D_ValueChanged
        AddHandler txtHS100T.Leave, AddressOf txtHS100T_ValueChanged


    End Sub

    ''' <summary>
    ''' A cambio flag set to True means the field is sent to Llevar on Aceptar. The flags are never
    ''' reset, so a retry after a failed save sends every marked field again (as an update once saved).
    ''' </summary>
    Dim cambioTipoFecha As Boolean = False
    Dim cambioNoRemu As Boolean = False
    Dim cambioViaticos As Boolean = False
    Dim cambioSindicato As Boolean = False
    Dim cambioTopeVia As Boolean = False
    Dim cambioHS50D As Boolean = False
    Dim cambioHS50T As Boolean = False
    Dim cambioHS100D As Boolean = False
    Dim cambioHS100T As Boolean = False

    ''' <summary>
    ''' An esNuevo flag is True only when the key had no row at load, until it is saved. It is
    ''' forwarded as the last argument of Llevar, so a retry updates a key already inserted.
    ''' </summary>
    Dim esNuevoTipoFecha As Boolean = False
    Dim esNuevoNoRemu As Boolean = False
    Dim esNuevoViaticos As Boolean = False
    Dim esNuevoSindicato As Boolean = False
    Dim esNuevoTopeVia As Boolean = False
    Dim esNuevoHS50D As Boolean = False
    Dim esNuevoHS50T As Boolean = False
    Dim esNuevoHS100D As Boolean = False
    Dim esNuevoHS100T As Boolean = False

    ''' <summary>
    ''' Sends each flagged key independently and in a fixed order, so a failed key does not stop the
    ''' ones after it. Keys already saved in the same click stay saved.
    ''' </summary>
    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAceptar.Click
        Dim parametro As String

        If cambioTipoFecha Then
            ' The description text is stored together with the key. "C" is the type code passed
            ' for combo values, while the numeric fields below pass "N".
            parametro = "Qué fecha toma para la el cálculo de retenciones"
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_COMO", comboTipoFecha.SelectedValue, parametro, "C", esNuevoTipoFecha) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Clearing DialogResult keeps a result set by the button from closing the form, so
                ' the user can correct the value and click Aceptar again.
                DialogResult = DialogResult.None
            Else
                ' From now on this key exists in the store, so a repeated click updates it instead
                ' of inserting it.
                esNuevoTipoFecha = False
            End If
        End If

        If cambioNoRemu Then
            parametro = "Si toma no 'unerativos para el cálculo de retenciones"
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_NOREMU", comboNoRemunerativo.SelectedValue, parametro, "C", esNuevoNoRemu) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoNoRemu = False
            End If
        End If

        If cambioViaticos Then
            parametro = "Si toma viáticos para el cálculo de retenciones"
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_VIATICO", comboViaticos.SelectedValue, parametro, "C", esNuevoViaticos) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoViaticos = False
            End If
        End If

        If cambioSindicato Then
            parametro = "Si toma sindicato para el cálculo de retenciones"
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_SINDICATO", comboSindicato.SelectedValue, parametro, "C", esNuevoSindicato) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoSindicato = False
            End If
        End If

        If cambioTopeVia Then
            parametro = "Límite de deducciones de Viáticos"
            ' The numeric fields send the text box's DecimalValue rather than its Text, together
            ' with type code "N".
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_TOPE_VIA", txtTopeVia.DecimalValue, parametro, "N", esNuevoTopeVia) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoTopeVia = False
            End If
        End If

        If cambioHS50D Then
            parametro = "Límite en % de las deducciones de horas extra 50%"
            ' Same pattern as the keys above, applied to the limit on deductions for 50% overtime.
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_HS50D", txtHS50D.DecimalValue, parametro, "N", esNuevoHS50D) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoHS50D = False
            End If
        End If

        If cambioHS50T Then
            parametro = "Límite en % de horas extra 50% para entrar a tabla"
            ' The threshold key for 50% overtime, sent the same way as the other numeric keys.
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_HS50T", txtHS50T.DecimalValue, parametro, "N", esNuevoHS50T) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoHS50T = False
            End If
        End If

        If cambioHS100D Then
            parametro = "Límite en % de las deducciones de horas extra 100%"
            ' The deduction limit for 100% overtime, saved when the box was left or was missing at
            ' load.
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_HS100D", txtHS100D.DecimalValue, parametro, "N", esNuevoHS100D) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoHS100D = False
            End If
        End If

        If cambioHS100T Then
            parametro = "Límite en % de horas extra 100% para entrar a tabla"
            ' The last key, the threshold for 100% overtime. Once all flagged keys have been
            ' tried, the form closes unless some Llevar call cleared DialogResult.
            If Not frmPrincipal.oPam.Llevar("W80NET", "G4TA_HS100T", txtHS100T.DecimalValue, parametro, "N", esNuevoHS100T) Then
                MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = DialogResult.None
            Else
                esNuevoHS100T = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens frmCodigos modally and disposes it once it closes. This does not touch any flags or
    ''' values on this form.
    ''' </summary>
    Private Sub btnCodigos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCodigos.Click
        Dim frGACO As New frmCodigos
        frGACO.ShowDialog()
        frGACO.Dispose()
    End Sub

    ''' <summary>
    ''' The handlers take no parameters, which VB's relaxed delegate conversion allows with
    ''' AddHandler. Each one only raises a flag, and the control's value is read when Aceptar runs.
    ''' </summary>
    Protected Sub comboTipoFecha_ValueChanged()
        cambioTipoFecha = True
    End Sub

    Protected Sub comboNoRemunerativo_ValueChanged()
        cambioNoRemu = True
    End Sub

    Protected Sub comboViaticos_ValueChanged()
        cambioViaticos = True
    End Sub

    Protected Sub comboSindicato_ValueChanged()
        cambioSindicato = True
    End Sub

    ''' <summary>
    ''' Despite the ValueChanged name, this runs on txtTopeVia.Leave, as attached at the end of
    ''' Load.
    ''' </summary>
    Protected Sub txtTopeVia_ValueChanged()
        cambioTopeVia = True
    End Sub

    Protected Sub txtHS50D_ValueChanged()
        cambioHS50D = True
    End Sub

    Protected Sub txtHS50T_ValueChanged()
        cambioHS50T = True
    End Sub

    Protected Sub txtHS100D_ValueChanged()
        cambioHS100D = True
    End Sub

    ''' <summary>
    ''' Last Leave handler. Like the others, it never resets the flag, so once the box is left the
    ''' key is sent on every Aceptar click.
    ''' </summary>
    Protected Sub txtHS100T_ValueChanged()
        cambioHS100T = True
    End Sub

End Class
