Namespace Updater
    ''' <summary>
    ''' Which kind of objects a comparison takes: everything, or only procedures and functions.
    ''' </summary>
    Public Enum ConfigCompare
        Compare_COmpleto
        Compare_SP_Function
    End Enum

    ''' <summary>
    ''' One local database to update: its name, the update database it follows, the script that
    ''' brings it in line, and what else the Updater does with it.
    ''' </summary>
    Public Class UpdateScript
        Public Property Base As String
        Public Property BaseOrigen As String
        Public Property Script As String = String.Empty
        ''' <summary>A missing mandatory base, or a failed script on it, stops the run (exit 12).</summary>
        Public Property Obligatorio As Boolean
        ''' <summary>New rows of the update DAZ base's PARAMETROS are added to it.</summary>
        Public Property ActualizaParametros As Boolean
        ''' <summary>Its SUBE tables are reloaded from the SUBE update base.</summary>
        Public Property ActualizaTablasSube As Boolean
        ''' <summary>The obsolete rrhh tables are dropped from it.</summary>
        Public Property BorraTablasObsoletas As Boolean

        ''' <summary>
        ''' The last flag, set with the others for the DAZ bases, is not read by the Updater.
        ''' </summary>
        Public Sub New(base As String, baseOrigen As String, obligatorio As Boolean, actualizaParametros As Boolean,
                       actualizaTablasSube As Boolean, borraTablasObsoletas As Boolean, esDaz As Boolean)
            Me.Base = base
            Me.BaseOrigen = baseOrigen
            Me.Obligatorio = obligatorio
            Me.ActualizaParametros = actualizaParametros
            Me.ActualizaTablasSube = actualizaTablasSube
            Me.BorraTablasObsoletas = borraTablasObsoletas
        End Sub
    End Class
End Namespace
