' Converts objects to XML text and back with an XmlSerializer built for the given Type. CriaXML
' writes into an in-memory StringWriter, and GeraClasse parses the string through an XmlReader
' that prohibits DTDs and resolves no external resources. Unlike the Json class, errors are not
' caught here.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Public Class XML


    Public Function CriaXML(pClasse As Object, ClasseType As Type) As String

        Dim myWriter As New StringWriter()
        Dim XMLTool = New XmlSerializer(ClasseType)

        XMLTool.Serialize(myWriter, pClasse)

        Return myWriter.ToString()
    End Function

    Public Function GeraClasse(pArquivo As String, Classe As Type) As Object
        Dim Serializer As New XmlSerializer(Classe)
        Dim StringArquivo As New StringReader(pArquivo)
        Dim Configuracao As New XmlReaderSettings()
        Configuracao.DtdProcessing = DtdProcessing.Prohibit
        Configuracao.XmlResolver = Nothing

        Using Leitor As XmlReader = XmlReader.Create(StringArquivo, Configuracao)
            Return Serializer.Deserialize(Leitor)
        End Using
    End Function

End Class
