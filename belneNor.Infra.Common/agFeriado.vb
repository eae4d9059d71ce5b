' Holds holiday flags as 13 months of 32 days, all created as non-holidays, so month and day
' numbers index them directly and index 0 goes unused.
Imports System.Runtime.Serialization

<DataContract()> Public Class agFeriado
    Public Sub New()
        ' Inicializador
        ReDim _Mes(12)
        For i As Integer = 0 To 12
            _Mes(i) = New Mes()
            For d As Integer = 0 To 31
                _Mes(i).Dias(d) = New Dia()
                _Mes(i).Dias(d).Feriado = False
                _Mes(i).Dias(d).Descricao = ""
            Next
        Next
    End Sub
    Private _Mes() As Mes
    <DataMember()> Public Property Mes As Mes()
        Get
            Return _Mes
        End Get
        Set(value As Mes())
            _Mes = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike agDeposito.FeriadoHoje this has no guard, so it throws if Mes was replaced by a
    ''' shorter or unfilled array.
    ''' </summary>
    Public Function FeriadoHoje() As Boolean
        Return _Mes(Today.Month).Dias(Today.Day).Feriado
    End Function
End Class
