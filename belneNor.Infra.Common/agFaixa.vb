' Carries one reply of free time slots, either built empty and filled through its properties or
' built from JSON text; as a data contract, only its three DataMember properties are serialized.
Imports belneNor.Infra.IO
Imports System.Runtime.Serialization

''' <summary>
''' Free time slots of a depot on one date, as the service sends them: slot id to time band.
''' </summary>
<DataContract()>
Public Class agFaixa
    Public Sub New()
    End Sub
    Public Sub New(Json As String)
        ' A constructor cannot replace Me, so the text is parsed into a second agFaixa and its
        ' three values are copied into this one.
        Dim x As agFaixa = Json.DeserializeClass(GetType(agFaixa))
        _FlagSucesso = x.FlagSucesso
        _Mensagem = x.Mensagem
        _Faixas = x.Faixas
    End Sub

    Private _FlagSucesso As Boolean
    <DataMember()> Public Property FlagSucesso As Boolean
        Get
            Return _FlagSucesso
        End Get
        Set(value As Boolean)
            _FlagSucesso = value
        End Set
    End Property

    Private _Mensagem As String
    <DataMember()> Public Property Mensagem As String
        Get
            Return _Mensagem
        End Get
        Set(value As String)
            _Mensagem = value
        End Set
    End Property

    Private _Faixas As Dictionary(Of String, String)
    <DataMember()> Public Property Faixas As Dictionary(Of String, String)
        Get
            Return _Faixas
        End Get
        Set(value As Dictionary(Of String, String))
            _Faixas = value
        End Set
    End Property
End Class
