' Shows and records a manual income-tax filing (presentación) for one employee file (legajo). A
' filing has a header with identity and address, plus repeatable sections for family members,
' other employers' settlements, deductions, adjustments and additional items, each shown as one
' panel type on its own tab. The parameterless constructor prepares an empty entry form. The
' four-argument constructor chains to it, loads a stored filing from frmPrincipal.oGan into panels
' stacked on each tab, and then makes everything read-only. In entry mode the Agregar buttons
' append panels to a tab and a per-section list, the ControlRemoved handlers keep lists and
' positions in step, and btnAceptar_Click writes the header and every listed panel in one SQL
' transaction, rolling back on the first failure.
Imports WINDAZ4.Controles.Funciones

Public Class frmPresentacion

    ''' <summary>
    ''' One list per section, holding in on-screen order the panels the user added with the matching
    ''' Agregar button. btnAceptar_Click saves only what these lists hold, and each tab's
    ''' ControlRemoved handler drops a removed panel from its list. Panels built by the loading
    ''' constructor are placed on the tabs but are never put in these lists.
    ''' </summary>
    Private listaFamilia As New List(Of PanelFamiliar)
    Private listaLiquidaciones As New List(Of PanelLiquidacion)
    Private listaDeducciones As New List(Of PanelDeduccion)
    Private listaAjustes As New List(Of PanelAjuste)
    Private listaAdicionales As New List(Of PanelAdicional)

    Private maxAdicionales As Short = 0

    ''' <summary>
    ''' Entry-mode constructor. The designer controls are built first because the combos filled
    ''' below must already exist. The province and document-type combos are keyed by P_COD_AFIP and
    ''' T_TIPO_DOC, and those are the values the rest of the form reads and sets through
    ''' SelectedValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        LlenarCombo(comboProvincia, frmPrincipal.oGen.BuscarProvincia(), "P_DES", "P_COD_AFIP", True, 0, "0")
        LlenarCombo(comboTipoDoc, frmPrincipal.oGan.TraerTipoDoc(), "T_DES", "T_TIPO_DOC", True, 0, "0")
    End Sub

    ''' <summary>
    ''' View-mode constructor; the four arguments identify one stored filing. Because it chains to
    ''' New(), both combos are already filled when SelectedValue is set from the stored row, so the
    ''' stored codes can match existing items.
    ''' </summary>
    Public Sub New(ByVal legajo As Long, ByVal año As Short, ByVal secuencia As Short, ByVal fecha As Date)
        Me.New()

        Dim dtPresentacion As DataTable = frmPrincipal.oGan.BuscarPresentacion(legajo, año, secuencia, fecha)
        ' Only an exact single match is displayed; zero rows, or more than one, fall through to
        ' the warning branch.
        If dtPresentacion.Rows.Count = 1 Then
            txtLegajo.Text = dtPresentacion.Rows(0)("P_LEGAJO")
            txtApellido.Text = dtPresentacion.Rows(0)("G_APELLIDO")
            ' Nullable columns go through IIf so DBNull becomes an empty string. The columns
            ' assigned directly are expected to be non-null, since converting DBNull to String
            ' throws.
            txtNombre.Text = IIf(IsDBNull(dtPresentacion.Rows(0)("G_NOMBRE")), String.Empty, dtPresentacion.Rows(0)("G_NOMBRE"))
            comboTipoDoc.SelectedValue = dtPresentacion.Rows(0)("T_TIPO_DOC")
            txtDocumento.Text = dtPresentacion.Rows(0)("G_CUIL")
            txtCalle.Text = dtPresentacion.Rows(0)("P_CALLE")
            txtNro.Text = IIf(IsDBNull(dtPresentacion.Rows(0)("P_NRO")), String.Empty, dtPresentacion.Rows(0)("P_NRO"))
            txtPiso.Text = IIf(IsDBNull(dtPresentacion.Rows(0)("P_PISO")), String.Empty, dtPresentacion.Rows(0)("P_PISO"))
            txtDpto.Text = IIf(IsDBNull(dtPresentacion.Rows(0)("P_DPTO")), String.Empty, dtPresentacion.Rows(0)("P_DPTO"))
            comboProvincia.SelectedValue = dtPresentacion.Rows(0)("P_PCIA")
            txtLocalidad.Text = IIf(IsDBNull(dtPresentacion.Rows(0)("P_LOCA")), String.Empty, dtPresentacion.Rows(0)("P_LOCA"))
            txtCodPos.Text = dtPresentacion.Rows(0)("P_CODPOS")

            ' Each section is rebuilt the same way. A running counter names the panels
            ' pnlFamilia1, pnlFamilia2 and so on, and the previous panel is looked up by that name
            ' to stack the next one. The names also let CancelarEditar find these panels later by
            ' prefix.
            Dim contador As Short = 0
            For Each rowFamiliar As DataRow In frmPrincipal.oGan.BuscarFamilia(legajo, año, secuencia, fecha).Rows
                contador += 1
                Dim pnlFamilia As New PanelFamiliar()
                pnlFamilia.Name = "pnlFamilia" & contador
                pnlFamilia.Left = 5
                If contador = 1 Then
                    pnlFamilia.Top = 5
                Else
                    ' & binds looser than -, so this searches for "pnlFamilia" & (contador - 1);
                    ' for example, contador = 3 finds pnlFamilia2. Family panels overlap the
                    ' previous one by 20 pixels: a previous panel at Top 5 with height 100 puts
                    ' this one at 5 + 100 - 20 = 85.
                    pnlFamilia.Top = tabFamilia.Controls.Find("pnlFamilia" & contador - 1, False).Last().Bottom - 20
                End If
                tabFamilia.Controls.Add(pnlFamilia)
                pnlFamilia.SetTipoDoc(rowFamiliar("T_TIPO_DOC"))
                pnlFamilia.SetDocumento(rowFamiliar("F_NRO_DOC"))
                pnlFamilia.SetApellido(rowFamiliar("F_APELLIDO"))
                pnlFamilia.SetNombre(rowFamiliar("F_NOMBRE"))
                pnlFamilia.SetParentesco(rowFamiliar("P_PARENTESCO"))
                pnlFamilia.SetFecha(rowFamiliar("F_FEC_DESDE"))
                ' Only the month of the stored end date is kept. The value is parsed from its
                ' string form, so it must read as a date under the current culture.
                pnlFamilia.SetMesHasta(Date.Parse(rowFamiliar("F_FEC_HASTA")).Month)
                pnlFamilia.SetPorcentaje(rowFamiliar("F_PORC_DEDUCCION"))
            Next

            Dim contadorLiquidaciones As Short = 0
            For Each rowLiquidacion As DataRow In frmPrincipal.oGan.BuscarLiquidacion(legajo, año, secuencia, fecha).Rows
                contadorLiquidaciones += 1
                Dim pnlLiquidacion As New PanelLiquidacion()
                pnlLiquidacion.Name = "pnlLiquidacion" & contadorLiquidaciones
                pnlLiquidacion.Left = 5
                If contadorLiquidaciones = 1 Then
                    pnlLiquidacion.Top = 5
                Else
                    ' Settlement panels sit directly under the previous one's Bottom, with no
                    ' overlap, unlike the family and additional sections.
                    pnlLiquidacion.Top = tabOtremp.Controls.Find("pnlLiquidacion" & contadorLiquidaciones - 1, False).Last.Bottom
                End If
                tabOtremp.Controls.Add(pnlLiquidacion)
                pnlLiquidacion.SetCuitEmpleador(rowLiquidacion("L_CUIT_EMPLEADOR"))
                pnlLiquidacion.SetNombreEmpleador(rowLiquidacion("L_NOMBRE_EMPLEADOR"))
                pnlLiquidacion.SetSueldoPercibido(rowLiquidacion("L_SUE_BRUTO_PERCIBIDO"))
                pnlLiquidacion.SetSueldoDevengado(rowLiquidacion("L_SUE_BRUTO_DEVENGADO"))
                pnlLiquidacion.SetVacBruto(rowLiquidacion("L_VAC_BRUTO"))
                pnlLiquidacion.SetSacBruto(rowLiquidacion("L_SAC_BRUTO"))
                pnlLiquidacion.SetDifBruto(rowLiquidacion("L_DIF_BRUTO"))
                pnlLiquidacion.SetIngNoRemunerativo(rowLiquidacion("L_ING_NoRemunerativo"))
                pnlLiquidacion.SetIngViatico(rowLiquidacion("L_ING_VIATICO"))
                pnlLiquidacion.SetIngExento(rowLiquidacion("L_ING_EXENTO"))
                pnlLiquidacion.SetDedObraSoc(rowLiquidacion("L_DED_OBRASOC"))
                pnlLiquidacion.SetDedSegSoc(rowLiquidacion("L_DED_SEGSOC"))
                pnlLiquidacion.SetDedSindicato(rowLiquidacion("L_DED_SINDICATO"))
                pnlLiquidacion.SetRetGanancia(rowLiquidacion("L_RET_GANANCIA"))
            Next

            Dim contadorDeducciones As Short = 0
            For Each rowDeduccion As DataRow In frmPrincipal.oGan.BuscarDeduccion(legajo, año, secuencia, fecha).Rows
                contadorDeducciones += 1
                Dim pnlDeduccion As New PanelDeduccion()
                pnlDeduccion.Name = "pnlDeduccion" & contadorDeducciones
                pnlDeduccion.Left = 5
                If contadorDeducciones = 1 Then
                    pnlDeduccion.Top = 5
                Else
                    pnlDeduccion.Top = tabDeducciones.Controls.Find("pnlDeduccion" & contadorDeducciones - 1, False).Last.Bottom
                End If
                tabDeducciones.Controls.Add(pnlDeduccion)
                pnlDeduccion.SetMes(rowDeduccion("D_MES"))
                ' Document type, document number, name and additional description may be null and
                ' become empty strings; month, type, basic description and amount are passed as
                ' stored.
                pnlDeduccion.SetTipoDoc(IIf(IsDBNull(rowDeduccion("T_TIPO_DOC")), String.Empty, rowDeduccion("T_TIPO_DOC")))
                pnlDeduccion.SetDocumento(IIf(IsDBNull(rowDeduccion("D_NRO_DOC")), String.Empty, rowDeduccion("D_NRO_DOC")))
                pnlDeduccion.SetTipo(rowDeduccion("D_DEDUCCION"))
                pnlDeduccion.SetDenominacion(IIf(IsDBNull(rowDeduccion("D_DENOMINACION")), String.Empty, rowDeduccion("D_DENOMINACION")))
                pnlDeduccion.SetDescBasica(rowDeduccion("D_DESC_BASICO"))
                pnlDeduccion.SetDescAdicional(IIf(IsDBNull(rowDeduccion("D_DESC_ADICIONAL")), String.Empty, rowDeduccion("D_DESC_ADICIONAL")))
                pnlDeduccion.SetMonto(rowDeduccion("D_MONTO"))
            Next

            ' Adjustments use the same stacking as settlements; of their columns, only the
            ' additional description is checked for null.
            Dim contadorAjustes As Short = 0
            For Each rowAjuste As DataRow In frmPrincipal.oGan.BuscarAjuste(legajo, año, secuencia, fecha).Rows
                contadorAjustes += 1
                Dim pnlAjuste As New PanelAjuste()
                pnlAjuste.Name = "pnlAjuste" & contadorAjustes
                pnlAjuste.Left = 5
                If contadorAjustes = 1 Then
                    pnlAjuste.Top = 5
                Else
                    pnlAjuste.Top = tabAjustes.Controls.Find("pnlAjuste" & contadorAjustes - 1, False).Last.Bottom
                End If
                tabAjustes.Controls.Add(pnlAjuste)
                pnlAjuste.SetCuit(rowAjuste("P_CUITAJUSTE"))
                pnlAjuste.SetTipo(rowAjuste("A_AJUSTE"))
                pnlAjuste.SetDenominacion(rowAjuste("P_DENOMINACION"))
                pnlAjuste.SetDescBasica(rowAjuste("P_DESCBASICA"))
                pnlAjuste.SetDescAdicional(IIf(IsDBNull(rowAjuste("P_DESCADIC")), String.Empty, rowAjuste("P_DESCADIC")))
                pnlAjuste.SetMonto(rowAjuste("P_MONTO"))
            Next

            ' Additional items store only their code and stack with the same 20-pixel overlap as
            ' family panels.
            Dim contadorAdicionales As Short = 0
            For Each rowAdicional As DataRow In frmPrincipal.oGan.BuscarAdicional(legajo, año, secuencia, fecha).Rows
                contadorAdicionales += 1
                Dim pnlAdicional As New PanelAdicional()
                pnlAdicional.Name = "pnlAdicional" & contadorAdicionales
                pnlAdicional.Left = 5
                If contadorAdicionales = 1 Then
                    pnlAdicional.Top = 5
                Else
                    pnlAdicional.Top = tabAdicionales.Controls.Find("pnlAdicional" & contadorAdicionales - 1, False).Last().Bottom - 20
                End If
                tabAdicionales.Controls.Add(pnlAdicional)
                pnlAdicional.SetAdicional(rowAdicional("A_ADICIONAL_COD"))
            Next
        Else
            ' Any row count other than one ends here, and no section panels are built.
            MessageBox.Show("La presentación solicitada no se encuentra en el sistema", "AFIP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' The form has no window yet, so closing it here would dispose it under the caller, which
            ' shows it next; it closes as soon as it loads instead.
            AddHandler Me.Load, Sub() Me.Close()
        End If
        ' Runs after both branches, so a form built by this constructor is always view-only, even
        ' when nothing was found.
        CancelarEditar()
    End Sub

    ''' <summary>
    ''' Puts the form in view mode: header fields disabled, every Agregar button hidden, each
    ''' section panel switched to SoloLectura, saving disabled and the cancel button relabelled as a
    ''' close button. Panels are recognised only by their Name prefix, so a panel whose name does
    ''' not start with the expected prefix stays editable.
    ''' </summary>
    Private Sub CancelarEditar()
        ' bloqueamos los controles
        txtLegajo.Enabled = False
        txtApellido.Enabled = False
        txtNombre.Enabled = False
        txtDocumento.Enabled = False
        txtCalle.Enabled = False
        txtNro.Enabled = False
        txtPiso.Enabled = False
        txtDpto.Enabled = False
        txtLocalidad.Enabled = False
        comboProvincia.Enabled = False
        comboTipoDoc.Enabled = False
        txtCodPos.Enabled = False

        btnAgregarFamilia.Visible = False
        ' The prefix test also guards the CType cast: only controls named like section panels are
        ' cast, so the Agregar button on the same tab is never cast.
        For Each Control As Control In tabFamilia.Controls
            If Control.Name.StartsWith("pnlFamilia") Then
                CType(Control, PanelFamiliar).SoloLectura()
            End If
        Next
        btnAgregarGan.Visible = False
        For Each Control As Control In tabOtremp.Controls
            If Control.Name.StartsWith("pnlLiquidacion") Then
                CType(Control, PanelLiquidacion).SoloLectura()
            End If
        Next
        btnAgregarDeduccion.Visible = False
        For Each Control As Control In tabDeducciones.Controls
            If Control.Name.StartsWith("pnlDeduccion") Then
                CType(Control, PanelDeduccion).SoloLectura()
            End If
        Next
        btnAgregarAjuste.Visible = False
        For Each Control As Control In tabAjustes.Controls
            If Control.Name.StartsWith("pnlAjuste") Then
                CType(Control, PanelAjuste).SoloLectura()
            End If
        Next
        btnAgregarAdicional.Visible = False
        For Each Control As Control In tabAdicionales.Controls
            If Control.Name.StartsWith("pnlAdicional") Then
                CType(Control, PanelAdicional).SoloLectura()
            End If
        Next
        btnAceptar.Enabled = False
        btnCancelar.Text = "Cerrar"
    End Sub

    ''' <summary>
    ''' When the file-number box loses focus with text in it, fills the header from the personnel
    ''' record; CLng needs that text to be numeric. An empty box leaves every field unchanged.
    ''' </summary>
    Private Sub txtLegajo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLegajo.Leave
        Dim dt As DataTable
        If txtLegajo.Text.Length > 0 Then
            dt = frmPrincipal.oPer.BuscarPorLegajo(CLng(txtLegajo.Text), True)
            ' Exactly one matching employee fills the header. Any other count clears the file
            ' number and every header field, and resets both combos to value 0.
            If dt.Rows.Count = 1 Then
                txtNombre.Text = dt.Rows(0)("P_NOMBRE")
                txtApellido.Text = dt.Rows(0)("P_APELLIDO")
                ' The document type is set to a fixed code rather than read from the record, and
                ' the document box is then filled with P_CUIL.
                comboTipoDoc.SelectedValue = 86
                txtDocumento.Text = dt.Rows(0)("P_CUIL")
                txtCalle.Text = dt.Rows(0)("P_CALLE")
                txtNro.Text = dt.Rows(0)("P_PUERTA")
                txtPiso.Text = IIf(IsDBNull(dt.Rows(0)("P_PISO")), String.Empty, dt.Rows(0)("P_PISO"))
                txtDpto.Text = IIf(IsDBNull(dt.Rows(0)("P_DEPTO")), String.Empty, dt.Rows(0)("P_DEPTO"))
                txtLocalidad.Text = IIf(IsDBNull(dt.Rows(0)("P_LOCA")), String.Empty, dt.Rows(0)("P_LOCA"))
                ' The personnel record holds its own province code while the combo is keyed by
                ' P_COD_AFIP, so the code is translated through a second lookup; Rows(0) throws if
                ' that lookup returns no row.
                comboProvincia.SelectedValue = frmPrincipal.oGen.BuscarProvincia(dt.Rows(0)("P_PCIA")).Rows(0)("P_COD_AFIP")
                txtCodPos.Text = dt.Rows(0)("P_CODPOS")
            Else
                txtLegajo.Text = String.Empty
                txtNombre.Text = String.Empty
                txtApellido.Text = String.Empty
                txtDocumento.Text = String.Empty
                txtCalle.Text = String.Empty
                txtNro.Text = String.Empty
                txtPiso.Text = String.Empty
                txtDpto.Text = String.Empty
                txtLocalidad.Text = String.Empty
                txtCodPos.Text = String.Empty
                comboProvincia.SelectedValue = 0
                comboTipoDoc.SelectedValue = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates, then saves a new filing. Every early exit sets DialogResult to None, which keeps
    ''' a modal form open so the user can correct the data.
    ''' </summary>
    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        If txtLegajo.Text.Length = 0 Then
            MessageBox.Show("Por favor ingrese un legajo válido", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End If

        Try
            ' Refuses a manual filing when the latest filing for this file is flagged G_SIRADIG.
            ' When there is no earlier filing, Rows(0) throws IndexOutOfRangeException, which is
            ' caught so saving continues.
            If CBool(frmPrincipal.oGan.TraerUltimasPresentaciones(CLng(txtLegajo.Text)).Rows(0)("G_SIRADIG")) Then
                MessageBox.Show("No se puede cargar presentación manual porque el legajo tiene una presentación cargada por SiRADIG", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Catch ex As IndexOutOfRangeException
            'si no se pudo encontrar el legajo seguimos con el autoincremental secuencial
        End Try

        ' Only the last panel of each section is checked. The Agregar handlers refuse to add a
        ' panel while the last one is incomplete, so each earlier panel was complete when the next
        ' one was added.
        If listaFamilia.Count > 0 Then
            If Not listaFamilia.Last.Completo() Then
                MessageBox.Show("Debe completar el familiar ingresado", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If
        If listaLiquidaciones.Count > 0 Then
            If Not listaLiquidaciones.Last.Completo() Then
                MessageBox.Show("Debe completar la liquidación ingresada", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If
        If listaDeducciones.Count > 0 Then
            If Not listaDeducciones.Last.Completo() Then
                MessageBox.Show("Debe completar la deducción ingresada", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If
        If listaAjustes.Count > 0 Then
            If Not listaAjustes.Last.Completo() Then
                MessageBox.Show("Debe completar el ajuste ingresado", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If
        If listaAdicionales.Count > 0 Then
            If Not listaAdicionales.Last.Completo() Then
                MessageBox.Show("Debe completar el adicional ingresado", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If


        ' Counts the child rows written (family, settlements, deductions, adjustments and
        ' additional items), not the header; ActualizarRegistrosPresentacion stores the total. For
        ' example, 2 family members, 1 settlement and 3 deductions give 6.
        Dim contador As Short = 0
        ' The new sequence is one more than the number of current-year filings for this file: with
        ' 2 already stored, the new one is 3. It is read before the transaction begins.
        Dim secuenciaPresentacion As Short = frmPrincipal.oGan.BuscarPresentacionesCorrientes(CLng(txtLegajo.Text), Date.Today.Year).Rows.Count + 1
        Dim secuenciaPresentacionAjuste As Short = 1
        ' Every write below uses this transaction. Each failure path rolls it back and leaves, and
        ' it is committed only after the Try block finishes without exiting.
        Dim transaccion As System.Data.SqlClient.SqlTransaction = frmPrincipal.oGan.EmpezarTransaccion(IsolationLevel.ReadCommitted)

        Try
            ' Earlier filings are marked first, using the new sequence number, before the new
            ' header row is written.
            If Not frmPrincipal.oGan.MarcarPresentacionesAnteriores(CLng(txtLegajo.Text), secuenciaPresentacion, Date.Today.Year, transaccion) Then
                frmPrincipal.oGan.CancelarTransaccion(transaccion)
                MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' cargamos la presentación
            If Not frmPrincipal.oGan.GrabarPresentacion(CLng(txtLegajo.Text), Date.Now.Year, secuenciaPresentacion, Date.Today.Date, _
                                                        comboTipoDoc.SelectedValue, txtDocumento.Text, txtApellido.Text, txtNombre.Text, _
                                                        comboProvincia.SelectedValue, txtCodPos.Text, txtLocalidad.Text, txtCalle.Text, _
                                                        txtNro.Text, txtPiso.Text, txtDpto.Text, 0, False, True, transaccion) Then
                frmPrincipal.oGan.CancelarTransaccion(transaccion)
                MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' cargamos los familiares
            For Each panelFamiliar As PanelFamiliar In listaFamilia
                ' The end date is rebuilt from the panel's month for the current year. Whenever a
                ' Grabar call returns False, the transaction is rolled back and oGan.MessageError
                ' is shown.
                If Not frmPrincipal.oGan.GrabarFamiliar(CLng(txtLegajo.Text), Date.Today.Year, secuenciaPresentacion, Date.Today.Date, _
                                                  panelFamiliar.GetDocumento, panelFamiliar.GetTipoDoc, panelFamiliar.GetApellido, panelFamiliar.GetNombre, _
                                                  panelFamiliar.GetFecha, panelFamiliar.GetHasta(Date.Today.Year), panelFamiliar.GetParentesco, _
                                                  panelFamiliar.GetPorcentaje, False, True, transaccion) Then
                    frmPrincipal.oGan.CancelarTransaccion(transaccion)
                    MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
                contador += 1
            Next

            ' cargamos las liquidaciones
            For Each pnllq As PanelLiquidacion In listaLiquidaciones
                ' The literal zeros are constant arguments; only the amounts and employer data
                ' come from the panel.
                If Not frmPrincipal.oGan.GrabarLiquidacion(CLng(txtLegajo.Text), Date.Today.Year, secuenciaPresentacion, Date.Today.Date, _
                                            pnllq.GetCuitEmpleador, pnllq.GetNombreEmpleador, 0, pnllq.GetBrutoPercibido, pnllq.GetBrutoDevengado, pnllq.GetVacBruto, pnllq.GetSacBruto, _
                                            pnllq.GetDifBruto, pnllq.GetIngNoRemunerativo, pnllq.GetIngViatico, pnllq.GetIngExento, pnllq.GetDedObraSoc, _
                                            pnllq.GetDedSegSoc, pnllq.GetDedSindicato, pnllq.GetRetGanancia, 0D, 0D, 0D, False, transaccion) Then
                    frmPrincipal.oGan.CancelarTransaccion(transaccion)
                    MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
                contador += 1
            Next

            ' cargamos las deducciones
            For Each pnlded As PanelDeduccion In listaDeducciones
                If Not frmPrincipal.oGan.GrabarDeduccion(CLng(txtLegajo.Text), Date.Today.Year, secuenciaPresentacion, Date.Today.Date, _
                                                         pnlded.GetMes, pnlded.GetTipoDoc, pnlded.GetDocumento, pnlded.GetTipo, _
                                                         pnlded.GetDenominacion, pnlded.GetDescBasica, pnlded.GetDescAdicional, pnlded.GetMonto, False, True, transaccion) Then
                    frmPrincipal.oGan.CancelarTransaccion(transaccion)
                    MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
                contador += 1
            Next

            ' cargamos los ajustes
            For Each pnlaj As PanelAjuste In listaAjustes
                If Not frmPrincipal.oGan.GrabarAjuste(CLng(txtLegajo.Text), Date.Today.Year, secuenciaPresentacion, Date.Today.Date, _
                                                         pnlaj.GetCuit, _
                                                         pnlaj.GetTipo, pnlaj.GetDenominacion, pnlaj.GetDescBasica, pnlaj.GetDescAdicional, pnlaj.GetMonto, False, True, transaccion) Then
                    frmPrincipal.oGan.CancelarTransaccion(transaccion)
                    MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
                contador += 1
            Next

            ' cargamos los adicionales
            For Each pnlad As PanelAdicional In listaAdicionales
                ' A_ANIO is read inside the transaction, and only that year reaches GrabarExentosSAC,
                ' not the additional's code. Rows(0) throws if the code is missing (see the Catch).
                Dim año As Integer = CInt(frmPrincipal.oGan.BuscarTipoAdicional(pnlad.GetAdiconal(), transaccion).Rows(0)("A_ANIO"))
                ' One GrabarExentosSAC row is written per additional item, all under the same file
                ' number, year, sequence and date.
                If Not frmPrincipal.oGan.GrabarExentosSAC(CLng(txtLegajo.Text), Date.Today.Year, secuenciaPresentacion, Date.Today.Date, _
                                                          CType(año, Short), False, True, transaccion) Then
                    frmPrincipal.oGan.CancelarTransaccion(transaccion)
                    MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
                contador += 1
            Next

            ' actualizamos la cantidad de registros de la presentación
            If Not frmPrincipal.oGan.ActualizarRegistrosPresentacion(CLng(txtLegajo.Text), Date.Today.Year, secuenciaPresentacion, Date.Today.Date, contador, transaccion) Then
                frmPrincipal.oGan.CancelarTransaccion(transaccion)
                MessageBox.Show(frmPrincipal.oGan.MessageError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Catch ex As Exception
            ' An amount that does not read as a number, or an additional data item whose type is
            ' missing, throws here: the transaction is rolled back as on a failed save.
            frmPrincipal.oGan.CancelarTransaccion(transaccion)
            ' The exception's own message is shown, and DialogResult None keeps the form open
            ' after the rollback.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End Try
        ' Reached only when no path above exited, so the header and all sections become permanent
        ' together.
        frmPrincipal.oGan.ConfirmarTransaccion(transaccion)
        MessageBox.Show("Presentación cargada con éxito", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Closes the form with a Cancel result and disposes it; in view mode this is the Cerrar
    ''' button.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Appends an empty family panel. The first one goes at Top 40, below the button moved to (5,
    ''' 5), and each later one starts at the previous panel's Bottom. Nothing is added while the
    ''' last panel is incomplete.
    ''' </summary>
    Private Sub btnAgregarFamilia_Click(sender As System.Object, e As System.EventArgs) Handles btnAgregarFamilia.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Dim panelFamiliar As New PanelFamiliar()
        If listaFamilia.Count > 0 Then
            If listaFamilia.Last.Completo() Then
                panelFamiliar.Top = listaFamilia.Last.Bottom
            Else
                MessageBox.Show("Debe completar el familiar ingresado", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Else
            panelFamiliar.Top = 40
        End If
        ' Named by list count plus one, so the fourth panel becomes pnlFamilia4. It is added to
        ' the tab and the list together, keeping list order equal to vertical order.
        panelFamiliar.Name = "pnlFamilia" & listaFamilia.Count + 1
        tabFamilia.Controls.Add(panelFamiliar)
        listaFamilia.Add(panelFamiliar)
        ' New family members default to month 12 as their end month.
        panelFamiliar.SetMesHasta(12)
        btnAgregarFamilia.Top = 5
        btnAgregarFamilia.Left = 5
    End Sub

    ''' <summary>
    ''' Keeps the list aligned when a panel leaves the tab: the removed panel and every later one
    ''' move up by one default panel height, then the removed panel leaves the list. Removing the
    ''' second of three panels moves the third into the second's place. This matches the
    ''' Bottom-based stacking only while each panel keeps its default height.
    ''' </summary>
    Private Sub tabFamilia_ControlRemoved(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles tabFamilia.ControlRemoved
        Dim index As Integer = listaFamilia.FindIndex(Function(x) x.Equals(e.Control))
        For i As Integer = index To listaFamilia.Count - 1
            With listaFamilia(i)
                .Top -= PanelFamiliar.DefaultHeigh
            End With
        Next
        listaFamilia.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Same append rule as the family section, for settlements on the other-employers tab, but with
    ''' no default end month.
    ''' </summary>
    Private Sub btnAgregarGan_Click(sender As System.Object, e As System.EventArgs) Handles btnAgregarGan.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Dim panelLiquidacion As New PanelLiquidacion()
        If listaLiquidaciones.Count > 0 Then
            If listaLiquidaciones.Last.Completo() Then
                panelLiquidacion.Top = listaLiquidaciones.Last.Bottom
            Else
                MessageBox.Show("Debe completar la liquidación ingresada", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Else
            panelLiquidacion.Top = 40
        End If
        panelLiquidacion.Name = "pnlLiquidacion" & listaLiquidaciones.Count + 1
        tabOtremp.Controls.Add(panelLiquidacion)
        listaLiquidaciones.Add(panelLiquidacion)
        btnAgregarGan.Top = 5
        btnAgregarGan.Left = 5
    End Sub

    ''' <summary>
    ''' Same realignment as the family tab, shifting by PanelLiquidacion.DefaultHeigh.
    ''' </summary>
    Private Sub tabOtremp_ControlRemoved(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles tabOtremp.ControlRemoved
        Dim index As Integer = listaLiquidaciones.FindIndex(Function(x) x.Equals(e.Control))
        For i As Integer = index To listaLiquidaciones.Count - 1
            With listaLiquidaciones(i)
                .Top -= PanelLiquidacion.DefaultHeigh
            End With
        Next
        listaLiquidaciones.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Same append rule for deductions: first panel at Top 40, later ones below the last, refused
    ''' while the last is incomplete.
    ''' </summary>
    Private Sub btnAgregarDeduccion_Click(sender As Object, e As System.EventArgs) Handles btnAgregarDeduccion.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Dim panelDeduccion As New PanelDeduccion()
        If listaDeducciones.Count > 0 Then
            If listaDeducciones.Last.Completo() Then
                panelDeduccion.Top = listaDeducciones.Last.Bottom
            Else
                MessageBox.Show("Debe completar la deducción ingresada", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Else
            panelDeduccion.Top = 40
        End If
        panelDeduccion.Name = "pnlDeduccion" & listaDeducciones.Count + 1
        tabDeducciones.Controls.Add(panelDeduccion)
        listaDeducciones.Add(panelDeduccion)
        btnAgregarDeduccion.Top = 5
        btnAgregarDeduccion.Left = 5
    End Sub

    ''' <summary>
    ''' Same realignment for deductions, shifting by PanelDeduccion.DefaultHeigh.
    ''' </summary>
    Private Sub tabDeducciones_ControlRemoved(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles tabDeducciones.ControlRemoved
        Dim index As Integer = listaDeducciones.FindIndex(Function(x) x.Equals(e.Control))
        For i As Integer = index To listaDeducciones.Count - 1
            With listaDeducciones(i)
                .Top -= PanelDeduccion.DefaultHeigh
            End With
        Next
        listaDeducciones.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Same append rule for adjustments.
    ''' </summary>
    Private Sub btnAgregarAjuste_Click(sender As Object, e As System.EventArgs) Handles btnAgregarAjuste.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Dim panelAjuste As New PanelAjuste()
        If listaAjustes.Count > 0 Then
            If listaAjustes.Last.Completo() Then
                panelAjuste.Top = listaAjustes.Last.Bottom
            Else
                MessageBox.Show("Debe completar el ajuste ingresado", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Else
            panelAjuste.Top = 40
        End If
        panelAjuste.Name = "pnlAjuste" & listaAjustes.Count + 1
        tabAjustes.Controls.Add(panelAjuste)
        listaAjustes.Add(panelAjuste)
        btnAgregarAjuste.Top = 5
        btnAgregarAjuste.Left = 5
    End Sub

    ''' <summary>
    ''' Same realignment for adjustments, shifting by PanelAjuste.DefaultHeigh.
    ''' </summary>
    Private Sub tabAjustes_ControlRemoved(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles tabAjustes.ControlRemoved
        Dim index As Integer = listaAjustes.FindIndex(Function(x) x.Equals(e.Control))
        For i As Integer = index To listaAjustes.Count - 1
            With listaAjustes(i)
                .Top -= PanelAjuste.DefaultHeigh
            End With
        Next
        listaAjustes.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Additional items are capped at PanelAdicional.MaxAdicionales; at the cap a click does
    ''' nothing and shows no message.
    ''' </summary>
    Private Sub btnAgregarAdicional_Click(sender As System.Object, e As System.EventArgs) Handles btnAgregarAdicional.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        If listaAdicionales.Count < PanelAdicional.MaxAdicionales Then
            Dim panelAdicional As New PanelAdicional()
            If listaAdicionales.Count > 0 Then
                If listaAdicionales.Last.Completo() Then
                    panelAdicional.Top = listaAdicionales.Last.Bottom
                Else
                    MessageBox.Show("Debe completar el adicional ingresado", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                panelAdicional.Top = 40
            End If
            ' Named from the count before adding, so with 2 items already listed the new panel is
            ' pnlAdicional3.
            panelAdicional.Name = "pnlAdicional" & listaAdicionales.Count + 1
            tabAdicionales.Controls.Add(panelAdicional)
            listaAdicionales.Add(panelAdicional)

            btnAgregarAdicional.Top = 5
            btnAgregarAdicional.Left = 5
        End If
    End Sub

    ''' <summary>
    ''' Same realignment for additional items, shifting by PanelAdicional.DefaultHeigh, so the cap
    ''' check in btnAgregarAdicional_Click sees the reduced count.
    ''' </summary>
    Private Sub tabAdicionales_ControlRemoved(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles tabAdicionales.ControlRemoved
        Dim index As Integer = listaAdicionales.FindIndex(Function(x) x.Equals(e.Control))

        For i As Integer = index To listaAdicionales.Count - 1
            With listaAdicionales(i)
                .Top -= PanelAdicional.DefaultHeigh
            End With
        Next
        listaAdicionales.RemoveAt(index)
    End Sub

End Class
