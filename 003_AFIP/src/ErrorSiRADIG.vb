''' <summary>
''' Pairs an error message with the name of the XML file it refers to. Both are stored as given, without checks.
''' </summary>
Public Class ErrorSiRADIG
    Private _Mensaje As String
    Private _Xml As String

    Public Property Mensaje() As String
        Get
            Return _Mensaje
        End Get
        Set(ByVal value As String)
            _Mensaje = value
        End Set
    End Property

    Public Property Xml() As String
        Get
            Return _Xml
        End Get
        Set(ByVal value As String)
            _Xml = value
        End Set
    End Property

    Sub New(ByVal mensaje As String, ByVal xml As String)
        _Mensaje = mensaje
        _Xml = xml
    End Sub

End Class
