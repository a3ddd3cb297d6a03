''' <summary>
''' Carries a user-facing message for Twitch login, connection and settings errors.
''' </summary>
Public Class TwitchException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)


    End Sub

End Class
