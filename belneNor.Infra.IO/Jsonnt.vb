''' <summary>
''' Wraps Newtonsoft.Json's JsonConvert so that serializing an object, deserializing into a given
''' Type, or deserializing without one returns Nothing instead of throwing whenever the library
''' raises an exception.
''' </summary>
Public Class JsonNT

    Public Shared Function Serializer(pClasse As Object) As String
        Try
            Return Newtonsoft.Json.JsonConvert.SerializeObject(pClasse)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function DeserializeClass(Json As String, Classe As Type)
        Try
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Json, Classe)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function DeserializeObject(Json As String)
        Try
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Json)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
