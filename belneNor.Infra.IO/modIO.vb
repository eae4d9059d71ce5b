''' <summary>
''' Forwards JSON calls to the Json class, lets strings call DeserializeClass as an extension
''' method, and holds a shared Ini instance.
''' </summary>
Public Module modIO
    Friend gINI As New Ini()

    <System.Runtime.CompilerServices.Extension()>
    Public Function DeserializeClass(pJson As String, Classe As Type) As Object
        Return Json.DeserializeClass(pJson, Classe)
    End Function

    Public Function Serializer(pClasse As Object) As String
        Return Json.Serializer(pClasse)
    End Function
End Module
