' Holds an access token and its lifetime in seconds, as RefreshToken parses them.
Namespace calneRelCloud
Public Class OAuthToken

    Public Token As String
    Public ExpiresSeconds As Long

End Class
End Namespace
