' Read-only view of one input element from the state XML. It offers attribute-backed properties
' and lists of its text and image field names, the kind of names SetText and SetImage take as
' selected names.
Imports System.Xml

Public Class vMixInput
    Inherits vMixObject

    Public Sub New(x As XmlNode)

        MyBase.New(x)

    End Sub

    ''' <summary>
    ''' Each property reads its attribute on every call; a missing attribute throws in
    ''' _GetAttributeText.
    ''' </summary>
    Public ReadOnly Property Title As String
        Get

            Return _GetAttributeText("title")

        End Get
    End Property

    Public ReadOnly Property [Number] As String
        Get

            Return _GetAttributeText("number")

        End Get
    End Property

    Public ReadOnly Property Key As String
        Get

            Return _GetAttributeText("key")

        End Get
    End Property

    Public ReadOnly Property [Type] As String
        Get

            Return _GetAttributeText("type")

        End Get
    End Property

    Public Function GetTextNames() As String()

        Dim result As New List(Of String)
        For Each textNode As XmlNode In m_Node.SelectNodes("text")
            Dim name As XmlNode = textNode.Attributes.GetNamedItem("name")
            ' Only direct child text elements are read; entries without a name, or named exactly
            ' "Object", are skipped.
            If name IsNot Nothing AndAlso name.InnerText <> "Object" Then
                result.Add(name.InnerText)
            End If
        Next
        Return result.ToArray()

    End Function

    Public Function GetImageNames() As String()

        Dim result As New List(Of String)
        For Each imageNode As XmlNode In m_Node.SelectNodes("image")
            Dim name As XmlNode = imageNode.Attributes.GetNamedItem("name")
            If name IsNot Nothing AndAlso name.InnerText <> "Object" Then
                result.Add(name.InnerText)
            End If
        Next
        Return result.ToArray()

    End Function

    ''' <summary>
    ''' Text names come first, then image names; duplicates are kept.
    ''' </summary>
    Public Function GetTextAndImageNames() As String()

        Dim result As New List(Of String)
        result.AddRange(GetTextNames())
        result.AddRange(GetImageNames())
        Return result.ToArray()

    End Function

End Class
