''' <summary>
''' Edits twelve company payroll codes and rubros stored as parameters of the W04NET group, reading
''' and writing them through the shared frmPrincipal.oPam object. Load fetches each key with Traer
''' and copies its P_VALOR into the matching text box. For a key with no row it raises both the
''' cambio and the esNuevo flag. Only after all keys are read does it attach the TextChanged
''' handlers, so later edits raise the cambio flag of their field. Accept requires every txt box to
''' be non-empty, then calls Llevar only for flagged fields, passing esNuevo, and keeps the dialog
''' open if any call fails.
''' </summary>
Public Class frmCodigos
    ''' <summary>
    ''' Cambio flags mark a field whose parameter must be written on Accept. Each is raised by its
    ''' TextChanged handler, or by Load when the key has no row. Nothing in the form lowers one
    ''' again, so once raised the field is sent on every later Accept.
    ''' </summary>
    Private cambioCodNoRemu As Boolean = False
    Private cambioCodVia As Boolean = False
    Private cambioCodViaAju As Boolean = False
    Private cambioCodGan As Boolean = False
    Private cambioRubJub As Boolean = False
    Private cambioRubGan As Boolean = False
    Private cambioRubSin As Boolean = False
    Private cambioRubOS As Boolean = False
    Private cambioRubSAC As Boolean = False
    Private cambioRubVac As Boolean = False
    Private cambioRubNoRemu As Boolean = False
    Private cambioRubVia As Boolean = False

    ''' <summary>
    ''' Set only when Traer returned no row for the key, and passed to Llevar as its last argument.
    ''' Cleared once the parameter is saved, so a later Accept updates it instead of inserting it again.
    ''' </summary>
    Private esNuevoCodNoRemu As Boolean = False
    ''' <summary>
    ''' The remaining esNuevo flags follow the same rule, one per field, each paired by suffix with
    ''' the cambio flag of the same name.
    ''' </summary>
    Private esNuevoCodVia As Boolean = False
    Private esNuevoCodViaAju As Boolean = False
    Private esNuevoCodGan As Boolean = False
    Private esNuevoRubJub As Boolean = False
    Private esNuevoRubGan As Boolean = False
    Private esNuevoRubSin As Boolean = False
    Private esNuevoRubOS As Boolean = False
    Private esNuevoRubSAC As Boolean = False
    Private esNuevoRubVac As Boolean = False
    Private esNuevoRubNoRemu As Boolean = False
    Private esNuevoRubVia As Boolean = False

    ''' <summary>
    ''' Each key is read in its own Try block. A failing Traer shows its message and leaves that box
    ''' empty with both of its flags still False, while the other keys still load.
    ''' </summary>
    Private Sub frmCodigos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Cargo los valores (Códigos de la empresa)
        Dim dTbl As DataTable

        'CodNoRemu
        Try
            ' Only the first returned row is used, and its P_VALOR is assigned to Text by implicit
            ' conversion. Assigning Text here raises no cambio flag, because the handlers are not
            ' yet attached.
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_CODNOR")
            If dTbl.Rows.Count > 0 Then
                txtCodNoRemu.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                ' With no row, both flags are raised so the parameter is sent on Accept as a new
                ' one. The box stays empty, and the check in Accept refuses an empty box until the
                ' user fills it in.
                Me.cambioCodNoRemu = True
                Me.esNuevoCodNoRemu = True
            End If
        Catch ex As Exception
            ' The error is shown and loading goes on with the next key. No flag is set for this
            ' field.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'CodVia
        Try
            ' Same pattern as the block above. The blocks differ only in key, text box and flag
            ' pair, and these must match the corresponding block in btnAceptar_Click.
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_CODVIA")
            If dTbl.Rows.Count > 0 Then
                txtCodVia.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioCodVia = True
                Me.esNuevoCodVia = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'CodViaAju
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_CODVIAAJU")
            If dTbl.Rows.Count > 0 Then
                txtCodViaAju.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioCodViaAju = True
                Me.esNuevoCodViaAju = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'CodGan
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_CODGAN")
            If dTbl.Rows.Count > 0 Then
                txtCodGan.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioCodGan = True
                Me.esNuevoCodGan = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubJub
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBJUB")
            If dTbl.Rows.Count > 0 Then
                txtRubJub.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubJub = True
                Me.esNuevoRubJub = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubGan
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBGAN")
            If dTbl.Rows.Count > 0 Then
                txtRubGan.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubGan = True
                Me.esNuevoRubGan = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubSin
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBSIN")
            If dTbl.Rows.Count > 0 Then
                txtRubSin.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubSin = True
                Me.esNuevoRubSin = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubOS
        Try
            ' The RubOS box maps to the key W04_RUBOBR, which does not repeat the field's suffix.
            ' Keep it identical to the key passed to Llevar for this box in Accept.
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBOBR")
            If dTbl.Rows.Count > 0 Then
                txtRubOS.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubOS = True
                Me.esNuevoRubOS = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubSAC
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBSAC")
            If dTbl.Rows.Count > 0 Then
                txtRubSAC.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubSAC = True
                Me.esNuevoRubSAC = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubVac
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBVAC")
            If dTbl.Rows.Count > 0 Then
                txtRubVac.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubVac = True
                Me.esNuevoRubVac = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubNoRemu
        Try
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBNOR")
            If dTbl.Rows.Count > 0 Then
                txtRubNoRemu.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubNoRemu = True
                Me.esNuevoRubNoRemu = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'RubVia
        Try
            ' Last of the twelve reads; after it every box holds either its stored value or
            ' nothing.
            dTbl = frmPrincipal.oPam.Traer("W04NET", "W04_RUBVIA")
            If dTbl.Rows.Count > 0 Then
                txtRubVia.Text = dTbl.Rows(0).Item("P_VALOR")
            Else
                Me.cambioRubVia = True
                Me.esNuevoRubVia = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The handlers are attached here, after every Text assignment above, instead of by Handles
        ' clauses. Otherwise loading the stored values would raise all cambio flags, and Accept
        ' would rewrite every parameter.
        AddHandler txtCodNoRemu.TextChanged, AddressOf txtCodNoRemu_TextChanged
        AddHandler txtCodVia.TextChanged, AddressOf txtCodVia_TextChanged
        AddHandler txtCodViaAju.TextChanged, AddressOf txtCodViaAju_TextChanged
        AddHandler txtCodGan.TextChanged, AddressOf txtCodGan_TextChanged
        AddHandler txtRubJub.TextChanged, AddressOf txtRubJub_TextChanged
        AddHandler txtRubGan.TextChanged, AddressOf txtRubGan_TextChanged
        AddHandler txtRubSin.TextChanged, AddressOf txtRubSin_TextChanged
        AddHandler txtRubOS.TextChanged, AddressOf txtRubOS_TextChanged
        AddHandler txtRubSAC.TextChanged, AddressOf txtRubSAC_TextChanged
        AddHandler txtRubVac.TextChanged, AddressOf txtRubVac_TextChanged
        AddHandler txtRubNoRemu.TextChanged, AddressOf txtRubNoRemu_TextChanged
        AddHandler txtRubVia.TextChanged, AddressOf txtRubVia_TextChanged
    End Sub

    ''' <summary>
    ''' Closes without writing anything. Edits and flags are discarded with the form.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates first, then writes each flagged field in a fixed order, one Llevar call per field.
    ''' A failure only marks the dialog to stay open and does not stop the remaining fields from
    ''' being written.
    ''' </summary>
    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        'Controlo que se ingresen todos los datos.
        For Each oControl As Control In Me.Controls
            ' The test is on the name prefix and on a length of zero. A box holding only spaces
            ' passes.
            If oControl.Name.StartsWith("txt") AndAlso _
               oControl.Text.Length = 0 Then
                MessageBox.Show("Debe ingresar todos los códigos para continuar", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The method exits before any Llevar call, so nothing is written when a box is
                ' empty, and the form stays open.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Next

        ' AndAlso skips Llevar entirely for an unflagged field. The value is taken from the box's
        ' IntValue, and the remaining arguments are the key, a description and "N", followed by
        ' the esNuevo flag.
        If Me.cambioCodNoRemu AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                   "W04_CODNOR", _
                                                                   Me.txtCodNoRemu.IntValue, _
                                                                   "Codigo Sueldos No Remunerativo", _
                                                                   "N", _
                                                                   Me.esNuevoCodNoRemu) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Overrides the OK result set on the button so the dialog stays open after a failed
            ' save. The cambio flags are not reset, so a second Accept sends every flagged field
            ' again; those already created go as updates, as their esNuevo flag was cleared.
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioCodNoRemu Then
            ' Reached only when the field is flagged and Llevar returned True. An unflagged field
            ' skips both branches and keeps its esNuevo value.
            Me.esNuevoCodNoRemu = False
        End If

        ' Each block is independent of the ones above. For example, if W04_CODNOR fails and
        ' W04_CODVIA saves, the dialog stays open. On the next Accept both are sent again, CodVia
        ' with esNuevo now False.
        If Me.cambioCodVia AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_CODVIA", _
                                                                Me.txtCodVia.IntValue, _
                                                                "Codigo Sueldos Viaticos", _
                                                                "N", _
                                                                Me.esNuevoCodVia) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioCodVia Then
            Me.esNuevoCodVia = False
        End If

        If Me.cambioCodViaAju AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                   "W04_CODVIAAJU", _
                                                                   Me.txtCodViaAju.IntValue, _
                                                                   "Codigo Sueldos Viaticos Ajuste", _
                                                                   "N", _
                                                                   Me.esNuevoCodViaAju) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioCodViaAju Then
            Me.esNuevoCodViaAju = False
        End If

        ' Same structure as the two blocks above. Only the key, the box, the description and the
        ' flag pair change.
        If Me.cambioCodGan AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_CODGAN", _
                                                                Me.txtCodGan.IntValue, _
                                                                "Cogido Sueldos Ganancia", _
                                                                "N", _
                                                                Me.esNuevoCodGan) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioCodGan Then
            Me.esNuevoCodGan = False
        End If

        ' The first of the rubro blocks; it follows the same rules as the code blocks above it.
        If Me.cambioRubJub AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_RUBJUB", _
                                                                Me.txtRubJub.IntValue, _
                                                                "Rubro Jubilacion", _
                                                                "N", _
                                                                Me.esNuevoRubJub) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubJub Then
            Me.esNuevoRubJub = False
        End If

        If Me.cambioRubGan AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_RUBGAN", _
                                                                Me.txtRubGan.IntValue, _
                                                                "Rubro Ganancias", _
                                                                "N", _
                                                                Me.esNuevoRubGan) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubGan Then
            Me.esNuevoRubGan = False
        End If

        If Me.cambioRubSin AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_RUBSIN", _
                                                                Me.txtRubSin.IntValue, _
                                                                "Rubro Sindicato", _
                                                                "N", _
                                                                Me.esNuevoRubSin) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubSin Then
            Me.esNuevoRubSin = False
        End If

        ' Writes the RubOS box under W04_RUBOBR, the key Load read it from.
        If Me.cambioRubOS AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                               "W04_RUBOBR", _
                                                               Me.txtRubOS.IntValue, _
                                                               "Rubro Obra Social", _
                                                               "N", _
                                                               Me.esNuevoRubOS) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubOS Then
            Me.esNuevoRubOS = False
        End If

        ' A failure here also sets DialogResult to None. Any earlier failure has already done the
        ' same, so the result reflects every block, not only the last one.
        If Me.cambioRubSAC AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_RUBSAC", _
                                                                Me.txtRubSAC.IntValue, _
                                                                "Rubro SAC", _
                                                                "N", _
                                                                Me.esNuevoRubSAC) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubSAC Then
            Me.esNuevoRubSAC = False
        End If

        If Me.cambioRubVac AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_RUBVAC", _
                                                                Me.txtRubVac.IntValue, _
                                                                "Rubro Vacaciones", _
                                                                "N", _
                                                                Me.esNuevoRubVac) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubVac Then
            Me.esNuevoRubVac = False
        End If

        If Me.cambioRubNoRemu AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                   "W04_RUBNOR", _
                                                                   Me.txtRubNoRemu.IntValue, _
                                                                   "Rubro No Remunerativo", _
                                                                   "N", _
                                                                   Me.esNuevoRubNoRemu) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubNoRemu Then
            Me.esNuevoRubNoRemu = False
        End If

        ' After this last block, DialogResult is still OK only if every flagged Llevar succeeded.
        ' The form therefore closes only when all pending writes went through.
        If Me.cambioRubVia AndAlso Not frmPrincipal.oPam.Llevar("W04NET", _
                                                                "W04_RUBVIA", _
                                                                Me.txtRubVia.IntValue, _
                                                                "Rubro Viaticos", _
                                                                "N", _
                                                                Me.esNuevoRubVia) Then
            MessageBox.Show(frmPrincipal.oPam.MessageError, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.cambioRubVia Then
            Me.esNuevoRubVia = False
        End If
    End Sub

    ''' <summary>
    ''' Raises the flag on any change, even one that restores the loaded value, and never looks at
    ''' the text. Validation happens only in Accept.
    ''' </summary>
    Private Sub txtCodNoRemu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioCodNoRemu = True
    End Sub

    ''' <summary>
    ''' Like every handler below, this sets only the cambio flag of its own box. It leaves esNuevo
    ''' as Load set it.
    ''' </summary>
    Private Sub txtCodVia_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioCodVia = True
    End Sub

    Private Sub txtCodViaAju_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioCodViaAju = True
    End Sub

    Private Sub txtCodGan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioCodGan = True
    End Sub

    Private Sub txtRubJub_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubJub = True
    End Sub

    Private Sub txtRubGan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubGan = True
    End Sub

    Private Sub txtRubSin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubSin = True
    End Sub

    Private Sub txtRubOS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubOS = True
    End Sub

    Private Sub txtRubSAC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubSAC = True
    End Sub

    Private Sub txtRubVac_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubVac = True
    End Sub

    Private Sub txtRubNoRemu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubNoRemu = True
    End Sub

    ''' <summary>
    ''' Last of the twelve handlers, wired in Load to txtRubVia. The box is saved only through the
    ''' RubVia block in Accept.
    ''' </summary>
    Private Sub txtRubVia_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cambioRubVia = True
    End Sub
End Class
