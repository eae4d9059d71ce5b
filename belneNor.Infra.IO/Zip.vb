Imports System.IO
Imports System.IO.Compression


Public Class Zip
    Private _NomeZip As String
    Private _Path As String
    Private _PathOrigem As String
    Private lNomeArquivo As String = "Teste.zip"

    Public Sub Main()
        '' Defino o Source
        Dim startPath = "D:\Homologacao\TesteZIP\Arquivos"

        '' Defino o destino do arquivo compactado
        Dim zipPath = "D:\Homologacao\TesteZIP\" & lNomeArquivo

        '' Defino o destino do arquivo descompactado
        Dim extractPath = "D:\Homologacao\TesteZIP\extract"


        '' Se é necessário remover o arquivo?
        If My.Computer.FileSystem.FileExists(zipPath) = True Then
            My.Computer.FileSystem.DeleteFile(zipPath)
        End If

        '' Compacto
        ZipFile.CreateFromDirectory(startPath, zipPath)

        '' Se o local de destino existir os arquivos são removidos
        If My.Computer.FileSystem.DirectoryExists(extractPath) = True Then
            ' Files in extractPath and its subfolders are removed, because ExtractToDirectory
            ' throws when a file it would write already exists.
            For Each _file In My.Computer.FileSystem.GetFiles(extractPath, FileIO.SearchOption.SearchAllSubDirectories)
                My.Computer.FileSystem.DeleteFile(_file)
            Next
        End If


        '' Descompacto
        ZipFile.ExtractToDirectory(zipPath, extractPath)
    End Sub

    Public Sub Estrai_Um_Arquivo()
        '' Defino o Source
        Dim zipPath = "D:\Homologacao\TesteZIP\" & lNomeArquivo
        Dim extractPath = "D:\Homologacao\TesteZIP\extract_one"

        '' Descompacta só um arquivo
        Using archive As ZipArchive = ZipFile.OpenRead(zipPath)
            For Each entry As ZipArchiveEntry In archive.Entries
                If entry.FullName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then
                    ' Existing files are overwritten, and missing target folders are created.
                    Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(extractPath, entry.FullName)))
                    entry.ExtractToFile(Path.Combine(extractPath, entry.FullName), True)
                End If
            Next
        End Using
    End Sub

    Public Sub Inclui_Um_Arquivo()
        '' Defino o Source
        Dim zipPath = "D:\Homologacao\TesteZIP\" & lNomeArquivo

        '' Abre o arquivo para incluir um novo
        Using zip1 As FileStream = New FileStream(zipPath, FileMode.Open)
            ' Create an Archive object based on a FileStream
            Using arch As ZipArchive = New ZipArchive(zip1, ZipArchiveMode.Update)

                ' Create a ZIP entry for Readme.txt in the Archive
                Dim readme As ZipArchiveEntry = arch.CreateEntry("Readme.txt")

                ' Add the Readme information to Readme.txt
                Using writer As StreamWriter = New StreamWriter(readme.Open())
                    writer.WriteLine("Information about this package.")
                    writer.WriteLine("Teste de Zip via Dot Net")
                    writer.WriteLine("========================")
                End Using
            End Using
        End Using
    End Sub

    Public Sub Inclui_Um_Arquivo_Pronto()
        '' Defino o Source
        Dim zipPath = "D:\Homologacao\TesteZIP\" & lNomeArquivo

        ' Reopen the Zip file to add an existing file
        Using zip2 As FileStream = New FileStream(zipPath, FileMode.Open)
            Using arch As ZipArchive = New ZipArchive(zip2, ZipArchiveMode.Update) ' Use update so that we can add an item
                ' Each run adds another Foto.jpg entry, and this throws if the source photo is
                ' missing.
                arch.CreateEntryFromFile("D:\Homologacao\TesteZIP\foto.jpg", "Foto.jpg")
            End Using
        End Using
    End Sub


End Class
