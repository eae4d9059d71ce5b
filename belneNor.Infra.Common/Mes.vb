' Holds one month's days; the constructor sizes the array to indexes 0 to 31 so a day number
' indexes it directly, but leaves every slot Nothing.
Imports System.Runtime.Serialization

<DataContract()> Public Class Mes

    Public Sub New()
        ReDim _Dias(31)
    End Sub
    Private _Dias() As Dia
    <DataMember()> Public Property Dias As Dia()
        Get
            Return _Dias
        End Get
        Set(value As Dia())
            _Dias = value
        End Set
    End Property
End Class
