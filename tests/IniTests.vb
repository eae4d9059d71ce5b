Imports belneNor.Infra.IO

''' <summary>
''' Each test first writes the properties it reads, and leaves a property blank where it wants the
''' getter's default.
''' </summary>
Public Class IniTests
    <Fact>
    Public Sub LeituraEGravacao_SemDiferencaDeCaixa_ETruncaEm254()
        ' The section and key are written in one case and read in another, so the lookup ignores
        ' case.
        Assert.True(Ini.GravaPropriedade("Teste", "Chave", "valor 1"))
        Assert.Equal("valor 1", Ini.LePropriedade("TESTE", "chave"))
        ' GravacaoINI and LeituraIni take a file name, and a missing key or a missing file reads
        ' as an empty string.
        Assert.True(Ini.GravacaoINI("Outro.ini", "Secao", "Item", "x"))
        Assert.Equal("x", Ini.LeituraIni("Outro.ini", "Secao", "Item"))
        Assert.Equal("", Ini.LeituraIni("Outro.ini", "Secao", "Falta"))
        Assert.Equal("", Ini.LeituraIni("NaoExiste.ini", "Secao", "Item"))
        ' A value of 300 characters comes back cut to 254.
        Ini.GravaPropriedade("Teste", "Longo", New String("a"c, 300))
        Assert.Equal(254, Ini.LePropriedade("Teste", "Longo").Length)
    End Sub

    <Fact>
    Public Sub ContadorDeFalhas()
        ' WebServiceFault(0) sets the counter and the call with no argument reads it, so two
        ' increments from 0 give 2, and an empty stored value reads as 0.
        Ini.WebServiceFault(0)
        Ini.AdicionaWebServiceFault()
        Ini.AdicionaWebServiceFault()
        Assert.Equal(2, Ini.WebServiceFault())
        Ini.GravaPropriedade("WEBSERVICE", "Fault", "")
        Assert.Equal(0, Ini.WebServiceFault())
    End Sub

    <Fact>
    Public Sub Flags()
        ' The flag getters return what the setters wrote, and WebServiceAtivo shows up as "ON" or
        ' "OFF" in WebServiceStatus.
        Ini.ProcessoHabilitado(True)
        Ini.UpdateHabilitado(False)
        Assert.True(Ini.ProcessoHabilitado())
        Assert.False(Ini.UpdateHabilitado())
        Ini.WebServiceAtivo(True)
        Assert.Equal("ON", Ini.WebServiceStatus())
        Ini.WebServiceAtivo(False)
        Assert.Equal("OFF", Ini.WebServiceStatus())
    End Sub

    <Fact>
    Public Sub Schema_Versao_EPadroes()
        ' Blank values select the defaults: Integracao for both schemas, Manutencao for
        ' maintenance, and 9 for the version.
        Ini.GravaPropriedade("Database", "Schema", "")
        Ini.GravaPropriedade("Database", "SchemaFiscal", "")
        Ini.GravaPropriedade("Database", "SchemaManut", "")
        Ini.GravaPropriedade("Database", "Versao", "")
        Assert.Equal("Integracao", Ini.SchemaIntegra())
        Assert.Equal("Integracao", Ini.Schema("Fiscal"))
        Assert.Equal("Manutencao", Ini.SchemaManutencao())
        Assert.Equal(9, Ini.VersaoSQL())
        ' Schema("Fiscal") falls back to the general Schema before the default, and SchemaFiscal
        ' wins once it is set.
        Ini.GravaPropriedade("Database", "Schema", "Principal")
        Assert.Equal("Principal", Ini.Schema("Fiscal"))
        Ini.GravaPropriedade("Database", "SchemaFiscal", "Fiscal")
        Assert.Equal("Fiscal", Ini.Schema("Fiscal"))
        ' Versao is read as a number, so "12" gives 12.
        Ini.GravaPropriedade("Database", "Versao", "12")
        Assert.Equal(12, Ini.VersaoSQL())
    End Sub

    <Fact>
    Public Sub PathArquivoEPathBackup_GravamOPadrao()
        ' Blank paths make PathArquivo and PathBackup write the relative defaults back and return
        ' them joined to Pasta with a backslash.
        Ini.GravaPropriedade("ARQUIVO", "GERAR", "")
        Ini.GravaPropriedade("ARQUIVO", "Backup", "")
        Assert.Equal(Pasta & "\ARQUIVOS\TEMP", Ini.PathArquivo())
        Assert.Equal("ARQUIVOS\TEMP", Ini.LePropriedade("ARQUIVO", "GERAR"))
        Assert.Equal(Pasta & "\ARQUIVOS\BACKUP", Ini.PathBackup())
        Assert.Equal("ARQUIVOS\BACKUP", Ini.LePropriedade("ARQUIVO", "Backup"))
        ' A UNC value is returned as it is and is not joined to Pasta.
        Ini.GravaPropriedade("ARQUIVO", "GERAR", "\\servidor\pasta")
        Assert.Equal("\\servidor\pasta", Ini.PathArquivo())
        ' A blank console path resolves to Pasta itself.
        Ini.GravaPropriedade("Console", "Path", "")
        Assert.Equal(Pasta, Ini.PathConsole())
    End Sub

    <Fact>
    Public Sub GettersNomeados()
        Ini.GravaPropriedade("SISMO", "Chave", "k")
        Ini.GravaPropriedade("SISMO", "Parametro", "p")
        Ini.GravaPropriedade("SISMO", "Site", "s")
        Ini.GravaPropriedade("Identificacao", "Cliente", "Cli")
        Ini.GravaPropriedade("Identificacao", "CNPJ", "123")
        Ini.GravaPropriedade("Mensagem", "Alerta", "2")
        Ini.GravaPropriedade("Database", "Integra", "db")
        Ini.GravaPropriedade("WEBSERVICE", "ONLINE", "on")
        Ini.GravaPropriedade("WEBSERVICE", "OFFLINE", "off")
        Ini.GravaPropriedade("WEBSERVICE", "Nome", "ws")
        ' Each named getter reads its own section and key and is compared in order with the values
        ' written above, and NomeCliente and NivelAlerta are instance members.
        Assert.Equal({"k", "p", "s", "Cli", "123", "db", "on", "off", "ws"},
                     {Ini.ChaveIACIT(), Ini.ParametroIACIT(), Ini.SiteIACIT(), New Ini().NomeCliente(), Ini.CNPJCliente(),
                      Ini.DataBaseIntegra(), Ini.WebServiceOnline(), Ini.WebServiceOffline(), Ini.WebServiceNome()})
        ' NivelAlerta turns the stored "2" into the number 2.
        Assert.Equal(2, New Ini().NivelAlerta())
    End Sub
End Class
