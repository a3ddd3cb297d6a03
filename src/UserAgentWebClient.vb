Imports System.Net

''' <summary>
''' Web client that sets one user agent, built from the application version at construction, on each
''' request it creates, and reads and writes text as UTF-8.
''' </summary>
Class UserAgentWebClient
    Inherits vMixWebClient

    Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
        Dim httpReq As HttpWebRequest = MyBase.GetWebRequest(address)

        httpReq.UserAgent = m_UserAgent
        Return httpReq
    End Function


    Private m_UserAgent As String

    Public Sub New()
        m_UserAgent = "lanviNix/" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Revision

        Me.Encoding = System.Text.Encoding.UTF8
    End Sub

End Class
