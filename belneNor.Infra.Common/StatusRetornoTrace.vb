' Defines two data-contract classes that produce JSON through IO.Json.Serializer.
' StatusRetornoTrace records a success flag, a message and a trace text that grows as lines are
' appended. agPreAgendamentoTMS holds a driver and plate entry for one container and can be built
' empty, from JSON text, or from any object that answers item(key) with column-style keys.
Imports System.Runtime.Serialization


<DataContract()> Public Class StatusRetornoTrace
        Private _FlagSucesso As Boolean
        Private _Mensagem As String
        Private _StackTrace As String


        Public Sub New()

        End Sub
        Public Sub New(Flag As Boolean, pMensagem As String)
            _FlagSucesso = Flag
            _Mensagem = pMensagem

        End Sub

        Public Sub New(Flag As Boolean, pMensagem As String, pStack As String)
            _FlagSucesso = Flag
            _Mensagem = pMensagem
            _StackTrace = pStack

        End Sub

        ''' <summary>
        ''' Copies FlagSucesso and Mensagem from any object by late binding; under On Error Resume
        ''' Next, a member that is missing or fails to convert is skipped silently and leaves False
        ''' or Nothing, and the stack text is never copied.
        ''' </summary>
        Public Sub New(pRetorno As Object)
            On Error Resume Next
            _FlagSucesso = pRetorno.FlagSucesso
            _Mensagem = pRetorno.Mensagem

        End Sub

        <System.Runtime.Serialization.DataMember()>
        Public Property FlagSucesso As Boolean
            Set(value As Boolean)
                _FlagSucesso = value
            End Set
            Get
                Return _FlagSucesso
            End Get
        End Property
        <System.Runtime.Serialization.DataMember()>
        Public Property Mensagem As String
            Set(value As String)
                _Mensagem = value
            End Set
            Get
                Return _Mensagem
            End Get
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Property StackTrace As String
            Set(value As String)
                _StackTrace = value
            End Set
            Get
                Return _StackTrace
            End Get
        End Property


        ''' <summary>
        ''' Each call adds a CRLF before the new text; because concatenating Nothing yields an empty
        ''' string, a first call with "a" on an unset trace stores CRLF followed by "a", so the
        ''' trace starts with a line break.
        ''' </summary>
        Public Sub AdicionaTrace(pStack As String)
            _StackTrace &= vbCrLf & pStack
        End Sub

        ''' <summary>
        ''' Shadows hides Object.ToString instead of overriding it, so only a call made through a
        ''' StatusRetornoTrace reference returns JSON; a call through Object or string formatting
        ''' gets the base type-name text.
        ''' </summary>
        Public Shadows Function ToString() As String
            Return IO.Json.Serializer(Me)
        End Function

    End Class

<DataContract()> Public Class agPreAgendamentoTMS

    Private _ID As Long
    Private _APPKEY As String
    Private _APPUSER As String
    Private _Container As String
    Private _MotoristaNome As String
    Private _MotoristaCPF As String
    Private _Placa As String

    Public Sub New()

    End Sub

    Public Sub New(Json As String)
        CarregaJson(Json)
    End Sub

    Public Sub New(Dados As Object)
        CarregaDados(Dados)
    End Sub
    ''' <summary>
    ''' Overrides, unlike the shadowing versions in the other classes, so this JSON is returned even
    ''' when the instance is held as Object.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return IO.Json.Serializer(Me)

    End Function

    ''' <summary>
    ''' Deserializes into a temporary instance and then copies its fields one by one, so a field
    ''' added to the class must also be copied here or it stays at its default on this path.
    ''' </summary>
    Private Sub CarregaJson(JSON As String)
        Dim Agendamento As agPreAgendamentoTMS = IO.Json.DeserializeClass(JSON, GetType(agPreAgendamentoTMS))
        _ID = Agendamento.ID
        _APPUSER = Agendamento.APPUSER
        _APPKEY = Agendamento._APPKEY
        _Container = Agendamento.Container
        _MotoristaCPF = Agendamento.MotoristaCPF
        _MotoristaNome = Agendamento.MotoristaNome
        _Placa = Agendamento.Placa
    End Sub

    Private Sub CarregaDados(Dados As Object)
        On Error Resume Next
        ' _ID is the only field taken without the & "" conversion; if AG_ID cannot become a Long,
        ' the line is skipped, _ID stays 0 and the remaining fields still load.
        _ID = Dados.item("AG_ID")
        _APPUSER = Dados.item("nrCNPJ") & ""
        _APPKEY = Dados.item("nrChave") & ""
        _Container = Dados.item("AG_CONTAINER") & ""
        _MotoristaCPF = Dados.item("AG_CPF_MOTORISTA") & ""
        _MotoristaNome = Dados.item("AG_NOME_MOTORISTA") & ""
        _Placa = Dados.item("AG_PLACA") & ""
    End Sub

    <System.Runtime.Serialization.DataMember()>
    Public Property ID As Long
        Set(value As Long)
            _ID = value
        End Set
        Get
            Return _ID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property APPKEY As String
        Set(value As String)
            _APPKEY = value
        End Set
        Get
            Return _APPKEY
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property APPUSER As String
        Set(value As String)
            _APPUSER = value
        End Set
        Get
            Return _APPUSER
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Container As String
        Set(value As String)
            _Container = value
        End Set
        Get
            Return _Container
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MotoristaNome As String
        Set(value As String)
            _MotoristaNome = value
        End Set
        Get
            Return _MotoristaNome
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MotoristaCPF As String
        Set(value As String)
            _MotoristaCPF = value
        End Set
        Get
            Return _MotoristaCPF
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Placa As String
        Set(value As String)
            _Placa = value
        End Set
        Get
            Return _Placa
        End Get
    End Property


End Class
