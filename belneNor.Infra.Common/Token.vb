Imports belneNor.Infra.IO

Namespace Global.belneNor.Infra.Validacao
    ''' <summary>
    ''' Access token sent to the scheduling service: SHA-256 (hex) of the key in Settings.ini,
    ''' section WEBSERVICE, key Chave, joined with today's date.
    ''' </summary>
    Public Class Token
        Public ReadOnly Property TK As String
            Get
                Dim pTexto As String = Ini.LePropriedade("WEBSERVICE", "Chave") & Format(Today, "yyyyMMdd")
                Using pHash As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
                    Return BitConverter.ToString(pHash.ComputeHash(Text.Encoding.UTF8.GetBytes(pTexto))).Replace("-", "")
                End Using
            End Get
        End Property
    End Class
End Namespace
