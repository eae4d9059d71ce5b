' Converts objects to and from JSON text with JavaScriptSerializer. Each shared method builds its
' own serializer and turns any exception into a Nothing result instead of throwing, so callers
' must check for Nothing.
Imports System.Web.Script.Serialization

Public Class Json

    Public Shared Function Serializer(pClasse As Object) As String

        Dim JavaScript As New System.Web.Script.Serialization.JavaScriptSerializer

        Try
            Serializer = JavaScript.Serialize(pClasse)
        Catch ex As Exception
            Serializer = Nothing
        End Try

    End Function

    Public Shared Function DeserializeClass(Json As String, Classe As Type) As Object

        Try
            Dim JavaScript As New JavaScriptSerializer()

            DeserializeClass = JavaScript.Deserialize(Json, Classe)
        Catch ex As Exception
            DeserializeClass = Nothing
        End Try

    End Function

    Public Shared Function DeserializeObject(Json As String) As Object

        Try
            Dim JavaScript As New JavaScriptSerializer()

            ' Without a target type, JSON objects come back as Dictionary(Of String, Object) and
            ' arrays as Object().
            DeserializeObject = JavaScript.DeserializeObject(Json)
        Catch ex As Exception
            DeserializeObject = Nothing
        End Try

    End Function

End Class
