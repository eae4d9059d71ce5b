''' <summary>
''' Reads and writes settings in INI files kept in the application's folder, using the
''' profile-string calls in modIni. Most members are fixed section/key readers over Settings.ini
''' built on LeituraIni, and writers go through GravacaoINI or GravaPropriedade. Several readers
''' substitute a default when the stored value is blank, and PathArquivo and PathBackup also write
''' that default back. Numeric readers convert with Val, and Boolean readers convert the stored text
''' implicitly.
''' </summary>
Public Class Ini
    Public Shared Function LeituraIni(ByVal pNomeArquivo As String, ByVal pChaveArquivo As String, ByVal pItemChave As String) As String
        ' The name is always appended to the executable's folder, so "Settings.ini" becomes "<app
        ' folder>\Settings.ini" and an absolute name would not work here.
        pNomeArquivo = My.Application.Info.DirectoryPath & "\" & pNomeArquivo
        Dim texto = New Text.StringBuilder(255)
        ' The buffer holds 255 characters, which caps the value read. A missing key yields the
        ' empty default.
        modIni.GetPrivateProfileString(pChaveArquivo, pItemChave, "", texto, 255, pNomeArquivo)
        Return texto.ToString
    End Function
    Public Shared Function LePropriedade(ByVal pChaveArquivo As String, ByVal pItemChave As String) As String
        Return LeituraIni("Settings.ini", pChaveArquivo, pItemChave)
    End Function
    Public Shared Function GravacaoINI(ByVal pNomeArquivo As String, ByVal pChaveArquivo As String, ByVal pItemChave As String, ByVal pValorItem As String) As Boolean
        pNomeArquivo = My.Application.Info.DirectoryPath & "\" & pNomeArquivo
        ' A nonzero result from the profile call means the write succeeded.
        Return modIni.WritePrivateProfileString(pChaveArquivo, pItemChave, pValorItem, pNomeArquivo) <> 0
    End Function
    Public Shared Function GravaPropriedade(ByVal pChaveArquivo As String, ByVal pItemChave As String, ByVal pValorItem As String) As Boolean
        Dim pNomeArquivo As String

        pNomeArquivo = My.Application.Info.DirectoryPath & "\" & "Settings.ini"
        Return modIni.WritePrivateProfileString(pChaveArquivo, pItemChave, pValorItem, pNomeArquivo) <> 0
    End Function
    Public Shared Function ChaveIACIT() As String
        Return LeituraIni("Settings.ini", "SISMO", "Chave")
    End Function
    Public Shared Function ParametroIACIT() As String
        Return LeituraIni("Settings.ini", "SISMO", "Parametro")
    End Function
    Public Shared Function SiteIACIT() As String
        Return LeituraIni("Settings.ini", "SISMO", "Site")
    End Function
    Public Shared Function WebServiceFault() As Long
        Try
            ' Val yields 0 for blank or non-numeric text and reads leading digits otherwise, so ""
            ' gives 0 and "3x" gives 3.
            Return Val(LePropriedade("WEBSERVICE", "Fault"))
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Shared Sub WebServiceFault(ByVal pQuantidade As Long)
        On Error Resume Next
        ' The Long is converted to text implicitly for the write, and any error is ignored.
        GravaPropriedade("WEBSERVICE", "Fault", pQuantidade)
    End Sub
    Public Shared Sub AdicionaWebServiceFault()
        On Error Resume Next
        Dim i As Long
        ' Read, add one, write back: with no stored count the read gives 0 and 1 is written.
        i = WebServiceFault()
        i = i + 1
        WebServiceFault(i)
    End Sub
    ''' <summary>
    ''' This is an instance member, unlike most readers here, so a caller needs an Ini object.
    ''' </summary>
    Public Function NivelAlerta() As Long
        Return Val(LeituraIni("Settings.ini", "Mensagem", "Alerta"))
    End Function
    Public Shared Function NivelConsole() As Long
        Return Val(LeituraIni("Settings.ini", "Mensagem", "Console"))
    End Function
    Public Function NomeCliente() As String
        Return LeituraIni("Settings.ini", "Identificacao", "Cliente")
    End Function
    Public Shared Function CNPJCliente() As String
        Return LeituraIni("Settings.ini", "Identificacao", "CNPJ")
    End Function
    Public Shared Function ProcessoHabilitado() As Boolean
        ' The stored text is converted to Boolean implicitly. "True" and "False", as the setter
        ' writes them, convert cleanly, and numbers map nonzero to True. A blank value raises an
        ' InvalidCastException for the caller.
        Return LeituraIni("Settings.ini", "Processo", "Habilitado")
    End Function
    Public Shared Sub ProcessoHabilitado(ByVal pStatus As Boolean)
        GravacaoINI("Settings.ini", "Processo", "Habilitado", pStatus.ToString)
    End Sub
    Public Shared Function UpdateHabilitado() As Boolean
        Return LeituraIni("Settings.ini", "Processo", "Update")
    End Function
    Public Shared Sub UpdateHabilitado(ByVal pStatus As Boolean)
        GravacaoINI("Settings.ini", "Processo", "Update", pStatus.ToString)
    End Sub
    Public Shared Function DataBaseIntegra() As String
        Return LeituraIni("Settings.ini", "Database", "Integra")
    End Function
    Public Shared Function SchemaIntegra() As String
        Dim pSchema As String

        pSchema = LeituraIni("Settings.ini", "Database", "Schema")

        If pSchema.Trim = String.Empty Then pSchema = "Integracao"

        Return pSchema
    End Function
    Public Shared Function Schema(ByVal pChave As String) As String
        Dim pSchema As String

        ' The key is "Schema" plus the argument, so pChave "Vendas" reads SchemaVendas. A blank
        ' value falls back to SchemaIntegra and then to "Integracao".
        pSchema = LeituraIni("Settings.ini", "Database", "Schema" & pChave)

        If pSchema.Trim = String.Empty Then pSchema = SchemaIntegra()

        Return pSchema
    End Function
    Public Shared Function SchemaManutencao() As String
        Dim pSchema As String

        pSchema = LeituraIni("Settings.ini", "Database", "SchemaManut")

        If pSchema.Trim = String.Empty Then pSchema = "Manutencao"

        Return pSchema
    End Function
    Public Shared Function VersaoSQL() As Long
        Dim pSchema As String
        Try
            pSchema = LeituraIni("Settings.ini", "Database", "Versao")
            ' The number 9 is stored as the text "9", so Val returns 9 when the key is blank or
            ' the read fails.
            If pSchema.Trim = String.Empty Then pSchema = 9
        Catch ex As Exception
            pSchema = 9
        End Try

        Return Val(pSchema)
    End Function
    Public Shared Function WebServiceOnline() As String
        Return LeituraIni("Settings.ini", "WEBSERVICE", "ONLINE")
    End Function
    Public Shared Function WebServiceOffline() As String
        Return LeituraIni("Settings.ini", "WEBSERVICE", "OFFLINE")
    End Function
    Public Shared Function WebServiceStatus() As String
        Return LeituraIni("Settings.ini", "WEBSERVICE", "Status")
    End Function
    Public Shared Function WebServiceNome() As String
        Return LeituraIni("Settings.ini", "WEBSERVICE", "Nome")
    End Function
    Public Shared Sub WebServiceAtivo(ByVal pFlagAtivo As Boolean)
        ' IIf stores the text "ON" or "OFF", which WebServiceStatus reads back.
        GravaPropriedade("WEBSERVICE", "Status", IIf(pFlagAtivo, "ON", "OFF"))
    End Sub
    Public Shared Function PathConsole() As String
        Dim pPath As String

        pPath = LeituraIni("Settings.ini", "Console", "Path")

        If pPath.Trim = String.Empty Then
            ' Falls back to the application folder without writing anything to the file.
            pPath = My.Application.Info.DirectoryPath
        End If

        Return pPath
    End Function
    Public Shared Function PathArquivo() As String
        Dim pPath As String

        pPath = LeituraIni("Settings.ini", "ARQUIVO", "GERAR")
        If pPath.Trim = String.Empty Then
            ' The default is written back so the setting appears in the file on the first read.
            GravaPropriedade("ARQUIVO", "GERAR", "ARQUIVOS\TEMP")
            pPath = "ARQUIVOS\TEMP"
        End If

        ' A path counts as absolute when it contains "\\" (a UNC share) or ":" (a drive letter).
        ' Otherwise it is placed under the application folder, so "ARQUIVOS\TEMP" becomes "<app
        ' folder>\ARQUIVOS\TEMP".
        If Not (pPath.Contains("\\") Or pPath.Contains(":")) Then
            pPath = String.Format("{0}\{1}", My.Application.Info.DirectoryPath, pPath)
        End If

        Return pPath
    End Function
    Public Shared Function PathBackup() As String
        Dim pPath As String

        pPath = LeituraIni("Settings.ini", "ARQUIVO", "Backup")
        If pPath.Trim = String.Empty Then
            GravaPropriedade("ARQUIVO", "BACKUP", "ARQUIVOS\BACKUP")
            pPath = "ARQUIVOS\BACKUP"
        End If

        ' Uses the same absolute-path rule as PathArquivo, so "D:\bkp" is kept as it stands.
        If Not (pPath.Contains("\\") Or pPath.Contains(":")) Then
            pPath = String.Format("{0}\{1}", My.Application.Info.DirectoryPath, pPath)
        End If

        Return pPath
    End Function
End Class
