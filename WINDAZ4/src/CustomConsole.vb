Imports NLog

''' <summary>
''' Console output of the console programs. Each line carries a level tag (coloured as UsaColores
''' says) and is shown and logged only when its level is at least NivelLog; Success counts as Info.
''' The log goes through NLog to a file beside the program (its name with .log), configured here.
''' The Auto variants indent the line by the current tab level; Subir raises the level after the
''' line and Bajar lowers it.
''' </summary>
Public Class CustomConsole
    ''' <summary>
    ''' The logger is created once per process, the first time the class is used, and CrearLogger
    ''' also installs its NLog configuration at that moment.
    ''' </summary>
    Private Shared ReadOnly log As Logger = CrearLogger()
    ''' <summary>
    ''' Indentation level of the Auto lines. Linea turns each level into four spaces, and
    ''' DisminuirTab keeps it at 0 or above.
    ''' </summary>
    Private tab As Integer
    ''' <summary>
    ''' Line width used for the framed heading and for right-aligned tags; it stays 80 until
    ''' Presentacion sets it from anchoLinea.
    ''' </summary>
    Private ancho As Integer = 80

    Public Property UsaColores As Enums.ColoresConsola = Enums.ColoresConsola.Ninguno
    ''' <summary>
    ''' This is the only filter for Linea, because the file rule accepts every level from Trace to
    ''' Fatal. A line below NivelLog is neither shown nor written to the file. Logear does not pass
    ''' through this filter.
    ''' </summary>
    Public Property NivelLog As LogLevel = LogLevel.Info

    Private Shared Function CrearLogger() As Logger
        ' GetEntryAssembly can return Nothing, for example when the process is started by a test
        ' runner; the code then falls back to WINDAZ4.dll in the base directory. Either path only
        ' supplies a name: WINDAZ4.dll becomes WINDAZ4.log.
        Dim programa As String = If(Reflection.Assembly.GetEntryAssembly()?.Location, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WINDAZ4.dll"))
        Dim config As New Config.LoggingConfiguration
        Dim archivo As New Targets.FileTarget("archivo") With {.FileName = IO.Path.ChangeExtension(programa, ".log"),
            .Layout = "${longdate} ${level:uppercase=true:padding=-5} ${message}"}
        ' Every level reaches the file, so whether a line is written depends only on NivelLog in
        ' Linea.
        config.AddRule(LogLevel.Trace, LogLevel.Fatal, archivo)
        ' Assigning LogManager.Configuration replaces any NLog configuration loaded before, for
        ' the whole process.
        LogManager.Configuration = config
        Return LogManager.GetLogger("CustomConsole")
    End Function

    ''' <summary>
    ''' Title and a framed heading anchoLinea wide; the window and buffer sizes apply where the
    ''' console allows them (Windows).
    ''' </summary>
    Public Sub Presentacion(titulo As String, subtitulo As String, anchoVentana As Integer, altoVentana As Integer,
                            anchoBuffer As Integer, altoBuffer As Integer, anchoLinea As Integer)
        ancho = anchoLinea
        ' The title and the sizes throw where the console does not support them, for example when
        ' output is redirected or on non-Windows systems, and they are swallowed so the heading
        ' below still prints. The buffer is set before the window because the window must fit
        ' inside the buffer. If SetBufferSize throws, the window size is not attempted.
        Try
            System.Console.Title = titulo
            System.Console.SetBufferSize(anchoBuffer, altoBuffer)
            System.Console.SetWindowSize(anchoVentana, altoVentana)
        Catch ex As Exception
        End Try
        System.Console.WriteLine(New String("="c, ancho))
        ' This centres the text: with ancho 80 and a 20-character title, PadLeft(50) puts 30
        ' spaces in front. A title wider than ancho is printed without padding.
        System.Console.WriteLine(titulo.PadLeft((ancho + titulo.Length) \ 2))
        System.Console.WriteLine(subtitulo.PadLeft((ancho + subtitulo.Length) \ 2))
        System.Console.WriteLine(New String("="c, ancho))
    End Sub

    ''' <summary>
    ''' To the log file only, at Info.
    ''' </summary>
    Public Sub Logear(formato As String, ParamArray args() As Object)
        ' Logear bypasses NivelLog and writes nothing to the console.
        log.Info(Formatear(formato, args))
    End Sub

    Public Sub AumentarTab(cantidad As Integer)
        tab += cantidad
    End Sub

    Public Sub DisminuirTab(cantidad As Integer)
        ' The result is clamped at zero, so a Bajar too many leaves the level at 0 instead of
        ' going negative.
        tab = Math.Max(0, tab - cantidad)
    End Sub

    Public Sub Write(texto As String)
        System.Console.Write(texto)
    End Sub

    Public Sub WriteLine(texto As String)
        System.Console.WriteLine(texto)
    End Sub

    ''' <summary>
    ''' The line typed; an empty string at the end of the input.
    ''' </summary>
    Public Function ReadLine() As String
        ' Console.ReadLine returns Nothing when input ends (Ctrl+Z, or redirected input that is
        ' used up), and that case is mapped to an empty string.
        Return If(System.Console.ReadLine(), String.Empty)
    End Function

    Public Sub Trace(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Trace, "TRACE", False, 0, formato, args)
    End Sub
    Public Sub Info(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "INFO", False, 0, formato, args)
    End Sub
    Public Sub Success(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "OK", False, 0, formato, args)
    End Sub
    Public Sub [Error](formato As String, ParamArray args() As Object)
        Linea(LogLevel.Error, "ERROR", False, 0, formato, args)
    End Sub
    Public Sub TraceAuto(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Trace, "TRACE", True, 0, formato, args)
    End Sub
    Public Sub TraceAutoSubir(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Trace, "TRACE", True, 1, formato, args)
    End Sub
    Public Sub TraceAutoBajar(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Trace, "TRACE", True, -1, formato, args)
    End Sub
    Public Sub DebugAuto(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Debug, "DEBUG", True, 0, formato, args)
    End Sub
    Public Sub DebugAutoSubir(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Debug, "DEBUG", True, 1, formato, args)
    End Sub
    Public Sub DebugAutoBajar(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Debug, "DEBUG", True, -1, formato, args)
    End Sub
    Public Sub InfoAuto(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "INFO", True, 0, formato, args)
    End Sub
    Public Sub InfoAutoSubir(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "INFO", True, 1, formato, args)
    End Sub
    Public Sub InfoAutoBajar(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "INFO", True, -1, formato, args)
    End Sub
    Public Sub SuccessAuto(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "OK", True, 0, formato, args)
    End Sub
    Public Sub SuccessAutoBajar(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Info, "OK", True, -1, formato, args)
    End Sub
    Public Sub WarnAuto(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Warn, "WARN", True, 0, formato, args)
    End Sub
    Public Sub WarnAutoBajar(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Warn, "WARN", True, -1, formato, args)
    End Sub
    Public Sub ErrorAuto(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Error, "ERROR", True, 0, formato, args)
    End Sub
    Public Sub ErrorAutoBajar(formato As String, ParamArray args() As Object)
        Linea(LogLevel.Error, "ERROR", True, -1, formato, args)
    End Sub

    ''' <summary>
    ''' The text is formatted only when arguments come, so braces in plain messages are kept.
    ''' </summary>
    Private Shared Function Formatear(formato As String, args() As Object) As String
        ' When args are present, String.Format applies, so literal braces in formato must be
        ' written as {{ and }}; otherwise a FormatException is thrown.
        Return If(args Is Nothing OrElse args.Length = 0, formato, String.Format(formato, args))
    End Function

    Private Sub Linea(nivel As LogLevel, etiqueta As String, auto As Boolean, paso As Integer, formato As String, args() As Object)
        ' The tab step at the end sits outside this If, so Subir/Bajar pairs stay balanced even
        ' when their lines are filtered out.
        If nivel >= NivelLog Then
            ' The current level is used before the step is applied. A Subir line is therefore
            ' printed at the outer level and the following lines are indented; a Bajar line is
            ' still printed at the inner level. For example, tab 2 gives 8 spaces.
            Dim texto As String = If(auto, New String(" "c, tab * 4), String.Empty) & Formatear(formato, args)
            ' The file receives the indented text without the bracketed tag, because the NLog
            ' layout adds the level itself.
            log.Log(nivel, texto)
            ' OK is green whatever its level, then Error is red, Warn yellow and Info cyan; Trace
            ' and Debug are gray.
            Dim color As ConsoleColor = If(etiqueta = "OK", ConsoleColor.Green, If(nivel = LogLevel.Error, ConsoleColor.Red, If(nivel = LogLevel.Warn, ConsoleColor.Yellow,
                                        If(nivel = LogLevel.Info, ConsoleColor.Cyan, ConsoleColor.Gray))))
            Dim tag As String = $"[{etiqueta}]"
            Select Case UsaColores
                Case Enums.ColoresConsola.Izquierda
                    ' Padding to 8 lines the text up: "[INFO]" gets two spaces and "[ERROR]" one.
                    ' The padding spaces are written in the tag's colour.
                    Colorear(tag.PadRight(8), color)
                    System.Console.WriteLine(texto)
                Case Enums.ColoresConsola.Derecha
                    ' The text is padded so the tag ends at column ancho. With ancho 80, "[OK]"
                    ' gets the text padded to 76. Text of 76 characters or more is padded to its
                    ' length + 1, so there is one space before the tag and the line runs past
                    ' ancho.
                    System.Console.Write(texto.PadRight(Math.Max(texto.Length + 1, ancho - tag.Length)))
                    Colorear(tag, color)
                    System.Console.WriteLine()
                Case Else
                    System.Console.WriteLine(tag.PadRight(8) & texto)
            End Select
        End If
        ' A paso of 0 calls DisminuirTab(0), which leaves the level unchanged.
        If paso > 0 Then AumentarTab(paso) Else DisminuirTab(-paso)
    End Sub

    Private Shared Sub Colorear(texto As String, color As ConsoleColor)
        ' ResetColor restores the console's default colours, not whatever colour was set before
        ' this call.
        System.Console.ForegroundColor = color
        System.Console.Write(texto)
        System.Console.ResetColor()
    End Sub
End Class
