' Holds one day's holiday flag and description as a data contract; agFeriado creates one for every
' day slot, starting with Feriado False and an empty Descricao.
Imports System.Runtime.Serialization

<DataContract()> Public Class Dia

    Private _Feriado As Boolean
    Private _Descricao As String
    <DataMember()> Public Property Feriado As Boolean
        Get
            Return _Feriado
        End Get
        Set(value As Boolean)
            _Feriado = value
        End Set
    End Property

    <DataMember()> Public Property Descricao As String
        Get
            Return _Descricao
        End Get
        Set(value As String)
            _Descricao = value
        End Set
    End Property
End Class
