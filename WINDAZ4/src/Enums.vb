Namespace Enums
    ''' <summary>
    ''' Where CustomConsole puts the coloured level tag of a line: nowhere (plain tag), before the
    ''' text, or at the right end of the line.
    ''' </summary>
    Public Enum ColoresConsola
        Ninguno
        Izquierda
        Derecha
    End Enum
End Namespace
