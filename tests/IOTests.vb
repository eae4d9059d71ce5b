Imports belneNor.Infra.IO
Imports belneNor.Infra.Common

Public Class JsonXmlTests
    ''' <summary>
    ''' This plain payload has one text and one number property and is round-tripped by all three
    ''' serializers.
    ''' </summary>
    Public Class Item
        Public Property Nome As String
        Public Property Valor As Integer
    End Class

    <Fact>
    Public Sub Json_SerializaEDesserializa_ENothingEmTextoRuim()
        Dim pTexto As String = Json.Serializer(New Item With {.Nome = "A", .Valor = 3})
        Dim pItem As Item = Json.DeserializeClass(pTexto, GetType(Item))
        Assert.Equal("A", pItem.Nome)
        Assert.Equal(3, pItem.Valor)
        ' DeserializeObject gives a result indexed by property name, and malformed text makes both
        ' readers return Nothing instead of throwing.
        Assert.Equal("A", Json.DeserializeObject(pTexto)("Nome"))
        Assert.Null(Json.DeserializeClass("{ruim", GetType(Item)))
        Assert.Null(Json.DeserializeObject("{ruim"))
    End Sub

    <Fact>
    Public Sub JsonNT_SerializaEDesserializa_ENothingEmTextoRuim()
        Dim pTexto As String = JsonNT.Serializer(New Item With {.Nome = "B", .Valor = 7})
        Dim pItem As Item = JsonNT.DeserializeClass(pTexto, GetType(Item))
        Assert.Equal(7, pItem.Valor)
        ' JsonNT keeps the same contract, and its indexer result goes through CStr before the
        ' comparison.
        Assert.Equal("B", CStr(JsonNT.DeserializeObject(pTexto)("Nome")))
        Assert.Null(JsonNT.DeserializeClass("{ruim", GetType(Item)))
        Assert.Null(JsonNT.DeserializeObject("{ruim"))
    End Sub

    <Fact>
    Public Sub XML_CriaEGeraClasse_ERecusaDTD()
        Dim pXml As New XML()
        Dim pTexto As String = pXml.CriaXML(New Item With {.Nome = "C", .Valor = 9}, GetType(Item))
        Dim pItem As Item = pXml.GeraClasse(pTexto, GetType(Item))
        Assert.Equal("C", pItem.Nome)
        Assert.Equal(9, pItem.Valor)
        ' The document declares an internal entity in a DOCTYPE, and GeraClasse is expected to
        ' throw rather than expand it.
        Dim pDTD As String = "<?xml version=""1.0""?><!DOCTYPE Item [<!ENTITY x ""y"">]><Item><Nome>&x;</Nome></Item>"
        Assert.ThrowsAny(Of Exception)(Function() pXml.GeraClasse(pDTD, GetType(Item)))
    End Sub
End Class

Public Class ZipTests
    <Fact>
    Public Sub Zip_CompactaExtraiEInclui()
        Dim pAtual As String = Environment.CurrentDirectory
        ' The working directory moves into a new folder and is restored in Finally, so the
        ' relative Base paths resolve inside that folder.
        Environment.CurrentDirectory = NovaPasta()
        Try
            ' The test's own paths use "/", since Directory.CreateDirectory does not map "\" under Mono.
            Const Base As String = "D:/Homologacao/TesteZIP/"
            ' Input layout: two files in Arquivos to compress, an extract_one target, and foto.jpg
            ' to include later.
            IO.Directory.CreateDirectory(Base & "Arquivos")
            IO.Directory.CreateDirectory(Base & "extract_one")
            IO.File.WriteAllText(Base & "Arquivos/a.txt", "um")
            IO.File.WriteAllText(Base & "Arquivos/b.dat", "dois")
            IO.File.WriteAllText(Base & "foto.jpg", "foto")
            Dim pZip As New Zip()
            ' Main is expected to compress Arquivos and extract into "extract", which the two
            ' reads check.
            pZip.Main()
            Assert.Equal("um", IO.File.ReadAllText(Base & "extract/a.txt"))
            Assert.Equal("dois", IO.File.ReadAllText(Base & "extract/b.dat"))
            ' Extracting a single file brings only a.txt into extract_one.
            pZip.Estrai_Um_Arquivo()
            Assert.True(IO.File.Exists(Base & "extract_one/a.txt"))
            Assert.False(IO.File.Exists(Base & "extract_one/b.dat"))
            ' After the two inclusion calls, Teste.zip must hold entries named Readme.txt and
            ' Foto.jpg, compared with their case as written.
            pZip.Inclui_Um_Arquivo()
            pZip.Inclui_Um_Arquivo_Pronto()
            Using pArquivo = IO.Compression.ZipFile.OpenRead(Base & "Teste.zip")
                Dim pNomes = pArquivo.Entries.Select(Function(e) e.FullName).ToList
                Assert.Contains("Readme.txt", pNomes)
                Assert.Contains("Foto.jpg", pNomes)
            End Using
        Finally
            Environment.CurrentDirectory = pAtual
        End Try
    End Sub
End Class
