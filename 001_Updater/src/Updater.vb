' Updates a set of local SQL Server databases so their schemas match reference databases on an
' update server, running as a console program. Main turns the switches into the module fields,
' finds or creates a DAZ*.dat configuration, loads it and calls Proceso. Proceso opens a local
' connection and an update connection and uses CompararBases to build one UpdateScript per target
' base. It applies all of them through CorrerActualizacion inside a single transaction, with
' savepoints so an optional base can fail alone. After that commit, code tables and system rows
' are copied in their own transactions, while a local ACTUALIZACION_EN_CURSO parameter keeps two
' runs from updating at once.
Imports WINDAZ4.Updater
Imports WINDAZ4
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports DBDiff.Schema.SQLServer.Generates.Model
Imports NLog
Imports DBDiff.Schema.SQLServer.Generates.Options

Module Updater
    ''' <summary>
    ''' Shadows System.Console for the whole module, so every Console call here, including WriteLine
    ''' and ReadLine, goes through CustomConsole and its NivelLog, which the -d and -t switches
    ''' lower.
    ''' </summary>
    Private Console As New CustomConsole() With {.UsaColores = Enums.ColoresConsola.Derecha}
    ''' <summary>
    ''' Set by -s0/-solo0; when True Proceso compares and updates DAZ000 only and never builds the
    ''' company list.
    ''' </summary>
    Private updateSolo000 As Boolean = False
    Private updateSoloSube As Boolean = False
    ''' <summary>
    ''' Company number taken from -daz; Nothing means every company. When it has a value, DAZ000,
    ''' DAZDOC and the CO, WO and TPTE bases are skipped, and only that company's DAZ base is
    ''' compared and updated.
    ''' </summary>
    Private baseDazUpdate As Integer? = Nothing
    Private autoClose As Boolean = False

    <STAThread>
    Public Sub Main()
        ' Starting value for the process result: a path that never assigns ExitCode, such as
        ' Proceso returning after a failed TA_USR copy, ends with 5. Codes set elsewhere: 0
        ' success, 1 unexpected exception, 12 a mandatory base missing or failing, 20 to 22 no
        ' configuration chosen, 30 unknown switch, -1 other aborts.
        Environment.ExitCode = 5
        ' GetCommandLineArgs puts the executable path at index 0, which is why Skip(1) below and
        ' the switch loop both start after it.
        Dim args = Environment.GetCommandLineArgs
        If RM.RunningVistaOrLater() Then
            RM.RegisterApplicationRestart(String.Join(" ", args.Skip(1)), 128)
        End If
        Console.Presentacion("DAZ - Updater", "Actualizador de bases de datos", 150, 40, 150, 10000, 80)
        ' The file version is read from WINDAZ4.dll in the application folder; if that file is
        ' absent, GetVersionInfo throws before any switch is read.
        Console.Logear("Actualización iniciada | Versión exe: {0} | Versión dll: {1}", Assembly.GetExecutingAssembly().GetName().Version, FileVersionInfo.GetVersionInfo(IO.Path.Combine(Application.StartupPath, "WINDAZ4.dll")).FileVersion)

        ' Switches are matched after lower-casing and turning a slash into a dash, so /DAZ, -daz
        ' and -Daz are the same. An unknown switch ends the run at once with 30, and -h prints
        ' help and exits with 0, so nothing after this loop runs in those cases.
        For parametro As Integer = 1 To args.Count - 1
            Select Case args(parametro).Replace("/", "-").ToLower
                Case "-d", "-debug"
                    ' GlobalThreshold gates every NLog logger, while NivelLog sets this console's
                    ' own level; at Debug or Trace, Main also waits for Enter before ending.
                    LogManager.GlobalThreshold = NLog.LogLevel.Debug
                    Console.NivelLog = NLog.LogLevel.Debug
                    Console.Info("Iniciado en modo debug")
                Case "-t", "-trace"
                    LogManager.GlobalThreshold = NLog.LogLevel.Trace
                    Console.NivelLog = NLog.LogLevel.Trace
                    Console.Info("Iniciado en modo trace")
                Case "-s", "-silent"
                    'No hace nada (llegó por default del launcher)
                Case "-ac", "-autoclose"
                    autoClose = True
                Case "-s0", "-solo0"
                    updateSolo000 = True
                Case "-sube"
                    updateSoloSube = True
                Case "-daz"
                    ' The company number is the next argument. Example: "-daz 7" sets
                    ' baseDazUpdate to 7, which later selects company 7 and its base DAZ007;
                    ' "-daz" as the last argument, or followed by text, ends the run with -1.
                    If parametro + 1 < args.Count AndAlso IsNumeric(args(parametro + 1).Replace("/", "-").ToLower) Then
                        baseDazUpdate = Integer.Parse(args(parametro + 1).Replace("/", "-").ToLower)
                    Else
                        Console.Error("La base de datos indicada no es correcta")
                        Environment.Exit(-1)
                    End If
                    ' VB lets the loop body change a For counter, so this moves onto the number
                    ' just consumed and the Next then steps past it. Example: with -daz at index
                    ' 2, the counter becomes 3 here and 4 after Next.
                    parametro += 1
                Case "-h", "-help", "-?"
                    Console.WriteLine("Uso de la aplicación: UpdaterWeb.exe [opciones]")
                    Console.WriteLine("-d,  -debug" & vbTab & vbTab & vbTab & "Inicia la aplicación en modo debug")
                    Console.WriteLine("-t,  -trace" & vbTab & vbTab & vbTab & "Inicia la aplicación en modo trace")
                    Console.WriteLine("-ac," & vbTab & "-autoclose" & vbTab & vbTab & "Cierra la aplicación automáticamente al termiar el proceso")
                    Console.WriteLine("-solo0" & vbTab & vbTab & vbTab & vbTab & "Actualiza solo la DAZ000")
                    Console.WriteLine("-sube" & vbTab & vbTab & vbTab & vbTab & "Actualiza solamente contra las bases UPDATE_SUBE")
                    Console.WriteLine("-daz [xxx]" & vbTab & vbTab & vbTab & "Actualiza solamente la base DAZXXX")
                    Console.WriteLine("-h,  -help, -?" & vbTab & vbTab & "Muestra esta ayuda")
                    Environment.Exit(0)
                Case Else
                    Console.Error("El parámetro {0} ingresado no es válido", args(parametro))
                    Environment.Exit(30)
            End Select
        Next

        Dim iniSeleccionado As String = String.Empty
        Dim listaInis As New List(Of String)

        ' The search starts in the executable's folder. GetFiles with a three-letter extension
        ' pattern also returns longer extensions that begin with those letters, such as .data, so
        ' the exact Extension test keeps only .dat files.
        Dim dir = System.IO.Directory.GetParent(Assembly.GetExecutingAssembly.Location)
        For Each file As IO.FileInfo In dir.GetFiles("DAZ*.dat", IO.SearchOption.TopDirectoryOnly)
            If file.Extension = ".dat" Then
                listaInis.Add(file.FullName)
            End If
        Next

        If listaInis.Count = 0 Then
            ' The parent folder is searched only when nothing was found and the executable sits in
            ' a folder named bin.
            If dir.Name.ToLower = "bin" Then
                For Each file As IO.FileInfo In dir.Parent.GetFiles("DAZ*.dat", IO.SearchOption.TopDirectoryOnly)
                    If file.Extension = ".dat" Then
                        listaInis.Add(file.FullName)
                    End If
                Next
            End If
        End If

        ' Zero files asks the user to create or import one, exactly one is used without asking,
        ' and more than one opens a selection form. Each cancel path exits with 20, 21 or 22
        ' before LeerIni is reached.
        Select Case listaInis.Count
            Case 0
                Dim retornoVentana As Controles.DazDialogResult = Controles.DazMessagebox.Show("No se ha encontrado ningún archivo de configuración válido en la carpeta de instalación", "", Controles.DazMessageBoxButtons.BuscarArchivo_CrearConfiguracion, MessageBoxIcon.Question)

                Select Case retornoVentana
                    Case Controles.DazDialogResult.CrearConfiguracion
                        ' The form hands back the path of the configuration it created through
                        ' Ini; any result other than OK exits with 21.
                        Dim frm As New Controles.Formularios.frmCreateIni
                        If frm.ShowDialog = DialogResult.OK Then
                            iniSeleccionado = frm.Ini
                        Else
                            Environment.Exit(21)
                        End If
                    Case Controles.DazDialogResult.SeleccionarArchivo
                        Dim openDlg As New OpenFileDialog
                        openDlg.AutoUpgradeEnabled = True
                        openDlg.Filter = "Archivos de configuración DAZ|DAZ*.dat"
                        openDlg.Multiselect = False
                        openDlg.SupportMultiDottedExtensions = True
                        openDlg.Title = "Importar configuración"
                        If openDlg.ShowDialog <> DialogResult.Cancel Then
                            ' SafeFileName holds only the name without its folder, so the copy
                            ' target is a relative path. An existing file of that name is never
                            ' overwritten and ends the run with 22.
                            If Not IO.File.Exists(openDlg.SafeFileName) Then
                                IO.File.Copy(openDlg.FileName, openDlg.SafeFileName)
                                iniSeleccionado = openDlg.SafeFileName
                            Else
                                MessageBox.Show("El archivo especificado ya existe en la carpeta de la aplicación", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Environment.Exit(22)
                            End If
                        Else
                            Environment.Exit(21)
                        End If
                    Case Else
                        Environment.Exit(21)
                End Select

            Case 1
                iniSeleccionado = listaInis.First

            Case Else
                Dim frm As New Controles.Formularios.frmSeleccionarEmpresa
                frm.ShowDialog()
                ' An empty SelectedIni after the form closes is treated as a cancel.
                If frm.SelectedIni.Length > 0 Then
                    iniSeleccionado = frm.SelectedIni
                Else
                    Environment.Exit(20)
                End If
        End Select

        ' Runs before Proceso, whose first steps read the local server, user and password from
        ' GlobalVars.
        Miscelaneas.LeerIni(iniSeleccionado)

        Proceso()

        ' NLog orders Trace below Debug, so this pause happens only when NivelLog is Debug or
        ' Trace, as after -d or -t.
        If Console.NivelLog <= NLog.LogLevel.Debug Then
            Console.Write("Presione enter para finalizar")
            Console.ReadLine()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole update. Its Catch turns any unhandled exception into exit code 1 and rolls
    ''' back trans if it was started, and each Return leaves ExitCode as set just before it.
    ''' </summary>
    Private Sub Proceso()
        ' conDaz is the local connection: it starts on master, moves to DAZ000 and is switched for
        ' a while to each target base. conDazUpd points at the update server and is only read
        ' from.
        Dim conDaz As New Configuraciones.AccesoDatos
        Dim conDazUpd As New Configuraciones.AccesoDatos

        Dim oUpt As New UpdaterLogica
        Dim oEmp As New EmpresaLogica

        Dim empresas As New List(Of String)

        Dim reintentar As Boolean = True

        Dim param As New ParametrosLogica
        Dim empresasAgregadas As Boolean = False

        Dim configUpd As New ConfiguracionUpdater

        Dim contador As Integer

        Dim errorMessage As String = String.Empty

        ' Filled in comparison order and applied in that same order: DAZ000, each company's DAZ
        ' base, DAZDOC, then the CO, WO and TPTE bases.
        Dim updates As New List(Of UpdateScript)

        ' Stays Nothing until the update transaction starts; the Catch checks this before trying a
        ' rollback.
        Dim trans As SqlTransaction = Nothing

        ' Set once this run has set ACTUALIZACION_EN_CURSO to S, so only this run resets it.
        Dim banderaPropia As Boolean = False

        Try
            Console.InfoAutoSubir("Conectando con la base de datos local")
            Console.DebugAuto("Servidor: " & GlobalVars.servidorSQL)
            Console.DebugAuto("Usuario: " & GlobalVars.usuarioSQL)
            Console.DebugAuto("Contraseña: " & New String("*"c, GlobalVars.passwordSQL.Length))

            reintentar = True
            ' Makes at most 10 attempts to open master. On success it checks that DAZ000 exists
            ' and the server is at least version 10.0, then switches to DAZ000, so every later use
            ' of conDaz starts there.
            While reintentar AndAlso contador < 10
                Console.AumentarTab(1)
                contador += 1
                Console.TraceAuto("Intento " & contador)
                If conDaz.Abrir(GlobalVars.servidorSQL, "master", GlobalVars.usuarioSQL, GlobalVars.passwordSQL, errorMessage, True, 30, False) Then
                    Console.TraceAuto("Verificando si existe la DAZ000")
                    ' sysdatabases must return exactly one row named DAZ000. A missing base aborts
                    ' with ExitCode -1 before anything is changed.
                    If conDaz.Tabla("SELECT * FROM sysdatabases WHERE name = 'DAZ000'", "tabla", Nothing, "").Rows.Count <> 1 Then
                        Console.ErrorAuto("No existe la base de datos DAZ000. Por favor creela e intente nuevamente")
                        Environment.ExitCode = -1
                        Return
                    Else
                        ' Example: productversion 10.50.1600.1 parses as a Version greater than
                        ' 10.0 and passes; 9.00.5000.00 is lower and aborts with -1.
                        Dim version As Version = New Version(CStr(conDaz.Tabla("SELECT SERVERPROPERTY('productversion') as VERSION", "tabla", Nothing, "").Rows(0)("VERSION")))
                        Console.DebugAuto("Versión SQL local: " & version.ToString)
                        If version < New Version("10.0") Then
                            Console.ErrorAuto("La base de datos a la que intenta acceder es una versión anterior a la soportada (SQL2008R2 o superior)")
                            Environment.ExitCode = -1
                            Return
                        Else
                            conDaz.ChangeDatabase("DAZ000")
                        End If
                    End If
                    reintentar = False
                    ' oUpt is bound to the local connection only after it has moved to DAZ000;
                    ' oEmp and the base existence checks later go through oUpt.
                    oUpt.InicializarC(conDaz.Conexion)
                Else
                    Console.ErrorAuto("No se pudo conectar a la base de datos del sistema - {0}", errorMessage)
                    ' Continue While skips the success message and tries again while contador is
                    ' below 10.
                    Continue While
                End If

                Console.SuccessAutoBajar("Conectado correctamente")
            End While

            Console.DisminuirTab(1)
            Console.InfoAutoSubir("Conectando con la base de datos de actualización")
            Console.DebugAuto("Servidor: " & configUpd.UpdateServer)
            Console.DebugAuto("Usuario: " & configUpd.UpdateUser)
            Console.DebugAuto("Contraseña: " & New String("*"c, configUpd.UpdatePassword.Length))
            Console.DebugAuto("Base de datos: " & configUpd.UpdateDb000)

            reintentar = True
            contador = 0

            ' Unlike the local loop, this one has no attempt limit and keeps retrying until the
            ' update server opens.
            While reintentar
                Console.AumentarTab(1)
                contador += 1
                Console.TraceAuto("Intento " & contador)
                ' The update connection opens directly on UpdateDb000. CompararBases and the copy
                ' methods name their databases explicitly, so the current database of this
                ' connection matters only where ChangeDatabase sets it.
                If conDazUpd.Abrir(configUpd.UpdateServer, configUpd.UpdateDb000, configUpd.UpdateUser, configUpd.UpdatePassword, errorMessage, True, 30, False) Then
                    reintentar = False
                Else
                    Console.ErrorAuto("No se pudo conectar a la base de datos del sistema - {0}", errorMessage)
                    Continue While
                End If

                Console.SuccessAutoBajar("Conectado correctamente")
            End While

            Console.DisminuirTab(1)

            Console.InfoAutoSubir("Verificando que no haya otra actualización en curso")
            param.InicializarC(conDaz.Conexion)
            ' A Nothing result is handled as a read error. An empty table means the parameter does
            ' not exist yet; otherwise its P_VALOR is checked for S.
            Dim resultadoBusqueda As DataTable = param.Traer("DAZ_UPDATER", "ACTUALIZACION_EN_CURSO", Nothing)

            If resultadoBusqueda IsNot Nothing Then

                If resultadoBusqueda.Rows.Count = 0 Then
                    Console.TraceAuto("Parámetro ACTUALIZACION_EN_CURSO no encontrado, creandolo")
                    ' A missing parameter is created with N and read back, so the wait loop sees a
                    ' row. If creating it fails, the table stays empty and the loop is skipped.
                    If param.Llevar("DAZ_UPDATER", "ACTUALIZACION_EN_CURSO", "N", "Si hay una actualización de la base de datos ejecutandose", "B"c, True) Then
                        resultadoBusqueda = param.Traer("DAZ_UPDATER", "ACTUALIZACION_EN_CURSO", Nothing)
                    Else
                        Console.WarnAuto("Eror creando el parámetro ACTUALIZACION_EN_CURSO: " & param.MessageError)
                    End If
                End If

                ' While another run holds S, this run polls every 10 seconds with no time limit,
                ' then writes S itself. Example: a run that frees the flag after 25 seconds is
                ' seen on the read at 30 seconds.
                While resultadoBusqueda.Rows.Count > 0 AndAlso resultadoBusqueda.Rows(0)("P_VALOR") = "S"
                    Console.WarnAuto("Hay otra actualización en curso en este momento. Espere por favor")
                    Threading.Thread.Sleep(10000)
                    resultadoBusqueda = param.Traer("DAZ_UPDATER", "ACTUALIZACION_EN_CURSO", Nothing)
                End While

                Console.TraceAutoBajar("Bandera ACTUALIZACION_EN_CURSO seteada = S")
                param.Update("ACTUALIZACION_EN_CURSO", "S")
                banderaPropia = True
            Else
                ' When the flag cannot be read, the run goes on without taking it, and the Finally
                ' leaves the flag untouched.
                Console.WarnAutoBajar("No se pudo determinar si una actualización está en curso: " & param.MessageError)
            End If

            'Tipo de server
            Console.InfoAutoSubir("Determinando tipo de server")
            ' EsServerUnificado is read only for SUBE servers; other servers keep its initial
            ' value. The test Not EsServerSube OrElse EsServerUnificado, used throughout, is True
            ' for non-SUBE and unified servers and False only for a SUBE server that is not
            ' unified.
            configUpd.EsServerSube = CBool(param.Valor("ES_SERVER_SUBE", "L", Nothing))
            If configUpd.EsServerSube Then configUpd.EsServerUnificado = CBool(param.Valor("ES_SERVER_UNIFICADO", "L", Nothing))
            Console.InfoAuto("Server SUBE = " & configUpd.EsServerSube)
            Console.InfoAutoBajar("Server unificado = " & configUpd.EsServerUnificado)

            'Si no hay una DAZDOC en el server la creo
            Console.InfoAutoSubir("Verificando base DAZDOC")
            Console.TraceAuto("Ejecutando DAZ_UPDATE_CREATE_DAZDOC")
            ' A failure here only warns; the success message below is printed either way and the
            ' run continues.
            oUpt.CrearDAZDOC(Nothing, errorMessage)
            If Not String.IsNullOrEmpty(errorMessage) Then
                Console.WarnAuto("Error verificando/creando la base DAZDOC - " & errorMessage)
            End If
            Console.SuccessAutoBajar("DAZDOC correcta")

            'Obtengo las diferencias
            Console.InfoAutoSubir("Obteniendo diferencias")
            If Not baseDazUpdate.HasValue Then
                Console.InfoAutoSubir("Obteniendo diferencias en DAZ000")
                ' Reference base for DAZ000: UpdateDb000 for non-SUBE or unified servers,
                ' UpdateDbSube000 for a server that is SUBE only.
                Dim db_update As String = If(Not configUpd.EsServerSube OrElse configUpd.EsServerUnificado, configUpd.UpdateDb000, configUpd.UpdateDbSube000)
                Console.TraceAuto("Base origen:  " & db_update)
                Console.TraceAuto("Base destino: DAZ000")

                Dim daz000 As New UpdateScript("DAZ000", db_update, True, (Not configUpd.EsServerSube OrElse configUpd.EsServerUnificado), configUpd.EsServerSube, True, True)
                ' Compare_COmpleto selects the full option set. If the schema of DAZ000 cannot be
                ' read, Script stays Nothing.
                daz000.Script = CompararBases(conDazUpd.Conexion, db_update, conDaz.Conexion, "DAZ000", ConfigCompare.Compare_COmpleto)

                updates.Add(daz000)
                Console.DebugAutoBajar("Diferencias DAZ000 calculadas")
            Else
                Console.Trace("No se compara la DAZ000 por ejecutarse en modo de solo una daz")
            End If

            'Lleno la lista de DAZs a actualizar y obtengo las diferencias contra la DAZ000
            If updateSolo000 Then
                Console.InfoAuto("Solo se actualiza DAZ000 por parámetro")
            Else
                Console.InfoAutoSubir("Obteniendo lista de empresas")

                ' Company rows are read through oUpt's connection, which sits on DAZ000.
                oEmp.InicializarC(oUpt.Conexion)

                Dim tEmp As DataTable = oEmp.Buscar("", Nothing)
                reintentar = True
                contador = 0

                ' Runs once unless the company list is empty. Then the user may add companies in a
                ' dialog and the list is read again, and the question repeats while it stays
                ' empty. Any answer other than s aborts with -1. A Nothing table only warns and
                ' leaves no companies to update.
                While reintentar
                    contador += 1

                    Console.TraceAuto("Intento " & contador)

                    If tEmp Is Nothing Then
                        Console.WarnAuto("No se puede obtener la lista de empresas")
                    ElseIf tEmp.Rows.Count = 0 Then
                        Console.TraceAuto("Empresas encontradas: " & tEmp.Rows.Count)
                        Console.WriteLine("No se encuentran empresas cargadas ¿Desea ingresarlas ahora? (S/N)")
                        ' Compared after ToLower, so both S and s accept.
                        If Console.ReadLine.ToLower = "s" Then
                            Console.InfoAuto("Agregar empresa(s)")
                            Dim formEmpresa As New Controles.frmAgregarEmpresa
                            formEmpresa.ShowDialog(oUpt.Conexion, Nothing)

                            Console.Trace("Dialogo de agregar empresas cerrado")

                            tEmp = oEmp.Buscar("", Nothing)
                            Console.TraceAuto("Empresas encontradas: " & tEmp.Rows.Count)

                            ' An empty list after the dialog goes back to the same question.
                            If tEmp.Rows.Count = 0 Then
                                reintentar = True
                                Continue While
                            Else
                                ' empresasAgregadas is True only when companies were added
                                ' through the dialog in this run. It later suppresses removal
                                ' of obsolete tables for every base.
                                empresasAgregadas = True
                            End If
                        Else
                            Console.InfoAuto("No se agregan empresas, saliendo...")
                            Environment.ExitCode = -1
                            Return
                        End If
                    End If
                    reintentar = False
                End While

                Console.DisminuirTab(1)

                If tEmp IsNot Nothing Then
                    Console.InfoAutoSubir("Filtrando empresas a actualizar")
                    For Each empRow As DataRow In tEmp.Rows
                        ' Keeps companies whose E_LINEA_SUBE_DB is 0 or their own number. Example:
                        ' company 7 with E_LINEA_SUBE_DB 3 is skipped, and with 0 or 7 it is kept.
                        ' With -daz 5, only company 5 can pass. Codes are padded to three digits,
                        ' so 7 becomes 007 and its base DAZ007.
                        If Integer.Parse(CStr(empRow("E_LINEA_SUBE_DB"))) = 0 OrElse Integer.Parse(CStr(empRow("E_LINEA_SUBE_DB"))) = Integer.Parse(CStr(empRow("E_EMPRESA"))) Then
                            If baseDazUpdate.HasValue AndAlso Not baseDazUpdate = Integer.Parse(CStr(empRow("E_EMPRESA"))) Then
                                Continue For
                            End If
                            Console.TraceAuto("Empresa encontrada: " & empRow("E_EMPRESA").ToString.PadLeft(3, "0"c))
                            empresas.Add(empRow("E_EMPRESA").ToString.PadLeft(3, "0"c))
                        End If
                    Next

                    Console.DisminuirTab(1)
                End If

                Console.InfoAuto("Cantidad encontradas: " & empresas.Count)

                Console.InfoAutoSubir("Obteniendo diferencias en las bases DAZXXX")
                For Each codEmp As String In empresas
                    Console.InfoAutoSubir("Obteniendo diferencias en DAZ" & codEmp)
                    ' A unified server gets two scripts for the same DAZ base, SUBE first and then
                    ' ADM, and they are applied in that order.
                    If configUpd.EsServerSube Then
                        Console.DebugAuto("Obteniendo diferencias SUBE")
                        Dim dazSube As New UpdateScript("DAZ" & codEmp, configUpd.UpdateDbSube, True, False, True, True, True)
                        dazSube.Script = CompararBases(conDazUpd.Conexion, configUpd.UpdateDbSube, conDaz.Conexion, dazSube.Base, ConfigCompare.Compare_COmpleto)
                        updates.Add(dazSube)
                    End If

                    If Not configUpd.EsServerSube OrElse configUpd.EsServerUnificado Then
                        Console.DebugAuto("Obteniendo diferencias ADM")
                        Dim dazAdm As New UpdateScript("DAZ" & codEmp, configUpd.UpdateDbDaz, True, True, False, True, True)
                        dazAdm.Script = CompararBases(conDazUpd.Conexion, configUpd.UpdateDbDaz, conDaz.Conexion, dazAdm.Base, ConfigCompare.Compare_COmpleto)
                        updates.Add(dazAdm)
                    End If
                    Console.DisminuirTab(1)
                Next
                Console.DisminuirTab(1)

                'Obtengo diferencias en la DAZDOC
                If Not baseDazUpdate.HasValue Then
                    Console.InfoAuto("Obteniendo diferencias en DAZDOC")
                    ' DAZDOC, CO, WO and TPTE scripts are built only when no single company was
                    ' requested, so -daz touches only that company's DAZ base.
                    Dim dazdoc As New UpdateScript("DAZDOC", configUpd.UpdateDbDazDoc, False, False, False, False, False)
                    dazdoc.Script = CompararBases(conDazUpd.Conexion, configUpd.UpdateDbDazDoc, conDaz.Conexion, dazdoc.Base, ConfigCompare.Compare_COmpleto)
                    updates.Add(dazdoc)
                Else
                    Console.Trace("No se compara la DAZDOC por ejecutarse en modo de solo una daz")
                End If
                'Obtengo diferencias en las COxxx
                If Not baseDazUpdate.HasValue Then
                    Console.InfoAutoSubir("Obteniendo diferencias en COXXX")
                    For Each codEmp As String In empresas
                        Console.InfoAuto("Obteniendo diferencias en CO" & codEmp)
                        Dim co As New UpdateScript("CO" & codEmp, configUpd.UpdateDbCo, False, False, False, False, False)
                        ' CO and WO bases use the reduced option set that Compare_SP_Function
                        ' selects in CompararBases.
                        co.Script = CompararBases(conDazUpd.Conexion, configUpd.UpdateDbCo, conDaz.Conexion, co.Base, ConfigCompare.Compare_SP_Function)
                        updates.Add(co)
                    Next
                    Console.DisminuirTab(1)
                Else
                    Console.Trace("No se compara la COXXX por ejecutarse en modo de solo una daz")
                End If

                'Obtengo diferencias en las WOxxx
                If Not baseDazUpdate.HasValue Then
                    Console.InfoAutoSubir("Obteniendo diferencias en WOXXX")
                    For Each codEmp As String In empresas
                        Console.InfoAuto("Obteniendo diferencias en WO" & codEmp)
                        Dim wo As New UpdateScript("WO" & codEmp, configUpd.UpdateDbWo, False, False, False, False, False)
                        wo.Script = CompararBases(conDazUpd.Conexion, configUpd.UpdateDbWo, conDaz.Conexion, wo.Base, ConfigCompare.Compare_SP_Function)
                        updates.Add(wo)
                    Next
                    Console.DisminuirTab(1)
                Else
                    Console.Trace("No se compara la WOXXX por ejecutarse en modo de solo una daz")
                End If

                'Obtengo diferencias en las TPTExxx
                If Not baseDazUpdate.HasValue Then
                    Console.InfoAutoSubir("Obteniendo diferencias en TPTEXXX")
                    For Each codEmp As String In empresas
                        Console.InfoAuto("Obteniendo diferencias en TPTE" & codEmp)
                        Console.TraceAuto("Verificando existencia de base de datos TPTE" & codEmp)
                        ' A TPTE script is built only if sysdatabases lists that base. The check
                        ' runs without a transaction because none is open yet, and doubling quotes
                        ' keeps the name a literal.
                        Dim readerCheckExistencia As SqlDataReader = oUpt.oDat.Registro("SELECT * FROM master.dbo.sysdatabases WHERE name = 'TPTE" & codEmp.Replace("'", "''") & "'", Nothing, "")
                        If readerCheckExistencia.HasRows Then
                            Dim tpte As New UpdateScript("TPTE" & codEmp, configUpd.UpdateDbTpte, False, False, False, False, False)
                            tpte.Script = CompararBases(conDazUpd.Conexion, configUpd.UpdateDbTpte, conDaz.Conexion, tpte.Base, ConfigCompare.Compare_COmpleto)
                            updates.Add(tpte)
                        End If

                        ' The reader is closed before the next command, since SqlClient allows one
                        ' open reader per connection unless MARS is enabled.
                        readerCheckExistencia.Close()
                    Next
                    Console.DisminuirTab(1)
                Else
                    Console.Trace("No se compara la TPTEXXX por ejecutarse en modo de solo una daz")
                End If

                Console.DisminuirTab(1)
            End If

            Console.InfoAuto("Iniciando transacción de actualización")
            ' Every script, the parameter insertion and the date table share this one transaction;
            ' the code-list copies after the commit each use their own.
            trans = oUpt.EmpezarTransaccion(IsolationLevel.ReadCommitted)

            Console.InfoAutoSubir("Ejecutando actualizaciones")
            For Each update As UpdateScript In updates
                Console.InfoAutoSubir("Actualizando {0} (Origen: {1})", update.Base, update.BaseOrigen)
                Console.TraceAuto("Verificando existencia de base de datos " & update.Base)
                ' Passes trans because SqlClient requires commands on a connection with a pending
                ' local transaction to carry it.
                Dim readerCheckExistencia As SqlDataReader = oUpt.oDat.Registro("SELECT * FROM master.dbo.sysdatabases WHERE name = '" & update.Base.Replace("'", "''") & "'", trans, "")
                If Not readerCheckExistencia.HasRows Then
                    readerCheckExistencia.Close()
                    ' A missing mandatory base rolls back everything done so far and ends with 12.
                    ' A missing optional base is skipped with a warning, closing its console level
                    ' first.
                    If update.Obligatorio Then
                        Console.ErrorAuto(String.Format("No existe la base de datos {0}. Por favor creela para continuar", update.Base))
                        oUpt.CancelarTransaccion(trans)
                        Environment.ExitCode = 12
                        Return
                    Else
                        Console.WarnAuto(String.Format("No existe la base de datos {0}", update.Base))
                        Console.DisminuirTab(1)
                        Continue For
                    End If
                Else
                    readerCheckExistencia.Close()
                End If


                ' CorrerActualizacion returns False only for a failed mandatory base, after the
                ' transaction is already rolled back, so only the exit code is set here.
                If Not CorrerActualizacion(oUpt, update, trans) Then
                    Environment.ExitCode = 12
                    Return
                End If
                ' conDaz moves to the base just updated and conDazUpd to UpdateDbDaz so that
                ' EliminarTabla and LlevarParametros act on them. Both are restored below so the
                ' next script and the later steps start from the same databases as before.
                Dim baseAnterior As String = conDaz.Conexion.Database
                Dim baseAnteriorUpd = conDazUpd.Conexion.Database
                conDaz.ChangeDatabase(update.Base)
                conDazUpd.ChangeDatabase(configUpd.UpdateDbDaz)

                ' The four rrhh tables are dropped only for scripts that ask for it and only when
                ' no company was added in this run. A failed drop only warns, and the loop goes
                ' on.
                If update.BorraTablasObsoletas AndAlso Not empresasAgregadas Then
                    Console.InfoAutoSubir("Eliminando tablas obsoletas")

                    Dim tablas(,) As String = {{"rrhh", "ESTADOS_RUBROS"},
                                               {"rrhh", "ASI_LOG"},
                                               {"rrhh", "ASISTE"},
                                               {"rrhh", "ESTADOS"}}

                    ' GetUpperBound(0) is 3 for this four-row array, so rows 0 to 3 are visited.
                    For tabla As Integer = 0 To tablas.GetUpperBound(0)
                        EliminarTabla(conDaz, trans, tablas(tabla, 0), tablas(tabla, 1))
                    Next

                    Console.DisminuirTab(1)
                End If

                ' Parameters are copied only when the script asks for it and the server is not
                ' SUBE only. They go into the update transaction, so a later rollback removes them
                ' too.
                If update.ActualizaParametros Then
                    'Si el server local es SOLO SUBE se ejecuta solo con el flag
                    If Not configUpd.EsServerSube OrElse configUpd.EsServerUnificado Then
                        Console.InfoAutoSubir("Insertando parámetros nuevos")
                        LlevarParametros(conDazUpd, conDaz, trans)

                        Console.DisminuirTab(1)
                    End If
                End If

                conDaz.ChangeDatabase(baseAnterior)
                conDazUpd.ChangeDatabase(baseAnteriorUpd)

                Console.DisminuirTab(1)
                Console.SuccessAuto("Base de datos {0} actualizada correctamente", update.Base)
            Next

            Console.DisminuirTab(1)
            Console.InfoAutoSubir("Actualizando tabla de fechas")
            Console.TraceAuto("Corriendo DAZ_UPDATE_FECHAS")
            ' The date table is filled for the fixed range given here, inside the update
            ' transaction. A failure only warns and does not stop the commit.
            If Not oUpt.TablaFechas(New Date(2018, 1, 1), New Date(2029, 12, 31), trans, errorMessage) Then
                Console.WarnAuto("Error actualizando tabla de fechas: " & errorMessage)
            End If
            Console.SuccessAutoBajar("Tabla fechas actualizada correctamente")

            Console.DebugAuto("Confirmando transacción de actualización")
            ' Commits the schema changes, parameter rows and the logs written in the transaction
            ' together; a failure after this point cannot undo them.
            oUpt.ConfirmarTransaccion(trans)

            Console.InfoAutoSubir("Actualizando listas de códigos")
            If Not configUpd.EsServerSube OrElse configUpd.EsServerUnificado Then
                ' The copies below run in their own transactions on conDaz, which is back on
                ' DAZ000. If TA_USR fails, Proceso returns here with ExitCode still 5 from Main,
                ' and the other copies are skipped.
                If Not TraerInfo(configUpd, conDazUpd, conDaz, "TA_USR") Then
                    Return
                Else
                    Console.DebugAuto("Ejecutando SP: DAZ_UPDATE_TA_USR_UNICO")
                    ' The results of this procedure and of CambiarContraseñaDAZ are not checked.
                    conDaz.Ejecutar("[DAZ_UPDATE_TA_USR_UNICO]", Nothing, errorMessage)
                    CambiarContraseñaDAZ(conDaz.Conexion)
                End If
                TraerInfo(configUpd, conDazUpd, conDaz, "TA_PAISES")
                TraerInfo(configUpd, conDazUpd, conDaz, "TA_PCIAS")

                ' TraerInfo uses the owner for both the reference table and the local one, so
                ' these code tables are read from and written to the sue schema.
                TraerInfo(configUpd, conDazUpd, conDaz, "G4TA_DEDUGENERAL", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "G4TA_ESCALA", "sue")

                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODADICIONALES", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODDEDUC", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODAJUSTE", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODPARENTESCO", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODPERPAGOS", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODTIPODOC", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODMOTIVO", "sue")
                TraerInfo(configUpd, conDazUpd, conDaz, "GAN_CODTARJETA", "sue")

                ' APOC and LETRAS are replaced completely from UpdateDb000 in the base conDaz is
                ' on, which is DAZ000.
                LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDb000, "APOC")
                LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDb000, "LETRAS")
            End If
            Console.DisminuirTab(1)

            If configUpd.EsServerSube Then
                Console.InfoAutoSubir("Copiando info de tablas SUBE")
                ' Only scripts with ActualizaTablasSube get the five SUBE tables. Each is replaced
                ' from UpdateDbSube while conDaz is moved to that script's base and then back.
                For Each upd As UpdateScript In updates
                    If Not upd.ActualizaTablasSube Then
                        Continue For
                    End If
                    Console.DebugAutoSubir("Base {0} - Origen: {1}", upd.Base, configUpd.UpdateDbSube)
                    Dim baseAnterior As String = conDaz.Conexion.Database
                    conDaz.ChangeDatabase(upd.Base)

                    LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDbSube, "SUBE_ATRIBUTOS")
                    LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDbSube, "SUBE_CODIGOS_RECHAZO")
                    LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDbSube, "SUBE_DISPOSITIVOS_MARCAS")
                    LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDbSube, "SUBE_DISPOSITIVOS_MODELOS")
                    LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDbSube, "SUBE_PROVEEDORES")

                    conDaz.ChangeDatabase(baseAnterior)
                Next
                Console.DisminuirTab(1)
            End If

            If configUpd.EsServerUnificado OrElse Not configUpd.EsServerSube Then
                Dim baseAnterior As String = conDaz.Conexion.Database
                ' TA_SIS and TA_PRG are written in DAZ000, so conDaz is moved there for this step
                ' and back afterwards.
                conDaz.ChangeDatabase("DAZ000")
                Console.InfoAutoSubir("Insertando sistemas nuevos")
                ' TA_PRG is refreshed only after the new TA_SIS rows have been committed.
                If LlevarSistemas(conDazUpd, conDaz) Then
                    Console.InfoAuto("Insertando PRGs nuevos")
                    LlenarTabla(conDazUpd, conDaz, configUpd.UpdateDb000, "TA_PRG")
                    Console.DisminuirTab(1)
                End If
                conDaz.ChangeDatabase(baseAnterior)
            End If

            ' Reached only when every step above has run without an exception or early Return.
            Environment.ExitCode = 0
            Return
        Catch ex As Exception
            Environment.ExitCode = 1

            Console.Error("Error desconocido: " & ex.Source & ":" & ex.Message)

            Try
                ' The inner Try swallows a second failure, since trans may already be committed or
                ' rolled back when the exception happened.
                If trans IsNot Nothing Then oUpt.CancelarTransaccion(trans)
            Catch ex2 As Exception
            End Try

        Finally
            ' This runs on every exit from the Try, including the exception path, so a flag that
            ' this run set to S always ends as N. A flag it never set, such as another run's
            ' while waiting for it, is left alone.
            If banderaPropia Then param.Update("ACTUALIZACION_EN_CURSO", "N")
            Console.Success("Actualización finalizada")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a connection string for each side from the given connection with only InitialCatalog
    ''' changed, reads both schemas with DBDiff and returns the SQL that DBDiff produces from their
    ''' comparison. EjecutarUpdate later runs that text against baseDestino. Both sides use the same
    ''' option set, chosen by tipoCompare.
    ''' </summary>
    Private Function CompararBases(ByVal origen As SqlConnection, ByVal baseOrigen As String, ByVal destino As SqlConnection, ByVal baseDestino As String, ByVal tipoCompare As ConfigCompare) As String
        Dim cb As New SqlConnectionStringBuilder(origen.ConnectionString) With {.InitialCatalog = baseOrigen}
        Dim dbOrigen As New DBDiff.Schema.SQLServer.Generates.Generates.Generate
        dbOrigen.ConnectionString = cb.ConnectionString
        If tipoCompare = ConfigCompare.Compare_COmpleto Then
            dbOrigen.Options = NuevaConfigDefault()
        Else
            dbOrigen.Options = NuevaConfigReducidaWO()
        End If

        ' The reference schema is read outside the Try, so a SqlException here does not return
        ' Nothing; it reaches Proceso's Catch and ends the run with exit code 1.
        Dim dbOrigenSchema As Database = dbOrigen.Process

        cb = New SqlConnectionStringBuilder(destino.ConnectionString) With {.InitialCatalog = baseDestino}
        Dim dbDestino As New DBDiff.Schema.SQLServer.Generates.Generates.Generate
        dbDestino.ConnectionString = cb.ConnectionString
        If tipoCompare = ConfigCompare.Compare_COmpleto Then
            dbDestino.Options = NuevaConfigDefault()
        Else
            dbDestino.Options = NuevaConfigReducidaWO()
        End If

        Try
            ' The destination schema is read inside the Try and compared with the reference
            ' schema; the Database returned is the one turned into SQL below.
            dbOrigenSchema = DBDiff.Schema.SQLServer.Generates.Generates.Generate.Compare(dbDestino.Process, dbOrigenSchema)
        Catch ex As SqlException
            'Access violation. Seguramente un stored con select * from
            ' No script, so the base's update fails (see EjecutarUpdate) instead of running the
            ' whole origin schema as if it were a diff. A missing base is reported by the
            ' update loop before that.
            Console.WarnAuto("No se pudo leer el esquema de {0}: {1}", baseDestino, ex.Message)
            Return Nothing
        End Try

        Return dbOrigenSchema.ToSqlDiff.ToSQL
    End Function

    ''' <summary>
    ''' Both option builders set every flag up to FilterXMLSchema to False, compare
    ''' case-insensitively and keep IgnoreWhiteSpacesInCode False. They differ only in the flags
    ''' from FilterColumnIdentity on, and this builder sets all of those to True.
    ''' </summary>
    Private Function NuevaConfigDefault() As SqlOption
        Dim opciones As New SqlOption()
        With opciones.Ignore
            .FilterAssemblies = False
            .FilterCLRFunction = False
            .FilterCLRStoredProcedure = False
            .FilterCLRTrigger = False
            .FilterCLRUDT = False
            .FilterColumnCollation = False
            .FilterExtendedProperties = False
            .FilterFullText = False
            .FilterFullTextPath = False
            .FilterIndex = False
            .FilterIndexFillFactor = False
            .FilterIndexFilter = False
            .FilterIndexIncludeColumns = False
            .FilterIndexRowLock = False
            .FilterNotForReplication = False
            .FilterPartitionFunction = False
            .FilterPartitionScheme = False
            .FilterRoles = False
            .FilterRules = False
            .FilterSynonyms = False
            .FilterTableChangeTracking = False
            .FilterTableFileGroup = False
            .FilterTableLockEscalation = False
            .FilterTableOption = False
            .FilterUserDataType = False
            .FilterUsers = False
            .FilterView = False
            .FilterXMLSchema = False
            ' This block of True flags is the only part that differs from NuevaConfigReducidaWO.
            .FilterColumnIdentity = True
            .FilterColumnOrder = True
            .FilterConstraint = True
            .FilterConstraintCheck = True
            .FilterConstraintFK = True
            .FilterConstraintPK = True
            .FilterConstraintUK = True
            .FilterDDLTriggers = True
            .FilterFunction = True
            .FilterSchema = True
            .FilterStoredProcedure = True
            .FilterTable = True
            .FilterTrigger = True
        End With
        opciones.Comparison.CaseSensityInCode = SqlOptionComparison.CaseSensityOptions.CaseInsensity
        opciones.Comparison.CaseSensityType = SqlOptionComparison.CaseSensityOptions.CaseInsensity
        opciones.Comparison.IgnoreWhiteSpacesInCode = False
        opciones.Defaults.UseDefaultValueIfExists = True
        Return opciones
    End Function

    ''' <summary>
    ''' Same as NuevaConfigDefault, except that of the flags from FilterColumnIdentity on only
    ''' FilterFunction and FilterStoredProcedure are True. Chosen by Compare_SP_Function, which
    ''' Proceso uses for the CO and WO bases.
    ''' </summary>
    Private Function NuevaConfigReducidaWO() As SqlOption
        Dim opciones As New SqlOption()
        With opciones.Ignore
            .FilterAssemblies = False
            .FilterCLRFunction = False
            .FilterCLRStoredProcedure = False
            .FilterCLRTrigger = False
            .FilterCLRUDT = False
            .FilterColumnCollation = False
            .FilterExtendedProperties = False
            .FilterFullText = False
            .FilterFullTextPath = False
            .FilterIndex = False
            .FilterIndexFillFactor = False
            .FilterIndexFilter = False
            .FilterIndexIncludeColumns = False
            .FilterIndexRowLock = False
            .FilterNotForReplication = False
            .FilterPartitionFunction = False
            .FilterPartitionScheme = False
            .FilterRoles = False
            .FilterRules = False
            .FilterSynonyms = False
            .FilterTableChangeTracking = False
            .FilterTableFileGroup = False
            .FilterTableLockEscalation = False
            .FilterTableOption = False
            .FilterUserDataType = False
            .FilterUsers = False
            .FilterView = False
            .FilterXMLSchema = False
            .FilterColumnIdentity = False
            .FilterColumnOrder = False
            .FilterConstraint = False
            .FilterConstraintCheck = False
            .FilterConstraintFK = False
            .FilterConstraintPK = False
            .FilterConstraintUK = False
            .FilterDDLTriggers = False
            ' Together with FilterStoredProcedure below, the only True flags in this set.
            .FilterFunction = True
            .FilterSchema = False
            .FilterStoredProcedure = True
            .FilterTable = False
            .FilterTrigger = False
        End With
        opciones.Comparison.CaseSensityInCode = SqlOptionComparison.CaseSensityOptions.CaseInsensity
        opciones.Comparison.CaseSensityType = SqlOptionComparison.CaseSensityOptions.CaseInsensity
        opciones.Comparison.IgnoreWhiteSpacesInCode = False
        opciones.Defaults.UseDefaultValueIfExists = True
        Return opciones
    End Function

    ''' <summary>
    ''' Applies one UpdateScript within the shared transaction and logs the outcome. Returns True on
    ''' success and also when an optional base fails, so Proceso stops only after a mandatory
    ''' failure.
    ''' </summary>
    Private Function CorrerActualizacion(ByVal oUpt As UpdaterLogica, ByVal update As UpdateScript, ByVal transaccion As SqlTransaction) As Boolean
        Console.InfoAuto("Ejecutando scripts de actualización para " & update.Base)
        ' Only optional bases get a savepoint named after the base, so a failure can roll back
        ' just their own changes; the Rollback(update.Base) below must use that same name.
        If Not update.Obligatorio Then transaccion.Save(update.Base)
        If oUpt.EjecutarUpdate(update.Script, transaccion) Then
            ' The success log is written inside the transaction, so it disappears if a later
            ' mandatory failure rolls everything back.
            oUpt.LoggearUpdate(update.Base, True, "Actualización correcta", update.Script, transaccion)
            Console.SuccessAuto("Actualización correcta")
        Else
            ' The message includes the last script that ran, as reported by UltimoScript.
            Dim msg As String = oUpt.MessageError & " durante " & oUpt.UltimoScript
            ' A mandatory base rolls back the shared transaction, undoing every base already
            ' updated in this run, and its failure log is written with Nothing as transaction so
            ' it survives. An optional base rolls back only to its savepoint, so the run goes on
            ' in the same transaction and its failure log is kept if that commits, like the
            ' success log above.
            If update.Obligatorio Then oUpt.CancelarTransaccion(transaccion) Else transaccion.Rollback(update.Base)
            oUpt.LoggearUpdate(update.Base, False, msg, update.Script, If(update.Obligatorio, Nothing, transaccion))
            Console.ErrorAuto(String.Format("Error al intentar actualizar {0}: {1}", update.Base, msg))
            Return Not update.Obligatorio
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops owner.tabla in the current database of conexion, inside the update transaction.
    ''' OBJECT_ID turns a missing table into a no-op that still counts as success. Errors only warn
    ''' and return False, and Proceso does not check the result.
    ''' </summary>
    Private Function EliminarTabla(conexion As Configuraciones.AccesoDatos, transaccion As SqlTransaction, owner As String, tabla As String) As Boolean
        Try
            Console.DebugAuto("Eliminando tabla {0}.{1}", owner, tabla)
            Dim error_ As String = String.Empty
            If conexion.Ejecutar(String.Format("IF OBJECT_ID('[{0}].[{1}]') IS NOT NULL DROP TABLE [{0}].[{1}]", owner, tabla), transaccion, error_) Then
                Console.SuccessAuto("Tabla {0}.{1} eliminada correctamente", owner, tabla)
                Return True
            Else
                Console.WarnAuto("Error borrando la tabla {0}.{1}: {2}", owner, tabla, error_)
                Return False
            End If
        Catch ex As Exception
            Console.WarnAuto("Error borrando la tabla {0}.{1}: {2}", owner, tabla, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts into the destination PARAMETROS the origin rows whose P_CAMPO does not exist there,
    ''' and never changes existing rows. The origin is read without a transaction; the destination
    ''' is read inside transaccion because its connection carries the pending update transaction.
    ''' </summary>
    Private Function LlevarParametros(ByVal origen As Configuraciones.AccesoDatos, ByVal destino As Configuraciones.AccesoDatos, ByVal transaccion As SqlTransaction) As Boolean
        Try
            Dim paramOrigen As New ParametrosLogica
            Dim paramDestino As New ParametrosLogica

            paramOrigen.InicializarC(origen.Conexion)
            paramDestino.InicializarC(destino.Conexion)

            Console.DebugAutoSubir("Parámeros: leyendo origen")
            Dim tablaParamOrigen As DataTable = paramOrigen.Traer("", "", Nothing)
            If tablaParamOrigen Is Nothing Then
                Console.ErrorAuto("No se pudo obtener los parámetros de actualización - " & paramOrigen.MessageError)
                Return False
            End If
            Console.DebugAutoBajar("Parámetros en origen: {0}", tablaParamOrigen.Rows.Count)

            Console.DebugAutoSubir("Parámeros: leyendo destino")
            Dim tablaParamDestino As DataTable = paramDestino.Traer("", "", transaccion)
            If tablaParamDestino Is Nothing Then
                Console.ErrorAuto("No se pudo obtener los parámetros locales - " & paramDestino.MessageError)
                Return False
            End If
            Console.DebugAutoBajar("Parámetros en destino: {0}", tablaParamDestino.Rows.Count)

            Console.DebugAutoSubir("Parámeros: filtrando nuevos")
            'Filtro los parámetros nuevos
            Dim camposNuevos = (From rowOrigen As DataRow In tablaParamOrigen.Rows
                                Select rowOrigen.Item("P_CAMPO")).Except(From rowDestino As DataRow In tablaParamDestino.Rows
                                                                         Select rowDestino.Item("P_CAMPO"))
            ' Example: origin P_CAMPO values A, B and C against destination A and C leave B, and
            ' every origin row with P_CAMPO B is selected. Values are compared with Equals, so
            ' string keys match by content. The query is lazy, so Count and ToArray each enumerate
            ' it again.
            Dim listaNuevos = From rowOrigen As DataRow In tablaParamOrigen.Rows
                              Where camposNuevos.Contains(rowOrigen.Item("P_CAMPO"))
                              Select rowOrigen

            Console.DebugAutoBajar("Parámetros nuevos: {0}", listaNuevos.Count)

            Console.DebugAuto("Parámeros: insertando")
            ' With no column mappings, SqlBulkCopy matches columns by position, so the origin and
            ' destination PARAMETROS tables must have the same column order. An empty array
            ' inserts nothing.
            Dim bulkCopy As New SqlBulkCopy(destino.Conexion, SqlBulkCopyOptions.Default, transaccion) With {.DestinationTableName = "PARAMETROS"}
            bulkCopy.WriteToServer(listaNuevos.ToArray)
            Console.AumentarTab(1)
            Console.DebugAutoBajar("Parámetros insertados correctamente")

            Return True
        Catch ex As Exception
            Console.WarnAuto("Error actualizando parámetros - " & ex.Message & Environment.NewLine & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies TA_SIS rows whose S_SISTEMA is missing locally from the update server to the base
    ''' conDaz is on, in its own transaction, which is committed before returning True. Every
    ''' failure path rolls it back and returns False, and then Proceso skips the TA_PRG refresh.
    ''' </summary>
    Private Function LlevarSistemas(ByVal origen As Configuraciones.AccesoDatos, ByVal destino As Configuraciones.AccesoDatos) As Boolean
        Dim sistOrigen As New SistemasLogica
        Dim sistDestino As New SistemasLogica

        sistOrigen.InicializarC(origen.Conexion)
        sistDestino.InicializarC(destino.Conexion)

        ' The transaction starts before the reads so that the destination read, which must carry
        ' it, and the insert both run in it.
        Dim trans As SqlTransaction = sistDestino.EmpezarTransaccion(IsolationLevel.ReadCommitted)
        Try
            Console.DebugAuto("Sistemas: leyendo origen")
            Dim tablaSistOrigen As DataTable = sistOrigen.TraerSistema("", Nothing)
            If tablaSistOrigen Is Nothing Then
                Console.ErrorAuto("No se pudo obtener los sistemas de actualización - " & sistOrigen.MessageError)
                sistDestino.CancelarTransaccion(trans)
                Return False
            End If
            Console.TraceAutoSubir("Filas encontradas: " & tablaSistOrigen.Rows.Count)
            Console.DisminuirTab(1)

            Console.DebugAuto("Sistemas: leyendo destino")
            Dim tablaSistDestino As DataTable = sistDestino.TraerSistema("", trans)
            If tablaSistDestino Is Nothing Then
                Console.ErrorAuto("No se pudo obtener los sistemas locales - " & sistDestino.MessageError)
                sistDestino.CancelarTransaccion(trans)
                Return False
            End If
            Console.TraceAutoSubir("Filas encontradas: " & tablaSistDestino.Rows.Count)
            Console.DisminuirTab(1)

            'Filtro los sistemas nuevos
            Console.DebugAuto("Sistemas: filtrando nuevos")
            ' Same key logic as LlevarParametros: only S_SISTEMA values missing locally are
            ' inserted, together with all their origin rows.
            Dim sistemasNuevos = (From rowOrigen As DataRow In tablaSistOrigen.Rows
                                  Select rowOrigen.Item("S_SISTEMA")).Except(From rowDestino As DataRow In tablaSistDestino.Rows
                                                                             Select rowDestino.Item("S_SISTEMA"))
            Dim listaNuevos = From rowOrigen As DataRow In tablaSistOrigen.Rows
                              Where sistemasNuevos.Contains(rowOrigen.Item("S_SISTEMA"))
                              Select rowOrigen

            Console.DebugAuto("Sistemas: insertando")
            ' Columns are matched by position, so the reference and local TA_SIS tables must share
            ' their column order.
            Dim bulkCopy As New SqlBulkCopy(destino.Conexion, SqlBulkCopyOptions.Default, trans) With {.DestinationTableName = "TA_SIS"}
            bulkCopy.WriteToServer(listaNuevos.ToArray)

            sistDestino.ConfirmarTransaccion(trans)

            Return True
        Catch ex As Exception
            Console.WarnAuto("Error actualizando sistemas - " & ex.Message & Environment.NewLine & ex.StackTrace)
            sistDestino.CancelarTransaccion(trans)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stages the reference rows of owner.tabla in a local temporary table, then runs the local
    ''' procedure DAZ_UPDATE_ plus the table name in the same transaction and session, where that
    ''' table is visible. Any failure rolls back and returns False.
    ''' </summary>
    Private Function TraerInfo(ByVal config As ConfiguracionUpdater, origen As Configuraciones.AccesoDatos, destino As Configuraciones.AccesoDatos, ByVal tabla As String, Optional owner As String = "dbo") As Boolean
        Console.InfoAutoSubir("Levando info de tabla " & tabla)
        Dim trans As SqlTransaction = destino.EmpezarTransaccion(IsolationLevel.ReadCommitted)
        Dim errmsg As String = String.Empty

        Console.DebugAuto("Leyendo información de origen")
        ' The origin is read from config.UpdateDb000 by three-part name, whatever database the
        ' update connection is on.
        Dim tablaSource As DataTable = origen.Tabla(String.Format("SELECT * FROM [{2}].[{0}].[{1}]", owner, tabla, config.UpdateDb000), tabla, Nothing, "")

        ' Example: tabla TA_USR gives #tmpTA_USR and the procedure [DAZ_UPDATE_TA_USR]. A local
        ' temporary table created in a committed transaction stays until the session ends; Proceso
        ' passes each table name once.
        Dim tablaTmp As String = String.Format("#tmp{0}", tabla)
        'Creo la tabla temporal vacía
        Console.DebugAuto("Creando tabla temporal en el destino")
        ' SELECT TOP 0 INTO copies the local table's columns with no rows, so the staging table
        ' has the local layout, and the bulk copy then fills it by column position.
        If Not destino.Ejecutar(String.Format("SELECT TOP 0 * INTO [{0}] FROM [{1}].[{2}]", tablaTmp, owner, tabla), trans, errmsg) Then
            destino.CancelarTransaccion(trans)
            Return False
        End If

        'Llevo la información a la tabla temp
        Console.DebugAuto("Llenando tabla temporal")
        Dim bulkCopy As New SqlBulkCopy(destino.Conexion, SqlBulkCopyOptions.Default, trans) With {.DestinationTableName = tablaTmp}

        Try
            bulkCopy.WriteToServer(tablaSource)
        Catch ex As Exception
            Console.ErrorAuto(ex.Message)
            destino.CancelarTransaccion(trans)
            Return False
        End Try

        'Ejecuto el SP de update
        Dim spName As String = String.Format("[DAZ_UPDATE_{0}]", tabla)
        Console.DebugAuto("Ejecutando SP de actualización " & spName)
        If destino.Ejecutar(spName, trans, errmsg) Then
            destino.ConfirmarTransaccion(trans)
            Console.SuccessAutoBajar("Tabla actualizada correctamente")
            Return True
        Else
            Console.ErrorAutoBajar("Error ejecutando el SP {0}: {1}", spName, errmsg)
            destino.CancelarTransaccion(trans)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the user named daz. If its stored password decodes to an empty string, it stores a
    ''' newly coded one and returns the result of that change; otherwise it returns True. Any
    ''' exception, such as Rows(0) failing when the user does not exist, returns False.
    ''' </summary>
    Private Function CambiarContraseñaDAZ(ByVal conexion As SqlConnection) As Boolean
        Try
            Dim userLogic As New Usuarios.UsuarioLogica
            Dim miscel As New Miscelaneas

            userLogic.InicializarC(conexion)
            Dim dtblUsers As DataTable = userLogic.BuscarUsuarioPorNombre("daz", Nothing)

            If miscel.DecodificaPswd(CStr(dtblUsers.Rows(0)("U_CLAVE"))) = String.Empty Then
                Return userLogic.CambiarClave(CInt(dtblUsers.Rows(0)("U_USUARIO")), miscel.CodificaPswd("<DEFAULT_PASSWORD>"), Nothing)
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces every row of owner.tabla in the database conDaz is currently on with the rows of
    ''' base.owner.tabla from the update server. The DELETE and the bulk copy run in one
    ''' transaction, so a failed insert leaves the old rows in place. The caller picks the target
    ''' base with ChangeDatabase, as the SUBE loop does.
    ''' </summary>
    Private Function LlenarTabla(ByVal origen As Configuraciones.AccesoDatos, destino As Configuraciones.AccesoDatos, ByVal base As String, ByVal tabla As String, Optional owner As String = "dbo") As Boolean
        Console.InfoAutoSubir("Llenando tabla {0}.{1}.{2}", base, owner, tabla)
        Dim trans As SqlTransaction = destino.EmpezarTransaccion(IsolationLevel.ReadCommitted)
        Dim errmsg As String = String.Empty

        Console.DebugAuto("Leyendo información de origen")
        Dim tablaSource As DataTable = origen.Tabla(String.Format("SELECT * FROM [{0}].[{1}].[{2}]", base, owner, tabla), tabla, Nothing, "")
        Console.TraceAuto("FIlas encontradas: " & tablaSource.Rows.Count)
        Console.DebugAuto("Borrando la información ya cargada")
        If Not destino.Ejecutar(String.Format("DELETE FROM [{0}].[{1}]", owner, tabla), trans, errmsg) Then
            Console.WarnAutoBajar("Error borrando información de la tabla de destino: " & errmsg)
            destino.CancelarTransaccion(trans)
            Return False
        Else
            Console.DebugAuto("Insertando información")
            ' DestinationTableName has no schema, which matches the callers since all of them use
            ' dbo. With no mappings, columns are matched by position, so source and target must
            ' share their column order.
            Dim bulkCopy As New SqlBulkCopy(destino.Conexion, SqlBulkCopyOptions.Default, trans) With {.DestinationTableName = tabla}
            Try
                bulkCopy.WriteToServer(tablaSource)
                destino.ConfirmarTransaccion(trans)
                Console.SuccessAutoBajar("Información insertada correctamente")
                Return True
            Catch ex As Exception
                Console.WarnAutoBajar("Error no esperado: " & ex.Message & Environment.NewLine & ex.StackTrace)
                destino.CancelarTransaccion(trans)
                Return False
            End Try
        End If
    End Function
End Module
