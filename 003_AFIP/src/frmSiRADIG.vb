' Window for importing SiRADIG XML files from a chosen folder and browsing the resulting
' presentations in a grid. On Shown it presets the folder dialog to the company's default folder
' and loads the grid. The import button locks the UI, refreshes personnel data through
' frmPrincipal.oPer, and runs SiRADIGLogica over the folder. It gathers every failure into one
' shared ErrorSiRADIG list, then unlocks the UI and shows the errors. A command cell in the grid
' opens frmPresentacion for the selected row. The Set* helpers marshal control changes onto the UI
' thread through Invoke when called from another thread.
Imports System.Data.SqlClient
Imports System.IO
Imports System.ComponentModel
Imports Telerik.WinControls.UI

Public Class frmSiRADIG

    ''' <summary>
    ''' Kept as a field so the path chosen in one import is offered again on the next, and so the
    ''' default set in Shown carries over.
    ''' </summary>
    Private folderDialog As New FolderBrowserDialog

    Private Sub btnImportarDaz_Click(sender As Object, e As EventArgs) Handles btnImportarDaz.Click

        If (folderDialog.ShowDialog() = DialogResult.OK) Then


            Try
                ' CreateDirectory does nothing if the folder already exists. Running it first
                ' means a path or permission problem aborts before the UI is locked or anything is
                ' imported.
                Directory.CreateDirectory(IO.Path.Combine(folderDialog.SelectedPath, "IMPORTADOS"))
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ActivarUI(False)

            Dim errores As New List(Of ErrorSiRADIG)

            'Primero importo los empleados y las categorias
            Try

                ' Each step logs its own failure with oPer.MessageError and lets the next step
                ' run. An exception skips the remaining steps but still falls through to the XML
                ' processing below.
                If Not frmPrincipal.oPer.ImportarCategoria(Nothing) Then
                    errores.Add(New ErrorSiRADIG("Error importando categorias de personal - " & frmPrincipal.oPer.MessageError, String.Empty))
                End If
                If Not frmPrincipal.oPer.ImportarPersonal(Nothing) Then
                    errores.Add(New ErrorSiRADIG("Error importando el personal - " & frmPrincipal.oPer.MessageError, String.Empty))
                End If

                If Not frmPrincipal.oPer.TriggerPersonal(False, Nothing) Then
                    errores.Add(New ErrorSiRADIG("Error desactivando el trigger de personal - " & frmPrincipal.oPer.MessageError, String.Empty))
                End If

            Catch ex As Exception
                errores.Add(New ErrorSiRADIG(ex.Message, String.Empty))
            End Try


            Dim sirad As New SiRADIGLogica
            sirad.InicializarC(frmPrincipal.oGan.Conexion)

            Try
                ' Procesar appends its own problems to the same errores list. The grid is
                ' refreshed only when it returns True.
                If sirad.Procesar(folderDialog.SelectedPath, errores, chkReimporta.Checked, False) Then

                    LlenarGrillaPresentaciones()

                End If
            Finally
                ' Finally unlocks the UI even if Procesar throws; in that case the exception
                ' propagates and the messages below are skipped.
                ActivarUI(True)
            End Try

            ' Shown whether or not Procesar succeeded, so the error dialog below is what tells the
            ' user something failed.
            MessageBox.Show("Importación finalizada", "W80_AFIP", MessageBoxButtons.OK, MessageBoxIcon.Information)

            If errores.Count > 0 Then
                Dim frmErrores As New frmErrores
                frmErrores.LlenarErrores(errores)
                frmErrores.ShowDialog()
            End If

        End If

    End Sub

    Private Sub frmSiRADIG_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' The company number is zero-padded to three digits, e.g. nEmpresa 7 gives
        ' S:\007\TXT\SIRADIG. It is only preselected if the folder exists.
        Dim carpeta As String = String.Format("S:\{0}\TXT\SIRADIG", WINDAZ4.GlobalVars.nEmpresa.ToString("D3"))

        folderDialog.Description = "Indique la carpeta donde se ecuentran los XML del SiRADIG"
        folderDialog.ShowNewFolderButton = False

        If Directory.Exists(carpeta) Then
            folderDialog.SelectedPath = carpeta
        End If

        LlenarGrillaPresentaciones()

        grillaPresentaciones.BestFitColumns()

    End Sub

    Private Sub LlenarGrillaPresentaciones()

        ' Only the designer-defined columns are shown, which IrAPresentacion and CellFormatting
        ' look up by name.
        grillaPresentaciones.AutoGenerateColumns = False

        grillaPresentaciones.DataSource = frmPrincipal.oGan.TraerUltimasPresentaciones(0L)

        Try
            ' Runs on Shown and after each successful import. Removing first keeps a single
            ' subscription, otherwise one click would open the presentation once per refill.
            RemoveHandler grillaPresentaciones.CommandCellClick, AddressOf IrAPresentacion
        Catch ex As Exception

        End Try

        AddHandler grillaPresentaciones.CommandCellClick, AddressOf IrAPresentacion

    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
        Me.Dispose()
        Me.Finalize()
    End Sub

    Private Sub grillaPresentaciones_CellFormatting(sender As Object, e As Telerik.WinControls.UI.CellFormattingEventArgs) Handles grillaPresentaciones.CellFormatting
        If TypeOf e.Row Is GridViewDataRowInfo Then
            ' Fires per painted cell, so the tooltip is reapplied whenever a cell is redrawn.
            If e.CellElement.ColumnInfo.Name = "cIrAPresentacion" Then
                e.CellElement.ToolTipText = "Ir a Presentación"
            End If
            If e.CellElement.ColumnInfo.Name = "cSiRADIG" Then
                ' Boolean values arrive as "True"/"False" text and are displayed as Si/No.
                If e.CellElement.Text = "True" Then e.CellElement.Text = "Si"
                If e.CellElement.Text = "False" Then e.CellElement.Text = "No"
            End If
        End If
    End Sub

    Private Sub IrAPresentacion(sender As Object, e As EventArgs)

        ' Reads the keys from the first selected row; Date.Parse uses the current culture to
        ' interpret the date text.
        Dim rowinfo As GridViewRowInfo = grillaPresentaciones.SelectedRows.First

        Dim legajo As Long = CLng(rowinfo.Cells("cLegajo").Value)
        Dim año As Int16 = CShort(rowinfo.Cells("cAño").Value)
        Dim secuencia As Int16 = CShort(rowinfo.Cells("cSecuencia").Value)
        Dim fecha As DateTime = Date.Parse(CStr(rowinfo.Cells("cFecha").Value))

        ' Using disposes the modal dialog once it closes.
        Using fPresentacion As New frmPresentacion(legajo, año, secuencia, fecha)

            fPresentacion.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' False sets the wait cursor, disables the inputs and grid, and shows picLoading; True
    ''' reverses each of these.
    ''' </summary>
    Private Sub ActivarUI(estado As Boolean)

        If estado Then
            SetCursor(Cursors.Default)
        Else
            SetCursor(Cursors.WaitCursor)
        End If

        SetEnabledBtnImportar(estado)
        SetEnabledBtnLlevar(estado)
        SetEnabledBtnCerrar(estado)
        SetEnabledChkReimporta(estado)
        SetVisiblePicLoading(Not estado)
        SetEnabledGrillaPresentaciones(estado)

    End Sub

    Private Sub btnLlevarMediator_Click(sender As Object, e As EventArgs) Handles btnLlevarMediator.Click

        Dim frmExportarClipper As New frmExportarClipper
        frmExportarClipper.ShowDialog()

    End Sub

    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get
            ' CS_NOCLOSE disables the title-bar close box, leaving btnCerrar, which ActivarUI
            ' disables during an import, as the way to close.
            Const CS_NOCLOSE As Int32 = &H200
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Calls itself through Invoke when on another thread, so Rows.Clear always runs on the grid's
    ''' UI thread.
    ''' </summary>
    Private Sub ClearGrillaPresentaciones()
        If Me.grillaPresentaciones.InvokeRequired Then
            Me.grillaPresentaciones.Invoke(New Action(AddressOf ClearGrillaPresentaciones))
        Else
            Me.grillaPresentaciones.Rows.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling pattern as the helpers below: the Boolean is forwarded through Invoke and
    ''' applied on the second, UI-thread pass.
    ''' </summary>
    Private Sub SetEnabledBtnImportar(ByVal b As Boolean)
        If Me.btnImportarDaz.InvokeRequired Then
            Me.btnImportarDaz.Invoke(New Action(Of Boolean)(AddressOf SetEnabledBtnImportar), b)
        Else
            Me.btnImportarDaz.Enabled = b
        End If
    End Sub

    Private Sub SetEnabledBtnLlevar(ByVal b As Boolean)
        If Me.btnLlevarMediator.InvokeRequired Then
            Me.btnLlevarMediator.Invoke(New Action(Of Boolean)(AddressOf SetEnabledBtnLlevar), b)
        Else
            Me.btnLlevarMediator.Enabled = b
        End If
    End Sub

    Private Sub SetEnabledBtnCerrar(ByVal b As Boolean)
        If Me.btnCerrar.InvokeRequired Then
            Me.btnCerrar.Invoke(New Action(Of Boolean)(AddressOf SetEnabledBtnCerrar), b)
        Else
            Me.btnCerrar.Enabled = b
        End If
    End Sub

    Private Sub SetEnabledChkReimporta(ByVal b As Boolean)
        If Me.chkReimporta.InvokeRequired Then
            Me.chkReimporta.Invoke(New Action(Of Boolean)(AddressOf SetEnabledChkReimporta), b)
        Else
            Me.chkReimporta.Enabled = b
        End If
    End Sub

    Private Sub SetEnabledGrillaPresentaciones(ByVal b As Boolean)
        If Me.grillaPresentaciones.InvokeRequired Then
            Me.grillaPresentaciones.Invoke(New Action(Of Boolean)(AddressOf SetEnabledGrillaPresentaciones), b)
        Else
            Me.grillaPresentaciones.Enabled = b
        End If
    End Sub

    Private Sub SetVisiblePicLoading(ByVal b As Boolean)
        If Me.picLoading.InvokeRequired Then
            Me.picLoading.Invoke(New Action(Of Boolean)(AddressOf SetVisiblePicLoading), b)
        Else
            Me.picLoading.Visible = b
        End If
    End Sub

    ''' <summary>
    ''' Lets a DataTable produced off the UI thread be bound safely to the grid.
    ''' </summary>
    Private Sub SetDataSourceGrillaPresentaciones(ByVal d As DataTable)
        If Me.grillaPresentaciones.InvokeRequired Then
            Me.grillaPresentaciones.Invoke(New Action(Of DataTable)(AddressOf SetDataSourceGrillaPresentaciones), d)
        Else
            Me.grillaPresentaciones.DataSource = d
        End If
    End Sub

    ''' <summary>
    ''' Checks the form's own thread rather than a control's, since the cursor belongs to the form.
    ''' </summary>
    Private Sub SetCursor(ByVal c As Cursor)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Cursor)(AddressOf SetCursor), c)
        Else
            Me.Cursor = c
        End If
    End Sub

End Class
