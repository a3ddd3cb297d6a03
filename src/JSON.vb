Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Xml

Public Class JSON
    Public Shared Function ConvertToXML(jsonData As String) As XmlDocument
        ' Encodes the text as UTF-8, then reads it with default quotas; the reader maps JSON
        ' members to elements and each array entry to an element named item.
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonData)
        Dim quotas As New XmlDictionaryReaderQuotas()
        Dim jsonReader As XmlDictionaryReader = JsonReaderWriterFactory.CreateJsonReader(byteArray, quotas)
        Dim xml As New XmlDocument()
        xml.Load(jsonReader)
        Return xml
    End Function
End Class
