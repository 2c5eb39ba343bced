''' <summary>
''' Holds the update settings: a server string, a user, a password and a set of database names, each
''' exposed through a property. Only the database name behind UpdateDbCo and the two server-kind
''' flags can be changed after construction, so any caller that sets them changes what later readers
''' of the same instance see. Both flags start False, and nothing here links them to each other or
''' to the database names.
''' </summary>
Friend Class ConfiguracionUpdater
#Region "CLASE DE INFORMACION DE UPDATES"
    ''' <summary>
    ''' No setter reaches the server, user or password fields, so these initial values hold for the
    ''' life of each instance.
    ''' </summary>
    Private _UpdateServer As String = "updates.example,14321"
    Private _UpdateUser As String = "<UPDATE_USER>"
    Private _UpdatePassword As String = "<UPDATE_PASSWORD>"
    Private _UpdateDb000 As String = "UPDATE_RENROVAN000"
    ''' <summary>
    ''' Unlike its neighbours, this field is declared ReadOnly, so not even code inside this class
    ''' can reassign it after construction.
    ''' </summary>
    Private ReadOnly _UpdateDbSube000 As String = "UPDATE_SUBE000"
    Private _UpdateDbDaz As String = "UPDATE_DAZXXX"
    Private _UpdateDbSube As String = "UPDATE_SUBEXXX"
    Private _UpdateDbWo As String = "UPDATE_WOXXX"
    Private _UpdateDbCo As String = "UPDATE_COXXX"
    Private _UpdateDbTpte As String = "UPDATE_TPTEXXX"
    Private _UpdateDbDazDoc As String = "UPDATE_DAZDOC"

    Private _EsServerSube As Boolean = False
    Private _EsServerUnificado As Boolean = False


    Public ReadOnly Property UpdateServer() As String
        Get
            Return _UpdateServer
        End Get
    End Property
    Public ReadOnly Property UpdateUser() As String
        Get
            Return _UpdateUser
        End Get
    End Property
    Public ReadOnly Property UpdatePassword() As String
        Get
            Return _UpdatePassword
        End Get
    End Property
    Public ReadOnly Property UpdateDb000() As String
        Get
            Return _UpdateDb000
        End Get
    End Property

    Public ReadOnly Property UpdateDbSube000() As String
        Get
            Return _UpdateDbSube000
        End Get
    End Property
    Public ReadOnly Property UpdateDbDaz() As String
        Get
            Return _UpdateDbDaz
        End Get
    End Property
    Public ReadOnly Property UpdateDbSube() As String
        Get
            Return _UpdateDbSube
        End Get
    End Property
    Public ReadOnly Property UpdateDbWo() As String
        Get
            Return _UpdateDbWo
        End Get
    End Property
    ''' <summary>
    ''' This is the only database name with a setter. A value set here replaces the default for
    ''' every later read on this instance, and the setter does not check for Nothing or an empty
    ''' string.
    ''' </summary>
    Public Property UpdateDbCo() As String
        Get
            Return _UpdateDbCo
        End Get
        Set(ByVal value As String)
            _UpdateDbCo = value
        End Set
    End Property
    Public ReadOnly Property UpdateDbTpte() As String
        Get
            Return _UpdateDbTpte
        End Get
    End Property
    Public ReadOnly Property UpdateDbDazDoc() As String
        Get
            Return _UpdateDbDazDoc
        End Get
    End Property

    ''' <summary>
    ''' This flag starts False. Only callers set it, and nothing in this class reads it.
    ''' </summary>
    Public Property EsServerSube() As Boolean
        Get
            Return _EsServerSube
        End Get
        Set(ByVal value As Boolean)
            _EsServerSube = value
        End Set
    End Property


    Public Property EsServerUnificado() As Boolean
        Get
            Return _EsServerUnificado
        End Get
        Set(ByVal value As Boolean)
            _EsServerUnificado = value
        End Set
    End Property
#End Region
End Class
