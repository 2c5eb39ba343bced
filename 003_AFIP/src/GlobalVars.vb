''' <summary>
''' Derives from WINDAZ4.GlobalVars and adds no members of its own.
''' </summary>
Public Class GlobalVars
    Inherits WINDAZ4.GlobalVars


End Class
