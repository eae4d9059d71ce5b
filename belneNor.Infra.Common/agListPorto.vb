Imports System.Runtime.Serialization

''' <summary>
''' Ports the service offers: port code to name.
''' </summary>
<DataContract()>
Public Class agListPorto
    Private _Portos As Dictionary(Of String, String)
    <DataMember()> Public Property Portos As Dictionary(Of String, String)
        Get
            Return _Portos
        End Get
        Set(value As Dictionary(Of String, String))
            _Portos = value
        End Set
    End Property
End Class
