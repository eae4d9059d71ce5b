' Stand-in for the remote scheduling service, which can't be had here. It keeps bookings in
' memory and reads its depots and ports from Depositos.json beside it.
Imports System.ServiceModel
Imports belneNor.Infra.Common
Imports belneNor.Infra.Crypto
Imports belneNor.Infra.IO
Imports belneNor.Proxy.eTracking.WSAgenda

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class Servico
    Implements IAgendamento

    Private Const Falha As String = "Authentication Failed"
    Private ReadOnly Agendamentos As New List(Of agPreAgendamento)
    Private ReadOnly Dados As Dictionary(Of String, Object) = Json.DeserializeObject(System.IO.File.ReadAllText(My.Application.Info.DirectoryPath & "\Depositos.json"))

    ''' <summary>
    ''' Opens the service on Endereco with BasicHttpBinding.
    ''' </summary>
    Public Shared Function Abre(Endereco As String) As ServiceHost
        Dim Host As New ServiceHost(New Servico(), New Uri(Endereco))
        Host.AddServiceEndpoint(GetType(IAgendamento), New BasicHttpBinding() With {.MaxReceivedMessageSize = 1048576}, "")
        Host.Open()
        Return Host
    End Function

    ''' <summary>
    ''' The server's reply object that agDeposito reads member by member.
    ''' </summary>
    Public Class RetornoDeposito
        Public Property SUCCESS As Boolean
        Public Property [ERROR] As String
        Public Property ACESSADO As Date
        Public Property CONFIG As Dictionary(Of String, Object)
        Public Property FERIADOS As KeyValuePair(Of String, Object)()
        Public Property HORARIOS As Dictionary(Of String, Object)
    End Class

    Private Function Depositos() As IEnumerable(Of Dictionary(Of String, Object))
        Return CType(Dados("Depositos"), IEnumerable).Cast(Of Dictionary(Of String, Object))
    End Function

    Private Function Deposito(CNPJ As String) As Dictionary(Of String, Object)
        Return Depositos.FirstOrDefault(Function(d) d("CNPJ") = CNPJ)
    End Function

    Private Function Atende(Dep As Dictionary(Of String, Object), Armador As String) As Boolean
        Return CType(Dep("Armadores"), IEnumerable).Cast(Of Object).Contains(Armador)
    End Function

    Private Function Cadastra(pJson As String, obj As String) As StatusRetornoTrace
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Dim Agendamento As New agPreAgendamento(pJson)
        Agendamento.ID = Agendamentos.Count + 1
        Agendamento.Status = "AGENDADO"
        Agendamentos.Add(Agendamento)
        Return New StatusRetornoTrace(True, Agendamento.ToString)
    End Function

    Public Sub DoWork() Implements IAgendamento.DoWork
    End Sub

    Public Function CadastraAgendamentoEXP(Agendamento As String, obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraAgendamentoEXP
        Return Cadastra(Agendamento, obj)
    End Function

    Public Function CadastraAgendamentoIMP(Agendamento As String, obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraAgendamentoIMP
        Return Cadastra(Agendamento, obj)
    End Function

    Public Function CadastraPreAgendamentoIMP(preAgendamento As String, obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraPreAgendamentoIMP
        Return Cadastra(preAgendamento, obj)
    End Function

    ''' <summary>
    ''' Marks the stored bookings of the container as gone out.
    ''' </summary>
    Public Function CadastraContainerOUT(Container As String, obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraContainerOUT
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Dim Lista = Agendamentos.Where(Function(a) a.Container = Container).ToList
        Lista.ForEach(Sub(a) a.Status = "OUT")
        Return New StatusRetornoTrace(Lista.Count > 0, If(Lista.Count > 0, "Container registrado", "Container não agendado"))
    End Function

    Public Function BuscaAgendamentoSalvo(Container As String, CNPJTransportadora As String, obj As String) As StatusRetornoTrace Implements IAgendamento.BuscaAgendamentoSalvo
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Dim Agendamento = Agendamentos.LastOrDefault(Function(a) a.Container = Container AndAlso a.CNPJTransportadora = CNPJTransportadora)
        If Agendamento Is Nothing Then Return New StatusRetornoTrace(False, "Agendamento não encontrado")
        Return New StatusRetornoTrace(True, Agendamento.ToString)
    End Function

    Public Function ListaCPFMotorista(CNPJTransportadora As String, obj As String) As StatusRetornoTrace Implements IAgendamento.ListaCPFMotorista
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Return New StatusRetornoTrace(True, Json.Serializer(Agendamentos.Where(Function(a) a.CNPJTransportadora = CNPJTransportadora).Select(Function(a) a.Motorista_CPF).Distinct.ToList))
    End Function

    Public Function ListaAgendamentoTransp(CNPJTransportadora As String, obj As String) As StatusRetornoTrace Implements IAgendamento.ListaAgendamentoTransp
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Return New StatusRetornoTrace(True, Json.Serializer(Agendamentos.Where(Function(a) a.CNPJTransportadora = CNPJTransportadora).ToList))
    End Function

    Public Function BuscaStatusAgendamento(preAgendamento As String, obj As String) As StatusRetornoTrace Implements IAgendamento.BuscaStatusAgendamento
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Dim Container As String = New agPreAgendamento(preAgendamento).Container
        Dim Agendamento = Agendamentos.LastOrDefault(Function(a) a.Container = Container)
        If Agendamento Is Nothing Then Return New StatusRetornoTrace(False, "Agendamento não encontrado")
        Return New StatusRetornoTrace(True, Agendamento.Status)
    End Function

    Public Function BuscaMotorista(CPF As String, obj As String) As String Implements IAgendamento.BuscaMotorista
        If Not Criptografia.ValidaToken(obj) Then Return ""
        Dim Agendamento = Agendamentos.FirstOrDefault(Function(a) a.Motorista_CPF = CPF)
        Return If(Agendamento Is Nothing, "", Agendamento.Motorista_Nome)
    End Function

    Public Function BuscaFeriados(CNPJ As String, obj As String) As StatusRetornoTrace Implements IAgendamento.BuscaFeriados
        If Not Criptografia.ValidaToken(obj) Then Return New StatusRetornoTrace(False, Falha)
        Dim Dep = Deposito(CNPJ)
        If Dep Is Nothing Then Return New StatusRetornoTrace(False, "Depósito não encontrado")
        Return New StatusRetornoTrace(True, Json.Serializer(Dep("FERIADOS")))
    End Function

    Public Function VerificaDeposito(CNPJ As String, TRANSP As String, obj As String) As String Implements IAgendamento.VerificaDeposito
        If Not Criptografia.ValidaToken(obj) Then Return ""
        Dim Dep = Deposito(CNPJ)
        Dim Retorno As New RetornoDeposito With {.ACESSADO = Now, .ERROR = "Depósito não encontrado"}
        If Dep IsNot Nothing Then
            Retorno.SUCCESS = True
            Retorno.ERROR = ""
            Retorno.CONFIG = Dep("CONFIG")
            Retorno.FERIADOS = CType(Dep("FERIADOS"), Dictionary(Of String, Object)).ToArray
            Retorno.HORARIOS = Dep("HORARIOS")
        End If
        Return New agDeposito(Retorno).ToString
    End Function

    ''' <summary>
    ''' The depot's slots that no stored booking holds on that date.
    ''' </summary>
    Public Function BuscaFaixas(CNPJ As String, TRANSP As String, ARMADOR As String, Tipo As String, Data As String, obj As String) As String Implements IAgendamento.BuscaFaixas
        If Not Criptografia.ValidaToken(obj) Then Return ""
        Dim Faixa As New agFaixa With {.Mensagem = "Depósito não encontrado"}
        Dim Dep = Deposito(CNPJ)
        If Dep IsNot Nothing Then
            Faixa.FlagSucesso = True
            Faixa.Mensagem = ""
            Faixa.Faixas = New Dictionary(Of String, String)
            For Each Item In CType(Dep("Faixas"), Dictionary(Of String, Object))
                If Not Agendamentos.Any(Function(a) a.CNPJDeposito = CNPJ AndAlso a.DtAgendamento = Data AndAlso a.FaixaID = Val(Item.Key)) Then
                    Faixa.Faixas.Add(Item.Key, Item.Value)
                End If
            Next
        End If
        Return Json.Serializer(Faixa)
    End Function

    Public Function BuscaDepositos(Armador As String, Porto As String, obj As String) As String Implements IAgendamento.BuscaDepositos
        If Not Criptografia.ValidaToken(obj) Then Return ""
        Dim Lista As New agListDeposito With {.Depositos = Depositos.Where(Function(d) d("Porto") = Porto AndAlso Atende(d, Armador)).ToDictionary(Function(d) CStr(d("CNPJ")), Function(d) CStr(d("Nome")))}
        Return Json.Serializer(Lista)
    End Function

    Public Function BuscaPortos(Armador As String, obj As String) As String Implements IAgendamento.BuscaPortos
        If Not Criptografia.ValidaToken(obj) Then Return ""
        Return Json.Serializer(BuscaPortosCol(Armador, obj))
    End Function

    Public Function BuscaPortosCol(Armador As String, obj As String) As agListPorto Implements IAgendamento.BuscaPortosCol
        Dim Lista As New agListPorto
        If Not Criptografia.ValidaToken(obj) Then Return Lista
        Dim Portos As Dictionary(Of String, Object) = Dados("Portos")
        Lista.Portos = Depositos.Where(Function(d) Atende(d, Armador)).Select(Function(d) CStr(d("Porto"))).Distinct.ToDictionary(Function(p) p, Function(p) CStr(Portos(p)))
        Return Lista
    End Function

    Public Function DoWorkAsync() As Task Implements IAgendamento.DoWorkAsync
        Return Task.CompletedTask
    End Function
    Public Function CadastraAgendamentoEXPAsync(Agendamento As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraAgendamentoEXPAsync
        Return Task.FromResult(CadastraAgendamentoEXP(Agendamento, obj))
    End Function
    Public Function CadastraAgendamentoIMPAsync(Agendamento As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraAgendamentoIMPAsync
        Return Task.FromResult(CadastraAgendamentoIMP(Agendamento, obj))
    End Function
    Public Function CadastraPreAgendamentoIMPAsync(preAgendamento As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraPreAgendamentoIMPAsync
        Return Task.FromResult(CadastraPreAgendamentoIMP(preAgendamento, obj))
    End Function
    Public Function CadastraContainerOUTAsync(Container As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraContainerOUTAsync
        Return Task.FromResult(CadastraContainerOUT(Container, obj))
    End Function
    Public Function BuscaAgendamentoSalvoAsync(Container As String, CNPJTransportadora As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.BuscaAgendamentoSalvoAsync
        Return Task.FromResult(BuscaAgendamentoSalvo(Container, CNPJTransportadora, obj))
    End Function
    Public Function ListaCPFMotoristaAsync(CNPJTransportadora As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.ListaCPFMotoristaAsync
        Return Task.FromResult(ListaCPFMotorista(CNPJTransportadora, obj))
    End Function
    Public Function ListaAgendamentoTranspAsync(CNPJTransportadora As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.ListaAgendamentoTranspAsync
        Return Task.FromResult(ListaAgendamentoTransp(CNPJTransportadora, obj))
    End Function
    Public Function BuscaStatusAgendamentoAsync(preAgendamento As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.BuscaStatusAgendamentoAsync
        Return Task.FromResult(BuscaStatusAgendamento(preAgendamento, obj))
    End Function
    Public Function BuscaMotoristaAsync(CPF As String, obj As String) As Task(Of String) Implements IAgendamento.BuscaMotoristaAsync
        Return Task.FromResult(BuscaMotorista(CPF, obj))
    End Function
    Public Function BuscaFeriadosAsync(CNPJ As String, obj As String) As Task(Of StatusRetornoTrace) Implements IAgendamento.BuscaFeriadosAsync
        Return Task.FromResult(BuscaFeriados(CNPJ, obj))
    End Function
    Public Function VerificaDepositoAsync(CNPJ As String, TRANSP As String, obj As String) As Task(Of String) Implements IAgendamento.VerificaDepositoAsync
        Return Task.FromResult(VerificaDeposito(CNPJ, TRANSP, obj))
    End Function
    Public Function BuscaFaixasAsync(CNPJ As String, TRANSP As String, ARMADOR As String, Tipo As String, Data As String, obj As String) As Task(Of String) Implements IAgendamento.BuscaFaixasAsync
        Return Task.FromResult(BuscaFaixas(CNPJ, TRANSP, ARMADOR, Tipo, Data, obj))
    End Function
    Public Function BuscaDepositosAsync(Armador As String, Porto As String, obj As String) As Task(Of String) Implements IAgendamento.BuscaDepositosAsync
        Return Task.FromResult(BuscaDepositos(Armador, Porto, obj))
    End Function
    Public Function BuscaPortosAsync(Armador As String, obj As String) As Task(Of String) Implements IAgendamento.BuscaPortosAsync
        Return Task.FromResult(BuscaPortos(Armador, obj))
    End Function
    Public Function BuscaPortosColAsync(Armador As String, obj As String) As Task(Of agListPorto) Implements IAgendamento.BuscaPortosColAsync
        Return Task.FromResult(BuscaPortosCol(Armador, obj))
    End Function
End Class
