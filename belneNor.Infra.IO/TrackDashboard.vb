''' <summary>
''' The last run of a process, kept in Dashboard.track under Path for the dashboard to read.
''' </summary>
Public Class TrackDashboard

    ''' <summary>
    ''' Until they are set, the string fields hold Nothing and Quantidade holds 0.
    ''' </summary>
    Private _Path As String
    Private _Processo As String
    Private _Quantidade As Long
    Private _Arquivo As String

    Public Property Path As String
        Get
            Return _Path
        End Get
        Set(value As String)
            _Path = value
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
    ''' <summary>
    ''' This is a Long rather than an Integer, so counts above 2,147,483,647 still fit. No property
    ''' checks for negative values.
    ''' </summary>
    Public Property Quantidade As Long
        Get
            Return _Quantidade
        End Get
        Set(value As Long)
            _Quantidade = value
        End Set
    End Property
    Public Property Arquivo As String
        Get
            Return _Arquivo
        End Get
        Set(value As String)
            _Arquivo = value
        End Set
    End Property
End Class
