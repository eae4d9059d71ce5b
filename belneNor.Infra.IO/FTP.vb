''' <summary>
''' Wraps FTP transfers built on FtpWebRequest. The caller first fills the server, credentials,
''' server folder, local folder and file name through the properties, then calls one operation:
''' Upload, Download, DeleteArquivo, ListarFTP or DadosArquivo. Each operation builds its addresses
''' from those shared fields through the Caminho helpers and checks the required fields. It then
''' gets a configured request from ConexaoFTP and sets its Method. Outcomes are mostly reported
''' through FlagSucesso and UltimaMensagem rather than thrown, while progress and errors are echoed
''' to the console through File's writer methods.
''' </summary>
Public Class FTP
    Implements IDisposable

    Private _NomeArquivo As String
    Private _PathLocal As String
    Private _Servidor As String
    Private _Usuario As String
    Private _Senha As String
    Private _PathServidor As String
    Private _UltimaMensagem As String
    Private _FlagSucesso As Boolean = False
    Private _Arquivo As stArquivo
    ''' <summary>
    ''' These defaults are passive mode on, binary transfers on and connection reuse off. ConexaoFTP
    ''' copies all three into every request it creates.
    ''' </summary>
    Private _Passivo As Boolean = True
    Private _Binario As Boolean = True
    Private _KeepAlive As Boolean = False
    ''' <summary>
    ''' Holds a handle over a zero pointer that this instance owns. Dispose is the only member that
    ''' touches it.
    ''' </summary>
    Private handle As System.Runtime.InteropServices.SafeHandle = New Microsoft.Win32.SafeHandles.SafeFileHandle(IntPtr.Zero, True)
    ''' <summary>
    ''' Describes one remote entry. Because this is a structure, assignment copies it, so ListarFTP
    ''' updates array slots in place with pArquivos(d).AtualizaRegistro instead of working on a
    ''' copy.
    ''' </summary>
    Public Structure stArquivo
        Private _Nome As String
        Private _Data As Date
        Private _Tamanho As Long
        Public Property Nome As String
            Get
                Return _Nome
            End Get
            Set(value As String)
                _Nome = value
            End Set
        End Property
        Public Property Tamanho As Long
            Get
                Return _Tamanho
            End Get
            Set(value As Long)
                _Tamanho = value
            End Set
        End Property
        Public Property Data As Date
            Get
                Return _Data
            End Get
            Set(value As Date)
                _Data = value
            End Set
        End Property
        ''' <summary>
        ''' Slices fixed positions out of the text: characters 1-2 as day, 4-5 as month, 7-10 as
        ''' year and seven characters from position 11 as time. It then tries a day/month order
        ''' followed by a month/day order. Date.TryParse follows the current culture, so which order
        ''' succeeds depends on that culture, and when neither succeeds the default Date is
        ''' returned.
        ''' </summary>
        Private Function FormataData(ByVal pData As String) As Date
            Dim pDia, pMes, pAno, pHora As String
            Dim pNewDate As Date

            pDia = Mid(pData, 1, 2)
            pMes = Mid(pData, 4, 2)
            pAno = Mid(pData, 7, 4)
            pHora = Mid(pData, 11, 7)

            Date.TryParse(String.Format("{0}/{1}/{2} {3}", pDia, pMes, pAno, pHora), pNewDate)

            ' A failed TryParse leaves the default Date, which is what Nothing compares equal to,
            ' so this is the signal to retry with day and month swapped.
            If pNewDate = Nothing Then
                Date.TryParse(String.Format("{1}/{0}/{2} {3}", pDia, pMes, pAno, pHora), pNewDate)
            End If

            Return pNewDate
        End Function

        ''' <summary>
        ''' Nome takes the line as it stands. Tamanho is the size field of a detailed (LIST) line,
        ''' and -1 for a bare name line. Data is not touched. On Error Resume Next ignores any error
        ''' in here.
        ''' </summary>
        Public Sub AtualizaRegistro(ByVal pdados As String)
            On Error Resume Next
            Dim pLinha As String = Trim(pdados)

            _Nome = pdados
            _Tamanho = -1
            ' A detailed line reads: permissions, links, owner, group, size, date (three fields), name.
            Dim pCampos() As String = pLinha.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' For example, "-rw-r--r-- 1 own grp 1024 Jan 01 12:00 a.txt" splits into nine fields
            ' and pCampos(4) is "1024", giving Tamanho 1024. A name containing spaces only adds
            ' fields after index 4. If CLng fails, the error is ignored and Tamanho stays -1.
            If pCampos.Length >= 9 Then _Tamanho = CLng(pCampos(4))
        End Sub

    End Structure
    Public Property NomeArquivo As String
        Get
            Return _NomeArquivo
        End Get
        Set(value As String)
            _NomeArquivo = value
        End Set
    End Property
    Public Property Servidor As String
        Get
            Return _Servidor
        End Get
        Set(value As String)
            _Servidor = value
        End Set
    End Property
    Public Property Usuario As String
        Get
            Return _Usuario
        End Get
        Set(value As String)
            _Usuario = value
        End Set
    End Property
    Public Property Senha As String
        Get
            Return _Senha
        End Get
        Set(value As String)
            _Senha = value
        End Set
    End Property
    Public Property PathServidor As String
        Get
            Return _PathServidor
        End Get
        Set(value As String)
            _PathServidor = value
        End Set
    End Property
    Public Property PathLocal As String
        Get
            Return _PathLocal
        End Get
        Set(value As String)
            _PathLocal = value
        End Set
    End Property
    Public Property UltimaMensagem As String
        Get
            Return _UltimaMensagem
        End Get
        Set(value As String)
            _UltimaMensagem = value
        End Set
    End Property
    Public Property FlagSucesso As Boolean
        Get
            Return _FlagSucesso
        End Get
        Set(value As Boolean)
            _FlagSucesso = value
        End Set
    End Property
    Public Property Arquivo As stArquivo
        Get
            Return _Arquivo
        End Get
        Set(value As stArquivo)
            _Arquivo = value
        End Set
    End Property
    Public Property Passivo As Boolean
        Get
            Return _Passivo
        End Get
        Set(value As Boolean)
            _Passivo = value
        End Set
    End Property
    Public Property Binario As Boolean
        Get
            Return _Binario
        End Get
        Set(value As Boolean)
            _Binario = value
        End Set
    End Property
    Public Property KeepAlive As Boolean
        Get
            Return _KeepAlive
        End Get
        Set(value As Boolean)
            _KeepAlive = value
        End Set
    End Property
    Private Function CaminhoArquivoServidor() As String
        Return String.Format("FTP://{0}/{1}/{2}", _Servidor, _PathServidor, _NomeArquivo)
    End Function
    Private Function CaminhoArquivoLocal() As String
        ' With PathLocal "C:\dados", the result is "C:\dados\a.txt". The folder is joined with a
        ' literal backslash and is not normalised.
        Return String.Format("{1}\{0}", _NomeArquivo, _PathLocal)
    End Function
    Private Function CaminhoPastaServidor() As String
        ' The trailing slash makes the address name the folder itself, which ListarFTP lists.
        Return String.Format("FTP://{0}/{1}/", _Servidor, _PathServidor)
    End Function
    ''' <summary>
    ''' Servidor, Usuario and Senha must all be filled before any operation. A field never assigned
    ''' counts as blank.
    ''' </summary>
    Private Function CamposObrigatorios() As Boolean
        Return Not (Trim(_Servidor) = String.Empty Or Trim(_Usuario) = String.Empty Or Trim(_Senha) = String.Empty)
    End Function
    ''' <summary>
    ''' Needs all five fields to be non-blank.
    ''' </summary>
    Private Function CamposObrigatoriosArquivo() As Boolean
        Return Not (Trim(_PathLocal) = String.Empty Or Trim(_NomeArquivo) = String.Empty) And CamposObrigatorios()
    End Function

    ''' <summary>
    ''' Returns a request with credentials, transfer flags and optional SSL set, but no Method.
    ''' Every caller sets Method before calling GetResponse or GetRequestStream. The console line
    ''' prints the user name and always masks the password.
    ''' </summary>
    Private Function ConexaoFTP(pCaminhoFTP As String, Optional pSeguro As Boolean = False) As System.Net.FtpWebRequest
        Dim request As System.Net.FtpWebRequest = System.Net.WebRequest.Create(pCaminhoFTP)

        request.Credentials = New System.Net.NetworkCredential(_Usuario, _Senha)

        request.KeepAlive = _KeepAlive
        request.UseBinary = _Binario
        request.UsePassive = _Passivo
        request.EnableSsl = pSeguro
        request.AuthenticationLevel = Net.Security.AuthenticationLevel.None
        File.WriteConsoleMensagem(String.Format("Usuario: {0}{1}Senha: {2}", _Usuario, vbTab, "********"), File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
        Return request
    End Function
    ''' <summary>
    ''' Passivo, Binario, KeepAlive and SSL are not applied here.
    ''' </summary>
    Public Sub UploadClient()
        ' Targets the same server and local paths as Upload but skips the required-field check.
        ' Any failure, including a blank field, therefore ends up as the caught exception's
        ' message.
        Dim client As New System.Net.WebClient

        Try
            client.Credentials = New System.Net.NetworkCredential(_Usuario, _Senha)

            client.UploadFile(CaminhoArquivoServidor(), CaminhoArquivoLocal())
            _FlagSucesso = True
            _UltimaMensagem = "Upload Client com Sucesso!"

        Catch ex As Exception
            _FlagSucesso = False
            _UltimaMensagem = "Upload Client com Erro!" & vbCrLf & ex.Message

        End Try
    End Sub
    Public Sub Upload(Optional ByVal Seguro As Boolean = False)

        _FlagSucesso = False
        _UltimaMensagem = ""
        'Valida Campos Obrigatórios.
        If Not CamposObrigatoriosArquivo() Then
            _FlagSucesso = False
            _UltimaMensagem = "Campos obrigatórios faltantes"
            File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
            Exit Sub
        End If

        ' Writes the field itself, not just this request's setting, so KeepAlive stays off for
        ' every later operation on this instance.
        _KeepAlive = False
        _UltimaMensagem = "Cria Conexão"
        File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
        ' This call is outside the Try. An exception raised while creating the request reaches the
        ' caller instead of being stored in UltimaMensagem.
        Dim request As System.Net.FtpWebRequest = ConexaoFTP(CaminhoArquivoServidor(), Seguro)

        Try
            'Abre Arquivo !
            _UltimaMensagem = "Abre Arquivo Local!"
            File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)

            ' The whole local file is read into memory and closed before the data channel opens,
            ' so memory use equals the file size.
            Dim stream As System.IO.FileStream = System.IO.File.OpenRead(CaminhoArquivoLocal())

            ' VB array bounds are upper bounds, so Length - 1 gives exactly Length bytes. An empty
            ' file gives bound -1, a zero-length buffer, and an empty file on the server.
            Dim buffer(stream.Length - 1) As Byte

            stream.Read(buffer, 0, buffer.Length)

            stream.Close()

            _UltimaMensagem = "Define Método de Upload."
            File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
            request.Method = System.Net.WebRequestMethods.Ftp.UploadFile

            _UltimaMensagem = "Envia Arquivo."
            File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
            Dim ftpstream As System.IO.Stream = request.GetRequestStream

            ftpstream.Write(buffer, 0, buffer.Length)

            File.WriteConsoleMensagem("Gravou o Buffer", File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
            ' Closing the request stream is what ends the data transfer to the server.
            ftpstream.Close()
            ftpstream.Flush()

            _FlagSucesso = True
            _UltimaMensagem = "Upload com Sucesso!"
            File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
        Catch ex As Exception
            _FlagSucesso = False
            _UltimaMensagem = "Upload com Erro!" & vbCrLf & ex.Message
        Finally
            ' Runs on both success and failure, releasing the request without reading the server's
            ' final reply.
            request.Abort()
        End Try
    End Sub
    ''' <summary>
    ''' Ignores this instance's fields and uses fixed addresses and credentials, printing each line
    ''' of a name-only listing to the console. On a WebException it reads the failed reply's status
    ''' and then lists a second fixed address. That second attempt is not guarded, so its exceptions
    ''' reach the caller.
    ''' </summary>
    Public Sub TesteLista()
        Try
            Dim Request As System.Net.FtpWebRequest

            Request = Net.FtpWebRequest.Create("ftp://ftp.cliente.example/pasta/")

            Request.Method = System.Net.WebRequestMethods.Ftp.ListDirectory
            Request.UsePassive = True
            Request.UseBinary = True
            Request.KeepAlive = True
            Request.EnableSsl = False
            Request.Credentials = New System.Net.NetworkCredential("usuario@cliente.example", "<SENHA>")

            Dim listStream As System.IO.StreamReader = New System.IO.StreamReader(Request.GetResponse.GetResponseStream())

            Dim line As String = listStream.ReadLine

            While line IsNot Nothing
                Console.WriteLine(line)

                line = listStream.ReadLine
            End While

            listStream.Close()
            listStream = Nothing
            Request = Nothing
        Catch ex As Net.WebException
            Dim pMSG As String
            Dim pResp As Net.FtpWebResponse

            pResp = ex.Response
            pMSG = pResp.StatusDescription

            Dim Request As Net.FtpWebRequest

            Request = Net.FtpWebRequest.Create("ftp://ftp.servidor.example/www/cliente/SisTer")

            Request.Method = System.Net.WebRequestMethods.Ftp.ListDirectory
            Request.UsePassive = True
            Request.UseBinary = True
            Request.KeepAlive = False
            Request.Credentials = New System.Net.NetworkCredential("usuario", "<SENHA>")

            Dim listStream As System.IO.StreamReader = New System.IO.StreamReader(Request.GetResponse.GetResponseStream())

            Dim line As String = listStream.ReadLine

            While line IsNot Nothing
                Console.WriteLine(line)

                line = listStream.ReadLine
            End While

            listStream.Close()
            listStream = Nothing
            Request = Nothing

        End Try

    End Sub
    Public Sub Download(Optional ByVal Seguro As Boolean = False)
        Try
            _UltimaMensagem = ""

            ' Success is assumed up front. It stays True unless the field check or an exception
            ' clears it, and UltimaMensagem stays empty on success.
            _FlagSucesso = True

            ' Only the connection fields are checked here. With a blank PathLocal,
            ' Path.Combine("", "a.txt") gives "a.txt", so the file lands in the current directory.
            If Not CamposObrigatorios() Then
                _FlagSucesso = False
                _UltimaMensagem = "Campos obrigatórios faltantes"
                Exit Sub
            End If
            Dim request As System.Net.FtpWebRequest = ConexaoFTP(CaminhoArquivoServidor(), Seguro)
            request.Method = System.Net.WebRequestMethods.Ftp.DownloadFile

            ' The file's bytes are kept as they come, so binary files and any text encoding are
            ' saved unchanged. The reply is closed before the local write, which may fail.
            Dim listStream As System.IO.Stream = request.GetResponse.GetResponseStream()
            Dim conteudo As New System.IO.MemoryStream()
            listStream.CopyTo(conteudo)
            listStream.Close()

            Dim pPathServidor As String
            pPathServidor = System.IO.Path.Combine(_Servidor, _PathServidor, _NomeArquivo)

            ' Only the final name segment is kept locally: NomeArquivo "sub/a.txt" is saved as
            ' PathLocal\a.txt.
            Dim destino As String = System.IO.Path.Combine(_PathLocal, System.IO.Path.GetFileName(_NomeArquivo))

            ' The False argument means overwrite, so an existing local file is replaced rather
            ' than appended to.
            My.Computer.FileSystem.WriteAllBytes(destino, conteudo.ToArray, False)

        Catch ex As Exception
            _FlagSucesso = False
            _UltimaMensagem = ex.Message
            File.WriteConsoleErro("FTP Arquivo", "Download", ex.Message)
        End Try

    End Sub
    Public Function DeleteArquivo(Optional ByVal Seguro As Boolean = False) As Boolean
        _FlagSucesso = False
        _UltimaMensagem = ""
        Try
            'Valida Campos Obrigatórios.
            If Not CamposObrigatoriosArquivo() Then
                _FlagSucesso = False
                _UltimaMensagem = "Campos obrigatórios faltantes"
                Return False
            End If

            Dim request As System.Net.FtpWebRequest = ConexaoFTP(CaminhoArquivoServidor(), Seguro)

            request.Method = System.Net.WebRequestMethods.Ftp.DeleteFile

            Dim listStream As System.IO.StreamReader = New System.IO.StreamReader(request.GetResponse.GetResponseStream())
            ' The reply body is drained so the command's response is fully consumed before the
            ' stream closes.
            listStream.ReadToEnd()
            listStream.Close()

            _FlagSucesso = True
            _UltimaMensagem = "Delete com Sucesso!"
        Catch ex As Exception
            _FlagSucesso = False
            _UltimaMensagem = "Delete com Erro!" & vbCrLf & ex.Message
        End Try
        Return _FlagSucesso
    End Function
    Function ListarFTP(Optional ByVal Seguro As Boolean = False) As stArquivo()
        File.WriteConsoleMensagem("Inicio Listagem FTP", File.enBarraConsole.Top, File.enTipoTextoConsole.Update)
        _FlagSucesso = False
        _UltimaMensagem = ""
        ' passo records the last step reached and is reported in the error text. For example,
        ' "Passo: 7" means GetResponse failed.
        Dim passo As Long = 1

        If Not CamposObrigatorios() Then
            passo = 2
            _FlagSucesso = False
            _UltimaMensagem = "Campos obrigatórios faltantes"
            File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
            Return Nothing
        End If

        passo = 3
        _UltimaMensagem = "Cria Conexão com : " & CaminhoPastaServidor()
        File.WriteConsoleMensagem(_UltimaMensagem, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
        passo = 4
        ' Created outside the Try, so exceptions from building the request reach the caller.
        Dim request As System.Net.FtpWebRequest = ConexaoFTP(CaminhoPastaServidor(), Seguro)
        passo = 5
        File.WriteConsoleMensagem("Conexão Criada", File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
        passo = 6
        Try
            ' A name-only listing gives one bare name per line. For names without spaces,
            ' AtualizaRegistro leaves Tamanho at -1.
            request.Method = System.Net.WebRequestMethods.Ftp.ListDirectory
            passo = 7
            Dim listStream As System.IO.StreamReader = New System.IO.StreamReader(request.GetResponse.GetResponseStream())
            passo = 8
            Dim listagem As String = listStream.ReadToEnd
            passo = 9
            listStream.Close()
            passo = 10
            Dim sLinha() As String
            ' Set before the empty check, so an empty folder returns Nothing with FlagSucesso True
            ' and "Nenhum arquivo!".
            _FlagSucesso = True
            If listagem.Trim = String.Empty Then
                passo = 11
                _UltimaMensagem = "Nenhum arquivo!"
                Return Nothing
            End If
            passo = 12
            sLinha = listagem.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)


            passo = 13
            ' One entry for each line, whether lines end in CRLF or LF and whether or not the last
            ' one does: "a\r\nb\r\n" and "a\nb" both give two entries. Blank lines are skipped, and
            ' d counts the filled entries.
            Dim pArquivos(sLinha.GetUpperBound(0)) As stArquivo
            passo = 14
            Dim d As Long = 0
            ' Lines that hold only spaces survive the split but are skipped here. For lines "a", "
            ' ", "b", the array has three slots and d ends at 2, so the last slot keeps a default
            ' entry whose Nome is Nothing.
            For Each i As String In sLinha
                passo = 15
                If i.Trim <> String.Empty Then
                    passo = 16
                    File.WriteConsoleMensagem("Arquivo encontrado no FTP: " & i, File.enBarraConsole.None, File.enTipoTextoConsole.Padrao)
                    pArquivos(d).AtualizaRegistro(i)
                    d = d + 1
                End If
            Next
            passo = 17
            _UltimaMensagem = String.Format("Total de {0} arquivos encontrados!", d)
            Return pArquivos
        Catch ex As System.Net.WebException
            _FlagSucesso = False
            Dim pErroDetalhe As String
            Dim pMSG As String
            ' StatusDescription carries the server's reply code and text, and BannerMessage
            ' carries its greeting. With no reply (no connection), the exception's text is used.
            pMSG = If(CType(ex.Response, System.Net.FtpWebResponse)?.StatusDescription, ex.Message)
            pErroDetalhe = CType(ex.Response, System.Net.FtpWebResponse)?.BannerMessage
            _UltimaMensagem = "Passo: " & passo & vbCrLf & "Erro no FTP: " & vbCrLf & pMSG & vbCrLf & pErroDetalhe
            File.WriteConsoleErro("Conexao FTP", "Lista FTP", _UltimaMensagem)
            Return Nothing
        Catch ex As Exception
            _FlagSucesso = False
            _UltimaMensagem = "Passo: " & passo & vbCrLf & "Erro na Listagem: " & vbCrLf & ex.Message
            File.WriteConsoleErro("Conexao FTP", "Lista FTP", _UltimaMensagem)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Compares the size in the server's detailed listing of the file with the local file's length
    ''' and returns the match as its only result. FlagSucesso stays False and UltimaMensagem stays
    ''' "Erro" even on success.
    ''' </summary>
    Public Function DadosArquivo(Optional ByVal Seguro As Boolean = False) As Boolean
        Dim pTudoCerto As Boolean = False
        Try
            _FlagSucesso = False
            _UltimaMensagem = "Erro"

            'Valida Campos Obrigatórios.
            If Not CamposObrigatoriosArquivo() Then
                _FlagSucesso = False
                _UltimaMensagem = "Campos Obrigatórios faltantes"
                Return False
            End If

            Dim request As System.Net.FtpWebRequest = ConexaoFTP(CaminhoArquivoServidor(), Seguro)

            request.Method = System.Net.WebRequestMethods.Ftp.ListDirectoryDetails

            Dim listStream As System.IO.StreamReader = New System.IO.StreamReader(request.GetResponse.GetResponseStream())
            Dim listagem As String = listStream.ReadToEnd
            listStream.Close()

            Dim pArquivoServidor As stArquivo

            pArquivoServidor = New stArquivo
            ' The whole reply is parsed as one line. For a one-line reply, field five is the size.
            ' A reply with fewer than nine fields leaves -1, which never equals a real file
            ' length.
            pArquivoServidor.AtualizaRegistro(listagem)

            ' A missing local file throws here, and the handler turns that into False.
            Dim pTamanhoLocal As Long = My.Computer.FileSystem.GetFileInfo(Me.CaminhoArquivoLocal()).Length

            pTudoCerto = (pTamanhoLocal = pArquivoServidor.Tamanho)

        Catch ex As Exception
            pTudoCerto = False
        End Try

        Return pTudoCerto
    End Function
    ''' <summary>
    ''' Requests and streams are all local to each operation, so the handle is the only thing
    ''' released here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        handle.Dispose()
        GC.SuppressFinalize(Me)
    End Sub
End Class
