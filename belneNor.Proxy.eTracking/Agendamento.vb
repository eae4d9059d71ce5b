' Each public method opens a WSAgenda.AgendamentoClient, makes one service call and aborts the
' client in Finally, turning most failures into a result object instead of an exception. Two token
' styles coexist. The booking and status methods send Infra.Validacao.Token.TK. BuscaFaixas,
' ListaCPFMotorista, ListaAgendamentoTransportadora and BuscaNomeMotorista first check the
' caller's obj with Criptografia.ValidaToken and then forward obj itself. Failures come back as
' FlagSucesso False carrying the exception message, except in BuscaNomeMotorista, which returns an
' empty string. The class holds no fields, so its methods need no particular call order.
Imports belneNor.Infra.Common
Imports belneNor.Infra.IO
''' <summary>
''' Wraps the remote scheduling service for booking calls. Each method builds its own client, so no
''' channel state is shared between calls, and aborts it when done, so no channel stays open.
''' </summary>
Public Class Agendamento

    Public Function CadastraAgendamentoIMP(pAgendamento As String) As StatusRetornoTrace

        ' The client and token are built before Try, so an exception from either constructor, such
        ' as a missing endpoint configuration, reaches the caller instead of becoming a failed
        ' StatusRetornoTrace.
        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim StatusRetorno As New StatusRetornoTrace(True, "Cadastrado com Sucesso!")
        Dim Token As New Infra.Validacao.Token

        Try

            ' The service's reply is handed to a StatusRetornoTrace constructor, and the object it
            ' builds is what the caller receives; BuscaAgendamentoSalvo and the List methods
            ' return the service object without this step.
            StatusRetorno = New StatusRetornoTrace(Agendamento.CadastraAgendamentoIMP(pAgendamento, Token.TK))

        Catch ex As Exception
            ' A service fault, timeout or connection error all end here as a StatusRetornoTrace
            ' built with False and ex.Message, so callers must check the result rather than catch.
            StatusRetorno = New StatusRetornoTrace(False, ex.Message)
        Finally
            ' Abort runs on success and on failure; it drops the channel at once instead of a
            ' graceful Close, which can itself throw when the channel is faulted.
            Agendamento.Abort()
        End Try
        Return StatusRetorno

    End Function

    ''' <summary>
    ''' Same flow as CadastraAgendamentoIMP, calling the EXP operation with the same token and
    ''' failure handling.
    ''' </summary>
    Public Function CadastraAgendamentoEXP(pAgendamento As String) As StatusRetornoTrace

        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim StatusRetorno As New StatusRetornoTrace(True, "Cadastrado com Sucesso!")
        Dim Token As New Infra.Validacao.Token

        Try

            StatusRetorno = New StatusRetornoTrace(Agendamento.CadastraAgendamentoEXP(pAgendamento, Token.TK))

        Catch ex As Exception
            StatusRetorno = New StatusRetornoTrace(False, ex.Message)
        Finally
            Agendamento.Abort()
        End Try
        Return StatusRetorno

    End Function

    ''' <summary>
    ''' Same pattern; pContainer is forwarded unchanged to the service's CadastraContainerOUT.
    ''' </summary>
    Public Function CadastraContainerOUT(pContainer As String) As StatusRetornoTrace

        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim StatusRetorno As New StatusRetornoTrace(True, "Cadastrado com Sucesso!")
        Dim Token As New Infra.Validacao.Token

        Try

            StatusRetorno = New StatusRetornoTrace(Agendamento.CadastraContainerOUT(pContainer, Token.TK))

        Catch ex As Exception
            StatusRetorno = New StatusRetornoTrace(False, ex.Message)
        Finally
            Agendamento.Abort()
        End Try
        Return StatusRetorno

    End Function

    ''' <summary>
    ''' Unlike the other methods, this one has no Catch, so service and connection exceptions reach
    ''' the caller.
    ''' </summary>
    Public Function BuscaAgendamentoSalvo(Container As String, CNPJTransportadora As String) As StatusRetornoTrace

        Dim WS As New WSAgenda.AgendamentoClient
        Dim Token As New Infra.Validacao.Token

        Try
            ' Returning inside Try still runs Finally, so the client is aborted after the reply
            ' arrives and before the caller receives it.
            Return WS.BuscaAgendamentoSalvo(Container, CNPJTransportadora, Token.TK)
        Finally
            WS.Abort()
        End Try

    End Function

    Public Function CadastraPreAgendamentoIMP(pPreAgendamento As String) As StatusRetornoTrace

        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim StatusRetorno As New StatusRetornoTrace(True, "Cadastrado com Sucesso!")
        Dim Token As New Infra.Validacao.Token

        Try

            StatusRetorno = New StatusRetornoTrace(Agendamento.CadastraPreAgendamentoIMP(pPreAgendamento, Token.TK))

        Catch ex As Exception
            StatusRetorno = New StatusRetornoTrace(False, ex.Message)
        Finally
            Agendamento.Abort()
        End Try
        Return StatusRetorno

    End Function

    Public Function BuscaStatusAgendamento(pPreAgendamento As String) As StatusRetornoTrace

        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim StatusRetorno As New StatusRetornoTrace(True, "Cadastrado com Sucesso!")
        Dim Token As New Infra.Validacao.Token

        Try

            StatusRetorno = New StatusRetornoTrace(Agendamento.BuscaStatusAgendamento(pPreAgendamento, Token.TK))

        Catch ex As Exception
            StatusRetorno = New StatusRetornoTrace(False, ex.Message)
        Finally
            Agendamento.Abort()
        End Try
        Return StatusRetorno

    End Function

    Public Function BuscaFaixas(Dep_CNPJ As String, Transp_CNPJ As String, Arm_CNPJ As String, Tipo As String, Data As String, obj As String) As agFaixa
        ' Created before Try so the Catch has an object to mark as failed, including when
        ' authentication fails before any remote call.
        Dim Faixa As New agFaixa
        Dim ws As New WSAgenda.AgendamentoClient
        Try

            ' The caller's obj is checked locally before any remote call; a rejected token throws
            ' here and ends in the Catch, yielding an agFaixa with FlagSucesso False and Mensagem
            ' "Authentication Failed".
            If Infra.Crypto.Criptografia.ValidaToken(obj) = False Then
                Throw New Exception("Authentication Failed")
            End If

            ' The same obj is sent as the service token, and the service's string reply goes to
            ' the agFaixa constructor; if that constructor throws, Faixa still holds the empty
            ' instance from above.
            Faixa = New agFaixa(ws.BuscaFaixas(Dep_CNPJ, Transp_CNPJ, Arm_CNPJ, Tipo, Data, obj))

        Catch ex As Exception
            Faixa.FlagSucesso = False
            Faixa.Mensagem = ex.Message
        Finally
            ws.Abort()
        End Try

        Return Faixa
    End Function


    Public Function ListaCPFMotorista(Transp_CNPJ As String, obj As String) As StatusRetornoTrace

        Dim WS As New WSAgenda.AgendamentoClient
        Dim SR As New StatusRetornoTrace(True, "")

        Try
            If Infra.Crypto.Criptografia.ValidaToken(obj) = False Then
                Throw New Exception("Authentication Failed")
            End If

            ' SR is replaced by the service's object; if the call throws, SR is still the instance
            ' from above and is marked failed, while a Nothing reply is returned to the caller as
            ' Nothing.
            SR = WS.ListaCPFMotorista(Transp_CNPJ, obj)

        Catch ex As Exception
            SR.FlagSucesso = False
            SR.Mensagem = ex.Message
        Finally
            WS.Abort()
        End Try

        Return SR

    End Function


    Public Function ListaAgendamentoTransportadora(Transp_CNPJ As String, obj As String) As StatusRetornoTrace

        Dim WS As New WSAgenda.AgendamentoClient
        Dim SR As New StatusRetornoTrace(True, "")

        Try
            If Infra.Crypto.Criptografia.ValidaToken(obj) = False Then
                Throw New Exception("Authentication Failed")
            End If

            ' The service operation is named ListaAgendamentoTransp; the same replace-or-mark
            ' handling as ListaCPFMotorista applies.
            SR = WS.ListaAgendamentoTransp(Transp_CNPJ, obj)

        Catch ex As Exception
            SR.FlagSucesso = False
            SR.Mensagem = ex.Message
        Finally
            WS.Abort()
        End Try

        Return SR

    End Function


    Public Function BuscaNomeMotorista(CPF As String, obj As String) As String

        Dim WS As New WSAgenda.AgendamentoClient

        Try

            ' A rejected token and any service error both end in the Catch, which discards the
            ' exception, so an empty string is the only failure signal.
            If Infra.Crypto.Criptografia.ValidaToken(obj) = False Then
                Throw New Exception("Authentication Failed")
            End If

            Return WS.BuscaMotorista(CPF, obj)

        Catch ex As Exception
            Return ""
        Finally
            WS.Abort()
        End Try
    End Function

End Class
