Imports belneNor.Infra.Common
Imports belneNor.Infra.IO
Imports belneNor.Proxy.eTracking
Imports ServicoAgenda

''' <summary>
''' Opens the stand-in scheduling service in the test process, on the address of the client
''' endpoint in App.config.
''' </summary>
Public Class ServicoFixture
    Implements IDisposable
    ''' <summary>
    ''' Host opened by Servico.Abre in the constructor and closed in Dispose. Through IClassFixture,
    ''' xUnit builds one fixture for the whole test class and disposes it after the class's last
    ''' test, so every test here talks to the same running host.
    ''' </summary>
    Public ReadOnly Host As ServiceModel.ServiceHost
    Public Sub New()
        ' The key is written under WEBSERVICE/Chave before Servico.Abre runs, so it is already
        ' stored when the host opens.
        Ini.GravaPropriedade("WEBSERVICE", "Chave", "chave-dos-testes")
        Host = Servico.Abre("http://127.0.0.1:48732/Agendamento")
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
    End Sub
End Class

''' <summary>
''' All tests share one host and whatever it stores. Each test therefore uses its own container
''' numbers and carrier codes (T1, T2), so one test's bookings do not turn up in another test's
''' lookups or counts.
''' </summary>
Public Class AgendaTests
    Implements IClassFixture(Of ServicoFixture)

    ''' <summary>
    ''' Depot CNPJ put into every booking built by Reserva; lookups for "000" are the unknown-depot
    ''' cases.
    ''' </summary>
    Private Const Deposito As String = "11222333000181"
    Private ReadOnly Agenda As New Agendamento()
    ''' <summary>
    ''' Built from a fresh Token for each test instance; TokenErrado_NaoChegaAoServico asserts that
    ''' ValidaToken accepts it.
    ''' </summary>
    Private ReadOnly TK As String = New Infra.Validacao.Token().TK

    ''' <summary>
    ''' The parameter is unused; it exists only so that xUnit creates the shared fixture and its
    ''' host.
    ''' </summary>
    Public Sub New(pFixture As ServicoFixture)
    End Sub

    ''' <summary>
    ''' Returns the JSON text of a booking for the fixed date 20/12/2026 and the shared depot. The
    ''' driver name is derived from the CPF, so CPF "555" gives "Motorista 555", which
    ''' Consultas_ComToken reads back.
    ''' </summary>
    Private Function Reserva(Container As String, Transp As String, CPF As String, Faixa As Integer) As String
        Return New agPreAgendamento With {.Container = Container, .CNPJTransportadora = Transp, .CNPJDeposito = Deposito,
            .Motorista_CPF = CPF, .Motorista_Nome = "Motorista " & CPF, .FaixaID = Faixa, .DtAgendamento = "20/12/2026"}.ToString
    End Function

    <Fact>
    Public Sub Cadastros_BuscaEStatus()
        Dim pIMP As StatusRetornoTrace = Agenda.CadastraAgendamentoIMP(Reserva("IMPU0000001", "T1", "111", 0))
        Dim pEXP As StatusRetornoTrace = Agenda.CadastraAgendamentoEXP(Reserva("EXPU0000002", "T1", "222", 0))
        Dim pPre As StatusRetornoTrace = Agenda.CadastraPreAgendamentoIMP(Reserva("PREU0000003", "T1", "333", 0))
        Assert.True(pIMP.FlagSucesso And pEXP.FlagSucesso And pPre.FlagSucesso)
        ' Mensagem carries the saved booking as JSON, and the import and export bookings must come
        ' back with different IDs.
        Assert.NotEqual(New agPreAgendamento(pIMP.Mensagem).ID, New agPreAgendamento(pEXP.Mensagem).ID)
        Dim pSalvo As StatusRetornoTrace = Agenda.BuscaAgendamentoSalvo("EXPU0000002", "T1")
        Assert.True(pSalvo.FlagSucesso)
        Assert.Equal("222", New agPreAgendamento(pSalvo.Mensagem).Motorista_CPF)
        ' The saved-booking lookup depends on the carrier too: the same container under carrier
        ' "OUTRA" is not found.
        Assert.False(Agenda.BuscaAgendamentoSalvo("EXPU0000002", "OUTRA").FlagSucesso)
        ' The status lookup needs only the container, so carrier and CPF are left empty.
        Assert.Equal("AGENDADO", Agenda.BuscaStatusAgendamento(Reserva("IMPU0000001", "", "", 0)).Mensagem)
        ' Registering the container as OUT changes its status from "AGENDADO" to "OUT"; an unknown
        ' container fails instead.
        Assert.True(Agenda.CadastraContainerOUT("IMPU0000001").FlagSucesso)
        Assert.Equal("OUT", Agenda.BuscaStatusAgendamento(Reserva("IMPU0000001", "", "", 0)).Mensagem)
        Assert.False(Agenda.CadastraContainerOUT("NADA0000000").FlagSucesso)
    End Sub

    <Fact>
    Public Sub Consultas_ComToken()
        ' Books slots 1 and 3 for carrier T2 on 20/12/2026, which sets up the slot query below.
        Agenda.CadastraAgendamentoIMP(Reserva("FAIU0000004", "T2", "444", 1))
        Agenda.CadastraAgendamentoIMP(Reserva("FAIU0000005", "T2", "555", 3))
        Dim pFaixa As agFaixa = Agenda.BuscaFaixas(Deposito, "T2", "MSC", "IMP", "20/12/2026", TK)
        Assert.True(pFaixa.FlagSucesso)
        ' With slots 1 and 3 taken on 20/12, only slot "2" is offered. On 21/12, which has no
        ' bookings, all 3 slots come back.
        Assert.Equal({"2"}, pFaixa.Faixas.Keys.ToArray)
        Assert.Equal(3, Agenda.BuscaFaixas(Deposito, "T2", "MSC", "IMP", "21/12/2026", TK).Faixas.Count)
        Assert.False(Agenda.BuscaFaixas("000", "T2", "MSC", "IMP", "20/12/2026", TK).FlagSucesso)
        Dim pCPFs As StatusRetornoTrace = Agenda.ListaCPFMotorista("T2", TK)
        ' Mensagem is a JSON array of the carrier's driver CPFs, expected in booking order.
        Assert.Equal({"444", "555"}, CType(Json.DeserializeObject(pCPFs.Mensagem), IEnumerable).Cast(Of String).ToArray)
        Dim pLista As StatusRetornoTrace = Agenda.ListaAgendamentoTransportadora("T2", TK)
        Assert.Equal(2, CType(Json.DeserializeObject(pLista.Mensagem), IEnumerable).Cast(Of Object).Count)
        Assert.Equal("Motorista 555", Agenda.BuscaNomeMotorista("555", TK))
    End Sub

    <Fact>
    Public Sub TokenErrado_NaoChegaAoServico()
        ' The token itself is valid, so every failure below comes only from passing "errado".
        Assert.True(Infra.Crypto.Criptografia.ValidaToken(TK))
        Dim pFaixa As agFaixa = Agenda.BuscaFaixas(Deposito, "T", "MSC", "IMP", "20/12/2026", "errado")
        Assert.False(pFaixa.FlagSucesso)
        Assert.Equal("Authentication Failed", pFaixa.Mensagem)
        Assert.Equal("Authentication Failed", Agenda.ListaCPFMotorista("T", "errado").Mensagem)
        Assert.Equal("Authentication Failed", Agenda.ListaAgendamentoTransportadora("T", "errado").Mensagem)
        ' Name lookup signals the bad token with an empty string, not a failure status.
        Assert.Equal("", Agenda.BuscaNomeMotorista("111", "errado"))
        ' Depot reports the same bad token with its own message, "Chave Inválida de Conexão!".
        Dim pDeposito As agDeposito = New Depot().VerificaDeposito(Deposito, "T", "errado")
        Assert.False(pDeposito.FlagSucesso)
        Assert.Equal("Chave Inválida de Conexão!", pDeposito.Mensagem)
    End Sub

    <Fact>
    Public Sub Depot_VerificaListaEConecta()
        Dim pDepot As New Depot()
        Dim pDeposito As agDeposito = pDepot.VerificaDeposito(Deposito, "T", TK)
        Assert.True(pDeposito.FlagSucesso)
        Assert.Equal(2, pDeposito.DaysOff)
        Assert.Equal("Natal", pDeposito.Feriados.Mes(12).Dias(25).Descricao)
        Assert.Equal("08:00", pDeposito.Horarios.hrInicioAM)
        Dim pDesconhecido As agDeposito = pDepot.VerificaDeposito("000", "T", TK)
        Assert.False(pDesconhecido.FlagSucesso)
        Assert.Equal("Depósito não encontrado", pDesconhecido.Mensagem)
        ' Depots are filtered by shipping line and port: MAERSK at BRSSZ returns the test depot,
        ' and at BRRIG returns none.
        Assert.Equal({Deposito}, pDepot.ListaDeposito("MAERSK", "BRSSZ").Depositos.Keys.ToArray)
        Assert.Empty(pDepot.ListaDeposito("MAERSK", "BRRIG").Depositos)
        ' Compares the whole key array, so the order of the ports matters, not just which ports
        ' are present.
        Assert.Equal({"BRSSZ", "BRRIG"}, pDepot.ListaPortos("MSC").Portos.Keys.ToArray)
        ' Carries no assertion; the test passes as long as the call does not throw.
        pDepot.IniciaConexao()
    End Sub

    <Fact>
    Public Sub Cliente_FeriadosEPortos()
        ' Calls the generated service client directly, without going through Agendamento.
        Dim pCliente As New WSAgenda.AgendamentoClient()
        Dim pFeriados As StatusRetornoTrace = pCliente.BuscaFeriados(Deposito, TK)
        Assert.True(pFeriados.FlagSucesso)
        ' Holidays arrive as a JSON object keyed by "dd/MM".
        Assert.Equal("Natal", Json.DeserializeObject(pFeriados.Mensagem)("25/12"))
        Dim pPortos As agListPorto = pCliente.BuscaPortosCol("MAERSK", TK)
        Assert.Equal("Santos", pPortos.Portos("BRSSZ"))
        Assert.Equal(1, pPortos.Portos.Count)
        ' A bad token gives a reply whose Portos is Nothing; no exception is thrown.
        Assert.Null(pCliente.BuscaPortosCol("MAERSK", "errado").Portos)
        pCliente.Close()
    End Sub
End Class

''' <summary>
''' Has no fixture, so this class opens no host of its own. The test expects the call to come back
''' as a failed status with a non-empty message rather than to throw.
''' </summary>
Public Class AgendaSemServicoTests
    <Fact>
    Public Sub ServicoFora_ViraStatusDeFalha()
        Dim pStatus As StatusRetornoTrace = New Agendamento().CadastraAgendamentoIMP("{}")
        Assert.False(pStatus.FlagSucesso)
        Assert.False(String.IsNullOrEmpty(pStatus.Mensagem))
    End Sub
End Class
