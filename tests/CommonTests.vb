Imports belneNor.Infra.Common
Imports belneNor.Infra.Common.Android
Imports belneNor.Infra.IO
Imports ServicoAgenda

Public Class DepositoTests
    ''' <summary>
    ''' Clock time pMinutes from now, as "HH:mm". Seconds are dropped, and times past midnight wrap:
    ''' at 23:50, Hora(20) gives "00:10".
    ''' </summary>
    Private Function Hora(pMinutos As Integer) As String
        Return Format(Now.AddMinutes(pMinutos), "HH:mm")
    End Function

    ''' <summary>
    ''' A depot from a server reply whose windows are given in minutes from now.
    ''' </summary>
    Private Function Deposito(pInicioAM As Integer, pFimAM As Integer, pInicioPM As Integer, pFimPM As Integer) As agDeposito
        ' The Saturday AM keys reuse the weekday AM window. The unknown key "OUTRA" checks that
        ' extra entries are tolerated.
        Dim pHorarios As New Dictionary(Of String, Object) From {
            {"CONF_AG_HR_INIC_AM", Hora(pInicioAM)}, {"CONF_AG_HR_FIM_AM", Hora(pFimAM)},
            {"CONF_AG_HR_INIC_PM", Hora(pInicioPM)}, {"CONF_AG_HR_FIM_PM", Hora(pFimPM)},
            {"CONF_AG_SAB_INIC_AM", Hora(pInicioAM)}, {"CONF_AG_SAB_FIM_AM", Hora(pFimAM)}, {"OUTRA", "1"}}
        ' ACESSADO equals the local clock, so FusoHorario comes out as 0. Listing today's "dd/MM"
        ' among the holidays makes FeriadoHoje true.
        Return New agDeposito(New Servico.RetornoDeposito With {
            .SUCCESS = True, .ERROR = "", .ACESSADO = Now,
            .CONFIG = New Dictionary(Of String, Object) From {{"CONF_OFFSET_DIAS_AG", "2"}},
            .FERIADOS = {New KeyValuePair(Of String, Object)(Format(Today, "dd/MM"), "Hoje"), New KeyValuePair(Of String, Object)("25/12", "Natal")},
            .HORARIOS = pHorarios})
    End Function

    Private ReadOnly Property Dia As DayOfWeek
        Get
            ' Read from the local clock, so the expected window states depend on the day the tests
            ' run.
            Return Now.DayOfWeek
        End Get
    End Property

    Private ReadOnly Property ForaDaMeiaNoite As Boolean
        Get
            ' True from 00:10 until 23:48 (23.8 hours). Outside that range the window tests return
            ' early.
            Return Now.TimeOfDay > TimeSpan.FromMinutes(10) AndAlso Now.TimeOfDay < TimeSpan.FromHours(23.8)
        End Get
    End Property

    <Fact>
    Public Sub RespostaDoServidor_DaFusoFolgaFeriadosEHorarios()
        Dim pDeposito As agDeposito = Deposito(-60, -30, 30, 60)
        Assert.True(pDeposito.FlagSucesso)
        Assert.True(pDeposito.DepositoValido)
        ' Offset 0 because ACESSADO is taken from the same clock as Now.
        Assert.Equal(0, pDeposito.FusoHorario)
        Assert.Equal(2, pDeposito.DaysOff)
        Assert.True(pDeposito.FeriadoHoje)
        Assert.Equal("Natal", pDeposito.Feriados.Mes(12).Dias(25).Descricao)
        Assert.Equal(Hora(-60), pDeposito.Horarios.hrInicioAM)
        ' InicioPM is today's date plus the "HH:mm" string from the reply.
        Assert.Equal(Today.Add(TimeSpan.Parse(Hora(30))), pDeposito.Horarios.InicioPM)
    End Sub

    <Fact>
    Public Sub JanelasDoDia()
        If Not ForaDaMeiaNoite Then Return
        ' Each tuple holds the depot, the expected Aberto, the expected Finalizado and the
        ' expected Status.
        Dim pCasos As New List(Of Tuple(Of agDeposito, Boolean, Boolean, String))
        If Dia = DayOfWeek.Sunday Then
            ' On Sunday the status is "Domingo": the depot is closed and finished even while a
            ' window covers the current time.
            pCasos.Add(Tuple.Create(Deposito(-5, 5, 10, 20), False, True, "Domingo"))
        ElseIf Dia = DayOfWeek.Saturday Then
            pCasos.Add(Tuple.Create(Deposito(5, 10, 15, 20), False, False, "Expediente não Inicializado"))
            pCasos.Add(Tuple.Create(Deposito(-5, 5, 10, 20), True, False, "Agendamento disponível"))
            ' On Saturday only the AM window counts. The PM window from -2 to +20 still covers the
            ' current time, yet the depot is expected finished.
            pCasos.Add(Tuple.Create(Deposito(-10, -5, -2, 20), False, True, "Expediente já finalizado"))
        Else
            pCasos.Add(Tuple.Create(Deposito(5, 10, 15, 20), False, False, "Expediente não Inicializado"))
            pCasos.Add(Tuple.Create(Deposito(-5, 5, 10, 20), True, False, "Agendamento disponível"))
            ' On weekdays, after the AM window ends (-5) and before the PM window starts (+5), the
            ' status is "Agendamento Interrompido" and the depot is neither open nor finished.
            pCasos.Add(Tuple.Create(Deposito(-10, -5, 5, 20), False, False, "Agendamento Interrompido"))
            pCasos.Add(Tuple.Create(Deposito(-20, -10, -5, 5), True, False, "Agendamento disponível"))
            pCasos.Add(Tuple.Create(Deposito(-20, -15, -10, -5), False, True, "Expediente já finalizado"))
        End If
        For Each pCaso In pCasos
            Assert.Equal(pCaso.Item4, pCaso.Item1.Status)
            Assert.Equal(pCaso.Item2, pCaso.Item1.Aberto)
            Assert.Equal(pCaso.Item3, pCaso.Item1.Finalizado)
        Next
    End Sub

    <Fact>
    Public Sub TempoAteAJanela()
        If Not ForaDaMeiaNoite OrElse Dia = DayOfWeek.Sunday Then Return
        ' Inside the AM window, which ends at +3, the next boundary is that end. Because "HH:mm"
        ' drops the seconds, the end lies 2 to 3 minutes away, hence the range 1.9 to 3.1.
        Dim pDeposito As agDeposito = Deposito(-5, 3, 10, 20)
        Dim pFalta As TimeSpan = pDeposito.ProximaJanela - Now
        Assert.InRange(pFalta.TotalMinutes, 1.9, 3.1)
        ' hrJanela is the remaining time as text, starting "00:0" for under ten minutes.
        Assert.StartsWith("00:0", pDeposito.hrJanela)
        ' HorarioJanela puts the remaining time onto today's date as a time of day.
        Assert.InRange((pDeposito.HorarioJanela - Today).TotalMinutes, 1.9, 3.1)
    End Sub

    <Fact>
    Public Sub TempoAteAJanela_HorasVoltamEm24()
        ' Round-trips through JSON with ProximaJanela 26 hours ahead. The hours wrap at 24, so
        ' hrJanela starts "01" or "02" and HorarioJanela stays on today's date.
        Dim pDeposito As New agDeposito(CStr(New agDeposito() With {.FlagSucesso = True, .ProximaJanela = Now.AddHours(26)}.ToString))
        Assert.Matches("^0[12]:", pDeposito.hrJanela)
        Assert.Equal(Today, pDeposito.HorarioJanela.Date)
    End Sub

    <Fact>
    Public Sub RespostaComFalha_FicaFinalizadaComAMensagem()
        ' On a failed reply, Status is the ERROR text, and the depot is closed and finished.
        Dim pDeposito As New agDeposito(New Servico.RetornoDeposito With {.SUCCESS = False, .ERROR = "Depósito não encontrado", .ACESSADO = Now})
        Assert.False(pDeposito.DepositoValido)
        Assert.False(pDeposito.FeriadoHoje)
        Assert.NotNull(pDeposito.hrJanela)
        Assert.Equal("Depósito não encontrado", pDeposito.Status)
        Assert.False(pDeposito.Aberto)
        Assert.True(pDeposito.Finalizado)
        ' A reply without HORARIOS leaves no hours to read.
        Assert.NotNull(New agDeposito(New With {.SUCCESS = True, .ERROR = "", .ACESSADO = Now}).hrJanela)
    End Sub

    <Fact>
    Public Sub FolgaVIP_EValorRuim()
        ' Only the VIP import offset key is given, with the value "3x"; DaysOff reads the leading
        ' 3. ACESSADO three hours ahead gives FusoHorario 3.
        Dim pResposta As New Servico.RetornoDeposito With {.SUCCESS = True, .ACESSADO = Now.AddHours(3),
            .CONFIG = New Dictionary(Of String, Object) From {{"CONF_OFFSET_DIAS_AG_IMP_VIP", "3x"}}}
        Dim pDeposito As New agDeposito(pResposta)
        Assert.Equal(3, pDeposito.DaysOff)
        Assert.Equal(3, pDeposito.FusoHorario)
        ' Worked example: -178 minutes is about -2.97 hours, which is expected as an offset of -3.
        Assert.Equal(-3, New agDeposito(New Servico.RetornoDeposito With {.SUCCESS = True, .ACESSADO = Now.AddMinutes(-178)}).FusoHorario)
        pResposta.CONFIG = New Dictionary(Of String, Object) From {{"CONF_OFFSET_DIAS_AG", "x"}}
        ' A value with no leading digits, "x", gives DaysOff 0.
        Assert.Equal(0, New agDeposito(pResposta).DaysOff)
    End Sub

    <Fact>
    Public Sub Json_IdaEVolta()
        Dim pDeposito As agDeposito = Deposito(-60, -30, 30, 60)
        ' ToString yields JSON, and the string constructor restores the days off, holidays, hours,
        ' access time and status.
        Dim pCopia As New agDeposito(CStr(pDeposito.ToString))
        Assert.True(pCopia.FlagSucesso)
        Assert.Equal(2, pCopia.DaysOff)
        Assert.True(pCopia.FeriadoHoje)
        Assert.Equal(Hora(30), pCopia.Horarios.hrInicioPM)
        Assert.Equal(pDeposito.dtAcessado, pCopia.dtAcessado)
        Assert.Equal(pDeposito.Status, pCopia.Status)
    End Sub

    <Fact>
    Public Sub Horario_EFeriado()
        ' "08:30" becomes today plus 8.5 hours, and "11" becomes 11:00. The missing PM end
        ' defaults to today at midnight, and the unknown key "X" is ignored.
        Dim pHorario As New agHorario(New Dictionary(Of String, Object) From {{"CONF_AG_HR_INIC_AM", "08:30"}, {"CONF_AG_SAB_FIM_AM", "11"}, {"X", "1"}})
        Assert.Equal(Today.AddHours(8.5), pHorario.InicioAM)
        Assert.Equal(Today.AddHours(11), pHorario.TerminoSab)
        Assert.Equal(Today, pHorario.TerminoPM)
        ' The data-contract round trip must keep the hour strings: hrInicioAM reads "08:30" after
        ' deserialising.
        Dim pSerializador As New Runtime.Serialization.DataContractSerializer(GetType(agDeposito))
        Using pFluxo As New IO.MemoryStream()
            pSerializador.WriteObject(pFluxo, New agDeposito() With {.Horarios = pHorario})
            pFluxo.Position = 0
            Assert.Equal("08:30", CType(pSerializador.ReadObject(pFluxo), agDeposito).Horarios.hrInicioAM)
        End Using
        ' A new calendar starts with no holidays. Mes and Dias are indexed by month number and day
        ' number.
        Dim pFeriado As New agFeriado()
        Assert.False(pFeriado.FeriadoHoje())
        pFeriado.Mes(Today.Month).Dias(Today.Day).Feriado = True
        Assert.True(pFeriado.FeriadoHoje())
    End Sub
End Class

Public Class RegistrosTests
    <Fact>
    Public Sub Motorista_JsonELinha()
        ' ID "7x" is read as 7. Ativo is true for "T" but not for lowercase "t".
        Dim pMotorista As New agMotorista(New Dictionary(Of String, Object) From {{"Nome", "Ana"}, {"CPF", "123"}, {"Ativo", "T"}, {"ID", "7x"}})
        Assert.Equal({"Ana", "123"}, {pMotorista.Nome, pMotorista.CPF})
        Assert.True(pMotorista.Ativo)
        Assert.Equal(7, pMotorista.ID)
        Dim pCopia As New agMotorista(pMotorista.ToString())
        Assert.Equal("Ana", pCopia.Nome)
        Assert.True(pCopia.Ativo)
        Assert.False(New agMotorista(New Dictionary(Of String, Object) From {{"Ativo", "t"}}).Ativo)
    End Sub

    <Fact>
    Public Sub PreAgendamento_JsonLinhaImportadorECompleto()
        ' A blank importer (" ") in the JSON becomes "TO ORDER", and this JSON record counts as
        ' both Completo and Previa.
        Dim pAgendamento As New agPreAgendamento("{""Container"":""ABCU1234567"",""Importador"":"" "",""FaixaID"":15,""Status"":""OK""}")
        Assert.Equal("ABCU1234567", pAgendamento.Container)
        Assert.Equal("TO ORDER", pAgendamento.Importador)
        Assert.True(pAgendamento.Completo)
        Assert.True(pAgendamento.Previa)
        ' A database row uses column names. Its empty importer stays "", HR_ID as DBNull leaves it
        ' not Completo, AGIMP_ID becomes ID and AG_ID becomes IDAGE.
        Dim pLinha As New agPreAgendamento(New Dictionary(Of String, Object) From {
            {"AG_CONTAINER", "XYZU7654321"}, {"AG_IMPORTADOR_NOME", ""}, {"HR_ID", DBNull.Value}, {"AGIMP_ID", "12"}, {"AG_ID", "5"}, {"AG_STATUS", "AGENDADO"}})
        Assert.Equal("XYZU7654321", pLinha.Container)
        Assert.Equal("", pLinha.Importador)
        Assert.False(pLinha.Completo)
        Assert.Equal(12, pLinha.ID)
        Assert.Equal(5, pLinha.IDAGE)
        Dim pCopia As New agPreAgendamento(CStr(pLinha.ToString))
        Assert.Equal("XYZU7654321", pCopia.Container)
        Assert.Equal("AGENDADO", pCopia.Status)
    End Sub

    <Fact>
    Public Sub PreAgendamentoTMS_JsonELinha()
        ' Maps the row columns nrCNPJ, nrChave and AG_PLACA to APPUSER, APPKEY and Placa.
        ' Malformed JSON text throws.
        Dim pLinha As New agPreAgendamentoTMS(New Dictionary(Of String, Object) From {{"AG_ID", 9}, {"nrCNPJ", "111"}, {"nrChave", "K"}, {"AG_PLACA", "ABC1D23"}})
        Assert.Equal({"111", "K", "ABC1D23"}, {pLinha.APPUSER, pLinha.APPKEY, pLinha.Placa})
        Assert.Equal(9, pLinha.ID)
        Dim pCopia As New agPreAgendamentoTMS(pLinha.ToString())
        Assert.Equal({"111", "K", "ABC1D23"}, {pCopia.APPUSER, pCopia.APPKEY, pCopia.Placa})
        Assert.ThrowsAny(Of Exception)(Function() New agPreAgendamentoTMS("{ruim"))
    End Sub

    <Fact>
    Public Sub StatusRetornoTrace_CopiaTraceEJson()
        ' Building from another object copies FlagSucesso and Mensagem; building from Nothing
        ' gives a failed status.
        Dim pStatus As New StatusRetornoTrace(New agFaixa With {.FlagSucesso = True, .Mensagem = "ok"})
        Assert.True(pStatus.FlagSucesso)
        Assert.Equal("ok", pStatus.Mensagem)
        Dim pNada As New StatusRetornoTrace(CObj(Nothing))
        Assert.False(pNada.FlagSucesso)
        ' Each added trace is appended after a vbCrLf, so the text begins with a line break.
        pStatus.AdicionaTrace("A")
        pStatus.AdicionaTrace("B")
        Assert.Equal(vbCrLf & "A" & vbCrLf & "B", pStatus.StackTrace)
        Dim pCopia As StatusRetornoTrace = Json.DeserializeClass(pStatus.ToString(), GetType(StatusRetornoTrace))
        Assert.Equal(pStatus.StackTrace, pCopia.StackTrace)
        ' With the three-argument constructor, the third argument becomes StackTrace as given.
        Assert.Equal("p", New StatusRetornoTrace(False, "m", "p").StackTrace)
    End Sub

    <Fact>
    Public Sub CamposConexao_OrdemDosParametros()
        ' Arguments go in the order server, password, database, user.
        Dim pConexao As New CamposConexao("servidor", "senha", "banco", "usuario")
        Assert.Equal({"servidor", "senha", "banco", "usuario"}, {pConexao.Servidor, pConexao.Senha, pConexao.Database, pConexao.Usuario})
    End Sub

    <Fact>
    Public Sub Notify_RespostaEParametro()
        ' A result with message_id counts as success and one with error as failure. A successful
        ' result still reports error as "".
        Dim pRetorno As RetornoNotify = Json.DeserializeClass("{""multicast_id"":5,""success"":1,""failure"":1,""results"":[{""message_id"":""m1""},{""error"":""InvalidRegistration""}]}", GetType(RetornoNotify))
        Assert.Equal(5, pRetorno.multicast_id)
        Assert.True(pRetorno.results(0).FlagSucesso)
        Assert.False(pRetorno.results(1).FlagSucesso)
        Assert.Equal("", pRetorno.results(0).error)
        ' An empty error with no message_id is not a success, so success depends on message_id
        ' rather than on a blank error.
        Assert.False(New ResltadoNotify With {.error = ""}.FlagSucesso)
        Dim pParametro As New ParametroNotify With {.Titulo = "T", .ListaID = {New IDNotify With {.CPF = "1", .Chave = 2}}, .ListaToken = {"tk"}}
        ' The serialised text keeps the property names Titulo and CPF as declared, and includes
        ' the token list.
        Dim pTexto As String = JsonNT.Serializer(pParametro)
        Assert.Contains("""Titulo"":""T""", pTexto)
        Assert.Contains("""CPF"":""1""", pTexto)
        Assert.Contains("""tk""", pTexto)
    End Sub
End Class
