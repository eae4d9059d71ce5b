' Plain data holders for a send request addressed to a list of recipients and for the reply to
' that request, with no logic beyond storing values and two small derived reads. A caller fills a
' ParametroNotify with recipients, either as IDNotify entries or as raw token strings, along with
' the server key, Titulo, Descricao and image values. The reply is a RetornoNotify whose totals
' sit beside a list of ResltadoNotify entries, one per message outcome. Nothing here checks that
' the totals agree with that list or that any field has been filled.
Namespace Android
''' <summary>
''' One recipient entry pairing two numeric identifiers with a CPF string; the values start at 0 or
''' Nothing and are stored exactly as given, with no validation.
''' </summary>
Public Class IDNotify

    Private _idControle As Long
    Private _Chave As Long
    Private _CPF As String

    Public Sub New()

    End Sub

    Public Property IdControle As Long
        Set(value As Long)
            _idControle = value
        End Set
        Get
            Return _idControle
        End Get
    End Property

    Public Property Chave As Long
        Set(value As Long)
            _Chave = value
        End Set
        Get
            Return _Chave
        End Get
    End Property

    Public Property CPF As String
        Set(value As String)
            _CPF = value
        End Set
        Get
            Return _CPF
        End Get
    End Property
End Class

Public Class ParametroNotify

    Private _ID As Long
    ''' <summary>
    ''' Both recipient arrays start as Nothing, so code that reads ListaID or ListaToken must handle
    ''' an unset array as well as an empty one.
    ''' </summary>
    Private _ListaID As IDNotify()
    Private _ListaToken As String()
    Private _TipoNotificacao As String
    Private _Server_API_Key As String
    Private _Produto As String
    Private _Titulo As String
    Private _Descricao As String
    Private _Status As String
    Private _ImagemPequena As String
    Private _ImagemGrande As String

    Public Sub New()

    End Sub

    Public Property ListaID As IDNotify()
        Set(value As IDNotify())
            _ListaID = value
        End Set
        Get
            Return _ListaID
        End Get
    End Property

    Public Property TipoNotificacao As String
        Set(value As String)
            _TipoNotificacao = value
        End Set
        Get
            Return _TipoNotificacao
        End Get
    End Property

    Public Property Produto As String
        Set(value As String)
            _Produto = value
        End Set
        Get
            Return _Produto
        End Get
    End Property

    Public Property Titulo As String
        Set(value As String)
            _Titulo = value
        End Set
        Get
            Return _Titulo
        End Get
    End Property

    Public Property Descricao As String
        Set(value As String)
            _Descricao = value
        End Set
        Get
            Return _Descricao
        End Get
    End Property

    Public Property ImagemPequena As String
        Set(value As String)
            _ImagemPequena = value
        End Set
        Get
            Return _ImagemPequena
        End Get
    End Property

    Public Property ImagemGrande As String
        Set(value As String)
            _ImagemGrande = value
        End Set
        Get
            Return _ImagemGrande
        End Get
    End Property

    Public Property ID As Long
        Set(value As Long)
            _ID = value
        End Set
        Get
            Return _ID
        End Get
    End Property

    Public Property ListaToken As String()
        Set(value As String())
            _ListaToken = value
        End Set
        Get
            Return _ListaToken
        End Get
    End Property

    Public Property Server_API_Key As String
        Set(value As String)
            _Server_API_Key = value
        End Set
        Get
            Return _Server_API_Key
        End Get
    End Property

    Public Property Status As String
        Set(value As String)
            _Status = value
        End Set
        Get
            Return _Status
        End Get
    End Property
End Class

''' <summary>
''' Per-message outcome; the getters turn an unset field into an empty string, so callers can
''' concatenate or compare without a null check.
''' </summary>
Public Class ResltadoNotify
    Private _error As String
    Private _message_id As String
    Public Sub New()

    End Sub

    Public Property [error] As String
        Set(value As String)
            _error = value
        End Set
        Get
            Return If(_error, "")
        End Get
    End Property

    Public Property message_id As String
        Set(value As String)
            _message_id = value
        End Set
        Get
            Return If(_message_id, "")
        End Get
    End Property

    ''' <summary>
    ''' Tests the backing field rather than the getter, so success means the error was never
    ''' assigned: unset gives [error] = "" and True, while an explicit "" also reads back as "" yet
    ''' gives False.
    ''' </summary>
    Public ReadOnly Property FlagSucesso As Boolean
        Get
            Return (_error Is Nothing)
        End Get
    End Property
End Class

Public Class RetornoNotify

    Private _multicast_id As Long
    Private _success As Long
    Private _failure As Long
    Private _canonical_ids As Long
    ''' <summary>
    ''' Starts as an empty list, so results can be used right after construction; it only becomes
    ''' null if the setter is given Nothing.
    ''' </summary>
    Private _results As List(Of ResltadoNotify) = New List(Of ResltadoNotify)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' These four totals are plain stored numbers, independent of results, so success and failure
    ''' are not recomputed from each entry's FlagSucesso.
    ''' </summary>
    Public Property multicast_id As Long
        Set(value As Long)
            _multicast_id = value
        End Set
        Get
            Return _multicast_id
        End Get
    End Property

    Public Property success As Long
        Set(value As Long)
            _success = value
        End Set
        Get
            Return _success
        End Get
    End Property

    Public Property failure As Long
        Set(value As Long)
            _failure = value
        End Set
        Get
            Return _failure
        End Get
    End Property

    Public Property canonical_ids As Long
        Set(value As Long)
            _canonical_ids = value
        End Set
        Get
            Return _canonical_ids
        End Get
    End Property

    Public Property results As List(Of ResltadoNotify)
        Set(value As List(Of ResltadoNotify))
            _results = value
        End Set
        Get
            Return _results
        End Get
    End Property
End Class
End Namespace
