''' <summary>
''' Collapses line breaks and runs of spaces into single spaces, and truncates text with a trailing
''' ellipsis when the LimitText setting is on.
''' </summary>
Public Class StringHelper

    Public Shared Function Cleanup(ByVal message As String) As String

        If String.IsNullOrEmpty(message) Then Return message

        message = message.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
        ' Each line break has already become one space, so "a", two CRLFs, "b" gives "a  b", which
        ' this loop reduces to "a b".
        While message.Contains("  ")
            message = message.Replace("  ", " ")
        End While

        Return message

    End Function

    Public Shared Function Limit(ByVal message As String) As String

        If String.IsNullOrEmpty(message) Then Return message
        If Not My.Settings.LimitText Then Return message
        If message.Length <= My.Settings.LimitTextCharacters Then Return message

        ' With LimitTextCharacters 10, a 15-character message keeps 7 characters plus "...", ten
        ' in all; a setting below 4 hits the floor of 1 and keeps one character.
        Dim ellipsisIndex As Integer = My.Settings.LimitTextCharacters - 3
        If ellipsisIndex < 1 Then ellipsisIndex = 1

        message = message.Substring(0, ellipsisIndex) & "..."
        Return message

    End Function

End Class
