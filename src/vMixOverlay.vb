' Wraps one overlay element, caching its number at construction.
Imports System.Xml

Public Class vMixOverlay
    Inherits vMixObject

    Private m_Number As String

    Public Sub New(x As XmlNode)

        MyBase.New(x)
        m_Number = _GetAttributeText("number")

    End Sub

    Public ReadOnly Property Name As String
        Get
            ' Number "2" yields "Overlay2".
            Return "Overlay" & Number
        End Get
    End Property

    Public ReadOnly Property Number As String
        Get
            Return m_Number
        End Get
    End Property

    Public ReadOnly Property InputNumber As String
        Get
            ' The element's text; IsOverlayVisible treats empty text as not shown.
            Return _GetInnerText()
        End Get
    End Property

End Class
