' Declares the WCF service contract for the WSAgenda service. Each remote operation appears twice:
' once as a blocking method and once as a Task-returning method ending in Async. Both members of a
' pair carry the same Action and ReplyAction, so the runtime treats them as one wire operation. A
' channel built on this interface sends a request whose Action header selects the server
' operation, then waits for the matching reply. Inputs travel as strings, usually ending with one
' named obj, and results come back as StatusRetornoTrace, String or agListPorto. Option Strict Off
' permits implicit narrowing conversions and late binding throughout the file.
Option Strict Off
Option Explicit On

Imports belneNor.Infra.Common

Namespace WSAgenda
    ''' <summary>
    ''' ConfigurationName links this contract to endpoint entries in the application configuration.
    ''' An endpoint must name WSAgenda.IAgendamento as its contract, or a client built from
    ''' configuration will not find it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WSAgenda.IAgendamento")>  _
    Public Interface IAgendamento
        
        ''' <summary>
        ''' DoWork takes no arguments and returns nothing, yet it is not marked IsOneWay. The call
        ''' is therefore still request-reply: the caller waits for the DoWorkResponse message or for
        ''' a timeout or fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/DoWork", ReplyAction:="http://tempuri.org/IAgendamento/DoWorkResponse")>  _
        Sub DoWork()
        
        ''' <summary>
        ''' WCF pairs this Task-returning method with DoWork through the Async suffix. The two must
        ''' keep identical Action and ReplyAction values, otherwise contract validation fails when
        ''' the channel is created.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/DoWork", ReplyAction:="http://tempuri.org/IAgendamento/DoWorkResponse")>  _
        Function DoWorkAsync() As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Parameter names become element names in the request body. Renaming Agendamento or obj
        ''' changes the message, and the server would no longer bind those values. The reply is
        ''' deserialized into StatusRetornoTrace, so that type's data contract must match what the
        ''' server returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraAgendamentoEXP", ReplyAction:="http://tempuri.org/IAgendamento/CadastraAgendamentoEXPResponse")>  _
        Function CadastraAgendamentoEXP(ByVal Agendamento As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        ''' <summary>
        ''' Awaiting this task yields the same StatusRetornoTrace that CadastraAgendamentoEXP
        ''' returns, without holding the calling thread while the reply is pending.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraAgendamentoEXP", ReplyAction:="http://tempuri.org/IAgendamento/CadastraAgendamentoEXPResponse")>  _
        Function CadastraAgendamentoEXPAsync(ByVal Agendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' Has the same signature as the EXP pair, but a distinct Action routes the request to a
        ''' different server operation. Copying a contract line between the two must also update the
        ''' Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraAgendamentoIMP", ReplyAction:="http://tempuri.org/IAgendamento/CadastraAgendamentoIMPResponse")>  _
        Function CadastraAgendamentoIMP(ByVal Agendamento As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraAgendamentoIMP", ReplyAction:="http://tempuri.org/IAgendamento/CadastraAgendamentoIMPResponse")>  _
        Function CadastraAgendamentoIMPAsync(ByVal Agendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' The first parameter is named preAgendamento rather than Agendamento, and that exact name
        ''' appears on the wire.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraPreAgendamentoIMP", ReplyAction:="http://tempuri.org/IAgendamento/CadastraPreAgendamentoIMPResponse")>  _
        Function CadastraPreAgendamentoIMP(ByVal preAgendamento As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraPreAgendamentoIMP", ReplyAction:="http://tempuri.org/IAgendamento/CadastraPreAgendamentoIMPResponse")>  _
        Function CadastraPreAgendamentoIMPAsync(ByVal preAgendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' Follows the common two-string pattern; only the Action and the Container element name
        ''' set it apart from the other registration calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraContainerOUT", ReplyAction:="http://tempuri.org/IAgendamento/CadastraContainerOUTResponse")>  _
        Function CadastraContainerOUT(ByVal Container As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/CadastraContainerOUT", ReplyAction:="http://tempuri.org/IAgendamento/CadastraContainerOUTResponse")>  _
        Function CadastraContainerOUTAsync(ByVal Container As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' Three strings form this request. Callers passing positional arguments must supply
        ''' Container first, then CNPJTransportadora, then obj.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaAgendamentoSalvo", ReplyAction:="http://tempuri.org/IAgendamento/BuscaAgendamentoSalvoResponse")>  _
        Function BuscaAgendamentoSalvo(ByVal Container As String, ByVal CNPJTransportadora As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaAgendamentoSalvo", ReplyAction:="http://tempuri.org/IAgendamento/BuscaAgendamentoSalvoResponse")>  _
        Function BuscaAgendamentoSalvoAsync(ByVal Container As String, ByVal CNPJTransportadora As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' ListaCPFMotorista and ListaAgendamentoTransp take identical parameters. Only their
        ''' Action values tell the server which operation to run.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/ListaCPFMotorista", ReplyAction:="http://tempuri.org/IAgendamento/ListaCPFMotoristaResponse")>  _
        Function ListaCPFMotorista(ByVal CNPJTransportadora As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/ListaCPFMotorista", ReplyAction:="http://tempuri.org/IAgendamento/ListaCPFMotoristaResponse")>  _
        Function ListaCPFMotoristaAsync(ByVal CNPJTransportadora As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/ListaAgendamentoTransp", ReplyAction:="http://tempuri.org/IAgendamento/ListaAgendamentoTranspResponse")>  _
        Function ListaAgendamentoTransp(ByVal CNPJTransportadora As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/ListaAgendamentoTransp", ReplyAction:="http://tempuri.org/IAgendamento/ListaAgendamentoTranspResponse")>  _
        Function ListaAgendamentoTranspAsync(ByVal CNPJTransportadora As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' Reuses the preAgendamento element name from CadastraPreAgendamentoIMP, so the server
        ''' binds the same named value for both operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaStatusAgendamento", ReplyAction:="http://tempuri.org/IAgendamento/BuscaStatusAgendamentoResponse")>  _
        Function BuscaStatusAgendamento(ByVal preAgendamento As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaStatusAgendamento", ReplyAction:="http://tempuri.org/IAgendamento/BuscaStatusAgendamentoResponse")>  _
        Function BuscaStatusAgendamentoAsync(ByVal preAgendamento As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' Unlike the status-returning operations, this returns a plain String. No object is
        ''' deserialized, and any structure in the reply is left for the caller to parse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaMotorista", ReplyAction:="http://tempuri.org/IAgendamento/BuscaMotoristaResponse")>  _
        Function BuscaMotorista(ByVal CPF As String, ByVal obj As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaMotorista", ReplyAction:="http://tempuri.org/IAgendamento/BuscaMotoristaResponse")>  _
        Function BuscaMotoristaAsync(ByVal CPF As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaFeriados", ReplyAction:="http://tempuri.org/IAgendamento/BuscaFeriadosResponse")>  _
        Function BuscaFeriados(ByVal CNPJ As String, ByVal obj As String) As belneNor.Infra.Common.StatusRetornoTrace
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaFeriados", ReplyAction:="http://tempuri.org/IAgendamento/BuscaFeriadosResponse")>  _
        Function BuscaFeriadosAsync(ByVal CNPJ As String, ByVal obj As String) As System.Threading.Tasks.Task(Of belneNor.Infra.Common.StatusRetornoTrace)
        
        ''' <summary>
        ''' Also returns a raw String, taking CNPJ and TRANSP ahead of obj in that order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/VerificaDeposito", ReplyAction:="http://tempuri.org/IAgendamento/VerificaDepositoResponse")>  _
        Function VerificaDeposito(ByVal CNPJ As String, ByVal TRANSP As String, ByVal obj As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/VerificaDeposito", ReplyAction:="http://tempuri.org/IAgendamento/VerificaDepositoResponse")>  _
        Function VerificaDepositoAsync(ByVal CNPJ As String, ByVal TRANSP As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' All six inputs, Data included, are strings, so this contract performs no date
        ''' conversion. Whatever text the caller builds reaches the server unchanged, and parameter
        ''' order matters for positional calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaFaixas", ReplyAction:="http://tempuri.org/IAgendamento/BuscaFaixasResponse")>  _
        Function BuscaFaixas(ByVal CNPJ As String, ByVal TRANSP As String, ByVal ARMADOR As String, ByVal Tipo As String, ByVal Data As String, ByVal obj As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaFaixas", ReplyAction:="http://tempuri.org/IAgendamento/BuscaFaixasResponse")>  _
        Function BuscaFaixasAsync(ByVal CNPJ As String, ByVal TRANSP As String, ByVal ARMADOR As String, ByVal Tipo As String, ByVal Data As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Armador comes before Porto, and both are element names in the request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaDepositos", ReplyAction:="http://tempuri.org/IAgendamento/BuscaDepositosResponse")>  _
        Function BuscaDepositos(ByVal Armador As String, ByVal Porto As String, ByVal obj As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaDepositos", ReplyAction:="http://tempuri.org/IAgendamento/BuscaDepositosResponse")>  _
        Function BuscaDepositosAsync(ByVal Armador As String, ByVal Porto As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Shares its inputs with BuscaPortosCol but has a separate Action. This variant returns a
        ''' String, while the Col variant returns a deserialized agListPorto.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaPortos", ReplyAction:="http://tempuri.org/IAgendamento/BuscaPortosResponse")>  _
        Function BuscaPortos(ByVal Armador As String, ByVal obj As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaPortos", ReplyAction:="http://tempuri.org/IAgendamento/BuscaPortosResponse")>  _
        Function BuscaPortosAsync(ByVal Armador As String, ByVal obj As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The reply body is deserialized into agListPorto, so that type must stay compatible with
        ''' what the server sends for this Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaPortosCol", ReplyAction:="http://tempuri.org/IAgendamento/BuscaPortosColResponse")>  _
        Function BuscaPortosCol(ByVal Armador As String, ByVal obj As String) As agListPorto
        
        ''' <summary>
        ''' Awaiting this yields the same agListPorto as BuscaPortosCol; it keeps the shared Action
        ''' and ReplyAction so WCF merges both into one operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAgendamento/BuscaPortosCol", ReplyAction:="http://tempuri.org/IAgendamento/BuscaPortosColResponse")>  _
        Function BuscaPortosColAsync(ByVal Armador As String, ByVal obj As String) As System.Threading.Tasks.Task(Of agListPorto)
        
    End Interface
    
End Namespace
