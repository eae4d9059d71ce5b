Imports belneNor.Infra.IO
Imports System.Runtime.Serialization

''' <summary>
''' Depots the service offers: depot CNPJ to name.
''' </summary>
<DataContract()>
Public Class agListDeposito
    ''' <summary>
    ''' Leaves Depositos as Nothing, so callers must assign the dictionary before enumerating or
    ''' serializing it.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(Json As String)
        ' Deserializes into a temporary instance because a constructor cannot replace itself; only
        ' Depositos is copied, since it is the only member.
        Dim x As agListDeposito = Json.DeserializeClass(GetType(agListDeposito))
        _Depositos = x.Depositos
    End Sub

    Private _Depositos As Dictionary(Of String, String)
    <DataMember()> Public Property Depositos As Dictionary(Of String, String)
        Get
            Return _Depositos
        End Get
        Set(value As Dictionary(Of String, String))
            _Depositos = value
        End Set
    End Property
End Class
