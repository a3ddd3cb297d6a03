''' <summary>
''' Raised for unsupported server versions and for failed command responses.
''' </summary>
Public Class vMixException
    Inherits System.Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

End Class
