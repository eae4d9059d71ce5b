' Wraps depot, port and connection calls to the scheduling service, each on its own client that is
' aborted in Finally. VerificaDeposito checks the caller's key against Token.TK and reports
' failures inside the returned agDeposito, while IniciaConexao has no Catch.
Imports belneNor.Infra.Common
Imports belneNor.Infra.IO
Public Class Depot

    Public Function VerificaDeposito(CNPJ As String, TRANSP As String, obj As String) As agDeposito

        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim Deposito As New agDeposito
        Dim Token As New Infra.Validacao.Token

        Try
            ' Unlike Agendamento, which calls Criptografia.ValidaToken, this compares obj directly
            ' with the local Token.TK; any mismatch throws and becomes FlagSucesso False with
            ' "Chave Inválida de Conexão!".
            If Token.TK <> obj Then
                Throw New Exception("Chave Inválida de Conexão!")
            End If
            Deposito = New agDeposito(Agendamento.VerificaDeposito(CNPJ, TRANSP, obj))

        Catch ex As Exception
            Deposito.FlagSucesso = False
            Deposito.Mensagem = ex.Message
        Finally
            Agendamento.Abort()
        End Try

        Return Deposito

    End Function

    ''' <summary>
    ''' ListaDeposito and ListaPortos have no Catch, so any service or connection failure is thrown
    ''' to the caller. Each aborts its client when done.
    ''' </summary>
    Public Function ListaDeposito(Armador As String, Porto As String) As agListDeposito
        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim Token As New Infra.Validacao.Token
        Try
            Return New agListDeposito(Agendamento.BuscaDepositos(Armador, Porto, Token.TK))
        Finally
            Agendamento.Abort()
        End Try
    End Function

    Public Function ListaPortos(Armador As String) As agListPorto
        Dim Agendamento As New WSAgenda.AgendamentoClient
        Dim Token As New Infra.Validacao.Token
        Try
            ' BuscaPortos returns a string, which JsonNT.DeserializeClass turns into an
            ' agListPorto.
            Return JsonNT.DeserializeClass(Agendamento.BuscaPortos(Armador, Token.TK), GetType(agListPorto))
        Finally
            Agendamento.Abort()
        End Try
    End Function

    ''' <summary>
    ''' Makes a single DoWork call on a fresh client and discards the client; nothing is returned,
    ''' so success is known only by the absence of an exception.
    ''' </summary>
    Public Sub IniciaConexao()
        Dim Agendamento As New WSAgenda.AgendamentoClient
        Try
            Agendamento.DoWork()
        Finally
            Agendamento.Abort()
        End Try
    End Sub

End Class
