''' <summary>
''' Lists every log entry of this run.
''' </summary>
Public Class frmLog

    Private Sub frmLog_Load(sender As Object, e As EventArgs) Handles Me.Load
        FillLog(lstLog)
    End Sub

End Class
