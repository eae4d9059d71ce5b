''' <summary>
''' Carries the four values that describe a database connection (server, database, user and
''' password) as plain strings, with no validation. The four-argument constructor takes them in the
''' order server, password, database, user, which differs from the order of the properties, so
''' positional callers must follow that exact sequence.
''' </summary>
Public Class CamposConexao

    Private _Servidor As String
    Private _Database As String
    Private _Usuario As String
    Private _Senha As String

    Public Sub New()

    End Sub

    Public Sub New(pServidor As String, pSenha As String, pDatabase As String, pUsuario As String)
        _Senha = pSenha
        _Usuario = pUsuario
        _Servidor = pServidor
        _Database = pDatabase
    End Sub

    Public Property Servidor As String
        Set(value As String)
            _Servidor = value
        End Set
        Get
            Return _Servidor
        End Get
    End Property

    Public Property Database As String
        Set(value As String)
            _Database = value
        End Set
        Get
            Return _Database
        End Get
    End Property

    Public Property Usuario As String
        Set(value As String)
            _Usuario = value
        End Set
        Get
            Return _Usuario
        End Get
    End Property

    Public Property Senha As String
        Set(value As String)
            _Senha = value
        End Set
        Get
            Return _Senha
        End Get
    End Property

End Class
