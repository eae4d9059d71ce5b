' AgendamentoClient is a proxy over ClientBase(Of IAgendamento): each member passes its arguments
' unchanged to the matching operation on MyBase.Channel and returns the reply, with no checks or
' conversions of its own. Each operation has a blocking form and an Async form returning a Task.
' Every operation except DoWork takes the token string obj last. The channel is created on first
' use and shared by all calls on one instance, and after Abort or Close the instance can't be
' reused, so callers create one client per call. Option Strict On rules out implicit narrowing and
' late binding, so each reply type must match the interface exactly.
Option Strict On
Option Explicit On

Imports belneNor.Infra.Common
Imports System.ServiceModel

Namespace WSAgenda
''' <summary>
''' DebuggerStepThrough makes the debugger step over these one-line forwarders; to inspect a call,
''' break in the calling wrapper instead.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class AgendamentoClient
    Inherits System.ServiceModel.ClientBase(Of [IAgendamento])
    Implements [IAgendamento]
    
    ''' <summary>
    ''' Uses the IAgendamento endpoint from the application configuration, and WCF throws here if
    ''' none or more than one is configured; Agendamento and Depot use only this constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Selects a named endpoint element from configuration, for when several endpoints exist for
    ''' the contract.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Takes binding and behavior from the named endpoint but sends requests to remoteAddress
    ''' instead of the configured address.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Builds the client without configuration, from the given binding and address.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Has no arguments or reply; Depot.IniciaConexao calls it as a plain round trip.
    ''' </summary>
    Public Sub DoWork() Implements IAgendamento.DoWork
        MyBase.Channel.DoWork
    End Sub
    
    ''' <summary>
    ''' Returns as soon as the request is started; the client must not be aborted until the Task
    ''' completes, or the call is cut off.
    ''' </summary>
    Public Function DoWorkAsync() As System.Threading.Tasks.Task Implements IAgendamento.DoWorkAsync
        Return MyBase.Channel.DoWorkAsync
    End Function
    
    ''' <summary>
    ''' Registration operations take the payload string and the token and return the service's
    ''' StatusRetornoTrace, which Agendamento passes to a StatusRetornoTrace constructor before
    ''' returning.
    ''' </summary>
    Public Function CadastraAgendamentoEXP(ByVal Agendamento As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraAgendamentoEXP
        Return MyBase.Channel.CadastraAgendamentoEXP(Agendamento, obj)
    End Function
    
    Public Function CadastraAgendamentoEXPAsync(ByVal Agendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraAgendamentoEXPAsync
        Return MyBase.Channel.CadastraAgendamentoEXPAsync(Agendamento, obj)
    End Function
    
    Public Function CadastraAgendamentoIMP(ByVal Agendamento As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraAgendamentoIMP
        Return MyBase.Channel.CadastraAgendamentoIMP(Agendamento, obj)
    End Function
    
    Public Function CadastraAgendamentoIMPAsync(ByVal Agendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraAgendamentoIMPAsync
        Return MyBase.Channel.CadastraAgendamentoIMPAsync(Agendamento, obj)
    End Function

    Public Function CadastraPreAgendamentoIMP(ByVal preAgendamento As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraPreAgendamentoIMP
        Return MyBase.Channel.CadastraPreAgendamentoIMP(preAgendamento, obj)
    End Function

    Public Function CadastraPreAgendamentoIMPAsync(ByVal preAgendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraPreAgendamentoIMPAsync
        Return MyBase.Channel.CadastraPreAgendamentoIMPAsync(preAgendamento, obj)
    End Function

    ''' <summary>
    ''' Container is sent unchanged; Agendamento.CadastraContainerOUT passes pContainer straight
    ''' through.
    ''' </summary>
    Public Function CadastraContainerOUT(ByVal Container As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.CadastraContainerOUT
        Return MyBase.Channel.CadastraContainerOUT(Container, obj)
    End Function
    
    Public Function CadastraContainerOUTAsync(ByVal Container As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.CadastraContainerOUTAsync
        Return MyBase.Channel.CadastraContainerOUTAsync(Container, obj)
    End Function
    
    ''' <summary>
    ''' Takes the container, the carrier's CNPJTransportadora and the token, in that order; because
    ''' both leading parameters are String, swapping them compiles without warning.
    ''' </summary>
    Public Function BuscaAgendamentoSalvo(ByVal Container As String, ByVal CNPJTransportadora As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.BuscaAgendamentoSalvo
        Return MyBase.Channel.BuscaAgendamentoSalvo(Container, CNPJTransportadora, obj)
    End Function
    
    Public Function BuscaAgendamentoSalvoAsync(ByVal Container As String, ByVal CNPJTransportadora As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.BuscaAgendamentoSalvoAsync
        Return MyBase.Channel.BuscaAgendamentoSalvoAsync(Container, CNPJTransportadora, obj)
    End Function
    
    ''' <summary>
    ''' Returns StatusRetornoTrace; Agendamento's wrapper runs Criptografia.ValidaToken on obj
    ''' before reaching this.
    ''' </summary>
    Public Function ListaCPFMotorista(ByVal CNPJTransportadora As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.ListaCPFMotorista
        Return MyBase.Channel.ListaCPFMotorista(CNPJTransportadora, obj)
    End Function
    
    Public Function ListaCPFMotoristaAsync(ByVal CNPJTransportadora As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.ListaCPFMotoristaAsync
        Return MyBase.Channel.ListaCPFMotoristaAsync(CNPJTransportadora, obj)
    End Function
    
    ''' <summary>
    ''' Named ListaAgendamentoTransp here; the Agendamento wrapper exposes it as
    ''' ListaAgendamentoTransportadora.
    ''' </summary>
    Public Function ListaAgendamentoTransp(ByVal CNPJTransportadora As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.ListaAgendamentoTransp
        Return MyBase.Channel.ListaAgendamentoTransp(CNPJTransportadora, obj)
    End Function
    
    Public Function ListaAgendamentoTranspAsync(ByVal CNPJTransportadora As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.ListaAgendamentoTranspAsync
        Return MyBase.Channel.ListaAgendamentoTranspAsync(CNPJTransportadora, obj)
    End Function
    
    ''' <summary>
    ''' Agendamento.BuscaStatusAgendamento sends Token.TK as obj, not a caller-supplied token.
    ''' </summary>
    Public Function BuscaStatusAgendamento(ByVal preAgendamento As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.BuscaStatusAgendamento
        Return MyBase.Channel.BuscaStatusAgendamento(preAgendamento, obj)
    End Function
    
    Public Function BuscaStatusAgendamentoAsync(ByVal preAgendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.BuscaStatusAgendamentoAsync
        Return MyBase.Channel.BuscaStatusAgendamentoAsync(preAgendamento, obj)
    End Function
    
    ''' <summary>
    ''' Returns a bare String rather than a StatusRetornoTrace, so there is no success flag;
    ''' BuscaNomeMotorista maps any failure to an empty string.
    ''' </summary>
    Public Function BuscaMotorista(ByVal CPF As String, ByVal obj As String) As String Implements IAgendamento.BuscaMotorista
        Return MyBase.Channel.BuscaMotorista(CPF, obj)
    End Function
    
    Public Function BuscaMotoristaAsync(ByVal CPF As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String) Implements IAgendamento.BuscaMotoristaAsync
        Return MyBase.Channel.BuscaMotoristaAsync(CPF, obj)
    End Function
    
    ''' <summary>
    ''' Takes a CNPJ and the token and returns the service's StatusRetornoTrace.
    ''' </summary>
    Public Function BuscaFeriados(ByVal CNPJ As String, ByVal obj As String) As StatusRetornoTrace Implements IAgendamento.BuscaFeriados
        Return MyBase.Channel.BuscaFeriados(CNPJ, obj)
    End Function
    
    Public Function BuscaFeriadosAsync(ByVal CNPJ As String, ByVal obj As String) As System.Threading.Tasks.Task(Of StatusRetornoTrace) Implements IAgendamento.BuscaFeriadosAsync
        Return MyBase.Channel.BuscaFeriadosAsync(CNPJ, obj)
    End Function
    
    ''' <summary>
    ''' Returns a String, which Depot.VerificaDeposito passes to the agDeposito constructor.
    ''' </summary>
    Public Function VerificaDeposito(ByVal CNPJ As String, ByVal TRANSP As String, ByVal obj As String) As String Implements IAgendamento.VerificaDeposito
        Return MyBase.Channel.VerificaDeposito(CNPJ, TRANSP, obj)
    End Function
    
    Public Function VerificaDepositoAsync(ByVal CNPJ As String, ByVal TRANSP As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String) Implements IAgendamento.VerificaDepositoAsync
        Return MyBase.Channel.VerificaDepositoAsync(CNPJ, TRANSP, obj)
    End Function
    
    ''' <summary>
    ''' Six String parameters in fixed order: CNPJ, TRANSP, ARMADOR, Tipo, Data, obj.
    ''' Agendamento.BuscaFaixas supplies Dep_CNPJ, Transp_CNPJ and Arm_CNPJ for the first three, and
    ''' a misordered argument compiles without warning.
    ''' </summary>
    Public Function BuscaFaixas(ByVal CNPJ As String, ByVal TRANSP As String, ByVal ARMADOR As String, ByVal Tipo As String, ByVal Data As String, ByVal obj As String) As String Implements IAgendamento.BuscaFaixas
        Return MyBase.Channel.BuscaFaixas(CNPJ, TRANSP, ARMADOR, Tipo, Data, obj)
    End Function
    
    Public Function BuscaFaixasAsync(ByVal CNPJ As String, ByVal TRANSP As String, ByVal ARMADOR As String, ByVal Tipo As String, ByVal Data As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String) Implements IAgendamento.BuscaFaixasAsync
        Return MyBase.Channel.BuscaFaixasAsync(CNPJ, TRANSP, ARMADOR, Tipo, Data, obj)
    End Function
    
    ''' <summary>
    ''' String reply, which Depot.ListaDeposito hands to the agListDeposito constructor.
    ''' </summary>
    Public Function BuscaDepositos(ByVal Armador As String, ByVal Porto As String, ByVal obj As String) As String Implements IAgendamento.BuscaDepositos
        Return MyBase.Channel.BuscaDepositos(Armador, Porto, obj)
    End Function
    
    Public Function BuscaDepositosAsync(ByVal Armador As String, ByVal Porto As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String) Implements IAgendamento.BuscaDepositosAsync
        Return MyBase.Channel.BuscaDepositosAsync(Armador, Porto, obj)
    End Function
    
    ''' <summary>
    ''' String reply, which Depot.ListaPortos deserializes with JsonNT.DeserializeClass into
    ''' agListPorto.
    ''' </summary>
    Public Function BuscaPortos(ByVal Armador As String, ByVal obj As String) As String Implements IAgendamento.BuscaPortos
        Return MyBase.Channel.BuscaPortos(Armador, obj)
    End Function
    
    Public Function BuscaPortosAsync(ByVal Armador As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String) Implements IAgendamento.BuscaPortosAsync
        Return MyBase.Channel.BuscaPortosAsync(Armador, obj)
    End Function
    
    ''' <summary>
    ''' Returns agListPorto from the service directly, without the string-and-deserialize step that
    ''' BuscaPortos needs.
    ''' </summary>
    Public Function BuscaPortosCol(ByVal Armador As String, ByVal obj As String) As agListPorto Implements IAgendamento.BuscaPortosCol
        Return MyBase.Channel.BuscaPortosCol(Armador, obj)
    End Function
    
    ''' <summary>
    ''' Async counterparts such as this one forward in the same way, and the Task's result has the
    ''' same type the blocking form returns.
    ''' </summary>
    Public Function BuscaPortosColAsync(ByVal Armador As String, ByVal obj As String) As System.Threading.Tasks.Task(Of agListPorto) Implements IAgendamento.BuscaPortosColAsync
        Return MyBase.Channel.BuscaPortosColAsync(Armador, obj)
    End Function
End Class
End Namespace
