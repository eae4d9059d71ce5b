' Provides shared file-system helpers and a dated, file-based console log built on them. The copy,
' move, backup and write helpers first create any missing target folder through ValidaPastaArquivo
' or CriaPasta. Most of them report failure as False or an empty value instead of throwing.
' WriteConsole and its level-gated and error wrappers frame text with separator bars and pass it
' to a background thread that appends to per-day log files under Ini.PathConsole, skipping a write
' that repeats the last text sent to the same file. Error entries written between "#" bars can be
' parsed back by Teste and MontaClasseErro, and a small INI-style dashboard file is written by one
' call and read and deleted by another.
Imports System.Collections.ObjectModel
Imports System.IO

Public Class File

    ''' <summary>
    ''' Last file and text handed to a writer thread; GravaTextoConsole compares each new call
    ''' against this pair to drop an immediate repeat, and the pair is shared by every caller.
    ''' </summary>
    Private Shared _NomeArquivoConsole As String
    Private Shared _TextoArquivoConsole As String

    Public Shared ReadOnly Property NomeArquivoConsole As String
        Get
            Dim pArquivo As String
            ' Name is the console folder plus "Console_", the year, the two-digit month and the
            ' two-digit day, so day 5 of month 3 gives a name ending in "0305.Log"; the file is
            ' created empty on first use so readers such as ReadConsole find it.
            pArquivo = String.Format("{0}\Console_{3}{2}{1}.Log", Ini.PathConsole, Format(Today.Day, "00"), Format(Today.Month, "00"), Today.Year)
            If Not ExisteArquivo(pArquivo) Then
                GravaArquivo(pArquivo, "")
            End If
            Return pArquivo
        End Get
    End Property

    Public Shared ReadOnly Property NomeArquivoConsoleStatus() As String
        Get
            Dim pArquivo As String
            pArquivo = String.Format("{0}\ConsoleStatus_{3}{2}{1}.Log", Ini.PathConsole, Format(Today.Day, "00"), Format(Today.Month, "00"), Today.Year)
            ' Appending an empty string creates the file when it is missing and leaves an existing
            ' one unchanged, so each read of this property makes sure the file exists; the error
            ' and update names below follow the same rule.
            GravaArquivo(pArquivo, "")
            Return pArquivo
        End Get
    End Property

    Public Shared ReadOnly Property NomeArquivoConsoleErro() As String
        Get
            Dim pArquivo As String
            pArquivo = String.Format("{0}\ConsoleErro_{3}{2}{1}.Log", Ini.PathConsole, Format(Today.Day, "00"), Format(Today.Month, "00"), Today.Year)
            GravaArquivo(pArquivo, "")
            Return pArquivo
        End Get
    End Property

    Public Shared ReadOnly Property NomeArquivoConsoleUpdate() As String
        Get
            Dim pArquivo As String
            pArquivo = String.Format("{0}\ConsoleUpdate_{3}{2}{1}.Log", Ini.PathConsole, Format(Today.Day, "00"), Format(Today.Month, "00"), Today.Year)
            GravaArquivo(pArquivo, "")
            Return pArquivo
        End Get
    End Property

    Public Shared ReadOnly Property ArquivoTemporario As String
        Get
            ' Each read creates a new zero-length file in the temp folder and returns its path, so
            ' two reads give two different files.
            Return My.Computer.FileSystem.GetTempFileName
        End Get
    End Property

    Public Shared Sub ValidaPastaArquivo(Destino As String)
        Try
            Dim Arquivo As String = NomeDoArquivo(Destino)
            Dim pPasta As String
            ' Cuts the file name off the end to get the folder: for "C:\a\b.txt" the name "b.txt"
            ' is 5 of 10 characters, leaving "C:\a\" to create; errors are swallowed, so callers
            ' only see a missing folder when their own write fails.
            pPasta = Mid(Destino, 1, Len(Destino) - Len(Arquivo))
            CriaPasta(pPasta)
        Catch

        End Try
    End Sub
