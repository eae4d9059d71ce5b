Imports belneNor.Infra.IO

''' <summary>
''' Test helpers: the program folder, a fresh folder per test, and waiting for the console log's
''' background writes.
''' </summary>
Module Ambiente
    Public ReadOnly Property Pasta As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property

    Public Function NovaPasta() As String
        Dim pPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "belneNor_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(pPasta)
        Return pPasta
    End Function

    Public Function Espera(Condicao As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            If Condicao() Then Return True
            Threading.Thread.Sleep(50)
        Next
        Return Condicao()
    End Function

    ''' <summary>
    ''' Points the console log at a new folder and sets its level.
    ''' </summary>
    Public Function NovoConsole(Nivel As Integer) As String
        Dim pPasta As String = NovaPasta()
        Ini.GravaPropriedade("Console", "Path", pPasta)
        Ini.GravaPropriedade("Mensagem", "Console", Nivel)
        Return pPasta
    End Function
End Module
