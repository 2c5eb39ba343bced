' A replacement of the schema-diff library's used surface, written from the callers (the Updater):
' the options a comparison is read with.
Namespace DBDiff.Schema.SQLServer.Generates.Options
    ''' <summary>
    ''' What a Generate reads and how two databases are compared.
    ''' </summary>
    Public Class SqlOption
        Public Property Ignore As New SqlOptionIgnore
        Public Property Comparison As New SqlOptionComparison
        Public Property Defaults As New SqlOptionDefault
    End Class

    ''' <summary>
    ''' A Filter set to True takes that kind of object into the comparison. Only FilterSchema,
    ''' FilterTable, FilterStoredProcedure and FilterFunction change what is read; the others are
    ''' accepted and have no effect here.
    ''' </summary>
    Public Class SqlOptionIgnore
        Public Property FilterSchema As Boolean = True
        Public Property FilterTable As Boolean = True
        Public Property FilterStoredProcedure As Boolean = True
        Public Property FilterFunction As Boolean = True
        Public Property FilterAssemblies As Boolean
        Public Property FilterCLRFunction As Boolean
        Public Property FilterCLRStoredProcedure As Boolean
        Public Property FilterCLRTrigger As Boolean
        Public Property FilterCLRUDT As Boolean
        Public Property FilterColumnCollation As Boolean
        Public Property FilterExtendedProperties As Boolean
        Public Property FilterFullText As Boolean
        Public Property FilterFullTextPath As Boolean
        Public Property FilterIndex As Boolean
        Public Property FilterIndexFillFactor As Boolean
        Public Property FilterIndexFilter As Boolean
        Public Property FilterIndexIncludeColumns As Boolean
        Public Property FilterIndexRowLock As Boolean
        Public Property FilterNotForReplication As Boolean
        Public Property FilterPartitionFunction As Boolean
        Public Property FilterPartitionScheme As Boolean
        Public Property FilterRoles As Boolean
        Public Property FilterRules As Boolean
        Public Property FilterSynonyms As Boolean
        Public Property FilterTableChangeTracking As Boolean
        Public Property FilterTableFileGroup As Boolean
        Public Property FilterTableLockEscalation As Boolean
        Public Property FilterTableOption As Boolean
        Public Property FilterUserDataType As Boolean
        Public Property FilterUsers As Boolean
        Public Property FilterView As Boolean
        Public Property FilterXMLSchema As Boolean
        Public Property FilterColumnIdentity As Boolean
        Public Property FilterColumnOrder As Boolean
        Public Property FilterConstraint As Boolean
        Public Property FilterConstraintCheck As Boolean
        Public Property FilterConstraintFK As Boolean
        Public Property FilterConstraintPK As Boolean
        Public Property FilterConstraintUK As Boolean
        Public Property FilterDDLTriggers As Boolean
        Public Property FilterTrigger As Boolean
    End Class

    ''' <summary>
    ''' Names are always compared without case. CaseSensityInCode and IgnoreWhiteSpacesInCode decide
    ''' when two procedure or function texts count as equal.
    ''' </summary>
    Public Class SqlOptionComparison
        Public Enum CaseSensityOptions
            Automatic = 0
            CaseInsensity = 1
            CaseSensity = 2
        End Enum

        Public Property CaseSensityInCode As CaseSensityOptions = CaseSensityOptions.CaseInsensity
        Public Property CaseSensityType As CaseSensityOptions = CaseSensityOptions.CaseInsensity
        Public Property IgnoreWhiteSpacesInCode As Boolean
    End Class

    ''' <summary>
    ''' With UseDefaultValueIfExists a column added to an existing table keeps its DEFAULT.
    ''' </summary>
    Public Class SqlOptionDefault
        Public Property UseDefaultValueIfExists As Boolean = True
    End Class
End Namespace