#Region "Metodos Básicos"

    ''' <summary>
    ''' Defaults send the file to the recycle bin and show only error dialogs; BuscaLogDashboard
    ''' passes DeletePermanently instead, and exceptions from DeleteFile reach the caller.
    ''' </summary>
    Public Shared Sub ApagaArquivo(ByVal pArquivo As String, Optional ByVal Dialog As FileIO.UIOption = FileIO.UIOption.OnlyErrorDialogs, Optional ByVal OpcaoReclycle As FileIO.RecycleOption = FileIO.RecycleOption.SendToRecycleBin)
        FileIO.FileSystem.DeleteFile(pArquivo, Dialog, OpcaoReclycle)
    End Sub

    Public Shared Function CopiaArquivo(pArquivo As String, pPastaOrigem As String, pPastaDestino As String) As Boolean
        ' Joins each folder with the same file name, so the file keeps its name at the
        ' destination.
        Return CopiaArquivo(pPastaOrigem + "\" + pArquivo, pPastaDestino + "\" + pArquivo)
    End Function

    Public Shared Function CopiaArquivo(pOrigem As String, Destino As String) As Boolean
        CopiaArquivo = True
        ' Runs before the Try so the destination folder exists; CopyFile is called without
        ' overwrite, so an existing destination file makes it throw and the result is False.
        ValidaPastaArquivo(Destino)
        Try
            My.Computer.FileSystem.CopyFile(pOrigem, Destino)
            Return CopiaArquivo
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function BackupArquivo(pArquivo As String, pPastaBackup As String, Optional ByVal SubPasta As String = "")
        ' Default backup moves the file and files it under today's date; SubPasta adds one more
        ' level below the day folder.
        Return BackupArquivo(pArquivo, pPastaBackup, True, Today, SubPasta)
    End Function

    Public Shared Function BackupArquivo(pArquivo As String, pPastaBackup As String, pMove As Boolean)
        Return BackupArquivo(pArquivo, pPastaBackup, pMove, Today, "")
    End Function

    Public Shared Function BackupArquivo(pArquivo As String, pPastaBackup As String, pMove As Boolean, pData As Boolean)
        Dim pUltimaModificacao As Date
        ' Only the overload choice matters here, not the value of pData: the backup folder is
        ' dated by the file's last write time, which is how BackupConsole files old logs under the
        ' day they were written.
        pUltimaModificacao = FileSystem.FileDateTime(pArquivo)
        Return BackupArquivo(pArquivo, pPastaBackup, pMove, pUltimaModificacao, "")
    End Function
    Public Shared Function BackupArquivo(pArquivo As String, pPastaBackup As String, pMove As Boolean, pData As DateTime, Optional ByVal pPastaDivisao As String = "")
        ' Builds pPastaBackup\year\month\day without zero padding, e.g. day 5 of month 3 gives
        ' ...\3\5; each level is created in turn and a failure at any level returns False before
        ' the file is touched.
        Dim Ano As Integer = pData.Year
        Dim Mes As Integer = pData.Month
        Dim Dia As Integer = pData.Day
        BackupArquivo = True
        If CriaPasta(pPastaBackup) Then
            Dim PastaBackupAno As String
            PastaBackupAno = pPastaBackup + "\" & Ano
            If CriaPasta(PastaBackupAno) Then
                Dim PastaBackupMes As String
                PastaBackupMes = PastaBackupAno + "\" & Mes
                If CriaPasta(PastaBackupMes) Then
                    Dim PastaBackupDia As String
                    PastaBackupDia = PastaBackupMes + "\" & Dia
                    If CriaPasta(PastaBackupDia) Then
                        ' A blank or spaces-only division name adds no extra folder level.
                        If pPastaDivisao.Trim <> String.Empty Then
                            PastaBackupDia = PastaBackupDia & "\" + pPastaDivisao
                            CriaPasta(PastaBackupDia)
                        End If
                        ' Destination keeps the original file name; moving overwrites an existing
                        ' backup of the same name, while copying fails on one.
                        PastaBackupDia = PastaBackupDia + "\" + NomeDoArquivo(pArquivo)
                        If pMove Then
                            BackupArquivo = MoveArquivo(pArquivo, PastaBackupDia)
                        Else
                            BackupArquivo = CopiaArquivo(pArquivo, PastaBackupDia)
                        End If
                    Else
                        BackupArquivo = False
                    End If
                Else
                    BackupArquivo = False
                End If
            Else
                BackupArquivo = False
            End If
        Else
            BackupArquivo = False
        End If
    End Function

    Public Shared Function LeConteudoArquivo(ByVal pArquivo As String) As String
        Try
            ' Any read error, including a missing file, becomes an empty string, so callers cannot
            ' tell an empty file from an unreadable one.
            Return My.Computer.FileSystem.ReadAllText(pArquivo)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function MoveArquivo(pOrigem As String, Destino As String) As Boolean
        Return MoveArquivo(pOrigem, Destino, True)
    End Function

    Public Shared Function MoveArquivo(pOrigem As String, Destino As String, Overwrite As Boolean) As Boolean
        MoveArquivo = True
        Try
            ' Destination folder is created inside the Try, so a failure there or in MoveFile
            ' gives False; this overload is what the two-path form calls with overwrite on.
            ValidaPastaArquivo(Destino)
            My.Computer.FileSystem.MoveFile(pOrigem, Destino, Overwrite)
        Catch ex As Exception
            MoveArquivo = False
        End Try
    End Function

    Public Shared Function MoveArquivo(ShowDialogs As Boolean, pOrigem As String, Destino As String) As Boolean
        MoveArquivo = True
        Try
            If ShowDialogs Then
                ' With dialogs the system shows its own progress and confirmation UI and the
                ' destination folder is not created first; cancelling in the dialog raises an
                ' exception, which returns False.
                My.Computer.FileSystem.MoveFile(pOrigem, Destino, FileIO.UIOption.AllDialogs)
            Else
                Return MoveArquivo(pOrigem, Destino, True)
            End If
        Catch ex As Exception
            MoveArquivo = False
        End Try
    End Function

    ''' <summary>
    ''' Copies the file into pPastaBackup first and moves it to pPastaDestino only if that copy
    ''' succeeded, so the file never leaves the source folder without a backup copy; an existing
    ''' backup file makes the copy, and so the whole call, return False.
    ''' </summary>
    Public Function MoveArquivo(pArquivo As String, pPastaOrigem As String, pPastaDestino As String, pPastaBackup As String) As Boolean
        MoveArquivo = False
        Try
            CriaPasta(pPastaDestino)
            MoveArquivo = CopiaArquivo(pPastaOrigem + "\" + pArquivo, pPastaBackup + "\" + pArquivo)
            If MoveArquivo Then
                ' Resolves to the shared two-path overload, which overwrites at the destination.
                MoveArquivo = MoveArquivo(pPastaOrigem + "\" + pArquivo, pPastaDestino + "\" + pArquivo)
            End If
            Return MoveArquivo
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function MoveArquivo(pArquivo As String, pPastaOrigem As String, pPastaDestino As String) As Boolean
        Return MoveArquivo(pPastaOrigem + "\" + pArquivo, pPastaDestino + "\" + pArquivo)
    End Function

    Public Shared Function ProcuraNoArquivo(pTexto As String, pDiretorio As String, pSubPastas As Boolean, ParamArray pTipoArquivo() As String)
        Try
            CriaPasta(pDiretorio)
            ' Searches file contents for pTexto ignoring case, among files matching the given
            ' wildcards, in the folder alone or with its subfolders; a folder that did not exist
            ' is created first, and on any exception the function ends without a Return and gives
            ' Nothing.
            Return My.Computer.FileSystem.FindInFiles(pDiretorio, pTexto, True, IIf(pSubPastas, FileIO.SearchOption.SearchAllSubDirectories, FileIO.SearchOption.SearchTopLevelOnly), pTipoArquivo)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' A missing folder is created and yields an empty collection. Any exception yields Nothing.
    ''' The name pattern matches without regard to case, as on Windows.
    ''' </summary>
    Public Shared Function ProcuraArquivosPasta(pArquivo As String, pDiretorio As String, pSubPastas As Boolean) As ReadOnlyCollection(Of String)
        Try
            CriaPasta(pDiretorio)
            ' pArquivo is a VB Like pattern (*, ?, #, [...]) tested against the file name only,
            ' not its folder, e.g. "*.log" matches "Console_x.LOG".
            Return New ReadOnlyCollection(Of String)(My.Computer.FileSystem.GetFiles(pDiretorio, IIf(pSubPastas, FileIO.SearchOption.SearchAllSubDirectories, FileIO.SearchOption.SearchTopLevelOnly)).Where(Function(f) Path.GetFileName(f).ToLower Like pArquivo.ToLower).ToList)
        Catch ex As Exception

        End Try
    End Function
#End Region
#Region "Arquivos"

    Public Shared Function CriaArquivo(pNome As String, pConteudo As String) As Boolean
        CriaArquivo = True
        Try
            ValidaPastaArquivo(pNome)
            ' Append False replaces any existing contents, whereas GravaArquivo below appends by
            ' default.
            My.Computer.FileSystem.WriteAllText(pNome, pConteudo, False)
        Catch ex As Exception
            CriaArquivo = False
        End Try
    End Function

    Public Shared Function GravaArquivo(pNome As String, pConteudo As String, Optional pAppend As Boolean = True) As Boolean
        GravaArquivo = True
        Try
            ValidaPastaArquivo(pNome)
            My.Computer.FileSystem.WriteAllText(pNome, pConteudo, pAppend)
        Catch ex As Exception
            GravaArquivo = False
        End Try
    End Function

    Public Shared Function GravaArquivo(pNome As String, pConteudo As String, pPath As String, Optional pAppend As Boolean = True) As Boolean
        GravaArquivo = True
        Try
            If Not ExistePasta(pPath) Then
                CriaPasta(pPath)
            End If
            My.Computer.FileSystem.WriteAllText(String.Format("{1}\{0}", pNome, pPath), pConteudo, pAppend)
        Catch ex As Exception
            GravaArquivo = False
        End Try
    End Function

    Public Shared Function NomeDoArquivo(pCaminhoCompleto As String) As String
        ' Returns the last path segment, which ValidaPastaArquivo and BackupArquivo rely on to
        ' separate the name from the folder.
        Return My.Computer.FileSystem.GetName(pCaminhoCompleto)
    End Function

    Public Shared Function ExistePasta(pPasta As String) As Boolean
        Return My.Computer.FileSystem.DirectoryExists(pPasta)
    End Function

    Public Shared Function ExisteArquivo(pArquivo As String) As Boolean
        Return My.Computer.FileSystem.FileExists(pArquivo)
    End Function

    Public Shared Function CriaPasta(pPasta As String) As Boolean
        CriaPasta = True
        Try
            ' An existing folder counts as success, so CriaPasta can be called repeatedly on the
            ' same path.
            If Not ExistePasta(pPasta) Then
                My.Computer.FileSystem.CreateDirectory(pPasta)
            End If
        Catch ex As Exception
            CriaPasta = False
        End Try
    End Function

    Public Shared Function ComparaArquivo(Arquivo1 As String, Arquivo2 As String) As Boolean
        Dim pRetorno As Boolean = False
        Dim fs As MyServices.FileSystemProxy = My.Computer.FileSystem
        ' Files of different length are unequal without being read; equal lengths are compared
        ' byte by byte, stopping at the first difference, and the streams allow shared read and
        ' write so files still open elsewhere can be compared.
        If fs.GetFileInfo(Arquivo1).Length = fs.GetFileInfo(Arquivo2).Length Then
            Using strArquivo1 As New FileStream(Arquivo1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                strArquivo2 As New FileStream(Arquivo2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

                Dim intByte1 As Integer = strArquivo1.ReadByte()
                Dim intByte2 As Integer = strArquivo2.ReadByte()

                Do While (intByte1 >= 0 AndAlso intByte2 >= 0)
                    If intByte1 <> intByte2 Then
                        pRetorno = False
                        Exit Do
                    End If
                    pRetorno = True
                    intByte1 = strArquivo1.ReadByte()
                    intByte2 = strArquivo2.ReadByte()
                Loop
            End Using
        End If
        Return pRetorno
    End Function

    Public Shared Function ConteudoArquivo(pArquivo As String)
        Dim pConteudo As String = ""
        If ExisteArquivo(pArquivo) Then
            ' Unlike LeConteudoArquivo, a missing file gives an empty string but a read error on
            ' an existing file is thrown to the caller.
            pConteudo = My.Computer.FileSystem.ReadAllText(pArquivo)
        End If
        Return pConteudo
    End Function

    Public Shared Function TamanhoArquivo(pArquivo As String) As Long
        TamanhoArquivo = 0
        If ExisteArquivo(pArquivo) Then
            ' A missing file gives 0, so size alone can't separate a missing file from an empty
            ' one.
            TamanhoArquivo = My.Computer.FileSystem.GetFileInfo(pArquivo).Length
        End If
    End Function

#End Region
#Region "Console"

    ''' <summary>
    ''' Levels are compared numerically with Ini.NivelConsole, from 0 to 3; a higher configured
    ''' level lets more message kinds through.
    ''' </summary>
    Public Enum enTipoConsole
        Basico
        Importante
        Alertas
        Mensagens
    End Enum

    ''' <summary>
    ''' Where WriteConsole puts a 70-character separator bar around the text.
    ''' </summary>
    Public Enum enBarraConsole
        Top
        Botton
        Both
        None
    End Enum

    ''' <summary>
    ''' Selects both the bar character and which daily log files receive the text.
    ''' </summary>
    Public Enum enTipoTextoConsole
        Padrao
        Erro
        Update
        Status
    End Enum

    Private Shared Sub GravaTextoConsoleThread(pDados As Object)
        ' On any error the handler waits 100 ms and Resume retries the failing write; the counter
        ' is set before that line, so it keeps growing and the thread gives up after the 21st
        ' failure, about two seconds of waiting.
        On Error GoTo L0
        Dim pErro As Long = 0
        ' pDados is the two-element array from GravaTextoConsole: the path, then the text to
        ' append.
        My.Computer.FileSystem.WriteAllText(pDados(0), pDados(1), True)
        Exit Sub
L0:
        pErro = pErro + 1
        If pErro > 20 Then
            Exit Sub
        End If
        Threading.Thread.Sleep(100)
        Resume
    End Sub

    Private Shared Sub GravaTextoConsole(pArquivo As String, pTexto As String)
        On Error Resume Next
        ' Only a call that differs from the previous one in file or text starts a writer thread,
        ' so writing the same text to the same file twice in a row stores it once.
        If (pTexto <> _TextoArquivoConsole) Or (_NomeArquivoConsole <> pArquivo) Then
            Dim MyThread As New System.Threading.Thread(AddressOf GravaTextoConsoleThread)
            _NomeArquivoConsole = pArquivo
            _TextoArquivoConsole = pTexto
            ' The thread gets its own file and text, which later calls can't overwrite.
            MyThread.Start({pArquivo, pTexto})
        End If
    End Sub

    Public Shared Sub WriteConsole(pTexto As String, Optional pBarra As enBarraConsole = enBarraConsole.None, Optional ByVal pTipoArquivo As enTipoTextoConsole = enTipoTextoConsole.Padrao)
        Dim pChaveSeparador As String
        ' Bar character by kind: "=" for Padrao, "@" for Update, "%" for Status and "#" for
        ' anything else, that is Erro.
        pChaveSeparador = IIf(pTipoArquivo = enTipoTextoConsole.Padrao, "=", IIf(pTipoArquivo = enTipoTextoConsole.Update, "@", IIf(pTipoArquivo = enTipoTextoConsole.Status, "%", "#")))

        Dim pSeparador As String = Space(70)
        Dim pSeparadorConsole As String = pSeparador.Replace(" ", pChaveSeparador)

        Select Case pBarra
            Case IO.File.enBarraConsole.Both
                ' Both gives bar, text and bar, each on its own line; None only adds a line break,
                ' and every form ends with one so appended entries stay on separate lines.
                pTexto = String.Format("{1}{2}{0}{2}{1}{2}", pTexto, pSeparadorConsole, vbNewLine)
            Case IO.File.enBarraConsole.Top
                pTexto = String.Format("{1}{2}{0}{2}", pTexto, pSeparadorConsole, vbNewLine)
            Case IO.File.enBarraConsole.Botton
                pTexto = String.Format("{0}{2}{1}{2}", pTexto, pSeparadorConsole, vbNewLine)
            Case IO.File.enBarraConsole.None
                pTexto = pTexto & vbNewLine
        End Select
        ' Every kind except Status goes to the main daily console file; Erro and Update are also
        ' copied to their own files, while Status goes only to the status file.
        If pTipoArquivo <> enTipoTextoConsole.Status Then
            GravaTextoConsole(NomeArquivoConsole, pTexto)
        End If
        If pTipoArquivo = enTipoTextoConsole.Erro Then
            GravaTextoConsole(NomeArquivoConsoleErro, pTexto)
        End If
        If pTipoArquivo = enTipoTextoConsole.Update Then
            GravaTextoConsole(NomeArquivoConsoleUpdate, pTexto)
        End If
        If pTipoArquivo = enTipoTextoConsole.Status Then
            GravaTextoConsole(NomeArquivoConsoleStatus, pTexto)
        End If
    End Sub

    Public Shared Sub WriteConsoleUpdate(pTexto As String, Optional pBarra As enBarraConsole = enBarraConsole.None, Optional pData As Boolean = False)
        ' With pData, the text is preceded by a line with the current date and time.
        WriteConsole(IIf(pData, String.Format("Data do Update: {0}{1}{2}", Now, vbNewLine, pTexto), pTexto), pBarra, enTipoTextoConsole.Update)
    End Sub

    Public Shared Sub WriteConsoleErro(pTexto As String)
        ' Entry is "Data:" with two tabs and the current time, then the text, framed by "#" bars;
        ' Teste splits the file on those bars and MontaClasseErro reads "Data" back as the date.
        WriteConsole(String.Format("Data: {2}{2}{0}{1}{3}", Now, vbNewLine, vbTab, pTexto), enBarraConsole.Both, enTipoTextoConsole.Erro)
    End Sub

    Public Shared Sub WriteConsoleErro(pModulo As String, pTexto As String, pErro As String)
        ' Each "." in the error is followed by a line break and two tabs, spreading sentences over
        ' indented lines; MontaClasseErro joins the lines after "Erro" back into one string.
        Dim pStrErro = pErro.Replace(".", String.Format(".{0}{1}{1}", vbNewLine, vbTab))
        WriteConsoleErro(String.Format("Módulo: {1}{2}{0}Mensagem: {1}{3}{0}Erro: {1}{1}{4}{0}", vbNewLine, vbTab, pModulo, pTexto, pStrErro))
    End Sub

    Public Shared Sub WriteConsoleErro(pModulo As String, pTexto As String, Ex As Exception)
        Dim pStrErro = Ex.Message.Replace(".", String.Format(".{0}{1}{1}", vbNewLine, vbTab))
        ' Same layout as above, plus the exception's stack trace after the error text.
        WriteConsoleErro(String.Format("Módulo: {1}{2}{0}Mensagem: {1}{3}{0}Erro: {1}{1}{4}{0}Stack Trace: {1}{1}{5}{0}", vbNewLine, vbTab, pModulo, pTexto, pStrErro, Ex.StackTrace))
    End Sub

    Public Shared Sub WriteConsoleErro(pModulo As String, pProcesso As String, pTexto As String, pErro As String)
        Dim pStrErro = pErro.Replace(".", String.Format(".{0}{1}{1}", vbNewLine, vbTab))
        WriteConsoleErro(String.Format("Módulo: {1}{2}{0}Processo: {1}{5}{0}Mensagem: {1}{3}{0}Erro: {1}{1}{4}{0}", vbNewLine, vbTab, pModulo, pTexto, pStrErro, pProcesso))
    End Sub

    Public Shared Sub WriteConsoleImportante(pTexto As String, Optional pBarra As enBarraConsole = enBarraConsole.None, Optional ByVal ptipoBarra As enTipoTextoConsole = enTipoTextoConsole.Padrao)
        ' Val turns the configured level into a number, with non-numeric text giving 0; e.g. level
        ' 2 lets Importante (1) and Alertas (2) through but not Mensagens (3).
        If Val(Ini.NivelConsole) >= enTipoConsole.Importante Then
            WriteConsole(pTexto, pBarra, ptipoBarra)
        End If
    End Sub

    Public Shared Sub WriteConsoleAlerta(pTexto As String, Optional pBarra As enBarraConsole = enBarraConsole.None, Optional ByVal ptipoBarra As enTipoTextoConsole = enTipoTextoConsole.Padrao)
        If Val(Ini.NivelConsole) >= enTipoConsole.Alertas Then
            WriteConsole(pTexto, pBarra, ptipoBarra)
        End If
    End Sub

    Public Shared Sub WriteConsoleMensagem(pTexto As String, Optional pBarra As enBarraConsole = enBarraConsole.None, Optional ByVal ptipoBarra As enTipoTextoConsole = enTipoTextoConsole.Padrao)
        If Val(Ini.NivelConsole) >= enTipoConsole.Mensagens Then
            WriteConsole(pTexto, pBarra, ptipoBarra)
        End If
    End Sub

    Public Shared Sub WriteConsoleStatus(pTexto As String, Optional pBarra As enBarraConsole = enBarraConsole.None)
        ' Status text is not level-gated and goes only to the daily status file.
        WriteConsole(pTexto, pBarra, enTipoTextoConsole.Status)
    End Sub

    Public Shared Function ReadConsole() As String
        Dim pConsole As String
        pConsole = NomeArquivoConsole
        Try
            Return My.Computer.FileSystem.ReadAllText(pConsole)
        Catch ex As Exception
            ' On a read failure, returns 25 line breaks instead of the log text.
            Return Space(25).Replace(" ", vbNewLine)
        End Try
    End Function

    Public Shared Sub BackupConsole()
        Dim pPasta As String = My.Application.Info.DirectoryPath
        ' Collects .log files in the application folder, top level only.
        Dim pArquivos As ReadOnlyCollection(Of String) = ProcuraArquivosPasta("*.log", pPasta, False)
        For Each pArquivo As String In pArquivos
            ' Files last written today and the live console file stay in place; older ones are
            ' moved to LOGS\year\month\day by their own last write date.
            If FileSystem.FileDateTime(pArquivo).Date <> Today AndAlso pArquivo.ToUpper <> NomeArquivoConsole.ToUpper Then
                BackupArquivo(pArquivo, pPasta + "\LOGS", True, True)
            End If
        Next
    End Sub

#End Region

    Public Sub Teste(pArquivo As String)
        Dim pVerdadeiro As Boolean = True
        Dim pLinha As String

        Dim pLinhas As New List(Of String)
        Dim pErros As New List(Of Erros)
        Dim pLinhasErro As New List(Of String)
        Dim pSegmentador As String
        pSegmentador = "######################################################################"

        ' Splits the log into lines; a block starts at a line equal to the 70-character "#" bar
        ' that WriteConsoleErro writes and ends at the next such bar.
        pLinhas = Split(ConteudoArquivo(pArquivo), vbNewLine).ToList

        While pLinhas.Count > 0
            pLinha = pLinhas.First
            ' Lines outside a block are dropped; inside one, lines are gathered until the closing
            ' bar, which is consumed too, so the next block needs its own opening bar, as each
            ' error entry has.
            If pLinha = pSegmentador Then
                pLinhas.Remove(pLinha)
                pLinhasErro = New List(Of String)
                pVerdadeiro = True
                While pVerdadeiro
                    pLinha = pLinhas.First
                    If pLinha <> pSegmentador Then
                        pLinhasErro.Add(pLinha)
                    Else
                        pVerdadeiro = False
                        pErros.Add(MontaClasseErro(pLinhasErro))
                    End If
                    pLinhas.Remove(pLinha)
                End While
            Else
                pLinhas.Remove(pLinha)
            End If
        End While

        ' Shows how many error blocks were parsed.
        MsgBox(pErros.Count)

    End Sub

    Private Function ValidaSegmento(Chave As String, Texto As String) As Boolean
        Dim pRetorno As Boolean = False
        Try
            ' Match ignores leading spaces and case, e.g. "  Módulo: ..." matches "MÓDULO"; a
            ' Nothing argument gives False.
            pRetorno = Texto.Trim.ToUpper.StartsWith(Chave.ToUpper)
        Catch ex As Exception
            Return False
        End Try
        Return pRetorno
    End Function

    Private Function BuscaDados(Texto As String) As String
        Dim pPosicao As Long
        Dim pRetorno As String = ""

        On Error Resume Next
        ' InStr is 1-based, so Substring(pos + 1) starts two characters after the colon: for
        ' "Data: x" the colon is at 5 and Substring(6) gives "x", skipping the colon and the space
        ' or tab after it.
        pPosicao = InStr(Texto, ":")
        pRetorno = Texto.Substring(pPosicao + 1).Trim

        Return pRetorno
    End Function

    Private Function MontaClasseErro(lErros As List(Of String)) As Erros
        Dim pErro As String = ""
        Dim pConteudo As New Erros
        Dim pFim As Boolean = False

        ' Keys are tested in a fixed order and each line sets at most one field; after the Erro
        ' line, every remaining line, stack trace included, is trimmed and appended with no
        ' separator.
        For Each pLinha As String In lErros
            If Not pFim Then
                If ValidaSegmento("DATA", pLinha) Then
                    ' CDate parses the timestamp written by WriteConsoleErro; only the first colon
                    ' is used as the key separator, so colons inside the time stay in the value.
                    pConteudo.Data = CDate(BuscaDados(pLinha))
                ElseIf ValidaSegmento("MÓDULO", pLinha) Then
                    pConteudo.Modulo = BuscaDados(pLinha)
                ElseIf ValidaSegmento("PROCESSO", pLinha) Then
                    pConteudo.Processo = BuscaDados(pLinha)
                ElseIf ValidaSegmento("MENSAGEM", pLinha) Then
                    pConteudo.Mensagem = BuscaDados(pLinha)
                ElseIf ValidaSegmento("ERRO", pLinha) Then
                    pErro = BuscaDados(pLinha)
                    pFim = True
                End If
            Else
                pErro = pErro & pLinha.Trim
            End If
        Next
        pConteudo.Erro = pErro
        Return pConteudo
    End Function

    Public Shared ReadOnly Property NomeConsoleDashBoard(Path As String) As String
        Get
            Dim pArquivo As String
            ' Fixed file name Dashboard.track inside the given folder, created empty on first use.
            pArquivo = String.Format("{0}\Dashboard.track", Path)
            If Not ExisteArquivo(pArquivo) Then
                GravaArquivo(pArquivo, "")
            End If
            Return pArquivo
        End Get
    End Property

    Public Shared Sub GravaLogDashboard(Track As TrackDashboard)
        Dim pNomeArquivo As String = NomeConsoleDashBoard(Track.Path)

        ' Writes the three values as keys of a "Dashboard" section through Ini.GravacaoINI;
        ' BuscaLogDashboard reads the same keys back.
        Call Ini.GravacaoINI(pNomeArquivo, "Dashboard", "Processo", Track.Processo)
        Call Ini.GravacaoINI(pNomeArquivo, "Dashboard", "Quantidade", Track.Quantidade)
        Call Ini.GravacaoINI(pNomeArquivo, "Dashboard", "Arquivo", Track.Arquivo)
    End Sub

    Public Shared Sub BuscaLogDashboard(ByRef Track As TrackDashboard)
        Dim pNomeArquivo As String = NomeConsoleDashBoard(Track.Path)

        With Track
            .Processo = Ini.LeituraIni(pNomeArquivo, "Dashboard", "Processo")
            ' Val makes non-numeric or missing text 0 before the conversion to Long.
            .Quantidade = CLng(Val(Ini.LeituraIni(pNomeArquivo, "Dashboard", "Quantidade")))
            .Arquivo = Ini.LeituraIni(pNomeArquivo, "Dashboard", "Arquivo")
        End With
        ' Deleting the file permanently after reading means each record written by
        ' GravaLogDashboard is read once; a later call starts from a new empty file.
        Call ApagaArquivo(pNomeArquivo, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
    End Sub

End Class
