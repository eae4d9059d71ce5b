' Holds a person record with name, CPF, active flag and ID. It is built either from this class's
' serialized JSON or from a late-bound record read by item lookup, and ToString passes it to
' Serializer.
Imports belneNor.Infra.IO
Imports System.Runtime.Serialization

<DataContract()>
Public Class agMotorista
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Deserializes into a temporary instance and copies its four data members.
    ''' </summary>
    Public Sub New(Motorista As String)
        Dim x As agMotorista = Motorista.DeserializeClass(GetType(agMotorista))

        _Nome = x.Nome
        _CPF = x.CPF
        _Ativo = x.Ativo
        _ID = x.ID
    End Sub

    ''' <summary>
    ''' Each lookup runs under On Error Resume Next, so a missing item leaves that field at its
    ''' default. Appending "" turns Nothing into empty text. Ativo is True only for exactly "T", and
    ''' ID uses Val, so "12a" gives 12 and text without leading digits gives 0.
    ''' </summary>
    Public Sub New(Dados As Object)
        On Error Resume Next
        _Nome = Dados.item("Nome") & ""
        _CPF = Dados.item("CPF") & ""
        _Ativo = ((Dados.item("Ativo") & "") = "T")
        _ID = Val(Dados.item("ID") & "")
    End Sub

    ''' <summary>
    ''' Declared without Overrides, so calls through an Object reference still reach
    ''' Object.ToString.
    ''' </summary>
    Public Function ToString() As String
        Return Serializer(Me)
    End Function

    Private _Nome As String
    <DataMember()> Public Property Nome As String
        Get
            Return _Nome
        End Get
        Set(value As String)
            _Nome = value
        End Set
    End Property

    Private _CPF As String
    <DataMember()> Public Property CPF As String
        Get
            Return _CPF
        End Get
        Set(value As String)
            _CPF = value
        End Set
    End Property

    Private _Ativo As Boolean
    <DataMember()> Public Property Ativo As Boolean
        Get
            Return _Ativo
        End Get
        Set(value As Boolean)
            _Ativo = value
        End Set
    End Property

    Private _ID As Long
    <DataMember()> Public Property ID As Long
        Get
            Return _ID
        End Get
        Set(value As Long)
            _ID = value
        End Set
    End Property
End Class
