Imports belneNor.Infra.IO

''' <summary>
''' Each test works in folders from NovaPasta and checks the shared File helpers through their
''' Boolean results and through File's own existence and read helpers.
''' </summary>
Public Class FileTests
    <Fact>
    Public Sub CriaGravaLeTamanhoEApaga()
        ' The path names a "sub" folder that does not exist yet, so the True result shows
        ' CriaArquivo makes missing folders before writing.
        Dim pArquivo As String = NovaPasta() & "/sub/a.txt"
        Assert.True(File.CriaArquivo(pArquivo, "um"))
        ' GravaArquivo appends rather than replaces, so "um" followed by "dois" reads back as
        ' "umdois" through both reading helpers.
        Assert.True(File.GravaArquivo(pArquivo, "dois"))
        Assert.Equal("umdois", File.LeConteudoArquivo(pArquivo))
        Assert.Equal("umdois", File.ConteudoArquivo(pArquivo))
        ' WriteAllText starts the file with a 3-byte UTF-8 mark.
        Assert.Equal(9, File.TamanhoArquivo(pArquivo))
        ' CriaArquivo on an existing file replaces its content, unlike GravaArquivo, so only
        ' "tres" remains.
        Assert.True(File.CriaArquivo(pArquivo, "tres"))
        Assert.Equal("tres", File.LeConteudoArquivo(pArquivo))
        Dim pPasta As String = NovaPasta()
        ' This overload takes the name, the text and the folder separately, and it makes the
        ' missing "nova" folder itself.
        Assert.True(File.GravaArquivo("b.txt", "x", pPasta & "/nova"))
        Assert.True(File.ExisteArquivo(pPasta & "/nova/b.txt"))
        ' The FileIO options delete permanently, so nothing goes to a recycle bin, and only error
        ' dialogs may appear.
        File.ApagaArquivo(pArquivo, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Assert.False(File.ExisteArquivo(pArquivo))
        ' On a missing file both readers return an empty string and the size helper returns 0,
        ' with no exception.
        Assert.Equal("", File.LeConteudoArquivo(pArquivo))
        Assert.Equal("", File.ConteudoArquivo(pArquivo))
        Assert.Equal(0, File.TamanhoArquivo(pArquivo))
        ' ArquivoTemporario must hand back the path of a file that already exists.
        Assert.True(File.ExisteArquivo(File.ArquivoTemporario))
    End Sub

    <Fact>
    Public Sub Copia_NaoSobrescreve()
        Dim pOrigem As String = NovaPasta()
        Dim pDestino As String = NovaPasta() & "/copia"
        File.CriaArquivo(pOrigem & "/a.txt", "a")
        ' The name-plus-folders overload creates the missing "copia" destination folder before
        ' copying.
        Assert.True(File.CopiaArquivo("a.txt", pOrigem, pDestino))
        Assert.Equal("a", File.LeConteudoArquivo(pDestino & "/a.txt"))
        ' The full-path overload refuses to overwrite, and the previous copy already put a.txt
        ' there, so it returns False.
        Assert.False(File.CopiaArquivo(pOrigem & "/a.txt", pDestino & "/a.txt"))
        ' A missing source also gives False rather than an exception.
        Assert.False(File.CopiaArquivo(pOrigem & "/falta.txt", pDestino & "/falta.txt"))
    End Sub

    <Fact>
    Public Sub Move_TodasAsFormas()
        Dim pOrigem As String = NovaPasta()
        Dim pDestino As String = NovaPasta()
        Dim pBackup As String = NovaPasta() & "/bk"
        Dim pFile As New File()
        ' Each source file holds its own name as content, so later reads show which file ended up
        ' where.
        For Each pNome In {"a", "b", "c", "d"}
            File.CriaArquivo(pOrigem & "/" & pNome & ".txt", pNome)
        Next
        File.CriaArquivo(pDestino & "/a.txt", "velho")
        ' With no third argument the move replaces the existing destination, so "velho" is lost
        ' and "a" is read back.
        Assert.True(File.MoveArquivo(pOrigem & "/a.txt", pDestino & "/a.txt"))
        Assert.Equal("a", File.LeConteudoArquivo(pDestino & "/a.txt"))
        ' False as the last argument keeps the existing destination and reports False, and b.txt
        ' stays in the origin for the next step.
        Assert.False(File.MoveArquivo(pOrigem & "/b.txt", pDestino & "/a.txt", False))
        ' This overload takes the Boolean first and creates the missing "sub" folder at the
        ' destination.
        Assert.True(File.MoveArquivo(False, pOrigem & "/b.txt", pDestino & "/sub/b.txt"))
        ' With a backup folder the instance overload leaves a copy in "bk", which it creates, puts
        ' the file in the destination and removes it from the origin; the next three asserts check
        ' each part.
        Assert.True(pFile.MoveArquivo("c.txt", pOrigem, pDestino, pBackup))
        Assert.True(File.ExisteArquivo(pBackup & "/c.txt"))
        Assert.True(File.ExisteArquivo(pDestino & "/c.txt"))
        Assert.False(File.ExisteArquivo(pOrigem & "/c.txt"))
        ' Without a backup folder the same instance overload only moves the file.
        Assert.True(pFile.MoveArquivo("d.txt", pOrigem, pDestino))
        Assert.True(File.ExisteArquivo(pDestino & "/d.txt"))
        ' A missing source gives False.
        Assert.False(File.MoveArquivo(pOrigem & "/falta.txt", pDestino & "/falta.txt"))
    End Sub

    <Fact>
    Public Sub Backup_EmAnoMesDia()
        Dim pOrigem As String = NovaPasta()
        Dim pBackup As String = NovaPasta()
        File.CriaArquivo(pOrigem & "/a.txt", "a")
        File.CriaArquivo(pOrigem & "/b.txt", "b")
        File.CriaArquivo(pOrigem & "/c.txt", "c")
        ' c.txt gets an old write time, so the date folders of its later backup can come from the
        ' file instead of from today.
        IO.File.SetLastWriteTime(pOrigem & "/c.txt", New Date(2020, 3, 4))
        ' With a text third argument the file goes under year/month/day/div in the backup folder
        ' and leaves the origin, as the next two asserts check.
        Assert.True(File.BackupArquivo(pOrigem & "/a.txt", pBackup, "div"))
        ' Month and day have no leading zeros: for March 4 the folders are 3/4, not 03/04.
        Assert.True(File.ExisteArquivo(String.Format("{0}/{1}/{2}/{3}/div/a.txt", pBackup, Today.Year, Today.Month, Today.Day)))
        Assert.False(File.ExisteArquivo(pOrigem & "/a.txt"))
        ' With False the file is copied, so it reaches the dated folder and also stays in the
        ' origin.
        Assert.True(File.BackupArquivo(pOrigem & "/b.txt", pBackup, False))
        Assert.True(File.ExisteArquivo(String.Format("{0}/{1}/{2}/{3}/b.txt", pBackup, Today.Year, Today.Month, Today.Day)))
        Assert.True(File.ExisteArquivo(pOrigem & "/b.txt"))
        ' Repeating the same copy returns False because the dated copy already exists.
        Assert.False(File.BackupArquivo(pOrigem & "/b.txt", pBackup, False))
        ' A True fourth argument makes the date folders follow the file's last write time, so
        ' 2020-03-04 gives 2020/3/4.
        Assert.True(File.BackupArquivo(pOrigem & "/c.txt", pBackup, True, True))
        Assert.True(File.ExisteArquivo(pBackup & "/2020/3/4/c.txt"))
    End Sub

    <Fact>
    Public Sub Procura_EmArquivosEPastas()
        Dim pPasta As String = NovaPasta()
        ' a.txt holds only the upper-case form, so finding it with a lower-case needle shows the
        ' search ignores case.
        File.CriaArquivo(pPasta & "/a.txt", "tem AGULHA aqui")
        File.CriaArquivo(pPasta & "/sub/b.txt", "agulha")
        File.CriaArquivo(pPasta & "/sub/c.log", "nada")
        ' A non-recursive search sees a.txt only, and with True the sub folder's b.txt is counted
        ' too, which gives 2.
        Assert.Equal(1, File.ProcuraNoArquivo("agulha", pPasta, False, "*.txt").Count)
        Assert.Equal(2, File.ProcuraNoArquivo("agulha", pPasta, True, "*.txt").Count)
        ' Listing by pattern also covers the sub folder: two .txt files and one .log.
        Assert.Equal(2, File.ProcuraArquivosPasta("*.txt", pPasta, True).Count)
        Assert.Equal(1, File.ProcuraArquivosPasta("*.log", pPasta, True).Count)
        ' Listing a folder that does not exist gives an empty result, and the next assert shows
        ' that the call created the folder.
        Assert.Equal(0, File.ProcuraArquivosPasta("*.txt", pPasta & "/nova", False).Count)
        Assert.True(File.ExistePasta(pPasta & "/nova"))
    End Sub

    <Fact>
    Public Sub Compara_IguaisDiferentesEVazios()
        Dim pPasta As String = NovaPasta()
        File.CriaArquivo(pPasta & "/a", "abc")
        File.CriaArquivo(pPasta & "/b", "abc")
        File.CriaArquivo(pPasta & "/c", "abd")
        File.CriaArquivo(pPasta & "/d", "abcd")
        ' e and f are written as zero-byte files directly, without CriaArquivo.
        IO.File.WriteAllBytes(pPasta & "/e", {})
        IO.File.WriteAllBytes(pPasta & "/f", {})
        ' The same text compares equal, while one different byte or a longer file compares
        ' unequal.
        Assert.True(File.ComparaArquivo(pPasta & "/a", pPasta & "/b"))
        Assert.False(File.ComparaArquivo(pPasta & "/a", pPasta & "/c"))
        Assert.False(File.ComparaArquivo(pPasta & "/a", pPasta & "/d"))
        ' Two empty files are expected to compare as not equal.
        Assert.False(File.ComparaArquivo(pPasta & "/e", pPasta & "/f"))
    End Sub

    <Fact>
    Public Sub CriaPastaETemporario()
        Dim pPasta As String = NovaPasta() & "/x/y"
        ' CriaPasta makes both missing levels at once and still returns True when the folder
        ' already exists.
        Assert.True(File.CriaPasta(pPasta))
        Assert.True(File.ExistePasta(pPasta))
        Assert.True(File.CriaPasta(pPasta))
        ' Each call to ArquivoTemporario must give a new path.
        Assert.NotEqual(File.ArquivoTemporario, File.ArquivoTemporario)
    End Sub
End Class

''' <summary>
''' These tests read the daily log files that the File console writers produce in the folder
''' NovoConsole returns, and the Nivel test shows that NovoConsole's argument sets which message
''' levels get through.
''' </summary>
Public Class ConsoleTests
    Private Function Hoje() As String
        ' This date stamp is used in log names as eight digits, year then month then day, between
        ' a prefix such as "Console_" and ".Log".
        Return Format(Today, "yyyyMMdd")
    End Function

    <Fact>
    Public Sub WriteConsole_BarrasETiposNosArquivosDoDia()
        Dim pPasta As String = NovoConsole(3)
        ' The bar is 70 "=" signs, and each log kind has its own bar character: "=" here, "%" for
        ' status, "@" for update and "#" for error.
        Dim pBarra As String = New String("="c, 70)
        ' Both puts a bar line before and after the text, and each line ends with CRLF.
        File.WriteConsole("padrao", File.enBarraConsole.Both)
        ' Espera gets the whole check as a predicate, and the assertion passes only if Espera
        ' reports True for the file content.
        Assert.True(Espera(Function() File.LeConteudoArquivo(pPasta & "/Console_" & Hoje() & ".Log") = pBarra & vbCrLf & "padrao" & vbCrLf & pBarra & vbCrLf))
        ' Top writes the bar only before the text, so the expected file ends with the text line.
        File.WriteConsoleStatus("estado", File.enBarraConsole.Top)
        Assert.True(Espera(Function() File.LeConteudoArquivo(pPasta & "/ConsoleStatus_" & Hoje() & ".Log") = New String("%"c, 70) & vbCrLf & "estado" & vbCrLf))
        ' With Botton the bar comes after the text, so only that pairing is checked.
        File.WriteConsoleUpdate("novo", File.enBarraConsole.Botton)
        Assert.True(Espera(Function() File.LeConteudoArquivo(pPasta & "/ConsoleUpdate_" & Hoje() & ".Log").Contains("novo" & vbCrLf & New String("@"c, 70))))
        File.WriteConsoleErro("Modulo", "Mensagem", "Falhou. De novo")
        Assert.True(Espera(Function() File.LeConteudoArquivo(pPasta & "/ConsoleErro_" & Hoje() & ".Log").Contains(New String("#"c, 70))))
        ' ReadConsole must include the error and standard text but not the status line.
        Assert.True(Espera(Function() File.ReadConsole().Contains("Falhou.")))
        Assert.DoesNotContain("estado", File.ReadConsole())
        Assert.Contains("padrao", File.ReadConsole())
    End Sub

    <Fact>
    Public Sub Nivel_FiltraAsMensagens()
        Dim pPasta As String = NovoConsole(2)
        File.WriteConsoleMensagem("mensagem")
        Threading.Thread.Sleep(200)
        File.WriteConsoleImportante("importante")
        Threading.Thread.Sleep(200)
        File.WriteConsoleAlerta("alerta")
        ' At level 2, alerta and importante come through and mensagem is dropped.
        Assert.True(Espera(Function() File.ReadConsole().Contains("alerta")))
        Assert.Contains("importante", File.ReadConsole())
        Assert.DoesNotContain("mensagem", File.ReadConsole())
        ' Level 0 drops even an importante message, so after the pause ReadConsole is empty.
        NovoConsole(0)
        File.WriteConsoleImportante("zero")
        Threading.Thread.Sleep(300)
        Assert.Equal("", File.ReadConsole())
    End Sub

    <Fact>
    Public Sub BackupConsole_MoveOsLogsAntigos()
        NovoConsole(0)
        ' The log name carries 2021-05-06 and its write time is set to the same day, so the
        ' expected copy sits under LOGS/2021/5/6.
        Dim pAntigo As String = Pasta & "/Console_20210506.Log"
        Dim pCopia As String = Pasta & "/LOGS/2021/5/6/Console_20210506.Log"
        ' Any copy left from an earlier run is removed first, so the existence check below can
        ' only pass because of this BackupConsole call.
        If IO.File.Exists(pCopia) Then IO.File.Delete(pCopia)
        File.CriaArquivo(pAntigo, "x")
        IO.File.SetLastWriteTime(pAntigo, New Date(2021, 5, 6))
        ' A file not named like a console log must stay where it is.
        File.CriaArquivo(Pasta & "/novo.log", "y")
        File.BackupConsole()
        Assert.True(File.ExisteArquivo(pCopia))
        Assert.False(File.ExisteArquivo(pAntigo))
        Assert.True(File.ExisteArquivo(Pasta & "/novo.log"))
    End Sub

    <Fact>
    Public Sub Teste_ContaOsErrosDoLog()
        Dim pPasta As String = NovoConsole(0)
        ' This is today's error log, and all three WriteConsoleErro calls below write into it.
        Dim pLog As String = pPasta & "/ConsoleErro_" & Hoje() & ".Log"
        ' Three overloads are used: four strings, then two strings plus an Exception, then a
        ' single string, and each write is awaited before the next one.
        File.WriteConsoleErro("Modulo A", "Processo", "Primeira", "Erro um")
        Assert.True(Espera(Function() File.LeConteudoArquivo(pLog).Contains("Erro um")))
        File.WriteConsoleErro("Modulo B", "Segunda", New Exception("Erro dois."))
        Assert.True(Espera(Function() File.LeConteudoArquivo(pLog).Contains("Erro dois")))
        File.WriteConsoleErro("Terceira")
        Assert.True(Espera(Function() File.LeConteudoArquivo(pLog).Contains("Terceira")))
        Threading.Thread.Sleep(300)
        Dim pMostrado As String = Nothing
        ' Teste is called on this thread and is expected to show a modal box, so a timer looks for
        ' a modal form, reads its private msgbox_text field by reflection and closes the form so
        ' that Teste returns.
        Dim pTimer As New Timer With {.Interval = 200}
        AddHandler pTimer.Tick, Sub()
                                    For Each pForm As Form In Application.OpenForms
                                        If pForm.Modal Then
                                            pMostrado = pForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pForm)
                                            pTimer.Stop()
                                            pForm.Close()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        pTimer.Start()
        Call New File().Teste(pLog)
        ' Three errors were written, so the box must show "3".
        Assert.Equal("3", pMostrado)
    End Sub

    <Fact>
    Public Sub Dashboard_GravaEBuscaUmaVez()
        ' The dashboard calls use the relative Path "DASH", so the current directory is moved to
        ' Pasta and restored in Finally.
        Dim pAtual As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Pasta
        Try
            File.GravaLogDashboard(New TrackDashboard With {.Path = "DASH", .Processo = "Importacao", .Quantidade = 42, .Arquivo = "a.xml"})
            Dim pTrack As New TrackDashboard With {.Path = "DASH"}
            ' BuscaLogDashboard fills the passed track in place from what GravaLogDashboard
            ' stored.
            File.BuscaLogDashboard(pTrack)
            Assert.Equal("Importacao", pTrack.Processo)
            Assert.Equal(42, pTrack.Quantidade)
            Assert.Equal("a.xml", pTrack.Arquivo)
            ' A second search finds nothing and resets the fields to empty and 0, so each stored
            ' entry is read only once.
            File.BuscaLogDashboard(pTrack)
            Assert.Equal("", pTrack.Processo)
            Assert.Equal(0, pTrack.Quantidade)
        Finally
            Environment.CurrentDirectory = pAtual
        End Try
    End Sub
End Class
