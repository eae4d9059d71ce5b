''' <summary>
''' One entry of an error log, as File.Teste reads it back.
''' </summary>
Public Class Erros

    ''' <summary>
    ''' Nothing here checks or trims the stored values. An unset Data stays at the Date default of 1
    ''' January of year 1, and unset strings stay Nothing.
    ''' </summary>
    Private _Data As Date
    Private _Modulo As String
    Private _Processo As String
    Private _Mensagem As String
    Private _Erro As String

    ''' <summary>
    ''' These are plain get and set pairs with no validation or change notification. Whatever the
    ''' reader assigns is what later code reads back, including Nothing.
    ''' </summary>
    Public Property Data As Date
        Get
            Return _Data
        End Get
        Set(value As Date)
            _Data = value
        End Set
    End Property
    Public Property Modulo As String
        Get
            Return _Modulo
        End Get
        Set(value As String)
            _Modulo = value
        End Set
    End Property
    Public Property Processo As String
        Get
            Return _Processo
        End Get
        Set(value As String)
            _Processo = value
        End Set
    End Property
    Public Property Mensagem As String
        Get
            Return _Mensagem
        End Get
        Set(value As String)
            _Mensagem = value
        End Set
    End Property
    Public Property Erro As String
        Get
            Return _Erro
        End Get
        Set(value As String)
            _Erro = value
        End Set
    End Property
End Class
