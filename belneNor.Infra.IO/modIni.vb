Imports IniParser
Imports IniParser.Model

''' <summary>
''' The two Windows profile-string calls that Ini uses, over ini-parser. Sections and keys match
''' without regard to case, as on Windows.
''' </summary>
Module modIni

    Private Function Leitor() As FileIniDataParser
        Dim pLeitor As New FileIniDataParser()
        pLeitor.Parser.Configuration.CaseInsensitive = True
        Return pLeitor
    End Function

    ''' <summary>
    ''' Copies at most nSize - 1 characters of the value, or of lpDefault when the file, section or
    ''' key is missing, and returns how many were copied.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim pValor As String = lpDefault
        If System.IO.File.Exists(lpFileName) Then
            Dim pDados As IniData = Leitor().ReadFile(lpFileName)
            If pDados.Sections.ContainsSection(lpAppName) AndAlso pDados(lpAppName).ContainsKey(lpKeyName) Then
                pValor = pDados(lpAppName)(lpKeyName)
            End If
        End If
        pValor = If(pValor, "")
        If pValor.Length > nSize - 1 Then pValor = pValor.Substring(0, Math.Max(nSize - 1, 0))
        lpReturnedString.Clear().Append(pValor)
        Return pValor.Length
    End Function

    ''' <summary>
    ''' Creates the file when missing; returns nonzero on success and 0 on failure.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Try
            Dim pLeitor As FileIniDataParser = Leitor()
            Dim pDados As IniData = If(System.IO.File.Exists(lpFileName), pLeitor.ReadFile(lpFileName), New IniDataCaseInsensitive())
            If Not pDados.Sections.ContainsSection(lpAppName) Then pDados.Sections.AddSection(lpAppName)
            pDados(lpAppName)(lpKeyName) = lpString
            pLeitor.WriteFile(lpFileName, pDados)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
