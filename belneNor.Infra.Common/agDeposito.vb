' Works out whether scheduling is open right now, and how long until that next changes, from
' either a late-bound service reply or this class's own serialized JSON. The reply constructor
' reads the success flag, the server access time, the config offset, the holiday calendar and the
' hours. From the access time it derives FusoHorario, a whole-hour offset from the local clock.
' VerificaAberto then compares Agora against today's windows from agHorario and sets Aberto,
' Finalizado, Status and ProximaJanela. HorarioJanela and hrJanela rerun that check and turn the
' time left until ProximaJanela into _Hou, _Min and _Seg through MontaHoraFaltante.
Imports belneNor.Infra.IO
Imports System.Runtime.Serialization

<DataContract()> Public Class agDeposito
    Private _FlagSucesso As Boolean
    Private _Mensagem As String
    Private _Feriados As agFeriado
    Private _Horarios As agHorario
    Private _Acessado As Date
    Private _DaysOff As Integer
    Private _Aberto As Boolean = False
    Private _Finalizado As Boolean
    ''' <summary>
    ''' Instant at which the state next changes: the start of the next window while closed, or the
    ''' end of the current window while open. The closed-for-the-day branches leave it unchanged.
    ''' </summary>
    Private _ProximaJanela As Date
    Private _Status As String = ""
    Private _dtAcessado As String
    Private _FusoHorario As Short
    Private _DepositoValido As Boolean = False
    Private _Cliente As Boolean = False
    ''' <summary>
    ''' Sets Aberto, Finalizado, Status and ProximaJanela. Windows include both ends, and each
    ''' comparison is against today's times rebuilt by Horarios on every read. Example on a Tuesday
    ''' with InicioAM 08:00 and TerminoAM 12:00: at 07:30 it is not started and ProximaJanela is
    ''' 08:00, and at 10:00 it is open and ProximaJanela is 12:00.
    ''' </summary>
    Private Sub VerificaAberto()
        ' The weekday comes from Agora, like the time comparisons below, so it is the server's day.
        Dim DiaSemana As DayOfWeek = Agora().DayOfWeek
        ' A failed reply shows its error text as the status and closes the day, whatever the hours
        ' say.
        If Not FlagSucesso Then
            _Status = _Mensagem
            _Aberto = False
            _Finalizado = True
            Exit Sub
        End If

        ' Without loaded hours the schedule branches are skipped, so the fields keep whatever the
        ' constructor or deserialization set.
        If _HorariosValido Then
            Select Case DiaSemana
                Case DayOfWeek.Sunday
                    _Aberto = False
                    _Finalizado = True
                    _Status = "Domingo"
                Case DayOfWeek.Saturday
                    'sabado
                    If Agora() < Horarios.InicioSab Then
                        _ProximaJanela = Horarios.InicioSab
                        _Aberto = False
                        _Finalizado = False
                        _Status = "Expediente não Inicializado"
                    Else
                        If Agora() >= Horarios.InicioSab And Agora() <= Horarios.TerminoSab Then
                            _ProximaJanela = Horarios.TerminoSab
                            _Aberto = True
                            _Finalizado = False
                            _Status = "Agendamento disponível"
                        Else
                            _Aberto = False
                            _Finalizado = True
                            _Status = "Expediente já finalizado"
                        End If
                    End If
                Case Else
                    ' Antes do 1o expediente
                    If Agora() < Horarios.InicioAM Then
                        _ProximaJanela = Horarios.InicioAM
                        _Aberto = False
                        _Finalizado = False
                        _Status = "Expediente não Inicializado"
                    Else
                        ' Estamos dentro do 1o agendamento
                        If Agora() >= Horarios.InicioAM And Agora() <= Horarios.TerminoAM Then
                            _ProximaJanela = Horarios.TerminoAM
                            _Aberto = True
                            _Finalizado = False
                            _Status = "Agendamento disponível"
                        Else
                            ' Pausa
                            If Agora() > Horarios.TerminoAM And Agora() < Horarios.InicioPM Then
                                _ProximaJanela = Horarios.InicioPM
                                _Aberto = False
                                _Finalizado = False
                                _Status = "Agendamento Interrompido"
                            Else
                                ' Estamos dentro do 2o agendamento
                                If Agora() >= Horarios.InicioPM And Agora() <= Horarios.TerminoPM Then
                                    _ProximaJanela = Horarios.TerminoPM
                                    _Aberto = True
                                    _Finalizado = False
                                    _Status = "Agendamento disponível"
                                Else
                                    _Aberto = False
                                    _Finalizado = True
                                    _Status = "Expediente já finalizado"
                                End If
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Local clock shifted by the whole-hour FusoHorario and used as the server's current time,
    ''' e.g. an offset of -3 at local 14:20 gives 11:20.
    ''' </summary>
    Private Function Agora() As Date
        Return Now.AddHours(FusoHorario)
    End Function
    ''' <summary>
    ''' Midnight of the local date, the base to which HorarioJanela adds the remaining hours,
    ''' minutes and seconds.
    ''' </summary>
    Private Function DiaLimpo() As Date
        Return DateSerial(Now.Year, Now.Month, Now.Day)
    End Function
    ''' <summary>
    ''' Looks up the local month and then the day in the holiday calendar, whose arrays are indexed
    ''' by those numbers. Any failure, such as no calendar or arrays too short, yields False.
    ''' </summary>
    Public ReadOnly Property FeriadoHoje As Boolean
        Get
            Try
                Return _Feriados.Mes(Today.Month).Dias(Today.Day).Feriado
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Refreshes the state, then splits the seconds from Agora to ProximaJanela into parts using
    ''' truncating division and drops whole days. For 3725 seconds: 62 minutes and 1 hour, so _Hou
    ''' 1, _Min 2, _Seg 5. A window already past gives negative parts: -3725 gives -1, -2, -5. On an
    ''' exception the previous values stay.
    ''' </summary>
    Private Sub MontaHoraFaltante()
        VerificaAberto()
        Try
            Dim iDiff As Long = DateDiff(DateInterval.Second, Agora(), ProximaJanela)

            Dim iMin As Long = iDiff \ 60
            Dim iHou As Long = iMin \ 60

            _Seg = iDiff - (iMin * 60)
            _Min = iMin - (iHou * 60)
            _Hou = iHou - ((iHou \ 24) * 24)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a new calendar and marks each "day/month" key; e.g. "25/12" sets Mes(12).Dias(25)
    ''' with the value's text as the description. _Feriados is assigned before the loop, so if a key
    ''' fails the field already holds the calendar filled so far.
    ''' </summary>
    Private Function MontaFeriados(pFeriados As KeyValuePair(Of String, Object)()) As agFeriado
        _Feriados = New agFeriado()
        For Each item As KeyValuePair(Of String, Object) In pFeriados
            Dim DiaMes() As String = Split(item.Key, "/")
            _Feriados.Mes(DiaMes(1)).Dias(DiaMes(0)).Feriado = True
            _Feriados.Mes(DiaMes(1)).Dias(DiaMes(0)).Descricao = item.Value.ToString
        Next
        Return _Feriados
    End Function

    ''' <summary>
    ''' If both offset keys are present, whichever is enumerated last wins. The plain key goes
    ''' through Convert.ToInt16, which throws on non-numeric text and ends the scan with the value
    ''' found so far. The VIP key uses Val, which yields 0 for text without leading digits.
    ''' </summary>
    Private Function FormataDayOFF(Config As Dictionary(Of String, Object)) As Integer
        Dim iReturn As Integer = 0
        Try
            For Each item As KeyValuePair(Of String, Object) In Config
                If item.Key = "CONF_OFFSET_DIAS_AG" Then
                    iReturn = Convert.ToInt16(item.Value)
                End If
                If item.Key = "CONF_OFFSET_DIAS_AG_IMP_VIP" Then
                    iReturn = Val(item.Value)
                End If
            Next
        Catch ex As Exception

        End Try
        Return iReturn
    End Function

    <DataMember()> Public Property FlagSucesso As Boolean
        Get
            Return _FlagSucesso
        End Get
        Set(value As Boolean)
            _FlagSucesso = value
        End Set
    End Property
    <DataMember()> Public Property Mensagem As String
        Get
            Return _Mensagem

        End Get
        Set(value As String)
            _Mensagem = value
        End Set
    End Property

    <DataMember()> Public Property Feriados As agFeriado
        Get
            Return _Feriados
        End Get
        Set(value As agFeriado)
            _Feriados = value
        End Set
    End Property

    <DataMember()> Public Property Horarios As agHorario
        Get
            Return _Horarios
        End Get
        Set(value As agHorario)
            _Horarios = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of Acessado, which carries it through JSON and data contracts since Acessado has no
    ''' getter. The setter converts the text to a date using the current culture.
    ''' </summary>
    <DataMember()> Public Property dtAcessado As String
        Get
            Return Format$(_Acessado, "yyyy-MM-dd HH:mm:ss")
        End Get
        Set(value As String)
            _dtAcessado = value
            _Acessado = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; dtAcessado is the readable form, and the JSON constructor restores the date
    ''' through it.
    ''' </summary>
    Public WriteOnly Property Acessado As Date
        Set(value As Date)
            _Acessado = value
        End Set
    End Property

    <DataMember()> Public Property DaysOff As Integer
        Get
            Return _DaysOff
        End Get
        Set(value As Integer)
            _DaysOff = value
        End Set
    End Property

    <DataMember()> Public Property Aberto As Boolean
        Get
            Return _Aberto
        End Get
        Set(value As Boolean)
            _Aberto = value
        End Set
    End Property

    <DataMember()> Public Property Finalizado As Boolean
        Get
            Return _Finalizado
        End Get
        Set(value As Boolean)
            _Finalizado = value
        End Set
    End Property

    <DataMember()> Public Property ProximaJanela As Date
        Get
            Return _ProximaJanela
        End Get
        Set(value As Date)
            _ProximaJanela = value
        End Set
    End Property

    <DataMember()> Public Property Status As String
        Get
            Return _Status
        End Get
        Set(value As String)
            _Status = value
        End Set
    End Property

    <DataMember()> Public Property FusoHorario As Short
        Get
            Return _FusoHorario
        End Get
        Set(value As Short)
            _FusoHorario = value
        End Set
    End Property

    <DataMember()> Public Property DepositoValido As Boolean
        Get
            Return _DepositoValido
        End Get
        Set(value As Boolean)
            _DepositoValido = value
        End Set
    End Property

    <DataMember()> Public Property Cliente As Boolean
        Get
            Return _Cliente
        End Get
        Set(value As Boolean)
            _Cliente = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Time left until ProximaJanela shown as a clock time on today's date, e.g. 1 h 2 min 5 s
    ''' gives today 01:02:05. Negative parts move it before midnight into the previous day.
    ''' </summary>
    Public ReadOnly Property HorarioJanela As Date
        Get
            MontaHoraFaltante()

            Dim hJanela As Date = DiaLimpo()
            hJanela = hJanela.AddHours(_Hou)
            hJanela = hJanela.AddMinutes(_Min)
            hJanela = hJanela.AddSeconds(_Seg)

            Return hJanela

        End Get
    End Property

    ''' <summary>
    ''' Same remaining time as zero-padded "HH:mm:ss" text, e.g. 01:02:05; each read reruns
    ''' VerificaAberto.
    ''' </summary>
    Public ReadOnly Property hrJanela As String
        Get
            MontaHoraFaltante()
            Return $"{Format(_Hou, "00")}:{Format(_Min, "00")}:{Format(_Seg, "00")}"

        End Get
    End Property

    ''' <summary>
    ''' Members of the reply are resolved at run time. Under On Error Resume Next a missing member
    ''' or a failed conversion only skips that statement, so construction continues and the last
    ''' line still sets Cliente.
    ''' </summary>
    Public Sub New(pRetornoJson As Object)
        On Error Resume Next
        With pRetornoJson
            _FlagSucesso = .SUCCESS
            _Mensagem = .ERROR
            _Acessado = .ACESSADO
            ' Whole hours between local time and the server's ACESSADO, rounded away from zero when
            ' more than 10 minutes remain: 185 min gives 3, 178 gives 3, and -178 gives -3.
            _FusoHorario = (DateDiff(DateInterval.Minute, Now(), _Acessado) \ 60) + IIf((DateDiff(DateInterval.Minute, Now(), _Acessado) Mod 60) > 10, 1, IIf((DateDiff(DateInterval.Minute, Now(), _Acessado) Mod 60) < -10, -1, 0))
            ' Status "OK" lasts only until VerificaAberto overwrites it, which happens whenever
            ' hours are present.
            If (.Config IsNot Nothing) Then
                _DaysOff = FormataDayOFF(.CONFIG)
                _Status = "OK"
                DepositoValido = True
            End If
            _Feriados = MontaFeriados(.FERIADOS)
            If (.HORARIOS IsNot Nothing) Then
                ' Must be set before VerificaAberto, which does nothing without it, and only when
                ' the hours were built. FlagSucesso and FusoHorario, set above, are also read there.
                DepositoValido = True
                _Status = "OK"
                _Horarios = New agHorario(.HORARIOS)
                _HorariosValido = _Horarios IsNot Nothing
                VerificaAberto()
            End If
            _Cliente = True
        End With
    End Sub
    ''' <summary>
    ''' Remaining-time parts written by MontaHoraFaltante and read by HorarioJanela and hrJanela;
    ''' they are not data members, so they are not serialized.
    ''' </summary>
    Private _Seg As Short
    Private _Min As Short
    Private _Hou As Short
    ''' <summary>
    ''' Gates the schedule logic in VerificaAberto; it is not a data member, so both constructors
    ''' derive it from whether Horarios exists.
    ''' </summary>
    Private _HorariosValido As Boolean = False
    ''' <summary>
    ''' Copies the data members of a deserialized copy. The date comes from dtAcessado because
    ''' Acessado cannot be read. VerificaAberto is not run here, so Aberto, Finalizado and Status
    ''' stay as saved until HorarioJanela or hrJanela is read.
    ''' </summary>
    Public Sub New(Json As String)
        Dim x As agDeposito = Json.DeserializeClass(GetType(agDeposito))

        _Aberto = x.Aberto
        _Acessado = x.dtAcessado
        _DaysOff = x.DaysOff
        _Feriados = x.Feriados
        _Finalizado = x.Finalizado
        _FlagSucesso = x.FlagSucesso
        _Horarios = x.Horarios
        _Mensagem = x.Mensagem
        _ProximaJanela = x.ProximaJanela
        _Status = x.Status
        _FusoHorario = x.FusoHorario
        _HorariosValido = x.Horarios IsNot Nothing
        _DepositoValido = x.DepositoValido
        _Cliente = x.Cliente
    End Sub
    ''' <summary>
    ''' Declared without Overrides, so it hides Object.ToString only when called through an
    ''' agDeposito reference.
    ''' </summary>
    Public Function ToString() As Object
        Return Serializer(Me)
    End Function
End Class
