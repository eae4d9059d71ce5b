Imports belneNor.Infra.IO

''' <summary>
''' Starts Debian's pyftpdlib on a free port of 127.0.0.1, serving a folder the test makes, and
''' stops it at the end.
''' </summary>
Public Class FtpFixture
    Implements IDisposable
    ''' <summary>
    ''' This is the FTP root, and its "pasta" and "vazia" sub folders are made before the server
    ''' starts.
    ''' </summary>
    Public ReadOnly Raiz As String = NovaPasta()
    Public ReadOnly Porta As Integer
    Private ReadOnly Processo As Process

    Public Sub New()
        ' Binding to port 0 lets the system pick a free port, which is read back and released so
        ' the server can take it.
        Dim pOuvinte As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        pOuvinte.Start()
        Porta = CType(pOuvinte.LocalEndpoint, Net.IPEndPoint).Port
        pOuvinte.Stop()
        IO.Directory.CreateDirectory(Raiz & "/pasta")
        IO.Directory.CreateDirectory(Raiz & "/vazia")
        ' The server listens on loopback with user usuario and password senha and serves Raiz, and
        ' -w grants the write access that uploads and deletes need.
        Processo = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("-m pyftpdlib -i 127.0.0.1 -p {0} -u usuario -P senha -d {1} -w", Porta, Raiz)) With {.UseShellExecute = False})
        ' The constructor goes through Espera with a TCP connect to the port, and each failed
        ' connect counts as not ready.
        Espera(Function()
                   Try
                       Using pCliente As New Net.Sockets.TcpClient("127.0.0.1", Porta)
                           Return True
                       End Using
                   Catch ex As Exception
                       Return False
                   End Try
               End Function)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server process is killed and awaited, so it is gone before the fixture is finished.
        Processo.Kill()
        Processo.WaitForExit()
    End Sub
End Class

''' <summary>
''' IClassFixture shares one FtpFixture, and so one server, across the tests of this class, while
''' each test instance gets its own Local folder.
''' </summary>
Public Class FtpTests
    Implements IClassFixture(Of FtpFixture)

    Private ReadOnly Servidor As FtpFixture
    Private ReadOnly Local As String = NovaPasta()

    Public Sub New(pServidor As FtpFixture)
        Servidor = pServidor
    End Sub

    ''' <summary>
    ''' The client uses the fixture's port and the server's credentials, and PathServidor is
    ''' relative to the served root, with "pasta" as the default.
    ''' </summary>
    Private Function Cliente(Nome As String, Optional Pasta As String = "pasta") As FTP
        Return New FTP With {.Servidor = "127.0.0.1:" & Servidor.Porta, .Usuario = "usuario", .Senha = "senha",
                             .PathServidor = Pasta, .PathLocal = Local, .NomeArquivo = Nome}
    End Function

    <Fact>
    Public Sub Upload_Download_DadosEDelete()
        IO.File.WriteAllText(Local & "/a.txt", "conteudo a")
        Dim pFTP As FTP = Cliente("a.txt")
        pFTP.Upload()
        Assert.True(pFTP.FlagSucesso, pFTP.UltimaMensagem)
        Assert.Equal("conteudo a", IO.File.ReadAllText(Servidor.Raiz & "/pasta/a.txt"))
        ' DadosArquivo gives True while the local file matches the uploaded copy and False once
        ' the local text changes.
        Assert.True(pFTP.DadosArquivo())
        IO.File.WriteAllText(Local & "/a.txt", "outro")
        Assert.False(pFTP.DadosArquivo())
        IO.File.Delete(Local & "/a.txt")
        ' The local file is deleted first, so the text read back can only come from the download.
        pFTP.Download()
        Assert.True(pFTP.FlagSucesso, pFTP.UltimaMensagem)
        Assert.Equal("conteudo a", IO.File.ReadAllText(Local & "/a.txt"))
        Dim pBytes As Byte() = {0, 200, 255, 13, 10, 195}
        ' These bytes are written straight into the server folder, and the download must return
        ' exactly the same bytes.
        IO.File.WriteAllBytes(Servidor.Raiz & "/pasta/b.dat", pBytes)
        Cliente("b.dat").Download()
        Assert.Equal(pBytes, IO.File.ReadAllBytes(Local & "/b.dat"))
        Assert.True(pFTP.DeleteArquivo())
        Assert.False(IO.File.Exists(Servidor.Raiz & "/pasta/a.txt"))
        ' A second delete of the removed file fails, and its message starts with "Delete com
        ' Erro!".
        Assert.False(pFTP.DeleteArquivo())
        Assert.StartsWith("Delete com Erro!", pFTP.UltimaMensagem)
    End Sub

    <Fact>
    Public Sub UploadClient()
        IO.File.WriteAllText(Local & "/c.txt", "via client")
        Dim pFTP As FTP = Cliente("c.txt")
        pFTP.UploadClient()
        Assert.True(pFTP.FlagSucesso)
        Assert.Equal("via client", IO.File.ReadAllText(Servidor.Raiz & "/pasta/c.txt"))
    End Sub

    <Fact>
    Public Sub Listar_ArquivosPastaVaziaESemServidor()
        IO.File.WriteAllText(Servidor.Raiz & "/pasta/x1.txt", "1")
        IO.File.WriteAllText(Servidor.Raiz & "/pasta/x2_com_um_nome_bem_comprido.txt", "2")
        Dim pFTP As FTP = Cliente("", "pasta")
        ' Entries whose Nome is Nothing are dropped before the names are checked.
        Dim pNomes = pFTP.ListarFTP().Where(Function(a) a.Nome IsNot Nothing).Select(Function(a) a.Nome).ToList
        Assert.True(pFTP.FlagSucesso)
        Assert.Contains("x1.txt", pNomes)
        Assert.Contains("x2_com_um_nome_bem_comprido.txt", pNomes)
        Dim pVazia As FTP = Cliente("", "vazia")
        ' An empty folder gives Nothing yet still counts as success, with "Nenhum arquivo!" as the
        ' message.
        Assert.Null(pVazia.ListarFTP())
        Assert.True(pVazia.FlagSucesso)
        Assert.Equal("Nenhum arquivo!", pVazia.UltimaMensagem)
        Dim pSemServidor As FTP = Cliente("")
        ' The test expects no connection at port 1 on loopback, so the listing is Nothing and
        ' FlagSucesso is False.
        pSemServidor.Servidor = "127.0.0.1:1"
        Assert.Null(pSemServidor.ListarFTP())
        Assert.False(pSemServidor.FlagSucesso)
    End Sub

    <Fact>
    Public Sub CamposFaltantes()
        Dim pFTP As FTP = Cliente("a.txt")
        ' An empty Usuario is enough to stop Upload, Download and ListarFTP with "Campos
        ' obrigatórios faltantes".
        pFTP.Usuario = ""
        pFTP.Upload()
        Assert.False(pFTP.FlagSucesso)
        Assert.Equal("Campos obrigatórios faltantes", pFTP.UltimaMensagem)
        pFTP.Download()
        Assert.False(pFTP.FlagSucesso)
        Assert.Null(pFTP.ListarFTP())
        Assert.Equal("Campos obrigatórios faltantes", pFTP.UltimaMensagem)
        ' A client with only Servidor set fails the same way.
        Dim pSemCampos As New FTP With {.Servidor = "127.0.0.1"}
        pSemCampos.Upload()
        Assert.Equal("Campos obrigatórios faltantes", pSemCampos.UltimaMensagem)
        Assert.Null(pSemCampos.ListarFTP())
    End Sub
End Class
