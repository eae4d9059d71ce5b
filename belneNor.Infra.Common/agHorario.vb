' Turns configured opening hours into dates on the current day. The dictionary constructor picks
' six time strings by config key, and each Date property parses one of them through ConverteData.
' agDeposito reads these dates to decide whether a weekday or Saturday window is open.
Imports System.Runtime.Serialization

''' <summary>
''' Opening hours kept as "hours:minutes" text in the hr* properties. The Date properties are
''' derived on each read against today's date, so they follow the current day, and only the hr*
''' properties are data members.
''' </summary>
<DataContract()> Public Class agHorario

    Private _hrInicioAM As String
    Private _hrTerminoAM As String
    Private _hrInicioPM As String
    Private _hrTerminoPM As String
    Private _hrInicioSab As String
    Private _hrTerminoSab As String


    ''' <summary>
    ''' Starts from midnight today, formatted as a short date and parsed back in the current
    ''' culture. It then adds the hour and minute parts of "hours:minutes" text, so "13:30" gives
    ''' today 13:30. Errors are swallowed and whatever was already added is kept: "8" gives 08:00
    ''' because only the missing minute part throws, and text whose hour part cannot convert gives
    ''' midnight.
    ''' </summary>
    Private Function ConverteData(pData As String) As DateTime
        Dim Retorno As DateTime = FormatDateTime(Today, DateFormat.ShortDate)

        Try
            Dim hora() As String = Split(pData, ":")
            Retorno = Retorno.AddHours(hora(0))
            Retorno = Retorno.AddMinutes(hora(1))
        Catch ex As Exception

        End Try

        Return Retorno
    End Function
    Private Function DiaLimpo() As Date
        Return DateSerial(Now.Year, Now.Month, Now.Day)
    End Function
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies the values of the six known keys and ignores any other key. A missing key leaves its
    ''' field Nothing, so its Date property falls back to midnight. Saturday has a single window,
    ''' taken from the SAB_INIC_AM and SAB_FIM_AM keys.
    ''' </summary>
    Public Sub New(pHorario As Dictionary(Of String, Object))

        For Each item As KeyValuePair(Of String, Object) In pHorario


            Select Case item.Key
                Case "CONF_AG_HR_INIC_AM"
                    _hrInicioAM = item.Value
                Case "CONF_AG_HR_FIM_AM"
                    _hrTerminoAM = item.Value
                Case "CONF_AG_HR_INIC_PM"
                    _hrInicioPM = item.Value
                Case "CONF_AG_HR_FIM_PM"
                    _hrTerminoPM = item.Value
                Case "CONF_AG_SAB_INIC_AM"
                    _hrInicioSab = item.Value
                Case "CONF_AG_SAB_FIM_AM"
                    _hrTerminoSab = item.Value
            End Select
        Next
    End Sub


    Public ReadOnly Property InicioAM As Date
        Get
            Return ConverteData(_hrInicioAM)
        End Get
    End Property

    Public ReadOnly Property TerminoAM As Date
        Get
            Return ConverteData(_hrTerminoAM)
        End Get
    End Property

    Public ReadOnly Property InicioPM As Date
        Get
            Return ConverteData(_hrInicioPM)
        End Get
    End Property

    Public ReadOnly Property TerminoPM As Date
        Get
            Return ConverteData(_hrTerminoPM)
        End Get
    End Property

    Public ReadOnly Property InicioSab As Date
        Get
            Return ConverteData(_hrInicioSab)
        End Get
    End Property

    Public ReadOnly Property TerminoSab As Date
        Get
            Return ConverteData(_hrTerminoSab)
        End Get
    End Property


    <DataMember()> Public Property hrInicioAM As String
        Get
            Return _hrInicioAM
        End Get
        Set(value As String)
            _hrInicioAM = value
        End Set
    End Property
    <DataMember()> Public Property hrTerminoAM As String
        Get
            Return _hrTerminoAM
        End Get
        Set(value As String)
            _hrTerminoAM = value
        End Set
    End Property
    <DataMember()> Public Property hrInicioPM As String
        Get
            Return _hrInicioPM
        End Get
        Set(value As String)
            _hrInicioPM = value
        End Set
    End Property
    <DataMember()> Public Property hrTerminoPM As String
        Get
            Return _hrTerminoPM
        End Get
        Set(value As String)
            _hrTerminoPM = value
        End Set
    End Property
    <DataMember()> Public Property hrInicioSab As String
        Get
            Return _hrInicioSab
        End Get
        Set(value As String)
            _hrInicioSab = value
        End Set
    End Property
    <DataMember()> Public Property hrTerminoSab As String
        Get
            Return _hrTerminoSab
        End Get
        Set(value As String)
            _hrTerminoSab = value
        End Set
    End Property


End Class
