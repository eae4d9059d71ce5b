Namespace Global.belneNor.Infra.Crypto
    Public Class Criptografia
        ''' <summary>
        ''' True when obj is today's access token.
        ''' </summary>
        Public Shared Function ValidaToken(obj As String) As Boolean
            Return obj = New Validacao.Token().TK
        End Function
    End Class
End Namespace
