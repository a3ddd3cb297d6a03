' WebClient that applies a per-request timeout, five seconds by default.
Imports System.Net

Class vMixWebClient
    Inherits WebClient

    Private m_Timeout As Integer = 5 * 1000

    Public Property Timeout As Integer
        Get
            Return m_Timeout
        End Get
        Set(value As Integer)
            m_Timeout = value
        End Set
    End Property

    Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
        Dim r = MyBase.GetWebRequest(address)
        ' The timeout is in milliseconds and is applied to every request the client creates.
        r.Timeout = m_Timeout
        Return r
    End Function

End Class
