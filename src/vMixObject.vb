' Base wrapper around one XML node, giving subclasses attribute and inner-text reads.
Imports System.Xml

Public Class vMixObject

    Protected m_Node As XmlNode

    Public Sub New(x As XmlNode)
        m_Node = x
    End Sub

    Protected Function _GetAttributeText(key As String) As String

        ' GetNamedItem returns Nothing for an absent attribute, so this line then throws.
        Return m_Node.Attributes.GetNamedItem(key).InnerText

    End Function

    Protected Function _GetInnerText() As String

        Return m_Node.InnerText

    End Function

End Class
